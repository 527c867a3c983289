' Supplies sort orders for the selection-list item types: airports by ICAO code or by location,
' and aircraft by reference number or by title. Each class implements IComparer, so an instance
' can be passed to a sort of APList_Sel or ACList_Sel items. String keys compare
' culture-invariantly and ignore case.
Option Explicit On
Option Strict On

Namespace AIFP

    Public Class Compare_Sel_ICAO
        Implements IComparer(Of APList_Sel)

        Public Function Compare(ByVal x As APList_Sel, ByVal y As APList_Sel) As Integer _
            Implements System.Collections.Generic.IComparer(Of APList_Sel).Compare

            ' Case is ignored, so "egll" and "EGLL" compare equal and their relative order after a
            ' sort is not fixed.
            Return String.Compare(x.ICAO, y.ICAO, StringComparison.InvariantCultureIgnoreCase)
        End Function

    End Class

    Public Class Compare_Sel_Location
        Implements IComparer(Of APList_Sel)

        Public Function Compare(ByVal x As APList_Sel, ByVal y As APList_Sel) As Integer _
            Implements System.Collections.Generic.IComparer(Of APList_Sel).Compare

            Dim C As Integer

            ' Country decides first; region, city and name are consulted only while all earlier
            ' keys tie. For example, two airports in the same country and region are ordered by
            ' city.
            C = String.Compare(x.Country, y.Country, StringComparison.InvariantCultureIgnoreCase)
            If C = 0 Then
                C = String.Compare(x.Region, y.Region, StringComparison.InvariantCultureIgnoreCase)
                If C = 0 Then
                    C = String.Compare(x.City, y.City, StringComparison.InvariantCultureIgnoreCase)
                    If C = 0 Then
                        C = String.Compare(x.Name, y.Name, StringComparison.InvariantCultureIgnoreCase)
                    End If
                End If
            End If

            Return C

        End Function

    End Class

    Public Class Compare_Sel_RefNo
        Implements IComparer(Of ACList_Sel)

        Public Function Compare(ByVal x As ACList_Sel, ByVal y As ACList_Sel) As Integer _
            Implements System.Collections.Generic.IComparer(Of ACList_Sel).Compare

            ' Explicit comparisons give exactly -1, 0 or 1 and cannot overflow the way subtracting
            ' the two numbers could.
            If x.RefNo < y.RefNo Then
                Return -1
            ElseIf x.RefNo = y.RefNo Then
                Return 0
            Else
                Return 1
            End If

        End Function

    End Class

    Public Class Compare_Sel_Title
        Implements IComparer(Of ACList_Sel)

        Public Function Compare(ByVal x As ACList_Sel, ByVal y As ACList_Sel) As Integer _
            Implements System.Collections.Generic.IComparer(Of ACList_Sel).Compare

            Return String.Compare(x.Title, y.Title, StringComparison.InvariantCultureIgnoreCase)
        End Function

    End Class

End Namespace
