' Code for saving and reshaping an AI flight planning setup made of three list boxes and files:
' flight plans, aircraft and airports. SaveFiles writes the flight plan list line by line, and
' while doing so uses CheckACandAPSave to collect every aircraft number and destination airport
' code the plans use. It then writes a companion aircraft file through SaveAircraftFile and an
' airports file from those collected lists. CreateSubset prunes the flight plan, aircraft and
' airport lists around the airports selected in lbAP, and xConvertFP9ToX checks each leg's
' destination, substituting mapped airports. All of these share the form's fw writer field, the
' fAbort flag polled between items, and the progress bar, which each save opens and closes under
' its own caption.
Imports System.IO

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Written as the first line of the airport file when compiling in non-raw mode.
    ''' </summary>
    Private Const DUMMY_AP_FILEITEM As String = "*#@,N0* 0',E0* 0',0"

    ''' <summary>
    ''' Walks every leg of one split flight plan line and checks its destination airport, writing a
    ''' mapped replacement airport back into fp. Returns False if any leg produced a message. Legs
    ''' are six fields wide, with the destination at offset 5 from each leg start: with an upper
    ''' bound of 16, it reads fp(10) and fp(16), then stops at index 17.
    ''' </summary>
    Friend Function xConvertFP9ToX(ByRef fp() As String, ByVal nLine As Integer, _
            ByRef strErrMsg As String, ByRef strAPPath As String, _
            ByRef alMissingAPs As ArrayList) As Boolean
        Dim astrAPListItems() As String, fFound As Boolean
        Dim intLastIDIdx As Integer, intIDIdx As Integer, intItem As Integer, strLeg As String
        Dim strErrMsgInner As String, strICAO As String, strAPLoc As String
        Dim strSepLine As String = "", cnt As Integer
        Dim fAllOK As Boolean = True

        fFound = False
        intLastIDIdx = fp.GetUpperBound(0)
        cnt = 1
        intIDIdx = 5

        Do Until intIDIdx > intLastIDIdx
            strSepLine = ""
            fFound = False

            ' Starts with vbCrLf so each leg's text is on its own line; the Mid(...,3) below drops
            ' that leading pair for the first line.
            strLeg = vbCrLf & "Leg " & Format(cnt, "00") & ": "

            strICAO = fp(intIDIdx + 5)
            If strICAO = "" Then
                strSepLine = strSepLine & strLeg & "Destination airport missing"
            Else
                ' A "*" result is treated as an invalid code, four characters or fewer as an
                ' unknown airport, and anything longer as a known airport.
                strAPLoc = ValidateAP(strICAO, False, True, "")
                If strAPLoc = "*" Then
                    strSepLine = strSepLine & strLeg & """" & strICAO & """" & " not a valid ICAO code"
                ElseIf Len(strAPLoc) <= 4 Then
                    strSepLine = strSepLine & strLeg & "Airport """ & strICAO & """ not known to system"
                Else
                    'see if FSX version of AP exists
                    astrAPListItems = GetAPListItemByStr(strICAO)
                    ' Field 3 of the airport list item being non-empty counts as the airport
                    ' existing in the target simulator.
                    fFound = astrAPListItems(3) <> ""
                    If Not fFound Then
                        'see if replacement FSX airport
                        strAPLoc = astrAPListItems(2)
                        If Len(strAPLoc) > 1 Then
                            ' Field 2 of the airport list item, when longer than one character, is
                            ' the substitute code, and it replaces the destination in the caller's
                            ' array.
                            fp(intIDIdx + 5) = strAPLoc
                            ValidateAP(strAPLoc, False, True, "")
                            strSepLine = strSepLine & strLeg & "FS9 airport """ & _
                                    strICAO & """ replaced with """ & strAPLoc & """"
                            ' Counted as found, so the airport is not added to alMissingAPs, but
                            ' the replacement note still makes the function return False.
                            fFound = True
                        Else
                            strSepLine = strSepLine & strLeg & "Airport """ & strICAO & """ not available in FSX"
                        End If
                    End If
                End If
            End If
            ' The original code, blank included, is recorded for every leg left unresolved.
            If Not fFound And (Not alMissingAPs Is Nothing) Then _
                Call MakeUniqueList(alMissingAPs, strICAO)

            If strSepLine <> "" Then
                AddToMessage(Mid(strSepLine, 3), strErrMsg, "Line " & nLine, True)
                fAllOK = False
            End If
            intIDIdx += 6
            cnt += 1
        Loop

        Return fAllOK
    End Function
    ''' <summary>
    ''' Keeps (fInc True) or removes (fInc False) the flight plans whose legs land at any airport
    ''' selected in lbAP. It then deletes airports, and optionally aircraft, no longer needed. Lists
    ''' are walked from the end so RemoveAt does not shift indexes still to be visited.
    ''' </summary>
    Private Sub CreateSubset(ByVal fInc As Boolean)
        Dim vAC, strAPList, strAC, strICAO As String, nCnt As Integer, x As Integer
        Dim y As Integer, fDeleteUnusedAC As Boolean
        Dim strSep() As String, nCntAC, nCntAP, nFP As Integer, fComments As Boolean

        fDeleteUnusedAC = MsgBox("Delete unused aircraft as well?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
        ' True when the user answers No, meaning comment (non "AC#") lines are removed.
        fComments = MsgBox("Save comments?", MsgBoxStyle.YesNo) = MsgBoxResult.No

        '1. build ICAO code list of airports to delete from FP file from highlighted airports
        strAPList = ""
        For y = lbAP.Items.Count - 1 To 0 Step -1
            If lbAP.GetSelected(y) Then _
                    strAPList = strAPList & "," & ExtractICAO(GetAPListAirportByIndex(y))
        Next
        ' strAC keeps the ",A,B" form for CheckACandAPSave; strAPList gets a trailing comma so
        ' every code can be matched as ",CODE,".
        strAC = strAPList
        strAPList = strAPList & ","


        '2. build list of FL to keep
        NewProgressBar(lbFP.Items.Count, "Removing  flight plans from Flight Plan List", "FP file subset")
        vAC = ""
        Dim strItem As String

        For nFP = lbFP.Items.Count - 1 To 0 Step -1
            Application.DoEvents()
            If fAbort Then Exit Sub
            IncProgressBar(1)
            strItem = lbFP.Items(nFP).ToString()
            If Mid(strItem, 1, 3) = "AC#" Then
                strSep = Split(strItem, ",")
                nCntAC = strSep.GetUpperBound(0)
                nCnt = 5
                Do Until nCnt > nCntAC
                    ' Stops at the first leg whose destination is selected; if none matches, nCnt
                    ' ends beyond the upper bound.
                    If InStr(strAPList, "," & strSep(nCnt + 5) & ",") <> 0 Then _
                                        Exit Do
                    nCnt += 6
                Loop

                '3a. delete FP list item if it references one of the deleted airports
                If fInc And nCnt > nCntAC Or Not fInc And nCnt <= nCntAC Then
                    ' Reached when fInc and no leg hit a selected airport, or when not fInc and
                    ' one did; And binds tighter than Or here.
                    lbFP.Items.RemoveAt(nFP)
                Else
                    ' For a kept plan, records its aircraft number in vAC when unused aircraft are
                    ' to be deleted, and under fInc adds its destinations to strAC.
                    CheckACandAPSave(strSep, fDeleteUnusedAC, vAC, fInc, strAC)
                End If

            ElseIf fComments Then
                lbFP.Items.RemoveAt(nFP)
            End If
        Next

        Call FPListChanged(1)
        ' Cleared so the next save dialog proposes no file name.
        strCurrentFPFile = ""

        '4a. build list of AC to delete
        '4b delete AC list items
        If vAC <> "" Then
            UpdateProgressBar(-1, "Deleting unused aircraft")
            ' vAC holds the aircraft numbers still referenced by kept plans, with its leading
            ' comma removed; it is only non-empty if the user chose to delete unused aircraft.
            Call DeleteACListItemByList(Mid(vAC, 2), True)
            strCurrentACFile = ""
            ACListChanged(1)
        End If

        '5. delete AP
        UpdateProgressBar(-1, "Deleting unused airports")
        strAC = strAC & ","
        For x = lbAP.Items.Count - 1 To 0 Step -1
            strICAO = ExtractICAO(GetAPListAirportByIndex(x))
            ' Under fInc, deletes airports that are neither selected nor a destination of a kept
            ' plan; otherwise deletes exactly the selected airports.
            If fInc And InStr(strAC, "," & strICAO & ",") = 0 Or _
                   Not fInc And lbAP.GetSelected(x) Then _
                    Call DeleteAPListItem(strICAO)
        Next
        Call CloseProgressBar("FP file subset")
    End Sub
    ''' <summary>
    ''' Appends to strAC the aircraft number after "AC#" in fp(0), and to strAP each leg
    ''' destination, skipping values already present. Lists have the form ",a,b". With strAC =
    ''' ",12,40" and number 40, ",,12,40," already contains ",40,", so nothing is added.
    ''' </summary>
    Private Sub CheckACandAPSave(ByRef fp() As String, ByVal fAC As Boolean, ByRef strAC As String, _
                    ByVal fAP As Boolean, ByRef strAP As String)
        'check whether AC list item is used, if not, and fDelUnusedAC changed if so
        Dim strAcFNo As String, nCnt As Integer, nCntAP As Integer

        ' Comment lines carry no aircraft or legs and are ignored.
        If Not fp(0).StartsWith("AC#") Then Exit Sub

        If fAC Then
            strAcFNo = Mid(fp(0), 4)
            If InStr("," & strAC & ",", "," & strAcFNo & ",") = 0 Then _
                    strAC = strAC & "," & strAcFNo
        End If

        If fAP Then
            nCntAP = fp.GetUpperBound(0)
            nCnt = 5
            Do Until nCnt > nCntAP
                If InStr("," & strAP & ",", "," & fp(nCnt + 5) & ",") = 0 Then strAP = strAP & "," & fp(nCnt + 5)
                nCnt = nCnt + 6
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Saves the flight plan list, and when the file name starts with "Flightplans" also writes
    ''' matching Aircraft and Airports files. Returns False on abort, write failure, or when the
    ''' user declines to continue past validation errors. Cancelling the name prompts returns True
    ''' without writing.
    ''' </summary>
    Public Function SaveFiles(ByVal strFile As String, ByVal strCompile As String, _
            ByVal nDayChg As Integer) As Boolean
        'strCompile defines whether to check if AC list is in correct format to 
        'check FP file format. "" is save only, else value corresponds to airports.dat index to access
        'nDayChg is an integer from DayCodeAndStack to be applied to aircraft file <> 0 if day
        'code change required.
        Dim vOK As Object, intRef As Integer, strMsg As String
        Dim dlgSaveFile As SaveFileDialog = New SaveFileDialog()
        Dim slash, locAP, locFile, f, acFileBit As Integer, fSaveACfile4FP As Boolean
        Dim strFileNoExt, strFPDir, strAP, strACList, strFNoNoExt As String
        Dim strSepParts As Object = ""
        Dim astr() As String  'arr of strings
        Dim afp() As String
        Dim blnRet As Boolean
        Dim nLenFPList, nLenAPList, nAPCnt As Integer, strData, strFSXDaysChg, strMsgAll As String

        vOK = True
        ' Repeats until a name is accepted or the user gives up; an empty strFile opens the save
        ' dialog.
        Do
            If strFile = "" Then
                dlgSaveFile.InitialDirectory = strLastFPDir
                dlgSaveFile.FileName = strCurrentFPFile
                dlgSaveFile.Filter =
                        "TTools Flightplan files (Flightplans*.txt)|Flightplans*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
                dlgSaveFile.OverwritePrompt = True
                If dlgSaveFile.ShowDialog() = DialogResult.OK Then
                    strFile = dlgSaveFile.FileName
                End If
            End If
            If strFile = "" Then Exit Do
            'put check in here to ensure Flightplans*.txt file name
            fSaveACfile4FP = UCase(Mid(strFile,
                InStrRev("\" & strFile, "\"), 11)) = "FLIGHTPLANS"
            ' InStrRev on the name prefixed with "\" yields the start of the bare file name, so
            ' "C:\d\Flightplans_a.txt" yields "Flightplans" and qualifies; a name without any
            ' folder is checked from its first character.
            If fSaveACfile4FP Then Exit Do
            intRef = MsgBox("Companion aircraft and airport files cannot be saved under this name.  " & _
                    "Do you wish to save just the flight plan file?", MsgBoxStyle.YesNo)
            If intRef = MsgBoxResult.Yes Then
                Exit Do
            Else
                intRef = MsgBox("Prepend entered file name with ""Flightplans_""?", _
                        MsgBoxStyle.YesNoCancel)
                If intRef = MsgBoxResult.Yes Then
                    ' For "C:\d\x.txt", this inserts to give "C:\d\Flightplans_x.txt", which
                    ' passes the check on the next pass.
                    locFile = InStrRev("\" & strFile, "\")
                    strFile = Mid(strFile, 1, locFile - 1) & "Flightplans_" & _
                            Mid(strFile, locFile)
                Else
                    ' No clears the name so the dialog is shown again; Cancel leaves the loop and
                    ' the method returns.
                    strFile = ""
                    If intRef = MsgBoxResult.Cancel Then Exit Do
                End If
            End If
        Loop
        If strFile = "" Then Return vOK

        strAP = ""
        strACList = ""
        strMsg = ""

        Try
            ' For "C:\d\Flightplans_a.txt": strSepParts ".txt", strFile "C:\d\Flightplans_a",
            ' strFPDir "C:\d\", strFileNoExt "Flightplans_a".
            locFile = InStrRev("." & strFile, ".")
            strSepParts = Mid(strFile, locFile - 1)
            strFile = Mid(strFile, 1, locFile - 2)
            locFile = InStrRev("\" & strFile, "\")
            strFPDir = Mid(strFile, 1, locFile - 1)
            strFileNoExt = Mid(strFile, locFile)

            ' Only a plain save (no compile) keeps one previous copy as .bak, replacing any older
            ' .bak; RenameFile takes the new name without a folder.
            If My.Computer.FileSystem.FileExists(strFile & strSepParts) And strCompile = "" Then
                If My.Computer.FileSystem.FileExists(strFile & ".bak") Then _
                        My.Computer.FileSystem.DeleteFile(strFile & ".bak")
                My.Computer.FileSystem.RenameFile(strFile & strSepParts, strFileNoExt & ".bak")
            End If
            fw = My.Computer.FileSystem.OpenTextFileWriter(strFile & ".txt", False, System.Text.Encoding.ASCII())

            nLenFPList = lbFP.Items.Count - 1
            NewProgressBar(nLenFPList, "Saving flight plan file", "FP file save")
            ' The FSXDAYS header line is written only for a plain save.
            If strCompile = "" Then
                If rbFSXDays.Checked Then strData = "TRUE" Else strData = "FALSE"
                fw.WriteLine("//FSXDAYS=" & strData)
            End If
            For nAPCnt = 0 To nLenFPList
                System.Windows.Forms.Application.DoEvents()
                IncProgressBar(1)
                ' The Finally block closes fw, leaving a partial file.
                If fAbort Then Return False
                strData = lbFP.Items(nAPCnt).ToString()
                If strData.StartsWith("AC#") Then
                    astr = Split(strData, ",")

                    If fSaveACfile4FP Then
                        ' Collection happens only when companion files will be written.
                        CheckACandAPSave(astr, True, strACList, True, strAP)
                    End If
                    If nDayChg <> 0 Then
                        ChangeDayCode(astr, nDayChg)
                    End If

                    ' Lines are validated after any day code change and rejoined from astr, so the
                    ' file receives the array as it stands after those calls.
                    strMsgAll = ValidateFP(astr, strCompile, Nothing, Nothing, False, _
                            Not fCompileRaw, nAPCnt + 1, "*", False)
                    If strMsgAll <> "" Then Call AddToMessage(strMsgAll, strMsg, "", True)
                    strData = Join(astr, ",")

                End If
                fw.WriteLine(strData)
            Next

            strCurrentFPFile = strFile & strSepParts
            Call CloseProgressBar("FP file save")
            If strMsg <> "" Then
                OutputLongMsg(strMsg, "The Flight Plan List contains the following errors:")
                If strCompile <> "" Then
                    strData = "attempt to compile"
                Else
                    strData = "save"
                End If
                ' Declining only affects the return value and skips companion files; the flight
                ' plan file has already been written.
                If MsgBox("Do you wish to " & strData & " anyway?", MsgBoxStyle.YesNo) = _
                                MsgBoxResult.No Then vOK = False
            End If

        Catch ex As Exception ' could not save FL file
            MsgBox("Could not complete writing of flight plan file." & vbCrLf & ex.Message)
            ' On a failed plain save the writer is closed first so the backup can be copied back
            ' over the partial file.
            If strCompile = "" And My.Computer.FileSystem.FileExists(strFile & ".bak") Then
                If Not fw Is Nothing Then fw.Close()
                My.Computer.FileSystem.CopyFile(strFile & ".bak", strFile & strSepParts, True)
            End If
            Call CloseProgressBar("FP file save")
            vOK = False
        Finally
            If Not fw Is Nothing Then fw.Close()
        End Try

        ' From here on the flight plan file is complete and the companion files are built from
        ' strACList and strAP.
        If vOK = False Or Not fSaveACfile4FP Then Return vOK
        ' Drops the 11 letters of "Flightplans", so "Flightplans_a" gives companion names
        ' "Aircraft_a" and "Airports_a" in the same folder.
        strFNoNoExt = Mid(strFileNoExt, 12)
        blnRet = SaveAircraftFile(strFPDir & "Aircraft" & strFNoNoExt & strSepParts, strACList, strCompile)
        If Not blnRet Then 'restore .bak
            ' When the aircraft file fails, the new flight plan file is replaced by its backup.
            If My.Computer.FileSystem.FileExists(strFile & ".bak") And strCompile = "" Then
                If My.Computer.FileSystem.FileExists(strFile & strSepParts) Then My.Computer.FileSystem.DeleteFile(strFile & strSepParts)
                My.Computer.FileSystem.RenameFile(strFile & ".bak", strFileNoExt & strSepParts)
            End If
            Call CloseProgressBar("FP file save")
            MsgBox("Original files restored.")
            Return False
        End If

        strFile = strFPDir & "Airports" & strFNoNoExt & strSepParts
        fw = My.Computer.FileSystem.OpenTextFileWriter(strFile, False, System.Text.Encoding.ASCII())
        If strCompile <> "" And Not fCompileRaw Then _
                fw.WriteLine(DUMMY_AP_FILEITEM)

        'save AP file
        Try
            Dim str, strFSXAPThisFile, strType, strAPList, strChkFSXAP As String
            Dim nFSXAP_LookupIdx As Integer

            strChkFSXAP = ""
            locAP = 2
            nLenAPList = Len(strAP)
            NewProgressBar(nLenAPList, "Saving airport file", "FP file save")
            ' strAP has the form ",EGLL,KJFK": parsing starts after the leading comma, and each
            ' pass takes the text up to the next comma, relative to locAP. Here that is "EGLL"
            ' with locAP moving to 7, then "KJFK" with locAP moving to 12, which ends the loop.
            Do Until locAP >= nLenAPList
                locFile = InStr(Mid(strAP & ",", locAP), ",") 'find next comma
                strType = Mid(strAP, locAP, locFile - 1)
                locAP = locAP + locFile
                IncProgressBar(locFile)
                Application.DoEvents()
                If fAbort Then Exit Do
                astr = GetAPListItemByStr(strType) 'find the AP by ID
                ' An unknown code is reported and skipped without writing a line.
                If astr Is Nothing Then
                    MsgBox("An internal processing error has occurred.  Airport """ & strType & _
                            """ is not in the Airport List.")
                    strChkFSXAP = ""
                    Continue Do
                End If
                ' Without position fields an airport is skipped on save, but it stops a compile
                ' and makes the method return False.
                If astr(4) = "" Then
                    If strCompile <> "" Then
                        MsgBox("Airport """ & astr(0) & _
                               """ is not in ""AirportList.dat"", hence positional information " & _
                               "not available.  Unable to compile")
                        strChkFSXAP = ""
                        vOK = False
                        Exit Do
                    End If
                    Continue Do
                End If
                If strCompile <> "" Then
                    ' Field 2 is checked for target "9" and field 3 otherwise; a one-character
                    ' value other than "*" puts the airport on the warning list.
                    If strCompile = "9" Then
                        strFSXAPThisFile = astr(2)
                    Else
                        strFSXAPThisFile = astr(3)
                    End If
                    If Len(strFSXAPThisFile) = 1 And strFSXAPThisFile <> "*" Then _
                                        strChkFSXAP = strChkFSXAP & ", " & astr(0)
                End If
                ' Positions are written as ICAO followed by fields 4 to 6, each with a comma
                ' decimal separator turned into a period.
                fw.WriteLine(astr(0) & "," & PeriodAsDecSeperator(astr(4)) _
                    & "," & PeriodAsDecSeperator(astr(5)) & "," & PeriodAsDecSeperator(astr(6)))
            Loop
            Call CloseProgressBar("FP file save")

            If strChkFSXAP <> "" Then
                ' Mid(...,3) removes the leading ", " of the collected list.
                MsgBox("The following airports: " & Mid(strChkFSXAP, 3) & _
                        " may not exist in FS" & strCompile & " or may require scenery add-on(s) to be installed.")
            End If

            'file successfully saved
            Call FPListChanged(-1)
            fNewACList = False
            ' The title shows the saved flight plan file name without its folder; this is reached
            ' only when companion files were written.
            strCurrentFPFile_TitleBar = Mid(strCurrentFPFile, InStrRev("\" & strCurrentFPFile, "\"))
            Me.Text = "AI Flight Planner - Version 1.1 - " & strCurrentFPFile_TitleBar

        Catch ex As Exception  ' could not save file
            MsgBox("Could not write airport file." & vbCrLf & ex.Message)
            vOK = False
        Finally
            If Not fw Is Nothing Then fw.Close()
            Call CloseProgressBar("FP file save")
        End Try

        Return vOK
    End Function
    ''' <summary>
    ''' Replaces only the first comma with a period, so "51,5" becomes "51.5"; text without a comma
    ''' is returned unchanged.
    ''' </summary>
    Friend Function PeriodAsDecSeperator(ByVal strNum) As String
        Dim locAP As Integer

        locAP = InStr(strNum, ",")
        If locAP = 0 Then
            Return strNum
        Else
            Return Mid(strNum, 1, locAP - 1) & "." & Mid(strNum, locAP + 1)
        End If
    End Function
    ''' <summary>
    ''' Writes the aircraft file for SaveFiles and returns False on user refusal, abort or write
    ''' error, after which SaveFiles restores the flight plan backup. With an empty Aircraft List
    ''' nothing is written and True is returned. Uses the shared fw field, closing it before
    ''' returning.
    ''' </summary>
    Private Function SaveAircraftFile(ByVal strFile As String, ByVal strACtobeSaved As String, _
                ByVal strCompile As String) As Boolean
        'strCompile defines whether to check if AC list is in correct format to 
        'check FP file format. If empty then file saved as present.

        Dim flCount, locFile As Integer
        Dim strFileNoExt, strSepParts, strFNoNoExt As String
        Dim fProceed As Boolean = True

        If GetACListCount() > 0 Then
            locFile = InStrRev("." & strFile, ".")
            strSepParts = Mid(strFile, locFile - 1)
            strFile = Mid(strFile, 1, locFile - 2)
            locFile = InStrRev("\" & strFile, "\")
            strFileNoExt = Mid(strFile, locFile)
            Try
                NewProgressBar(GetACListCount(), "Saving aircraft file", "AC file save")
                Dim colAdditionalAC, colAC_Idx, colAC_Sort As ArrayList
                Dim strRefNoAll() As String, nCntAC, nCntAudAC As Integer

                colAdditionalAC = New ArrayList()
                colAC_Idx = New ArrayList() 'becomes index to AC list to define flight
                colAC_Sort = New ArrayList()

                ' Given the collected list ",12,40", Split yields "", "12", "40", and the loop
                ' from 1 skips the empty first entry; each number gets a trailing space before
                ' sorting and lookup.
                If strACtobeSaved <> "" Then
                    strRefNoAll = Split(strACtobeSaved, ",")
                    For nCntAC = 1 To strRefNoAll.GetUpperBound(0)
                        colAC_Sort.Add(strRefNoAll(nCntAC) & " ")
                    Next
                    colAC_Sort.Sort()

                    For nCntAC = 0 To colAC_Sort.Count - 1
                        ' Entries found in the Aircraft List are written by index, in sorted
                        ' reference number order.
                        locFile = GetACListIndexByRefNo(colAC_Sort(nCntAC))
                        '1. if in AC List, just add idx to AC List (for preserving insert order)
                        If locFile <> -1 Then
                            colAC_Idx.Add(locFile)

                            '2. if in additional AC file then add actual AC
                        Else
                            '2a. check if already in colAdditionalAC list 
                            locFile = colAdditionalAC.BinarySearch(colAC_Sort(nCntAC))
                            '2b. if not, add to idx colAdditionalAC
                            If locFile < 0 Then
                                If MsgBox("AC#" & colAC_Sort(nCntAC) & " is required for flight plan but " & _
                                        "not in Aircraft List. Continue with save?", MsgBoxStyle.YesNo) = _
                                        MsgBoxResult.No Then
                                    fProceed = False
                                    colAC_Idx.Clear()
                                    colAdditionalAC.Clear()
                                    Exit For
                                End If
                                ' BinarySearch returns the bitwise complement of the insertion
                                ' point when not found, so -locFile-1 inserts at the position that
                                ' keeps the list sorted.
                                colAdditionalAC.Insert(-locFile - 1, _
                                        Trim(colAC_Sort(nCntAC)))
                            End If
                        End If
                    Next
                    If colAdditionalAC.Count > 0 Then MsgBox("The following aircraft: " & _
                        UniqueListMsg(colAdditionalAC) & _
                        " are used in the flight plan file just saved were not in the Aircraft List.")
                ElseIf strCompile <> "" And rbTitle.Checked Then
                    ' Compiling with rbTitle writes every aircraft sorted by reference number;
                    ' otherwise, all are written in list order.
                    For nCntAC = 0 To GetACListCount() - 1
                        colAC_Sort.Add(GetACRefNoByIndex(nCntAC) & " ")
                    Next
                    colAC_Sort.Sort()
                    For nCntAC = 0 To colAC_Sort.Count - 1
                        colAC_Idx.Add(GetACListIndexByRefNo(colAC_Sort(nCntAC)))
                    Next
                Else
                    For nCntAC = 0 To GetACListCount() - 1
                        colAC_Idx.Add(nCntAC)
                    Next
                End If
                ' Reached empty after the user refuses a missing aircraft (fProceed already
                ' False), or when no referenced aircraft is in the list, in which case no file is
                ' written and True is returned.
                If colAC_Idx.Count <= 0 Then Exit Try

                'write index details to file
                If My.Computer.FileSystem.FileExists(strFile & strSepParts) And strCompile = "" Then
                    If My.Computer.FileSystem.FileExists(strFile & ".bak") Then My.Computer.FileSystem.DeleteFile(strFile & ".bak")
                    My.Computer.FileSystem.RenameFile(strFile & strSepParts, strFileNoExt & ".bak")
                End If
                fw = My.Computer.FileSystem.OpenTextFileWriter(strFile & ".txt", False, System.Text.Encoding.ASCII())
                For nCntAC = 0 To colAC_Idx.Count - 1

                    ' Indexes of -1 come from lookups that found no aircraft and produce no line.
                    If colAC_Idx(nCntAC) <> -1 Then _
                            fw.WriteLine(MakeACFileItem(CInt(colAC_Idx(nCntAC)), strCompile <> "" And Not fCompileRaw))
                    IncProgressBar(1)
                    System.Windows.Forms.Application.DoEvents()
                    If fAbort Then Return False
                Next
            Catch ex As Exception ' could not save file
                MsgBox("Could not write aircraft file.  Please rename backup (.bak) file" & vbCrLf & ex.Message)
                ' Unlike the flight plan file, the backup is renamed back whether or not
                ' compiling.
                If My.Computer.FileSystem.FileExists(strFile & ".bak") Then _
                    My.Computer.FileSystem.RenameFile(strFile & ".bak", strFileNoExt & strSepParts)
                fProceed = False
            Finally
                Call CloseProgressBar("AC file save")
                If fw IsNot Nothing Then fw.Close()
            End Try
        End If

        Return fProceed
    End Function
    ''' <summary>
    ''' Rewrites an existing file so its first line is "//FSXDAYS=TRUE" or "//FSXDAYS=FALSE",
    ''' replacing an existing header line or inserting one; a missing file is left alone.
    ''' </summary>
    Private Sub FSXDaysHeader(ByVal strFile As String, ByVal fFSXDays As Boolean)
        Dim strFileText As Object, intStart As Object

        If My.Computer.FileSystem.FileExists(strFile) Then
            strFileText = My.Computer.FileSystem.ReadAllText(strFile, System.Text.Encoding.ASCII())
            intStart = 1
            If strFileText.startswith("//FSXDAYS=") Then _
                    intStart = InStr(strFileText & vbCrLf, vbCrLf) + 2
            ' UCase turns the Boolean into the text "TRUE" or "FALSE".
            strFileText = "//FSXDAYS=" & UCase(fFSXDays) & vbCrLf & Mid(strFileText, intStart)
            My.Computer.FileSystem.WriteAllText(strFile, strFileText, False, System.Text.Encoding.ASCII())
        End If
    End Sub
End Class
End Namespace
