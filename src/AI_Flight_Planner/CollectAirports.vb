' Builds the AirportList.dat airport table for FS9 and FSX, then saves it. The stock data comes
' either from a shipped base list or from each simulator's scenery BGL files, and previously saved
' user updates and optional add-on scenery folders are added to it. btnCollect_Click fills one
' pipe-delimited list per simulator in base layout (ICAO first) and sorts it, then merges updates
' and add-ons into it by binary search. MakeAirportList then walks the two ICAO-sorted lists in
' step and emits one AirportList row per airport, with a flag column for each simulator. Every
' stage reads or sets the shared bError and FlightPlanner.bAbort flags, and later stages run only
' while both are False.
Namespace AI_Flight_Planner
''' <summary>
''' Collection is driven by this form's event handlers, and the finished rows stay in lbAirportList
''' until btnSave_Click writes them out.
''' </summary>
Public Class CollectAirports

    Public myCaller As AI_Flight_Planner.FlightPlanner
    ''' <summary>
    ''' Comma-separated add-on parent folders. It is reset before the folder dialog opens and read
    ''' back after it closes, and GetAddonAirports later splits it on commas.
    ''' </summary>
    Public sAddons As String = ""

    'AirportList.dat
    Const APLIST_ICAO = 9
    ''' <summary>
    ''' Field positions within a pipe-delimited AirportList.dat row. Country is field 0, ICAO is
    ''' field 9, and fields 7 and 8 are the FS9 and FSX flags; GetUpdatedAirports reads
    ''' AirportList-Updates.dat using the same positions.
    ''' </summary>
    Const APLIST_IATA = 10
    Const APLIST_NAME = 3
    Const APLIST_CITY = 2
    Const APLIST_REGION = 1
    Const APLIST_COUNTRY = 0
    Const APLIST_LAT = 4
    Const APLIST_LON = 5
    Const APLIST_ELEV = 6
    Const APLIST_FLAG_9 = 7
    Const APLIST_FLAG_X = 8
    Const APLIST_SIZE = 11

    'Base data
    Const BASE_ICAO = 0
    ''' <summary>
    ''' Field positions in the internal base layout used by the collection lists. Because ICAO is
    ''' field 0, a plain string sort orders the rows by ICAO, which SaveAirports and MakeAirportList
    ''' depend on. BASE_FLAG holds "*" for stock rows and "+" for rows added from add-ons or
    ''' updates.
    ''' </summary>
    Const BASE_NAME = 4
    Const BASE_CITY = 3
    Const BASE_REGION = 2
    Const BASE_COUNTRY = 1
    Const BASE_LAT = 5
    Const BASE_LON = 6
    Const BASE_ALT = 7
    Const BASE_FLAG = 8
    Const BASE_SIZE = 9

    ''' <summary>
    ''' Backslash-delimited names of FS9 stock scenery folders. Callers test membership with IndexOf
    ''' on the upper-cased folder name, which is a substring search.
    ''' </summary>
    Const FS9_SCENERY_FOLDERS = "\AFRI\ASIA\AUST\EURE\EURW\NAMC\NAME\NAMW\OCEN\SAME\"
    Dim frmChooseAddonFolders As ChooseAddonFolders
    ''' <summary>
    ''' Add-on folder selections for each simulator, kept across collections so the user can choose
    ''' to reuse them.
    ''' </summary>
    Dim sAddons_FS9 As String = ""
    Dim sAddons_FSX As String = ""
    Dim bglAnalyze As New Process()
    ''' <summary>
    ''' Count of stock rows added in the current stage, shown in tbCount; it is reset for each
    ''' simulator and again for the final merge.
    ''' </summary>
    Dim nAirportCount As Integer
    ''' <summary>
    ''' Collected rows in base layout, one list per simulator, kept sorted by ICAO once the stock
    ''' stage ends.
    ''' </summary>
    Dim listAirportData_FS9 As New List(Of String)
    Dim listAirportData_FSX As New List(Of String)
    Dim sProgressMsg As String
    ''' <summary>
    ''' Set by any stage that fails; btnCollect_Click runs no later stage once it is True.
    ''' </summary>
    Dim bError As Boolean = False

    Private Declare Ansi Function GetInputState Lib "user32" () As Integer


    ''' <summary>
    ''' Pre-fills each simulator folder from its registry entry, falling back to the saved base
    ''' folder. The folder is validated without messages, so an invalid one just leaves its check
    ''' box cleared.
    ''' </summary>
    Private Sub GetAirports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Get MSFS Base Folders
        tbFolder_FS9.Text = FlightPlanner.GetRegItem("9.0", "EXE Path", True)
        If tbFolder_FS9.Text = "" Then tbFolder_FS9.Text = FlightPlanner.sBaseFolder_FS9
        CheckFSFolder(tbFolder_FS9, chkFS9, FlightPlanner.sBaseFolder_FS9, "FS9", False)

        tbFolder_FSX.Text = FlightPlanner.GetRegItem("10.0", "SetupPath", True)
        If tbFolder_FSX.Text = "" Then tbFolder_FSX.Text = FlightPlanner.sBaseFolder_FSX
        CheckFSFolder(tbFolder_FSX, chkFSX, FlightPlanner.sBaseFolder_FSX, "FSX", False)

        chkUseBase.Checked = True

    End Sub

    ''' <summary>
    ''' Leaves the text box unchanged when the dialog is cancelled or returns an empty path.
    ''' </summary>
    Public Sub ChooseFolder(ByVal tbFolder As TextBox)

        'Folder selection logic
        Dim foldDlg As New FolderBrowserDialog
        If foldDlg.ShowDialog() = DialogResult.OK Then
            Dim sPath As String = foldDlg.SelectedPath
            If sPath <> "" Then tbFolder.Text = sPath
        End If
        foldDlg.Dispose()

    End Sub

    ''' <summary>
    ''' Runs when the text box loses focus as well as on the button, so typed paths are validated
    ''' too; only the button opens the folder browser.
    ''' </summary>
    Private Sub GetFolder_FS9(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFolder_FS9.LostFocus, btnSelect_FS9.Click

        'Are we selecting the base folder search tree?
        If sender Is btnSelect_FS9 Then ChooseFolder(tbFolder_FS9)

        'Verify folder specified
        CheckFSFolder(tbFolder_FS9, chkFS9, FlightPlanner.sBaseFolder_FS9, "FS9", True)

    End Sub

    ''' <summary>
    ''' Same flow as GetFolder_FS9, applied to the FSX controls.
    ''' </summary>
    Private Sub GetFolder_FSX(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFolder_FSX.LostFocus, btnSelect_FSX.Click

        'Are we selecting the base folder search tree?
        If sender Is btnSelect_FSX Then ChooseFolder(tbFolder_FSX)

        'Verify folder specified
        CheckFSFolder(tbFolder_FSX, chkFSX, FlightPlanner.sBaseFolder_FSX, "FSX", True)

    End Sub

    ''' <summary>
    ''' Accepts a folder only if it contains the executable named from sFS (for example "FSX" checks
    ''' for FSX.exe). A valid folder is written back through the ByRef base-folder argument and
    ''' checks chkFS; an invalid one clears the text box and unchecks it. Empty text counts as not
    ''' set and shows no message.
    ''' </summary>
    Private Sub CheckFSFolder(ByVal tbFolder As TextBox, ByVal chkFS As CheckBox, ByRef sBaseFolder As String, ByVal sFS As String, ByVal fErrMsg As Boolean)

        Dim fSet As Boolean = False

        If tbFolder.Text <> "" Then
            If Not My.Computer.FileSystem.FileExists(tbFolder.Text & "\" & sFS & ".exe") Then
                'Invalid Folder
                If fErrMsg Then MsgBox("The selected folder does not contain " & sFS & ".  Please select another folder")
                tbFolder.Text = ""
            Else
                'Get expanded base
                sBaseFolder = tbFolder.Text
                fSet = True
            End If
        End If
        chkFS.Checked = fSet

        'Enable buttons
        EnableButtons()

    End Sub

    ''' <summary>
    ''' Control states: each simulator box needs a folder, Update needs a checked add-on box with a
    ''' stored selection, Collect needs at least one source checked, and Save needs a built list.
    ''' </summary>
    Private Sub EnableButtons()
        chkFS9.Enabled = tbFolder_FS9.Text <> ""
        chkAddons_FS9.Enabled = tbFolder_FS9.Text <> ""
        chkFSX.Enabled = tbFolder_FSX.Text <> ""
        chkAddons_FSX.Enabled = tbFolder_FSX.Text <> ""
        chkUpdate.Enabled = (chkAddons_FS9.Checked AndAlso sAddons_FS9 <> "") Or (chkAddons_FSX.Checked AndAlso sAddons_FSX <> "")
        btnCollect.Enabled = chkFS9.Checked Or chkAddons_FS9.Checked Or chkFSX.Checked Or chkAddons_FSX.Checked
        btnSave.Enabled = lbAirportList.Items.Count > 0
    End Sub

    Private Sub btnCollect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollect.Click

        ' Both flags are reset so that an error or abort in a previous run does not block this
        ' one.
        bError = False
        FlightPlanner.bAbort = False
        lbAirportList.Items.Clear()
        ' The sorted list box orders the joined AirportList rows as text. Since country is field
        ' 0, the saved file ends up ordered by country, then region, city and name.
        lbAirportList.Sorted = True

        Try

            'Create airport data collection for FS9
            tbCount.Text = ""
            listAirportData_FS9.Clear()
            ' nAirportCount counts only stock rows, so it restarts for each simulator.
            nAirportCount = 0
            If chkFS9.Checked Then
                ' Updates are merged only after the stock stage succeeds, because the merge
                ' binary-searches the sorted stock list.
                If GetStockAirports(tbFolder_FS9.Text, listAirportData_FS9, "FS9") Then
                    GetUpdatedAirports(listAirportData_FS9, "FS9")
                End If
            End If
            If Not (bError Or FlightPlanner.bAbort) Then
                ' Add-on rows replace matching stock or update rows (keeping any stored flag), so
                ' add-ons are processed last.
                If chkAddons_FS9.Checked Then GetAddonAirports(sAddons_FS9, listAirportData_FS9, "FS9")
            End If

            If Not (bError Or FlightPlanner.bAbort) Then

                'Create airport data collection for FSX
                tbCount.Text = ""
                listAirportData_FSX.Clear()
                nAirportCount = 0
                If chkFSX.Checked Then
                    If GetStockAirports(tbFolder_FSX.Text, listAirportData_FSX, "FSX") Then
                        GetUpdatedAirports(listAirportData_FSX, "FSX")
                    End If
                End If
                If Not (bError Or FlightPlanner.bAbort) Then
                    If chkAddons_FSX.Checked Then GetAddonAirports(sAddons_FSX, listAirportData_FSX, "FSX")
                End If

                'Create combined airport list from collected data
                If Not (bError Or FlightPlanner.bAbort) Then
                    ' BeginUpdate and EndUpdate suspend redrawing of the list box while the merged
                    ' rows are added.
                    lbAirportList.BeginUpdate()
                    MakeAirportList()
                    lbAirportList.EndUpdate()
                    Beep()
                End If

            End If
            EnableButtons()

        Catch ex As Exception
            MsgBox("Unable to create new airport list." & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills listAirportData with a simulator's stock airports. They come from AirportList_Base.dat
    ''' when chkUseBase is checked; otherwise the BGL files under the base folder's Scenery
    ''' subfolder are scanned. The result reflects the shared flags, so an error from an earlier
    ''' stage also makes it False.
    ''' </summary>
    Private Function GetStockAirports(ByVal sBase As String, ByRef listAirportData As List(Of String), ByVal sVer As String) As Boolean

        'Add stock airports
        Dim sSceneryFolder As String, sFolder As String
        Dim listFolders As New List(Of String)

        If chkUseBase.Checked Then
            GetBaseAirports(listAirportData, sVer)
        Else
            sSceneryFolder = sBase & "\Scenery"
            If Not My.Computer.FileSystem.DirectoryExists(sSceneryFolder) Then

                MsgBox("Cannot find " & sVer & " base \Scenery folder")
                bError = True

            Else
                Try

                    'Identify folders containing stock BGLs
                    FlightPlanner.NewProgressBar_1(23760, "Scanning " & sVer & " stock airports", "Scan")
                    ' Only the immediate subfolders of Scenery are tested, and GetAirportsInFolder
                    ' then searches each chosen folder recursively. FS9 stock folders are the ones
                    ' named in FS9_SCENERY_FOLDERS, FSX stock folders have numeric names, and each
                    ' simulator uses its own file mask. The list is sorted after the loop because
                    ' SaveAirports appends stock rows unsorted.
                    For Each sFolder In My.Computer.FileSystem.GetDirectories(sSceneryFolder)
                        If FlightPlanner.bAbort Then Exit For
                        If sVer = "FS9" Then
                            'FS9: Look for stock folders with BGLs
                            If FS9_SCENERY_FOLDERS.IndexOf(FlightPlanner.GetLastElement(sFolder).ToUpper) >= 0 _
                            Then GetAirportsInFolder(sFolder, listAirportData, "AP*.bgl", False, False, "FS9")
                        Else
                            'FSX: Look for stock folders with BGLs
                            If IsNumeric(FlightPlanner.GetLastElement(sFolder)) _
                            Then GetAirportsInFolder(sFolder, listAirportData, "APX*.bgl", False, False, "FSX")
                        End If
                    Next

                    'Sort data
                    listAirportData.Sort()


                Catch ex As Exception
                    MsgBox("Unable to collect " & sVer & " stock airports." & vbCrLf & ex.Message)
                    bError = True
                Finally
                    ' Runs even when a scan throws, so the progress bar is always closed.
                    FlightPlanner.CloseProgressBar_1("Scan")
                End Try
            End If
        End If

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Reads AirportList_Base.dat, which uses the AirportList layout, and keeps rows whose flag
    ''' column for sVer is not empty. Each kept row is rewritten in base layout with flag "*", and
    ''' the list is sorted afterwards. A missing file shows a message and returns False.
    ''' </summary>
    Private Function GetBaseAirports(ByRef listAirportData As List(Of String), ByVal sVer As String) As Boolean

        ' One array is reused for every row; Join builds a new string, so overwriting the array on
        ' the next iteration does not change rows already added.
        Dim sBase(BASE_SIZE - 1) As String
        Dim aplist(APLIST_SIZE - 1) As String
        Dim file As System.IO.StreamReader = Nothing

        'Read base data
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList_Base.dat") Then

            file = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList_Base.dat")
            Try
            While Not file.EndOfStream

                'Extract aplist/flags from base data
                aplist = Split(file.ReadLine, "|")
                ' Example: with sVer "FSX", a row whose field 8 is empty is skipped even when
                ' field 7 is set.
                If (sVer = "FS9" AndAlso aplist(APLIST_FLAG_9) <> "") Or _
                   (sVer = "FSX" AndAlso aplist(APLIST_FLAG_X) <> "") Then

                    'Save aplist data in base format
                    sBase(BASE_ICAO) = aplist(APLIST_ICAO)
                    sBase(BASE_NAME) = aplist(APLIST_NAME)
                    sBase(BASE_CITY) = aplist(APLIST_CITY)
                    sBase(BASE_REGION) = aplist(APLIST_REGION)
                    sBase(BASE_COUNTRY) = aplist(APLIST_COUNTRY)
                    sBase(BASE_LAT) = aplist(APLIST_LAT)
                    sBase(BASE_LON) = aplist(APLIST_LON)
                    sBase(BASE_ALT) = aplist(APLIST_ELEV)
                    sBase(BASE_FLAG) = "*"

                    listAirportData.Add(Join(sBase, "|"))

                End If
            End While
            Finally
                ' The reader is closed even if indexing a short row throws.
                file.Close()
            End Try

            listAirportData.Sort()

        Else
            MsgBox("File ""AirportList_Base.dat"" not found.")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Re-applies rows from AirportList-Updates.dat that are flagged for sVer. Each row is
    ''' converted to base layout, with positions passed through PosToTToolsFormat, and then merged
    ''' into the already sorted list by SaveAirports in update mode. A missing file is not an error:
    ''' the function just returns the flag state.
    ''' </summary>
    Private Function GetUpdatedAirports(ByRef listAirportData As List(Of String), ByVal sVer As String) As Boolean

        Dim aplist(BASE_SIZE - 1) As String
        Dim file As System.IO.StreamReader = Nothing
        Dim listUpdated As New List(Of String)
        Dim sa As String

        'Re-apply previous updates from AirportList-Updates.dat
        sa = Application.StartupPath & "\AirportList-Updates.dat"
        If My.Computer.FileSystem.FileExists(sa) Then

            listUpdated.Clear()
            Try
                ' Progress is measured in characters read against the file length, so it is
                ' approximate because line breaks are not counted.
                FlightPlanner.NewProgressBar_1(My.Computer.FileSystem.GetFileInfo(sa).Length, "Re-implementing user updates for " & sVer, "Update")
                file = My.Computer.FileSystem.OpenTextFileReader(sa)
                While Not file.EndOfStream
                    ' DoEvents keeps the abort control and the progress bar responsive during the
                    ' read.
                    Application.DoEvents()
                    If FlightPlanner.bAbort Then Exit While
                    Dim sLine As String = file.ReadLine
                    FlightPlanner.IncProgressBar_1(sLine.Length)
                    Dim saf As String() = Split(sLine, "|")

                    'Flag of the simulator version being collected
                    If sVer = "FS9" Then
                        ' Columns 7 and 8 hold the per-simulator flags; an empty flag means the
                        ' update does not apply to this simulator.
                        aplist(BASE_FLAG) = saf(7)
                    Else
                        aplist(BASE_FLAG) = saf(8)
                    End If

                    If aplist(BASE_FLAG) <> "" Then
                        'Add update to list in base format
                        aplist(BASE_ICAO) = saf(9)
                        aplist(BASE_COUNTRY) = saf(0)
                        aplist(BASE_REGION) = saf(1)
                        aplist(BASE_CITY) = saf(2)
                        aplist(BASE_NAME) = saf(3)
                        aplist(BASE_LAT) = FlightPlanner.PosToTToolsFormat(saf(4))
                        aplist(BASE_LON) = FlightPlanner.PosToTToolsFormat(saf(5))
                        aplist(BASE_ALT) = saf(6)
                        ' SaveAirports replaces this row's flag with "+" unless the matching
                        ' stored row already has a flag.
                        listUpdated.Add(Join(aplist, "|"))
                    End If

                End While

                'Consolidate updates with data just collected
                SaveAirports(listUpdated, listAirportData, False, True)

            Catch ex As Exception
                MsgBox("Unable to apply previous user updates for " & sVer & "." & vbCrLf & ex.Message)
                bError = True
            Finally
                ' The reader is still Nothing if opening the file failed, hence the check.
                If Not file Is Nothing Then
                    file.Close()
                    file.Dispose()
                End If
                FlightPlanner.CloseProgressBar_1("Update")
            End Try
        End If

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Expands each comma-separated parent folder in sAddons into the leaf Scenery folders beneath
    ''' it, then scans every *.bgl in those folders as add-on data. When chkUpdate is checked,
    ''' SaveAirports keeps the stored country, region, city and name wherever an add-on row has "-".
    ''' </summary>
    Private Function GetAddonAirports(ByRef sAddons As String, ByRef listAirportData As List(Of String), ByVal sVer As String) As Boolean

        Dim sFolder As String
        Dim saParents() As String
        Dim lFolders As New Collections.ObjectModel.Collection(Of String)

        'Get scenery add-on folders
        saParents = Split(sAddons, ",")

        'Expand selected directory trees
        FlightPlanner.NewProgressBar_1(saParents.GetUpperBound(0) + 1, "Identifying " & sVer & "add-on scenery folders", "Addon")
        Application.DoEvents()
        Try
            ' An empty sAddons splits into a single empty entry, which ExpandDir ignores.
            For Each sFolder In saParents
                ExpandDir(sFolder, lFolders)
                FlightPlanner.IncProgressBar_1(1)
                If FlightPlanner.bAbort Then Exit For
            Next
        Catch ex As Exception
            MsgBox("Unable to identify " & sVer & " add-on airports folders." & vbCrLf & ex.Message)
            bError = True
        End Try

        If Not (bError Or FlightPlanner.bAbort) Then
            'Process add-on airports
            FlightPlanner.NewProgressBar_1(lFolders.Count, "Scanning " & sVer & " add-on airports", "Addon")
            Try
                For Each sFolder In lFolders
                    If FlightPlanner.bAbort Then Exit For
                    GetAirportsInFolder(sFolder, listAirportData, "*.bgl", True, chkUpdate.Checked, sVer)
                    FlightPlanner.IncProgressBar_1(1)
                    If FlightPlanner.bAbort Then Exit For
                Next
            Catch ex As Exception
                MsgBox("Unable to collect " & sVer & " add-on airports." & vbCrLf & ex.Message)
                bError = True
            End Try
        End If

        FlightPlanner.CloseProgressBar_1("Addon")
        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Collects leaf folders named Scenery. A folder that has subfolders is never added itself,
    ''' only searched through its children; a folder without subfolders is added, upper-cased, if
    ''' its last path element is SCENERY. Example: for ...\MyField containing Scenery and Texture,
    ''' neither with subfolders, only ...\MYFIELD\SCENERY is added.
    ''' </summary>
    Private Sub ExpandDir(ByVal sDir As String, ByRef list As Collections.ObjectModel.Collection(Of String))

        'Recursively identify add-on folder trees
        Dim bNeedChildren As Boolean
        Dim sa As String, sub1 As String
        Dim lFolders As Collections.ObjectModel.ReadOnlyCollection(Of String)

        If sDir <> "" Then

            'Find child directories
            lFolders = My.Computer.FileSystem.GetDirectories(sDir)
            ' Upper-cased so the comparisons below against the upper-cased simulator roots ignore
            ' case; any path added to the list is upper-case too.
            sDir = sDir.ToUpper

            'Work here if there are children
            If lFolders.Count > 0 Then
                ' An access-denied folder ends the scan at this level, so any siblings not yet
                ' visited are dropped.
                Try
                    For Each sa In lFolders
                        ' Mask 6 covers the FileAttributes Hidden (2) and System (4) bits, so
                        ' hidden or system folders are skipped.
                        If Not ((My.Computer.FileSystem.GetDirectoryInfo(sa).Attributes And 6) > 0) Then
                            'Need more processing if there are sub-folders
                            sub1 = FlightPlanner.GetLastElement(sa).ToUpper
                            'Ignore stock fsx airports
                            bNeedChildren = (sDir = tbFolder_FSX.Text.ToUpper & "\SCENERY")
                            If bNeedChildren Then
                                bNeedChildren = IsNumeric(sub1)
                            Else
                                'ignore stock fs9
                                bNeedChildren = (sDir = tbFolder_FS9.Text.ToUpper & "\SCENERY")
                                If bNeedChildren Then bNeedChildren = (FS9_SCENERY_FOLDERS.IndexOf(sub1) >= 0)
                            End If
                            'If folder does not have bgl folders, recursive call to search for BGL folders
                            'Clearly not very robust, but it handles the existing situations
                            If Not bNeedChildren Then ExpandDir(sa, list)
                        End If
                    Next
                    ' Returning here means a folder that has children is never added itself.
                    Exit Sub
                Catch ex As UnauthorizedAccessException
                    'just skip folder
                    Exit Sub
                End Try
            End If

            'Add selected folder if it is "Scenery"
            If FlightPlanner.GetLastElement(sDir).ToUpper = "SCENERY" Then
                list.Add(sDir)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Parses one scenery BGL and appends one base-layout row per airport. It checks the header and
    ''' walks the section table. Airport records (position, elevation, code) are decoded from type 3
    ''' sections and the name record from a type 39 section. A row is appended only for an airport
    ''' whose code also appears in that name record. Errors are reported and set bError.
    ''' </summary>
    Private Function GetAirportInfo(ByVal sPath As String, ByRef listAirports As List(Of String), ByVal fAddon As Boolean, ByVal sVer As String) As Boolean

        Dim lFormatOffset As Integer, readByte(56) As Byte
        Dim readAirportSektion(100), readAirportNameSektion(25) As Byte
        Dim recBase(1000), recName(1000) As Byte
        Dim fsAirport As System.IO.FileStream = Nothing
        Dim offset As Integer
        Dim offset1 As Integer
        Dim iOffset As Integer
        Dim nAirportCount As Integer
        Dim nRecords As Integer
        Dim nSections As Integer
        Dim iSektion As Integer
        Dim iRecord As Integer
        Dim iSection As Integer
        Dim bi As Byte
        Dim i As Integer
        Dim r As Integer
        ' listCodes and listIcaoCode are parallel: entry i of both describes the same airport, so
        ' a code found in listCodes locates its partial row.
        Dim listCodes As New List(Of Integer)
        ' The array holds ten fields; the last one stays empty and is carried into the joined
        ' rows.
        Dim airport(APLIST_IATA - 1) As String
        Dim listIcaoCode As New List(Of String)
        Dim ptrCountry As Integer, ptrRegion As Integer, ptrCity As Integer, ptrName As Integer
        Dim nCountries As Integer, nRegions As Integer, nCities As Integer, nNames As Integer
        Dim strCountry As Integer, strRegion As Integer, strCity As Integer, strName As Integer
        Dim recOffset As Integer
        Dim nCode As Integer

        Try
            Dim fi3 As New System.IO.FileInfo(sPath)
            fsAirport = fi3.OpenRead

            fsAirport.Read(readByte, 0, 56)

            ' Files whose first three 16-bit values differ from these constants are skipped
            ' without a message and yield no rows.
            If BitConverter.ToInt16(readByte, 0) = 513 AndAlso _
               BitConverter.ToInt16(readByte, 2) = 6546 AndAlso _
               BitConverter.ToInt16(readByte, 4) = 56 Then

                'Format OK
                nAirportCount = BitConverter.ToUInt32(readByte, 20)
                ' The count at header offset 20 is the number of 20-byte section-table entries
                ' that follow the header, and the whole table is read at once.
                lFormatOffset = nAirportCount * 20
                ' This ReDim and the similar ones below grow a buffer whenever a length exceeds
                ' its current upper bound, so the buffer is never smaller than the read that
                ' follows.
                If lFormatOffset > UBound(readAirportSektion) Then ReDim readAirportSektion(lFormatOffset)
                fsAirport.Read(readAirportSektion, 0, lFormatOffset)
                offset = 0
                ' Clearing the first byte makes the later If recName(0) skip name processing when
                ' no type 39 section was read; a name record that was read is expected to start
                ' with a nonzero byte.
                recName(0) = 0

                For iSektion = 1 To nAirportCount

                    'Look for Airport (3) or Airport Name (39) section
                    If (readAirportSektion(offset) = 3) Or (readAirportSektion(offset) = 39) Then
                        'Retrieve scenery string (liste 16 = stringpoiner position in section header )
                        lFormatOffset = BitConverter.ToUInt32(readAirportSektion, offset + 16)
                        ' Section entry fields used here: byte 0 is the type, +8 the record count,
                        ' and +12 and +16 the file position and size of the subsection table,
                        ' which is read into readAirportNameSektion.
                        If lFormatOffset > UBound(readAirportNameSektion) Then ReDim readAirportNameSektion(lFormatOffset)
                        fsAirport.Position = BitConverter.ToUInt32(readAirportSektion, offset + 12)
                        fsAirport.Read(readAirportNameSektion, 0, lFormatOffset)

                        'liste 12 string length (first 4 byte is ID)
                        lFormatOffset = BitConverter.ToUInt32(readAirportNameSektion, 12)
                        fsAirport.Position = BitConverter.ToUInt32(readAirportNameSektion, 8)
                        offset1 = 0

                        'Record Count
                        nRecords = BitConverter.ToUInt32(readAirportSektion, offset + 8)

                        'Get Base records
                        If (readAirportSektion(offset) = 3) Then
                            ' Each 16-byte subsection entry gives the number of records at +4, the
                            ' file position at +8 and the byte length at +12; the data it points
                            ' to is loaded into recBase.
                            For iRecord = 1 To nRecords

                                'Length of Base Record
                                lFormatOffset = BitConverter.ToUInt32(readAirportNameSektion, offset1 + 12)
                                fsAirport.Position = BitConverter.ToUInt32(readAirportNameSektion, offset1 + 8) 'Position of Base Record
                                If lFormatOffset > UBound(recBase) Then ReDim recBase(lFormatOffset)
                                fsAirport.Read(recBase, 0, lFormatOffset)

                                'Base Section found ?
                                iOffset = 0
                                'Number of BaseSection
                                nSections = BitConverter.ToUInt32(readAirportNameSektion, offset1 + 4)
                                ' Records are walked using the 32-bit size at record offset +2,
                                ' and records of type 3 or 60 are treated as airport records.
                                For iSection = 1 To nSections

                                    If (recBase(iOffset) = 3) Or (recBase(iOffset) = 60) Then

                                        'Yes, only if not Add-on or Add-on with real modification save record
                                        If (Not fAddon) Or recBase(iOffset + 6) > 0 Or recBase(iOffset + 11) > 0 Then

                                            ' The raw 32-bit values at +12 and +16 are scaled into
                                            ' signed degrees (longitude minus 180, latitude from
                                            ' 90 downward). The value at +20 is divided by 1000
                                            ' and suffixed with "M"; for example, a raw 123456
                                            ' gives "123.46M".
                                            airport(BASE_LON) = FormatPos(BitConverter.ToInt32(recBase, iOffset + 12) * 4.470348358154297E-07 - 180, False)
                                            airport(BASE_LAT) = FormatPos(90 - BitConverter.ToInt32(recBase, iOffset + 16) * 3.3527612686157227E-07, True)
                                            airport(BASE_ALT) = Format(BitConverter.ToInt32(recBase, iOffset + 20) / 1000, "#####.00") & "M"

                                            'Extract ICAO code
                                            airport(BASE_ICAO) = ""
                                            ' The 32-bit value at +40 is integer-divided by 32 and
                                            ' then expanded into base-38 digits, least significant
                                            ' first. Each nonzero digit becomes a character by
                                            ' adding 46 (for digits below 12) or 53, and is
                                            ' prepended; zero digits are skipped. Example: r = 500
                                            ' gives digit 6, then digit 13, so the result is
                                            ' Chr(66) & Chr(52). A zero value leaves the airport
                                            ' out.
                                            r = BitConverter.ToUInt32(recBase, iOffset + 40) \ 32
                                            If r Then
                                                listCodes.Add(r)
                                                Do Until r <= 0
                                                    bi = CByte(r Mod 38)
                                                    r \= 38
                                                    If bi > 0 Then
                                                        If bi < 12 Then
                                                            bi += 46
                                                        Else
                                                            bi += 53
                                                        End If
                                                        airport(BASE_ICAO) = Chr(bi) & airport(BASE_ICAO)
                                                    End If
                                                Loop
                                                ' The divided code is kept in listCodes for matching
                                                ' against the name record, and the partial row is
                                                ' stored at the same index.
                                                listIcaoCode.Add(Join(airport, "|"))
                                            End If
                                        End If

                                    End If
                                    ' Advances by the record's own size field, so record types not
                                    ' handled here are stepped over.
                                    iOffset += CInt(BitConverter.ToUInt32(recBase, iOffset + 2))

                                Next

                                'Naechster record
                                offset1 += 16

                            Next iRecord

                            'Get NAME here should only one record but who know
                        ElseIf readAirportSektion(offset) = 39 Then
                            ' Only the first subsection entry of a type 39 section is read, and
                            ' any later type 39 section replaces the name record.
                            lFormatOffset = BitConverter.ToUInt32(readAirportNameSektion, 12)
                            fsAirport.Position = BitConverter.ToUInt32(readAirportNameSektion, 8)
                            If lFormatOffset > UBound(recName) Then ReDim recName(lFormatOffset)
                            fsAirport.Read(recName, 0, lFormatOffset)
                        End If
                    End If

                    'Naechste Airportsektion
                    offset += 20
                Next

                ' Name record layout used below: 16-bit counts at 8, 10, 12 and 14, pointer-table
                ' offsets at 22 to 34, the index entry count at 16 and the index offset at 38.
                ' Each string table begins right after its pointer table of 4-byte entries.
                If recName(0) Then

                    'Process Base/Name data

                    'Pointer tables of the name record
                    ptrCountry = BitConverter.ToUInt32(recName, 22)
                    ptrRegion = BitConverter.ToUInt32(recName, 26)
                    ptrCity = BitConverter.ToUInt32(recName, 30)
                    ptrName = BitConverter.ToUInt32(recName, 34)
                    'Entry counts of the pointer tables
                    nCountries = BitConverter.ToUInt16(recName, 8)
                    nRegions = BitConverter.ToUInt16(recName, 10)
                    nCities = BitConverter.ToUInt16(recName, 12)
                    nNames = BitConverter.ToUInt16(recName, 14)
                    'String tables follow their pointer tables
                    strCountry = ptrCountry + BitConverter.ToUInt16(recName, 8) * 4
                    strRegion = ptrRegion + BitConverter.ToUInt16(recName, 10) * 4
                    strCity = ptrCity + BitConverter.ToUInt16(recName, 12) * 4
                    strName = ptrName + BitConverter.ToUInt16(recName, 14) * 4

                    recOffset = BitConverter.ToUInt32(recName, 38)
                    ' Each 20-byte index entry holds the country index in byte +1, the region
                    ' index in the upper 12 bits of the 16-bit value at +2, the city and name
                    ' indexes at +4 and +6, and at +8 a code divided by 32 like the airport
                    ' record's.
                    For r = 1 To BitConverter.ToUInt16(recName, 16)
                        nCode = BitConverter.ToUInt32(recName, recOffset + 8) \ 32
                        ' Linear search. When no code matches, the For loop leaves i equal to
                        ' listCodes.Count, which the next test treats as not found, so airports
                        ' with no index entry are dropped.
                        For i = 0 To listCodes.Count - 1
                            If listCodes(i) = nCode Then Exit For
                        Next
                        If i < listCodes.Count Then

                            airport = Split(listIcaoCode(i), "|")
                            ' Each string is found by adding the pointer-table entry for its index
                            ' to the start of that string table; the strings are zero-terminated.
                            GetStringFromBytes(airport(BASE_COUNTRY), recName, strCountry + CInt(BitConverter.ToUInt32(recName, ptrCountry + recName(recOffset + 1) * 4)))
                            GetStringFromBytes(airport(BASE_REGION), recName, strRegion + CInt(BitConverter.ToUInt32(recName, ptrRegion + (BitConverter.ToUInt16(recName, recOffset + 2) \ 16) * 4)))
                            GetStringFromBytes(airport(BASE_CITY), recName, strCity + CInt(BitConverter.ToUInt32(recName, ptrCity + BitConverter.ToUInt16(recName, recOffset + 4) * 4)))
                            GetStringFromBytes(airport(BASE_NAME), recName, strName + CInt(BitConverter.ToUInt32(recName, ptrName + BitConverter.ToUInt16(recName, recOffset + 6) * 4)))
                            If airport(BASE_COUNTRY) <> "" Then
                                ' For FS9 only, a leading "St." becomes "Saint" (for example "St.
                                ' Lucia" becomes "Saint Lucia"), and "Netherlands, The" becomes
                                ' "Netherlands".
                                If sVer = "FS9" Then
                                    'Transform "St." to "Saint"
                                    If airport(BASE_COUNTRY).StartsWith("St.") Then airport(BASE_COUNTRY) = "Saint " & (airport(BASE_COUNTRY) & " ").Substring(3).Trim
                                    If airport(BASE_COUNTRY) = "Netherlands, The" Then airport(BASE_COUNTRY) = "Netherlands"
                                End If
                            Else
                                ' Empty strings become "-", the null marker that SaveAirports
                                ' treats as replaceable in update mode.
                                airport(BASE_COUNTRY) = "-"
                            End If
                            If airport(BASE_REGION) = "" Then airport(BASE_REGION) = "-"
                            If airport(BASE_CITY) = "" Then airport(BASE_CITY) = "-"
                            If airport(BASE_NAME) = "" Then airport(BASE_NAME) = "-"
                            listAirports.Add(Join(airport, "|"))

                        End If
                        recOffset += 20
                    Next

                End If

            End If

            fsAirport.Close()
            fsAirport.Dispose()

        Catch ex As Exception
            MsgBox("Unable to extract airport data from """ & sPath & """." & vbCrLf & ex.Message)
            bError = True
        Finally
            If fsAirport IsNot Nothing Then fsAirport.Close()
        End Try

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Turns signed decimal degrees into a direction letter, zero-padded whole degrees, "* " and
    ''' minutes to four decimal places. Example: -73.5 with bLat False gives "W73* 30.0000'", and
    ''' 5.25 with bLat True gives "N05* 15.0000'".
    ''' </summary>
    Private Function FormatPos(ByVal nPos As Double, ByVal bLat As Boolean) As String

        'Format position in FlightPlanner airport list format (DMS)
        Dim sDir As String
        Dim npos1 As Double = Int(nPos)

        'Direction from sign
        If bLat Then
            If nPos < 0 Then sDir = "S" Else sDir = "N"
        Else
            If nPos < 0 Then sDir = "W" Else sDir = "E"
        End If
        nPos = Math.Abs(nPos)
        npos1 = Int(nPos)

        Return sDir & Format(npos1, "#00") & "* " & Format((nPos - npos1) * 60, "00.0000") & "'"

    End Function

    ''' <summary>
    ''' Reads bytes from iChr up to the next zero byte and converts each one with Chr. The array
    ''' must hold a zero byte at or after iChr, or the index runs past the end.
    ''' </summary>
    Private Sub GetStringFromBytes(ByRef sString As String, ByRef aByte As Byte(), ByVal iChr As Integer)

        sString = ""
        While aByte(iChr) <> 0
            sString &= Chr(aByte(iChr))
            iChr += 1
        End While
        sString = sString & ""

    End Sub

    ''' <summary>
    ''' Scans every file matching sWildCards in sFolder and its subfolders, but only files whose
    ''' immediate parent folder is named Scenery. Each file's rows are parsed into a fresh list and
    ''' merged into listAirportData straight away.
    ''' </summary>
    Private Function GetAirportsInFolder(ByVal sFolder As String, ByRef listAirportData As List(Of String), ByVal sWildCards As String, ByVal bAddOn As Boolean, ByVal bUpdate As Boolean, ByVal sVer As String) As Boolean

        Dim listAirports As New List(Of String)
        Dim sFolderCheck As String = ""
        Dim sFile As String

        Try
            'Get Scenery Folders
            For Each sFile In My.Computer.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchAllSubDirectories, sWildCards)
                'Make sure FILE is in SCENERY folder
                FlightPlanner.ParseFilePath(sFile, sFolderCheck, Nothing, Nothing)
                If FlightPlanner.GetLastElement(sFolderCheck).ToUpper = "SCENERY" Then
                    listAirports.Clear()
                    GetAirportInfo(sFile, listAirports, bAddOn, sVer)
                    SaveAirports(listAirports, listAirportData, bAddOn, bUpdate)
                    If FlightPlanner.bAbort Then Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox("Unable to consolidate airport data from """ & sFolder & """." & vbCrLf & ex.Message)
            bError = True
        End Try

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Merges parsed base-layout rows into listAirportData. Stock rows (bAddon and bUpdate both
    ''' False) are appended with flag "*", counted, and left to be sorted later. Add-on and update
    ''' rows are located by binary search and either replace the matching row or are inserted in
    ''' sorted position with flag "+".
    ''' </summary>
    Private Sub SaveAirports(ByRef listAirports As List(Of String), ByRef listAirportData As List(Of String), ByVal bAddon As Boolean, ByVal bUpdate As Boolean)

        Dim saa As String()
        Dim nDex As Integer
        Dim sb As String()
        Dim sa As String, sc As String

        For Each sc In listAirports

            'Add airport to collected data
            saa = Split(sc, "|")

            'Process events while collecting the list
            Application.DoEvents()

            If FlightPlanner.bAbort Then Exit For

            If saa(1) IsNot Nothing AndAlso _
               saa(5) IsNot Nothing Then

                If bAddon Or bUpdate Then

                    'Add Add-on data with or without update data to listAirportData.
                    'To update data:
                    '  First add the updates to list listUpdated.
                    '  Then call SaveAirports(listUpdated, listAirportData, False, True) to consolidate updates.
                    '  - If the row already exists, the Update flag is checked
                    '     == FALSE - Skip updates; just leave saved version in place
                    '     == TRUE - Update the listAirportData record wherever saved data is null ("-")

                    'If match found, update airport list, else save new record
                    saa(8) = "+"
                    ' Searching for the bare ICAO never equals a full row, so BinarySearch returns
                    ' the complement of the insertion point, and this expression recovers it: the
                    ' first row sorting after the ICAO, which is the "ICAO|" row if one exists.
                    ' Example: with rows "EDDF|…" and "EDDM|…", searching "EDDM" returns -2, so
                    ' nDex is 1.
                    nDex = -listAirportData.BinarySearch(saa(0)) - 1
                    If nDex < listAirportData.Count Then
                        'Possible match
                        sa = listAirportData(nDex)
                        ' Checking with the separator stops a longer code such as "EDDMX|…" from
                        ' being taken as a match for "EDDM".
                        If sa.StartsWith(saa(0) & "|") Then
                            'Update existing data with non-null elements from collected data
                            sb = Split(sa, "|")
                            ' In update mode, "-" fields (country, region, city, name) in the
                            ' incoming row take the stored values, so known text is never blanked
                            ' out. In both modes, a flag already stored on the row is kept.
                            If bUpdate Then
                                'Just update nulls in saved data with new items, if any
                                If saa(1) = "-" Then saa(1) = sb(1)
                                If saa(2) = "-" Then saa(2) = sb(2)
                                If saa(3) = "-" Then saa(3) = sb(3)
                                If saa(4) = "-" Then saa(4) = sb(4)
                            End If
                            'If a flag is already saved, keep it
                            If sb(8) <> "" Then saa(8) = sb(8)
                            'Replace old data with revised data
                            listAirportData(nDex) = Join(saa, "|")
                        Else
                            'Add new record in sorted order
                            listAirportData.Insert(nDex, Join(saa, "|"))
                        End If
                    Else
                        'Add new record in sorted order
                        listAirportData.Insert(nDex, Join(saa, "|"))
                    End If

                Else
                    'Add new base data record
                    saa(8) = "*"
                    ' Only this branch advances the progress bar and nAirportCount, so the shown
                    ' count reflects stock rows alone.
                    listAirportData.Add(Join(saa, "|"))
                    'Only if this is new base data, not ADD-ON data nor a UPDATE
                    FlightPlanner.IncProgressBar_1(1)
                    nAirportCount += 1
                End If

                'Update count
                tbCount.Text = nAirportCount

            End If

        Next
    End Sub

    ''' <summary>
    ''' Merges the FS9 and FSX lists, both sorted by ICAO, in a single pass and emits one
    ''' AirportList row per ICAO with each simulator's flag in its own column. The IATA column is
    ''' filled from ICAO-IATA.dat, and for FS9-only airports the FS9 flag column may be replaced
    ''' from FS9Chg_AIFP.txt.
    ''' </summary>
    Private Function MakeAirportList() As Boolean

        Dim airport(APLIST_SIZE - 1) As String
        Dim file As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Dim listCityCorrections As New List(Of String)
        Dim listCodes As New List(Of String)
        ' Current row of each list. Element 0 becomes "*" once that list is exhausted, and both
        ' being "*" ends the merge.
        Dim sBase_FS9(8) As String
        Dim sBase_FSX(8) As String
        Dim dex As Integer
        Dim idex_FS9 As Integer
        Dim idex_FSX As Integer
        Dim sTemp As String
        Dim sBase As String

        'Form full airport data list
        FlightPlanner.NewProgressBar_1(listAirportData_FS9.Count + listAirportData_FSX.Count, "Formatting airports for ""AirportList.dat", "Format")
        Try
            'Read city name correction data
            file = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\FS9Chg_AIFP.txt")
            While Not file.EndOfData
                listCityCorrections.Add(file.ReadLine)
            End While
            file.Close()
            listCityCorrections.Sort(New AI_Flight_Planner.CollectAirports.AsciiCompare)

            'Read International code data
            file = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\ICAO-IATA.dat")
            ' Code lines are looked up by "ICAO," too. This list is not sorted here, so the binary
            ' search below relies on the file already being in order.
            While Not file.EndOfData
                listCodes.Add(file.ReadLine)
            End While
            file.Close()

            nAirportCount = 0
            idex_FS9 = -1
            idex_FSX = -1
            'Jump into foreach loop for each base
            Call GetNextBaseAirport(idex_FS9, listAirportData_FS9, sBase_FS9)
            Call GetNextBaseAirport(idex_FSX, listAirportData_FSX, sBase_FSX)

            While True
                Application.DoEvents()
                If FlightPlanner.bAbort OrElse _
                   (sBase_FS9(0) = "*" AndAlso sBase_FSX(0) = "*") Then Exit While

                ' The ICAO is present in both lists: FSX data is used and both flags are kept.
                If sBase_FSX(0) = sBase_FS9(0) Then
                    'Match; get data from FSX (preferred version)
                    Call GetBaseData(sBase_FSX, airport)
                    airport(APLIST_FLAG_9) = sBase_FS9(8)
                    airport(APLIST_FLAG_X) = sBase_FSX(8)
                    'Slide to next base
                    Call GetNextBaseAirport(idex_FS9, listAirportData_FS9, sBase_FS9)
                    Call GetNextBaseAirport(idex_FSX, listAirportData_FSX, sBase_FSX)
                ElseIf sBase_FSX(0) <> "*" AndAlso (String.Compare(sBase_FSX(0) & "|", sBase_FS9(0) & "|") < 0 Or sBase_FS9(0) = "*") Then
                    Call GetBaseData(sBase_FSX, airport)
                    airport(APLIST_FLAG_9) = ""
                    airport(APLIST_FLAG_X) = sBase_FSX(8)
                    'Slide to next base
                    Call GetNextBaseAirport(idex_FSX, listAirportData_FSX, sBase_FSX)
                ElseIf sBase_FS9(0) <> "*" Then
                    Call GetBaseData(sBase_FS9, airport)
                    airport(APLIST_FLAG_9) = sBase_FS9(8)
                    airport(APLIST_FLAG_X) = ""
                    'Slide to next base
                    Call GetNextBaseAirport(idex_FS9, listAirportData_FS9, sBase_FS9)
                    sTemp = airport(APLIST_ICAO) & ","
                    ' Same complement-of-BinarySearch lookup as in SaveAirports. On a match,
                    ' everything after the first comma, trimmed, replaces the FS9 flag column.
                    dex = -listCityCorrections.BinarySearch(sTemp) - 1
                    If dex < listCityCorrections.Count Then
                        sBase = listCityCorrections(dex)
                        If sBase.StartsWith(sTemp) Then
                            airport(APLIST_FLAG_9) = (sBase & " ").Substring((sBase & ",").IndexOf(",") + 1).Trim
                        End If
                    End If
                End If
                'Get international codes
                airport(APLIST_IATA) = ""
                sTemp = airport(APLIST_ICAO) & ","
                ' If the line found begins with "ICAO,", the text after its first comma becomes
                ' the IATA field; otherwise the field stays empty.
                dex = -listCodes.BinarySearch(sTemp) - 1
                If dex < listCodes.Count Then
                    sBase = listCodes(dex)
                    If sBase.StartsWith(sTemp) Then
                        airport(APLIST_IATA) = (sBase & " ").Substring(sBase.IndexOf(",") + 1).Trim
                    End If
                End If
                lbAirportList.Items.Add(Join(airport, "|"))
                nAirportCount += 1
                tbCount.Text = nAirportCount
                tbCount.Update()

            End While

        Catch ex As Exception
            MsgBox("Unable to build ""AirportList.dat""." & vbCrLf & ex.Message)
            bError = True
        Finally
            FlightPlanner.CloseProgressBar_1("Format")
        End Try

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Advances nBase and splits the next row into base. Past the end it only sets base(0) to "*",
    ''' leaving the other fields from the previous row.
    ''' </summary>
    Private Sub GetNextBaseAirport(ByRef nBase As Integer, ByRef listBase As List(Of String), ByRef base As String())

        'Get next airport from array
        nBase += 1
        If listBase.Count > 0 And nBase < listBase.Count Then
            base = Split(listBase(nBase), "|")
            FlightPlanner.IncProgressBar_1(1)
        Else
            base(0) = "*"
        End If

    End Sub

    ''' <summary>
    ''' Copies the eight data fields into their AirportList positions; the caller sets the two flag
    ''' columns and IATA.
    ''' </summary>
    Private Sub GetBaseData(ByRef base As String(), ByRef aplist As String())

        'Map base data to aplist data
        aplist(APLIST_ICAO) = base(BASE_ICAO)
        aplist(APLIST_NAME) = base(BASE_NAME)
        aplist(APLIST_CITY) = base(BASE_CITY)
        aplist(APLIST_REGION) = base(BASE_REGION)
        aplist(APLIST_COUNTRY) = base(BASE_COUNTRY)
        aplist(APLIST_LAT) = base(BASE_LAT)
        aplist(APLIST_LON) = base(BASE_LON)
        aplist(APLIST_ELEV) = base(BASE_ALT)

    End Sub

    Private Sub chkVer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFSX.CheckedChanged, chkFS9.CheckedChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' When a box is checked, offers to reuse the stored selection; otherwise it opens
    ''' ChooseAddonFolders with this form as myCaller and reads the result from sAddons. An empty
    ''' result unchecks the box again, which re-enters this handler on the unchecked path.
    ''' Unchecking a box keeps its stored selection.
    ''' </summary>
    Private Sub tbAddOns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddons_FS9.CheckedChanged, chkAddons_FSX.CheckedChanged

        If CType(sender, CheckBox).Checked Then
            sAddons = ""
            Dim b As Boolean = (sender Is chkAddons_FS9 AndAlso sAddons_FS9 <> "") Or (sender Is chkAddons_FSX AndAlso sAddons_FSX <> "")
            If b Then b = (MsgBox("Do you wish to use the previous add-on selections?", vbYesNo) = vbYes)
            If Not b Then
                If frmChooseAddonFolders Is Nothing Then frmChooseAddonFolders = New ChooseAddonFolders
                frmChooseAddonFolders.myCaller = Me
                frmChooseAddonFolders.ShowDialog()
                frmChooseAddonFolders.Dispose()
                frmChooseAddonFolders = Nothing
                CType(sender, CheckBox).Checked = Not (sAddons = "")
                'Restore add-on list if there is one
                If sender Is chkAddons_FS9 Then
                    sAddons_FS9 = sAddons
                Else
                    sAddons_FSX = sAddons
                End If

            End If
        End If
        EnableButtons()

    End Sub

    ''' <summary>
    ''' Copies any existing AirportList.dat to AirportList.bak, overwriting the backup, then
    ''' rewrites the file in ASCII with one list-box row per line in the list box's sorted order.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim file2 As System.IO.StreamWriter = Nothing
        Dim sSave As String = Application.StartupPath & "\AirportList."
        Dim sLine As String

        'Backup "AirportList.dat" as a precaution
        If My.Computer.FileSystem.FileExists(sSave & "dat") Then
            My.Computer.FileSystem.CopyFile(sSave & "dat", sSave & "bak", True)
        End If

        Try
            'Format full AiportList.dat file
            file2 = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList.dat", False, System.Text.Encoding.ASCII)
            For Each sLine In lbAirportList.Items
                file2.WriteLine(sLine)
            Next
            file2.Close()
            file2.Dispose()
            sSave = """AirportList.dat"" saved."
            If Not FlightPlanner.bUseMasterAirportList Then
                sSave &= " You may need to regenerate your custom airport list also."
            End If
            MsgBox(sSave)

        Catch ex As Exception
            MsgBox("Unable to save ""AirportList.dat""." & vbCrLf & ex.Message)
        End Try

        EnableButtons()

    End Sub

    ''' <summary>
    ''' Ordinal comparer that ignores case, used to sort the correction list.
    ''' </summary>
    Public Class AsciiCompare
        Implements System.Collections.Generic.IComparer(Of String)
        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare

            Return String.Compare(x, y, System.StringComparison.OrdinalIgnoreCase)

        End Function
    End Class

End Class
End Namespace
