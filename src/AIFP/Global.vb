' Supplies comparers that sort airport list items by ICAO code, either as written or by its first
' four characters reversed, and that sort sector records by sector number and their crossings by
' entry time. SC holds the crossings of one sector, and each Crossing refers to a flight plan by
' FPRef and starts with zero entry and exit times.
Option Explicit On
Imports System.Diagnostics.CodeAnalysis

Namespace AIFP
Public Class Compare_ICAO_Reverse
    Implements IComparer(Of APListItem)
    Public Function Compare(ByVal x As APListItem, ByVal y As APListItem) As Integer Implements System.Collections.Generic.IComparer(Of APListItem).Compare
        ' Pads the code to at least four characters and reverses the first four, so the last
        ' letter counts most: "EGLL" becomes "LLGE" and "AB" becomes "  BA".
        Return String.Compare(StrReverse((x.ICAO & "    ").Substring(0, 4)), StrReverse((y.ICAO & "    ").Substring(0, 4)), StringComparison.InvariantCultureIgnoreCase)
    End Function
End Class

Public Class Compare_ICAO
    Implements IComparer(Of APListItem)
    Public Function Compare(ByVal x As APListItem, ByVal y As APListItem) As Integer Implements System.Collections.Generic.IComparer(Of APListItem).Compare
        Return String.Compare(x.ICAO, y.ICAO, StringComparison.InvariantCultureIgnoreCase)

    End Function
End Class

Friend Class Compare_Sector
    Implements IComparer(Of SC)
    Public Function Compare(ByVal x As SC, ByVal y As SC) As Integer Implements System.Collections.Generic.IComparer(Of SC).Compare
        If x.Sector < y.Sector Then Return -1
        If x.Sector = y.Sector Then Return 0
        Return 1
    End Function
End Class

Friend Class Compare_Entry
    Implements IComparer(Of SC.Crossing)
    Public Function Compare(ByVal x As SC.Crossing, ByVal y As SC.Crossing) As Integer Implements System.Collections.Generic.IComparer(Of SC.Crossing).Compare
        If x.Time_Entry < y.Time_Entry Then Return -1
        If x.Time_Entry = y.Time_Entry Then
            ' A new Crossing starts with an entry time of zero, so ties at zero fall back to FPRef
            ' order, while ties at any other time compare equal.
            If x.Time_Entry = 0 Then
                Return x.FPRef - y.FPRef
            Else
                Return 0
            End If
        End If
        Return 1
    End Function
End Class

Friend Class SC
    Public Sector As UInt32
    Public Crossings As List(Of Crossing)
    Public Sub New()
        Me.Sector = 0
        Me.Crossings = New List(Of Crossing)
    End Sub
    Public Class Crossing
        Public FPRef As Integer
        Public Time_Entry As UInt32
        Public Time_Exit As UInt32
        Public Sub New(ByVal nFPRef As Integer)
            Me.FPRef = nFPRef
            Me.Time_Entry = 0
            Me.Time_Exit = 0
        End Sub
    End Class
End Class
End Namespace
