' Builds the airport list file from flight simulator scenery. For each of two simulator versions
' it gathers stock airports, either scanned from scenery .bgl files or taken from a bundled base
' file. It then re-applies saved user updates and merges in user-chosen add-on airports, each into
' a list of pipe-delimited records kept sorted by ICAO code. The two per-version lists are merged
' by ICAO into one list-box record per airport carrying both version flags and an IATA code, which
' the user can trim by deletion or a geographic subset tree and then save. The steps share the
' working lists, a running count, and the bError and AIFP.bAbort flags checked before each next
' step.
Option Explicit On

Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Namespace AIFP
Public Class CollectAirports

    'This form creates and maintains an updateable list of supported airports in a user geographically bounded region.
    '-Accepts only FS9 or FSX supported "apt.bgl" files
    '-Utilizes a file folder TreeView for add-on airport selection
    '   -Automatic iteration to all subfolders
    '-Allows user selection of a geographically defined subset of supported airports
    'Persistent files:
    '-For the AIFP automatic save and re-entry of frequently used airports
    Private Const APLIST_ICAO As Integer = 9
    ''' <summary>
    ''' APLIST_* are field positions in the 11-field list record used by the list box and the saved
    ''' file; country comes first and ICAO ninth, unlike the working layout below.
    ''' </summary>
    Private Const APLIST_IATA As Integer = 10
    Private Const APLIST_NAME As Integer = 3
    Private Const APLIST_CITY As Integer = 2
    Private Const APLIST_REGION As Integer = 1
    Private Const APLIST_COUNTRY As Integer = 0
    Private Const APLIST_LAT As Integer = 4
    Private Const APLIST_LON As Integer = 5
    Private Const APLIST_ELEV As Integer = 6
    Private Const APLIST_FLAG_9 As Integer = 7
    Private Const APLIST_FLAG_X As Integer = 8
    Private Const APLIST_SIZE As Integer = 11
    ''' <summary>
    ''' BASE_* are field positions in the 9-field working record used while collecting; ICAO comes
    ''' first so the working lists sort and binary-search by ICAO code.
    ''' </summary>
    Private Const BASE_ICAO As Integer = 0
    Private Const BASE_NAME As Integer = 4
    Private Const BASE_CITY As Integer = 3
    Private Const BASE_REGION As Integer = 2
    Private Const BASE_COUNTRY As Integer = 1
    Private Const BASE_LAT As Integer = 5
    Private Const BASE_LON As Integer = 6
    Private Const BASE_ALT As Integer = 7
    Private Const BASE_FLAG As Integer = 8
    Private Const BASE_SIZE As Integer = 9
    ''' <summary>
    ''' Each name is bracketed by backslashes; a stock FS9 scenery folder qualifies when its last
    ''' path element occurs anywhere in this string, compared without regard to case.
    ''' </summary>
    Private Const FS9_SCENERY_FOLDERS As String = "\AFRI\ASIA\AUST\EURE\EURW\NAMC\NAME\NAMW\OCEN\SAME\"

    ''' <summary>
    ''' listAddons is scratch space for the add-on picker, while the two per-version lists keep each
    ''' version's chosen .bgl paths between uses of the add-on checkboxes.
    ''' </summary>
    Dim listAddons As New List(Of String)
    Dim listAddons_FS9 As New List(Of String)
    Dim listAddons_FSX As New List(Of String)
    '=====================================================
    Dim bglAnalyze As New Process
    'Globals
    Dim nAirportCount As Integer
    ''' <summary>
    ''' Working lists of BASE-layout records for each version, filled by btnCollect_Click and
    ''' consumed by MakeAirportList.
    ''' </summary>
    Dim listAirportData_FS9 As New List(Of String)
    Dim listAirportData_FSX As New List(Of String)
    Dim sProgressMsg As String
    ''' <summary>
    ''' Set by any step that fails; the individual steps never clear it, so once set it makes every
    ''' later return value False until btnCollect_Click resets it.
    ''' </summary>
    Dim bError As Boolean = False   'error condition
    ''' <summary>
    ''' Indices of list-box items kept by the subset tree, with -1 as a leading sentinel.
    ''' </summary>
    Dim listSubset As List(Of Integer)
    '=====================================================
    Dim sVer_Addons As String

    Private Declare Function GetInputState Lib "user32" () As Integer

    ''' <summary>
    ''' Shows the form modally and disposes it once the dialog closes.
    ''' </summary>
    Public Shared Sub Open()

        Dim myForm As New CollectAirports
        myForm.ShowDialog()
        myForm.Dispose()
        myForm = Nothing

    End Sub 'Open

    Private Sub GetAirports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' If this changes the checkbox value it also raises chkVer_CheckedChanged, which clears
        ' the list and refreshes control states.
        chkUseBase.Checked = True
        EnableControls()

    End Sub 'GetAirports_Load

    ''' <summary>
    ''' Recomputes which controls are usable from the current selections. A version checkbox is
    ''' usable when its simulator path is configured or the base file replaces scanning; the update
    ''' option needs a checked add-on box with stored selections, and collection needs at least one
    ''' version or add-on source.
    ''' </summary>
    Private Sub EnableControls()

        chkFS9.Enabled = ((Not AIFP.sPath_FS9 = "") OrElse chkUseBase.Checked)
        chkFSX.Enabled = ((Not AIFP.sPath_FSX = "") OrElse chkUseBase.Checked)
        chkUpdate.Enabled = (chkAddons_FS9.Checked AndAlso (listAddons_FS9.Count > 0)) Or (chkAddons_FSX.Checked AndAlso (listAddons_FSX.Count > 0))
        btnCollect.Enabled = chkFS9.Checked Or chkAddons_FS9.Checked Or chkFSX.Checked Or chkAddons_FSX.Checked
        btnDelete.Enabled = lbAirportList.SelectedIndex <> ListBox.NoMatches
        btnSubset.Enabled = lbAirportList.Items.Count > 0
        btnSave.Enabled = btnSubset.Enabled

    End Sub 'EnableControls

    ''' <summary>
    ''' Runs the whole collection: for FS9, then FSX, it loads stock airports, re-applies the
    ''' updates file, then merges add-ons, stopping at the first error or abort. Updates run only
    ''' when stock loading succeeded. The running count restarts for each version, so tbCount shows
    ''' per-version totals until MakeAirportList counts the merged list.
    ''' </summary>
    Private Sub btnCollect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCollect.Click

        'Get airports selected in the user options

        bError = False
        ' Both flags are cleared so the outcome of an earlier run cannot stop this one.
        AIFP.bAbort = False
        lbAirportList.Items.Clear()
        lbAirportList.Sorted = True

        ' Clearing here matters because every loader appends or inserts into these lists rather
        ' than replacing them.
        listAirportData_FS9.Clear()
        listAirportData_FSX.Clear()

        Try
            tbCount.Text = ""
            nAirportCount = 0
            If Me.chkFS9.Checked Then
                If GetStockAirports(AIFP.sPath_FS9, listAirportData_FS9, "FS9") Then
                    GetUpdatedAirports(listAirportData_FS9, "FS9")
                End If
            End If

            If Not bError And (Not AIFP.bAbort) Then
                If Me.chkAddons_FS9.Checked Then
                    GetAddonAirports(listAddons_FS9, listAirportData_FS9, "FS9")
                End If
            End If

            If Not (bError) And (Not AIFP.bAbort) Then
                tbCount.Text = ""
                nAirportCount = 0
                If Me.chkFSX.Checked Then
                    If GetStockAirports(AIFP.sPath_FSX, listAirportData_FSX, "FSX") Then
                        GetUpdatedAirports(listAirportData_FSX, "FSX")
                    End If
                End If

                If Not bError And (Not AIFP.bAbort) Then
                    If Me.chkAddons_FSX.Checked Then
                        GetAddonAirports(listAddons_FSX, listAirportData_FSX, "FSX")
                    End If
                End If

                ' The list box is filled only when both versions finished without error or abort;
                ' BeginUpdate and EndUpdate suspend repainting while many items are added.
                If Not bError And (Not AIFP.bAbort) Then
                    lbAirportList.BeginUpdate()
                    MakeAirportList()
                    lbAirportList.EndUpdate()
                    Beep()
                End If
            End If

            EnableControls()

        Catch ex As Exception
            MsgBox("Unable to create new airport list." & vbCrLf & ex.Message)
        End Try

    End Sub 'btnCollect_Click

    ''' <summary>
    ''' Fills listAirportData with stock airports for one version, either from the bundled base file
    ''' or by scanning the simulator's Scenery subfolders, and returns False on error or abort.
    ''' Scanned records are appended unsorted by SaveAirports, so the list is sorted afterwards with
    ''' the same comparer that later binary searches use.
    ''' </summary>
    Private Function GetStockAirports(ByVal sBase As String, _
                                      ByRef listAirportData As List(Of String), _
                                      ByVal sVer As String) As Boolean

        Dim sFolder As String
        Dim sScenery As String

        Dim listBase As List(Of String) = New List(Of String)

        If chkUseBase.Checked Then
            GetBaseAirports(listAirportData, sVer)
        Else
            'If available, get the flight simulator's airports
            sScenery = sBase & "\Scenery"
            ' A missing Scenery folder counts as an error so that the update and add-on steps for
            ' this version are skipped.
            If My.Computer.FileSystem.DirectoryExists(sScenery) Then

                'FS9 & FSX will have a different list of invalid folders, yet are the same otherwise.
                Try
                    ProgressBar.NewProgressBar_1(23760L, "Scanning " & sVer & " stock airports", "Scan")
                    For Each sFolder In My.Computer.FileSystem.GetDirectories(sScenery)
                        If AIFP.bAbort Then Exit For
                        'Get a list of airports in each folder
                        If sVer.Equals("FS9", StringComparison.InvariantCultureIgnoreCase) Then
                            'FS9 check for valid sceneary folder
                            If FS9_SCENERY_FOLDERS.IndexOf(Utilities.GetLastElement(sFolder), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                GetAirportsInFolder(sFolder, listAirportData, "AP*.bgl", False, False, "FS9", True)
                            End If
                        Else
                            'FSX   check for a folder with only numbers
                            If IsNumeric(Utilities.GetLastElement(sFolder)) Then _
                                    GetAirportsInFolder(sFolder, listAirportData, "APX*.bgl", False, False, "FSX", True)
                        End If
                    Next 'sFolder
                    listAirportData.Sort(New AIFP.AsciiCompare)
                Catch ex As Exception
                    MsgBox("Unable to collect " & sVer & " stock airports." & vbCrLf & ex.Message)
                    bError = True
                Finally
                    ' Closing in Finally removes the progress bar on error or abort as well.
                    ProgressBar.CloseProgressBar_1()
                End Try
            Else
                MsgBox("Cannot find " & sVer & " base \Scenery folder")
                bError = True
            End If
        End If

        Return (Not (bError Or AIFP.bAbort))

    End Function 'GetStockAirports()

    ''' <summary>
    ''' Loads AirportList_Base.dat, which is in list layout, keeps only records whose flag field for
    ''' the requested version is non-empty, and rewrites each kept record into the working layout
    ''' with flag "*". Returns False when the file cannot be read.
    ''' </summary>
    Private Function GetBaseAirports(ByRef listAirportData As List(Of String), _
                                     ByVal sVer As String) As Boolean

        Dim aAirportData(8) As String
        Dim aplistData(APLIST_SIZE - 1) As String
        Dim nCurr As Integer
        Dim sFlag As String = ""

        If Utilities.ReadTextFile_List(Application.StartupPath & "\AirportList_Base.dat", listAirportData) Then
            'Reduce the base file to just our needed version
            'Data layout is different
            For nCurr = listAirportData.Count - 1 To 0 Step -1
                ' The loop runs backwards so that RemoveAt never shifts a record still to be
                ' visited; each record is split into its list-layout fields.
                aplistData = Split(listAirportData(nCurr), "|")

                ' For example, with sVer "FSX" a record whose APLIST_FLAG_X field is empty is
                ' removed, while one with any text there is kept and converted.
                If (sVer.Equals("FS9", StringComparison.InvariantCultureIgnoreCase) AndAlso aplistData(APLIST_FLAG_9) <> "") Or _
                    (sVer.Equals("FSX", StringComparison.InvariantCultureIgnoreCase) AndAlso aplistData(APLIST_FLAG_X) <> "") Then
                    'Proper version exists
                    'Change the data layout
                    aAirportData(BASE_ICAO) = aplistData(APLIST_ICAO)
                    aAirportData(BASE_NAME) = aplistData(APLIST_NAME)
                    aAirportData(BASE_CITY) = aplistData(APLIST_CITY)
                    aAirportData(BASE_REGION) = aplistData(APLIST_REGION)
                    aAirportData(BASE_COUNTRY) = aplistData(APLIST_COUNTRY)
                    aAirportData(BASE_LAT) = aplistData(APLIST_LAT)
                    aAirportData(BASE_LON) = aplistData(APLIST_LON)
                    aAirportData(BASE_ALT) = aplistData(APLIST_ELEV)
                    aAirportData(BASE_FLAG) = "*"
                    listAirportData(nCurr) = Join(aAirportData, "|")
                Else
                    listAirportData.RemoveAt(nCurr)
                End If
            Next
            listAirportData.Sort(New AIFP.AsciiCompare)
            Return True
        End If
        Return False
    End Function 'GetBaseAirports

    ''' <summary>
    ''' Reads AirportList-Updates.dat in list layout, keeps entries flagged for the requested
    ''' version, converts them to the working layout with positions passed through
    ''' AIFP.PosToTToolsFormat, and merges them through SaveAirports in update mode. SaveAirports
    ''' binary-searches listAirportData, so the stock list must already be sorted when this runs.
    ''' </summary>
    Private Function GetUpdatedAirports(ByRef listAirportData As List(Of String), _
                                        ByVal sVer As String) As Boolean  'Place this Sub first before AddOns.

        Dim aAirportData(8) As String
        Dim aEntry As String()
        Dim nCurr As Integer
        Dim listupdate As List(Of String)
        Dim listOfUpdates As List(Of String)
        Dim sEntry As String

        listupdate = New List(Of String)
        listOfUpdates = New List(Of String)

        If Utilities.ReadTextFile_List(Application.StartupPath & "\AirportList-Updates.dat", listupdate) Then

            'Reduce the update file to just our needed version of changes
            'Data layout is different
            listOfUpdates.Clear()
            ProgressBar.NewProgressBar_1(listupdate.Count, "Re-implementing user updates for " & sVer, "Update")
            For Each sEntry In listupdate
                ProgressBar.IncProgressBar_1(1)
                If AIFP.bAbort Then Exit For
                aEntry = Split(sEntry, "|")

                'Get flag value of requested sim
                If sVer.Equals("FS9", StringComparison.InvariantCultureIgnoreCase) Then
                    ' The version's flag text is carried into the working record unchanged; an
                    ' empty flag means the entry does not apply to this version and it is skipped.
                    aAirportData(BASE_FLAG) = aEntry(APLIST_FLAG_9)
                Else
                    aAirportData(BASE_FLAG) = aEntry(APLIST_FLAG_X)
                End If
                If aAirportData(BASE_FLAG) <> "" Then
                    'Gather selected update data
                    aAirportData(BASE_ICAO) = aEntry(APLIST_ICAO)
                    aAirportData(BASE_COUNTRY) = aEntry(APLIST_COUNTRY)
                    aAirportData(BASE_REGION) = aEntry(APLIST_REGION)
                    aAirportData(BASE_CITY) = aEntry(APLIST_CITY)
                    aAirportData(BASE_NAME) = aEntry(APLIST_NAME)
                    aAirportData(BASE_LAT) = AIFP.PosToTToolsFormat(aEntry(APLIST_LAT))
                    aAirportData(BASE_LON) = AIFP.PosToTToolsFormat(aEntry(APLIST_LON))
                    aAirportData(BASE_ALT) = aEntry(APLIST_ELEV)
                    listOfUpdates.Add(Join(aAirportData, "|"))
                End If
            Next sEntry

            'Add updates into correct position
            SaveAirports(listOfUpdates, listAirportData, False, True)
            ProgressBar.CloseProgressBar_1()
        End If

        Return (Not (bError Or AIFP.bAbort))

    End Function 'GetUpdatedAirports()

    ''' <summary>
    ''' Reads each selected add-on .bgl file with all airports it holds and merges them into the
    ''' version's sorted list as add-on records. The update checkbox decides whether "-" fields are
    ''' filled from an existing record with the same ICAO. The progress bar advances once per file
    ''' and the loop stops after the file during which an abort was requested.
    ''' </summary>
    Private Function GetAddonAirports(ByRef listAddons As List(Of String), _
                                      ByRef listAirportData As List(Of String), _
                                      ByVal sVer As String) As Boolean

        Dim sFile As String
        Dim listAddonAirports As New List(Of String)

        ProgressBar.NewProgressBar_1(listAddons.Count, "Collecting " & sVer & " add-on airports", "Addon")
        For Each sFile In listAddons
            GetAirportInfo(sFile, listAddonAirports, True, sVer, True)
            SaveAirports(listAddonAirports, listAirportData, True, Me.chkUpdate.Checked)
            ProgressBar.IncProgressBar_1(1)
            If AIFP.bAbort Then Exit For
        Next
        ProgressBar.CloseProgressBar_1()

        Return (Not (bError Or AIFP.bAbort))

    End Function 'GetAddonAirports

    ''' <summary>
    ''' Parses one .bgl file and appends a working-layout record for each airport found, returning
    ''' False on error or abort. Section type 3 yields airport records with position, altitude and
    ''' ICAO, remembered in order with their encoded keys; section type 39 is loaded whole into iTk,
    ''' and its entries are matched back to those keys to add country, region, city and name. Only
    ''' airports found in both passes are output, and with bGetAll False it stops after the first.
    ''' </summary>
    Private Function GetAirportInfo(ByVal sPath As String, _
                                    ByRef listAirports As List(Of String), _
                                    ByVal bAddon As Boolean, _
                                    ByVal sVer As String, _
                                    ByVal bGetAll As Boolean) As Boolean

        Dim byHead(56) As Byte
        Dim byREP_Data(100) As Byte
        Dim iREP_Ptr As Integer
        Dim iREP_RoundDwn As Integer
        Dim iREP_Rounds As Integer
        Dim sTt As Integer
        Dim iT As Integer
        Dim sTK As Integer
        Dim sTv As Integer
        Dim oscenDB(25) As Byte
        Dim oiTk(1000) As Byte
        Dim iTk(1000) As Byte
        Dim iPlacements As New List(Of Integer)
        Dim aAirportData(9) As String
        Dim listAirportBase As New List(Of String)
        Dim ifs As FileStream = Nothing
        'Get extra data from Addon files
        Dim iTName As Integer
        Dim iElev As Integer
        Dim iLat As Integer
        Dim iLon As Integer
        Dim iNpoints As Integer
        Dim iNNames As Integer
        Dim iNIdents As Integer
        Dim iNamesLen As Integer
        Dim iNLen As Integer
        Dim ilen As Integer
        Dim iPlaceMarks As Integer
        Dim iNames As Integer
        Dim iFrom As Integer
        Dim iEmplace As Integer
        Dim iBase As Integer
        Dim iNext As Integer
        Dim iNidx As Integer
        Dim iVals As Integer
        Dim iGate1 As Integer
        Dim iGate2 As Integer
        Dim XChar As Byte
        '
        Try

            'Read the file header and insure correct structure by validating expectations
            Dim ofInputFile As New FileInfo(sPath)
            ' Any failure while reading, including an index past the end of a buffer, is caught
            ' below, reported, and sets bError.
            ifs = ofInputFile.OpenRead

            ' Only files whose header holds these three fixed 16-bit values are parsed; any other
            ' file yields no airports without raising an error.
            ifs.Read(byHead, 0, 56)
            'Byte0,1=513 Byte2,3=6546 Byte4,5=56 Byte 20, 4=REP_Rounds
            If BitConverter.ToInt16(byHead, 0) = 513 AndAlso _
               BitConverter.ToInt16(byHead, 2) = 6546 AndAlso _
               BitConverter.ToInt16(byHead, 4) = 56 Then
                'Find REP start and size
                iREP_Rounds = CInt(BitConverter.ToUInt32(byHead, 20))
                ' Each section-table entry is 20 bytes, so the table size is the count from header
                ' offset 20 times 20. Buffers grow with ReDim whenever a size exceeds their bound,
                ' so the reads never overrun them.
                iREP_RoundDwn = iREP_Rounds * 20
                If iREP_RoundDwn > UBound(byREP_Data) Then ReDim byREP_Data(iREP_RoundDwn)
                ifs.Read(byREP_Data, 0, iREP_RoundDwn)

                iREP_Ptr = 0
                ' iTk(0) stays 0 unless a type 39 section is loaded, which is how the name pass
                ' below knows whether name data exists.
                iTk(0) = 0   'Element not requested
                For sTt = 1 To iREP_Rounds
                    ' In a table entry, offset 8 holds a subsection count, offset 12 the file
                    ' position of that section's directory and offset 16 the directory size.
                    If byREP_Data(iREP_Ptr) = 3 Or byREP_Data(iREP_Ptr) = 39 Then
                        '3 or 39  - there is only one of each
                        iREP_RoundDwn = CInt(BitConverter.ToUInt32(byREP_Data, iREP_Ptr + 16))
                        If iREP_RoundDwn > UBound(oscenDB) Then ReDim oscenDB(iREP_RoundDwn)
                        ifs.Position = BitConverter.ToUInt32(byREP_Data, iREP_Ptr + 12)
                        ifs.Read(oscenDB, 0, iREP_RoundDwn)
                        '
                        iREP_RoundDwn = CInt(BitConverter.ToUInt32(oscenDB, 12))
                        ifs.Position = BitConverter.ToUInt32(oscenDB, 8)
                        iNext = 0
                        iNidx = CInt(BitConverter.ToUInt32(byREP_Data, iREP_Ptr + 8))

                        If byREP_Data(iREP_Ptr) = 3 Then  '3=iCode
                            'Rounds are for each REPEAT. (pointers for the REPEATER)
                            For sTK = 1 To iNidx
                                iREP_RoundDwn = CInt(BitConverter.ToUInt32(oscenDB, iNext + 12))
                                ifs.Position = BitConverter.ToUInt32(oscenDB, iNext + 8)
                                If iREP_RoundDwn > UBound(oiTk) Then ReDim oiTk(iREP_RoundDwn)
                                ifs.Read(oiTk, 0, iREP_RoundDwn)
                                'Read data
                                iT = 0
                                iVals = CInt(BitConverter.ToUInt32(oscenDB, iNext + 4))
                                For sTv = 1 To iVals
                                    ' Only record types 3 and 60 are treated as airports. For
                                    ' add-on files a record is kept only if byte 6 or byte 11 is
                                    ' non-zero, while stock files keep every such record.
                                    If oiTk(iT) = 3 Or oiTk(iT) = 60 Then
                                        If (Not bAddon) Or (oiTk(iT + 6) > 0) Or (oiTk(iT + 11) > 0) Then
                                            ' Longitude and latitude are scaled 32-bit integers: a
                                            ' raw longitude of 0 gives -180 and a raw latitude of
                                            ' 0 gives 90, each unit adding or subtracting the
                                            ' fixed step shown. Altitude is the value divided by
                                            ' 1000, with two decimals and an M suffix.
                                            aAirportData(BASE_LON) = FormatPos((BitConverter.ToInt32(oiTk, iT + 12)) * 0.0000004470348358154296875 - 180, False)
                                            aAirportData(BASE_LAT) = FormatPos(90 - (BitConverter.ToInt32(oiTk, iT + 16)) * 0.000000335276126861572265625, True)
                                            aAirportData(BASE_ALT) = Format(BitConverter.ToInt32(oiTk, iT + 20) / 1000, "####0.00") & "M"
                                            aAirportData(BASE_ICAO) = ""
                                            ' Integer division by 32 drops the low five bits,
                                            ' leaving the encoded ICAO; a zero result means no
                                            ' code and the airport is skipped.
                                            iBase = CInt(BitConverter.ToUInt32(oiTk, iT + 40) \ 32)
                                            If iBase <> 0 Then
                                                'Save this item for later retrieval, do not retrieve all data now
                                                iPlacements.Add(iBase)
                                                'Retrieve ICAO code, stored as a base 38 number with 0=End of Name
                                                While iBase > 0
                                                    ' Digits come out least significant first and are
                                                    ' prepended; 0 is skipped, 1 to 11 become character
                                                    ' codes 47 to 57, and 12 upward become 65 upward.
                                                    ' Example: 469 = 12*38 + 13 gives 13 then 12, that
                                                    ' is B then A, so the code is AB.
                                                    XChar = iBase Mod 38
                                                    iBase = iBase \ 38
                                                    If XChar > 0 Then
                                                        If XChar < 12 Then XChar = XChar + 46 Else XChar = XChar + 53
                                                        aAirportData(BASE_ICAO) = Chr(XChar) & aAirportData(BASE_ICAO)
                                                    End If
                                                End While
                                                ' listAirportBase and iPlacements grow together, so
                                                ' the same index links a key to its partial record.
                                                listAirportBase.Add(Join(aAirportData, "|"))
                                            End If
                                        End If
                                    End If
                                    ' Advancing by the record's own size at offset 2 skips records
                                    ' of other types without knowing their layout.
                                    iT = iT + CInt(BitConverter.ToUInt32(oiTk, iT + 2))
                                Next sTv
                                iNext = iNext + 16
                            Next sTK

                        ElseIf byREP_Data(iREP_Ptr) = 39 Then
                            'There is just one pointer which references an array that is loaded into iTk[]
                            iREP_RoundDwn = CInt(BitConverter.ToUInt32(oscenDB, 12))
                            ifs.Position = BitConverter.ToUInt32(oscenDB, 8)
                            If iREP_RoundDwn > UBound(iTk) Then ReDim iTk(iREP_RoundDwn)
                            ifs.Read(iTk, 0, iREP_RoundDwn)
                        End If
                    End If
                    iREP_Ptr = iREP_Ptr + 20
                Next sTt
                'Get the names data
                If iTk(0) <> 0 Then
                    ' The type 39 block holds four counts at offsets 8 to 14 and four table
                    ' offsets at 22 to 34. Each table holds 4-byte offsets with its strings right
                    ' after it, so a string area starts at table offset plus count times 4.
                    ' iTName, iElev, iLat and iLon are the starts of the country, region, city and
                    ' name areas.
                    iFrom = CInt(BitConverter.ToUInt32(iTk, 22))
                    iNIdents = CInt(BitConverter.ToUInt32(iTk, 26))
                    iNamesLen = CInt(BitConverter.ToUInt32(iTk, 30))
                    iNames = CInt(BitConverter.ToUInt32(iTk, 34))
                    iNpoints = BitConverter.ToUInt16(iTk, 8)
                    iNNames = BitConverter.ToUInt16(iTk, 10)
                    iNLen = BitConverter.ToUInt16(iTk, 12)
                    ilen = BitConverter.ToUInt16(iTk, 14)
                    iTName = iFrom + (BitConverter.ToUInt16(iTk, 8) * 4)
                    iElev = iNIdents + (BitConverter.ToUInt16(iTk, 10) * 4)
                    iLat = iNamesLen + (BitConverter.ToUInt16(iTk, 12) * 4)
                    iLon = iNames + (BitConverter.ToUInt16(iTk, 14) * 4)
                    iEmplace = CInt(BitConverter.ToUInt32(iTk, 38))
                    ' The entry count is at offset 16 and entries start at the offset stored at
                    ' 38, 20 bytes apart. Each entry's key at offset 8 is divided by 32 as in the
                    ' first pass and searched linearly among the remembered keys.
                    For iGate1 = 1 To BitConverter.ToUInt16(iTk, 16)            'The size of each subgroup is 20 bytes
                        iPlaceMarks = CInt(BitConverter.ToUInt32(iTk, iEmplace + 8) \ 32)
                        For iGate2 = 0 To iPlacements.Count - 1
                            If iPlacements(iGate2) = iPlaceMarks Then Exit For
                        Next
                        ' When no key matches, the search loop leaves iGate2 equal to the count
                        ' and the entry is ignored.
                        If iGate2 < iPlacements.Count Then
                            aAirportData = Split(listAirportBase(iGate2), "|")
                            ' Each string index is looked up in its 4-byte offset table and added
                            ' to its string area start; the region index is the 16-bit value
                            ' divided by 16.
                            GetStringFromBytes(aAirportData(BASE_COUNTRY), iTk, iTName + CInt(BitConverter.ToUInt32(iTk, iFrom + iTk(iEmplace + 1) * 4)))
                            GetStringFromBytes(aAirportData(BASE_REGION), iTk, iElev + CInt(BitConverter.ToUInt32(iTk, iNIdents + (BitConverter.ToUInt16(iTk, iEmplace + 2) \ 16) * 4)))
                            GetStringFromBytes(aAirportData(BASE_CITY), iTk, iLat + CInt(BitConverter.ToUInt32(iTk, iNamesLen + BitConverter.ToUInt16(iTk, iEmplace + 4) * 4)))
                            GetStringFromBytes(aAirportData(BASE_NAME), iTk, iLon + CInt(BitConverter.ToUInt32(iTk, iNames + BitConverter.ToUInt16(iTk, iEmplace + 6) * 4)))
                            ' An empty country becomes "-", as do empty region, city or name;
                            ' SaveAirports treats "-" as a field to fill from an existing record
                            ' when updating.
                            If aAirportData(BASE_COUNTRY) <> "" Then
                                If sVer.Equals("FS9", StringComparison.InvariantCultureIgnoreCase) Then
                                    'Modifications for FS9 compatability
                                    If aAirportData(BASE_COUNTRY).StartsWith("St.", StringComparison.InvariantCultureIgnoreCase) Then _
                                            aAirportData(BASE_COUNTRY) = "Saint" & (aAirportData(BASE_COUNTRY) & " ").Substring(3).Trim
                                    If aAirportData(BASE_COUNTRY).Equals("Netherlands, The", StringComparison.InvariantCultureIgnoreCase) Then _
                                            aAirportData(BASE_COUNTRY) = "Netherlands"
                                End If
                            Else
                                aAirportData(BASE_COUNTRY) = "-"
                            End If
                            If aAirportData(BASE_REGION) = "" Then aAirportData(BASE_REGION) = "-"
                            If aAirportData(BASE_CITY) = "" Then aAirportData(BASE_CITY) = "-"
                            If aAirportData(BASE_NAME) = "" Then aAirportData(BASE_NAME) = "-"
                            listAirports.Add(Join(aAirportData, "|"))
                            If Not bGetAll Then Exit For 'Ver. 1 Addon will return 0 or 1 airport.  However, do not break when processing Ver. 2+
                        End If
                        iEmplace = iEmplace + 20
                    Next iGate1
                End If
            End If
        Catch ex As Exception
            MsgBox("Unable to extract airport data from """ & sPath & """." & vbCrLf & ex.Message)
            bError = True
        Finally
            ' The stream is closed on every path, including a header mismatch or an exception.
            If ifs IsNot Nothing Then
                ifs.Close()
                ifs.Dispose()
            End If
        End Try

        Return (Not (bError Or AIFP.bAbort))

    End Function  'GetAirportInfo()

    ''' <summary>
    ''' Turns signed decimal degrees into a hemisphere letter, whole degrees and decimal minutes;
    ''' for example -73.5 as a longitude gives W73* 30.0000' and 5.25 as a latitude gives N05*
    ''' 15.0000'.
    ''' </summary>
    Private Function FormatPos(ByVal nPos As Double, ByVal bLat As Boolean) As String

        Dim nInt As Double

        nInt = Int(nPos)
        If bLat Then
            If nPos < 0 Then
                FormatPos = "S"
            Else
                FormatPos = "N"
            End If
        Else
            If nPos < 0 Then
                FormatPos = "W"
            Else
                FormatPos = "E"
            End If
        End If

        ' The sign is already in the letter, so only the magnitude is split into degrees and
        ' minutes.
        nPos = Math.Abs(nPos)
        nInt = Int(nPos)
        FormatPos = FormatPos & Format(nInt, "#00") & "* " & Format((nPos - nInt) * 60, "00.0000") & "'"

    End Function 'FormatPos

    ''' <summary>
    ''' Builds a string one character per byte, stopping at the first zero byte; without a zero
    ''' terminator the index runs off the array and the caller's Catch reports the failure.
    ''' </summary>
    Private Sub GetStringFromBytes(ByRef sString As String, _
                                   ByRef aByte() As Byte, _
                                   ByVal iChr As Integer)
        sString = ""
        While aByte(iChr) <> 0
            sString = sString & Chr(aByte(iChr))
            iChr = iChr + 1
        End While
        sString = sString & ""

    End Sub 'GetStringFromBytes()


    ''' <summary>
    ''' Searches the folder and all its subfolders for files matching the wildcard, reads each file
    ''' whose immediate parent folder is named Scenery, and merges its airports into
    ''' listAirportData. listAirports is cleared per file so each merge sees only that file's
    ''' airports. Enumeration errors are reported once and set bError.
    ''' </summary>
    Private Function GetAirportsInFolder(ByVal sFolder As String, _
                                         ByRef listAirportData As List(Of String), _
                                         ByVal sWildCards As String, _
                                         ByVal bAddOn As Boolean, _
                                         ByVal bUpdate As Boolean, _
                                         ByVal sVer As String, _
                                         ByVal bGetAll As Boolean) As Boolean

        Dim sFile As String
        Dim listAirports As New List(Of String)  'List to hold airport data from one file
        Dim sPath As String = ""

        Try
            For Each sFile In My.Computer.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchAllSubDirectories, sWildCards)
                Dim sName As String = Nothing
                Dim sExt As String = Nothing
                Utilities.ParseFilePath(sFile, sPath, sName, sExt)
                'check the folder containing the bgl file.
                If Utilities.GetLastElement(sPath).Equals("SCENERY", StringComparison.InvariantCultureIgnoreCase) Then
                    listAirports.Clear()
                    GetAirportInfo(sFile, listAirports, bAddOn, sVer, bGetAll)
                    SaveAirports(listAirports, listAirportData, bAddOn, bUpdate)
                    If AIFP.bAbort Then Exit For
                End If
            Next sFile
        Catch ex As Exception
            MsgBox("Unable to consolidate airport data from """ & sFolder & """." & vbCrLf & ex.Message)
            bError = True
        End Try

        Return (Not (bError Or AIFP.bAbort))

    End Function 'GetAirportsInFolder

    ''' <summary>
    ''' Merges working records into listAirportData, skipping any without country or latitude. Stock
    ''' records are appended with flag "*" out of order, so callers sort afterwards. Add-on and
    ''' update records get flag "+" and go to their sorted position; an existing record with the
    ''' same ICAO is replaced but keeps its non-empty flag, and in update mode "-" fields take the
    ''' existing values. Only new records raise nAirportCount.
    ''' </summary>
    Private Sub SaveAirports(ByRef listAirports As List(Of String), _
                             ByRef listAirportData As List(Of String), _
                             ByVal bAddon As Boolean, _
                             ByVal bUpdate As Boolean)

        Dim aData As String() = Nothing
        Dim iIndex As Integer
        Dim aPrevData As String()
        Dim sPrev As String
        Dim sEntry As String

        'Garantees that previously entered airports will not be overwritten
        'Check to see if required data is available
        For Each sEntry In listAirports
            aData = Split(sEntry, "|")
            ' DoEvents keeps the form responsive and lets an abort request be seen between
            ' records.
            Application.DoEvents()
            If AIFP.bAbort Then Exit For
            If aData(BASE_COUNTRY) <> "" AndAlso aData(BASE_LAT) <> "" Then
                If bAddon Or bUpdate Then

                    aData(BASE_FLAG) = "+"
                    ' List.BinarySearch returns the bitwise complement of the insertion point when
                    ' no element equals the key, and 0 - r - 1 converts that back; for example r =
                    ' -3 gives index 2. The key is the bare ICAO, and the check below decides
                    ' whether the record there is the same airport.
                    iIndex = 0 - (listAirportData.BinarySearch(aData(BASE_ICAO), New AIFP.AsciiCompare)) - 1
                    ' An index equal to Count means the new record sorts after every existing one,
                    ' so it is appended at the end.
                    If iIndex < listAirportData.Count Then
                        'insert addon before current entry
                        'assure that the current entry is not the inserted entry
                        sPrev = listAirportData(iIndex)
                        ' Matching on ICAO plus the separator keeps a code from matching a longer
                        ' code that begins with it.
                        If sPrev.StartsWith(aData(BASE_ICAO) & "|", StringComparison.InvariantCultureIgnoreCase) Then
                            'The insertion point is the addon airport.
                            'Update blank items only
                            aPrevData = Split(sPrev, "|")
                            If bUpdate Then
                                If aData(BASE_COUNTRY) = "-" Then aData(BASE_COUNTRY) = aPrevData(BASE_COUNTRY)
                                If aData(BASE_REGION) = "-" Then aData(BASE_REGION) = aPrevData(BASE_REGION)
                                If aData(BASE_CITY) = "-" Then aData(BASE_CITY) = aPrevData(BASE_CITY)
                                If aData(BASE_NAME) = "-" Then aData(BASE_NAME) = aPrevData(BASE_NAME)
                            End If
                            If aPrevData(BASE_FLAG) <> "" Then 'Save any previous FS9 or FSX flag
                                aData(BASE_FLAG) = aPrevData(BASE_FLAG)
                            End If
                            listAirportData(iIndex) = Join(aData, "|")
                        Else
                            listAirportData.Insert(iIndex, Join(aData, "|"))
                            nAirportCount = nAirportCount + 1
                        End If
                    Else
                        listAirportData.Insert(iIndex, Join(aData, "|"))
                        nAirportCount = nAirportCount + 1
                    End If
                Else
                    ' The progress bar advances here only for stock records, matching the progress
                    ' bar opened by the scenery scan.
                    aData(BASE_FLAG) = "*"
                    listAirportData.Add(Join(aData, "|"))
                    ProgressBar.IncProgressBar_1(1)
                    nAirportCount = nAirportCount + 1
                End If
                tbCount.Text = CStr(nAirportCount)
            End If
        Next 'sEntry

    End Sub 'SaveAirports()

    ''' <summary>
    ''' Walks the two sorted working lists in step like a merge, writing one list-layout record per
    ''' ICAO to the list box. A code in both lists gets both version flags; one only in FSX gets an
    ''' empty FS9 flag; one only in FS9 gets "*" and an empty FSX flag, with the FS9 flag replaced
    ''' by any FS9Chg_AIFP.txt entry. Each record then gets its IATA code from ICAO-IATA.dat, or an
    ''' empty one.
    ''' </summary>
    Private Function MakeAirportList() As Boolean

        Dim aAirportlist(APLIST_SIZE - 1) As String
        Dim aEntry As String(), aBase_9 As String(), aBase_X As String()
        Dim listChg_FS9 As List(Of String), listICAO_IATA As List(Of String)
        Dim iIndex As Integer
        Dim nBase_9 As Integer, nBase_X As Integer
        Dim sLine As String, sSearch As String
        Dim VarFiles As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing

        listChg_FS9 = New List(Of String)
        listICAO_IATA = New List(Of String)
        aBase_9 = New String(8) {}
        aBase_X = New String(8) {}

        ProgressBar.NewProgressBar_1(listAirportData_FS9.Count + listAirportData_FSX.Count, "Formatting airports for ""AirportList.dat""", "Format")
        Try

            'Load data
            VarFiles = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\FS9Chg_AIFP.txt")
            While Not VarFiles.EndOfData
                listChg_FS9.Add(VarFiles.ReadLine())
            End While
            VarFiles.Close()
            listChg_FS9.Sort(New AIFP.AsciiCompare)

            VarFiles = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\ICAO-IATA.dat")
            While Not VarFiles.EndOfData
                listICAO_IATA.Add(VarFiles.ReadLine())
            End While
            VarFiles.Close()

            nAirportCount = 0
            ' Starting at -1 makes the first GetNextBaseAirport call load element 0; an empty or
            ' exhausted list reports ICAO "*" instead.
            nBase_9 = -1
            nBase_X = -1
            GetNextBaseAirport(nBase_9, listAirportData_FS9, aBase_9)
            GetNextBaseAirport(nBase_X, listAirportData_FSX, aBase_X)
            While True
                'Walk through - When ICAO code of both sims are "*", then the lists are empty
                If AIFP.bAbort Then Exit While
                If aBase_9(BASE_ICAO) = "*" AndAlso aBase_X(BASE_ICAO) = "*" Then Exit While
                Application.DoEvents()
                ' Example: FS9 holding AAAA and BBBB and FSX holding BBBB: AAAA goes out as
                ' FS9-only, then BBBB as common, then both lists report "*" and the loop ends.
                If aBase_X(BASE_ICAO).Equals(aBase_9(BASE_ICAO), StringComparison.InvariantCultureIgnoreCase) Then
                    'Found common airport
                    ProgressBar.IncProgressBar_1(2)
                    GetBaseData(aBase_X, aAirportlist)
                    aAirportlist(APLIST_FLAG_9) = aBase_9(BASE_FLAG)
                    aAirportlist(APLIST_FLAG_X) = aBase_X(BASE_FLAG)
                    GetNextBaseAirport(nBase_9, listAirportData_FS9, aBase_9)
                    GetNextBaseAirport(nBase_X, listAirportData_FSX, aBase_X)
                ElseIf (String.Compare(aBase_X(BASE_ICAO) & "|", aBase_9(BASE_ICAO) & "|") < 0 Or _
                        (aBase_9(BASE_ICAO) = "*")) AndAlso (aBase_X(BASE_ICAO) <> "*") Then
                    'Missing FS9 airport sort low
                    ProgressBar.IncProgressBar_1(1)
                    ' This branch also runs when FS9 is exhausted but FSX is not.
                    GetBaseData(aBase_X, aAirportlist)
                    aAirportlist(APLIST_FLAG_9) = ""
                    aAirportlist(APLIST_FLAG_X) = aBase_X(BASE_FLAG)
                    GetNextBaseAirport(nBase_X, listAirportData_FSX, aBase_X)
                ElseIf aBase_9(BASE_ICAO) <> "*" Then
                    'Missing FSX airport - sort high
                    ProgressBar.IncProgressBar_1(1)
                    GetBaseData(aBase_9, aAirportlist)
                    aAirportlist(APLIST_FLAG_9) = "*"
                    aAirportlist(APLIST_FLAG_X) = ""
                    GetNextBaseAirport(nBase_9, listAirportData_FS9, aBase_9)

                    'apply FS9 changes
                    sSearch = aAirportlist(APLIST_ICAO) & ","
                    ' The FS9 change file holds lines of ICAO, comma, value; the trimmed text
                    ' after the first comma of a matching line becomes the FS9 flag.
                    iIndex = 0 - (listChg_FS9.BinarySearch(sSearch, New AIFP.AsciiCompare)) - 1
                    If iIndex < listChg_FS9.Count Then
                        sLine = listChg_FS9(iIndex)
                        If sLine.StartsWith(sSearch, StringComparison.InvariantCultureIgnoreCase) Then
                            aAirportlist(APLIST_FLAG_9) = (sLine & " ").Substring((sLine & ",").IndexOf(",") + 1).Trim
                        End If
                    End If
                End If

                'Add iata to data list
                aAirportlist(APLIST_IATA) = ""
                sSearch = aAirportlist(APLIST_ICAO) & ","
                ' Same lookup for the IATA code: for a line "WXYZ,ABC" the key "WXYZ," matches and
                ' "ABC" is stored.
                iIndex = 0 - listICAO_IATA.BinarySearch(sSearch, New AIFP.AsciiCompare) - 1
                If iIndex < listICAO_IATA.Count Then
                    sLine = listICAO_IATA(iIndex)
                    If sLine.StartsWith(sSearch, StringComparison.InvariantCultureIgnoreCase) Then
                        aAirportlist(APLIST_IATA) = (sLine & " ").Substring(sLine.IndexOf(",") + 1).Trim
                    End If
                End If

                'Place record in data list
                sLine = Join(aAirportlist, "|")
                ' The list box is sorted, so items are placed by its own string order rather than
                ' the merge order.
                lbAirportList.Items.Add(sLine)

                nAirportCount = nAirportCount + 1
                tbCount.Text = CStr(nAirportCount)
                tbCount.Update()
            End While
        Catch ex As Exception
            MsgBox("Unable to build ""AirportList.dat""." & vbCrLf & ex.Message)
            bError = True
        Finally
            ProgressBar.CloseProgressBar_1()
        End Try

        Return (Not (bError Or AIFP.bAbort))

    End Function 'MakeAirportList

    ''' <summary>
    ''' Advances nBase and splits the next record into base; past the end it only sets the ICAO
    ''' field to "*", leaving the other fields from the last record, which MakeAirportList does not
    ''' read once it sees "*".
    ''' </summary>
    Private Sub GetNextBaseAirport(ByRef nBase As Integer, _
                                    ByRef listBase As List(Of String), _
                                    ByRef base() As String)

        nBase = nBase + 1
        If listBase.Count > 0 And nBase < listBase.Count Then
            base = Split(listBase.Item(nBase), "|")
        Else
            base(BASE_ICAO) = "*"
        End If

    End Sub 'GetNextBaseAirport

    ''' <summary>
    ''' Copies the eight shared fields from working layout to list layout; flags and IATA are left
    ''' for the caller to set.
    ''' </summary>
    Private Sub GetBaseData(ByRef base() As String, ByRef aplist() As String)

        'From (selected simulator) stock airport data format | To list data format
        aplist(APLIST_ICAO) = base(BASE_ICAO)
        aplist(APLIST_NAME) = base(BASE_NAME)
        aplist(APLIST_CITY) = base(BASE_CITY)
        aplist(APLIST_REGION) = base(BASE_REGION)
        aplist(APLIST_COUNTRY) = base(BASE_COUNTRY)
        aplist(APLIST_LAT) = base(BASE_LAT)
        aplist(APLIST_LON) = base(BASE_LON)
        aplist(APLIST_ELEV) = base(BASE_ALT)

    End Sub 'GetBaseData()

    ''' <summary>
    ''' Changing a version or the base-file option makes the shown list out of date, so it is
    ''' cleared.
    ''' </summary>
    Private Sub chkVer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFSX.CheckedChanged, chkFS9.CheckedChanged, chkUseBase.CheckedChanged

        lbAirportList.Items.Clear()
        EnableControls()

    End Sub 'chkVer_CheckedChanged

    ''' <summary>
    ''' When an add-on box is checked, the stored selection for that version can be reused;
    ''' otherwise the folder tree opens, filtering .bgl files through Qualify_File, and the chosen
    ''' paths become that version's stored selection. If nothing is chosen the box is unchecked
    ''' again, which re-enters this handler with Checked False and only clears the list.
    ''' </summary>
    Private Sub tbAddOns_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAddons_FSX.CheckedChanged, chkAddons_FS9.CheckedChanged

        'On request, gather and save data for later use.

        lbAirportList.Items.Clear()

        If CType(sender, CheckBox).Checked Then
            listAddons.Clear()
            If sender Is chkAddons_FS9 Then
                ' sVer_Addons must be set before the tree opens because Qualify_File reads it
                ' while the user browses.
                sVer_Addons = "FS9"
                listAddons.AddRange(listAddons_FS9)
            Else
                sVer_Addons = "FSX"
                listAddons.AddRange(listAddons_FSX)
            End If
            If listAddons.Count > 0 AndAlso (MsgBox("Do you wish to use the previous add-on selections?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then listAddons.Clear()
            If listAddons.Count = 0 Then

                'Inquire which airports user wants to add
                TreeView.Initialize()
                TreeView.bTree_Path = True
                TreeView.sTitle = "Choose Add-on Folders"
                TreeView.sInstructions = "Please select the folders containing the " & sVer_Addons & " add-on airports of interest"
                TreeView.sBtnGo = "Continue"
                TreeView.bCheckboxes = True
                TreeView.bFiles = True
                TreeView.pQualify_File = New TreeView.ProcessQualify_Dir(AddressOf Qualify_File)
                TreeView.sFileTemplate = "*.bgl"
                TreeView.ShowTree()  'Automatic iteration throughout all subfolders
                '
                listAddons.AddRange(TreeView.listSelected)
                CType(sender, CheckBox).Checked = listAddons.Count > 0
                If sender Is chkAddons_FS9 Then
                    listAddons_FS9.Clear()
                    listAddons_FS9.AddRange(listAddons)
                Else
                    listAddons_FSX.Clear()
                    listAddons_FSX.AddRange(listAddons)
                End If
            End If
        End If
        EnableControls()

    End Sub

    ''' <summary>
    ''' Tree filter for .bgl files: returns 1 when the file parses as a non-add-on and yields at
    ''' least one airport, reading only the first, 0 otherwise, and -1 when access is denied.
    ''' </summary>
    Private Function Qualify_File(ByRef sPath As String) As Integer

        Dim listTest As New List(Of String)

        Try
            GetAirportInfo(sPath, listTest, False, sVer_Addons, False)
            If listTest.Count > 0 Then Return 1
            Return 0
        Catch ex As UnauthorizedAccessException
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Opens the airport tree over the current list, collects indices of checked items through
    ''' SubsetAirportList, then removes all other items. The removal walks backward between
    ''' consecutive kept indices, so it relies on indices arriving in ascending order. Example: five
    ''' items with kept indices -1, 1 and 3 remove item 4, then 2, then 0.
    ''' </summary>
    Private Sub btnSubset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubset.Click

        listSubset = New List(Of Integer)
        listSubset.Add(-1)
        TreeView.Initialize()
        TreeView.bTree_Airport = True
        TreeView.sTitle = "Airport Subset"
        TreeView.sInstructions = "Please check the countries/regions/cities/airports of interest"
        TreeView.sBtnGo = "Continue"
        TreeView.bCheckboxes = True
        TreeView.pCheckedNode_AP = New TreeView.ProcessCheckedNode_AP(AddressOf SubsetAirportList)
        TreeView.pGetAirportData = New TreeView.GetAirportData(AddressOf GetAirportData)
        TreeView.ShowTree()
        '
        Dim nStart As Integer = listSubset.Count
        ' A count of 1 means only the sentinel is present, so nothing was checked and the list
        ' stays as it is.
        If nStart > 1 Then
            ProgressBar.NewProgressBar_1(lbAirportList.Items.Count - listSubset.Count, "Removing unselected items", "Subset Airport List")
            Dim nEnd As Integer = lbAirportList.Items.Count
            For nStart = listSubset.Count - 1 To 0 Step -1
                ' After a For loop finishes, its variable holds one step past the final value, so
                ' nEnd ends at the kept index and the next pass starts just below it.
                For nEnd = nEnd - 1 To listSubset(nStart) + 1 Step -1
                    lbAirportList.Items.RemoveAt(nEnd)
                    ProgressBar.IncProgressBar_1(1)
                    If AIFP.bAbort Then Exit For
                Next nEnd
                If AIFP.bAbort Then Exit For
            Next nStart
            ProgressBar.CloseProgressBar_1()
        End If

    End Sub

    ''' <summary>
    ''' Tree callback that returns the fields of item nIndex, first stepping to the next item when
    ''' bNext is True; it returns False once nIndex is at the last item, so the last item is
    ''' returned only by a call that steps onto it.
    ''' </summary>
    Private Function GetAirportData(ByRef sReturn() As String, ByRef nIndex As Integer, ByRef bNext As Boolean) As Boolean

        If (nIndex < lbAirportList.Items.Count - 1) Then
            If bNext Then nIndex = nIndex + 1
            sReturn = Split(lbAirportList.Items(nIndex).ToString, "|")
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub lbAirportList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbAirportList.SelectedIndexChanged

        EnableControls()

    End Sub

    Private Sub SubsetAirportList(ByVal nIndex As Integer)
        listSubset.Add(nIndex)
    End Sub

    ''' <summary>
    ''' Removes selected items from highest index to lowest so each removal leaves the indices still
    ''' to be removed unchanged.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click

        'Delete the selected records

        Dim sc As ListBox.SelectedIndexCollection
        Dim nCnt As Integer
        Dim nSel As Integer

        If MsgBox("Please confirm all selected airports are to be deleted.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            sc = lbAirportList.SelectedIndices
            For nCnt = sc.Count - 1 To 0 Step -1
                nSel = sc(nCnt)
                lbAirportList.Items.RemoveAt(nSel)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes the list box items, one per line, as ASCII to AirportList.dat in the program folder,
    ''' replacing its contents; nothing is written when Utilities.BackupFile returns False.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        Dim myFile As System.IO.StreamWriter = Nothing
        Dim sPath As String = Application.StartupPath & "\AirportList.dat"
        Dim sItem As String

        'Record airportlist to file
        If Utilities.BackupFile(sPath) Then
            Try
                myFile = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList.dat", False, System.Text.Encoding.ASCII)
                For Each sItem In lbAirportList.Items
                    myFile.WriteLine(sItem)
                Next sItem
                myFile.Close()
                myFile.Dispose()
                MessageBox_NonModal.MsgBox_NonModal("""AirportList.dat"" saved.", 0, 2000, False)
            Catch ex As Exception
                MsgBox("Unable to save ""AirportList.dat""." & vbCrLf & ex.Message)
            End Try
        End If
        EnableControls()

    End Sub 'btnSave_Click

End Class 'CollectAirports
End Namespace
