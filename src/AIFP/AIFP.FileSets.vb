' Loads and saves the planner's file sets: decoded traffic BGL data, flight-plan text files, and
' airport and aircraft list files are parsed line by line into the form's airport, aircraft and
' flight-plan lists. Problems are gathered into report strings that are then shown through
' OutputLongMsg. All loops share the form-wide bAbort flag and progress bar, and SetTitleBar keeps
' the loaded-file fields and caption in step. ValidateListsForSave produces the used-aircraft and
' used-airport lists that SaveToFile can use to filter what it writes. FS9 flight plans can also
' be converted in place for FSX airports.
#Region " Imports "
Imports System.Math
Imports Microsoft.Win32
Imports System.Object
Imports System.IO
Imports System.Text
#End Region

Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    '
    'New in Version 1.5

#Region " Constants "
    ''' <summary>
    ''' How long the non-modal "File-set saved" confirmation is shown; it is passed to
    ''' MsgBox_NonModal by SaveToFile.
    ''' </summary>
    Public Const CONFIRM_MSG_DURATION As Integer = 2000
#End Region

#Region " Public Variables "
#End Region

#Region " Controls "
#End Region

#Region " Public def.fnc's "

#Region " TrafficBGL "

    ''' <summary>
    ''' Merges the airports, aircraft and flight plans decoded from a traffic BGL into the form
    ''' lists, appending each problem to sReport. It returns True only when decoding yields data and
    ''' no abort occurs. sInform replaces the default progress caption when it is not empty.
    ''' </summary>
    Private Function GetTrafficFile(ByVal sTrafficPath As String, _
                                         ByVal bAppend As Boolean, _
                                         ByRef listUsedACs As List(Of Integer), _
                                         ByRef listUsedAPs As List(Of String), _
                                         ByRef sReport As String, _
                                         ByRef sInform As String) As Boolean
        'New in Version 1.5

        Dim listAP_temp As New List(Of APListItem)
        Dim listAC_temp As New List(Of ACListItem)
        Dim listFP_temp As New List(Of FPListItem)
        ' The result stays False if decoding fails or an exception is caught, so callers treat
        ' either case as a failed load.
        GetTrafficFile = False
        'this will only be true if at least one data set is obtained
        'from the traffic BGL file
        If DecompileTrafficBGL(sTrafficPath, _
                                    listAP_temp, _
                                    listAC_temp, _
                                    listFP_temp) Then  'decompile and save lists
            Try
                Dim i As Integer
                Dim s1, s2 As String
                If sInform = "" Then
                    s1 = "Validating data"
                Else
                    s1 = sInform
                End If
                ' The bar is sized to one step per decoded item, across all three lists, because
                ' every loop below advances it by exactly 1.
                ProgressBar.NewProgressBar_1(listAP_temp.Count + listAC_temp.Count + listFP_temp.Count, s1, "FP file load")
                ' The traffic file's directory is remembered before loading, so it is kept even if
                ' adding items later fails.
                ParseFilePath(sTrafficPath, sLastTfcFileDir, Nothing, Nothing)
                sCurrentTrafficFile = sTrafficPath
                SetTitleBar(sTrafficPath, bAppend)
                ' s2 collects the message from AddToList_AP, which fills it by reference; it is
                ' cleared once here rather than per item.
                s2 = ""
                ' Airports are added before aircraft and flight plans, so the plans added last can
                ' be checked against already-loaded airports and aircraft.
                For Each item As APListItem In listAP_temp
                    If Not AddToList_AP(item, s2, True) Then
                        ReportAPIssues(sReport, item, s2)
                    End If
                    ProgressBar.IncProgressBar_1(1)
                    If bAbort Then Exit For
                Next
                If Not bAbort Then
                    ' A line break separates airport issues from aircraft issues, but only when
                    ' something has already been reported.
                    If sReport.Length > 2 Then sReport += vbCrLf
                    For Each item As ACListItem In listAC_temp
                        s2 = AddToList_AC(item)
                        If s2 <> "" Then ReportACIssues(sReport, item, s2)
                        ProgressBar.IncProgressBar_1(1)
                        If bAbort Then
                            Exit For
                        End If
                    Next
                End If
                For i = 0 To listFP_temp.Count - 1
                    ' AddToList_FP also records the aircraft and airports each plan uses in the
                    ' caller's lists; issues are numbered from 1 by position in the decoded list.
                    s2 = AddToList_FP(listFP_temp(i), listUsedACs, listUsedAPs)
                    If s2 <> "" Then ReportFPIssues(sReport, i + 1, s2)
                    ProgressBar.IncProgressBar_1(1)
                    If bAbort Then
                        Exit For
                    End If
                Next
                ' A load that is interrupted by bAbort is reported as failed even though the items
                ' added before the abort stay in the lists.
                GetTrafficFile = Not bAbort
            Catch ex As Exception
                MsgBox("Unable to save decompiled file-set." & vbCrLf & ex.Message)
            End Try

        End If
    End Function
#End Region

#Region " FlightPlan File "
    ''' <summary>
    ''' Reads a flight-plan text file one line at a time into the flight-plan list, appending parse
    ''' and add problems to sReport. The first line may carry the day-encoding header that
    ''' SaveToFile writes.
    ''' </summary>
    Private Function GetFlightPlanFile(ByVal sPath As String, _
                                            ByVal bAppend As Boolean, _
                                            ByRef listUsedACs As List(Of Integer), _
                                            ByRef listUsedAPs As List(Of String), _
                                            ByRef sReport As String) As Boolean
        'New in Version 1.5

        GetFlightPlanFile = False
        ' The same fp_temp instance is passed to FileLineToListItem_FP and AddToList_FP for every
        ' line.
        Dim fp_temp As New FPListItem
        Dim linesFP As New List(Of String)
        ' bLegalRepeats marks a file without a day-encoding header; bRepeats records whether any
        ' plan repeats weekly. Together they decide the warning shown after loading.
        Dim bLegalRepeats As Boolean = False
        GetFlightPlanFile = False
        Dim bRepeats As Boolean = False
        Dim bNotFSXDay As Boolean = False
        ReadTextFile_List(sPath, linesFP)
        Dim iLine As Integer = 0
        For i = 0 To linesFP.Count - 1
            Dim s2 As String
            Dim s1 As String = linesFP(i).Trim
            ' Only the first line is checked for the "//FSXDAYS=" header. When present, the header
            ' is blanked so it is not parsed as a flight plan. "//FSXDAYS=TRUE" sets bNotFSXDay,
            ' and any other value leaves it False.
            If i = 0 Then
                If s1.StartsWith("//FSXDAYS=", StringComparison.InvariantCultureIgnoreCase) Then
                    bNotFSXDay = s1.StartsWith("//FSXDAYS=TRUE", StringComparison.InvariantCultureIgnoreCase)
                    s1 = ""
                Else
                    ' When appending a headerless file, the user must confirm the Sunday-first
                    ' encoding; Cancel stops the loop before any line is added.
                    If bAppend Then
                        If MsgBox("Day-encoding scheme of file is not specified. Please confirm day-encoding is 0=Sunday, 1=Monday ... 6=Saturday.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                            Exit For
                        End If
                    End If
                    bLegalRepeats = True 'assume old day-encoding
                End If
            End If
            If s1 <> "" Then
                ' iLine counts only non-blank lines, so report numbers skip blank lines and the
                ' header. For example, a header followed by two plans reports the plans as 1 and
                ' 2.
                iLine += 1
                s2 = ""
                FileLineToListItem_FP(s1, s2, fp_temp, False)
                ' A repeat period of a full week marks the plan as weekly. This only matters for a
                ' headerless file, which gets the warning below.
                If fp_temp.Repeat = WEEK_IN_MINUTES Then bRepeats = True
                If s2 <> "" Then ReportFPIssues(sReport, iLine, s2)
                s2 = AddToList_FP(fp_temp, listUsedACs, listUsedAPs)
                If s2 <> "" Then sReport += MsgNewLine(iLine, "Flight Plan ") & s2
            End If
            ' The bar advances by the trimmed line's length rather than by 1, and blank lines add
            ' nothing.
            ProgressBar.IncProgressBar_1(s1.Length)
            If bAbort Then
                Exit For
            End If
        Next
        If Not bAbort Then
            SetTitleBar(sPath, bAppend)
            ' The count is of the whole flight-plan list after the load, so appended plans count
            ' toward the limit as well.
            If lbFP.Items.Count > 65533 Then
                MsgBox("This file set contains more than 65,533 " & _
                       "flight plans - the internal limit for both FS9 and FSX.  " & _
                       "Some flight plans must be removed in order to properly compile this file.")
            End If
            ' The day-encoding warning appears only for a headerless file that holds at least one
            ' weekly plan.
            If bLegalRepeats Then 'old style day-encoding
                If bRepeats Then
                    MsgBox("The day-encoding scheme in this file is not known.  AI Flight Planner assumes it is 0=Sunday, 1=Monday ... 6=Saturday.  If this is not the case, please adjust day-encoding using the Flight Plans / Adjust Day-Encoding menu item.")
                End If
            End If
        End If
    End Function
#End Region

#Region " AirportLists "
    ''' <summary>
    ''' Reads an airport list file, skipping blank lines and lines that start with ";" or "//".
    ''' Problems are shown in one report window, and the function returns True only when there are
    ''' none and the load is not aborted.
    ''' </summary>
    Private Function GetAirportFile(ByVal sPath As String, _
                                    ByVal bAppend As Boolean) As Boolean
        'New in Version 1.5

        Dim ap_temp As APListItem
        GetAirportFile = False
        Dim linesAP As New List(Of String)
        Dim s2 As String
        Dim s3 As String
        ReadTextFile_List(sPath, linesAP)
        Dim sErrMsg As String = ""
        For i = 0 To linesAP.Count - 1
            s2 = ""
            s3 = linesAP(i).Trim
            If s3 <> "" AndAlso Not s3.StartsWith(";") AndAlso Not s3.StartsWith("//") Then
                ap_temp = New APListItem
                ' OrElse means AddToList_AP runs only for lines that parsed; either failure
                ' reports the airport with the message left in s2.
                If Not FileLineToListItem_AP(s3, ap_temp, s2) OrElse Not AddToList_AP(ap_temp, s2, True) Then ReportAPIssues(sErrMsg, ap_temp, s2)
            End If
            ProgressBar.IncProgressBar_1(s3.Length)
            If bAbort Then
                Exit For
            End If
        Next
        If Not bAbort Then
            If sErrMsg <> "" Then
                Dim sMsg As String = _
                                   "The file """ & GetLastElement(sPath) & _
                                         """ contains the following observations/errors:" & vbCrLf
                Dim sTitle As String = "Airport File Problem Report"
                OutputLongMsg(sErrMsg, sMsg, sTitle, Nothing, Nothing, "")
            End If
            GetAirportFile = sErrMsg = ""
        End If
    End Function
#End Region

#Region " AircraftLists "
    ''' <summary>
    ''' Reads an aircraft list file into the aircraft list, replacing the list unless bAppend is
    ''' set. Unreadable or rejected lines are reported together, and the result is True only when no
    ''' issues were recorded.
    ''' </summary>
    Private Function GetAircraftFile(ByVal sPath As String, _
                                     ByVal bAppend As Boolean) As Boolean
        'New in Version 1.5

        Dim ac_temp As New ACListItem
        GetAircraftFile = False
        Dim linesAC As New List(Of String)
        Dim s2 As String
        Dim s3 As String
        Dim sErrMsg As String = ""
        ' The highest reference number is reset before any aircraft is added, even when appending.
        nACHighestRefNo = 0 'relevant for cfg file ...
        If Not bAppend Then ClearList_AC()
        ReadTextFile_List(sPath, linesAC)
        For i = 0 To linesAC.Count - 1
            s2 = ""
            s3 = linesAC(i)
            ' Blankness is tested on the trimmed line but the comment markers are tested on the
            ' raw line. A line indented before ";" or "//" is therefore parsed as data.
            If s3.Trim <> "" AndAlso Not s3.StartsWith(";") AndAlso Not s3.StartsWith("//") Then
                ' AddToList_AC runs only if the line parsed; otherwise s2 keeps the parse message,
                ' which is then reported.
                If FileLineToListItem_AC(s3, ac_temp, s2) Then
                    s2 = AddToList_AC(ac_temp)
                End If
                If s2 <> "" Then ReportACIssues(sErrMsg, ac_temp, s2)
            End If
            ProgressBar.IncProgressBar_1(s3.Length)
            If bAbort Then
                Exit For
            End If
        Next
        If Not bAbort Then
            If sErrMsg <> "" Then
                Dim sMsg As String = _
                                   "The file """ & GetLastElement(sPath) & _
                                         """ contains the following observations/errors:"
                Dim sTitle As String = "Aircraft File Problem Report"
                OutputLongMsg(sErrMsg, sMsg, sTitle, Nothing, Nothing, "")
            End If
            GetAircraftFile = sErrMsg = ""
        End If
        GetAircraftFile = sErrMsg = ""
    End Function
#End Region

    ''' <summary>
    ''' Puts the legs of a plan into departure-time order by rotating the list, assuming the legs
    ''' form one ascending run that wraps around once. Rotation keeps the relative order of the
    ''' legs.
    ''' </summary>
    Private Sub SortLegs(ByRef fp As FPListItem)
        'ensure legs are in order .. new in 1.5
        Dim leg_temp As FPListItem.Leg
        Dim count As Integer = fp.Legs.Count
        Dim i As Integer
        ' This finds i, the first leg that departs earlier than the one before it; if there is
        ' none, i ends at count and nothing moves.
        For i = 1 To count - 1
            If fp.Legs(i).DepTime < fp.Legs(i - 1).DepTime Then Exit For
        Next
        If i < count Then
            ' The cheaper direction is chosen. Either the i legs before the break move one by one
            ' from the front to the end, or the count - i legs from the break onward move from the
            ' end to the front.
            If i < (count \ 2) Then
                For i = 0 To i - 1
                    leg_temp = fp.Legs(0)
                    fp.Legs.Add(leg_temp)
                    fp.Legs.RemoveAt(0)
                Next
            Else
                ' For example, with times 5,6,1,2,3 the break is i=2, which is not below 5\2=2. So
                ' three legs move from the end to the front, giving 3,5,6,1,2, then 2,3,5,6,1,
                ' then 1,2,3,5,6.
                For i = count - 1 To i Step -1
                    leg_temp = fp.Legs(count - 1)
                    fp.Legs.Insert(0, leg_temp)
                    ' After the insert the list holds count+1 legs, so index count is the leg that
                    ' was just copied to the front.
                    fp.Legs.RemoveAt(count)
                Next
            End If
        End If
    End Sub
#End Region

#Region " Public Sub Report"
    ''' <summary>
    ''' Adds one line to the report in the form "AC#&lt;RefNo&gt; - &lt;message&gt;", preceded by a
    ''' line break.
    ''' </summary>
    Private Sub ReportACIssues(ByRef sReport As String, _
                                            ByRef ac As ACListItem, _
                                            ByRef sErrMsg As String)
        'New in Version 1.5

        sReport += vbCrLf & "AC#" & ac.RefNo & " - " & sErrMsg 'record the issue

    End Sub

    ''' <summary>
    ''' The message follows "in the file", so callers pass text that completes that sentence.
    ''' </summary>
    Private Sub ReportAPIssues(ByRef sReport As String, _
                                                   ByRef ap As APListItem, _
                                                   ByRef sErrMsg As String)
        'New in Version 1.5

        sReport += vbCrLf & "Airport " & ap.ICAO & " in the file " & sErrMsg

    End Sub

    ''' <summary>
    ''' Flight-plan issues are prefixed through MsgNewLine with the given 1-based number.
    ''' </summary>
    Private Sub ReportFPIssues(ByRef sReport As String, _
                                            ByVal nLine As Integer, _
                                            ByRef sErrMsg As String)
        'New in Version 1.5

        sReport += MsgNewLine(nLine, "Flight Plan ") & sErrMsg

    End Sub
#End Region

#Region " Private Sub Title/Conversion Scheme/Airport "
    ''' <summary>
    ''' Records the loaded or saved path and updates the window caption; appending shows "Appended
    ''' files" instead of a file name.
    ''' </summary>
    Friend Sub SetTitleBar(ByRef sPath As String, _
                           ByVal bAppend As Boolean)
        sLastFileLoaded = sPath
        If bAppend Then
            sCurrentFPFile_TitleBar = "Appended files"
        Else
            sCurrentFPFile_TitleBar = GetLastElement(sPath)
        End If
        ' Only a single, non-appended .txt file becomes sCurrentFPFile. SaveToFile passes this
        ' field to GetFileForSave, so after an append or a BGL load it passes an empty name.
        If sPath.EndsWith(".txt", StringComparison.InvariantCultureIgnoreCase) And Not bAppend Then
            sCurrentFPFile = sPath
        Else
            sCurrentFPFile = ""
        End If

        Me.Text = AIFP_TITLE & " - " & sCurrentFPFile_TitleBar

    End Sub


    ''' <summary>
    ''' Converts every flight plan in the list in place for FSX airports. Plans whose aircraft
    ''' reference is 0 or below are skipped. It then reports the changes made and lists the airports
    ''' that are missing from the airport data.
    ''' </summary>
    Private Sub ConvertFPList9ToX()
        'Maintained for legacy use with FS9 Flightplans

        Dim usedAPs As New List(Of String)  'holds a list of used APs
        Dim sMissingAPs As New List(Of String) 'holds a list of missing APs
        Dim fp As New FPListItem
        Dim line As String
        Dim sErrMsg As String = ""
        ProgressBar.NewProgressBar_1(lbFP.Items.Count, "Converting flight plans for FSX", "Convert")
        ' Single selection and BeginUpdate hold the list still while each item is replaced by
        ' position. Both are restored after the loop, also on abort.
        lbFP.SelectionMode = SelectionMode.One
        lbFP.BeginUpdate()

        For i As Integer = 0 To lbFP.Items.Count - 1
            fp = CType(lbFP.Items(i), FPListItem)
            line = ""
            If fp.ACRefNo > 0 Then
                ConvertFP9ToX(fp, line, usedAPs, True, False)
                ' Report lines are numbered by list position, starting at 1.
                If line <> "" Then sErrMsg += MsgNewLine(i + 1, "LINE ") & line
                PutItemIntoList_FP(fp, i)

            End If
            ProgressBar.IncProgressBar_1(1)
            If bAbort Then Exit For
        Next
        ProgressBar.CloseProgressBar_1()
        lbFP.EndUpdate()
        lbFP.SelectionMode = SelectionMode.MultiExtended
        ' An abort still closes the progress bar and unfreezes the list, but reports nothing.
        If bAbort Then Exit Sub
        ListChanged_FP(1)
        ' Passing Nothing for the aircraft lists limits the check to airports; sMissingAPs is
        ' filled from usedAPs and then shown in the report.
        ListMissingACsAndAPs(Nothing, usedAPs, Nothing, sMissingAPs)
        If sErrMsg <> "" Then
            Dim sMsg As String = _
                                    "The following errors were encountered and/or updates made while converting " & sCurrentFPFile_TitleBar & " for use with FSX:"
            Dim sTite As String = "Conversion Report"
            Dim sList As String = ""
            OutputLongMsg(sErrMsg, sMsg, sTite, Nothing, sMissingAPs, sList)        'new in 1.3

        Else
            MsgBox("Flight Plan List converted for use with FSX without error.")

        End If
    End Sub

    ''' <summary>
    ''' Checks and rewrites each leg's destination ICAO for FSX and appends one message line per leg
    ''' issue to sMsg. It returns True when no message was produced; plans whose aircraft reference
    ''' is 0 or below return True untouched. fp.Valid is cleared only for a missing destination, or
    ''' for an invalid code that is also absent from the airport list.
    ''' </summary>
    Friend Function ConvertFP9ToX(ByRef fp As FPListItem, _
                                  ByRef sMsg As String, _
                                  ByRef listUsedAPs As List(Of String), _
                                  ByVal bAPMsg As Boolean, _
                                  ByVal fChkMidnight As Boolean) As Boolean
        Dim sAP As String()
        Dim bSceneryExists As Boolean
        Dim bIsRepeat As Boolean
        Dim leg As FPListItem.Leg = New FPListItem.Leg
        Dim sNewICAO As String
        Dim s_temp_Leg As String
        Dim sErrMsg As String = ""
        Dim sTemp As String
        If fp.ACRefNo > 0 Then
            bIsRepeat = fp.Repeat = WEEK_IN_MINUTES
            For i = 0 To fp.Legs.Count - 1 'convert airports
                s_temp_Leg = vbCrLf & "Leg " & Format(i + 1, "00") & ": "
                leg = fp.Legs(i)
                sTemp = leg.Dest_ICAO

                If sTemp = "" Then
                    sErrMsg += s_temp_Leg & "Destination airport missing"
                    fp.Valid = False
                Else
                    ' ValidateAirport signals an unusable code with "*"; any other result goes
                    ' through ExtractAPDes, which gives the code stored in the leg.
                    sNewICAO = ValidateAirport(sTemp, True, False, True)
                    If sNewICAO = "*" Then
                        sErrMsg += s_temp_Leg & """" & sTemp & """ not a valid ICAO code"
                        If GetListIndexByICAO_AP(sTemp) = -1 Then fp.Valid = False
                    Else
                        sNewICAO = ExtractAPDes(sNewICAO)
                        leg.Dest_ICAO = sNewICAO
                        If listUsedAPs IsNot Nothing Then MakeUniqueList_Str(listUsedAPs, sNewICAO)
                        sAP = GetAirportDataByICAO(sNewICAO)
                        ' Element 8 of the airport data being non-empty is taken as scenery
                        ' existing. Element 4 is used below to tell a listed airport from an
                        ' unlisted one.
                        bSceneryExists = sAP(8) <> ""
                        If bSceneryExists Then
                            ' A replacement is reported only when the new code differs from the
                            ' old one ignoring case, and only if bAPMsg is set.
                            If Not sNewICAO.Equals(sTemp, StringComparison.InvariantCultureIgnoreCase) Then
                                If bAPMsg Then sErrMsg += s_temp_Leg & "FS9 airport """ & sTemp & """ replaced with """ & sNewICAO & """"
                            End If
                        Else
                            If bAPMsg Then
                                If sAP(4) <> "" Then 'i.e. it is in the list
                                    sErrMsg += s_temp_Leg & "Airport """ & sTemp & """ not available in FSX"
                                Else
                                    sErrMsg += s_temp_Leg & "Airport """ & sTemp & """ not in AirportList.dat"
                                End If
                            End If

                        End If
                    End If
                End If

            Next

            sMsg += sErrMsg
            Return sErrMsg = ""
        End If
        Return True
    End Function

    ''' <summary>
    ''' Records the aircraft reference and the upper-cased destination of each leg of a plan through
    ''' the MakeUniqueList helpers. Plans whose aircraft reference is 0 or below are skipped, and
    ''' either list may be Nothing.
    ''' </summary>
    Friend Sub ListUsedACandAP(ByRef fp As FPListItem, _
                    ByRef listAC_Used As List(Of Integer), _
                      ByRef listAP_Used As List(Of String))
        If fp.ACRefNo > 0 Then  'exclude OFF
            If listAC_Used IsNot Nothing Then MakeUniqueList_Int(listAC_Used, fp.ACRefNo)
            If listAP_Used IsNot Nothing Then
                For i As Integer = 0 To fp.Legs.Count - 1
                    MakeUniqueList_Str(listAP_Used, fp.Legs(i).Dest_ICAO.ToUpper)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears and refills each missing-items list from its used-items list. Aircraft are matched
    ''' against the combo-box references and airports are matched through GetAirportIndexByICAO. A
    ''' pair is skipped when either of its lists is Nothing.
    ''' </summary>
    Friend Sub ListMissingACsAndAPs(ByRef listUsedACs As List(Of Integer), _
                                               ByRef listUsedAPs As List(Of String), _
                                                ByRef listMissingACs As List(Of Integer), _
                                                ByRef listMissingAPs As List(Of String))

        If listUsedACs IsNot Nothing And listMissingACs IsNot Nothing Then 'List Missing ACs
            Dim sTemp As Integer
            listMissingACs.Clear()
            For Each sTemp In listUsedACs
                Dim j As Integer
                ' The backward search leaves j at -1 when nothing matches. For example, with three
                ' aircraft j takes the values 2, 1 and 0, then ends at -1, and the reference is
                ' added as missing.
                For j = cbAC.Items.Count - 1 To 0 Step -1
                    If sTemp = CType(cbAC.Items(j), ACListItem).RefNo Then
                        Exit For
                    End If
                Next
                If j < 0 Then
                    listMissingACs.Add(sTemp)
                End If
                If bAbort Then
                    Exit For
                End If
            Next

        End If

        ' An abort during the aircraft check skips the airport check entirely, leaving
        ' listMissingAPs as it was.
        If bAbort Then Exit Sub

        If listUsedAPs IsNot Nothing And listMissingAPs IsNot Nothing Then 'List Missing APs

            Dim sTemp As String
            listMissingAPs.Clear()
            For Each sTemp In listUsedAPs
                If GetAirportIndexByICAO(sTemp) = -1 Then
                    listMissingAPs.Add(sTemp)
                End If
                If bAbort Then
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Validates every flight plan, then every aircraft and airport the plans use, and gathers one
    ''' report. If the caller's lists are given, they are refilled with those used references. A
    ''' non-empty sCompile means compiling, which makes unknown airport positions fatal. The result
    ''' is True when there is nothing to report or the user chooses to continue anyway.
    ''' </summary>
    Public Function ValidateListsForSave(ByRef listUsedACs_ As List(Of Integer), _
                                          ByRef listUsedAPs_ As List(Of String), ByVal sCompile As String) As Boolean
        Dim i As Integer, s As String, s2 As String
        Dim acRefNo As Integer
        Dim acItem As ACListItem
        Dim apCode As String
        Dim sReport As String = ""
        Dim bIsError As Boolean = False
        ProgressBar.NewProgressBar_1(lbFP.Items.Count + lbAP.Items.Count + cbAC.Items.Count, "Validating data", "List save")
        Dim listAC_Used As New List(Of Integer)
        Dim listAP_Used As New List(Of String)
        Dim fp As FPListItem
        For i = 0 To lbFP.Items.Count - 1
            fp = CType(lbFP.Items(i), FPListItem)
            ' Validity is reset before each check so ValidateFP alone decides it; only plans that
            ' produced a message and ended invalid set bIsError.
            fp.Valid = True
            If fp.ACRefNo > 0 Then 'new in ver 1.3
                s = ""
                ValidateFP(fp, s, sCompile, listAC_Used, listAP_Used)
                If s <> "" Then
                    sReport &= MsgNewLine(i + 1, "Flight Plan ") & s
                    If Not fp.Valid Then bIsError = True
                End If
            End If
            ProgressBar.IncProgressBar_1(1)
            If bAbort Then
                Exit For
            End If
        Next
        If sReport <> "" AndAlso Not sReport.EndsWith(vbCrLf) Then sReport &= vbCrLf

        ' The caller's lists are rebuilt from the used lists that ValidateFP filled, so they hold
        ' exactly what this pass found.
        If listUsedACs_ IsNot Nothing Then listUsedACs_.Clear()  'CHECK IF OBJECT exists
        If listUsedAPs_ IsNot Nothing Then listUsedAPs_.Clear()


        For Each acRefNo In listAC_Used

            If listUsedACs_ IsNot Nothing Then listUsedACs_.Add(acRefNo)
            s2 = ""
            acItem = GetListItemByRefNo_AC(acRefNo)
            If acItem IsNot Nothing Then
                ' An aircraft with a cruise speed of 0 is only reported and never sets bIsError.
                If acItem.Cruise = 0 Then s2 = " cruise speed is 0."
            Else
                s2 = " is not in the Aircraft List"
            End If
            If s2 <> "" Then sReport &= vbCrLf & "AC#" & acRefNo & s2
            ProgressBar.IncProgressBar_1(1)
            If bAbort Then
                Exit For
            End If
        Next

        ' These blank-line separators only appear when something has already been reported.
        If sReport <> "" AndAlso sReport.EndsWith(vbCrLf) Then sReport &= vbCrLf
        For Each apCode In listAP_Used
            If listUsedAPs_ IsNot Nothing Then listUsedAPs_.Add(apCode)
            If Not PositionKnownByICAO_AP(apCode) Then
                sReport &= vbCrLf & "Airport """ & apCode.Trim & """ is not in ""AirportList.dat"" and no other positional information is available."
                ' An airport with no known position is an error only when compiling; for a plain
                ' save it is just an observation.
                If sCompile <> "" Then
                    bIsError = True
                End If
            End If
            ProgressBar.IncProgressBar_1(1)
            If bAbort Then Exit For
        Next
        If Not bAbort Then
            If sReport <> "" Then
                Dim sMsg As String = _
                                   "The lists contains the following errors/observations:"
                Dim sTite As String = "Validation Report"
                OutputLongMsg(sReport, sMsg, sTite, Nothing, Nothing, "")
                s2 = "The flight plans and/or other data contain errors"
                ' When compiling with errors the user is only told, and the result is never
                ' assigned, so the function returns False.
                If bIsError And sCompile <> "" Then
                    MsgBox(s2 & " that prevent them from being compiled.")
                Else
                    s2 &= ".  Do you wish to "
                    If sCompile <> "" Then
                        s2 &= "compile anyway?  (Some errors, if any, may result in unusual AI or ATC behaviour.)"
                    Else
                        s2 &= "save anyway?"
                    End If
                    ' In every other case with a report, the user's Yes or No is the result.
                    ValidateListsForSave = MsgBox(s2, MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                End If

            Else
                ValidateListsForSave = True
            End If
        Else
            ValidateListsForSave = False
        End If
        ProgressBar.CloseProgressBar_1()
    End Function

    ''' <summary>
    ''' Writes the flight-plan file and matching airport and aircraft list files, or only the
    ''' aircraft file at sPath when bACOnly is set. It returns True only when every write succeeded
    ''' and nothing aborted.
    ''' </summary>
    Public Function SaveToFile(ByVal sPath As String, _
                               ByRef listUsedACs As List(Of Integer), _
                               ByRef listUsedAPs As List(Of String), _
                               ByVal bACOnly As Boolean) As Boolean
        'New in Version 1.5

        Dim bContinue As Boolean 'test for ac-compile
        Dim listACIDs As List(Of Integer)  'test for ac-compile
        Dim lines As New List(Of String)
        Dim i As Integer
        Dim sTemp1 As String
        Dim sTemp2 As String
        Dim sFileName As String
        Dim sFileNewPart As String = ""
        Dim sFileACRootName As String = ""
        Dim sFileAPRootName As String = ""
        Dim bWritten As Boolean = True
        If bACOnly Then
            sFileACRootName = sPath
        Else
            ' An empty sPath asks the user for a file. Cancelling leaves sFileNewPart empty, so
            ' nothing below is written and the result is False.
            If sPath = "" Then  'need first to find a directory and a filename-template
                sFileNewPart = GetFileForSave(sLastFPDir, True, sCurrentFPFile, TEMPLATE_FLIGHTPLANS, "txt", True, Nothing, "Specify Text File to Save")
            Else
                sFileNewPart = sPath
            End If
            If sFileNewPart <> "" Then
                sTemp2 = ""
                sTemp1 = ""
                SaveToFile = True
                ParseFilePath(sFileNewPart, sTemp1, sTemp2, Nothing)
                ' The part of the chosen name that is not the flight-plan template is appended to
                ' "Aircraft" and "Airports" in the directory that ParseFilePath puts in sTemp1. If
                ' that part is empty, only the flight-plan file is written.
                sFileName = UniquePartOfFilename(sFileNewPart, TEMPLATE_FLIGHTPLANS, True)
                If sFileName <> "" Then
                    sFileACRootName = sTemp1 & "\Aircraft" & sFileName
                    sFileAPRootName = sTemp1 & "\Airports" & sFileName
                End If
            End If
        End If
        If sFileNewPart <> "" Then
            ' This header matches the first-line check in GetFlightPlanFile, so reloading the file
            ' neither asks about the day encoding nor warns about it.
            lines.Add("//FSXDAYS=FALSE")
            For Each fp As FPListItem In lbFP.Items
                lines.Add(ListItemToFileLine_FP(fp, True, True))
            Next

            bWritten = WriteTextFile_List(sFileNewPart, lines)
            Application.DoEvents()
            SetTitleBar(sFileNewPart, False)
        End If
        If sFileAPRootName <> "" AndAlso Not bAbort Then
            lines.Clear()
            For Each item As APListItem In lbAP.Items
                ' Filtering by BinarySearch with AsciiCompare relies on listUsedAPs being sorted
                ' in that same order; a Nothing list writes every airport.
                If listUsedAPs Is Nothing OrElse listUsedAPs.BinarySearch(item.ICAO, New AsciiCompare) >= 0 _
                    Then lines.Add(ListItemToFileLine_AP(item))
            Next
            ' The write is placed before AndAlso so each file is still written after an earlier
            ' failure, while any failure keeps bWritten False.
            bWritten = WriteTextFile_List(sFileAPRootName, lines) AndAlso bWritten
            Application.DoEvents()
        End If
        'ac list file
        If sFileACRootName <> "" AndAlso Not bAbort Then
            bContinue = True
            ' The user is asked only when fewer aircraft are used than are listed; declining keeps
            ' just the used references, which must be sorted for BinarySearch.
            If listUsedACs IsNot Nothing AndAlso listUsedACs.Count < cbAC.Items.Count Then
                bContinue = MsgBox("Unused aircraft in Aircraft List.  Do you wish to save them?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            End If

            listACIDs = New List(Of Integer)
            For Each refItem As ACListItem In cbAC.Items
                If bContinue OrElse (listUsedACs IsNot Nothing AndAlso listUsedACs.BinarySearch(refItem.RefNo) >= 0) Then
                    listACIDs.Add(refItem.RefNo)
                End If
            Next
            ' The aircraft file is written in ascending reference-number order, whatever the order
            ' of the combo box.
            listACIDs.Sort()
            lines.Clear()
            For i = 0 To listACIDs.Count - 1
                lines.Add(ListItemToFileLine_AC(GetListItemByRefNo_AC(listACIDs.Item(i))))
            Next
            bWritten = WriteTextFile_List(sFileACRootName, lines) AndAlso bWritten
        End If
        ' A cancelled file dialog wrote nothing, and a failed write left a file unsaved, so neither
        ' is a save.
        SaveToFile = bWritten AndAlso Not bAbort AndAlso (bACOnly OrElse sFileNewPart <> "")
        If SaveToFile Then
            ' A written file set leaves the lists unchanged, as a load does: its aircraft file now
            ' holds any aircraft list loaded since.
            If Not bACOnly Then
                ' -1 is passed to ListChanged_FP here, and to ListChanged_AC for the aircraft
                ' list, after a save that wrote the flight-plan set. An aircraft-only save touches
                ' neither list.
                ListChanged_FP(-1)
                If sFileACRootName <> "" Then ListChanged_AC(-1) : bNewACList = False
            End If
            MessageBox_NonModal.MsgBox_NonModal("File-set saved", MsgBoxStyle.OkOnly, CONFIRM_MSG_DURATION, False)
        End If
    End Function

#End Region

End Class
End Namespace
