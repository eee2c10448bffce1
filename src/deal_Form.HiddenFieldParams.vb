' Builds a URL query string from the hidden form fields in HTML text, for a list of parameter
' names the caller supplies. Each function splits the text on line feeds, then splits each line on
' ">" into tags, then breaks each tag into elements with fnchidden. It then looks for name="X"
' next to type="hidden" for every X in parm(1..parmcount). Each value found is appended as
' X=encoded, stored raw in outvalue(m), and counted in the shared getparmcount, so parm and
' parmcount must be filled before any call. The three variants differ in the quote character they
' expect and in when they stop.
Option Strict Off
Option Explicit On
Imports System.Web
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	
	
	
	
	
	
	''' <summary>
	''' Returns "" when no requested hidden field is found. A field that appears more than once is
	''' appended and counted each time, and outvalue keeps the last value.
	''' </summary>
	Private Function fncGetSendParm(ByRef data As String) As String
		Dim getparm(10000) As String
		Dim row(1000) As String
		Dim Element(1000) As String
		Dim out(1000) As String
		Dim j, i, k, L, m As Short
		Dim getseqcount, rowseqcount, outcount, sendcount As Short
		Dim putname As String
		Dim getflag As Boolean
		
		fncGetSendParm = ""
		' Reset here so getparmcount reflects only the matches from this call.
		getparmcount = 0
		Call token(data, (Chr(10)), getparm, getseqcount)
		For j = 1 To getseqcount
			Call token(getparm(j), ">", row, rowseqcount)
			For i = 1 To rowseqcount
				Call fnchidden(row(i), Chr(34), Element, outcount)
				For k = 2 To outcount
					
					getflag = False
					For m = 1 To parmcount
						putname = "name=" & Chr(34) & parm(m) & Chr(34)
						
						
						' The type attribute may sit just before or just after the name, and both
						' comparisons ignore case, so TYPE="HIDDEN" NAME="sid" also matches parm
						' "sid".
						If UCase(Element(k)) = UCase(putname) And (UCase(Element(k - 1)) = UCase("type=" & Chr(34) & "hidden" & Chr(34)) Or UCase(Element(k + 1)) = UCase("type=" & Chr(34) & "hidden" & Chr(34))) Then
							getflag = True
							For L = 2 To outcount
								' The value is searched for anywhere in the same tag, not only
								' next to the name, and the first value= element wins.
								If UCase(Mid(Element(L), 1, 6)) = UCase("value=") Then
									' out(2) is taken as the text inside the first pair of double
									' quotes, e.g. value="abc" gives abc.
									Call token(Element(L), Chr(34), out, sendcount)
									If fncGetSendParm = "" Then
										fncGetSendParm = parm(m) & "=" & UrlEncode(out(2))
									Else
										fncGetSendParm = fncGetSendParm & "&" & parm(m) & "=" & UrlEncode(out(2))
									End If
									getparmcount = getparmcount + 1
									outvalue(m) = out(2)
									Exit For
								End If
							Next 
							Exit For
						ElseIf getflag Then 
							Exit For
						End If
					Next 
				Next 
			Next 
		Next 
	End Function
	
	
	
	
	
	''' <summary>
	''' Uses the same matching as fncGetSendParm, but stops scanning once every requested name has
	''' been seen.
	''' </summary>
	Private Function fncGetSendParm4(ByRef data As String) As String
		Dim getparm(10000) As String
		Dim row(1000) As String
		Dim Element(1000) As String
		Dim out(1000) As String
		Dim j, i, k, L, m As Short
		Dim getseqcount, rowseqcount, outcount, sendcount As Short
		Dim putname As String
		Dim getflag As Boolean
		Dim endflag As Boolean = False
		' Indexed 1..parmcount, it marks which names have already been counted so repeats don't
		' inflate getparmcount. A repeat is still appended to the result.
		Dim found(parmcount) As Boolean
		
		fncGetSendParm4 = ""
		getparmcount = 0
		Call token(data, (Chr(10)), getparm, getseqcount)
		For j = 1 To getseqcount
			' A line this short cannot hold both type="hidden" and a name="..." attribute, so it
			' is not tokenized.
			If Len(getparm(j)) < 14 Then
				GoTo NEXTLOOP
			End If
			Call token(getparm(j), ">", row, rowseqcount)
			For i = 1 To rowseqcount
				Call fnchidden(row(i), Chr(34), Element, outcount)
				For k = 2 To outcount
					
					getflag = False
					For m = 1 To parmcount
						putname = "name=" & Chr(34) & parm(m) & Chr(34)
						
						
						If UCase(Element(k)) = UCase(putname) And (UCase(Element(k - 1)) = UCase("type=" & Chr(34) & "hidden" & Chr(34)) Or UCase(Element(k + 1)) = UCase("type=" & Chr(34) & "hidden" & Chr(34))) Then
							getflag = True
							For L = 2 To outcount
								If UCase(Mid(Element(L), 1, 6)) = UCase("value=") Then
									Call token(Element(L), Chr(34), out, sendcount)
									If fncGetSendParm4 = "" Then
										fncGetSendParm4 = parm(m) & "=" & UrlEncode(out(2))
									Else
										fncGetSendParm4 = fncGetSendParm4 & "&" & parm(m) & "=" & UrlEncode(out(2))
									End If
									If Not found(m) Then
										found(m) = True
										getparmcount = getparmcount + 1
									End If
									outvalue(m) = out(2)
									If getparmcount < parmcount Then
										'取得パラメータ数 < パラメータ数
										
									Else
										' endflag is checked after each enclosing loop, so all the
										' loops unwind in turn.
										endflag = True
									End If
									Exit For
								End If
							Next 
							Exit For
						ElseIf getflag Then 
							Exit For
						End If
					Next 
					If endflag Then
						Exit For
					End If
				Next 
				If endflag Then
					Exit For
				End If
			Next 
			' Exits before NEXTLOOP, so the outer line loop ends as well.
			If endflag Then
				Exit For
			End If
NEXTLOOP: 
		Next 
	End Function
	
	
	
	
	
	
	''' <summary>
	''' Handles markup quoted with apostrophes, e.g. name='sid' TYPE='hidden' value='abc', and its
	''' comparisons still ignore case.
	''' </summary>
	Private Function fncGetSendParmx(ByRef data As String) As String
		Dim getparm(10000) As String
		Dim row(1000) As String
		Dim Element(1000) As String
		Dim out(1000) As String
		Dim j, i, k, L, m As Short
		Dim getseqcount, rowseqcount, outcount, sendcount As Short
		Dim putname As String
		Dim getflag As Boolean
		
		fncGetSendParmx = ""
		getparmcount = 0
		Call token(data, (Chr(10)), getparm, getseqcount)
		For j = 1 To getseqcount
			Call token(getparm(j), ">", row, rowseqcount)
			For i = 1 To rowseqcount
				Call fnchidden(row(i), Chr(39), Element, outcount)
				For k = 2 To outcount
					
					getflag = False
					For m = 1 To parmcount
						putname = "name=" & Chr(39) & parm(m) & Chr(39)
						
						
						If UCase(Element(k)) = UCase(putname) And (UCase(Element(k - 1)) = UCase("TYPE=" & Chr(39) & "hidden" & Chr(39)) Or UCase(Element(k + 1)) = UCase("TYPE=" & Chr(39) & "hidden" & Chr(39))) Then
							getflag = True
							For L = 2 To outcount
								If UCase(Mid(Element(L), 1, 6)) = UCase("value=") Then
									' Splits on the apostrophe, so out(2) is the value inside the
									' single quotes.
									Call token(Element(L), Chr(39), out, sendcount)
									If fncGetSendParmx = "" Then
										fncGetSendParmx = parm(m) & "=" & UrlEncode(out(2))
									Else
										fncGetSendParmx = fncGetSendParmx & "&" & parm(m) & "=" & UrlEncode(out(2))
									End If
									getparmcount = getparmcount + 1
									outvalue(m) = out(2)
									Exit For
								End If
							Next 
							Exit For
						ElseIf getflag Then 
							Exit For
						End If
					Next 
				Next 
			Next 
		Next 
	End Function
End Class
