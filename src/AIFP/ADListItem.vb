Namespace AIFP
Public Class ADListItem
    Public Orig_ICAO As String = ""
    Public Orig_IATA As String = ""
    Public Orig_UTCOffset_Std As Integer = 0
    Public Orig_UTCOffset_Sum As Integer = 0
    Public Repeat As Integer = 0
    Public DepTime As Integer = 0
    Public Dest_ICAO As String = ""
    Public Dest_IATA As String = ""
    Public Dest_HasUTCOffset As Boolean = False
    Public Dest_UTCOffset_Std As Integer = 0
    Public Dest_UTCOffset_Sum As Integer = 0
    Public Duration As Integer = 0
    Public ArrTime As Integer = 0
    Public FN As Integer = 0
    ''' <summary>
    ''' DOW(6) declares seven flags, indices 0 through 6, each reset to False by the constructor.
    ''' </summary>
    Public DOW(6) As Boolean
    ''' <summary>
    ''' Starts at -1 until a caller assigns an index, unlike the zero defaults of the other numeric
    ''' fields.
    ''' </summary>
    Public FPIndex As Integer = -1
    Public Sub New()
        Dim i As Integer
        For i = 0 To UBound(DOW)
            DOW(i) = False
        Next i
    End Sub
End Class
End Namespace
