' Defines list entries whose ToString output is the row text shown in list boxes. LGListItem holds
' one leg and renders it as tab-separated columns. FPListItem holds an aircraft's plan with nested
' Leg records and renders the whole plan as one comma-separated line. Both read shared display
' settings through AIFP, such as bUseIATA and the repeat choice. Both format times through
' Utilities.FormatTime using each airport's standard and summer offsets.
Namespace AIFP

Public Class LGListItem
    Public Orig_ICAO As String = ""
    Public Orig_HasUTCOffset As Boolean = False
    Public Orig_UTCOffset_Std As Integer = 0
    Public Orig_UTCOffset_Sum As Integer = 0
    Public DepTime As Integer = 0
    Public Dest_ICAO As String = ""
    Public Dest_IATA As String = ""
    Public ArrTime As Integer = 0
    Public FN As Integer = 0
    Public TNG As Boolean = False
    Public Alt As Integer = 0
    Public UseFN As Integer = 0
    Public IsUserETA As Boolean = False
    Public Dest_HasUTCOffset As Boolean = False
    Public Dest_UTCOffset_Std As Integer = 0
    Public Dest_UTCOffset_Sum As Integer = 0

    ''' <summary>
    ''' DOW has seven elements, indexes 0 through 6, and the constructor sets each to False.
    ''' </summary>
    Public DOW(6) As Boolean
    Public Duration As Integer = 0

    Public FileRef As Integer = 0

    Public Sub New()
        For nDay As Integer = 0 To UBound(DOW)
            DOW(nDay) = False
        Next
    End Sub

    Public Overrides Function ToString() As String
        ' An item with no destination renders as three spaces, giving a blank row.
        If Dest_ICAO <> "" Then

            Dim sICAO As String
            Dim sFN As String
            Dim sATMO As String
            Dim sLvl As String
            Dim bIsWeek As Boolean
            Dim nRepeat As Integer

            ' When IATA codes are shown but this airport has none, the ICAO code is used with a
            ' "*" prefix to mark the substitution.
            If AIFP.bUseIATA = True Then
                sICAO = Dest_IATA
                If sICAO = "" Then sICAO = "*" & Dest_ICAO
            Else
                sICAO = Dest_ICAO
            End If

            'Flags for output only.
            If TNG = True Then sATMO = "x" Else sATMO = ""
            ' Left-pads the altitude so the column lines up; 5 becomes "    5", 45 becomes "  45",
            ' and 120 stays "120".
            If Alt <= 9 Then
                sLvl = "    "
            ElseIf Alt <= 99 Then
                sLvl = "  "
            Else
                sLvl = ""
            End If
            sLvl &= Alt
            sFN = ""
            ' A positive UseFN shows "F" and zero shows "R"; a negative value leaves the column
            ' empty.
            If UseFN > 0 Then sFN = "F" Else If UseFN = 0 Then sFN = "R"

            ' The week form of the departure time is used only when the week option is selected
            ' and consolidation is off.
            If AIFP.rbWeek.Checked = True AndAlso AIFP.chkConsolidate.Checked = False Then bIsWeek = True Else bIsWeek = False
            nRepeat = AIFP.GetRepeatFromChk()
            ' A repeat of zero or less falls back to one day. The arrival column is DepTime plus
            ' Duration in the destination's offsets, and the day-of-week text is appended without
            ' a separating tab.
            If nRepeat <= 0 Then nRepeat = AIFP.MINS_DAY
            'out to LB
            Return Utilities.FormatTime(DepTime, 0, Orig_UTCOffset_Std, Orig_UTCOffset_Sum, nRepeat, bIsWeek) & vbTab & sICAO _
                & vbTab & Utilities.FormatTime(DepTime, Duration, Dest_UTCOffset_Std, Dest_UTCOffset_Sum, nRepeat, False) & vbTab & FN & vbTab & sATMO & vbTab & sLvl & vbTab & sFN _
                & AIFP.FormatDOW(DepTime, Orig_UTCOffset_Std, Orig_UTCOffset_Sum, DOW, nRepeat)
        Else
            Return "   "
        End If

    End Function
End Class

Public Class FPListItem
    Public ACRefNo As Integer = 0
    Public ACReg As String = ""
    Public Level As Integer = 0
    Public Repeat As Integer = 0
    Public IFR As Integer = 0
    Public Legs As New List(Of Leg)
    Public Valid As Boolean = False

    Public Class Leg
        Public DepTime As Integer
        Public Dest_ICAO As String = ""
        Public Dest_IATA As String = ""
        Public Duration As Integer = 0
        Public ArrTime As Integer = 0
        Public FN As Integer = 0
        Public TNG As Boolean = False
        Public Alt As Integer = 0
        Public UseFN As Integer = 0
        Public Dest_HasUTCOffset As Boolean = False
        Public Dest_UTCOffset_Std As Integer = 0
        Public Dest_UTCOffset_Sum As Integer = 0
    End Class
    Public Cruise As Double
    Public Overrides Function ToString() As String

        Dim bWkRpt As Boolean
        Dim nSegs As Integer
        Dim nStdZ As Integer, nSumZ As Integer
        Dim sLeg As String, sICAO As String
        Dim sFP As String
        Dim nSeg As Integer

        Dim aLeg As Leg

        ' An ACRefNo of -1 makes the item return ACReg as the entire line, with no plan fields.
        If ACRefNo <> -1 Then
            sFP = "AC#" & ACRefNo & ","

            sICAO = ACReg
            If sICAO = "0" Then sICAO = ""
            sFP &= sICAO & "," & Level & "%,"

            ' Any repeat other than a week is written in whole hours by integer division; 1440
            ' minutes gives "24Hr".
            If Repeat = AIFP.WEEK_IN_MINUTES Then
                sFP &= "Week,"
                bWkRpt = True
            Else
                sFP &= Repeat \ 60 & "Hr,"
                bWkRpt = False
            End If


            ' An IFR of 1 writes "IFR" and 0 writes "VFR"; any other value writes nothing. Each
            ' leg then begins with its own comma.
            If IFR = 1 Then sFP &= "IFR" Else If IFR = 0 Then sFP &= "VFR"

            If Legs IsNot Nothing Then
                nSegs = Legs.Count

                If nSegs > 0 Then
                    ' Departure times use the offsets of the previous leg's destination, so the
                    ' first leg starts from the last leg's destination offsets, as for a repeating
                    ' cycle.
                    nStdZ = Legs(nSegs - 1).Dest_UTCOffset_Std
                    nSumZ = Legs(nSegs - 1).Dest_UTCOffset_Sum

                    For nSeg = 0 To nSegs - 1
                        If Legs(nSeg).Dest_ICAO <> "" Then
                            aLeg = Legs(nSeg)
                            ' The sentinels -2500 for the times, -1000 for Alt and -1 for FN leave
                            ' an empty field, so column positions stay fixed. The arrival field is
                            ' checked against ArrTime but is built from DepTime plus Duration.
                            If aLeg.DepTime <> -2500 Then
                                sLeg = Utilities.FormatTime(aLeg.DepTime, 0, nStdZ, nSumZ, Repeat, bWkRpt) & ","
                            Else
                                sLeg = ","
                            End If
                            If aLeg.TNG Then sLeg &= "TNG"
                            If aLeg.ArrTime <> -2500 Then
                                sLeg &= Utilities.FormatTime(aLeg.DepTime, aLeg.Duration, aLeg.Dest_UTCOffset_Std, aLeg.Dest_UTCOffset_Sum, Repeat, bWkRpt) & ","
                            Else
                                sLeg &= ","
                            End If
                            If aLeg.Alt <> -1000 Then
                                sLeg &= aLeg.Alt & ","
                            Else
                                sLeg &= ","
                            End If
                            ' UseFN values other than 1 or 0 add neither a letter nor a comma,
                            ' which removes one field from that leg.
                            If aLeg.UseFN = 1 Then sLeg &= "F," Else If aLeg.UseFN = 0 Then sLeg &= "R,"
                            If aLeg.FN <> -1 Then
                                sLeg &= aLeg.FN & ","
                            Else
                                sLeg &= ","
                            End If
                            If AIFP.bUseIATA = True Then
                                sICAO = aLeg.Dest_IATA
                                If sICAO = "" Then sICAO = "*" & aLeg.Dest_ICAO
                            Else
                                sICAO = aLeg.Dest_ICAO
                            End If
                            sLeg &= sICAO
                            nStdZ = aLeg.Dest_UTCOffset_Std
                            nSumZ = aLeg.Dest_UTCOffset_Sum

                            ' Legs with an empty Dest_ICAO are skipped entirely and do not update
                            ' the offsets carried to the next leg.
                            sFP &= "," & sLeg
                        End If
                    Next nSeg
                End If
            End If
        Else
            sFP = ACReg
        End If
        Return sFP
    End Function
End Class

End Namespace
