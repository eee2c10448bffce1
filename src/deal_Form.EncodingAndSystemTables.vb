' Loads lookup tables from fixed-size record files and searches them, checks a continuation code,
' and picks the text encoding of downloaded bytes. ktecsystem must run before searchmeigaraidx or
' searchzaimuid, because both binary-search the arrays it fills (system_Renamed and meigarafin)
' and read the counts it stores in systemcount and meigarafin1. For web data, fncWebReadAllBytes
' turns a stream into bytes. fncWebGetEncodingFromMeta reads a declared charset, and
' fncWebGuessEncoding relies on fncWebCompareData to score candidate encodings by round-trip
' agreement.
Option Strict Off
Option Explicit On

Imports System.Web.HttpUtility
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.io


Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form


    Private d As Integer
    Private f As Integer

    ''' <summary>
    ''' Sets calvafencontinue to True only when the deciphered continuation password equals the
    ''' start date's year, month and day followed by the four version parts, all joined with no
    ''' separators. Both strings are tokenised with token, whose items start at index 1.
    ''' </summary>
    Public Sub calvafencontinuecheck()

        Dim calvafenstartyear, calvafenstartmonth, calvafenstartday, calvafenstartdateitem(100) As String
        Dim calvafenstartmajorver, calvafenstartminorver, calvafenstartbuildver, calvafenstartrevisionver As String
        Dim stChar As Short
        Dim calvafenstartdate1, calvafencontinuationpassword1 As String

        ' Cleared first so any mismatch or early path leaves the check failed.
        calvafencontinue = False

        Call token(calvafenstartdate, "/", calvafenstartdateitem, stChar)
        calvafenstartyear = calvafenstartdateitem(1)
        calvafenstartmonth = calvafenstartdateitem(2)
        calvafenstartday = calvafenstartdateitem(3)
        calvafenstartdate1 = calvafenstartyear & calvafenstartmonth & calvafenstartday

        ' Reuses the date item array, and these items overwrite the date parts already copied out
        ' above.
        Call token(calvafenstartversion, ".", calvafenstartdateitem, stChar)
        calvafenstartmajorver = calvafenstartdateitem(1)
        calvafenstartminorver = calvafenstartdateitem(2)
        calvafenstartbuildver = calvafenstartdateitem(3)
        calvafenstartrevisionver = calvafenstartdateitem(4)
        calvafenstartdate1 = calvafenstartdate1 & calvafenstartmajorver & calvafenstartminorver & calvafenstartbuildver & calvafenstartrevisionver

        'calvafencontinuationpasswordの複合化
        calvafencontinuationpassword1 = calvafencontinuationpassword
        ' Decipher works in place on the copy, so the stored calvafencontinuationpassword stays
        ' enciphered.
        Call Decipher(calvafencontinuationpassword1, "calvafencontinue")

        If (calvafenstartdate1 = calvafencontinuationpassword1) Then
            calvafencontinue = True
        End If

    End Sub

    ''' <summary>
    ''' Counts the current process among those with its name, so True means at least one other
    ''' instance with the same process name is running.
    ''' </summary>
    Private Function PrevInstance() As Boolean
        Dim procName As String
        procName = System.Diagnostics.Process.GetCurrentProcess.ProcessName

        If System.Diagnostics.Process.GetProcessesByName(procName).Length > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads a stream to its end in 4096-byte chunks, doubling the buffer whenever the next chunk
    ''' might not fit, then trims the buffer to the bytes actually read. An empty stream yields a
    ''' zero-length array.
    ''' </summary>
    Private Function fncWebReadAllBytes(ByVal strm As Stream) As Byte()
        Dim buf(4095) As Byte
        Dim readTotal As Integer = 0
        Dim readSize As Integer = 0
        readSize = strm.Read(buf, readTotal, 4096)
        While readSize > 0
            readTotal = readTotal + readSize
            ' Growing before the next Read keeps offset plus 4096 within the buffer. Example:
            ' after two chunks readTotal is 8192 and the 8192-byte buffer doubles to 16384.
            If Not (readTotal + 4096 < buf.Length) Then
                ReDim Preserve buf(buf.Length * 2 - 1)
            End If
            readSize = strm.Read(buf, readTotal, 4096)
        End While
        ReDim Preserve buf(readTotal - 1)
        Return buf
    End Function

    ''' <summary>
    ''' Finds the first "charset=" in the first 1024 bytes read as ASCII and returns the captured
    ''' name, or an empty string when there is none. The listed aliases are returned as Shift_JIS;
    ''' spacealldel and UCase only normalise the comparison, not the returned name.
    ''' </summary>
    Private Function fncWebGetEncodingFromMeta(ByVal data As Byte()) As String
        Dim charset As String
        Dim checkLength As Integer = Math.Min(1024, data.Length)
        Dim headText As String = Encoding.ASCII.GetString(data, 0, checkLength)
        Dim charsetMatch As Match = Regex.Match(headText, "charset\s*=\s*([-_\w]+)", RegexOptions.IgnoreCase)
        If charsetMatch.Success Then
            charset = charsetMatch.Result("$1")
            Dim upperCharset As String = UCase(spacealldel(charset))
            If upperCharset = "WINDOWS-31J" OrElse upperCharset = "ISO-2022-CN" OrElse upperCharset = "ENC50229" Then
                charset = "Shift_JIS"
            End If
        Else
            charset = ""
        End If
        Return charset
    End Function

    ''' <summary>
    ''' Decodes up to the first 1024 bytes with each candidate encoding, re-encodes the text, and
    ''' keeps the candidate whose bytes agree with the original the longest. The strict greater-than
    ''' means ties go to the earlier entry, and index 0 wins when every score is 0. Company id 1
    ''' puts EUC-JP first, so it wins ties for that id; every other id starts with UTF-8.
    ''' </summary>
    Private Function fncWebGuessEncoding(ByVal data As Byte()) As String
        Dim checkLength As Integer = Math.Min(1024, data.Length)
        Dim encodingNames As String() = New String() {"UTF-8", "ISO-2022-JP", "UTF-8", "Shift_JIS", "EUC-JP"}
        Dim bestMatch As Integer = 0
        Dim bestIndex As Integer = 0
        If calvafencompanyid = 1 Then
            encodingNames(0) = "EUC-JP"
            encodingNames(1) = "ISO-2022-JP"
            encodingNames(2) = "UTF-8"
            encodingNames(3) = "Shift_JIS"
            encodingNames(4) = "EUC-JP"
        ElseIf calvafencompanyid = 2 Then
            encodingNames(0) = "UTF-8"
            encodingNames(1) = "ISO-2022-JP"
            encodingNames(2) = "UTF-8"
            encodingNames(3) = "Shift_JIS"
            encodingNames(4) = "EUC-JP"
        ElseIf calvafencompanyid = 3 Then
            encodingNames(0) = "UTF-8"
            encodingNames(1) = "ISO-2022-JP"
            encodingNames(2) = "UTF-8"
            encodingNames(3) = "Shift_JIS"
            encodingNames(4) = "EUC-JP"
        ElseIf calvafencompanyid = 4 Then
            encodingNames(0) = "UTF-8"
            encodingNames(1) = "ISO-2022-JP"
            encodingNames(2) = "UTF-8"
            encodingNames(3) = "Shift_JIS"
            encodingNames(4) = "EUC-JP"
        Else
            encodingNames(0) = "UTF-8"
            encodingNames(1) = "ISO-2022-JP"
            encodingNames(2) = "UTF-8"
            encodingNames(3) = "Shift_JIS"
            encodingNames(4) = "EUC-JP"
        End If
        Dim i As Integer
        For i = 0 To encodingNames.Length - 1
            Dim enc As Encoding = Encoding.GetEncoding(encodingNames(i))
            Dim decodedText As String = enc.GetString(data, 0, checkLength)
            Dim encodedBytes As Byte() = enc.GetBytes(decodedText)
            ' The original is passed whole, so the score is at most the re-encoded length and a
            ' lossy decode stops it early.
            Dim matchLength As Integer = fncWebCompareData(encodedBytes, data)
            If matchLength > bestMatch Then
                bestMatch = matchLength
                bestIndex = i
            End If
        Next
        Return encodingNames(bestIndex)
    End Function

    ''' <summary>
    ''' Returns the index of the first differing byte, or the shorter length when one array is a
    ''' prefix of the other. For example, {1,2,3} against {1,2,9,4} gives 2.
    ''' </summary>
    Private Function fncWebCompareData(ByVal b1 As Byte(), ByVal b2 As Byte()) As Integer
        Dim compareLength As Integer = Math.Min(b1.Length, b2.Length)
        Dim i As Integer
        For i = 0 To compareLength - 1
            If Not (b1(i) = b2(i)) Then
                Return i
            End If
        Next
        Return compareLength
    End Function

    ''' <summary>
    ''' Runs only when both ktec.sys and ktec.fin exist in ktecsystemdir; otherwise the tables keep
    ''' whatever they held before. Each file is read as fixed-length random-access records sized by
    ''' system1 or meigarafin1.
    ''' </summary>
    Private Sub ktecsystem()
        Dim ktecfilenumber As Integer
        Dim ktecfilepass As String
        Dim meigarafincode, ktecsystemcount As Integer
        Dim Choose, Encoding As Boolean
        Encoding = True
        Choose = True
        If Dir(ktecsystemdir & "ktec.sys") <> "" And Dir(ktecsystemdir & "ktec.fin") <> "" Then
            ktecfilenumber = FreeFile()
            ktecfilepass = ktecsystemdir & "ktec.sys"
            FileOpen(ktecfilenumber, ktecfilepass, OpenMode.Random, OpenAccess.Read, , Len(system1))
            ' The record count is file length divided by record length, and records are stored
            ' from index 1, so index 0 of system_Renamed stays unused.
            systemcount = LOF(ktecfilenumber) / Len(system1)
            ReDim system_Renamed(systemcount)
            FileGet(ktecfilenumber, system1, 1)
            meigarafincode = system1.meigaracode
            For ktecsystemcount = 1 To systemcount
                FileGet(ktecfilenumber, system_Renamed(ktecsystemcount), ktecsystemcount)
            Next

            FileClose(ktecfilenumber)

            ktecfilenumber = FreeFile()
            ktecfilepass = ktecsystemdir & "ktec.fin"
            ' A ktec.fin shorter than one record cannot hold the header, so the user is told to
            ' replace the file and meigarafin is left unloaded.
            If FileLen(ktecfilepass) >= Len(meigarafin1) Then

                FileOpen(ktecfilenumber, ktecfilepass, OpenMode.Random, OpenAccess.ReadWrite, , Len(meigarafin1))
                ' Record 1 is the header whose meigarafincount gives the number of entries. The
                ' loop also starts at record 1, so meigarafin(1) receives this same record.
                FileGet(ktecfilenumber, meigarafin1, 1)

                If meigarafin1.meigarafincount <> 0 Then
                    ReDim meigarafin(meigarafin1.meigarafincount + 1)
                    For ktecsystemcount = 1 To meigarafin1.meigarafincount
                        FileGet(ktecfilenumber, meigarafin(ktecsystemcount), ktecsystemcount)
                    Next ktecsystemcount
                End If

                FileClose(ktecfilenumber)
            Else
                MsgBox("ktec.finが最新ではありません。最新のktec.finにして下さい。", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "株てくおーと")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binary search over system_Renamed(1..systemcount), which must be sorted ascending by
    ''' meigaracode. It also sets the shared searchmeigarax and searchzaimutanikabux. Example with
    ''' codes 10,20,30,40,50 and target 20: the midpoint is 3 (30), so the upper bound becomes 2;
    ''' the midpoint is 1 (10), so the lower bound becomes 2; the midpoint is 2, found.
    ''' </summary>
    Private Function searchmeigaraidx(ByRef meigaracode As Integer) As Short

        Dim sekkakukaisi, Choose As Short
        sekkakukaisi = 1
        Choose = systemcount
        While ((system_Renamed(Int((sekkakukaisi + Choose) / 2)).meigaracode <> meigaracode) And Choose >= sekkakukaisi)
            If (system_Renamed(Int((sekkakukaisi + Choose) / 2)).meigaracode > meigaracode) Then
                Choose = (Int((sekkakukaisi + Choose) / 2) - 1)
                ' Keeps the upper bound at 1 or more so the midpoint never reaches the unused
                ' index 0; the check below then reports the miss.
                If Choose = 0 Then
                    Choose = 1
                    Exit While
                End If
            Else
                sekkakukaisi = (Int((sekkakukaisi + Choose) / 2) + 1)
            End If
        End While
        ' A miss, or the code 1, returns -999 and resets the outputs to an empty name and 1000.
        If system_Renamed(Int((sekkakukaisi + Choose) / 2)).meigaracode <> meigaracode Or meigaracode = 1 Then
            searchmeigaraidx = -999
            searchmeigarax = ""
            searchzaimutanikabux = 1000
        Else
            searchmeigaraidx = Int((sekkakukaisi + Choose) / 2)
            searchmeigarax = system_Renamed(Int((sekkakukaisi + Choose) / 2)).meigara
            ' The name is cut at its first space, or to 8 characters when it has none.
            If InStr(searchmeigarax, " ") > 0 Then
                searchmeigarax = Mid(searchmeigarax, 1, InStr(searchmeigarax, " ") - 1)
            Else
                searchmeigarax = Mid(searchmeigarax, 1, 8)
            End If
            Dim meigarafin_count_id As Short
            ' Takes the unit share count from the ktec.fin table when the code is listed there,
            ' otherwise defaults to 1000.
            meigarafin_count_id = searchzaimuid(meigaracode)
            If meigarafin_count_id <> -999 Then
                searchzaimutanikabux = meigarafin(meigarafin_count_id).tanikabu
            Else
                searchzaimutanikabux = 1000
            End If

        End If

    End Function

    ''' <summary>
    ''' Same binary search as searchmeigaraidx, over meigarafin(1..meigarafincount), returning the
    ''' index or -999. An empty table returns -999 at once, without indexing the array.
    ''' </summary>
    Private Function searchzaimuid(ByRef meigaracode As Integer) As Short

        Dim sekkakukaisi, sekkakusyuuryou As Short
        sekkakukaisi = 1
        sekkakusyuuryou = meigarafin1.meigarafincount
        If meigarafin1.meigarafincount = 0 Then
            Return -999
        Else
            While ((meigarafin(Int((sekkakukaisi + sekkakusyuuryou) / 2)).meigaracode <> meigaracode) And sekkakusyuuryou >= sekkakukaisi)
                If (meigarafin(Int((sekkakukaisi + sekkakusyuuryou) / 2)).meigaracode > meigaracode) Then
                    sekkakusyuuryou = (Int((sekkakukaisi + sekkakusyuuryou) / 2) - 1)
                    If sekkakusyuuryou = 0 Then
                        sekkakusyuuryou = 1
                        Exit While
                    End If
                Else
                    sekkakukaisi = (Int((sekkakukaisi + sekkakusyuuryou) / 2) + 1)
                End If
            End While
            If meigarafin(Int((sekkakukaisi + sekkakusyuuryou) / 2)).meigaracode <> meigaracode Then
                Return -999
            Else
                Return (Int((sekkakukaisi + sekkakusyuuryou) / 2))
            End If
        End If
    End Function

End Class
