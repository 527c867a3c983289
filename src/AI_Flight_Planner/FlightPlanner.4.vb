' Saves the flight plan list together with its companion aircraft and airport files, checks FS9
' leg destinations against FSX airport data, handles save dialogs and filename parts, and cuts the
' lists down to a subset. SaveFiles drives a save: GetFileForSave, with CheckSaveFileName as its
' callback, picks the path, and the text after "FlightPlans" in that name gives the "Aircraft" and
' "Airports" companion paths. Plans go to a work file that is copied over the target only when the
' user accepts any errors. While plans are walked, CheckACandAPSave collects the aircraft and
' airports they use, and those lists limit what the companion saves write. CreateSubset uses the
' same collector to decide which aircraft and airports survive. Membership tests use
' List.BinarySearch on the ICAO plus a trailing space, which gives correct answers only on sorted
' lists.
Imports System.IO
Imports System.Text

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Written as the first line of an airport file when SaveAirportFile gets bDummy True, which
    ''' SaveFiles passes only when compiling with bCompileRaw False.
    ''' </summary>
    Public Const DUMMY_AP_FILEITEM = "*#@,N0* 0',E0* 0',0"
    ''' <summary>
    ''' Each filter is a SaveFileDialog filter string of description|pattern pairs; GetFileForSave
    ''' picks one from a keyword such as "Aircraft".
    ''' </summary>
    Public Const FILTER_AIRCRAFT = "Aircraft files (Aircraft*.txt)|" & _
                                   "Aircraft*.txt|All .txt files (*.txt)|*.txt|" & _
                                   "All files (*.*)|*.*"
    Public Const FILTER_AIRPORTLISTS = "AirportList files (AirportList*.txt)|" & _
                                "AirportList*.txt|All .txt files (*.txt)|*.txt|" & _
                                "All files (*.*)|*.*"
    Public Const FILTER_AIRPORTS = "Airport files (Airports*.txt)|" & _
                                   "Airports*.txt|All .txt files (*.txt)|*.txt|" & _
                                   "All files (*.*)|*.*"
    Public Const FILTER_FLIGHTPLANS = "Flightplan files (Flightplans*.txt)|" & _
                                   "Flightplans*.txt|All .txt files (*.txt)|*.txt|" & _
                                   "All files (*.*)|*.*"
    Public Const FILTER_TRAFFIC = "Traffic files (traffic*.bgl)|" & _
                                  "traffic*.bgl|Other compiled files (*.bgl)|*.bgl"

#Region "FMC"

    ''' <summary>
    ''' Returns True when no message was produced, so a plan with no errors can still return False
    ''' if bAPMsg is True and a replacement note was added. Messages for all legs are appended to
    ''' sMsg, and destination codes are gathered into listAPs or listMissingAPs when those are not
    ''' Nothing.
    ''' </summary>
    Friend Function ConvertFP9ToX(ByRef fp As FPListItem, _
                           ByRef sMsg As String, _
                           ByRef sAPPath As String, _
                           ByRef listAPs As List(Of String), _
                           ByRef listMissingAPs As List(Of String), _
                           ByVal bAPMsg As Boolean, _
                           ByVal fChkMidnight As Boolean) As Boolean

        Dim s0() As String
        Dim s As String
        Dim sICAO As String
        Dim sOurAP As String
        Dim sErr As String = ""
        Dim bAPExists As Boolean
        Dim bMidnight As Boolean
        Dim legLeg As New FPListItem.Leg

        ' Entries with ACRefNo of zero or less have no aircraft (CreateSubset treats them as
        ' comments) and pass without checks.
        If fp.ACRefNo > 0 Then
            bMidnight = (fp.Repeat = 10080)

            For n As Integer = 0 To fp.Legs.Count - 1

                ' Each message line starts with the two-digit leg number; the first leg (n = 0)
                ' gives a new line and then "Leg 01: ".
                s = vbCrLf & "Leg " & Format(n + 1, "00") & ": "
                legLeg = fp.Legs(n)
                sICAO = legLeg.Dest_ICAO

                If sICAO = "" Then
                    sErr = sErr & s & "Destination airport missing"
                    fp.Valid = False
                Else
                    ' A result of "*" means the code was not recognised; any other result holds
                    ' the airport that ExtractAPDes reduces to the code used from here on.
                    sOurAP = ValidateAirport(sICAO, False, True, sAPPath)

                    If sOurAP = "*" Then
                        sErr = sErr & s & """" & sICAO & """ not a valid ICAO code"

                        'Separate invalid ICAOs from missing ones
                        If GetListIndexByICAO_AP(sICAO) = -1 Then
                            fp.Valid = False
                        End If

                    Else
                        sOurAP = ExtractAPDes(sOurAP)
                        legLeg.Dest_ICAO = sOurAP
                        If Not listAPs Is Nothing Then MakeUniqueList(listAPs, sOurAP)
                        s0 = GetAirportDataByICAO(sOurAP)
                        ' A non-empty element 8 is taken as the airport existing in FSX; otherwise
                        ' element 4 chooses which "missing" message is reported.
                        bAPExists = (s0(8) <> "")

                        If bAPExists Then
                            If sOurAP <> sICAO Then
                                If bAPMsg Then
                                    sErr = sErr & s & _
                                           "FS9 airport """ & sICAO & _
                                           """ replaced with """ & sOurAP & """"
                                End If
                            End If

                        Else
                            If bAPMsg Then
                                If s0(4) <> "" Then
                                    sErr = sErr & s & _
                                           "Airport """ & sICAO & _
                                           """ not available in FSX"
                                Else
                                    sErr = sErr & s & _
                                           "Airport """ & sICAO & _
                                           """ not in AirportList.dat"
                                End If
                            End If
                            ' The original FS9 code is recorded, not the looked-up one.
                            If listMissingAPs Is Nothing = False Then MakeUniqueList(listMissingAPs, sICAO)
                        End If
                    End If
                End If
            Next

            sMsg = sMsg & sErr
            Return (sErr = "")
        Else
            Return True
        End If
    End Function

#End Region

#Region "Filenames"

    ''' <summary>
    ''' Each output is filled only if its argument is not Nothing on entry, so callers pass Nothing
    ''' for parts they do not need. With the type requested, "C:\A\Flightplans_x.txt" gives
    ''' directory "C:\A", name "Flightplans_x" and type "txt". Without it, the name keeps its
    ''' extension ("Flightplans_x.txt"), which CheckSaveFileName and SaveFiles rely on.
    ''' </summary>
    Friend Sub ParseFilePath(ByRef sPath As String, _
                             ByRef sDirectory As String, _
                             ByRef sFileName As String, _
                             ByRef sFileType As String)

        Dim m As Integer
        Dim s As String

        m = sPath.LastIndexOf("\")
        If Not sDirectory Is Nothing Then
            If m >= 0 Then
                sDirectory = sPath.Substring(0, m)
            Else
                sDirectory = ""
            End If
        End If

        ' With no backslash, m is -1, so the whole trimmed path is the file part.
        s = (sPath & " ").Substring(m + 1).Trim

        If Not sFileType Is Nothing Then
            m = s.LastIndexOf(".")
            ' If there is no dot, the name and type outputs are left unchanged.
            If m >= 0 Then
                sFileType = (s & " ").Substring(m + 1).Trim
                If Not sFileName Is Nothing Then
                    sFileName = s.Substring(0, m)
                End If
            End If
        Else
            sFileType = ""
            If Not sFileName Is Nothing Then
                sFileName = s
            End If
        End If

    End Sub

    ''' <summary>
    ''' The leading backslash shifts every index by one, so the substring starts just past the
    ''' original last backslash. "C:\A\b.txt" becomes "\C:\A\b.txt" with its last "\" at 5, and
    ''' Substring(5) gives "b.txt". A path with no backslash finds index 0 and returns whole.
    ''' </summary>
    Friend Function GetLastElement(ByRef sPath As String) As String
        Return sPath.Substring(("\" & sPath).LastIndexOf("\"))
    End Function

    ''' <summary>
    ''' Returns the part of the file name after a case-insensitive prefix, plus the extension if
    ''' bFileType. "C:\A\Flightplans_Test.txt" with "FlightPlans" gives "_Test.txt". It returns ""
    ''' when the prefix is empty or does not match, and SaveFiles then leaves the companion paths
    ''' empty.
    ''' </summary>
    Friend Function UniquePartOfFilename(ByRef sPath As String, _
                                         ByVal sStartsWith As String, _
                                         ByVal bFileType As Boolean) As String

        Dim n As Integer
        Dim sFn As String = ""
        Dim sFt As String = ""

        If sStartsWith <> "" Then

            sFn = GetLastElement(sPath)
            n = sFn.LastIndexOf(".")

            If n >= 0 Then
                If bFileType Then sFt = sFn.Substring(n)
                sFn = sFn.Substring(0, n)
            End If

            If sFn.ToUpper.StartsWith(sStartsWith.ToUpper) Then
                Return sFn.Substring(sStartsWith.Length) & sFt
            Else
                Return ""
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Replaces the text from the last dot onward: "C:\A\x.txt" gives "C:\A\x.bak". A path with no
    ''' dot just gets ".bak" added.
    ''' </summary>
    Friend Function BackupFilePath(ByRef sPath As String) As String
        Dim n As Integer = sPath.LastIndexOf(".")

        If n >= 0 Then
            Return (sPath & " ").Substring(0, n).Trim & ".bak"
        End If

        Return sPath & ".bak"

    End Function

    ''' <summary>
    ''' The callback may return the chosen name to accept it, "" to cancel, or a different name. A
    ''' different name is put back in the dialog, which is shown again. Cancelling the dialog or the
    ''' callback returns "". With bUpdate, the accepted file's directory is written back into
    ''' sInitialDirectory.
    ''' </summary>
    Friend Function GetFileForSave(ByRef sInitialDirectory As String, _
                         ByVal bUpdate As Boolean, _
                         ByVal sInitialFile As String, _
                         ByVal sFilter As String, _
                         ByVal bOverwrite As Boolean, _
                         ByRef callForCheck As CheckFileName) As String

        Dim s1 As String
        Dim s2 As String

        With New SaveFileDialog
            .InitialDirectory = sInitialDirectory
            .OverwritePrompt = bOverwrite
            .RestoreDirectory = True
            If sInitialFile <> "" Then
                .FileName = sInitialFile
            Else
                ' With no initial file, the keyword suggests a name, for example "Flightplans_".
                .FileName = sFilter & "_"
            End If
            ' The keyword is compared in upper case; an unknown keyword leaves the dialog's Filter
            ' unset.
            sFilter = sFilter.ToUpper
            If sFilter = "AIRPORTS" Then .Filter = FILTER_AIRPORTS
            If sFilter = "AIRPORTLISTS" Then .Filter = FILTER_AIRPORTLISTS
            If sFilter = "AIRCRAFT" Then .Filter = FILTER_AIRCRAFT
            If sFilter = "FLIGHTPLANS" Then .Filter = FILTER_FLIGHTPLANS
            If sFilter = "TRAFFIC" Then .Filter = FILTER_TRAFFIC

            s2 = ""
            Do While .ShowDialog() = Windows.Forms.DialogResult.OK
                If Not callForCheck Is Nothing Then
                    s1 = callForCheck(.FileName) 'Call procedure to validate filename selected
                Else
                    s1 = .FileName
                End If
                If s1 = .FileName Then
                    s2 = s1
                    If bUpdate Then Call ParseFilePath(s2, sInitialDirectory, Nothing, Nothing)
                    Exit Do
                ElseIf s1 = "" Then
                    Exit Do
                Else
                    .FileName = s1
                End If
            Loop

            .Dispose()

            Return s2

        End With

    End Function

#End Region

#Region "CreateSubset"

    ''' <summary>
    ''' With fInc True, only plans that visit a selected airport are kept; with fInc False, those
    ''' plans are removed. The airport and (optionally) aircraft lists are then cut to match.
    ''' </summary>
    Private Sub CreateSubset(ByVal fInc As Boolean)

        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        Dim s As String
        Dim n As Integer
        Dim fp As New FPListItem
        Dim bDeleteAC As Boolean
        Dim bDeleteCOMMENTS As Boolean
        Dim listACDelete As New List(Of String)
        Dim listAPPreserve As New List(Of String)
        Dim listACPreserve As New List(Of Integer)

        bDeleteAC = (MsgBox("Delete unused aircraft as well?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
        ' Answering No to saving comments sets the flag that removes every entry without an
        ' aircraft.
        bDeleteCOMMENTS = (MsgBox("Save comments?", MsgBoxStyle.YesNo) = MsgBoxResult.No)

        ' Selected ICAOs fill both lists: the first is searched for each leg's destination, and
        ' the second starts the set of airports to keep.
        With lbAP
            For n = 0 To .Items.Count - 1
                If .GetSelected(n) Then
                    MakeUniqueList(listACDelete, GetListItemByIndex_AP(n).ICAO)
                    MakeUniqueList(listAPPreserve, GetListItemByIndex_AP(n).ICAO)
                End If
            Next
        End With

        NewProgressBar_1(lbFP.Items.Count, "Removing  flight plans from Flight Plan List", "FP file subset")

        ' Walking backward keeps the indexes of unvisited items valid after RemoveAt.
        For n = lbFP.Items.Count - 1 To 0 Step -1
            Application.DoEvents()
            If bAbort Then Exit Sub
            IncProgressBar_1(1)
            fp = CType(lbFP.Items(n), FPListItem)
            i = fp.Legs.Count - 1
            If fp.ACRefNo > 0 Then
                ' If no leg matches, the loop leaves j = i + 1: with 3 legs, i = 2 and j ends at
                ' 3, so "j > i" means the plan visits no selected airport.
                For j = 0 To i
                    If listACDelete.BinarySearch(fp.Legs(j).Dest_ICAO & " ") >= 0 Then Exit For
                Next j
                If (fInc And j > i) Or (Not fInc And j <= i) Then
                    lbFP.Items.RemoveAt(n)
                Else
                    ' Surviving plans record their aircraft and destinations so those are not
                    ' deleted below.
                    CheckACandAPSave(fp, listACPreserve, listAPPreserve)
                End If
            ElseIf bDeleteCOMMENTS Then
                lbFP.Items.RemoveAt(n)
            End If
        Next

        ListChanged_FP(1) 'So don't update Last_FP yet
        sCurrentFPFile = ""

        ' Aircraft are pruned only if the user asked and at least one plan with an aircraft was
        ' kept.
        If bDeleteAC AndAlso listACPreserve.Count > 0 Then
            UpdateProgressBar_1(-1, "Deleting unused aircraft")
            DeleteListItemByList_AC(listACPreserve, True)
            sCurrentACFile = ""
            ListChanged_AC(1) 'So don't update Last_AC yet
        End If

        UpdateProgressBar_1(-1, "Deleting unused airports")
        ' In include mode, an airport goes unless it is selected or used by a kept plan; in
        ' exclude mode, exactly the selected airports go. The loop runs backward because items are
        ' deleted.
        For n = lbAP.Items.Count - 1 To 0 Step -1
            s = GetListItemByIndex_AP(n).ICAO
            m = listAPPreserve.BinarySearch(s & " ")
            If (fInc And m < 0) Or (Not fInc And lbAP.GetSelected(n)) Then
                DeleteListItemByICAO_AP(s)
            End If
        Next

        lbAP.SelectedIndex = -1

        CloseProgressBar_1("FP file subset")

    End Sub

    ''' <summary>
    ''' Either list may be Nothing to skip it; destinations are stored in upper case, and entries
    ''' without an aircraft add nothing.
    ''' </summary>
    Private Sub CheckACandAPSave(ByRef fp As FPListItem, _
                                 ByRef listAC As List(Of Integer), _
                                 ByRef listAP As List(Of String))
        Dim n As Integer

        If fp.ACRefNo > 0 Then 'Valid fp
            If Not listAC Is Nothing Then MakeUniqueList(listAC, fp.ACRefNo)
            If Not listAP Is Nothing Then
                For n = 0 To fp.Legs.Count - 1
                    MakeUniqueList(listAP, fp.Legs(n).Dest_ICAO.ToUpper)
                Next
            End If
        End If

    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' Used as the GetFileForSave callback: returning sFile unchanged accepts it, "" cancels, and a
    ''' new name reopens the dialog with it. Answering Yes to "C:\A\mine.txt" and then Yes to
    ''' prepending returns "C:\A\Flightplans_mine.txt".
    ''' </summary>
    Private Function CheckSaveFileName(ByVal sFile As String) As String

        Dim sFp As String
        Dim sDir As String
        Dim sName As String
        Dim n As Integer
        Dim bNeatName As Boolean

        sFp = ""
        sDir = ""
        sName = ""

        Call ParseFilePath(sFile, sDir, sName, Nothing)

        ' sName still holds its extension here, but only the prefix is tested.
        bNeatName = sName.ToUpper.StartsWith("FLIGHTPLANS")

        If Not bNeatName Then
            n = MsgBox("Companion aircraft and airport files cannot be saved under this name" & _
                       ".  Do you wish to save just the flight plan file?", _
                       MsgBoxStyle.YesNo)
            bNeatName = (n = MsgBoxResult.Yes)
            If Not bNeatName Then
                n = MsgBox("Prepend entered file name with ""Flightplans_""?", MsgBoxStyle.YesNoCancel)
                bNeatName = (n <> MsgBoxResult.No)
                If n = MsgBoxResult.Yes Then
                    sFile = sDir & "\" & "Flightplans_" & sName
                ElseIf n = MsgBoxResult.Cancel Then
                    sFile = ""
                End If
            End If
        End If

        Return sFile

    End Function
    ''' <summary>
    ''' An empty sFPPath makes the user choose one. When listFP is Nothing, plans are written to a
    ''' file; otherwise they are added to listFP. A non-empty sCompile ("FS9" or another target)
    ''' switches to compile checks and skips backups and the title update. Returns False on cancel,
    ''' abort, refused errors or a write failure.
    ''' </summary>
    Public Function SaveFiles(ByVal sFPPath As String, _
                              ByRef listFP As List(Of FPListItem), _
                              ByRef listAP As List(Of APListItem), _
                              ByRef listAC As List(Of ACListItem), _
                              ByVal sCompile As String, _
                              ByVal nDayChg As Integer, _
                              ByVal bShowErrMsgs As Boolean) As Boolean

        Dim n As Integer
        Dim s1 As String
        Dim s2 As String
        Dim sText As String
        Dim sAcPath As String
        Dim sApPath As String
        Dim sApPathBak As String
        Dim sFileType As String
        Dim sFileName As String
        Dim sDir As String
        Dim bSaveOK As Boolean
        Dim bOK As Boolean
        Dim apItem As APListItem
        Dim bInvalidFPs As Boolean

        Dim sw As StreamWriter = Nothing
        Dim fpItem As FPListItem

        Dim listAP1 As New List(Of String)
        Dim listAP2 As New List(Of String)
        Dim listAC1 As New List(Of Integer)

        ' bSaveOK briefly means "no path was given" and is reset to True further down.
        bSaveOK = (sFPPath = "")
        If bSaveOK Then sFPPath = GetFileForSave(sLastFPDir, True, _
                                                 sCurrentFPFile, _
                                                 "Flightplans", True, _
                                                 AddressOf CheckSaveFileName)

        'sLastFPDir has been updated inside calls unless cancel
        'with nothing selected

        If sFPPath = "" Then Return False

        sApPath = ""
        sAcPath = ""
        s1 = ""
        s2 = ""
        sApPathBak = ""
        sDir = ""
        sFileName = ""

        bSaveOK = True

        Call ParseFilePath(sFPPath, sDir, sFileName, Nothing)

        ' Holds the backup path of the flight plan file, for example "Flightplans_Test.bak", used
        ' to restore it on failure.
        sApPathBak = BackupFilePath(sFPPath)

        sFileType = UniquePartOfFilename(sFPPath, "FlightPlans", True)

        ' Without a "FlightPlans" prefix, no companion paths are made and only the plan file is
        ' saved.
        If sFileType <> "" Then
            sAcPath = sDir & "\" & "Aircraft" & sFileType
            sApPath = sDir & "\" & "Airports" & sFileType
        End If

        Try

            ' The old file is backed up only for a plain save. Writing goes to Work\Temp.txt so
            ' the target is replaced only after the error prompt.
            If listFP Is Nothing = True Then
                If My.Computer.FileSystem.FileExists(sFPPath) Then
                    If sCompile = "" Then
                        My.Computer.FileSystem.CopyFile(sFPPath, sApPathBak, True)
                    End If
                End If
                sw = My.Computer.FileSystem.OpenTextFileWriter( _
                     Application.StartupPath & "\" & "Work" & "\" & "Temp.txt", _
                     False, Encoding.ASCII)
            End If

            n = lbFP.Items.Count - 1

            NewProgressBar_1(n, "Saving flight plans", "FP file save")

            ' The header line is written only for a plain save, not for a compile.
            If sCompile = "" Then sw.WriteLine("//FSXDAYS=FALSE")

            bInvalidFPs = False

            For m As Integer = 0 To n

                Application.DoEvents()
                IncProgressBar_1(1)

                If bAbort Then
                    Return False
                End If

                fpItem = CType(lbFP.Items(m), FPListItem)
                ' Valid is reset so a failure from an earlier check does not carry over;
                ' ValidateFP decides it again.
                fpItem.Valid = True

                If fpItem.ACRefNo > 0 Then
                    Call CheckACandAPSave(fpItem, listAC1, listAP1)
                    If nDayChg <> 0 Then
                        Call ChangeDayCode(fpItem, nDayChg)
                    End If
                    s1 = ""
                    ' Any text left in s1 counts as an error report for plan m + 1; a plan left
                    ' not Valid also marks the list as containing invalid plans.
                    Call ValidateFP(fpItem, s1, sCompile, _
                                    Nothing, Nothing, "*", False)
                    If s1 <> "" Then
                        s2 = s2 & MsgNewLine(m + 1) & s1
                        If Not fpItem.Valid Then bInvalidFPs = True
                    End If
                End If

                If listFP Is Nothing = True Then
                    sw.WriteLine(ListItemToFileLine_FP(fpItem, True))
                Else
                    listFP.Add(fpItem)
                End If
            Next

            CloseProgressBar_1("FP file save")

            If s2 <> "" Then
                Call OutputLongMsg(s2, "The Flight Plan List contains the following errors:")
                ' Invalid plans block a compile outright; other errors, or any error on a plain
                ' save, only ask whether to continue.
                If bInvalidFPs And sCompile <> "" Then
                    MsgBox("These flight plans contain errors that prevent it from being compiled")
                    bSaveOK = False
                Else
                    If sCompile <> "" Then
                        sText = "compile anyway?  (Some errors may result in unusual AI or ATC behaviour.)"
                    Else
                        sText = "save anyway"
                    End If
                    n = MsgBox("Do you wish to " & sText, MsgBoxStyle.YesNo)
                    If n = MsgBoxResult.No Then bSaveOK = False
                End If
            End If

            If listFP Is Nothing = True Then
                sw.Close()
                ' The work file replaces the target only when the save was confirmed, and it is
                ' deleted either way.
                If bSaveOK Then My.Computer.FileSystem.CopyFile( _
                   Application.StartupPath & _
                   "\" & "Work" & "\" & "Temp.txt", _
                   sFPPath, True)
                My.Computer.FileSystem.DeleteFile( _
                   Application.StartupPath & _
                   "\" & "Work" & "\" & "Temp.txt")
            End If

        Catch ex As Exception
            ' On a plain save, the backup taken above is copied back over the plan file.
            MsgBox("Could not complete writing of flight plan file." & vbCrLf & _
                   ex.Message)
            If sCompile = "" Then
                If My.Computer.FileSystem.FileExists(sApPathBak) Then
                    My.Computer.FileSystem.CopyFile(sApPathBak, sFPPath, True)
                End If
            End If
            Return False
        Finally
            If sw Is Nothing = False Then
                sw.Close()
                CloseProgressBar_1("FP file save")
            End If
        End Try

        ' If the user refused, the companion files are left untouched.
        If bSaveOK = False Then Return False

        bOK = SaveAircraftFile(sAcPath, listAC, listAC1, sCompile)

        If bOK = True Then

            NewProgressBar_1(listAP1.Count, "Saving airport file", "FP file save")

            ' Compiling needs a known position for every used airport; one without it stops the
            ' save. Used airports whose flag for the target sim is at most one character and not
            ' "*" are gathered for the warning below.
            If sCompile <> "" Then
                For m As Integer = 0 To listAP1.Count - 1

                    apItem = GetListItemByICAO_AP(listAP1(m))

                    If apItem Is Nothing = False Then

                        If apItem.PositionKnown = False Then
                            MsgBox("Airport """ & apItem.ICAO & """ is not in " & _
                                   """AirportList.dat"" and no other positional information" & _
                                   " is available.  Unable to compile")
                            listAP2.Clear()
                            bSaveOK = False
                            Exit For
                        Else
                            If sCompile = "FS9" Then
                                s1 = apItem.Flag_FS9
                            Else
                                s1 = apItem.Flag_FSX
                            End If

                            If s1.Length <= 1 Then
                                If s1 <> "*" Then
                                    MakeUniqueList(listAP2, apItem.ICAO)
                                End If
                            End If
                        End If
                    End If
                Next

            End If

            ' Airports are limited to those used by plans. A failure counts only when a companion
            ' airport path exists.
            If Not SaveAirportFile(sApPath, _
                                 listAP, listAP1, _
                                 Not (sCompile = "" OrElse bCompileRaw = True)) AndAlso _
               sApPath <> "" Then bSaveOK = False

            CloseProgressBar_1("FP file save")

            If mnuAirports_IDNonStockAPs.Checked AndAlso _
               bCompileAgain = False AndAlso listAP2.Count > 0 Then
                MsgBox("The following airports: " & UniqueListMsg(listAP2, False) & _
                       " may not exist in " & sCompile & _
                       " or may require scenery add-on(s) to be installed.")
            End If

        Else
            ' After an aircraft save failure on a plain save, the new plan file is removed and the
            ' backup is renamed back. RenameFile takes a bare name, and sFileName still holds the
            ' original extension.
            If My.Computer.FileSystem.FileExists(sApPathBak) Then
                If sCompile = "" Then
                    If My.Computer.FileSystem.FileExists(sFPPath) Then
                        My.Computer.FileSystem.DeleteFile(sFPPath)
                    End If
                    My.Computer.FileSystem.RenameFile(sApPathBak, sFileName)
                End If
            End If
            MsgBox("Original files restored.")
            Return False
        End If

        If sCompile = "" Then SetTitleBar(sFPPath, False)

        ListChanged_FP(-1)
        bNewACList = False

        ' The Last_ copies are saved only after a fully confirmed save.
        If bSaveOK Then
            SaveLast_FP()
            SaveLast_AP()
            SaveLast_AC()
        End If

        Return bSaveOK

    End Function

    ''' <summary>
    ''' With listAP Nothing, airports are written to sAPPath; otherwise they are added to listAP and
    ''' no file is written. A listIncludeAPs of Nothing includes every airport in lbAP. Write errors
    ''' are reported and return False.
    ''' </summary>
    Public Function SaveAirportFile(ByRef sAPPath As String, _
                                     ByRef listAP As List(Of APListItem), _
                                     ByRef listIncludeAPs As List(Of String), _
                                     ByVal bDummy As Boolean) As Boolean

        Dim apItem As APListItem
        Dim sw As StreamWriter = Nothing

        Try

            If listAP Is Nothing = True And sAPPath Is Nothing = False Then
                sw = My.Computer.FileSystem.OpenTextFileWriter(sAPPath, False, Encoding.ASCII)
                If bDummy Then sw.WriteLine(DUMMY_AP_FILEITEM)
            End If

            For Each apItem In lbAP.Items
                If listIncludeAPs Is Nothing OrElse _
                   listIncludeAPs.BinarySearch(apItem.ICAO & " ") >= 0 Then
                    If listAP Is Nothing Then
                        If Not sw Is Nothing Then
                            sw.WriteLine(ListItemToFileLine_AP(apItem))
                        End If
                    Else
                        listAP.Add(apItem)
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            MsgBox("Could not write airport file." & vbCrLf & ex.Message)
            Return False
        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

    End Function

#End Region

End Class
End Namespace
