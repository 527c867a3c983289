' Orders APListItem entries by ICAO code using ordinal, case-insensitive comparison, either by the
' full code or by its first four characters reversed.
Imports System.Collections.Generic

Namespace AI_Flight_Planner
    Public Class Compare_ICAO_Reverse
        Implements IComparer(Of APListItem)

        Public Function Compare(ByVal x As APListItem, ByVal y As APListItem) As Integer Implements IComparer(Of APListItem).Compare
            ' Padding keeps Substring(0, 4) valid for short codes; "KJFK" compares as "KFJK", so
            ' the last letter sorts first.
            Return String.Compare(StrReverse((x.ICAO & "    ").Substring(0, 4)), StrReverse((y.ICAO & "    ").Substring(0, 4)), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class Compare_ICAO
        Implements IComparer(Of APListItem)

        Public Function Compare(ByVal x As APListItem, ByVal y As APListItem) As Integer Implements IComparer(Of APListItem).Compare
            Return String.Compare(x.ICAO, y.ICAO, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class
End Namespace
