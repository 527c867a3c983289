Option Explicit On 

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ' class constants

    ' class variables


    Friend Function TimeValue(ByVal strTime As String, ByVal nRepeat As Integer) As Integer
        ' strTime is legal if ><=6/XX:XX (is 4-9 characters AND has at least one ":" AND has an hh AND has an mm AND hh < 24 AND mm < 60)
        ' TimeValue is the minutes after base time in the given timezone.  max 1440*nRepeat
        Dim nDay As Integer = GetDayPrefix(strTime)

        ' The slash is prepended so InStrRev finds a position that points one past the last "/" in
        ' the original; "3/12:30" gives position 3 and leaves "12:30", and a time with no "/"
        ' gives position 1 and is kept whole.
        strTime = Trim(Mid(strTime, InStrRev("/" & strTime, "/")))
        Dim nLen = Len(strTime)
        Dim nChar As Integer = InStr(strTime, ":")
        ' nChar is the 1-based colon position, while strTime(nChar) is the 0-based character just
        ' after it, the first minute digit. Length 4 means "h:mm" and length 5 or more means
        ' "hh:mm", optionally followed by a two-character "+n" or "-n" suffix.
        If nLen >= 4 And nDay <= 6 And nChar <> 0 _
            And nChar < nLen _
            AndAlso (((nLen = 4 And nChar = 2) _
              Or (nLen >= 5 And nChar = 3 And strTime(0) < "6")) _
            And strTime(nChar) < "6") Then
            TimeValue = Val(Mid(strTime, 1, nChar - 1) * 60 + Val(Mid(strTime, nChar + 1, 2)))
            ' add day prefix in minutes
            If nDay <> -1 Then TimeValue += 1440 * nDay
            ' nRepeat arrives in hours, or -1 for a plain day; from here on it is in minutes (-1
            ' becomes 1440, 2 becomes 120).
            If nRepeat = -1 Then
                nRepeat = 1440 ' this is arbitrary. It could be growing with the service 
            Else
                nRepeat *= 60
            End If
            ' A suffix is recognised only in the second-to-last character, so it holds a single
            ' digit; that digit counts whole repeat periods of nRepeat minutes.
            If InStr("+-", strTime(nLen - 2)) Then
                TimeValue += CInt(Val(Mid(strTime, nLen - 1)) * nRepeat)
            End If
        Else
            ' -2500 marks an unparsable time. The success path never returns a negative value.
            Return -2500
        End If
    End Function

    Private Function FormatTime(ByVal nTimeMin As Integer, ByVal nDay As Integer) As String
        ' nTimeMin is counting minutes after midnight (0-1440)
        ' check for rollover
        FormatTime = ""
        ' A day rollover is applied only when it is later than the given day. Otherwise the
        ' minutes stay unreduced, so 1500 minutes with day 2 prints "2/25:00".
        Dim nDayRoll As Integer = nTimeMin \ 1440
        If nDayRoll > 0 And nDay <> -1 Then
            If nDayRoll > nDay Then ' may be illegal input Time 

                nDay = nDayRoll
                ' And keep within one week
                nDay = (nDay + 7) Mod 7
                ' keep the rest
                nTimeMin = nTimeMin Mod 1440
            End If
        End If
        ' build the output string
        FormatTime = Format(nTimeMin \ 60, "00") & ":" & Format(nTimeMin Mod 60, "00")
        ' add day prefix
        If nDay >= 0 Then FormatTime = Format(nDay, "0") & "/" & FormatTime
    End Function

    Friend Function GetDayPrefix(ByVal strTime As String) As Integer
        ' returns -1 for no day prefix, 0-6 for a legal day prefix
        Dim nChar As Integer = InStr(strTime, "/")
        ' day prefix-less time are pulled as times only because the "/" was not found in them
        If nChar >= 2 Then Return Val(strTime(nChar - 2))
        Return -1
    End Function
    Friend Function GetTimePrefix(ByVal strTime As String) As String
        Dim nChar As Integer = 1
        strTime = Trim(strTime)
        ' Strings shorter than 5 characters return an empty prefix.
        If Len(strTime) >= 5 Then
            strTime = UCase(strTime)
            If strTime(0) = "@" Then nChar += 1
            If Mid(strTime, nChar, 3) = "TNG" Then nChar += 3
            ' nChar is 1-based but strTime(nChar) is 0-based, so this tests the character after
            ' the day digit; +2 skips digit and slash. "@TNG3/12:00" returns "@TNG3/".
            If strTime(nChar) = "/" Then nChar += 2 ' includes illegal prefix
        End If
        Return Mid(strTime, 1, nChar - 1)
    End Function

    Friend Function ChkArrDiffDay(ByVal strDepTime As String, ByRef strOrig As String, ByVal strArrTime As String, ByRef strDest As String, ByVal nRepeat As Integer) As String
        ' check if Arrival day will be different from the given strDepTime and strOrig and return the Time with a different day 
        strArrTime = Trim(Mid(strArrTime, InStrRev("/" & strArrTime, "/")))
        If strArrTime = "" Then Return strArrTime

        Dim nPastMidnight As Integer
        Dim nLen As Integer = Len(strArrTime) - 2
        ' An arrival that already carries a "+n" or "-n" suffix is returned unchanged.
        If InStr("+-", strArrTime(nLen)) Then Return strArrTime

        strDepTime = Mid(strDepTime, InStrRev("/" & strDepTime, "/"))
        nPastMidnight = 0
        If nRepeat = -1 Then
            nRepeat = 1440 ' this is arbitrary. It could be growing with the service 
        Else
            nRepeat *= 60
        End If

        Dim strDiffDay As String
        If chkLocalTime.Checked Then
            Dim nTimeArr As Integer = TimeValue(strArrTime, nRepeat)
            ' Moves the departure into the destination's time basis: subtract the origin offset,
            ' add the destination offset.
            Dim nTimeDep As Integer = TimeValue(strDepTime, nRepeat) - GetTimeOffset(strOrig) + GetTimeOffset(strDest)
            If nRepeat > 0 Then
                ' If turnaround time is at midnight exactly, then nPastMidnight=0 (no Day difference added)
                While nTimeDep < 0
                    nTimeDep += nRepeat
                    nPastMidnight -= 1
                End While
                While nTimeDep > nRepeat
                    nTimeDep -= nRepeat
                    nPastMidnight += 1
                End While
            End If
            ' An arrival earlier than the departure on the clock lands on the next day.
            If nTimeArr < nTimeDep Then nPastMidnight += 1
        ElseIf strArrTime < strDepTime Then
            nPastMidnight = 1
        End If
        ' build the output string
        strDiffDay = Format(nPastMidnight, "#")
        If nPastMidnight > 0 Then strDiffDay = "+" & strDiffDay

        Return strArrTime & strDiffDay

    End Function
    Friend Function xChkArrDiffDay(ByVal strDepTime As String, ByRef strOrig As String, ByVal strArrTime As String, ByRef strDest As String, ByVal nRepeat As Integer) As String
        ' check if Arrival day will be different from the given strDepTime and strOrig and return the Time with a different day 
        strArrTime = Trim(Mid(strArrTime, InStrRev("/" & strArrTime, "/")))
        If strArrTime = "" Then Return strArrTime

        Dim nPastMidnight As Integer
        Dim nLen As Integer = Len(strArrTime) - 2
        If InStr("+-", strArrTime(nLen)) Then Return strArrTime

        strDepTime = Mid(strDepTime, InStrRev("/" & strDepTime, "/"))
        nPastMidnight = 0
        If nRepeat = -1 Then
            nRepeat = 1440 ' this is arbitrary. It could be growing with the service 
        Else
            nRepeat *= 60
        End If

        Dim strDiffDay As String
        If chkLocalTime.Checked Then
            Dim nTimeArr As Integer = TimeValue(strArrTime, nRepeat)
            Dim nOffsetOrig As Integer = 0
            If chkLocalTime.Checked Then nOffsetOrig = -GetTimeOffset(strOrig) + GetTimeOffset(strDest)
            Dim nTimeDep As Integer = TimeValue(strDepTime, nRepeat) + nOffsetOrig
            If nRepeat > 0 Then
                ' The day count moves with the opposite sign to the loops in ChkArrDiffDay.
                While nTimeDep < 0
                    nTimeDep += nRepeat
                    nPastMidnight += 1
                End While
                While nTimeDep > nRepeat
                    nTimeDep -= nRepeat
                    nPastMidnight -= 1
                End While
            End If
            If nTimeArr < nTimeDep Then nPastMidnight += 1
        ElseIf strArrTime < strDepTime Then
            nPastMidnight = 1
        End If

        strDiffDay = Format(nPastMidnight, "#")
        If nPastMidnight > 0 Then strDiffDay = "+" & strDiffDay

        Return strArrTime & strDiffDay

    End Function

    ' Time formatting

    Private Sub TimeZoneChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkLocalTime.CheckedChanged, cbTimeZone.SelectedIndexChanged, _
        rbStdTime.CheckedChanged, rbSumTime.CheckedChanged
        Dim fOK As Boolean
        ' Pending edits are saved before the time basis changes, so they are converted together
        ' with the rest of the list.
        SaveCurrentChanges(True)
        ' save current flight plan
        fOK = chkLocalTime.Checked
        ' Airport-local time takes its offset from the airport's standard or summer column; a
        ' fixed time zone is only selectable when local time is off.
        rbStdTime.Enabled = fOK
        rbSumTime.Enabled = fOK
        cbTimeZone.Enabled = Not fOK

        fOK = rbStdTime.Checked

        fOK = rbSumTime.Checked
        ' switch back and forth between local times and UTC
        If sender IsNot cbTimeZone AndAlso Not DisplayLocalTimes() Then _
            MsgBox("One or more flight plans in the Flight Plan List refer to one or more airports that are not known to the system or for which the time zone cannot be determined.  You will not be able to edit these flight plans using local time.")
        GetCurrentFP()
    End Sub

    Private Function GetTimeOffset(ByVal strAP As String) As Integer
        ' computes time offset in case of UTC and DST, 
        ' acccording to user settings standard time and summer time
        GetTimeOffset = 0
        If strAP = "" Then Return 0
        If chkLocalTime.Checked Then
            ' use airport times
            If TimeZoneKnown(strAP) Then
                Dim strAPItem() As String = GetAPListItemByStr(strAP)
                ' Airport list item column 8 is the summer offset and column 7 the standard
                ' offset, both in hours.
                If rbSumTime.Checked Then
                    ' momentarily use Summer Time
                    GetTimeOffset = Val(strAPItem(8))
                Else
                    ' use Standard Time
                    GetTimeOffset = Val(strAPItem(7))
                End If
            End If
        Else
            ' use a time zone reference different from the airport
            If cbTimeZone.SelectedIndex <> -1 Then _
                GetTimeOffset = CType(cbTimeZone.SelectedItem, ValueDescriptionPair).Value ' *** cast
        End If
        ' convert to minutes
        Return GetTimeOffset * 60
    End Function

    Friend Function UTCToLocalTime(ByVal strTime As String, ByVal strAP As String, ByVal nRepeat As Integer) As String
        ' presumes that a timezone string is available in the general settings and an airport
        ' passes a time with day prefix and converts is with time correction, keeping the prefix
        Return AdjustTime(strTime, GetTimeOffset(strAP), -2, nRepeat)
    End Function

    Friend Function LocalToUTCTime(ByVal strTime As String, ByVal nDay As Integer, ByVal strAP As String, ByVal nRepeat As Integer) As String
        ' presumes that a timezone string is available in the general settings and an airport
        ' passes a time without day prefix and converts is with time rollover check and correction 
        Return AdjustTime(strTime, -GetTimeOffset(strAP), nDay, nRepeat)
    End Function

    Friend Function AdjustTime(ByVal strTime As String, ByVal nCorr As Integer, ByVal nDay As Integer, ByVal nRepeat As Integer) As String
        ' accepts any time with and without day prefix in real time base only
        ' nday==-1 no check with rollover, 0 don't touch day prefix, if any
        Dim nDayPref As Integer = GetDayPrefix(strTime)
        strTime = Trim(Mid(strTime, InStrRev("/" & strTime, "/")))
        ' Takes the later of the requested day and the string's own prefix. With nDay = -2, a
        ' prefix of 0-6 always wins and a missing prefix (-1) also wins, so the result keeps
        ' whatever prefix the input had.
        If nDay <> -1 And nDayPref > nDay Then nDay = nDayPref
        Dim nLen As Integer = Len(strTime) - 2
        ' A "+n" or "-n" suffix is folded into the day and stripped only when a day is being
        ' tracked; "3/23:30+1" becomes day 4 and "23:30".
        If nLen >= 0 AndAlso (nDay >= 0 And Not InStr("+-", strTime(nLen)) = 0) Then
            nDay += Val(Mid(strTime, nLen + 1))
            strTime = Mid(strTime, 1, nLen)
            ' keep within one week
            nDay = (nDay + 7) Mod 7
        End If
        If strTime <> "" Then
            ' TimeValue is given nRepeat still in hours; it is converted to minutes only
            ' afterwards for the normalisation loops.
            Dim nTimeMin = TimeValue(strTime, nRepeat) + nCorr
            If nRepeat = -1 Then
                nRepeat = 1440 ' this is arbitrary. It could be growing with the service 
            Else
                nRepeat *= 60
            End If
            If nRepeat > 0 Then
                nDayPref = 0
                'check for integration of +/- XX
                ' correction may differ fron nMaxValue, so use as offset for normalization
                ' nDayPref is positive for rollover in any direction
                While nTimeMin < 0
                    nTimeMin += nRepeat
                    nDayPref -= 1
                End While
                While nTimeMin >= nRepeat
                    nTimeMin -= nRepeat
                    nDayPref += 1
                End While
                ' The +7 keeps the Mod result non-negative when the day moves back from day 0, so
                ' 0 - 1 gives 6.
                If nDay >= 0 Then nDay = (nDay + nDayPref + 7) Mod 7
            End If
            Return FormatTime(nTimeMin, nDay)
        End If
        Return ""
    End Function

    Private Sub btnAPSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPSelectAll.Click
        ' select all 
        Dim I As Integer
        For I = lbAP.Items.Count - 1 To 0 Step -1 : lbAP.SetSelected(I, True) : Next I
    End Sub

    Private Sub btnNewFPFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFPFile.Click
        If (fFPListChanged Or fACListChanged) AndAlso MsgBox("Changes to flight plan and/or aircraft lists have not been saved. Proceed anyway?", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then _
          Exit Sub
        lbFP.Items.Clear()
        ClearACList()
        FPListChanged(-1)
        ACListChanged(-1)
    End Sub

    Private Sub btnFPSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFPSave.Click, btnFPAdd.Click, btnFPInsert.Click
        Dim nSaveMode As Integer
        If sender Is btnFPAdd Then
            nSaveMode = 1
        ElseIf sender Is btnFPSave Then
            nSaveMode = 0
        Else
            nSaveMode = -1
        End If
        SaveFP(FormatFPforSave(), nSaveMode)
    End Sub

    Private Sub rbFS9Days_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFS9Days.CheckedChanged, rbFSXDays.CheckedChanged
        ' toggle between Day encoding modes 
        Dim fOK As Boolean = sender.Checked
        If fOK Then
            FSXDaysHeader(Application.StartupPath & "\Work\FlightPlans_Last.txt", sender Is rbFSXDays)
            SaveCurrentChanges(False)
            strCurrentFP = ""
            GetCurrentFP()
        End If
    End Sub
    Private Sub xbtnChgDayCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' changes day encoding modes
        Dim nSelected, nCode, nDim, nStart, nMult, nDay, nNewDay, nItem As Integer
        Dim strFP() As String

        ' deselect currently selected flightplan so that when the rest of the list is selected
        ' then the processing of finding sselected flightplans before the new locations are
        ' calculated is not done.
        nSelected = CheckMultFPListItemsSelected(False)

        SaveCurrentChanges(False)
        If rbFS9Days.Checked Then
            ' FS9 marking converts by -1 day and FSX marking by +1; after the loop the other
            ' scheme's button is checked.
            nCode = -1
        ElseIf rbFSXDays.Checked Then
            nCode = 1
        Else
            MsgBox("No day encoding specified") : Exit Sub
        End If

        Try
            ' The loop runs backwards, so Insert followed by RemoveAt(nItem + 1) replaces the line
            ' in place without shifting items still to be visited.
            For nItem = lbFP.Items.Count - 1 To 0 Step -1
                Dim strFPD As String = lbFP.Items(nItem).ToString
                If strFPD.StartsWith("AC#") And Not InStr(strFPD, "/") = 0 Then
                    strFP = Split(strFPD, ",")
                    nDim = strFP.GetUpperBound(0)
                    ' their are no /days in the FP title. Don't search for it.
                    For nStart = 5 To nDim - 1
                        ' From field 5 on, fields repeat in groups of 6, and only the first two of
                        ' each group hold day-prefixed times.
                        nMult = (nStart - 5) Mod 6

                        ' iterate the changing of codes only on entries in the array for leg days
                        If nMult = 0 Or nMult = 1 Then

                            ' if InStr finds a "/" at 1 then it is presupposed that the remainder
                            ' following is relative to the base time and there is no day code
                            nDay = InStr(strFP(nStart), "/")
                            If nDay > 1 Then
                                ' recalculate the day code within a 7 day week
                                nNewDay = (CInt(Mid(strFP(nStart), nDay - 1, 1)) + nCode + 7) Mod 7
                                ' replace the original code with the modified code
                                strFP(nStart) = Mid(strFP(nStart), 1, nDay - 2) & CStr(nNewDay) & Mid(strFP(nStart), nDay)
                            End If
                        End If
                    Next nStart

                    ' reassemble string
                    lbFP.Items.Insert(nItem, Join(strFP, ","))
                    lbFP.Items.RemoveAt(nItem + 1)
                End If
            Next nItem

            If nSelected <> -1 Then lbFP.SelectedIndex = nSelected
            If nCode = 1 Then
                rbFS9Days.Checked = True ' EventHandler is called which calls CurrentChanges. 
            Else
                rbFSXDays.Checked = True ' EventHandler is called which calls CurrentChanges. 
            End If

        Catch ex As Exception
            ' nItem is the 0-based list index of the failing line.
            MsgBox("Flight Plan List contains an invalid flight plan at Line """ & nItem & """." & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub btnChgDayCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChgDayCode.Click
        ' changes day encoding modes
        Dim nSelected, nCode, nItem As Integer
        Dim strFP() As String

        ' deselect currently selected flightplan so that when the rest of the list is selected
        ' then the processing of finding sselected flightplans before the new locations are
        ' calculated is not done.
        nSelected = CheckMultFPListItemsSelected(False)

        SaveCurrentChanges(False)
        If rbFS9Days.Checked Then
            nCode = -1
        ElseIf rbFSXDays.Checked Then
            nCode = 1
        Else
            MsgBox("No day encoding specified") : Exit Sub
        End If

        Try
            For nItem = lbFP.Items.Count - 1 To 0 Step -1
                Dim strFPD As String = lbFP.Items(nItem).ToString
                If strFPD.StartsWith("AC#") And Not InStr(strFPD, "/") = 0 Then
                    strFP = Split(strFPD, ",")

                    ' The line is rewritten only when ChangeDayCode reports a change.
                    If ChangeDayCode(strFP, nCode) Then
                        lbFP.Items.Insert(nItem, Join(strFP, ","))
                        lbFP.Items.RemoveAt(nItem + 1)
                    End If
                End If
            Next nItem
            If nSelected <> -1 Then lbFP.SelectedIndex = nSelected
            If nCode = 1 Then
                rbFS9Days.Checked = True ' EventHandler is called which calls CurrentChanges. 
            Else
                rbFSXDays.Checked = True ' EventHandler is called which calls CurrentChanges. 
            End If

        Catch ex As Exception
            MsgBox("Flight Plan List contains an invalid flight plan at Line """ & nItem & """." & vbNewLine & ex.Message)
        End Try

    End Sub


    Private Sub btnLegSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegSave.Click
        ' save on the leg already in the list

        Dim nSel As Integer = GetLegListIndexByStr(strCurrentLeg)
        If nSel <> -1 Then
            SaveLeg(nSel)
        Else
            MsgBox("The leg currently in the editor has been removed from the Leg List.")
        End If
    End Sub

    Private Sub btnLegNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegAdd.Click, btnFPNew.Click, btnLegInsert.Click
        ' new leg mode

        If sender Is btnFPNew AndAlso Not SaveCurrentChanges(False) Then Exit Sub
        If sender Is btnFPNew Then
            ClearBaseData()
            If GetACListCount() > 0 Then SetACListText("Select Aircraft")
        End If
        ' The argument is True for Add and New and False for Insert.
        If MakeNewLegListItem(sender Is btnLegAdd Or sender Is btnFPNew) <> -1 Then
            ParseLeg()
            LegListChanged(1)
        End If
        If sender Is btnFPNew Or lbLegs.Items.Count = 1 Then
            tbLevel.Focus() ' set focus on Level for new FP
        Else
            tbFN.Focus() ' set focus on FN for new Leg
        End If
    End Sub

    Private Sub btnLegDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegDelete.Click
        'delete current leg
        If MsgBox("Please confirm that this leg of the flight plan is to be deleted", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
        ' The editor is cleared only when the deleted leg is the one being edited.
        If GetLegListStringSelected = strCurrentLeg Then ClearLegData()
        If DeleteLegListItemSelected() <> -1 Then
            ParseLeg()
        Else
            strCurrentLeg = ""
        End If
        LegListChanged(1)
    End Sub

    Private Sub lbLegs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbLegs.SelectedIndexChanged
        ' Check if blank leg was deselected ( same as unsaved FN UP set in btnLegAdd )
        ' Caving in (not deleting) will delete an empty leg item in the list
        If strCurrentLeg <> EMPTY_LIST_ITEM Then Exit Sub
        Dim nIndexOldString As Integer = GetLegListIndexByStr(strCurrentLeg)
        ' Reselecting the same item changes nothing.
        If nIndexOldString = lbLegs.SelectedIndex Then Exit Sub
        ' either was deleted or renamed

        ' If a newly added leg has not been saved and is deselected it becomes empty again. 
        ' Remove it if the user does not press Save 
        If btnLegSave.Enabled Then
            ' leg was changed.
            If MsgBox("A blank leg may not be left unselected in the Leg List.  Do you want to save to it from the editor?  Otherwise, it will be deleted.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' user wants to save it
                If nIndexOldString <> -1 AndAlso SaveLeg(nIndexOldString) Then
                    ' already renamed by save
                    nIndexOldString = -1
                End If
            End If
        End If
        ' do not save, just delete
        If nIndexOldString <> -1 Then
            DeleteLegListItemByIndex(nIndexOldString)
            If lbLegs.SelectedIndex <> -1 Then ParseLeg() ' except there is no previous selection
        End If
        LegListChanged(1)
    End Sub

    Private Sub lbLegs_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbLegs.DoubleClick
        ' parse the selected leg back into the current leg of the flight plan
        If lbLegs.SelectedIndex <> -1 Then
            ParseLeg()
            tbFN.Focus()
        End If
    End Sub

    Private Sub btnFPDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFPDelete.Click
        Dim nInx As Integer
        Dim nSelectedIndices As ListBox.SelectedIndexCollection = lbFP.SelectedIndices
        Dim nCount As Integer = nSelectedIndices.Count
        If nCount <> 0 Then
            Dim strFlightPlanSelections As String = "the selected Flight Plan List item is"
            If nCount > 1 Then strFlightPlanSelections = "all selected Flight Plans List items are"
            If MsgBox("Please confirm that " & strFlightPlanSelections & " be deleted.", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                Exit Sub
            Else
                ' Removing from the highest selected index down keeps the lower selected indices
                ' valid.
                For nInx = nCount - 1 To 0 Step -1
                    If Trim(lbFP.Items(nSelectedIndices(nInx).ToString)) = strCurrentFP Then
                        ClearBaseData()
                    End If
                    lbFP.Items.RemoveAt(nSelectedIndices(nInx))
                Next nInx
                FPListChanged(1)
            End If
        Else
            MsgBox("No item is selected in the Flight Plan List.")
        End If
    End Sub

    Private Sub btnFPTextEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFPTextEdit.Click
        OpenFPTextEditor()
    End Sub

    Private Sub lbFP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbFP.SelectedIndexChanged
        FPListChanged(0) ' this is called whenever the flight plan list item is selected.
    End Sub

    Private Sub lbFP_DoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbFP.MouseDoubleClick

        ' Note that this function is only triggered by and returns with a valid selection in the true FP listbox
        If LTrim(lbFP.Items.Count) = 0 Or CheckMultFPListItemsSelected(True) = -1 Then Exit Sub

        strCurrentFP = Trim(lbFP.SelectedItem.ToString)
        ' Only lines starting with "AC#" are parsed as flight plans; any other line opens the text
        ' editor.
        If strCurrentFP.StartsWith("AC#") Then
            ' The double-click is abandoned if pending changes to the current plan are not saved.
            If Not SaveCurrentChanges(False) Then Exit Sub
            ParseFP(strCurrentFP)
        Else
            OpenFPTextEditor()
        End If
    End Sub

End Class
End Namespace
