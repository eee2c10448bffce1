' Adds columns to a system evaluation trade history CSV and reorders trade records by multisystem
' ID. PutAnalysisSelectItem joins each trade history line with the matching row of the select-item
' simulation CSV, then replaces the history file with the joined result. SubMultisystemIdSort
' reads a record file fully into memory, groups its lines by the ID inside the field at index 3,
' and rewrites the same file. Both use the form's token helper to split lines, and build file
' names from EvaluationSystemName, CalvafencompanyidCharacter and EvaluationPath.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Net.Mail
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	
#Region "関数・サブルーチン"

    Private Sub PutAnalysisSelectItem(ByRef file As String, ByRef SystemEvaluationDay As String)
        Dim fp2, fp3, fp As Integer
        Dim I1, I2 As Integer
        Dim s1(200), s2(200) As String
        Dim SCnt1, SCnt2, Scnt3 As Short
        Dim str1, str2 As String
        Dim Code As String
        Dim Date_Renamed, Month_Renamed, Year_Renamed As String
        Dim output_File2 As String


        Dim output_File As String
        Dim tmp2_file As String

        str1 = file & "SYSTEM_EVALUATION_売買履歴（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
        tmp2_file = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SELECT_ITEM_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"

        ' Nothing is written unless both the history file and the select-item file exist.
        If Dir(str1) <> "" And Dir(tmp2_file) <> "" Then
            fp2 = FreeFile()
            FileOpen(fp2, str1, OpenMode.Input, OpenAccess.Read)
            fp3 = FreeFile()
            output_File2 = file & "SYSTEM_EVALUATION_売買履歴２（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
            ' Output goes to a separate "２" file because the history file is still open for
            ' reading; it replaces the original only after both files are closed.
            FileOpen(fp3, output_File2, OpenMode.Output, OpenAccess.Write)
            While Not EOF(fp2)
                str2 = LineInput(fp2)
                str1 = str2
                token(str2, ",", s1, SCnt1)
                tmp2_file = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SELECT_ITEM_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"

                ' The select-item file is reopened for each history line, so every search starts
                ' from its top; the work grows with the line counts of both files.
                fp = FreeFile()
                FileOpen(fp, tmp2_file, OpenMode.Input, OpenAccess.Read)
                While Not EOF(fp)
                    str2 = LineInput(fp)
                    token(str2, ",", s2, SCnt2)
                    ' Rows match on the field at index 1, and only fields from index 2 onward are
                    ' appended, so the key is not repeated: history "A,x" and select row "A,5,7"
                    ' give "A,x,5,7". Only the first matching row is used, and a history line with
                    ' no match is written unchanged.
                    If s1(1) = s2(1) Then

                        For I2 = 2 To SCnt2
                            str1 = str1 & "," & s2(I2)
                        Next I2
                        Exit While
                    End If
                End While
                FileClose(fp)
                PrintLine(fp3, str1)
            End While
            FileClose(fp2)
            FileClose(fp3)
            ' str1 held line text inside the loop, so the history path is rebuilt before the copy.
            str1 = file & "SYSTEM_EVALUATION_売買履歴（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
            If Dir(output_File2) <> "" Then
                ' The joined file overwrites the history file, then the temporary file is removed.
                System.IO.File.Copy(output_File2, str1, True)
                System.IO.File.Delete(output_File2)
            Else

            End If
        Else

        End If
    End Sub
    'データのマルチシステムIDを見てソートする
    Private Sub SubMultisystemIdSort(ByRef filename As String)
        Dim fp As Integer
        Dim I1, I2, I3, I4 As Integer
        Dim s1(100), s2(100), s3(100) As String
        Dim Scnt1, Scnt2, Scnt3 As Short
        Dim str1 As String
        Dim MultisystemID As Integer
        Dim SubMultisystemidChk As Boolean
        Dim ListCnt As Integer
        Dim ListCnt1 As Integer
        Dim TmpList(10000) As String
        Dim TmpList2(10000) As String
        Dim ListCnt2 As Integer
        Dim MultisystemFlag(1000) As Integer


        ListCnt = 0
        ListCnt1 = 0
        ListCnt2 = 0
        fp = FreeFile()


        ' All lines are buffered in TmpList from index 1; the arrays limit the file to 10000 lines
        ' and 1000 distinct IDs.
        FileOpen(fp, filename, OpenMode.Input, OpenAccess.Read)

        While Not EOF(fp)

            str1 = LineInput(fp)
            ListCnt1 = ListCnt1 + 1
            TmpList(ListCnt1) = str1

            '全レコードをトークンに分割
            token(str1, ",", s1, Scnt1)
            'TickDataから注文コードだけ取り出す
            token(s1(3), "：", s2, Scnt2)

            ' The ID is the part after the full-width colon in the field at index 3; with Option
            ' Strict Off it converts implicitly, and a non-numeric value raises an error.
            MultisystemID = s2(2)

            ' The linear search keeps the IDs distinct, in the order they first appear.
            SubMultisystemidChk = False
            'システム評価に出てきたマルチシステムIDを調査する
            For I1 = 1 To ListCnt
                If MultisystemFlag(I1) = MultisystemID Then
                    SubMultisystemidChk = True
                Else

                End If
            Next
            'システムIDが新しいIDなら登録
            If SubMultisystemidChk = False Then
                ListCnt = ListCnt + 1
                MultisystemFlag(ListCnt) = MultisystemID
            Else

            End If
        End While
        FileClose(fp)

        fp = FreeFile()
        ' Opening for output truncates the file, so the buffered lines are the only copy from here
        ' on.
        FileOpen(fp, filename, OpenMode.Output, OpenAccess.Write)
        '出てきたマルチシステムI
        For I3 = 1 To ListCnt
            'sに入れなかたレコード数だけループを回す
            For I4 = 1 To ListCnt1


                str1 = TmpList(I4)
                token(str1, ",", s1, Scnt1)
                token(s1(3), "：", s2, Scnt2)
                token(s1(4), "：", s3, Scnt3)

                MultisystemID = CInt(s2(2))
                ' Only records whose order type in the field at index 4 is one of these eight buy,
                ' sell or repayment kinds are kept; all others are dropped. Records are grouped by
                ' ID in first-seen order and keep file order inside each group: IDs 3,1,3 give
                ' both 3 records, then the 1 record.
                If MultisystemFlag(I3) = MultisystemID And (s3(2) = "現物買い" Or s3(2) = "信用買い" Or s3(2) = "先物買い" Or s3(2) = "返済（売埋）" Or s3(2) = "現物売り" Or s3(2) = "信用売り" Or s3(2) = "先物売り" Or s3(2) = "返済（買埋）") Then
                    ListCnt2 = ListCnt2 + 1
                    TmpList2(ListCnt2) = str1
                Else

                End If
                ' A cancel-order record for the same ID lowers ListCnt2, so the record kept last
                ' is overwritten by the next one and is never printed.
                If MultisystemFlag(I3) = MultisystemID And s3(2) = "取消注文" Then
                    ListCnt2 = ListCnt2 - 1
                Else

                End If
            Next
        Next
        'データリストにデータを書き出す
        For I1 = 1 To ListCnt2
            PrintLine(fp, TmpList2(I1))
        Next
        FileClose(fp)
    End Sub


#End Region

End Class
