' Pairs a field number with a display name and a numeric flag that starts false; ToString returns
' the name for display.
Namespace AIFP
Public Class FindInFP
    Public Field As Integer
    Public Name As String
    Public Numeric As Boolean

    Public Sub New(ByVal nField As Integer, ByRef sName As String)
        Me.Field = nField
        Me.Name = sName
        Me.Numeric = False
    End Sub
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
