Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used as a FindString prefix, so the first time zone entry whose text begins with this marker
    ''' becomes the default.
    ''' </summary>
    Const UTC_STRING As String = "[UTC]"
    Public Const AIFP_THIS_VERSION As String = "1.6.00"
    ' 1.6.00   May 18, 2012   Handles single and double bank headings, and true and magnetic headings (plus combinations)

    Private Const AIFP_TITLE As String = "AI Flight Planner - Version 1.6.00"  ' current version

    ''' <summary>
    ''' Upper bound of an AirportList entry split on "|" once the IATA field is present, i.e. 11
    ''' fields with the IATA code at index 10.
    ''' </summary>
    Public Const APLIST_IATA As Integer = 10
    Public Const TEMPLATE_AIRCRAFT As String = "Aircraft"
    Public Const TEMPLATE_FLIGHTPLANS As String = "Flightplans"
    Public Const TEMPLATE_TRAFFIC As String = "Traffic"

    '    Global Variables

    '   List variables

    '   Local variables

    Friend WithEvents lbAP As System.Windows.Forms.ListBox
    Friend WithEvents cbAC As System.Windows.Forms.ComboBox

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Inits object, binds data, does AIFP.ini file tasks &
        ' set form default values

        Dim iWidth As Integer
        Dim g As Graphics

        Dim listIni As New List(Of String)
        Dim listTimeZones As New List(Of String)
        Dim sTemp() As String
        Dim sLastVersionRun As String

        Me.Text = AIFP_TITLE
        ' confirm all reqd files are present
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList_Base.dat") Then
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\Timezone_Base.dat") Then GoTo MissingFiles
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\Timezones.txt") Then GoTo MissingFiles
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\ICAO-IATA.dat") Then GoTo MissingFiles
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\FS9Del_AIFP.txt") Then GoTo MissingFiles
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\FS9Chg_AIFP.txt") Then GoTo MissingFiles
            If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AI Flight Planner.htm") Then GoTo FilesOK
        End If
MissingFiles:
        MsgBox("One or more of the folowing files:" _
            & vbNewLine & vbTab & "AI Flight Planner.htm" _
            & vbNewLine & vbTab & "AirportList_Base.dat" _
            & vbNewLine & vbTab & "FS9Chg_AIFP.txt" _
            & vbNewLine & vbTab & "FS9Del_AIFP.txt" _
            & vbNewLine & vbTab & "ICAO-IATA.dat" _
            & vbNewLine & vbTab & "Timezone_Base.dat" _
            & vbNewLine & vbTab & "Timezones.txt" _
            & vbNewLine & "are missing.  AI Flight Planner cannot run without them.")
        Me.Close()
        Exit Sub
FilesOK:
        ' create data files if they don't exist
        If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath & "\" & "Work") Then _
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\" & "Work")
        ' The working copies are made from the _Base files only when absent, so user edits to
        ' AirportList.dat and Timezone.dat survive restarts.
        If Not My.Computer.FileSystem.FileExists(Application.StartupPath _
            & "\" & "AirportList.dat") Then _
            My.Computer.FileSystem.CopyFile(Application.StartupPath _
            & "\" & "AirportList_Base.dat", Application.StartupPath _
            & "\" & "AirportList.dat")
        If Not My.Computer.FileSystem.FileExists(Application.StartupPath _
            & "\" & "Timezone.dat") Then _
            My.Computer.FileSystem.CopyFile(Application.StartupPath _
            & "\" & "Timezone_Base.dat", Application.StartupPath _
            & "\" & "Timezone.dat")

        ' confirm presence or create reqd folders
        If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath _
            & "\" & "FlightPlans") Then _
                My.Computer.FileSystem.CreateDirectory(Application.StartupPath _
                & "\" & "FlightPlans")
        If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath _
            & "\" & "TrafficFiles") Then _
                My.Computer.FileSystem.CreateDirectory(Application.StartupPath _
                & "\" & "TrafficFiles")

        '   Fznd the optimum width for the time zone combo box, based on largest
        '   possible text string.  Note that System.Math.Round is used in conversion 
        '   operations to enforce normal rounding
        '   procedures.
        If ReadTextFile_List(Application.StartupPath & "\" & "Timezones.txt", listTimeZones) Then
            g = Me.CreateGraphics()
            For Each sIn As String In listTimeZones
                sTemp = Split(sIn, ",")
                ' Each TimeZones.txt line is "hours,name" and the offset is stored in minutes. For
                ' example "-3.5, Newfoundland" gives -210. A line without a comma raises an index
                ' error.
                cbTimeZone.Items.Add(New TimeZone(CInt(Val(sTemp(0)) * 60), sTemp(1).Trim))
                iWidth = CInt(g.MeasureString(sTemp(1).Trim, cbTimeZone.Font).Width)
                ' The drop-down width only ever grows, so it ends up fitting the longest name
                ' measured in the combo's font.
                If iWidth > cbTimeZone.DropDownWidth Then _
                    cbTimeZone.DropDownWidth = iWidth
            Next
            g.Dispose()
        End If

        sLastVersionRun = AIFP_THIS_VERSION

        ' initiate data for time zone list, airport list and environment
        If ReadTextFile_List(Application.StartupPath & "\" & "AIFP.ini", listIni) Then

            '   get last applicable time zone and set combo box to it
            If GetIniVar("Time Zone", listIni) <> "" Then
                ' iWidth is reused here as a combo index. FindString is a case-insensitive prefix
                ' match and returns -1 when nothing matches, so the saved text only needs to start
                ' the item's ToString text.
                iWidth = cbTimeZone.FindString(GetIniVar("Time Zone", listIni))
                If iWidth = -1 Then iWidth = cbTimeZone.FindString(UTC_STRING)
            Else
                iWidth = cbTimeZone.FindString(UTC_STRING)
            End If

            If iWidth <> -1 Then cbTimeZone.SelectedIndex = iWidth

            ' get last major version run
            sLastVersionRun = GetIniVar("Last Version Run", listIni)

            '   get various init data
            sLastFPDir = GetIniVar("Last FP Dir", listIni)
            sCurrentFPFile = GetIniVar("Last FP File", listIni)
            sCurrentFPFile_TitleBar = GetIniVar("Last FP File - TitleBar", listIni)
            sLastFileLoaded = GetIniVar("Last File Loaded", listIni)
            sLastACDir = GetIniVar("Last AC Dir", listIni)
            sLastAIFolder = GetIniVar("Last AI Folder", listIni)
            sLastTfcFileDir = GetIniVar("Last Traffic Dir", listIni)
            sBaseFolder_FS9 = GetIniVar("FS9 Base Folder", listIni)
            sBaseFolder_FSX = GetIniVar("FSX Base Folder", listIni)

            chkLocalTime.Checked = (GetIniVar("Use Local Time", listIni) = "True")
            rbSumTime.Checked = (GetIniVar("Use Summer Time", listIni) = "True")
            rbStdTime.Checked = Not rbSumTime.Checked
            chkConsolidate.Checked = (GetIniVar("Consolidate Weekly FPs", listIni) = "True")
            AirportEditor.sLastAirportEdit_FSVer = GetIniVar("Last Airport Edit FS Version", listIni)

            ' Only the checkbox is set here; the value saved at close comes from bUseIATA.
            chkUseIATA.Checked = (GetIniVar("Use IATA Codes", listIni) = "True")

            chkTarget_FS9.Checked = GetIniVar("Target-FS9", listIni) = "True"
            chkTarget_FSX.Checked = GetIniVar("Target-FSX", listIni) = "True"
            bDefaultToFSX = GetIniVar("Default to FSX", listIni) = "True"
            bReloadOnStartup = GetIniVar("Reload on Startup", listIni) = "True"
            ' The setting is stored inverted as "No Backups". Backups are on only when the stored
            ' text is exactly "False", so a missing key turns them off.
            bBackupFiles = GetIniVar("No Backups", listIni) = "False"
            bSuppressWarnings = (GetIniVar("Suppress Warnings", listIni) = "True")
            bIDNonStockAPs = GetIniVar("Identify Non-Stock APs", listIni) = "True"
            bAccessAllDrives = GetIniVar("Access All Drives", listIni) = "True"
            bNoAutoUpdates = (GetIniVar("No Automatic Updates", listIni) = "True")
            CompileDialog.sLastCompile_FSVer = GetIniVar("Last Compile FS Version", listIni)
            CompileDialog.sLastCompile_Dir = GetIniVar("Last Compile To Folder", listIni)
        Else
            '   If ini file not found, default the time zone to UTC
            iWidth = cbTimeZone.FindString(UTC_STRING)
            If iWidth <> -1 Then cbTimeZone.SelectedIndex = iWidth
        End If

        '   Automatically engage AIFP auto update unless specifically directed not to
        If Not bNoAutoUpdates Then AutoUpdate.Start()

        '   Check version and update files if necessary
        If Val(sLastVersionRun) <= 1.39F Then
            If MsgBox("Your current ""AirportList.dat"" file is not compatible with this version" _
                    & " of AI Flight Planner or requires updating to take advantage of the latest data." _
                    & "  ""AirportList.dat"" will now be updated to add IATA codes and additional FS9-only" _
                    & " airport replacements.  Any airports you may have added will be preserved.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok _
                    AndAlso Add_IATA_to_AirportList() Then
                ' reset version number and save
                sLastVersionRun = AIFP_THIS_VERSION
                ' SaveIniFile writes the current version, which stops this prompt from reappearing
                ' on the next start.
                SaveIniFile() ' save new version code
            Else
                Me.Close()
                Exit Sub
            End If
        End If

        '   fill AP and FP listboxes and define various parallel lists
        If Not GetAirportList() Then Me.Close() : Exit Sub
        MakeAPIndicesLists()

        '   Get timezone offsets
        ReadTextFile_List(Application.StartupPath & "\" & "Timezone.dat", listUTCOffsets)
        '   And sort to enable fast lookup
        listUTCOffsets.Sort(New AsciiCompare)

        rbRefNo.Checked = True
        ListChanged_AC(-1)
        ListChanged_FP(-1)
        ListChanged_LG(-1)

        '   Try to get FS9 base folder from registry if not already retrieved
        sPath_FS9 = GetRegItem("9.0", "EXE Path", True)      '  get FS9.exe path w/o exe
        If sPath_FS9 = "" Then sPath_FS9 = sBaseFolder_FS9
        If sPath_FS9 <> "" AndAlso My.Computer.FileSystem.FileExists(sPath_FS9 & "\FS9.exe") Then
            '   confirm FS9 presence and set Ver-FS9 checkbox if found
            chkVer_FS9.Checked = True
        Else
            ' A folder without the executable is cleared. SaveIniFile writes sPath_FS9, so that
            ' folder is not remembered next session.
            sPath_FS9 = ""
        End If

        '   Try to get FSX base folder from registry if not already retrieved
        sPath_FSX = GetRegItem("10.0", "SetupPath", True) ' bring in FSx base folder w/o trailing "\"
        If sPath_FSX = "" Then sPath_FSX = sBaseFolder_FSX
        If sPath_FSX <> "" AndAlso My.Computer.FileSystem.FileExists(sPath_FSX & "\FSX.exe") Then
            '   confirm existence of FSX.exe in folder
            chkVer_FSX.Checked = True
        Else
            ' Same as FS9: SaveIniFile writes sPath_FSX, so a folder failing the FSX.exe check is
            ' dropped from the ini.
            sPath_FSX = ""
        End If

        '   create timer to start after all startup load is
        '   complete
        AddHandler tmrStartUp.Tick, AddressOf StartByTimer
        ' The 100 ms delay lets Load return and the form appear before ReloadLastFile runs.
        tmrStartUp.Interval = 100
        tmrStartUp.Start()

        bStartUp = False
    End Sub

    Private Sub StartByTimer(ByVal sender As Object, ByVal e As EventArgs)
        ' Stopping first makes the handler run once only.
        tmrStartUp.Stop()
        Me.Focus()

        If bReloadOnStartup Then ReloadLastFile()
    End Sub

    ''' <summary>
    ''' listIni lines are expected in "name=value" form.
    ''' </summary>
    Private Function GetIniVar(ByVal sVar As String, ByRef listIni As List(Of String)) As String
        ' retrieve the value of a variable in a List() of variable=value strings.
        ' Note that the leading and trailing spaces are trimmed if present.
        Dim i As Integer

        For i = 0 To listIni.Count - 1
            ' The key must be followed directly by "=" and is matched case-insensitively. The
            ' first matching line wins, and an absent key yields "".
            If listIni(i).StartsWith(sVar & "=", StringComparison.InvariantCultureIgnoreCase) Then
                ' Everything after the first "=" is returned, trimmed. For example "Last FP Dir=
                ' C:\FP " gives "C:\FP", and "Time Zone=" gives "".
                Return (listIni(i) & " ").Substring(listIni(i).IndexOf("=") + 1).Trim
            End If
        Next i
        Return ""
    End Function

    ''' <summary>
    ''' Returns True when the file was written or was already expanded. Each entry needs at least 10
    ''' "|" fields, since field 9 is read as the ICAO code.
    ''' </summary>
    Private Function Add_IATA_to_AirportList() As Boolean
        '   Expand each AirportList.dat entry (not in stock FS) with IATA code - and prepare new
        '   entries to replace stock FS entries.
        '   PREREQS:  "FS9Chg_AIFP.txt" MUST be in the application folder ("FS9Chg_AIFP.txt is a VERY
        '   complex file).  If you modify this file, note the coding for special values
        Dim sTemp() As String
        Dim listIATAEntries As List(Of String)
        Dim listIATAChangesReplacements As List(Of String)
        Dim bSuccess As Boolean
        Dim iPosis As Integer

        Dim iAPx As Integer = 0
        Dim sICAO As String

        listIATAEntries = New List(Of String)
        listIATAChangesReplacements = New List(Of String)
        bSuccess = False

        ' fill IATA list
        If GetAirportList() Then
            If ReadTextFile_List(Application.StartupPath & "\" & "ICAO-IATA.dat", listIATAEntries) Then
                If ReadTextFile_List(Application.StartupPath & "\" & "FS9Chg_AIFP.txt", listIATAChangesReplacements) Then
                    '   Quit if code indicates the update has already been done
                    sTemp = Split(listAirportList(0), "|")
                    ' Only the first entry is checked. An upper bound of APLIST_IATA (11 fields)
                    ' there is taken to mean that the whole file was already expanded.
                    If sTemp.GetUpperBound(0) = APLIST_IATA Then
                        '   Quit if code indicates the update has already been done
                        MsgBox("AirportList.dat has already been updated.  Perhaps there was" _
                         & " an error encountered immediately after the earlier update process." _
                         & "  If you are unable to display IATA codes, it will be necessary for you" _
                         & " to regenerate it using the Airports / Regenerate AirportList.dat" _
                         & " menu item.")
                        bSuccess = True
                    Else
                        '   Expand each airportlist.dat entry not in stock FS
                        For iAPx = 0 To listAirportList.Count - 1
                            '   extract ICAO from listAirportList.dat
                            sTemp = Split(listAirportList(iAPx), "|")
                            ' The trailing comma makes the later StartsWith test match the whole
                            ' code only, so a 4-letter code cannot match a longer code that begins
                            ' with the same letters.
                            sICAO = sTemp(9) & ","

                            '   get IATA code from list, if it exists, and append to listAirportList.dat
                            '   Verify empty tenth field
                            If sTemp.GetUpperBound(0) < APLIST_IATA Then
                                ' Appending "|" to field 9 and then the IATA code makes Join
                                ' produce an 11th field. For example "...|EGLL" becomes
                                ' "...|EGLL|LHR". If no code is found, the entry ends with an
                                ' empty field, "...|EGLL|".
                                sTemp(9) &= "|"
                                ' BinarySearch returns the bitwise complement of the insertion
                                ' point when the key is absent, and -x-1 undoes that. The key ends
                                ' in a comma, so it sorts just before a line like "ICAO,IATA" for
                                ' the same code, and iPosis lands on that line. ICAO-IATA.dat must
                                ' already be sorted in AsciiCompare order or the search result is
                                ' meaningless.
                                iPosis = -listIATAEntries.BinarySearch(sICAO, New AsciiCompare) - 1
                                If iPosis < listIATAEntries.Count Then
                                    If listIATAEntries(iPosis).StartsWith(sICAO, StringComparison.InvariantCultureIgnoreCase) Then
                                        '   note that this element must be trimmed to strip leading space
                                        sTemp(9) &= (listIATAEntries(iPosis) & " ").Substring(listIATAEntries(iPosis).IndexOf(",") + 1).Trim
                                    End If
                                End If
                            End If

                            '   get fields needed to replace stock FS entry
                            iPosis = -listIATAChangesReplacements.BinarySearch(sICAO, New AsciiCompare) - 1
                            If iPosis < listIATAChangesReplacements.Count Then
                                If listIATAChangesReplacements(iPosis).StartsWith _
                                        (sICAO, StringComparison.InvariantCultureIgnoreCase) Then
                                    sTemp(7) = (listIATAChangesReplacements(iPosis) & " ").Substring _
                                        (listIATAChangesReplacements(iPosis).IndexOf(",") + 1).Trim
                                End If
                            End If
                            '   update listAirportList.dat entry
                            listAirportList(iAPx) = Join(sTemp, "|")
                        Next iAPx

                        '   update list
                        If WriteTextFile_List(Application.StartupPath _
                            & "\" & "AirportList.dat", listAirportList) Then
                            MsgBox("""AirportList.dat"" has been updated.  The previous version has been" _
                               & " labelled "".bak"". ")
                            bSuccess = True
                        End If
                    End If
                End If
            End If
        End If
        If Not bSuccess Then MsgBox("Unable to update AirportList.dat")
        Return bSuccess
    End Function

    ''' <summary>
    ''' Rewrites the whole ini file from current state, so any key left out here is lost on the next
    ''' load.
    ''' </summary>
    Private Sub SaveIniFile()
        ' write ini file to disk.
        ' If var is too long to fit on a line, utilize " & _" at break point.
        Dim listIni As New List(Of String)
        Dim sTimeZone As String

        If cbTimeZone.SelectedIndex <> -1 Then
            ' The saved text is the item's ToString, which FindString must be able to match on the
            ' next load. An empty value makes the next load fall back to UTC.
            sTimeZone = cbTimeZone.SelectedItem.ToString
        Else
            sTimeZone = ""
        End If

        listIni.Add("Time Zone=" & sTimeZone)

        listIni.Add("Default to FSX=" & CStr(bDefaultToFSX))
        listIni.Add("Reload on Startup=" & CStr(bReloadOnStartup))
        ' Inverted to match the "No Backups" key read at load time. CStr of a Boolean writes
        ' "True" or "False", which is what the load-time comparisons expect.
        listIni.Add("No Backups=" & CStr(Not bBackupFiles))
        listIni.Add("Suppress Warnings=" & CStr(bSuppressWarnings))
        listIni.Add("Identify Non-Stock APs=" & CStr(bIDNonStockAPs))
        listIni.Add("Access All Drives=" & CStr(bAccessAllDrives))
        listIni.Add("No Automatic Updates=" & CStr(bNoAutoUpdates))

        '   FS9 and FSX base folders
        listIni.Add("FS9 Base Folder=" & sPath_FS9)
        listIni.Add("FSX Base Folder=" & sPath_FSX)

        '   current working information
        listIni.Add("Last AC Dir=" & sLastACDir)
        listIni.Add("Last AI Folder=" & sLastAIFolder)
        listIni.Add("Last Airport Edit FS Version=" & AirportEditor.sLastAirportEdit_FSVer)
        listIni.Add("Last File Loaded=" & sLastFileLoaded)
        listIni.Add("Last FP Dir=" & sLastFPDir)
        listIni.Add("Last FP File=" & sCurrentFPFile)
        listIni.Add("Last FP File - TitleBar=" & sCurrentFPFile_TitleBar)
        listIni.Add("Last Traffic Dir=" & sLastTfcFileDir)
        ' The current version is stored rather than sLastVersionRun, so any successful save marks
        ' the files as current.
        listIni.Add("Last Version Run=" & AIFP_THIS_VERSION)  ' Note: this saves the current version only

        '   form values
        listIni.Add("Target-FS9=" & CStr(chkTarget_FS9.Checked))
        listIni.Add("Target-FSX=" & CStr(chkTarget_FSX.Checked))
        listIni.Add("Use Local Time=" & CStr(chkLocalTime.Checked))
        listIni.Add("Use Summer Time=" & CStr(rbSumTime.Checked))
        listIni.Add("Consolidate Weekly FPs=" & CStr(chkConsolidate.Checked))
        ' The persisted IATA setting comes from bUseIATA, not from chkUseIATA directly.
        listIni.Add("Use IATA Codes=" & CStr(bUseIATA))
        listIni.Add("Last Compile FS Version=" & CompileDialog.sLastCompile_FSVer)
        listIni.Add("Last Compile To Folder=" & CompileDialog.sLastCompile_Dir)

        ' write the file to disk
        WriteTextFile_List(Application.StartupPath _
            & "\AIFP.ini", listIni)
    End Sub

    ''' <summary>
    ''' Runs on every close, so the ini always reflects the last session's settings and folders. A
    ''' start that stopped before the end of Load leaves the ini as it was.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '   Save new variables and close any progress bars
        If Not bStartUp Then SaveIniFile()
        ProgressBar.CloseProgressBars()
    End Sub

    ''' <summary>
    ''' Returns "" when nothing is found. An empty sItem returns "FOUND" as soon as the key exists.
    ''' </summary>
    Friend Function GetRegItem(ByVal sKey As String, ByVal sItem As String, _
               ByVal fStrip As Boolean) As String
        '   Get the registry path for receiving for either FSX or FS9 depending upon
        '   the value of sKey.  Since the exact location varies, the registry is searched
        '   in by checking the HKEY_LOCAL_MACHINE, HKEY_CURRENT_USER and
        '   HKEY_Users keys.  If a key is found, the value for sItem is returned.
        '   If sItem = "", then "FOUND" is returned upon finding the key
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim sTempKey As String
        Dim sTempVal As String
        Dim sWow As String = ""

        sTempVal = ""
        '   loop until key is found - first in normal location, then in wow6432Node path
        Do
            '   define key - standard 32-bitapplications have keys at
            '   HKLM\Software\Microsoft\Games\Flight Simulator\x.y, where x.y is the
            '   flight sim version number (ie: 10.0)
            '   In 64-bit W7, Wow6432Node is inserted into the path after "Software"
            sTempKey = "Software\" & sWow _
                & "Microsoft\Microsoft Games\flight simulator\" & sKey

            ' Try the local machine and the current user and then just plain user
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(sTempKey)

            ' See if we've got something
            If regKey Is Nothing Then
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(sTempKey)
            End If

            ' See if we've got something yet
            If regKey Is Nothing Then
                regKey = My.Computer.Registry.Users.OpenSubKey(sTempKey)
            End If
            ' If we've got a value, execute with that
            If Not regKey Is Nothing Then
                '   If requested, get value of sItem and strip trailing "\"
                If sItem <> "" Then
                    ' GetValue gives Nothing for an absent value. VB treats Nothing as equal to ""
                    ' in the exit test, and it is converted to "" before returning.
                    sTempVal = CStr(regKey.GetValue(sItem))
                    If Not sTempVal Is Nothing Then
                        If fStrip Then
                            ' Only one trailing backslash is removed.
                            If sTempVal.EndsWith("\") Then sTempVal = sTempVal.Substring(0, sTempVal.Length - 1)
                        End If
                    End If
                Else
                    '   if just requesting key test, return "found" if regKey is not empty
                    sTempVal = "FOUND"
                End If

                ' Tidy up
                regKey.Close()
            End If

            If sTempVal <> "" Or sWow <> "" Then Exit Do
            sWow = "Wow6432Node\"
        Loop

        If sTempVal Is Nothing Then sTempVal = ""
        Return sTempVal
    End Function

    Private Sub ReloadLastFile()
        ' reload the last file loaded
        If sLastFileLoaded <> "" Then GetDataFromFile(sLastFileLoaded, False, "", "Reloading and validating last file", True)
    End Sub

    ''' <summary>
    ''' Returns True only when no observations were collected and no abort occurred. An empty path
    ''' after the optional dialog returns False.
    ''' </summary>
    Public Function GetDataFromFile(ByVal sPath As String, ByVal bAppend As Boolean,
                        ByVal sTemplate As String, ByVal sInform As String, ByVal bReload As Boolean) As Boolean
        '   This is the GUI-level front-end to filetype and file verification tests and data loading.
        '   It receives a full path name and determines if the named file is a file of the type given
        '   by sTemplate ("Aircraft" for .cfg files, "Flightplans" for .txt files and "Traffic" for
        '   traffic .bgl files).
        '       If the path name does not pass these tests, then the pname is discarded and, if
        '   sTemplate is not "", the file open dialog is presented under the control of the given
        '   template.  If sTemplate is "", then the user name is accepted.
        '       If the disired file is not passed as a parameter and the FO returns an empty string
        '   the process is aborted and false is returned.
        '       For traffic files, the function extracts the desired .bgl data, parses it, appends as
        '   needed it to the appropriate AI folder aircraft.cfg, and then, if directed, asks if
        '   the user wants to decompile the .bgl file to a .txt format flight plan text file.
        '       For .cfg or .txt text files:
        '   -   .cfg files are simply loaded and verified; if any child .txt file is not present
        '       or fails verification,the user is instructed to delete the child airport reference
        '       from the .cfg file, and the process is aborted by returning false.  If the .cfg
        '       passes verification, the programs looks for companion text files, named
        '       "Airports[__.txt]" and "Flightplans[__.txt],(where __.txt is the unique part
        '       of the .cfg filename.  The routine verifies the presence of the companion files and
        '       that they are specifically associated with the selected configuration file.  Then
        '       the airport file is loaded and verified, followed by the flight plan file.
        '   -   If any of the text files fail verification, the reason(s) are listed in detail
        '       in a consolidated error message, debugging then occurs and, then or if no
        '       companion file was found, looks for a companion airport text file to add to the
        '       list of missing APs.
        '   -   During this process, a progress bar shows the progress during load/verification.
        '       The filter for the program is set to the group controlled by the value of sTemplate.
        '   -   If both aircraft and either flightplan or traffic files are present, then the
        '       missing aircraft message and (optionally) missing airport message are displayed
        '       and missing airports may be added to the AirportList.dat file from those listed.
        '   -   A special error condition occurs when reading traffic .bgl files, due to the wide
        '       variety of AC file versions that may be encountered.  It is impossible to programmatically
        '       determine if a .bgl is corrupt; in such cases, one must simply attempt to load the
        '       data, be prepared to catch any errors during the attempt, and realize that the .bgl
        '       might actually be corrupt or in an unrecognized version format.
        Dim sTitle As String
        Dim bSuccess As Boolean
        Dim bAcIsMissing As Boolean
        Dim iTot As Long
        Dim iPosis As Integer            ' index into lbAP
        Dim listMissingACIdx As New List(Of Integer)    ' holds indices of missing ACs after AC list updated
        Dim listMissingAPs As New List(Of String)       ' holds list of unallocated airports found in Traffic bgl file
        Dim listTfcACIdx As New List(Of Integer)        ' holds list of tfcAC indices that match lbAC indices
        Dim listTrafficAPs As New List(Of String)       ' holds traffic airport list from Traffic bgl file

        Dim sACPath As String
        Dim sAPPath As String
        Dim sDir As String          ' holds the path, exclusive of the filename
        Dim sCurr As String     ' holds the path to the requested file and the file found
        Dim sACFile As String       ' holds the filename part of the path
        Dim sFPFile As String       ' holds the unique part of the "Flightplans" file name
        Dim sTfcFile As String
        Dim sTemp As String
        Dim errmsg As String        ' holds the accumulated observations/errors


        '   If required, set filter for the openfile dialog and presemt it for user to select a file
        '       Set file type for the file to open dialog
        If sTemplate <> "" Then
            ' The traffic template needs to be processed on ALL .bgl files since any .bgl file
            ' might be a traffic file.  This is why no default directory is input below
            If sTemplate.Equals(TEMPLATE_TRAFFIC, StringComparison.InvariantCultureIgnoreCase) Then
                sTemp = "bgl"
            Else
                sTemp = "txt"
            End If
            ' Traffic templates filter on .bgl and all others on .txt. An empty result from the
            ' dialog makes the whole load return False.
            sPath = GetFileToOpen(sPath, True, sTemplate, sTemp, "Select Flight Plan Text File")
        End If

        '   Read form level variables and initialize local ones
        errmsg = ""
        bSuccess = True
        sCurr = sPath   ' copy sPath to work variable
        sACPath = ""
        sAPPath = ""
        sTfcFile = ""
        ' Every path through this function reaches the matching EndUpdate calls below. A Return
        ' added before them would leave both lists frozen.
        lbAP.BeginUpdate()     ' disable update of list to speed up FP list display
        lbFP.BeginUpdate()     ' disable update of list to speed up FP list display

        '   If a valid filespec has been offered, Reset the FP, AP and AC lists as needed
        If sPath <> "" Then
            '   clear existing lists only if sTemplate is not "Aircraft"
            '   if AC is present, the AC file will be loaded which will override
            '   the effect of the !bAppend "clear" emplaced below
            bAcIsMissing = (sTemplate = TEMPLATE_AIRCRAFT)  ' set true if "Aircraft" template
            If Not bAppend Then
                If Not bAcIsMissing Then
                    lbFP.Items.Clear()
                    lbFP.Update()
                    ClearBaseData()      ' clear the FP data list
                    lbAP.Items.Clear()   ' clear the airport list
                End If
                ' Without bAppend, the aircraft list is cleared for every template, including
                ' Aircraft.
                cbAC.Items.Clear()       ' clear the aircraft list
                sCurrentACFile = ""      ' remove current AC config file name
            End If

            '       reset local variables
            sDir = ""
            sACFile = ""
            errmsg = ""

            '   If no folder is selected or an invalid file type is selected when using a file open dialog,
            '       or the traffic file is not valid, the file type will be
            '       incorrect and the file will automatically be rejected.  Note that the user will
            '       receive an error message and be invited to select another file when an incorrect
            '       file type is read (done by GetFileType).  Note that if a template is used, then
            '       the valid extension for that template is enforced within GetFileToOpen.
            If GetFileType(sPath).Equals("bgl", StringComparison.InvariantCultureIgnoreCase) Then
                sTfcFile = sPath
                '    Verify traffic file, read in airport and aircraft data, validate all data. and
                '   then decompile if sTemplate is not specified or is AI Traffic File
                bSuccess = GetTrafficFile(sTfcFile, bAppend, listTfcACIdx, listTrafficAPs, _
                    errmsg, sInform)

                ParseFilePath(sPath, sDir, sACFile) ' extract FP dir for use during session
                sLastTfcFileDir = sDir
            Else
                '   reset local variables
                sDir = ""
                sACFile = ""
                ParseFilePath(sPath, sDir, sACFile) ' extract FP dir for use during session

                '   Parse and search for an existing "Aircraft" config file name in the same folder
                '   and with the same ai_fp2_xx file numbers as the .txt file earlier selected.
                '   If one is not found, one will be created at the same folder and with the same numbers
                '   as the flight plan.
                sFPFile = UniquePartOfFilename(sPath, TEMPLATE_FLIGHTPLANS, True)
                ' The selected file itself is loaded as the aircraft file. Clearing sCurr means no
                ' flight plan is loaded in this case.
                If bAcIsMissing Then

                    '   end here if AC config file is not present since AC config file name
                    '   no file name is provided
                    '   set AC file name to given name
                    '   Set FP name bSuccess to true since either missing or
                    '   present AC config will pass validation
                    sACPath = sPath
                    sCurr = ""

                ElseIf sFPFile <> "" Then
                    '   If a file ending in "Flightplans.txt" is found,
                    '   assume that there are related Aircraft.cfg and Airports.txt
                    '   files in the same folder.  Set the names of one or both
                    '   files depending upon whether the template specified limits the
                    '   filetype to only one of these filetypes.
                    sACPath = sDir & "\" & TEMPLATE_AIRCRAFT & sFPFile
                    sAPPath = sDir & "\Airports" & sFPFile

                End If

                '   Check whether or not each file type exists and solicit an action
                '   to clarify desired result if the path is incorrect
                If Not My.Computer.FileSystem.FileExists(sACPath) Then
                    sACPath = ""    '   invalid AC file path
                    If bAcIsMissing Then
                        MsgBox("Aircraft file not found")
                    ElseIf bReload OrElse MsgBox("Companion aircraft file not found." _
                        & " Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        '   Then act depending upon answer
                        sAPPath = ""    '   invalid AP file path
                        sCurr = ""  '   Abort since the FP is not valid without an AP
                    End If
                End If

                '   check for airport file if not required and file is found in the previous step
                If sAPPath <> "" Then
                    If Not My.Computer.FileSystem.FileExists(sAPPath) Then
                        sAPPath = ""
                        ' As with the aircraft file, a reload aborts on a missing airport file
                        ' without asking.
                        If bReload OrElse MsgBox("Companion airport file not found." & _
                            " Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            '   Then act depending upon answer
                            sACPath = ""
                            sCurr = ""  '   Abort since the FP is not valid without an AP
                        End If
                    End If
                End If

                '   abort if the FP file is missing from the folder
                If sCurr <> "" Then
                    If Not My.Computer.FileSystem.FileExists(sCurr) Then
                        MsgBox("Flight plan file not found.")
                        sCurr = ""
                        sACPath = ""
                        sAPPath = ""
                    End If
                End If

                '   perform validation check
                If sACPath & sAPPath & sCurr <> "" Then

                    '   initialize progress bar
                    iTot = 0
                    ' The progress bar total is the combined size in bytes of the files about to
                    ' be read.
                    If sACPath <> "" Then iTot = iTot + My.Computer.FileSystem.GetFileInfo(sACPath).Length
                    If sAPPath <> "" Then iTot = iTot + My.Computer.FileSystem.GetFileInfo(sAPPath).Length
                    If sCurr <> "" Then iTot = iTot + My.Computer.FileSystem.GetFileInfo(sCurr).Length
                    If sInform = "" Then
                        sTemp = "Loading and Validating file(s)"
                    Else
                        sTemp = sInform
                    End If

                    ProgressBar.NewProgressBar_1(iTot, sTemp, "FP file load")

                    '   if an AC is present, load and verify AC config file
                    If sACPath <> "" Then
                        GetAircraftFile(sACPath, bAppend)
                    End If

                    '   continue if AC config file was present or there is a valid AP file
                    If sAPPath <> "" And Not bAbort Then
                        If errmsg <> "" Then errmsg = errmsg & vbNewLine
                        GetAirportFile(sAPPath, bAppend)
                    End If

                    '   verify flight plan if it is present AND
                    '       (1) the AC and/or AP file(s) verified, or
                    '       (2) the only selected file (result of filters for FP txt file only)
                    '       (3) not a weekly FP
                    If sCurr > "" And Not bAbort Then
                        GetFlightPlanFile(sCurr, bAppend, _
                            listTfcACIdx, listTrafficAPs, errmsg)
                    End If
                    sLastFPDir = sDir
                Else
                    bSuccess = False    ' no files remain to process
                End If

            End If

            ListChanged_FP(-1)    ' refresh the lists

            If cbAC.Items.Count > 0 Then
                ' The current aircraft file is recorded only when aircraft were actually loaded.
                sCurrentACFile = sACPath    ' this makes the 1st option in CB_AC list active
                RefreshList_AC(-1)
                ListChanged_AC(-1)
            End If

            ' When a traffic or flight plan load (not an append) reported airports, lbAP is pruned
            ' to only those airports; an append keeps the airports that the earlier plans use.
            If Not bAcIsMissing And listTrafficAPs.Count > 0 And Not bAppend Then
                '   remove any surplus APs from lbAP
                '   If there is a traffic file, and the reference object argument is
                '   empty, the goal is to delete any APs that do not occur in
                '   that object
                listTrafficAPs.Sort(New AsciiCompare)
                ' Walking backwards keeps the indices of unvisited items valid while items are
                ' deleted.
                For iPosis = lbAP.Items.Count - 1 To 0 Step -1
                    '   if item is not in target name must be deleted
                    If listTrafficAPs.BinarySearch(GetListItemByIndex_AP(iPosis).ICAO, New AsciiCompare) < 0 Then
                        DeleteListItemByIndex_AP(iPosis)
                    End If
                Next iPosis

                '   refresh the AP list display
                RefreshList_AP()
            End If

            '   get any missing aircraft
            ProgressBar.UpdateProgressBars_1(listTfcACIdx.Count + listTrafficAPs.Count, -1, _
                "Looking for missing aircraft and airports")

            '   Pass a null argument to listMissingACIdx if there is no AC in memory
            If cbAC.Items.Count = 0 Then listMissingACIdx = Nothing

            '   find any missing ACs and APs
            ListMissingACsAndAPs(listTfcACIdx, listTrafficAPs, _
                listMissingACIdx, listMissingAPs)
        Else
            bSuccess = False
        End If

        lbAP.EndUpdate()
        lbFP.EndUpdate()
        ProgressBar.CloseProgressBar_1()

        '   Output results if no abort, and state result of verification operations
        '   If either file fails, issue abort and return false
        '   if at least one of the files selected passes the verification process,
        '       add missing ACs to the message
        '       present files reliable for upload
        If Not bAbort Then
            '   add line skip to errmsg if related to traffic file load operation
            If errmsg <> "" Then errmsg = errmsg & vbNewLine & vbNewLine _
                & "The leg reference numbers in this message refer to the the" _
                & " text or traffic file, shown along the right-hand edge of" _
                & " the leg editor list box."

            '   output the message and save newly found APs and/or planes
            If errmsg <> "" Then
                sTitle = "The file """ & sCurrentFPFile_TitleBar _
                    & """ contains the following observations/errors:"
                OutputLongMsg(errmsg, sTitle, "File Validation Report", _
                    listMissingACIdx, listMissingAPs, "")
            End If
            ' Any observation at all makes the result False, even when the files did load.
            bSuccess = bSuccess AndAlso (errmsg = "")
            ' Adding airports is offered only when an airport file or traffic file took part in
            ' this load.
            If listMissingAPs.Count > 0 AndAlso sAPPath & sTfcFile <> "" Then
                If MsgBox("Do you want to add the missing airports to AirportList.dat" _
                    & " based on available information?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    OpenAirportEditor(listMissingAPs)
                End If
            End If
        Else
            bSuccess = False
        End If
        Return (bSuccess)
    End Function
End Class
End Namespace
