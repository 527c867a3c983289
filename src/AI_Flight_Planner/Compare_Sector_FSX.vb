' Orders FSX sector records by ascending sector number, and the crossings within them by ascending
' 32-bit entry time.
Imports System.Collections.Generic

Namespace AI_Flight_Planner
    Class Compare_Sector_FSX
        Implements IComparer(Of SC_FSX)

        Public Function Compare(ByVal x As SC_FSX, ByVal y As SC_FSX) As Integer Implements IComparer(Of SC_FSX).Compare

            If x.Sector < y.Sector Then Return -1
            If x.Sector = y.Sector Then Return 0
            Return 1
        End Function
    End Class

    Class Compare_Entry_FSX
        Implements IComparer(Of SC_FSX.Crossing)

        Public Function Compare(ByVal x As SC_FSX.Crossing, ByVal y As SC_FSX.Crossing) As Integer Implements IComparer(Of SC_FSX.Crossing).Compare

            If x.Time_Entry < y.Time_Entry Then Return -1
            If x.Time_Entry = y.Time_Entry Then
                ' Zero is the entry time a Crossing is built with, so such ties are broken by
                ' FPRef; any other equal entry times count as equal.
                If x.Time_Entry = 0 Then
                    ' For example, FPRef 10 against FPRef 4 gives 6, so 4 sorts first.
                    Return x.FPRef - y.FPRef
                End If
                Return 0
            End If
            Return 1
        End Function
    End Class
End Namespace
