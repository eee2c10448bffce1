''' <summary>The files the auto-trade and evaluation jobs read and write in the program's folder.</summary>
Module Logs
    ''' <summary>Copies a file from tests/Data into the program's folder under the given name.</summary>
    Public Sub Put(ByVal dataName As String, ByVal name As String)
        File.Copy(Path.Combine(AppFolder, "Data", dataName), Path.Combine(AppFolder, name), True)
    End Sub

    ''' <summary>The lines of a file in the program's folder.</summary>
    Public Function Read(ByVal name As String) As String()
        Return File.ReadAllLines(Path.Combine(AppFolder, name))
    End Function

    ''' <summary>A field of the program's Module1 (shared state such as EvaluationPath).</summary>
    Public Function [Shared](ByVal name As String) As Object
        Return GetType(deal_Form).Assembly.GetType("Calvafen.Module1").GetField(name).GetValue(Nothing)
    End Function

    ''' <summary>Deletes what the jobs leave in the program's folder: logs, holdings, evaluation files and folders.</summary>
    Public Sub Clean()
        For Each pattern In {"AUTO_DEAL_*", "*持ち株情報*", "evaluation_day.txt", "スイング売買データ.txt", "リアルタイム自動売買システム.txt", "ANALYSIS_PAYMENT_INFORMATION_*", "Calvafen_ModuleTrace_*"}
            For Each f In Directory.GetFiles(AppFolder, pattern)
                File.Delete(f)
            Next
        Next
        For Each subfolder In {"Evaluation", "EvaluationOldData", "old"}
            If Directory.Exists(Path.Combine(AppFolder, subfolder)) Then Directory.Delete(Path.Combine(AppFolder, subfolder), True)
        Next
    End Sub
End Module
