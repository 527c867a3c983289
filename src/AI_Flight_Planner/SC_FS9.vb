' Holds one FS9 sector number with the crossings recorded for it, each carrying an FPRef and
' 16-bit entry and exit times.
Imports System.Collections.Generic

Namespace AI_Flight_Planner
    Class SC_FS9
        Public Sector As UInt32
        Public Crossings As List(Of Crossing)

        Public Sub New()
            Sector = 0
            Crossings = New List(Of Crossing)()
        End Sub

        Public Class Crossing
            Public FPRef As Integer
            Public Time_Entry As UInt16
            Public Time_Exit As UInt16

            Public Sub New(ByVal nFPRef As Integer)
                FPRef = nFPRef
                ' Times start at zero, and Compare_Entry_FS9 orders zero-entry crossings by FPRef.
                Time_Entry = 0
                Time_Exit = 0
            End Sub
        End Class
    End Class
End Namespace
