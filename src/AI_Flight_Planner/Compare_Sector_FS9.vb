' Orders FS9 sector records by ascending sector number, and the crossings within them by ascending
' entry time.
Imports System.Collections.Generic

Namespace AI_Flight_Planner
    Class Compare_Sector_FS9
        Implements IComparer(Of SC_FS9)

        Public Function Compare(ByVal x As SC_FS9, ByVal y As SC_FS9) As Integer Implements IComparer(Of SC_FS9).Compare

            If x.Sector < y.Sector Then Return -1
            If x.Sector = y.Sector Then Return 0
            Return 1
        End Function
    End Class

    Class Compare_Entry_FS9
        Implements IComparer(Of SC_FS9.Crossing)

        Public Function Compare(ByVal x As SC_FS9.Crossing, ByVal y As SC_FS9.Crossing) As Integer Implements IComparer(Of SC_FS9.Crossing).Compare

            If x.Time_Entry < y.Time_Entry Then Return -1
            If x.Time_Entry = y.Time_Entry Then
                ' An entry time of zero, which every new Crossing starts with, falls back to FPRef
                ' order; other ties return 0.
                If x.Time_Entry = 0 Then
                    ' For example, FPRef 3 against FPRef 7 gives -4, so 3 sorts first.
                    Return x.FPRef - y.FPRef
                End If
                Return 0
            End If
            Return 1
        End Function
    End Class
End Namespace
