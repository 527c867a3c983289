Namespace AIFP

''' <summary>
''' A class used to store time zone information
''' </summary>
Public Class TimeZone
#Region "Fields"

    ''' <summary>
    ''' Stored as given; ToString returns Description so lists show the text.
    ''' </summary>
    Public Offset As Integer
    Public Description As String

#End Region

#Region "Methods"

    Public Sub New(nOffset As Integer, sDescription As String)

        Offset = nOffset
        Description = sDescription

    End Sub

    Public Overrides Function ToString() As String
        Return Description
    End Function

#End Region

End Class

End Namespace
