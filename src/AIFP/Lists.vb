' Holds the airport and aircraft records shown in the selection lists, and their ToString
' overrides build the display text. Airport text uses the IATA code when AIFP.bUseIATA is set, and
' aircraft text changes layout with Subset.rbOrderBy_1.
Namespace AIFP

    ''' <summary>
    ''' Slim Airport List for GUI vars
    ''' </summary>
    Public Class APList_Sel

        Public ICAO As String = ""
        Public IATA As String = ""
        Public Name As String = ""
        Public City As String = ""
        Public Region As String = ""
        Public Country As String = ""
        Public Selected As Boolean = False

        Public Overrides Function ToString() As String
            Dim S As String

            If AIFP.bUseIATA Then
                If IATA <> "" Then
                    S = IATA
                Else
                    ' With no IATA code, the ICAO code is shown with a leading asterisk.
                    S = "*" & ICAO
                End If
            Else
                S = ICAO
            End If

            If City <> "" Then
                S = S & " (" & City & ")"
            End If

            Return S

        End Function

    End Class

    Public Class ACList_Sel

        Public RefNo As Integer = 0
        Public Title As String = ""
        Public Cruise As Integer = 0
        Public Selected As Boolean = False


        Public Overrides Function ToString() As String
            Dim S As String
            Dim SP, LP As Integer

            If Subset.rbOrderBy_1.Checked Then
                S = CStr(RefNo)
                LP = S.Length
                SP = CStr(AIFP.nACHighestRefNo).Length - LP
                ' Adds two spaces per missing digit. With nACHighestRefNo 1234 and RefNo 7, SP is
                ' 3, so the width is 7 and six spaces precede the 7.
                If SP > 0 Then S = S.PadLeft(SP + SP + LP, " "c)
                Return S & " - " & Title & " (" & Cruise & " kts)"
            Else
                Return Title & " (AC#" & RefNo & " - " & Cruise & " kts)"
            End If

        End Function

    End Class

End Namespace
