' Reads a comma-separated price file one line at a time, counts the rows that qualify into twelve
' cumulative counter arrays of ten-yen steps, and writes each array as a probability table to a
' second file. SubPriceRangeProbability does all the work in one pass. It opens both files, fills
' the counters while reading the input, prints the twelve tables in a fixed order, and lets the
' Finally block close both files. The first six tables count every qualifying row. The last six
' count only qualifying rows whose value at Index is zero or more.
Option Strict Off
Option Explicit On
Imports AxMSFlexGridLib

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dayindex and Index are positions within the split fields of each line. A row is considered
    ''' only when the field at dayindex reads as a date and the field at Index reads as a number.
    ''' </summary>
    Public Sub SubPriceRangeProbability(ByVal infilename As String, ByVal outfilename As String, ByVal dayindex As Integer, ByVal Index As Integer)
        Dim lin_no As Integer
        Dim lin_no_DetailFile As Integer
        Dim tmp_txt As String
        Dim tmp_line As String
        Dim strarray(10) As String
        Dim strcnt As Short
        ' Each counter array is used from slot 1 to slot 101; slot 0 is never touched. Slot i
        ' stands for a range of (i - 1) * 10 yen, so slot 1 is 0 yen and slot 101 is 1000 yen.
        ' Slot 1 also holds the total that every printed slot is divided by.
        Dim hi01up(101) As Integer
        Dim hi02up(101) As Integer
        Dim hi03up(101) As Integer
        Dim hi04up(101) As Integer
        Dim hi05up(101) As Integer
        Dim hi06up(101) As Integer
        Dim hi0710up(101) As Integer
        Dim hi0711up(101) As Integer
        Dim hi0712up(101) As Integer
        Dim hi0810up(101) As Integer
        Dim hi0811up(101) As Integer
        Dim hi0812up(101) As Integer
        ' Becomes True on the first row whose value at Index is nonzero and is never reset. Rows
        ' before that row are not counted, but every later qualifying row is counted, including
        ' rows whose value is zero.
        Dim tmphanteistrart As Boolean = False
        ' Sets how many slots, counting up from slot 1, each counted row adds 1 to. It is clamped
        ' to 101 before every loop so the index stays inside the arrays.
        Dim max_lin_no As Integer = 0

        ' The input file is opened before the Try, so if this open fails there is nothing for the
        ' Finally block to close.
        lin_no = FreeFile()
        FileOpen(lin_no, infilename, OpenMode.Input, OpenAccess.Read)
        Try

        ' FreeFile is called only after the input file is open, so it returns a different number
        ' from lin_no.
        lin_no_DetailFile = FreeFile()
        ' OpenMode.Output creates the file, or empties it if it already exists, before the tables
        ' are written.
        FileOpen(lin_no_DetailFile, outfilename, OpenMode.Output, OpenAccess.Write)

        Do Until EOF(lin_no)
            tmp_line = LineInput(lin_no)

            ' token receives the line, the comma separator, strarray and strcnt. The fields used
            ' below are then read from strarray by position.
            token(tmp_line, ",", strarray, strcnt)

            ' And does not short-circuit, so both tests run on every line. A line that fails
            ' either test, such as a text header line that fails IsDate, is skipped completely.
            If IsDate(strarray(dayindex)) And IsNumeric(strarray(Index)) = True Then
                ' CDbl only receives text that IsNumeric has already accepted.
                If (CDbl(strarray(Index)) <> 0) Then
                    tmphanteistrart = True
                End If
                If tmphanteistrart = True Then
                    If max_lin_no > 101 Then max_lin_no = 101

                    ' Adding 1 to slots 1 through max_lin_no keeps each array cumulative, so a row
                    ' that reaches slot k also counts in every lower slot. For example, one row
                    ' reaching slot 3 and one reaching slot 1 leave slot 1 at 2, and slots 2 and 3
                    ' at 1.
                    For i As Integer = 1 To max_lin_no
                        hi01up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi02up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi03up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi04up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi05up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi06up(i) += 1
                    Next
                End If

                ' The second group counts the same way, but only for rows after the first nonzero
                ' value whose value at Index is zero or more. Because And does not short-circuit,
                ' CDec runs even before tmphanteistrart is set, though only on text that IsNumeric
                ' has accepted.
                If tmphanteistrart = True And CDec(strarray(Index)) >= 0 Then


                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi0710up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi0711up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi0712up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi0810up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi0811up(i) += 1
                    Next
                    If max_lin_no > 101 Then max_lin_no = 101

                    For i As Integer = 1 To max_lin_no
                        hi0812up(i) += 1
                    Next

                End If

            End If
        Loop

        ' Each table is written as a blank line, a header naming the two prices compared, another
        ' blank line, and then one row per slot until the first empty slot.
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  始値と高値の値幅率  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            ' The scan stops at the first slot holding zero. Because slot 1 is checked first, the
            ' division by hi01up(1) never runs with a zero divisor. Counts never rise as i grows,
            ' so every ratio lies between 0 and 1.
            If hi01up(i) = 0 Then
                Exit For
            End If
            ' Dividing one Integer by another with / gives a Double, so the ratio is not
            ' truncated. Example: with hi01up(1) = 40 and hi01up(3) = 10, row 3 is labelled 20,
            ' right-aligned in four characters by the @@@@ format. Its value is 10 / 40 = 0.25,
            ' passed with 5 to fncFourdownFiveup, with the result multiplied by 100.
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi01up(i) / hi01up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  始値と安値の値幅率  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        ' The stopping rule and row format are the same as in the first table; only the counter
        ' array and the header change.
        For i As Integer = 1 To 101
            If hi02up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi02up(i) / hi02up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  終値と高値の値幅率  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi03up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi03up(i) / hi03up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  終値と安値の値幅率  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi04up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi04up(i) / hi04up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  高値と安値の値幅率  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi05up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi05up(i) / hi05up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  始値と終値の値幅率  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi06up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi06up(i) / hi06up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next
        ' The remaining six tables print the arrays filled only for rows whose value at Index is
        ' zero or more, in order from hi0710up to hi0812up.
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  始値と高値の値幅率（損益がプラス）  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi0710up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi0710up(i) / hi0710up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  始値と安値の値幅率（損益がプラス）  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi0711up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi0711up(i) / hi0711up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  終値と高値の値幅率（損益がプラス）  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi0712up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi0712up(i) / hi0712up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  終値と安値の値幅率（損益がプラス）  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        ' This header and the next two pair with hi0810up, hi0811up and hi0812up, in the order
        ' those arrays were filled.
        For i As Integer = 1 To 101
            If hi0810up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi0810up(i) / hi0810up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  高値と安値の値幅率（損益がプラス）  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        For i As Integer = 1 To 101
            If hi0811up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi0811up(i) / hi0811up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = "****************  始値と終値の値幅率（損益がプラス）  ****************"
        PrintLine(lin_no_DetailFile, tmp_txt)
        tmp_txt = ""
        PrintLine(lin_no_DetailFile, tmp_txt)
        ' This is the last table. After it the Finally block runs, so every table is already
        ' written before either file number is released.
        For i As Integer = 1 To 101
            If hi0812up(i) = 0 Then
                Exit For
            End If
            tmp_txt = Format((i - 1) * 10, "@@@@") & "円以上の値幅になる確率," & fncFourdownFiveup(hi0812up(i) / hi0812up(1), 5) * 100

            PrintLine(lin_no_DetailFile, tmp_txt)
        Next

        Finally
        ' Both files are closed here, after every table has been written or when the work fails.
        FileClose(lin_no)
        FileClose(lin_no_DetailFile)
        End Try
    End Sub

End Class
