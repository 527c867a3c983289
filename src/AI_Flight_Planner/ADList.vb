' Pairs a flight-plan index with a text line; ToString returns that text, so list controls display
' it.
Namespace AI_Flight_Planner
Public Class ADList
    Public FPIndex As Integer
    Public ADData As String

    Public Sub New(ByVal nFPIndex As Integer, ByRef sData As String)
        Me.FPIndex = nFPIndex
        Me.ADData = sData
    End Sub

    Public Overrides Function ToString() As String
        Return Me.ADData
    End Function

End Class
End Namespace
