''' <summary>
''' 四季報 against broker 1's stand-in. ログイン２ needs the WebBrowser, which has no engine
''' under Mono, so the test sets the state it leaves (session id, base URL, button enabled).
''' </summary>
Public Class CorporateReportTests
    Private ReadOnly ktecFolder As String = Path.Combine(AppFolder, "ktec") & Path.DirectorySeparatorChar
    Private ReadOnly reportFiles As String() = {"四季報_業績.txt", "四季報_キャッシュフロー・株主.txt", "四季報_財務.txt", "四季報_URL.txt", "四季報_資本異動.txt"}

    ''' <summary>The analysis program's issue list (ktec.sys, ascending codes) and an empty ktec.fin.</summary>
    Private Sub WriteIssueList(ByVal ParamArray issues() As Tuple(Of Integer, String))
        Directory.CreateDirectory(ktecFolder)
        Dim fn = FreeFile()
        FileOpen(fn, ktecFolder & "ktec.sys", OpenMode.Random, OpenAccess.Write, , Len(New kabusys1()))
        For i = 0 To issues.Length - 1
            FilePut(fn, New kabusys With {.meigaracode = issues(i).Item1, .meigara = issues(i).Item2, .yobi = ""}, i + 1)
        Next
        FileClose(fn)
        fn = FreeFile()
        FileOpen(fn, ktecFolder & "ktec.fin", OpenMode.Random, OpenAccess.Write, , Len(New kabufin1()))
        FilePut(fn, New kabufin1(), 1)
        FileClose(fn)
    End Sub

    <Fact>
    Public Sub ReportsOfTheListedIssuesAreWrittenToTheirFiles()
        ' VB's file I/O writes names in the machine's code page, ASCII here.
        WriteIssueList(Tuple.Create(6501, "HITACHI"), Tuple.Create(7203, "TOYOTA"))
        Try
            DeleteSetting("DRAVATIX")
        Catch ex As ArgumentException
        End Try
        Sites.PointProgramAtSites()
        SaveSetting("DRAVATIX", "Addin", "DravatixSystemDir", ktecFolder)
        Dim form = Harness.Open(keepSettings:=True)
        Try
            Harness.PassAdministrator(form)
            Ui.Run(Sub()
                       Harness.SetField(form, "SessionID", "S0000001")
                       Harness.SetField(form, "basedir", Sites.Url(1))
                       form.CorporateReport_Button.Enabled = True
                   End Sub)
            Harness.Click(form.CorporateReport_Button)
            Dim lines = reportFiles.Select(Function(f) File.ReadAllLines(Path.Combine(AppFolder, f))).ToArray()
            ' 7203 has no report: only 6501 has a line in each file.
            Assert.All(lines, Sub(l) Assert.Single(l))
            Assert.Equal("6501,2025/03/01,9700000,880000,900000,650000,707.5,2025/03/01,9800000,900000,920000,680000,740.1,2026/03/01,10000000,950000,970000,700000,762,2024/09/01,4700000,420000,430000,320000,348.2", lines(0)(0))
            Assert.Equal("6501,HITACHI,1163,921,-1070,-830,-420,-310,833,977,40.5,20.1,10.2,15.3", lines(1)(0))
            Assert.Equal("6501,HITACHI,12501799,5594287,44.7,463417,4079125,2028000", lines(2)(0))
            Assert.Equal("6501,HITACHI,https://www.hitachi.co.jp/", lines(3)(0))
            Assert.Equal("6501,予24.07,分1→5,463417", lines(4)(0))
            Assert.True(Ui.Run(Function() form.CorporateReport_Button.Enabled))
            Assert.Empty(Ui.TakeDialogs())
        Finally
            Harness.Close(form)
            For Each f In reportFiles
                File.Delete(Path.Combine(AppFolder, f))
            Next
            Directory.Delete(ktecFolder, True)
        End Try
    End Sub
End Class
