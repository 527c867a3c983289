' Holds the data for one flight leg: origin and destination codes and UTC offsets, departure and
' arrival times, duration, FN, a repeat value, a flight-plan index, and seven day flags.
Namespace AI_Flight_Planner
Public Class ADListItem

    Public Orig_ICAO As String = ""
    Public Orig_IATA As String = ""
    Public Orig_UTCOffset_Std As Integer = 0
    Public Orig_UTCOffset_Sum As Integer = 0
    Public Repeat As Integer = 0
    Public DepTime As Integer = 0
    Public Dest_ICAO As String = ""
    Public Dest_IATA As String = ""
    ''' <summary>
    ''' These three fields have no initializers, so they start as False and 0.
    ''' </summary>
    Public Dest_HasUTCOffset As Boolean
    Public Dest_UTCOffset_Std As Integer
    Public Dest_UTCOffset_Sum As Integer
    Public Duration As Integer = 0
    Public ArrTime As Integer = 0
    Public FN As Integer = 0
    ''' <summary>
    ''' Seven flags, indexes 0 to 6. The constructor clears each one.
    ''' </summary>
    Public DOW(0 To 6) As Boolean
    Public FPIndex As Integer = -1

    Public Sub New()
        For i As Integer = 0 To UBound(Me.DOW)
            Me.DOW(i) = False
        Next
    End Sub

End Class
End Namespace
