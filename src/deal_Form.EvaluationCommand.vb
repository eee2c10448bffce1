' Rebuilds the dated AUTO_DEAL_SUCCESS result files when the evaluation button is clicked. It
' first snapshots every .txt file in the evaluation folder into the old-data folder, then works
' out which days to cover. It then runs four file categories in a fixed order: plain, SIMULATION,
' CALVAFENDUMMY_SIMULATION and TICKDATA_SIMULATION. The day list comes from evaluation_day.txt
' when that file exists; otherwise a two-day window is taken from the clock, and each category's
' two day files are merged into one file named with the output day. For each category, every
' covered day gets its _2 file appended, is recorded in a buy/sell-day list and is passed to
' GetSystemEvaluation and GetSystemEvaluationNgCheck, after which PutSystemEvaluation runs once.
' The tick-data pass also hands per-day analysis files to GetAnalysisSelectItem and ends with
' PutAnalysisSelectItem.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	Private Sub evaluation_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles evaluation_Command.Click
		Dim StrSdinfo As String
		Dim Evaluationfn As Integer
		Dim Evaluationtodayfn As Integer
		Dim EvaluationBuysellDayFile As String
		Dim EvaluationBuysellDayFn As Integer
		Dim EvaluationBuysellDayLoop As Short
		' Covered days from index 1 upwards, with index 0 unused. The file-driven branch holds
		' every date it reads, and the clock-based branch holds exactly two.
		Dim EvaluationBuysellDayDate() As Date
		Dim EvaluationBuysellDayFileInfo As System.IO.FileInfo
		Dim EvaluationBuysellDayFileLength As Long
		' Indexes from 1 hold one category's merged lines and index 0 is unused. The buffer
		' starts at 5000 entries and grows when a category needs more.
		Dim Evaluationwork() As String = New String(5000) {}
		Dim EvaluationCount, i As Integer
		Dim EvaluationTodayYMD As String
		Dim EvaluationDirectory As String
		Dim EvaluationOldDataFiles As String()
		Dim EvaluationOldFile As String
		Dim EvaluationFiles As String()
		Dim EvaluationFile As String
		Dim EvaluationOldDirectory As String
		Dim EvaluationOldFileName As String
		Dim EvaluationOldDataDeleteFiles As String
		Dim EvaluationFilenamedk As String
		Dim EvaluationFilename2 As String
		Dim EvaluationFileSearch As String
		Dim localtoken(10) As String

		' The button stays disabled for the whole run and is re-enabled both after the last step
		' and in the Catch block, so it cannot be clicked again until this run ends.
		evaluation_Command.Enabled = False

		Try
		' Both folder values are joined to file names by plain string concatenation throughout, so
		' each must already end with a directory separator.
		EvaluationDirectory = EvaluationPath
		EvaluationOldDirectory = EvaluationCurrentOldDataPath

		EvaluationOldDataDeleteFiles = "*.txt"
		' Every .txt file in the old-data folder is deleted before the copy below, so afterwards
		' that folder holds only this run's snapshot of the evaluation folder; files with other
		' extensions are left alone.
		EvaluationOldDataFiles = System.IO.Directory.GetFiles(EvaluationOldDirectory, EvaluationOldDataDeleteFiles)
		System.Array.Sort(EvaluationOldDataFiles)

		Dim i64 As Short
		Dim EvaluationCreateDate As String
		For Each EvaluationOldFile In EvaluationOldDataFiles
			System.IO.File.Delete(EvaluationOldFile)
		Next EvaluationOldFile


		EvaluationFileSearch = "*.txt"
		EvaluationFiles = System.IO.Directory.GetFiles(EvaluationDirectory, EvaluationFileSearch)
		System.Array.Sort(EvaluationFiles)

		For Each EvaluationFile In EvaluationFiles
			' After the path is split on backslashes, localtoken(i64) is used as the bare file
			' name under the old-data folder.
			token(EvaluationFile, "\", localtoken, i64)
			EvaluationOldFileName = EvaluationOldDirectory & localtoken(i64)
			System.IO.File.Copy(EvaluationFile, EvaluationOldFileName, True)
		Next EvaluationFile

		' Output day used in the merged, list and result file names; the clock-based branch below
		' may move it back one day.
		EvaluationTodayYMD = Format(Today, "yyyyMMdd")

		EvaluationBuysellDayFile = EvaluationPath & "evaluation_day.txt"

		EvaluationBuysellDayLoop = 0

		If Dir(EvaluationBuysellDayFile) <> "" Then
			' Index 1 is seeded with Today only as a fallback. The first date line read overwrites
			' it, because the counter becomes 1 before that store.
			ReDim EvaluationBuysellDayDate(EvaluationBuysellDayLoop + 1)
			EvaluationBuysellDayDate(EvaluationBuysellDayLoop + 1) = Today

			EvaluationBuysellDayFn = FreeFile()
			FileOpen(EvaluationBuysellDayFn, EvaluationBuysellDayFile, OpenMode.Input, OpenAccess.Read)
			Do While Not EOF(EvaluationBuysellDayFn)
				StrSdinfo = LineInput(EvaluationBuysellDayFn)
				' Lines that are not dates are skipped. A kept line is stored, in file order,
				' through an implicit String-to-Date conversion that Option Strict Off allows.
				If IsDate(StrSdinfo) Then
					EvaluationBuysellDayLoop = EvaluationBuysellDayLoop + 1
					ReDim Preserve EvaluationBuysellDayDate(EvaluationBuysellDayLoop)
					EvaluationBuysellDayDate(EvaluationBuysellDayLoop) = StrSdinfo
				Else

				End If
			Loop
			FileClose(EvaluationBuysellDayFn)

			' Example: three date lines give a count of 3, so start is the first date and end is
			' the third. With no date lines the count stays 0 and Max makes the end index 1, so
			' start and end are both Today and the day loops further down run zero times. This
			' branch never runs the two-day merge in the Else part.
			EvaluationStartDate = EvaluationBuysellDayDate(1)
			EvaluationEndDate = EvaluationBuysellDayDate(Math.Max(EvaluationBuysellDayLoop, 1))
		Else
			' Clock-based window of exactly two days at indexes 1 and 2; the merge code and
			' EvaluationHasDayPrefix rely on both being present.
			EvaluationBuysellDayLoop = 1

			ReDim EvaluationBuysellDayDate(EvaluationBuysellDayLoop)
			' The test compares zero-padded HH:mm strings, which sort like times. The >= "00:00"
			' half is always true, so only the 09:00 bound decides. At 08:30 the window is
			' yesterday and today; at 10:00 it is today and tomorrow.
			If Format(Now, "HH:mm") >= "00:00" And Format(Now, "HH:mm") < "09:00" Then
				EvaluationBuysellDayDate(EvaluationBuysellDayLoop) = Today.AddDays(-1)
			Else
				EvaluationBuysellDayDate(EvaluationBuysellDayLoop) = Today
			End If

			EvaluationBuysellDayLoop = EvaluationBuysellDayLoop + 1
			ReDim Preserve EvaluationBuysellDayDate(EvaluationBuysellDayLoop)
			If Format(Now, "HH:mm") >= "00:00" And Format(Now, "HH:mm") < "09:00" Then
				EvaluationBuysellDayDate(EvaluationBuysellDayLoop) = Today
			Else
				EvaluationBuysellDayDate(EvaluationBuysellDayLoop) = Today.AddDays(1)
			End If

			EvaluationStartDate = EvaluationBuysellDayDate(1)
			EvaluationEndDate = EvaluationBuysellDayDate(EvaluationBuysellDayLoop)

			' This 07:00 bound is inclusive and differs from the 09:00 bound above. At 06:00 the
			' output day is yesterday (window day 1), at 08:00 it stays today (window day 2), and
			' at 10:00 it is today (window day 1). In every case the output day equals one of the
			' two window days.
			If Format(Now, "HH:mm") >= "00:00" And Format(Now, "HH:mm") <= "07:00" Then
				EvaluationTodayYMD = Format(Today.AddDays(-1), "yyyyMMdd")
			Else
			End If

			' Each of the four categories below follows one pattern: read the day-1 and day-2
			' files into Evaluationwork, delete each file after reading it, then write all the
			' lines to one file named with the output day.
			EvaluationCount = 0

			'[ 2021/04 ext
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					' Lines that already begin with either window day and a space are kept as they
					' are. Any other line gets this file's own day stamped in front, so after the
					' merge every line shows which day it came from.
					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(1), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					' Example: the 5001st line finds UBound 5000, so the buffer is resized to
					' 10000 with its contents kept. Because index 0 is unused, the number of lines
					' it can hold equals UBound.
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				' The source is deleted right after reading and before the merged file is written.
				' Since the output day always matches one window day, reversing that order would
				' delete the freshly written merged file.
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(2), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			' Nothing is written when neither day file existed or both were empty. Output mode
			' truncates, so the merged file replaces anything already stored under the output-day
			' name.
			If EvaluationCount >= 1 Then
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
				Evaluationtodayfn = FreeFile()
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Output, OpenAccess.Write)
				For i = 1 To EvaluationCount
					PrintLine(Evaluationtodayfn, Evaluationwork(i))
				Next i
				FileClose(Evaluationtodayfn)
			Else
			End If

			' The count is reset but the buffer is not cleared. Entries past the new count are
			' stale, and they are never written because each write loop stops at the count.
			EvaluationCount = 0

			' SIMULATION files go through the same read, stamp, delete and write steps.
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(1), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(2), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If EvaluationCount >= 1 Then
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
				Evaluationtodayfn = FreeFile()
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Output, OpenAccess.Write)
				For i = 1 To EvaluationCount
					PrintLine(Evaluationtodayfn, Evaluationwork(i))
				Next i
				FileClose(Evaluationtodayfn)
			Else
			End If


			EvaluationCount = 0

			' For every category, the Dir probe and the FileOpen build the same name separately,
			' so a change to one of them must be made to both.
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(1), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(2), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If EvaluationCount >= 1 Then
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
				Evaluationtodayfn = FreeFile()
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Output, OpenAccess.Write)
				For i = 1 To EvaluationCount
					PrintLine(Evaluationtodayfn, Evaluationwork(i))
				Next i
				FileClose(Evaluationtodayfn)
			Else
			End If

			EvaluationCount = 0

			' TICKDATA_SIMULATION files are the last category merged here; the tick-data pass
			' further down probes their per-day names again.
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(1), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(1), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt") <> "" Then
				Evaluationtodayfn = FreeFile()

				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(2), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Input, OpenAccess.Read)

				Do While Not EOF(Evaluationtodayfn)

					StrSdinfo = LineInput(Evaluationtodayfn)

					If Not EvaluationHasDayPrefix(StrSdinfo, EvaluationBuysellDayDate) Then StrSdinfo = Format(EvaluationBuysellDayDate(2), "yyyy/MM/dd") & " " & StrSdinfo

					EvaluationCount = EvaluationCount + 1
					If EvaluationCount > UBound(Evaluationwork) Then ReDim Preserve Evaluationwork(UBound(Evaluationwork) * 2)
					Evaluationwork(EvaluationCount) = StrSdinfo
				Loop

				FileClose(Evaluationtodayfn)
				System.IO.File.Delete(EvaluationFilenamedk)
			Else
			End If

			If EvaluationCount >= 1 Then
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
				Evaluationtodayfn = FreeFile()
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Output, OpenAccess.Write)
				For i = 1 To EvaluationCount
					PrintLine(Evaluationtodayfn, Evaluationwork(i))
				Next i
				FileClose(Evaluationtodayfn)
			Else
			End If

		End If

		'刷新時のスイング売買データ取得内容をクリア
		EvaluationFilenamedk = EvaluationPath & "スイング売買データ.txt"
		' The swing data file in the evaluation folder is removed on every run, in both day-list
		' branches, before any category pass starts.
		If Dir(EvaluationFilenamedk) <> "" Then
			Kill(EvaluationFilenamedk)
		Else
		End If

		'約定日・銘柄のリストにNGチェック

		EvaluationNgCheck = False

		' The NG flag and the two shared counters are reset before each category's pass, so each
		' category's GetSystemEvaluation and GetSystemEvaluationNgCheck calls begin with them at
		' False and zero.
		AUTO_DEAL_LIST_COUNT = 0
		EvaluationCodeCount = 0

		' This category's buy/sell-day list is named with the output day. It is opened in Output
		' mode, so it starts empty before the day loop fills it.
		EvaluationBuysellDayFile = EvaluationPath & "AUTO_DEAL_SUCCESS_BUY_SELL_DAY_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
		EvaluationBuysellDayFn = FreeFile()
		FileOpen(EvaluationBuysellDayFn, EvaluationBuysellDayFile, OpenMode.Output, OpenAccess.Write)
		' Walks the covered days in order. With the file-driven list that is every date read, and
		' when none were read the loop does not run.
		For i = 1 To EvaluationBuysellDayLoop

			'[ 2021/04 ext
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt") <> "" Then
				Evaluationfn = FreeFile()
				EvaluationFilename2 = EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt"
				FileOpen(Evaluationfn, EvaluationFilename2, OpenMode.Input, OpenAccess.Read)

				Evaluationtodayfn = FreeFile()
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt"
				' Append mode creates the main file when it is absent. A window day whose main
				' file was deleted by the merge above therefore gets that file back here, holding
				' only the _2 lines.
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Append, OpenAccess.Write)

				Do While Not EOF(Evaluationfn)
					StrSdinfo = LineInput(Evaluationfn)
					PrintLine(Evaluationtodayfn, StrSdinfo)
				Loop
				FileClose(Evaluationtodayfn)
				FileClose(Evaluationfn)
				' Both handles are closed before the delete, because Windows will not remove a
				' file that is still open.
				System.IO.File.Delete(EvaluationFilename2)
			Else

			End If

			' Only days that now have a main file are listed, and the check comes after the _2
			' append so a day with only a _2 file is listed too. Example: window days yesterday
			' and today, with only today's file present, give a one-line list holding today as
			' yyyy/MM/dd.
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt") <> "" Then
				StrSdinfo = Format(EvaluationBuysellDayDate(i), "yyyy/MM/dd")
				PrintLine(EvaluationBuysellDayFn, StrSdinfo)
			Else

			End If
			' Both calls receive the day and the category prefix. They run for every covered day,
			' whether or not that day's file exists, with the NG check second.
			GetSystemEvaluation(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_")

			GetSystemEvaluationNgCheck(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_")

		Next i

		FileClose(EvaluationBuysellDayFn)

		' The length is read after the list is closed. A zero length means no day was listed, and
		' the empty list is deleted so no zero-length file stays under the output-day name.
		EvaluationBuysellDayFileInfo = New System.IO.FileInfo(EvaluationBuysellDayFile)
		EvaluationBuysellDayFileLength = EvaluationBuysellDayFileInfo.Length
		If EvaluationBuysellDayFileLength = 0 Then
			Kill(EvaluationBuysellDayFile)
		Else
		End If
		' Called once per category, after all days, with the prefix and the output day.
		PutSystemEvaluation(EvaluationPath & "AUTO_DEAL_SUCCESS_", EvaluationTodayYMD)

		EvaluationNgCheck = False

		AUTO_DEAL_LIST_COUNT = 0
		EvaluationCodeCount = 0

		' The SIMULATION and CALVAFENDUMMY_SIMULATION passes repeat the steps above with their own
		' prefix and list name. A change to one pass usually has to be made in all four.
		EvaluationBuysellDayFile = EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_BUY_SELL_DAY_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
		EvaluationBuysellDayFn = FreeFile()
		FileOpen(EvaluationBuysellDayFn, EvaluationBuysellDayFile, OpenMode.Output, OpenAccess.Write)
		For i = 1 To EvaluationBuysellDayLoop

			'[ 2021/04 ext
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt") <> "" Then
				Evaluationfn = FreeFile()
				EvaluationFilename2 = EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt"
				FileOpen(Evaluationfn, EvaluationFilename2, OpenMode.Input, OpenAccess.Read)

				Evaluationtodayfn = FreeFile()
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Append, OpenAccess.Write)

				Do While Not EOF(Evaluationfn)
					StrSdinfo = LineInput(Evaluationfn)
					PrintLine(Evaluationtodayfn, StrSdinfo)
				Loop
				FileClose(Evaluationtodayfn)
				FileClose(Evaluationfn)
				System.IO.File.Delete(EvaluationFilename2)
			Else

			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt") <> "" Then
				StrSdinfo = Format(EvaluationBuysellDayDate(i), "yyyy/MM/dd")
				PrintLine(EvaluationBuysellDayFn, StrSdinfo)
			Else

			End If
			GetSystemEvaluation(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_")

			GetSystemEvaluationNgCheck(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_")

		Next i

		FileClose(EvaluationBuysellDayFn)

		EvaluationBuysellDayFileInfo = New System.IO.FileInfo(EvaluationBuysellDayFile)
		EvaluationBuysellDayFileLength = EvaluationBuysellDayFileInfo.Length
		If EvaluationBuysellDayFileLength = 0 Then
			Kill(EvaluationBuysellDayFile)
		Else
		End If
		PutSystemEvaluation(EvaluationPath & "AUTO_DEAL_SUCCESS_SIMULATION_", EvaluationTodayYMD)

		EvaluationNgCheck = False

		AUTO_DEAL_LIST_COUNT = 0
		EvaluationCodeCount = 0

		EvaluationBuysellDayFile = EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_BUY_SELL_DAY_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
		EvaluationBuysellDayFn = FreeFile()
		FileOpen(EvaluationBuysellDayFn, EvaluationBuysellDayFile, OpenMode.Output, OpenAccess.Write)
		For i = 1 To EvaluationBuysellDayLoop

			'[ 2021/04 ext
			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt") <> "" Then
				Evaluationfn = FreeFile()
				EvaluationFilename2 = EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt"
				FileOpen(Evaluationfn, EvaluationFilename2, OpenMode.Input, OpenAccess.Read)

				Evaluationtodayfn = FreeFile()
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Append, OpenAccess.Write)

				Do While Not EOF(Evaluationfn)
					StrSdinfo = LineInput(Evaluationfn)
					PrintLine(Evaluationtodayfn, StrSdinfo)
				Loop
				FileClose(Evaluationtodayfn)
				FileClose(Evaluationfn)
				System.IO.File.Delete(EvaluationFilename2)
			Else

			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt") <> "" Then
				StrSdinfo = Format(EvaluationBuysellDayDate(i), "yyyy/MM/dd")
				PrintLine(EvaluationBuysellDayFn, StrSdinfo)
			Else

			End If
			GetSystemEvaluation(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_")

			GetSystemEvaluationNgCheck(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_")

		Next i

		FileClose(EvaluationBuysellDayFn)

		EvaluationBuysellDayFileInfo = New System.IO.FileInfo(EvaluationBuysellDayFile)
		EvaluationBuysellDayFileLength = EvaluationBuysellDayFileInfo.Length
		If EvaluationBuysellDayFileLength = 0 Then
			Kill(EvaluationBuysellDayFile)
		Else
		End If
		PutSystemEvaluation(EvaluationPath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_", EvaluationTodayYMD)

		EvaluationNgCheck = False

		AUTO_DEAL_LIST_COUNT = 0
		EvaluationCodeCount = 0


		'### 2021.11.29 select item
		'select item delete
		EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SELECT_ITEM_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
		' The select-item file for the output day is deleted before the tick-data day loop, so no
		' file of that name from an earlier run exists while the loop runs.
		If Dir(EvaluationFilenamedk) <> "" Then
			Kill(EvaluationFilenamedk)
		End If

		' Tick-data pass: the same per-day steps as the other three, plus the analysis-file
		' collection inside the loop and an extra copy of the list after it.
		EvaluationBuysellDayFile = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_BUY_SELL_DAY_" & CalvafencompanyidCharacter & EvaluationTodayYMD & ".txt"
		EvaluationBuysellDayFn = FreeFile()
		FileOpen(EvaluationBuysellDayFn, EvaluationBuysellDayFile, OpenMode.Output, OpenAccess.Write)
		For i = 1 To EvaluationBuysellDayLoop

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt") <> "" Then
				Evaluationfn = FreeFile()
				EvaluationFilename2 = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_2.txt"
				FileOpen(Evaluationfn, EvaluationFilename2, OpenMode.Input, OpenAccess.Read)

				Evaluationtodayfn = FreeFile()
				EvaluationFilenamedk = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt"
				FileOpen(Evaluationtodayfn, EvaluationFilenamedk, OpenMode.Append, OpenAccess.Write)

				Do While Not EOF(Evaluationfn)
					StrSdinfo = LineInput(Evaluationfn)
					PrintLine(Evaluationtodayfn, StrSdinfo)
				Loop
				FileClose(Evaluationtodayfn)
				FileClose(Evaluationfn)
				System.IO.File.Delete(EvaluationFilename2)
			Else

			End If

			If Dir(EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & ".txt") <> "" Then
				StrSdinfo = Format(EvaluationBuysellDayDate(i), "yyyy/MM/dd")
				PrintLine(EvaluationBuysellDayFn, StrSdinfo)
			Else

			End If
			GetSystemEvaluation(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_")

			GetSystemEvaluationNgCheck(EvaluationBuysellDayDate(i), EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_")


			'銘柄分析結果の取得
			EvaluationFileSearch = "ANALYSIS_ITEM_DATA_TICKDATA_SIMULATION_" & Format(EvaluationBuysellDayDate(i), "yyyyMMdd") & "_*"
			EvaluationFiles = System.IO.Directory.GetFiles(EvaluationPath, EvaluationFileSearch)
			System.Array.Sort(EvaluationFiles)

			For Each EvaluationFile In EvaluationFiles
				' Each file is passed together with the day in a year/month/day format that
				' differs from the other stamps, and with the output day.
				GetAnalysisSelectItem(EvaluationFile, Format(EvaluationBuysellDayDate(i), "yyyy年MM月dd日"), EvaluationTodayYMD)
			Next EvaluationFile

		Next i

		FileClose(EvaluationBuysellDayFn)

		EvaluationBuysellDayFileInfo = New System.IO.FileInfo(EvaluationBuysellDayFile)
		EvaluationBuysellDayFileLength = EvaluationBuysellDayFileInfo.Length
		' An empty tick-data list is deleted as in the other passes. A non-empty one is also
		' copied under a second name built from a three-character numeric code.
		If EvaluationBuysellDayFileLength = 0 Then
			Kill(EvaluationBuysellDayFile)
		Else
			'2021.12.25
			EvaluationFileSearch = "簡易分析実行日付_*"
			' The first file in sorted order whose split gives three numeric trailing characters
			' supplies that code, and the files after it are not checked.
			EvaluationFiles = System.IO.Directory.GetFiles(EvaluationPath, EvaluationFileSearch)
			System.Array.Sort(EvaluationFiles)
			' Fallback code for the copy's name. It is used when no matching file gives a numeric
			' value, including when nothing matches the search at all.
			EvaluationCreateDate = "xxx"
			For Each EvaluationFile In EvaluationFiles
				' Splits on the full-width closing parenthesis and takes the last three characters
				' of localtoken(1). The whole path is split, so that piece also contains the
				' folder path.
				token(EvaluationFile, "）", localtoken, i64)
				If (IsNumeric(VB.Right(localtoken(1), 3))) Then
					EvaluationCreateDate = VB.Right(localtoken(1), 3)
					Exit For
				End If
			Next EvaluationFile
			EvaluationOldFileName = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_BUY_SELL_DAY_rss_analysis_day_" & EvaluationCreateDate & ".txt"
			' The copy overwrites any earlier copy with the same code, and the original list file
			' stays in place.
			System.IO.File.Copy(EvaluationBuysellDayFile, EvaluationOldFileName, True)
		End If
		' Tick-data results are written here. PutAnalysisSelectItem then runs with the same prefix
		' and output day, after every covered day's analysis files have been passed to
		' GetAnalysisSelectItem.
		PutSystemEvaluation(EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_", EvaluationTodayYMD)

		'銘柄分析結果の更新
		PutAnalysisSelectItem(EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_", EvaluationTodayYMD)

		' Reached only when every step above has completed without an exception.
		evaluation_Command.Enabled = True
		Catch
			' A zero handle variable was never assigned in this run. Nonzero handles are passed to
			' FileClose before the button is re-enabled.
			If Evaluationfn > 0 Then FileClose(Evaluationfn)
			If Evaluationtodayfn > 0 Then FileClose(Evaluationtodayfn)
			If EvaluationBuysellDayFn > 0 Then FileClose(EvaluationBuysellDayFn)
			evaluation_Command.Enabled = True
			' Throw with no argument rethrows the original exception with its stack trace, so the
			' failure still reaches the caller after the cleanup.
			Throw
		End Try
	End Sub

	''' <summary>
	''' Precondition: DayDates must have index 2. Only the two-day window guarantees that, and only
	''' that branch calls this function. The prefix comes from the same Format call that stamps
	''' lines, so a stamped line always matches, while a line carrying another date, or a date
	''' without the trailing space, counts as unstamped.
	''' </summary>
	Private Function EvaluationHasDayPrefix(ByVal ResultLine As String, ByVal DayDates() As Date) As Boolean
		Return ResultLine.StartsWith(Format(DayDates(1), "yyyy/MM/dd") & " ", StringComparison.Ordinal) OrElse ResultLine.StartsWith(Format(DayDates(2), "yyyy/MM/dd") & " ", StringComparison.Ordinal)
	End Function
End Class
