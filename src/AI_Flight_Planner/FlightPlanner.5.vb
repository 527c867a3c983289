' Saves the planner's aircraft, airport and flight plan lists to text files, and moves one flight
' plan between the Flight Plan List and the editor controls. SaveAircraftFile first builds a list
' of aircraft-list indices in the required order, then writes each item as a line or hands it to a
' caller's list; the SaveLast_ routines dump whole lists for reload, and FSXDaysHeader rewrites a
' file's first header line. ParseFP spreads currentFP into the legs list, FormatFPforSave rebuilds
' an FPListItem from those legs and validates it, and SaveFP stores it back into lbFP. Form-level
' flags such as bListChanged_FP, bListChanged_LG, bCurrentLegChanged and sCurrentFP connect these
' steps, and ListChanged_FP and ListChanged_LG turn them into label visibility and button enabled
' states.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports System.Text

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

#Region "Save Methods"

    ''' <summary>
    ''' Returns False if the user refuses a prompt, the write fails or the progress bar is aborted;
    ''' with an empty aircraft list it returns True and writes nothing. When listAC is given, items
    ''' are appended to it and no file is touched. A non-empty sCompile means compile mode: no
    ''' backup, no unused-aircraft prompt, and a missing aircraft always stops the save.
    ''' </summary>
    Private Function SaveAircraftFile(ByRef sACPath As String, ByRef listAC As List(Of ACListItem), _
            ByRef listACRefNo As List(Of Integer), ByVal sCompile As String) As Boolean
        Dim sw As IO.StreamWriter = Nothing

        Dim nIdx As Integer
        Dim nIdx2 As Integer
        Dim strPrefix As String
        Dim bOK As Boolean
        Dim nSaveOrder As List(Of Integer) = New List(Of Integer)
        ' Holds the numbers of required aircraft that are missing from the Aircraft List, for the
        ' summary message after the loop.
        Dim bUniqueMissingACMsg As List(Of Integer) = New List(Of Integer)
        Dim strOut As String
        Dim nAns As Integer
        Dim nIdxList As Integer
        Dim nRefNo As Integer
        Dim listItem As ACListItem = New ACListItem
        Dim sBakPath As String
        Dim sPath As String = ""
        Dim bUnusedOK As Boolean
        Dim bBakMade As Boolean

        bOK = True
        If cbAC.Items.Count > 0 Then
            ParseFilePath(sACPath, , sPath)

            ' The backup path is worked out before the Try so that the Catch can copy the backup
            ' back over a half-written file.
            sBakPath = BackupFilePath(sACPath)

            Try
                NewProgressBar_1(cbAC.Items.Count, "Saving aircraft file", "AC file save")

                ' Three orderings: the caller's reference-number list, ascending reference number
                ' when sorting by title, or the order shown in the Aircraft List.
                If Not listACRefNo Is Nothing Then
                    ' order in current aircraft list is NOT defining the order.
                    ' Get the list in the required order (accounting for missing and unused required airctaft)

                    For nIdx = 0 To listACRefNo.Count - 1
                        strPrefix = ""
                        nRefNo = listACRefNo.Item(nIdx)
                        ' A result of -1 means the required aircraft is not in the Aircraft List.
                        nIdxList = GetListIndexByRefNo_AC(nRefNo)
                        If nIdxList <> -1 Then
                            nSaveOrder.Add(nIdxList)
                            If DirectCast(cbAC.Items(nIdxList), ACListItem).Cruise = 0 Then
                                strPrefix = " cruise speed is 0."
                            End If
                        ElseIf MakeUniqueList(bUniqueMissingACMsg, nRefNo) Then
                            strPrefix = " is required for flight plan but not in Aircraft List."
                        End If
                        If strPrefix <> "" Then
                            strOut = "AC#" & nRefNo & strPrefix

                            ' Starting from vbNo means a missing aircraft in compile mode gets
                            ' only an information box and still ends the save. A zero cruise speed
                            ' always asks whether to continue.
                            nAns = vbNo
                            If sCompile <> "" And nIdxList = -1 Then
                                MsgBox(strOut)
                            Else
                                nAns = MsgBox(strOut & " Continue with save?", MsgBoxStyle.YesNo)
                            End If
                            If nAns = vbNo Then
                                bOK = False
                                ' Emptying the order makes the write block below skip, so the
                                ' existing file is left as it was.
                                nSaveOrder.Clear()
                                bUniqueMissingACMsg.Clear()
                                Exit For
                            End If
                        End If
                    Next
                    If nSaveOrder.Count > 0 Then
                        If sCompile = "" Then

                            ' The question about unused aircraft is asked at most once. If the
                            ' answer is No, the loop stops at the first unused aircraft, before it
                            ' is added, so none are saved. If the answer is Yes, the flag drops
                            ' and every later unused aircraft is appended without asking.
                            bUnusedOK = True
                            For nIdx = 0 To cbAC.Items.Count - 1
                                nRefNo = DirectCast(cbAC.Items(nIdx), ACListItem).RefNo
                                ' An aircraft whose number is not in listACRefNo is unused.
                                nIdx2 = listACRefNo.IndexOf(nRefNo)
                                If nIdx2 < 0 Then
                                    If bUnusedOK Then
                                        If MsgBox("Unused aircraft in Aircraft List.  Do you wish to save them?", MsgBoxStyle.YesNo) = vbNo Then
                                            Exit For
                                        Else
                                            bUnusedOK = False
                                        End If
                                    End If
                                    ' Unused aircraft are stored after the required ones.
                                    nSaveOrder.Add(nIdx)
                                End If
                            Next
                        End If
                        ' This message is shown even after the user chose to continue, so the
                        ' missing numbers are still reported.
                        If bUniqueMissingACMsg.Count > 0 Then
                            MsgBox("The following aircraft are used in the flight plan file just saved but were not in the Aircraft List: " & _
                                    UniqueListMsg(bUniqueMissingACMsg, True))
                        End If
                    End If
                ElseIf rbTitle.Checked Then
                    ' listACRefNo is ByRef, so the caller receives the sorted list. For example,
                    ' reference numbers 7, 2 and 5 at rows 0, 1 and 2 sort to 2, 5, 7, which gives
                    ' the save order 1, 2, 0.
                    listACRefNo = New List(Of Integer)
                    For nIdx = 0 To cbAC.Items.Count - 1
                        listACRefNo.Add(GetRefNoByIndex_AC(nIdx))
                    Next
                    listACRefNo.Sort()
                    For nIdx = 0 To listACRefNo.Count - 1
                        nSaveOrder.Add(GetListIndexByRefNo_AC(listACRefNo.Item(nIdx)))
                    Next
                Else
                    ' order in aircraft list is defining the order
                    For nIdx = 0 To cbAC.Items.Count - 1
                        nSaveOrder.Add(nIdx)
                    Next
                End If

                If nSaveOrder.Count > 0 Then
                    If listAC Is Nothing Then
                        ' A backup is only taken for a real file save, and bBakMade records it so
                        ' the Catch restores only a backup made here.
                        If FileIO.FileSystem.FileExists(sACPath) AndAlso sCompile = "" Then
                            FileIO.FileSystem.CopyFile(sACPath, sBakPath, True)
                            bBakMade = True
                        End If
                        ' The file is opened for overwrite, not append, and written as ASCII.
                        sw = FileIO.FileSystem.OpenTextFileWriter(sACPath, False, System.Text.Encoding.ASCII)
                    End If

                    For nIdx = 0 To nSaveOrder.Count - 1
                        nIdxList = Val(nSaveOrder.Item(nIdx))
                        ' A -1 index can come from the reference-number lookup in the
                        ' sorted-by-title path, and it is skipped here.
                        If nIdxList <> -1 Then
                            listItem = DirectCast(cbAC.Items(nIdxList), ACListItem)
                            If listAC Is Nothing Then
                                ' The second argument is True only when compiling while
                                ' bCompileRaw is False.
                                sw.WriteLine(ListItemToFileLine_AC(listItem, Not (sCompile = "" OrElse bCompileRaw)))
                            Else
                                listAC.Add(listItem)
                            End If
                        End If
                        IncProgressBar_1(1)
                        ' DoEvents lets the form handle an abort request, which is then seen
                        ' through bAbort; the Finally block still closes the writer and the
                        ' progress bar.
                        Application.DoEvents()
                        If bAbort Then Return False
                    Next
                End If
                ' The changed marker is cleared only for a user save, not for a compile.
                If sCompile = "" Then lblACListChanged.Visible = False
            Catch exIO As System.Exception
                MsgBox("Could not write aircraft file.  Please rename backup (.bak) file" & vbCrLf & exIO.Message)
                ' The writer is closed and set to Nothing before the backup is copied back, so the
                ' file is released and the Finally block does not close it a second time.
                If sw IsNot Nothing Then
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                End If
                If bBakMade Then
                    Try
                        ' Errors while restoring the backup are ignored; the message above has
                        ' already told the user to rename the .bak file by hand.
                        FileIO.FileSystem.CopyFile(sBakPath, sACPath, True)
                    Catch
                    End Try
                End If
                bOK = False
            Finally
                CloseProgressBar_1("AC file save")
                If sw IsNot Nothing Then
                    sw.Close()
                    sw.Dispose()
                End If
            End Try

        End If

        Return bOK

    End Function

    ''' <summary>
    ''' Writes every flight plan in the list to sLastPath for reload, starting with a
    ''' "//FSXDAYS=FALSE" header. Errors only produce a message box.
    ''' </summary>
    Private Sub SaveLast_FP()
        Dim sw As IO.StreamWriter = Nothing
        Dim objItem As Object

        Try
            sw = FileIO.FileSystem.OpenTextFileWriter(sLastPath, False, System.Text.Encoding.ASCII)
            sw.WriteLine("//FSXDAYS=FALSE")
            For Each objItem In lbFP.Items
                sw.WriteLine(ListItemToFileLine_FP(DirectCast(objItem, FPListItem), True))
            Next
        Catch exIO As System.Exception
            MsgBox("Unable to save Flight Plan List for reload." & vbCrLf & vbCrLf & exIO.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes the Aircraft List to Work\Aircraft_Last.txt under the startup folder, one line per
    ''' item, for reload. Errors only produce a message box.
    ''' </summary>
    Private Sub SaveLast_AC()
        Dim sw As IO.StreamWriter = Nothing
        Dim objItem As Object

        Try
            sw = FileIO.FileSystem.OpenTextFileWriter(System.Windows.Forms.Application.StartupPath & "\Work\Aircraft_Last.txt", False, System.Text.Encoding.ASCII)
            For Each objItem In cbAC.Items
                sw.WriteLine(ListItemToFileLine_AC(DirectCast(objItem, ACListItem), False))
            Next
        Catch exIO As System.Exception
            MsgBox("Unable to save Aircraft List for reload." & vbCrLf & vbCrLf & exIO.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes the Airport List to Work\Airports_Last.txt under the startup folder, one line per
    ''' airport, for reload. Errors only produce a message box.
    ''' </summary>
    Private Sub SaveLast_AP()
        Dim sw As IO.StreamWriter = Nothing
        Dim objItem As Object

        Try
            sw = FileIO.FileSystem.OpenTextFileWriter(System.Windows.Forms.Application.StartupPath & "\Work\Airports_Last.txt", False, System.Text.Encoding.ASCII)
            For Each objItem In lbAP.Items
                sw.WriteLine(ListItemToFileLine_AP(DirectCast(objItem, APListItem)))
            Next
        Catch exIO As System.Exception
            MsgBox("Unable to save Airport List for reload." & vbCrLf & vbCrLf & exIO.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Puts a "//FSXDAYS=TRUE" or "//FSXDAYS=FALSE" header as the first line of an existing file,
    ''' replacing any header already there. Nothing happens when the file does not exist.
    ''' </summary>
    Private Sub FSXDaysHeader(ByVal sFile As String, ByVal bFSXDays As Boolean)
        Dim sRaw As String
        Dim nCount As Integer

        If FileIO.FileSystem.FileExists(sFile) Then
            sRaw = FileIO.FileSystem.ReadAllText(sFile, System.Text.Encoding.ASCII)
            nCount = 0
            If sRaw.StartsWith("//FSXDAYS=") Then
                ' file already has a FSXDAYS header
                nCount = (sRaw & vbCrLf).IndexOf(vbCrLf) + 2
            End If
            ' Converting the Boolean to a string gives "True" or "False", which becomes TRUE or
            ' FALSE after ToUpper.
            sRaw = "//FSXDAYS=" & CType(bFSXDays, String).ToUpper & vbCrLf & sRaw.Substring(nCount)
            FileIO.FileSystem.WriteAllText(sFile, sRaw, False, System.Text.Encoding.ASCII)
        End If

    End Sub

#End Region


#Region "Base Flight Plan Handling"

    ''' <summary>
    ''' Returns True when the caller may go on: either nothing changed, the user answered No, or the
    ''' save succeeded. It returns False on Cancel or when SaveFiles fails.
    ''' </summary>
    Private Function CheckForChange() As Boolean
        Dim nAns As Integer

        If bListChanged_FP Or bACListChanged Or bNewACList Then nAns = MsgBox("The current flight plan and/or aircraft list has been changed.  Do you wish to save it/them?", MsgBoxStyle.YesNoCancel) Else nAns = MsgBoxResult.No
        Select Case nAns
            Case MsgBoxResult.Cancel
                Return False
            Case MsgBoxResult.No
                Return True
            Case Else
                Return SaveFiles(sCurrentFPFile, Nothing, Nothing, Nothing, "", 0, True)
        End Select

    End Function

    Private Sub GetCurrentFP()

        ' If no plan is loaded, the single selected item in lbFP is used; a plan with no aircraft
        ' number is treated as no plan at all.
        If currentFP Is Nothing AndAlso CheckMultListItemsSelected_FP(True) <> -1 Then currentFP = DirectCast(lbFP.SelectedItem, FPListItem)
        If Not currentFP Is Nothing AndAlso currentFP.ACRefNo > 0 Then
            ParseFP()
        Else
            currentFP = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads currentFP into the base fields and the legs list. It returns False when the plan has
    ''' no aircraft number or cannot be edited in local time. When currentFP is Nothing, it returns
    ''' True without doing anything.
    ''' </summary>
    Private Function ParseFP() As Boolean
        Dim lg As FPListItem.Leg = New FPListItem.Leg
        Dim ldata As LGListItem = New LGListItem
        Dim nIdx As Integer
        Dim nIdxAC As Integer
        Dim nCruise As Integer
        Dim nLegs As Integer
        Dim orig As String
        Dim dest As String
        Dim nOLDTOff_Std As Integer
        Dim nOLDTOff_Sum As Integer
        Dim bOLDTOff_Has As Boolean
        Dim bAbort As Boolean
        Dim sPrefix As String
        Dim fpItem As FPListItem
        Dim ddeLeg As DDE
        Dim sErr As String

        sErr = ""
        bAbort = False
        If currentFP Is Nothing = False Then
            sCurrentFP = currentFP.ToString
            fpItem = currentFP

            If fpItem.ACRefNo <= 0 Then Return False

            lbLegs.Items.Clear()
            lbLegs.BeginUpdate()
            sStartsAtAirport = ""

            nIdxAC = SelectListItemByRefNo_AC(fpItem.ACRefNo)
            If nIdxAC <> -1 Then
                nCruise = DirectCast(cbAC.Items(nIdxAC), ACListItem).Cruise
            Else
                sErr = sErr & vbCrLf & "- uses AC#""" & fpItem.ACRefNo & """ which is not in the Aircraft List"
                ' Only a missing aircraft adds to sErr; loading continues with a cruise speed of
                ' 0.
                If cbAC.Items.Count > 0 Then SetListTextBoxText_AC("Select Aircraft")
            End If

            tbTailNumber.Text = fpItem.ACReg
            tbLevel.Text = fpItem.Level
            ' 10080 minutes is one week, and only weekly plans can be shown consolidated.
            bCurrentFPWeekRepeat = fpItem.Repeat = 10080
            bConsolidate = bCurrentFPWeekRepeat AndAlso chkConsolidate.Checked
            If ChkRepeat(True, fpItem.Repeat) = False Then
                sErr = sErr & vbCrLf & "- has an invalid repeat period (24Hr. assumed)"
            End If

            rbIFR.Checked = (fpItem.IFR > 0)
            rbVFR.Checked = (fpItem.IFR = 0)

            ' The plan is a closed loop, so the first leg's origin is the last leg's destination.
            ' For example, destinations B, C, A give a first origin of A, so the legs run A→B, B→C
            ' and C→A.
            nLegs = fpItem.Legs.Count
            lg = fpItem.Legs.Item(nLegs - 1)
            orig = lg.Dest_ICAO
            bOLDTOff_Has = lg.Dest_HasUTCOffset
            nOLDTOff_Std = lg.Dest_UTCOffset_Std
            nOLDTOff_Sum = lg.Dest_UTCOffset_Sum

            For nIdx = 0 To nLegs - 1
                sPrefix = vbCrLf & "- Leg" & Format(nIdx, "00") & " "

                lg = fpItem.Legs.Item(nIdx)

                ldata = New LGListItem
                ldata.DepTime = lg.DepTime
                LegDOWFromTimeValue(lg.DepTime, fpItem.Repeat, ldata.DOW)
                dest = lg.Dest_ICAO
                ldata.Dest_ICAO = dest
                ldata.Dest_IATA = GetAirportIATAByICAO(dest)

                ddeLeg = CalcDDE(orig, dest, nCruise, lg.DepTime)
                ' A stored duration more than 2 minutes away from the calculated one marks the leg
                ' as having a user ETA; for example, calculated 95 against stored 100 sets
                ' IsUserETA.
                ldata.IsUserETA = Math.Abs(ddeLeg.Duration - lg.Duration) > 2

                ldata.TNG = lg.TNG
                ldata.ArrTime = lg.ArrTime

                ldata.Duration = lg.Duration
                ldata.Alt = lg.Alt
                ldata.UseFN = lg.UseFN
                ldata.FN = lg.FN

                ldata.Orig_ICAO = orig
                ldata.Orig_HasUTCOffset = bOLDTOff_Has
                ldata.Orig_UTCOffset_Std = nOLDTOff_Std
                ldata.Orig_UTCOffset_Sum = nOLDTOff_Sum

                ldata.Dest_HasUTCOffset = lg.Dest_HasUTCOffset
                ldata.Dest_UTCOffset_Std = lg.Dest_UTCOffset_Std
                ldata.Dest_UTCOffset_Sum = lg.Dest_UTCOffset_Sum

                ' These checks replace any earlier error text. Once bAbort is set, no later leg is
                ' put in the list, but the loop still runs to its end.
                If chkLocalTime.Checked Then
                    If Not lg.Dest_HasUTCOffset Then
                        bAbort = True
                        sErr = "refers to an airport (" & dest & ") not known to the system or for which the time zone cannot be determined.  It can not be edited using local times."
                    ElseIf fpItem.Repeat < 1440 Then
                        bAbort = True
                        sErr = "uses a sub-24hr repeat period and therefore cannot be edited using local time."
                    End If

                End If

                If bAbort = False Then
                    If bConsolidate Then
                        ' ConsolidateLeg gives the list row to merge this leg into. Times become
                        ' minutes within a day, so a Tuesday 08:00 departure at 2*1440+480 = 3360
                        ' becomes 480.
                        nIdxAC = ConsolidateLeg(ldata)
                        ldata.DepTime = ldata.DepTime Mod 1440
                        ldata.ArrTime = ldata.ArrTime Mod 1440
                    Else
                        nIdxAC = -1
                    End If
                    PutItemIntoList_LG(ldata, nIdxAC, False)
                End If

                ' This leg's destination and its time-zone data become the origin of the next leg.
                orig = dest
                bOLDTOff_Has = ldata.Dest_HasUTCOffset
                nOLDTOff_Std = ldata.Dest_UTCOffset_Std
                nOLDTOff_Sum = ldata.Dest_UTCOffset_Sum
            Next

            If bAbort = False Then
                ' The list is sorted only while it is filled, then set back to unsorted, so later
                ' edits keep their position.
                lbLegs.Sorted = True
                If lbLegs.Items.Count > 0 Then
                    lbLegs.SelectedIndex = 0
                    ParseLeg()
                End If
            Else
                lbLegs.Items.Clear()
                ClearBaseData()
            End If

            lbLegs.EndUpdate()
            lbLegs.Sorted = False
            ListChanged_LG(-1)

            If sErr = "" Then
                EnableTimeZoneSelection()
            Else
                MsgBox("This flight plan " & sErr)
            End If

        End If

        Return bAbort = False

    End Function

    ''' <summary>
    ''' Rebuilds an FPListItem from the base fields and the legs list, then validates it. It returns
    ''' Nothing if the user cancels, a leg save fails, or errors are found and saving with them is
    ''' refused.
    ''' </summary>
    Private Function FormatFPforSave(ByVal fAllowSaveWithErrors As Boolean) As FPListItem

        Dim fp As FPListItem
        Dim nPos As Integer
        Dim nIdx As Integer
        Dim lg As FPListItem.Leg
        Dim lgItem As LGListItem
        ' Sunday appears at both 0 and 7 because the error search below can leave nDOW at 7 when
        ' its loop runs out.
        Dim strDays() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"}
        Dim arrInvalidAP As List(Of String)
        Dim sErr As String
        Dim bCancel As Boolean
        Dim sInvalidAP As String
        Dim sMark As String

        Dim nAns As Integer
        Dim lngTimeLimit As Integer
        Dim nConsIdx As Integer
        Dim sLastAirport As String

        Dim nLegIdxCons As Integer
        Dim nLegIdx As Integer
        Dim nDOW As Integer
        Dim bIsCons As Boolean

        fp = New FPListItem
        lgItem = New LGListItem
        arrInvalidAP = New List(Of String)
        sErr = ""
        bCancel = False
        sLastAirport = ""

        ' A changed leg still in the editor must be saved or dropped first, otherwise its edits
        ' would not reach the plan.
        If bCurrentLegChanged Then
            nAns = MsgBox("The leg currently in the editor has changed.  Do you wish to save it?", MsgBoxStyle.YesNoCancel)
            If nAns = MsgBoxResult.Cancel Then
                Return Nothing
            ElseIf nAns = MsgBoxResult.Yes Then
                If SaveLeg(GetListItemIndexByStr_LG(sCurrentLeg)) = False Then Return Nothing
            End If
        End If

        fp.ACRefNo = GetSelectedRefNo_AC()
        fp.ACReg = tbTailNumber.Text.Trim
        fp.Level = Val(tbLevel.Text)

        fp.Repeat = GetRepeatFromChk()
        If rbIFR.Checked Then fp.IFR = 1 Else fp.IFR = 0

        If fp.Repeat = 10080 Then
            lngTimeLimit = 720
        Else
            lngTimeLimit = fp.Repeat \ 2
        End If

        ' The consolidated layout is used only while the consolidate checkbox is enabled.
        bIsCons = bConsolidate AndAlso chkConsolidate.Enabled
        If bIsCons Then
            ' The last active leg on the latest active day of the week becomes the plan's final
            ' destination.
            For nDOW = 0 To 6
                For nIdx = 0 To lbLegs.Items.Count - 1
                    lgItem = GetListItemByIndex_LG(nIdx)
                    If lgItem.DOW(nDOW) Then sLastAirport = lgItem.Dest_ICAO
                Next
            Next
        Else
            lgItem = GetListItemByIndex_LG(lbLegs.Items.Count - 1)
            sLastAirport = lgItem.Dest_ICAO
        End If
        If sStartsAtAirport <> "" AndAlso sLastAirport <> GetAirportICAO(sStartsAtAirport) Then
            sInvalidAP = GetAirportICAO(sStartsAtAirport)
            ' bCancel becomes True when the user chooses Cancel. Choosing OK clears
            ' sStartsAtAirport, which lets the loop close on the last leg's destination.
            bCancel = (MsgBox("The destination airport of the last leg is not the airport you entered as the originating for the first leg.  You may still save this flightplan, but the originating airport for the first leg will become the destination of the final leg.  Save?", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok) = False
            If bCancel = False Then
                sStartsAtAirport = ""
            End If
        End If

        ' A weekly plan walks the days 0 to 6; otherwise -1 gives one pass over the legs.
        If rbWeek.Checked Then nDOW = 0 Else nDOW = -1
        nConsIdx = -1
        nLegIdxCons = 0
        nLegIdx = 0
        sMark = ""
        While nDOW < 7 And bCancel = False
            nConsIdx = 0
            While nConsIdx < lbLegs.Items.Count And bCancel = False
                lgItem = GetListItemByIndex_LG(nConsIdx)
                If bIsCons = False OrElse lgItem.DOW(nDOW) Then
                    lg = New FPListItem.Leg
                    lg.DepTime = lgItem.DepTime
                    ' Consolidated legs are spread back out across the week; a leg at 480 on day 2
                    ' gets DepTime 480 + 2*1440 = 3360.
                    If fp.Repeat = 10080 And bIsCons Then
                        lg.DepTime += nDOW * 1440
                    End If
                    lg.Duration = lgItem.Duration
                    ' The arrival time is always recomputed from departure plus duration, not
                    ' copied from the leg item.
                    lg.ArrTime = lg.DepTime + lg.Duration
                    lg.TNG = lgItem.TNG
                    lg.Alt = lgItem.Alt
                    lg.UseFN = lgItem.UseFN
                    lg.FN = lgItem.FN
                    lg.Dest_ICAO = lgItem.Dest_ICAO
                    lg.Dest_IATA = lgItem.Dest_IATA
                    lg.Dest_HasUTCOffset = lgItem.Dest_HasUTCOffset
                    lg.Dest_UTCOffset_Std = lgItem.Dest_UTCOffset_Std
                    lg.Dest_UTCOffset_Sum = lgItem.Dest_UTCOffset_Sum
                    sLastAirport = lg.Dest_ICAO
                    fp.Legs.Add(lg)
                End If
                nConsIdx = nConsIdx + 1
            End While

            ' Only a consolidated weekly plan goes on to the next day.
            If nDOW = -1 Or bConsolidate = False Then Exit While

            nDOW = nDOW + 1
        End While
        If bCancel = False Then
            sErr = ""
            ' ValidateFP fills sErr with the error text and arrInvalidAP with unknown airports.
            ValidateFP(fp, sErr, "", Nothing, arrInvalidAP, "*", False)
            If arrInvalidAP.Count > 0 Then sErr = "Airport(s) " & UniqueListMsg(arrInvalidAP, False) & " is/are not known to the system.  You will not be able to compile this flight plan." & vbCrLf & vbCrLf & "The following errors also exist" & vbCrLf & vbCrLf & sErr
            If Not sErr = "" Then
                ' Saving despite errors is offered only when the caller allows it and the plan is
                ' still marked Valid.
                If fAllowSaveWithErrors And fp.Valid Then
                    If MsgBox(sErr & vbCrLf & vbCrLf & "Save anyway?", MsgBoxStyle.YesNo) = vbNo Then fp = Nothing
                Else
                    MsgBox(sErr)
                    fp = Nothing
                End If
                ' The CRLF in front lets a "Leg " at the very start of sErr match, and the match
                ' position then equals the index of "Leg " in sErr. So Substring(nPos + 4) starts
                ' at the leg number, and "Leg 3 ..." gives 3.
                nPos = ("" & vbCrLf & sErr).IndexOf(vbCrLf & "Leg ")
                If nPos >= 0 Then
                    nLegIdxCons = Val(sErr.Substring(nPos + 4))
                    ' In a consolidated plan, active legs are counted day by day to find the list
                    ' row and the day for that leg number; the GoTo leaves with nIdx and nDOW
                    ' pointing at them.
                    If bConsolidate Then
                        nDOW = 0
                        nLegIdx = -1
                        While nDOW < 7
                            For nIdx = 0 To lbLegs.Items.Count - 1
                                lgItem = GetListItemByIndex_LG(nIdx)
                                If lgItem.DOW(nDOW) Then nLegIdx = nLegIdx + 1
                                If nLegIdx = nLegIdxCons Then GoTo jumpNext
                            Next
                            If nLegIdx = nLegIdxCons Then Exit While
                            If nDOW = -1 Or bConsolidate = False Then Exit While
                            nDOW = nDOW + 1
                        End While
jumpNext:
                        MsgBox("Error is on " & strDays(nDOW) & " in consolidated leg " & nIdx)
                    Else
                        ' In the flat case the leg number goes straight to the row; after the
                        ' decrement below, "Leg 3" selects row 2.
                        nIdx = nLegIdxCons
                    End If
                    nIdx = nIdx - 1
                    ' A number past the end selects row 0, and a negative one leaves the selection
                    ' as it is.
                    If nIdx >= lbLegs.Items.Count Then nIdx = 0
                    If nIdx >= 0 Then lbLegs.SelectedIndex = nIdx
                    ParseLeg()
                End If
            End If
        Else
            fp = Nothing
        End If

        Return fp

    End Function

    ' nMode 0 = replace the record for fp;

    Private Function SaveFP(ByRef fp As FPListItem, ByVal nMode As Integer) As Boolean
        ' The existing record is found by its display text in sCurrentFP. When nMode is -1 and
        ' exactly one plan is selected, -2 is passed to PutItemIntoList_FP; any other nMode passes
        ' -1. The function returns True when the list accepted the plan.
        Dim strErr As String = ""
        Dim nIdx As Integer = -1

        If fp Is Nothing = False Then
            If nMode = 0 Then
                If sCurrentFP <> "" Then
                    nIdx = lbFP.FindString(sCurrentFP)
                    If nIdx = -1 Then
                        strErr = "The current flight plan has been removed from the Flight Plan List."
                        sCurrentFP = ""
                    End If
                Else
                    strErr = "The flight plan in the editor did not originate in the Flight Plan List."
                End If
            ElseIf nMode = -1 Then
                nIdx = CheckMultListItemsSelected_FP(True)
                If nIdx = -1 Then
                    strErr = "There is no flight plan, or multiple flight plans are, selected in the Flight Plan List."
                Else
                    nIdx = -2
                End If
            End If
            If strErr = "" Then nIdx = PutItemIntoList_FP(fp, nIdx) Else MsgBox(strErr)
            If nIdx <> -1 Then
                ListChanged_LG(-1)
                ' Setting -1 first makes the next line always change the selection, so selection
                ' handlers run even when the index stays the same.
                lbFP.SelectedIndex = -1
                lbFP.SelectedIndex = nIdx
                currentFP = fp
                ListChanged_FP(1)
            End If
        End If

        Return nIdx <> -1

    End Function

    ''' <summary>
    ''' Moves every leg of a weekly plan by nChg days and wraps within the week. For example,
    ''' DepTime 9000 plus one day gives (9000+1440+10080) Mod 10080 = 360, which is Sunday 06:00.
    ''' Adding 10080 keeps the value positive for shifts down to minus seven days. It returns False
    ''' for plans that have no aircraft or are not weekly.
    ''' </summary>
    Friend Function ChangeDayCode(ByRef fp As FPListItem, ByVal nChg As Integer) As Boolean

        If fp.ACRefNo <= 0 OrElse fp.Repeat <> 10080 Then Return False
        Dim idx As Integer

        nChg = nChg * 1440
        For idx = 0 To fp.Legs.Count - 1
            fp.Legs(idx).DepTime = (fp.Legs(idx).DepTime + nChg + 10080) Mod 10080
            fp.Legs(idx).ArrTime = (fp.Legs(idx).ArrTime + nChg + 10080) Mod 10080
        Next
        Return True

    End Function

    Public Sub ListChanged_FP(ByVal nUpdated As Integer)
        ' A positive nUpdated marks the list as changed, a negative one marks it as saved, and 0
        ' only refreshes the controls.
        If nUpdated <> 0 Then bListChanged_FP = nUpdated > 0
        lblListChanged_FP.Visible = bListChanged_FP

        Dim bEnabled As Boolean
        bEnabled = lbFP.Items.Count > 0
        bEnabled = bEnabled AndAlso lbFP.SelectedIndex <> -1
        btnFPTextEdit.Enabled = bEnabled
        btnFPDelete.Enabled = bEnabled

        bEnabled = lbAP.Items.Count > 0
        btnAPSelectAll.Enabled = bEnabled
        chkIATA.Enabled = bEnabled

        EnableFPFindControls()
    End Sub

    ''' <summary>
    ''' Clears the loaded plan from the editor. It also clears sCurrentFP, so the Save button stays
    ''' off until a plan is loaded from the list again.
    ''' </summary>
    Private Sub ClearBaseData()
        ' clear the flight plan out of the editor

        ClearListSelection_AC()
        tbTailNumber.Text = ""
        ChkRepeat(False, -2)

        bCurrentFPWeekRepeat = False
        sCurrentFP = ""

        ' old end point info
        sStartsAtAirport = ""  ' blank

        ClearLegData()
        lbLegs.Items.Clear()
        ListChanged_LG(-1)

    End Sub

    ''' <summary>
    ''' Resets the leg editor fields. The level returns to "1" and the distance and ETA display is
    ''' recalculated for the empty fields.
    ''' </summary>
    Private Sub ClearLegData()
        tbLevel.Text = "1"
        tbFN.Text = ""
        tbDepTime.Text = ""
        tbOrig.Text = ""
        tbDest.Text = ""
        tbUserETA.Text = ""
        tbAlt.Text = ""
        chkTNG.Checked = False
        ChkDOWFromDay(False, -1)
        GetLegDistanceAndETA(False)
    End Sub

    Private Sub BaseDataChanged()
        bBaseDataChanged = True
        ' Passing 0 refreshes the buttons without touching bListChanged_LG or bCurrentLegChanged.
        ListChanged_LG(0)
    End Sub

#End Region

#Region "Legs"

    ' nUpdated == 0 no change
    ' nUpdated > 0 changed
    ' nUpdated < 0 saved

    Private Sub ListChanged_LG(ByVal nUpdated As Integer)
        Dim bClrEnabled As Boolean
        Dim bMultipeOK As Boolean
        Dim count As Integer
        Dim bNewEnabled As Boolean

        ' Any non-zero update also clears bCurrentLegChanged, because the leg in the editor is
        ' then treated as stored or dropped.
        If nUpdated <> 0 Then
            bListChanged_LG = nUpdated > 0
            bCurrentLegChanged = False
        End If
        lblListChanged_LG.Visible = bListChanged_LG

        count = lbLegs.Items.Count

        bMultipeOK = lbLegs.SelectedIndex <> -1
        btnLegDelete.Enabled = bMultipeOK

        ' True when the leg in the editor is the empty placeholder item; inserting and adding legs
        ' are disabled then.
        bNewEnabled = sCurrentLeg = EMPTY_LIST_ITEM
        btnLegInsert.Enabled = bMultipeOK AndAlso Not bNewEnabled
        btnLegAdd.Enabled = count > 0 AndAlso Not bNewEnabled

        btnFPNew.Enabled = count = 0 Or Not bNewEnabled
        ' A plan needs at least two legs, or one leg with touch-and-go checked, before it can be
        ' added or saved.
        bClrEnabled = Not bNewEnabled AndAlso (count > 1 Or chkTNG.Checked)
        btnFPAdd.Enabled = bClrEnabled

        btnFPInsert.Enabled = CheckMultListItemsSelected_FP(False) <> -1 AndAlso bClrEnabled

        ' Save needs a plan loaded from the Flight Plan List plus changed legs or base data.
        btnFPSave.Enabled = bClrEnabled AndAlso sCurrentFP <> "" AndAlso (bListChanged_LG Or bBaseDataChanged)

        EnableBaseFields()
        EnableLegFields()

        EnableLegSaveButton()
        EnableConsControls()

    End Sub

#End Region

End Class
End Namespace
