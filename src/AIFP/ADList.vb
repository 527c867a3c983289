Namespace AIFP
''' <summary>
''' Holds an integer index with its text, and ToString returns the text so list controls display it.
''' </summary>
Public Class ADList
    Public FPIndex As Integer
    Public ADData As String
    Public Sub New(ByVal nFPIndex As Integer, ByRef sData As String)
        FPIndex = nFPIndex
        ADData = sData
    End Sub
    Public Overrides Function ToString() As String
        Return ADData
    End Function
End Class
End Namespace
