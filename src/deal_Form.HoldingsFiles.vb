' Keeps a holdings list file and a change log in step with the in-memory position list.
' position_lst_output first reads the existing list file and keeps the code and the two stamp
' fields of each well-formed row. It then rewrites the file from Positionlist, carrying each
' holding's stamps over from the saved row with the same code, or stamping it fresh. Each row
' written to the list is also appended, with the current date and time, to a log file named from
' the list file's name. position_lst_output_simulation_add appends one caller-built line to any
' file.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Rewrites the list file with only the positions whose tradeType equals the tradeType
	''' argument. The file is reopened for Output after it is read, so any saved row that is not
	''' written again, such as one for a code no longer held or for another trade type, is lost.
	''' Price and quantity always come from Positionlist; only the two stamp fields survive from the
	''' old file.
	''' </summary>
	Private Sub position_lst_output(ByRef filename As String, ByRef tradeType As String)
		Dim kabutasdata(100) As String
		Dim i, j, k As Short
		Dim own_lst_data, own_lst_output_data As String
		Dim own_senr As Integer
		' Saved rows are stored from index 1, so these arrays hold at most 1000 rows; index 0 is
		' not used.
		Dim own_lst_data_code(1000) As String
		Dim own_lst_data_day(1000) As String
		Dim own_lst_data_time(1000) As String
		Dim own_lst_list_count As Short
		Dim meigara_day, meigara_time, meigara_setday As String
		Dim meigara_price As Integer
		Dim data_output As Integer
		Dim output_filename_ton As String
		
		
		own_lst_list_count = 0
		' The piece of the list file name that token puts in kabutasdata(1) becomes the base of
		' the log file name, with "_持ち株情報変化経過.txt" appended.
		token(filename, ".", kabutasdata, k)
		
		
		output_filename_ton = kabutasdata(1) & "_持ち株情報変化経過.txt"
		' FreeFile is called right before each FileOpen because it returns the lowest unused
		' number; two calls in a row with no open between them would return the same number.
		data_output = FreeFile
		' Append mode makes the log grow across calls. It stays open for the whole rewrite and is
		' closed in the Finally block.
		FileOpen(data_output, output_filename_ton, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
		Try
		' On a first run the list file may not exist; then no stamps are loaded and every holding
		' written gets fresh ones.
		If Dir(filename) <> "" Then
			own_senr = FreeFile
			FileOpen(own_senr, filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
			Do While EOF(own_senr) = False
				own_lst_data = LineInput(own_senr)
				token(own_lst_data, ",", kabutasdata, k)
				' A row is kept only if field 1 is a 4-character number, fields 3 and 4 are
				' numeric, and fields 5 and 6 pass IsDate. Header, blank or damaged rows are
				' skipped. Only fields 1, 5 and 6 are stored.
				If (Len(kabutasdata(1)) = 4 And IsNumeric(kabutasdata(1)) And IsNumeric(kabutasdata(3)) And IsNumeric(kabutasdata(4)) And IsDate(kabutasdata(5)) And IsDate(kabutasdata(6))) Then
					own_lst_list_count = own_lst_list_count + 1
					own_lst_data_code(own_lst_list_count) = kabutasdata(1)
					own_lst_data_day(own_lst_list_count) = kabutasdata(5)
					own_lst_data_time(own_lst_list_count) = kabutasdata(6)
				Else
				End If
			Loop 
			FileClose(own_senr)
		Else
		End If
		own_senr = FreeFile
		' Output mode truncates the file, which is why its old contents are read into the arrays
		' first.
		FileOpen(own_senr, filename, OpenMode.Output, OpenAccess.Write)
		For i = 1 To Positionlistcount
			' Each of the five nested branches handles one trade type and runs only when both the
			' position and the argument name that type, so a single call writes one type only.
			If (Positionlist(i).tradeType = "現物売り" And tradeType = "現物売り") Then
				meigara_setday = ""
				meigara_time = ""
				For j = 1 To own_lst_list_count
					' The first saved row with the same code supplies the stamps and is then
					' blanked. If two positions share a code, the second cannot reuse that row and
					' gets fresh stamps unless another saved row matches.
					If (Positionlist(i).meigaracode = own_lst_data_code(j)) Then
						meigara_setday = own_lst_data_day(j)
						meigara_time = own_lst_data_time(j)
						own_lst_data_code(j) = ""
						own_lst_data_day(j) = ""
						own_lst_data_time(j) = ""
						Exit For
					End If
				Next 
				' A missing field 5 becomes the current time in simulation mode and the fixed
				' "07:00:00" otherwise. A missing field 6 becomes today's date.
				If (meigara_setday = "") Then
					If (search2_Command_Simulation = True) Then
						meigara_setday = Format(TimeOfDay, "HH:mm:ss")
					Else
						meigara_setday = "07:00:00"
					End If
				Else
				End If
				If (meigara_time = "") Then
					meigara_time = Format(Today, "yyyy/MM/dd")
				Else
				End If
				If (IsNumeric(Positionlist(i).nowPrice) And IsNumeric(Positionlist(i).positionValue) And IsNumeric(Positionlist(i).Profit) AndAlso Positionlist(i).positionValue <> 0) Then
					' Average price = (nowPrice * qty - Profit) / qty. With 1200, 100 and 5000
					' that is (120000 - 5000) / 100 = 1150. Assigning to an Integer rounds the
					' result. A zero quantity takes the getPrice branch below.
					meigara_price = ((Positionlist(i).nowPrice * Positionlist(i).positionValue) - Positionlist(i).Profit) / Positionlist(i).positionValue
					' Row layout: code, name, price, quantity after fncchardel with ",", field 5,
					' field 6. The log copy adds a yyyy/MM/dd HH:mm:ss stamp at the end.
					own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
					PrintLine(own_senr, own_lst_output_data)
					own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
					PrintLine(data_output, own_lst_data)
				Else
					' If the current figures are not numeric, or the quantity is zero, getPrice is
					' used. If that is not numeric either, the holding is not written, and its
					' saved date is dropped from the list file.
					If IsNumeric(Positionlist(i).getPrice) Then
						meigara_price = Positionlist(i).getPrice
						own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
						PrintLine(own_senr, own_lst_output_data)
						own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
						PrintLine(data_output, own_lst_data)
					Else
					End If
				End If
			Else
				' Same stamp lookup and defaults as the 現物売り branch; only the price formula
				' differs.
				If (Positionlist(i).tradeType = "返済（売埋）" And tradeType = "返済（売埋）") Then
					meigara_setday = ""
					meigara_time = ""
					For j = 1 To own_lst_list_count
						If (Positionlist(i).meigaracode = own_lst_data_code(j)) Then
							meigara_setday = own_lst_data_day(j)
							meigara_time = own_lst_data_time(j)
							own_lst_data_code(j) = ""
							own_lst_data_day(j) = ""
							own_lst_data_time(j) = ""
							Exit For
						End If
					Next 
					If (meigara_setday = "") Then
						If (search2_Command_Simulation = True) Then
							meigara_setday = Format(TimeOfDay, "HH:mm:ss")
						Else
							meigara_setday = "07:00:00"
						End If
					Else
					End If
					If (meigara_time = "") Then
						meigara_time = Format(Today, "yyyy/MM/dd")
					Else
					End If
					If (IsNumeric(Positionlist(i).nowPrice) And IsNumeric(Positionlist(i).positionValue) And IsNumeric(Positionlist(i).Profit) AndAlso Positionlist(i).positionValue <> 0) Then
						' With Deal2_Option item 3 checked, profit per unit is divided by 100 for
						' code "1005" and by 1000 otherwise, then subtracted from nowPrice. For
						' nowPrice 20000, Profit 50000 and quantity 5 this gives 20000 -
						' 50000/5/1000 = 19990. Unchecked, it uses the same formula as 現物売り.
						If Deal2_Option.Item((3)).Checked Then
							If (Positionlist(i).meigaracode = "1005") Then
								meigara_price = Positionlist(i).nowPrice - (Positionlist(i).Profit / Positionlist(i).positionValue / 100)
							Else
								meigara_price = Positionlist(i).nowPrice - (Positionlist(i).Profit / Positionlist(i).positionValue / 1000)
							End If
						Else
							meigara_price = ((Positionlist(i).nowPrice * Positionlist(i).positionValue) - Positionlist(i).Profit) / Positionlist(i).positionValue
						End If
						own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
						PrintLine(own_senr, own_lst_output_data)
						own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
						PrintLine(data_output, own_lst_data)
					Else
						If IsNumeric(Positionlist(i).getPrice) Then
							meigara_price = Positionlist(i).getPrice
							own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
							PrintLine(own_senr, own_lst_output_data)
							own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
							PrintLine(data_output, own_lst_data)
						Else
						End If
					End If
				Else
					' Same steps and the same minus-profit price formula as 現物売り.
					If (Positionlist(i).tradeType = "返済（現引）" And tradeType = "返済（現引）") Then
						meigara_setday = ""
						meigara_time = ""
						For j = 1 To own_lst_list_count
							If (Positionlist(i).meigaracode = own_lst_data_code(j)) Then
								meigara_setday = own_lst_data_day(j)
								meigara_time = own_lst_data_time(j)
								own_lst_data_code(j) = ""
								own_lst_data_day(j) = ""
								own_lst_data_time(j) = ""
								Exit For
							End If
						Next 
						If (meigara_setday = "") Then
							If (search2_Command_Simulation = True) Then
								meigara_setday = Format(TimeOfDay, "HH:mm:ss")
							Else
								meigara_setday = "07:00:00"
							End If
						Else
						End If
						If (meigara_time = "") Then
							meigara_time = Format(Today, "yyyy/MM/dd")
						Else
						End If
						If (IsNumeric(Positionlist(i).nowPrice) And IsNumeric(Positionlist(i).positionValue) And IsNumeric(Positionlist(i).Profit) AndAlso Positionlist(i).positionValue <> 0) Then
							meigara_price = ((Positionlist(i).nowPrice * Positionlist(i).positionValue) - Positionlist(i).Profit) / Positionlist(i).positionValue
							own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
							PrintLine(own_senr, own_lst_output_data)
							own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
							PrintLine(data_output, own_lst_data)
						Else
							If IsNumeric(Positionlist(i).getPrice) Then
								meigara_price = Positionlist(i).getPrice
								own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
								PrintLine(own_senr, own_lst_output_data)
								own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
								PrintLine(data_output, own_lst_data)
							Else
							End If
						End If
					Else
						' Same stamp handling as the branches above.
						If (Positionlist(i).tradeType = "返済（買埋）" And tradeType = "返済（買埋）") Then
							meigara_setday = ""
							meigara_time = ""
							For j = 1 To own_lst_list_count
								If (Positionlist(i).meigaracode = own_lst_data_code(j)) Then
									meigara_setday = own_lst_data_day(j)
									meigara_time = own_lst_data_time(j)
									own_lst_data_code(j) = ""
									own_lst_data_day(j) = ""
									own_lst_data_time(j) = ""
									Exit For
								End If
							Next 
							If (meigara_setday = "") Then
								If (search2_Command_Simulation = True) Then
									meigara_setday = Format(TimeOfDay, "HH:mm:ss")
								Else
									meigara_setday = "07:00:00"
								End If
							Else
							End If
							If (meigara_time = "") Then
								meigara_time = Format(Today, "yyyy/MM/dd")
							Else
							End If
							If (IsNumeric(Positionlist(i).nowPrice) And IsNumeric(Positionlist(i).positionValue) And IsNumeric(Positionlist(i).Profit) AndAlso Positionlist(i).positionValue <> 0) Then
								' Mirrors 返済（売埋） with the sign flipped, so profit is added. With
								' the option checked, 20000 + 50000/5/1000 = 20010. Unchecked,
								' (1200*100 + 5000)/100 = 1250.
								If Deal2_Option.Item((3)).Checked Then
									If (Positionlist(i).meigaracode = "1005") Then
										meigara_price = Positionlist(i).nowPrice + (Positionlist(i).Profit / Positionlist(i).positionValue / 100)
									Else
										meigara_price = Positionlist(i).nowPrice + (Positionlist(i).Profit / Positionlist(i).positionValue / 1000)
									End If
								Else
									meigara_price = ((Positionlist(i).nowPrice * Positionlist(i).positionValue) + Positionlist(i).Profit) / Positionlist(i).positionValue
								End If
								own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
								PrintLine(own_senr, own_lst_output_data)
								own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
								PrintLine(data_output, own_lst_data)
							Else
								If IsNumeric(Positionlist(i).getPrice) Then
									meigara_price = Positionlist(i).getPrice
									own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
									PrintLine(own_senr, own_lst_output_data)
									own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
									PrintLine(data_output, own_lst_data)
								Else
								End If
							End If
						Else
							' Same stamp handling as the branches above.
							If (Positionlist(i).tradeType = "返済（現渡）" And tradeType = "返済（現渡）") Then
								meigara_setday = ""
								meigara_time = ""
								For j = 1 To own_lst_list_count
									If (Positionlist(i).meigaracode = own_lst_data_code(j)) Then
										meigara_setday = own_lst_data_day(j)
										meigara_time = own_lst_data_time(j)
										own_lst_data_code(j) = ""
										own_lst_data_day(j) = ""
										own_lst_data_time(j) = ""
										Exit For
									End If
								Next 
								If (meigara_setday = "") Then
									If (search2_Command_Simulation = True) Then
										meigara_setday = Format(TimeOfDay, "HH:mm:ss")
									Else
										meigara_setday = "07:00:00"
									End If
								Else
								End If
								If (meigara_time = "") Then
									meigara_time = Format(Today, "yyyy/MM/dd")
								Else
								End If
								If (IsNumeric(Positionlist(i).nowPrice) And IsNumeric(Positionlist(i).positionValue) And IsNumeric(Positionlist(i).Profit) AndAlso Positionlist(i).positionValue <> 0) Then
									' Profit is added back, as in 返済（買埋） with the option
									' unchecked: nowPrice 1200, quantity 100 and Profit 5000 give
									' 1250.
									meigara_price = ((Positionlist(i).nowPrice * Positionlist(i).positionValue) + Positionlist(i).Profit) / Positionlist(i).positionValue
									own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
									PrintLine(own_senr, own_lst_output_data)
									own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
									PrintLine(data_output, own_lst_data)
								Else
									If IsNumeric(Positionlist(i).getPrice) Then
										meigara_price = Positionlist(i).getPrice
										own_lst_output_data = Positionlist(i).meigaracode & "," & Positionlist(i).meigara & "," & meigara_price & "," & fncchardel(Positionlist(i).positionValue, ",") & "," & meigara_setday & "," & meigara_time
										PrintLine(own_senr, own_lst_output_data)
										own_lst_data = own_lst_output_data & "," & Format(Now, "yyyy/MM/dd HH:mm:ss")
										PrintLine(data_output, own_lst_data)
									Else
									End If
								End If
							Else
							End If
						End If
					End If
				End If
			End If
		Next 
		Finally
		' own_senr stays 0 until FreeFile gives it a number, so an error before then closes only
		' the log. An error part way through reading or writing still closes both files here.
		If own_senr <> 0 Then FileClose(own_senr)
		FileClose(data_output)
		End Try
	End Sub
	
	''' <summary>
	''' Opens the file, appends one line and closes it on every call, so the file is not held open
	''' between calls. Shared access lets other code open the file meanwhile.
	''' </summary>
	Private Sub position_lst_output_simulation_add(ByRef filename As String, ByRef data As String)
		Dim data_output As Integer
		data_output = FreeFile
		FileOpen(data_output, filename, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
		PrintLine(data_output, data)
		FileClose(data_output)
	End Sub
End Class
