Option Strict Off
Option Explicit On
''' <summary>
''' One system's totals in the per-system evaluation (PutSystemEvaluationIndividual): counts are
''' quantities, sums are in yen, and losses are kept negative.
''' </summary>
Friend Class IndividualEvaluation
    Public Systemno As Integer
    Public Systemname As String = ""
    Public Systemoverview As String = ""
    Public Winnumber As Integer
    Public Losingnumber As Integer
    Public Evennumber As Integer
    Public Buysellnumber As Integer
    Public Totalprofit As Long
    Public Totalloss As Long
    Public Profitandloss As Long
    Public Profitfactor As Decimal
    Public Winningpercentage As Decimal
End Class
