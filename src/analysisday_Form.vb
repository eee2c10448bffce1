' Lets the user choose an evaluation date range and writes every day in it except Sundays to
' evaluation_day.txt under EvaluationPath, one yyyy/MM/dd date per line. The chosen range is kept
' in the shared SaveDateTimePicker1 and SaveDateTimePicker2 values, which the Load handler
' restores next time. Command1 closes without writing anything.
Option Strict Off
Option Explicit On
Friend Class analysisday_Form
	Inherits System.Windows.Forms.Form
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
		
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim file As String
		Dim filenum As Integer
		Dim appointday As Double
        Dim st, fn As Date



        ' The pickers are ordered so the loop always runs forward, whichever picker holds the
        ' earlier date.
        If DateTimePicker1.Value > DateTimePicker2.Value Then
            st = DateTimePicker2.Value
            fn = DateTimePicker1.Value
        Else
            st = DateTimePicker1.Value
            fn = DateTimePicker2.Value
        End If

        SaveDateTimePicker1 = st
        SaveDateTimePicker2 = fn

		file = EvaluationPath & "evaluation_day.txt"
		filenum = FreeFile
		' Output mode replaces any earlier list rather than appending to it.
		FileOpen(filenum, file, OpenMode.Output, OpenAccess.Write)

        ' Each step of 1 is one day, and the picker times are carried along, so the end day is
        ' written only if its time of day is not earlier than the start's.
        For appointday = st.ToOADate To fn.ToOADate
            ' Sunday is detected by the day of the week, so it is skipped under any culture.
            If Date.FromOADate(appointday).DayOfWeek = DayOfWeek.Sunday Then
            Else
                PrintLine(filenum, Date.FromOADate(appointday).ToString("yyyy/MM/dd"))
            End If
        Next

        FileClose(filenum)

		Me.Close()
	End Sub
	
	Private Sub analysisday_Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Equal saved values, such as two unset ones, show today in both pickers.
        If SaveDateTimePicker1 = SaveDateTimePicker2 Then
            DateTimePicker1.Value = Today
            DateTimePicker2.Value = Today
        Else
            DateTimePicker1.Value = SaveDateTimePicker1
            DateTimePicker2.Value = SaveDateTimePicker2
        End If

        Me.Text = "株てくおーと（システム評価日付設定）"
		
		Label0.Text = "評価開始日："
		Label1.Text = "評価終了日："
	End Sub
	
	''' <summary>
	''' Cancel is written back unchanged, so closing is never blocked.
	''' </summary>
	Private Sub analysisday_Form_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		eventArgs.Cancel = Cancel
	End Sub
End Class
