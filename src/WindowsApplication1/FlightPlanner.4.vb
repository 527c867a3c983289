' Loads a flight plan text file and its companion aircraft and airport files into the form's
' lists, looks up airport records, renumbers aircraft references and rewrites flight plan airports
' for FSX. GetFPFile works out the companion Aircraft and Airports paths from the flight plan file
' name and keeps work copies under the Work folder so the load can be repeated. It calls
' GetAircraftFile to fill the aircraft list, then validates and stores each flight plan line.
' Form-level state links the steps: fCompiledAIFP marks compiled input, fAbort stops long loops,
' and a progress bar is opened and closed around each pass. ConvertFPList9ToX runs ConvertFP9ToX
' over the list and gathers one report.
Option Explicit On
Imports AIFPC_DLL.AIFPC

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

#Region "Code Constants"
    Private Const DUMMY_AC_FILEITEM As String = "AC#0,0,""""" 'first item in compiled aircraft.txt file
    ''' <summary>
    ''' Marker at the start of a compiled Airports companion file; GetFPFile strips the whole first
    ''' line when the file begins with it.
    ''' </summary>
    Private Const DUMMY_AP As String = "*#@"
#End Region

    ''' <summary>
    ''' Returns True only when the Try block finishes; an abort, an exception or an empty file name
    ''' returns False. fAppend keeps existing lists and adds to them. fTraffic allows the
    ''' compiled-file handling and makes the title end in "bgl".
    ''' </summary>
    Public Function GetFPFile(ByVal strFile As String, ByVal fAppend As Boolean, ByVal fTraffic As Boolean) As Boolean
        Dim strErrMsg As String = ""                    'string to contain FP errors encountered in input file
        Dim fCheckDays, fACAutoOpenStatus As Boolean
        Dim nChar, nLine As Integer
        Dim strLine, strPath, strACPath, strICAO As String
        Dim strAPPath, strWk As String

        GetFPFile = False                               'assume failure
        fCheckDays = False
        fACAutoOpenStatus = False
        If strFile = "" Then Exit Function

        NewProgressBar(0, "Saving temporary file for user reload", "FP file load")
        Dim strLastPath As String = Application.StartupPath & "\Work\FlightPlans_Last.txt"
        Dim strLastAPPath As String = Application.StartupPath & "\Work\Airports_Last.txt"

        ' A work copy is saved only on a fresh load of a file other than the work copy itself.
        ' This lets a reload of the work copy go through without overwriting it. The old airport
        ' work copy is deleted so a stale one cannot outlive the flight plans it belonged to.
        If Not fAppend And strFile <> strLastPath Then
            My.Computer.FileSystem.CopyFile(strFile, strLastPath, True)
            strLastFPFile = strFile
            If My.Computer.FileSystem.FileExists(strLastAPPath) Then
                My.Computer.FileSystem.DeleteFile(strLastAPPath)
            End If
        End If

        ' Putting "\" in front makes nChar the 1-based start of the file name. For example,
        ' "C:\FP\Flightplans_X.txt" gives nChar 7, so strPath is "C:\FP\" (trailing backslash
        ' kept), the name check reads "Flightplans", strWk is "_X.txt" and strACPath becomes
        ' "C:\FP\Aircraft_X.txt". A bare file name gives nChar 1 and an empty path.
        nChar = InStrRev("\" & strFile, "\")            'get last back slash in path & file spec
        strPath = Mid(strFile, 1, nChar - 1)            'strip off file name
        fACCompanion = UCase(Mid(strFile, nChar, 11)) = "FLIGHTPLANS"       'true if "Flightplans" begins file name
        strWk = Mid(strFile, nChar + 11)
        strACPath = strPath & "Aircraft" & strWk
        strAPPath = ""
        fCompiledAIFP = False   'init first

        If fACCompanion Then      'get "Aircraft*.txt" file
            fACCompanion = My.Computer.FileSystem.FileExists(strACPath)
            strAPPath = strPath & "Airports" & strWk
            ' The Airports companion is copied into the work folder only when loading from a
            ' source file; a reload of the work copy keeps the airport copy already there.
            If My.Computer.FileSystem.FileExists(strAPPath) And strFile <> strLastPath Then
                'read Airports file to determine if file is compiled airport file
                strWk = My.Computer.FileSystem.ReadAllText(strAPPath, System.Text.Encoding.ASCII)
                If strWk.StartsWith(DUMMY_AP) Then
                    fCompiledAIFP = fTraffic
                    ' Skips the marker line together with its CR/LF, so the saved airport work
                    ' copy holds only the data that follows.
                    strWk = Mid(strWk, InStr(strWk, vbCrLf) + 2)
                End If
                My.Computer.FileSystem.WriteAllText(strLastAPPath, strWk, False, System.Text.Encoding.ASCII)
            End If
        End If

        If fACCompanion Then
            ' GetAircraftFile clears fCompiledAIFP on entry and sets it only when it finds the
            ' compiled aircraft marker. So the value ValidateFP later receives is the one the
            ' aircraft file leaves.
            fACAutoOpenStatus = GetAircraftFile(strACPath, fAppend, fTraffic)
            If Not fAppend And strFile <> strLastPath Then
                My.Computer.FileSystem.CopyFile(strACPath, Application.StartupPath & "\Work\Aircraft_Last.txt", True)
            End If
        Else
            ' With no companion, any aircraft work copy from an earlier load is deleted so a later
            ' reload cannot pair these flight plans with the wrong aircraft.
            MsgBox("Companion aircraft file not found.")
            strWk = Application.StartupPath & "\Work\Aircraft_Last.txt"
            If My.Computer.FileSystem.FileExists(strWk) Then
                My.Computer.FileSystem.DeleteFile(strWk)
            End If
        End If

        nLine = 0
        ' fr is a form-level reader opened before the Try; the Finally block closes it on every
        ' exit from the Try, including the early Return on abort.
        fr = My.Computer.FileSystem.OpenTextFileReader(strFile, System.Text.Encoding.ASCII)

        Try
            If Not fAppend Then
                ClearAPList()       'clear airport list prior to building
                lbFP.Items.Clear()
                lbFP.Update()
                ClearBaseData()     'clear out prior lat/long, day rollover info
            End If
            lbAP.Sorted = False     'don't sort AP List as we add airports to it
            Dim alMissingAC As New ArrayList
            Dim alMissingAPs As New ArrayList
            Dim strSource() As String
            Dim fFPValid, fSourceValid, fMsgAPNotFound As Boolean
            'following vars are only used for debug for loading APs
            fFPValid = True
            fSourceValid = True
            fMsgAPNotFound = False
            nLine = 0

            Dim strAP As String

            'read the selected text file

            NewProgressBar(My.Computer.FileSystem.GetFileInfo(strFile).Length, "Loading flight plan file", "FP file load")

            'set this var so that if aircraft list is empty, first aircraft in file opened automatically
            Dim fCheckACList As Boolean = GetACListCount() = 0

            Do While Not fr.EndOfStream
                Application.DoEvents()
                strLine = fr.ReadLine()
                If fAbort Then Return False
                IncProgressBar(Len(strLine))

                ' Only the first physical line is checked for a day-encoding header. In traffic
                ' mode the check also runs when the line has no marker, and then the FS9 scheme is
                ' chosen.
                If nLine = 0 Then                       '1st line of new input FP file
                    If strLine.StartsWith("//FSXDAYS=") Or fTraffic Then
                        Dim fFSXDays As Boolean = strLine.StartsWith("//FSXDAYS=TRUE")
                        ' Appending a file whose scheme differs from the current radio-button
                        ' choice is refused. Reading stops before any line of it is added.
                        If fAppend And ((fFSXDays And rbFS9Days.Checked) Or (Not fFSXDays And rbFSXDays.Checked)) Then
                            If fFSXDays Then
                                strWk = "FSX"
                                strICAO = "FS9"
                            Else
                                strWk = "FS9"
                                strICAO = "FSX"
                            End If
                            MsgBox("This file cannot be appended because it uses the " & strWk & " day-encoding scheme. The current day-encoding scheme of the current flight plans is for " & strICAO & ".")
                            Exit Do
                        Else
                            rbFS9Days.Checked = Not fFSXDays
                            rbFSXDays.Checked = fFSXDays
                        End If
                    Else    'no //FSXDAYS marker
                        ' A file without a header is still read from this line. When appending,
                        ' the user must confirm the current scheme; on a fresh load the question
                        ' is put off until after loading (see fCheckDays).
                        nLine = 0
                        If fAppend Then
                            If rbFS9Days.Checked Then
                                strWk = "FS9"
                            Else
                                strWk = "FSX"
                            End If
                            If MsgBox("Current day-encoding scheme is " & strWk & ". Please confirm this is appropriate for the file you wish to append.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Do
                        Else
                            fCheckDays = True
                        End If
                    End If
                End If

                ' The header line is not stored as a flight plan. Blank lines are skipped, but
                ' nLine still moves past them, so the header test never repeats.
                If strLine <> "" And Not (nLine = 0 And strLine.StartsWith("//FSXDAYS=")) Then
                    If nLine = 0 Then nLine = 1
                    strSource = Split(strLine, ",")
                    ' The line number passed is the position the new item will take in the list.
                    ' What is saved is the rejoined array, so any element edits ValidateFP makes
                    ' are kept.
                    strWk = ValidateFP(strSource, "", alMissingAC, alMissingAPs, fCompiledAIFP, False, lbFP.Items.Count + 1, strAPPath, fTraffic)
                    If strWk <> "" Then
                        AddToMessage(strWk, strErrMsg, "", True)
                    End If
                    'add it to the flight plan list
                    SaveFPListItem(Join(strSource, ","), -1)
                End If
                nLine += 1
            Loop

            'done reading file
            If fAppend Then
                ' Appended content has no single source file, so the current name is cleared. A
                ' reload of the work copy shows the name of the file it was copied from.
                strCurrentFPFile = ""
            ElseIf strFile <> strLastPath Then
                strCurrentFPFile = strFile
            Else
                strCurrentFPFile = strLastFPFile
            End If
            FPListChanged(-1)
            If alMissingAC.Count > 0 Then AddToMessage("The following aircraft: " & _
                    UniqueListMsg(alMissingAC) & " are not in the Aircraft List.", strErrMsg, "", False)
            If alMissingAPs.Count > 0 Then
                strAP = "The following airport(s): " & UniqueListMsg(alMissingAPs) & " are not in ""AirportList.dat""."
                AddToMessage(strAP, strErrMsg, "", False)
            Else
                strAP = ""
            End If
            lbAP.Sorted = True
            CloseProgressBar("FP file load")
            ' Same leading-"\" trick as above: the title takes just the file name. In traffic mode
            ' the extension is replaced. For example, "Flightplans_X.txt" becomes
            ' "Flightplans_X.bgl", because the prefixed "." makes the cut fall just after the last
            ' dot.
            strCurrentFPFile_TitleBar = Mid(strCurrentFPFile, InStrRev("\" & strCurrentFPFile, "\"))
            If fTraffic Then strCurrentFPFile_TitleBar = Mid(strCurrentFPFile_TitleBar, 1, InStrRev("." & strCurrentFPFile_TitleBar, ".") - 1) & "bgl"
            If strErrMsg <> "" Then
                OutputLongMsg(strErrMsg, "The file """ & strCurrentFPFile_TitleBar & """ contains the following observations/errors")
            Else
                ' The aircraft editor opens by itself only when the flight plans raised no message
                ' and GetAircraftFile reported a clean load; it selects the item with reference
                ' number "0".
                If fACAutoOpenStatus Then
                    SelectACListItemByRefNo("0")
                    fModifyAircraft = True
                    OpenAircraftEditor()
                End If
            End If

            ' On a fresh load with no header the scheme falls back to FS9. The work copy, not the
            ' source file, is passed to FSXDaysHeader.
            If fCheckDays Then
                rbFS9Days.Checked = True 'default to FS9
                MsgBox("The day-encoding scheme in this file is not known.  AI Flight Planner assumes it is FS9.  If this is not the case, please select the proper day-encoding scheme using the radio buttons below the Flight Plan List.")
                FSXDaysHeader(Application.StartupPath & "\Work\FlightPlans_Last.txt", False)
            End If

            ' strAP is non-empty only when some airports were missing, so the offer to open the
            ' airport list editor appears only then.
            If strAP <> "" Then
                If MsgBox(strAP & "  Do you want them added?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then OpenEditAirportList("*", "")
            End If
            GetFPFile = True
        Catch ex As Exception
            ' nLine here follows the counting in the read loop, so it points at the line being
            ' processed when the exception was thrown.
            MsgBox("This does not appear to be a valid flight plan file.  Error was generated at line " & _
                   nLine & " in the file." & vbCrLf & ex.Message)
        Finally
            CloseProgressBar("FP file load")
            If fr IsNot Nothing Then fr.Close()
            ' Cleared in the Finally block so a compiled flag from this load cannot affect later
            ' list operations.
            fCompiledAIFP = False
        End Try
        ' The title is rewritten even after a failed or aborted load, using whatever file name is
        ' current.
        Me.Text = "AI Flight Planner - Version 1.1 - " & strCurrentFPFile_TitleBar
    End Function

    ''' <summary>
    ''' Returns True only when the loop ends without any observation. A line error, a rejected item
    ''' or an abort (Exit Function inside Try, which still runs the Finally) leaves it False. The
    ''' result tells GetFPFile whether the aircraft editor may open by itself.
    ''' </summary>
    Private Function GetAircraftFile(ByVal strACPath As String, ByVal fAppend As Boolean, ByVal fTraffic As Boolean) As Boolean
        'load the aircraft file into the aircraft list
        Dim fInvalidLine As Boolean = False
        fCompiledAIFP = False   'init
        If strACPath = "" Then Exit Function

        Dim strACFile As String = Mid(strACPath, InStrRev("\" & strACPath, "\"))
        'read the selected text file
        Dim fr As System.IO.StreamReader
        Dim nLine As Integer = 0
        fr = My.Computer.FileSystem.OpenTextFileReader(strACPath, System.Text.Encoding.ASCII)

        Dim strTxt As String = "" 'string to contain any errors encountered in input file
        Dim strErrMsg, strLine As String

        Try

            NewProgressBar(My.Computer.FileSystem.GetFileInfo(strACPath).Length, "Loading aircraft file", "AC File Load")

            If Not fAppend Then
                ClearACList() 'clear aircraft list prior to build
            End If
            cbAC.Sorted = False 'don't sort aircraft list while adding to it

            Dim strNoEngines, strAONo, strWkACNo, strField As String
            Dim i, j, lenline, fieldnum As Integer

            strAONo = ""
            strWkACNo = ""
            strNoEngines = ""
            nLine = 1

            'read thru the selected file and add each valid aircraft to the aircraft list
            Do While Not fr.EndOfStream
                strLine = Trim(fr.ReadLine())
                Application.DoEvents()
                If fAbort Then Exit Function
                IncProgressBar(Len(strLine))
                strErrMsg = ""
                fInvalidLine = False

                If UCase(Mid(strLine, 1, 3)) = "AC#" Then
                    If nLine = 1 And strLine = DUMMY_AC_FILEITEM Then 'this line indicates a compiled aircraft.txt file
                        fCompiledAIFP = fTraffic
                        fr.Close()
                        Dim strWk As Object = My.Computer.FileSystem.ReadAllText(strACPath, System.Text.Encoding.ASCII)
                        ' Mid is 1-based, so starting at Len(marker) + 3 skips the marker and the
                        ' CR/LF after it.
                        strWk = Mid(strWk, Len(DUMMY_AC_FILEITEM) + 3)
                        My.Computer.FileSystem.WriteAllText(strACPath, strWk, False, System.Text.Encoding.ASCII)
                        fr = My.Computer.FileSystem.OpenTextFileReader(strACPath, System.Text.Encoding.ASCII)
                        nLine = 0
                    Else
                        i = 1       ' pointer to position in line
                        j = 1       ' field counter
                        lenline = Len(strLine)
                        'parse line into fields based on comma separation
                        Do While i < lenline
                            ' A comma is appended so the last field also ends in one. For example,
                            ' in AC#2,105,"Title" the fields are AC#2 (engines "2" after the
                            ' 3-character prefix), 105 and "Title". A title holding a comma yields
                            ' a fourth field, and the line is marked invalid.
                            fieldnum = InStr(Mid(strLine, i) & ",", ",")
                            strField = Trim(Mid(strLine, i, fieldnum - 1))
                            i += fieldnum
                            Select Case j
                                Case 1
                                    strNoEngines = (Mid(strField, 4))
                                Case 2
                                    strWkACNo = strField
                                    ' In a compiled file the number is doubled; for example "105"
                                    ' is stored as 210.
                                    If fCompiledAIFP Then strWkACNo = Val(strWkACNo) * 2
                                Case 3
                                    strAONo = strField
                                Case Is > 3
                                    fInvalidLine = True
                            End Select
                            j += 1
                        Loop

                        If Not fInvalidLine Then
                            Dim nAC_Title_line As Integer = Val(strNoEngines)
                            If Trim(strAONo) = "" Then
                                strErrMsg = "Aircraft title missing"
                            ElseIf Not strAONo(0) = """" Or Not strAONo.EndsWith("""") Then
                                strErrMsg = "Aircraft title must be enclosed in quotes"
                            Else
                                strAONo = Trim(Mid(strAONo, 2, Len(strAONo) - 2))
                                If strAONo = "" Then
                                    strErrMsg = "Aircraft title missing"
                                Else
                                    MakeACListItem(strNoEngines, strWkACNo, strAONo, -1, strErrMsg)
                                End If
                            End If
                        End If
                    End If
                ElseIf strLine <> "" Then   'not an aircraft data line, confirm it appears to be a comment line
                    ' Any other non-blank line must start with ";" or "//" or it is reported as
                    ' invalid.
                    fInvalidLine = strLine(0) <> ";" And Mid(strLine, 1, 2) <> "//"
                End If

                If fInvalidLine Then
                    strErrMsg = "Line " & nLine & " of file """ & strACFile & _
                        """ is invalid in an AI traffic aircraft file"
                End If
                If strErrMsg <> "" Then AddToMessage(strErrMsg, strTxt, "Line " & nLine, True) 'error messages that are found are appended to individual lines and kept in a string
                nLine += 1
            Loop
            ' Undoes the last increment so nLine holds the number of the last line read.
            nLine -= 1

            'done reading file
            strCurrentACFile = strACPath
            RefreshACList(-1)
            ACListChanged(-1)
        Catch ex As Exception
            ' The message depends on nLine: zero means no data line was being read, otherwise the
            ' line number is reported.
            If nLine = 0 Then
                MsgBox("""" & strACFile & _
                """ could not be loaded." & vbCrLf & ex.Message)
            Else
                MsgBox("""" & strACFile & """ is not a valid flight planning aircraft file." & _
                "  Error was generated at line " & nLine & "." & vbCrLf & ex.Message)
            End If
        Finally
            CloseProgressBar("AC file load")
            If fr IsNot Nothing Then fr.Close()
        End Try

        'display compilation of problems found during checks
        If strTxt <> "" Then
            OutputLongMsg(strTxt, "The file """ & strACFile & "" & _
                  """ contains the following observations/errors" & vbCrLf & _
                  "           (line numbers refer to the companion aircraft.txt file)")
            Return False
        Else
            GetAircraftFile = True
        End If
    End Function

    ''' <summary>
    ''' Returns the ten fields of the line whose last "|" field equals strICAO, or Nothing if no
    ''' line matches or an error happens first. With fCustom, and when the custom file exists, it is
    ''' searched first, and the standard list is searched only if there is no match there.
    ''' </summary>
    Friend Function GetAirportData(ByVal strICAO As String, ByVal fCustom As Boolean) As String()
        Dim frAP As System.IO.StreamReader = Nothing
        Dim nChar, nLine As Integer
        Dim strLine, strAPListFile As String

        nLine = 0
        GetAirportData = Nothing
        'read the Airport list file
        strAPListFile = "AirportList.dat"

        Try
            If fCustom And My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then
                strAPListFile = "AirportList-custom.dat"
            End If
            Do
                frAP = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\" & strAPListFile, System.Text.Encoding.ASCII)
                nLine = 1
                Do While Not frAP.EndOfStream
                    strLine = frAP.ReadLine()
                    ' The leading "|" makes nChar the start of the last field. For example,
                    ' "a|b|EGLL" gives nChar 5 and the compared text "EGLL".
                    nChar = InStrRev("|" & strLine, "|")
                    If Mid(strLine, nChar) = strICAO Then
                        GetAirportData = Split(strLine, "|")
                        ' A match with a field count other than ten is reported. The split array
                        ' is still returned, and the search stops either way.
                        If GetAirportData.GetUpperBound(0) = 9 Then
                            Exit Do
                        Else
                            MsgBox("Unable to read airport list """ & strAPListFile & """.  Error occured at line " & nLine & ".")
                            Exit Do
                        End If
                    End If
                    nLine += 1
                Loop
                ' The second pass always uses the standard file, so this test ends the outer loop
                ' after at most two passes. The reader left open here is closed in the Finally
                ' block.
                If GetAirportData IsNot Nothing Or strAPListFile = "AirportList.dat" Then Exit Do
                frAP.Close()
                strAPListFile = "AirportList.dat"
            Loop
        Catch ex As Exception
            MsgBox("Unable to read airport list """ & strAPListFile & """.  Error occured at line " & nLine & "." & vbCrLf & ex.Message)
        Finally
            If frAP IsNot Nothing Then frAP.Close()
        End Try
    End Function

    ''' <summary>
    ''' Only the first field of each matching item is rewritten; the rest of the line is rejoined
    ''' unchanged. The trailing comma in the search text stops "AC#1," from matching an item that
    ''' starts with "AC#12,".
    ''' </summary>
    Friend Sub SwapACRefNo(ByVal strOld As String, ByVal strNew As String)
        Dim strWk(), strAC, strReplaced As String
        Dim nItems, i As Integer

        nItems = 0
        strAC = "AC#" & strOld & ","
        For i = 0 To lbFP.Items.Count - 1
            strReplaced = lbFP.Items(i)
            If strReplaced.StartsWith(strAC) Then
                strWk = Split(strReplaced, ",")
                strWk(0) = "AC#" & strNew
                lbFP.Items(i) = Join(strWk, ",")
                nItems += 1
            End If
        Next
        MsgBox(nItems & " replacements made.")
    End Sub

    Private Sub ConvertFPList9ToX()
        'Converts the airports of all flight plans in the list for use with FSX
        'Input: none
        'Output: none
        'Declarations
        Dim nACRefNo, i As Integer
        Dim strIn, strErrMsg As String
        Dim alMissingAP As ArrayList

        'Initialization
        nACRefNo = 1
        strErrMsg = ""
        alMissingAP = New ArrayList

        NewProgressBar(lbFP.Items.Count, "Converting flight plans for FSX", "Convert")

        'Start
        lbFP.BeginUpdate()

        For i = 0 To lbFP.Items.Count - 1
            ' Each item is selected so its text can be read through SelectedItem.
            lbFP.SelectedIndex = i
            strIn = lbFP.SelectedItem.ToString      'used to avoid needing to duplicate code
            If strIn.StartsWith("AC#") Then
                ' Airports are checked against the airport work copy with messages turned on. Day
                ' codes are left as they are, and midnight is not checked.
                ConvertFP9ToX(strIn, nACRefNo, strErrMsg, Application.StartupPath & "\Work\Airports_Last.txt", alMissingAP, True, 0, False)
                SaveFPListItem(strIn, i)
            End If
            System.Windows.Forms.Application.DoEvents()
            ' On abort the progress bar is closed and EndUpdate is called before leaving, so list
            ' redraw resumes. Items converted so far stay converted.
            If fAbort Then
                CloseProgressBar("Convert")
                lbFP.EndUpdate()
                Exit Sub
            End If
            IncProgressBar(1)
            nACRefNo += 1
        Next

        CloseProgressBar("Convert")

        lbFP.EndUpdate()

        'list any issues encountered with returned aiport data
        If alMissingAP.Count > 0 Then AddToMessage("The following airport(s): " & _
                    UniqueListMsg(alMissingAP) & " are not in ""AirportList.dat"".", strErrMsg, "", False)

        If strErrMsg <> "" Then
            OutputLongMsg(strErrMsg, "The following errors were encountered and/or updates made while converting " _
                      & strCurrentFPFile_TitleBar & "for use with FSX:")
        Else
            MsgBox("Flight Plan List converted for use with FSX without error.")
        End If
    End Sub

    ''' <summary>
    ''' Returns True for a flight plan only when no message was produced and every destination
    ''' airport converted. A line not starting with "AC#" is left unchanged and returns True.
    ''' </summary>
    Friend Function ConvertFP9ToX(ByRef strFP As String, ByVal nLine As Integer, ByRef strErrMsg As String, _
                               ByRef strAPPath As String, ByRef alMissingAPs As ArrayList, ByVal fAPMsg As Boolean, _
                               ByVal nDayChg As Integer, ByVal fChkMidnight As Boolean) As Boolean
        'Converts the passed FS9 flight plan line to FSX by updating airport ICAO designations as
        '  needed based on contents of current airport list.
        'Input: strFP - flight plan line to be reviewed
        '       nLine - line number in associated aircraft file this flight plan is built upon; zero if
        '               this is a single line modification
        '       strErrMsg - error messages encountered so far
        '       strAPPath - path to companion airport list to be reviewed
        '       fAPMsg - if true, issue warning messages if airport has not be found in airport list
        '       nDayChg - days +1, +0, or -1 zulu day (normally zero)
        '       fChkMidnight - if true, check for midnight crossing
        'Output: strFP - updated flight plan
        '       strErrMsg - updated error messages
        '       alMissingAPS - add airports not found
        Dim strWk() As String
        Dim strICAO, strMsg, strLeg, strDepZ, strDestZ, strValidAP As String
        Dim nSplit, nLen, nWord, nLeg As Integer
        Dim fConversion, fAllScheduled, fUnknownAPFound As Boolean
        Dim alAPListItem() As String = Nothing

        ConvertFP9ToX = True 'assume success
        strMsg = ""
        fUnknownAPFound = False

        If strFP.StartsWith("AC#") Then
            strWk = Split(strFP, ",")
            ' Leg fields start at index 5 and each leg takes six. Relative to nSplit, +0 and +1
            ' hold the departure and arrival times and +5 the destination. With two legs (indexes
            ' 0 to 16), destinations are read at 10 and 16, and the loop stops when nSplit reaches
            ' 17.
            nLen = strWk.GetUpperBound(0)
            'determine if all legs scheduled
            fAllScheduled = GetRepeatFromFP(strWk(3)) = -1
            'define nSplit to equal the count of removed elements with add'l arrays
            nLeg = 1
            nSplit = 5
            strMsg = ""
            Do While nSplit <= nLen
                strLeg = vbNewLine & "Leg " & Format(nLeg, "00") & ": "
                strICAO = strWk(nSplit + 5)
                If strICAO = "" Then
                    strMsg &= strLeg & "Destination airport missing"
                Else
                    fConversion = False 'init
                    ' ValidateAP's reply picks the case: "*" means an invalid code, four
                    ' characters or fewer means an airport the system does not know, and a longer
                    ' reply is a known entry. When that entry does not start with the same ICAO
                    ' and a space, the code is replaced.
                    strValidAP = ValidateAP(strICAO, False, True, strAPPath) 'attempt to add it
                    If strValidAP = "*" Then
                        strMsg &= strLeg & """" & strICAO & """ not a valid ICAO code"
                    ElseIf Len(strValidAP) <= 4 Then
                        If fAPMsg Then strMsg &= strLeg & "Airport """ & strICAO & """ not known to system"
                    Else
                        fConversion = True
                        If Not strValidAP.StartsWith(strICAO & " ") Then
                            If fAPMsg Then strMsg &= strLeg & "FS9 airport """ & strICAO & _
                            """ replaced with """ & strValidAP & """"
                            strWk(nSplit + 5) = ExtractICAO(strValidAP)
                        Else
                            alAPListItem = GetAPListItemByStr(strICAO)
                            ' An unchanged code is kept only when field 3 of its airport list
                            ' entry is not empty; otherwise it is reported as not available in
                            ' FSX.
                            If alAPListItem(3) = "" Then
                                fConversion = False
                                If fAPMsg Then strMsg &= strLeg & "Airport """ & strICAO & _
                                    """ not available in FSX"
                            End If
                        End If
                    End If
                    If Not fConversion Then
                        fUnknownAPFound = True
                        ' The missing-airport list is optional; when given, each code is added
                        ' through MakeUniqueList.
                        If Not alMissingAPs Is Nothing Then MakeUniqueList(alMissingAPs, strICAO)
                    End If
                End If
                'check for midnight crossing; if time is midnight, move it to one minute past
                If fChkMidnight And fAllScheduled Then
                    strDepZ = Trim(strWk(nSplit + 0))
                    nWord = InStr(strDepZ, "/")
                    ' Only a time with exactly eight characters after the "/" is changed, and only
                    ' when the first five of them are "00:00". For example, "5/00:00:00" becomes
                    ' "5/00:01". The check runs only when every leg is scheduled.
                    If Len(strDepZ) = nWord + 8 Then
                        If Mid(strDepZ, nWord + 1, 5) = "00:00" Then
                            strWk(nSplit + 0) = Mid(strDepZ, 1, nWord + 4) & "1"
                        End If
                    End If
                    strDestZ = Trim(strWk(nSplit + 1))
                    nWord = InStr(strDestZ, "/")
                    If Len(strDestZ) = nWord + 8 Then
                        If Mid(strDestZ, nWord + 1, 5) = "00:00" Then
                            strWk(nSplit + 1) = Mid(strDestZ, 1, nWord + 4) & "1"
                        End If
                    End If
                End If

                'increment nSplit by number of variables removed, nLeg by one
                nSplit += 6
                nLeg += 1
            Loop

            'change day code if requested
            If Not nDayChg = 0 And fAllScheduled Then
                ' Day codes are shifted only for fully scheduled plans and a non-zero nDayChg.
                ChangeDayCode(strWk, nDayChg)
            End If

            strFP = Join(strWk, ",")
            'add error to list of errors generated for array based on passed current line number
            If strMsg <> "" Then AddToMessage(Mid(strMsg, 3), strErrMsg, "Line " & nLine, True)
            Return strMsg = "" And Not fUnknownAPFound
        End If
    End Function
End Class
End Namespace
