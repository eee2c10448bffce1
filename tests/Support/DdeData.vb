
''' <summary>
''' The DDE quote programs' values for one test: a copy of tests/Data/dde.txt that the NDde stand-in
''' reads (named by CALVAFEN_DDE_DATA) and that the test changes as the quotes move.
''' </summary>
Module DdeData
    Public ReadOnly Property QuoteFile As String = Path.Combine(Path.GetTempPath(), "calvafen-dde-" & Process.GetCurrentProcess().Id & ".txt")

    Public Sub Reset()
        File.Copy(Path.Combine(AppFolder, "Data", "dde.txt"), QuoteFile, True)
        Environment.SetEnvironmentVariable("CALVAFEN_DDE_DATA", QuoteFile)
    End Sub

    ''' <summary>Gives an item a new value, as the quote program would.</summary>
    Public Sub SetValue(ByVal service As String, ByVal topic As String, ByVal item As String, ByVal value As String)
        Dim key = service & vbTab & topic & vbTab & item & vbTab
        Dim lines = File.ReadAllLines(QuoteFile, Text.Encoding.UTF8).Select(Function(l) If(l.StartsWith(key), key & value, l)).ToArray()
        File.WriteAllLines(QuoteFile, lines, Text.Encoding.UTF8)
    End Sub

    Public Sub Remove()
        File.Delete(QuoteFile)
    End Sub
End Module
