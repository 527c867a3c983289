' Edits the airport list used for flight planning. It loads the master or custom pipe-delimited
' airport file into an ICAO-keyed, sorted list. The user can open, create or change one airport in
' the form, and the list is written back with a backup. A second path walks a comma-separated bulk
' file of ICAO, latitude, longitude and elevation lines, either showing one line at a time or
' applying every line through the same update routine. Position and elevation are held in shared
' fields as signed decimal degrees and metres, and are reformatted for display whenever the unit
' radio buttons change. Every applied record is also kept in a separate updates list that is saved
' alongside the main file.
Imports System.IO

Namespace WindowsApplication1
''' <summary>
''' Form state lives in fields rather than being passed between methods, so most methods read and
''' write strICAO, nLat, nLon, strElevM and fError as a side effect.
''' </summary>
Public Class AirportEditor

    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads its bulk-file and
    ''' simulator-version settings; SaveFile sets its fAirportListUpdated flag after a successful
    ''' write.
    ''' </summary>
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Created only when a bulk file is active at load. It fires once after 100 ms so the prompt
    ''' appears after the dialog has drawn, and its handler stops and disposes it.
    ''' </summary>
    Private tmrTimezone As Timer = Nothing
    'Indexes to .dat string elements
    Const AP_ICAO As Int32 = 9
    Const AP_NAME As Int32 = 3
    Const AP_CITY As Int32 = 2
    Const AP_REGION As Int32 = 1
    Const AP_COUNTRY As Int32 = 0
    Const AP_LAT As Int32 = 4
    Const AP_LON As Int32 = 5
    Const AP_ALT As Int32 = 6
    Const AP_FLAG_9 As Int32 = 7
    Const AP_FLAG_X As Int32 = 8
    ''' <summary>
    ''' ParseAPStr compares the split array's upper bound with this value, so a valid list line has
    ''' ten fields, indexed 0 to 9.
    ''' </summary>
    Const AP_SIZE As Int32 = 9
  
    ''' <summary>
    ''' Set by every applied update and cleared on reload, on a successful save or when a bulk
    ''' file is selected; it enables Save and the exit prompt.
    ''' </summary>
    Private fFileChanged As Boolean = False
    'fields
    '   derived from .dat file
    Dim strICAO As String
    ''' <summary>
    ''' Filled from the text boxes, trimmed, just before UpdateAirportList builds a record from
    ''' them.
    ''' </summary>
    Dim strName As String
    Dim strCity As String
    Dim strRegion As String
    Dim strCountry As String
    ''' <summary>
    ''' Elevation in metres, kept as text without the trailing M used in the file; FormatElev
    ''' converts it to feet only for display.
    ''' </summary>
    Dim strElevM As String
    ''' <summary>
    ''' Signed decimal degrees, with south and west negative, as produced by ValidateDDMMmmPos and
    ''' EvaluatePos and read back by GetPosPrefix.
    ''' </summary>
    Dim nLat As Double
    Dim nLon As Double
    '   path name for update file
    Dim strFilePath As String

    'variables re Open & Update
    Dim fNew As Boolean = True
    ''' <summary>
    ''' Index into alBulkList of the line shown, -1 for none. GetAPFileItem steps before reading, so
    ''' -1 with a step of 1 starts at the first line.
    ''' </summary>
    Dim nBulkIndex As Int32 = -1

    ''' <summary>
    ''' Shared error flag set by ValidateDDMMmmPos, ParseAPStr and EvaluatePos and tested by their
    ''' callers right after each call; GetAPFileItem also ends its walk on it.
    ''' </summary>
    Dim fError As Boolean

    'update file listing
    Dim alBulkList As New ArrayList

    'master list / update array lists (for size flexibility)
    Dim alAPList As New ArrayList
    ''' <summary>
    ''' Holds unkeyed pipe-delimited records, at most one per ICAO, because UpdateAirportList drops
    ''' an earlier entry for the same code before appending. alAPList instead holds entries prefixed
    ''' with the ICAO and a percent sign, kept sorted for binary search.
    ''' </summary>
    Dim alUpdates As New ArrayList

    'do all following airports in file
    Dim fDoAll As Boolean = False


    ''' <summary>
    ''' Loads pending updates and the airport list, then picks bulk or single-airport mode from the
    ''' caller's strAirportBulkFirstAP; an empty value or an asterisk means no bulk file, so the
    ''' bulk controls are disabled.
    ''' </summary>
    Private Sub EditAirportList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim fCustom As Boolean
        ' Earlier updates are read back so that the next save rewrites them together with any new
        ' ones.
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Updates.dat") Then
            Dim fnum As StreamReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList-Updates.dat")
            While Not fnum.EndOfStream
                alUpdates.Add(fnum.ReadLine)
            End While
            fnum.Close()
        End If
        rbDDdd.Checked = True
        rbMeters.Checked = True

        fNew = True
        nLat = 0
        nLon = 0
        strElevM = ""

        ' The custom list is used instead of the master whenever it exists.
        fCustom = My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat")


        lblUpdateFile.Enabled = fCustom
        rbMaster.Enabled = False
        rbCustom.Enabled = False
        GetAirportList(fCustom)

        If myCaller.strAirportBulkFirstAP <> "" And myCaller.strAirportBulkFirstAP <> "*" Then

            ' if there's an active APfile, use it

            Dim strSelFile As String = myCaller.strAirportBulkPath

            ' An asterisk path stands for the last bulk file in the Work folder.
            If strSelFile = "*" Then strSelFile = Application.StartupPath & "\Work\Airports_Last.txt"

            If strSelFile <> "" Then GetBulkUpdateFile(strSelFile, myCaller.strAirportBulkFirstAP)


            ' Prefixing a backslash makes InStrRev return the position just after the last
            ' separator of the real path, so Mid yields the file name. For
            ' C:\Work\Airports_Last.txt the match is at 9 and the result is Airports_Last.txt; a
            ' path with no backslash is kept whole.
            tbAPFile.Text = Mid(strSelFile, InStrRev("\" & strSelFile, "\"))

            tmrTimezone = New Timer()
            AddHandler tmrTimezone.Tick, AddressOf TimedMessage
            tmrTimezone.Interval = 100
            tmrTimezone.Start()

        Else
            lblAPFile.Enabled = False
            tbAPFile.Enabled = False
            btnSelect.Enabled = False
            btnNext.Enabled = False
            chkReplace.Enabled = False
        End If

        ' Runs after GetBulkUpdateFile, whose Finally block clears both simulator boxes.
        If myCaller.strLastAirportEdit_FSVer <> "" Then
            chkFS9.Checked = (myCaller.strLastAirportEdit_FSVer = "FS9")
            chkFSX.Checked = (myCaller.strLastAirportEdit_FSVer = "FSX")
        End If
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Stops the timer first so the message shows only once.
    ''' </summary>
    Private Sub TimedMessage(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' allow dialog to display airport name first
        tmrTimezone.Stop()

        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then _
            MsgBox("Select master/custom airport file as necessary and proceed.")

        tmrTimezone.Dispose()
    End Sub

    ''' <summary>
    ''' Recomputes every button state from the form and fields; it is called after nearly every
    ''' change, including each text edit.
    ''' </summary>
    Private Sub EnableButtons()
        Dim fValidFields As Boolean
        'buttons
        'If elevation is 0, the "Elevation" entry will have a value of 0.
        fValidFields = strICAO <> "" And tbLat.Text <> "" And tbLon.Text <> "" And tbElev.Text <> "" And (chkFS9.Checked Or chkFSX.Checked)
        'if APlist not empty, & tt arr created -> btn list else btnApply enabled if fields set
        If myCaller.strAirportBulkFirstAP <> "*" And myCaller.strAirportBulkFirstAP <> "" Then
            ' In bulk mode the names come from the list or stay blank, so only position,
            ' elevation, a simulator box and a loaded bulk file are required.
            btnApply.Enabled = fValidFields And alBulkList.Count > 0
        Else
            btnApply.Enabled = fValidFields And tbName.Text <> "" And tbCity.Text <> "" And tbCountry.Text <> ""
        End If
        btnSave.Enabled = fFileChanged
        ' fValidFields is reused for navigation: Next needs a following line and Previous a
        ' preceding one, relative to nBulkIndex.
        fValidFields = alBulkList.Count > 0 And nBulkIndex >= 0
        btnNext.Enabled = fValidFields And nBulkIndex < alBulkList.Count - 1
        btnPrevious.Enabled = fValidFields And nBulkIndex > 0
        btnDoAll.Enabled = fValidFields And btnApply.Enabled
    End Sub
    ''' <summary>
    ''' Prefixes the record with its ICAO field and a percent sign, so sorting orders entries by
    ''' ICAO and FindICAOInList can binary-search. A record ending in |ABCD becomes ABCD% followed
    ''' by the whole record.
    ''' </summary>
    Private Function MakeAPListItem(ByRef strAP As String) As String
        'this makes the sortable list from the file line
        Dim strElem() As String

        'return list item string
        strElem = Split(strAP, "|")
        Return strElem(AP_ICAO) & "%" & strAP

    End Function

    ''' <summary>
    ''' Rebuilds alAPList from the master or custom file and sorts it. The Finally block clears
    ''' fFileChanged even when the read fails.
    ''' </summary>
    Private Sub GetAirportList(ByVal fCustom As Boolean)
        Dim strFile As String
        Dim fnum As StreamReader = Nothing
        Try
            If fCustom Then
                strFile = "\AirportList-custom.dat"
                ' Setting this radio button can raise rbMaster_CheckedChanged, which also calls
                ' this method.
                rbCustom.Checked = True
            Else
                strFile = "\AirportList.dat"
                rbMaster.Checked = True
            End If
            alAPList.Clear()

            fnum = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & strFile)
            While Not fnum.EndOfStream
                'This is the sortable list
                alAPList.Add(MakeAPListItem(fnum.ReadLine))

            End While
            fnum.Close()
            ' Sorting by the ICAO prefix is what FindICAOInList and the insertion point in
            ' UpdateAirportList rely on.
            alAPList.Sort()
        Catch ex As Exception

            MsgBox("Unable to read file ""AirportList.dat"".." & vbCrLf & ex.Message)


        Finally
            If fnum IsNot Nothing Then fnum.Close()
            fFileChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads every line of the bulk file into alBulkList and shows the first usable line at or
    ''' after the requested airport. Returns True only when the file was read; a missing file or an
    ''' exception leaves False.
    ''' </summary>
    Private Function GetBulkUpdateFile(ByVal strFile As String, ByVal strAP As String) As Boolean

        GetBulkUpdateFile = False

        'read update file
        If My.Computer.FileSystem.FileExists(strFile) Then
            Dim fnum As StreamReader = My.Computer.FileSystem.OpenTextFileReader(strFile)
            Try
                Dim Str As String
                Dim Idx As Int32
                Dim nUpdatePos As Int32 = 0
                alBulkList.Clear()
                While Not fnum.EndOfStream
                    Str = fnum.ReadLine()
                    Idx = alBulkList.Add(Str)
                    ' A later matching line overwrites an earlier one, so the walk starts at the
                    ' last line beginning with the code and a comma. With no match it starts at
                    ' the top.
                    If Str.StartsWith(strAP & ",") Then nUpdatePos = Idx

                End While

                ' Set one before the target, because GetAPFileItem advances before it reads.
                nBulkIndex = nUpdatePos - 1
                GetAPFileItem(1)
                Return True

            Catch ex As Exception
                MsgBox("Unable to load TTools-format airport file """ & tbAPFile.Text & """." & vbCrLf & ex.Message)
            Finally
                If fnum IsNot Nothing Then fnum.Close()
                chkFS9.Checked = False
                chkFSX.Checked = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Clears the boxes and stored fields but leaves strICAO, which the bulk reader and Open set
    ''' themselves.
    ''' </summary>
    Private Sub ClearItems()
        tbICAO.Text = ""
        tbName.Text = ""
        tbCity.Text = ""
        tbRegion.Text = ""
        tbCountry.Text = ""
        tbLat.Text = ""
        tbLon.Text = ""
        tbElev.Text = ""
        tbFSXRef.Text = ""

        strName = ""
        strCity = ""
        strRegion = ""
        strCountry = ""
        nLat = 0
        nLon = 0
        strElevM = ""
    End Sub
    ''' <summary>
    ''' Lets the user choose a bulk file and loads it from its first usable line.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim OFDialog1 As New OpenFileDialog
        Dim strSelFile As String
        'init dialog
        OFDialog1.InitialDirectory = Application.StartupPath & "\Work"
        OFDialog1.Filter = "TTools Airport files (Airports*.txt)|Airports*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
        OFDialog1.FilterIndex = 1
        OFDialog1.RestoreDirectory = True

        If OFDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            strSelFile = OFDialog1.FileName()

            tbAPFile.Text = Mid(strSelFile, InStrRev("\" & strSelFile, "\"))


            ' The integer 1 is passed as the airport key and becomes the string "1", so unless a
            ' line starts with "1," display begins at the first usable line.
            GetBulkUpdateFile(strSelFile, 1)

            EnableButtons()
        End If
    End Sub

    ''' <summary>
    ''' BinarySearch returns the bitwise complement of the insertion point, because no item equals
    ''' the bare key "ICAO%". 0 - result - 1 turns that back into the insertion point, which is the
    ''' first item not below the key. For keys AAAA% and CCCC%, searching CCCC% returns -2, giving
    ''' 1, and that item's prefix is then confirmed.
    ''' </summary>
    Private Function FindICAOInList(ByVal strICAO As String) As String
        ' Returns the index of the airport in the list, if it exists, or -1 if not
        Dim nIndex As Int32 = 0 - alAPList.BinarySearch(strICAO & "%") - 1
        If nIndex < 0 OrElse nIndex >= alAPList.Count Then
            nIndex = -1
        ElseIf Not alAPList.Item(nIndex).startswith(strICAO & "%") Then
            nIndex = -1
        End If
        Return nIndex

    End Function
    ''' <summary>
    ''' Moves through alBulkList by nInc, one line per step, skipping blank lines and lines starting
    ''' with a semicolon or two backslashes. In single-step mode it stops at the first usable line
    ''' and shows it. With fDoAll it applies every line and counts the updates.
    ''' </summary>
    Private Sub GetAPFileItem(ByVal nInc As Int32)
        Dim strTTElems() As String
        Dim strElem As String
        Dim strAirMessage As String = """" & tbAPFile.Text & """ is not a valid flight planning airports file or contains errors."
        Dim APsReplaced As Int32
        Dim strEndMessage As String
        Try
            APsReplaced = 0
            fError = False
            ' The bounds check inside the loop ends the walk in either direction; a parse error
            ' ends it too.
            While nBulkIndex < alBulkList.Count And Not fError
                'look for starting point in bulkupdatefile
                nBulkIndex += nInc
                'Make sure in bounds
                If nBulkIndex < 0 Or nBulkIndex >= alBulkList.Count Then Exit While


                strElem = alBulkList.Item(nBulkIndex)

                'skip comment lines in file
                If strElem <> "" And Mid(strElem, 1, 1) <> ";" And Mid(strElem, 1, 2) <> "\\" Then

                    ClearItems()
                    strTTElems = Split(strElem, ",")
                    ' A bulk line must split into exactly four comma fields: ICAO, latitude,
                    ' longitude and elevation.
                    fError = strTTElems.GetUpperBound(0) <> 3
                    If Not fError Then
                        'check if airport not in list
                        'ICAO may be in array
                        Dim ICAO_index As Object = FindICAOInList(strTTElems(0))
                        ' Airports already listed are skipped unless Replace is ticked. When
                        ' replacing, ParseAPStr first loads names and flags from the list so they
                        ' carry into the updated record.
                        If ICAO_index = -1 Or chkReplace.Checked Then
                            'does airport exist in list?
                            If ICAO_index <> -1 Then ParseAPStr(ICAO_index)


                            tbICAO.Text = strTTElems(0)
                            strICAO = strTTElems(0)

                            nLat = ValidateDDMMmmPos(strTTElems(1), True)
                            If Not fError Then nLon = ValidateDDMMmmPos(strTTElems(2), False)
                            ' Elevation is read up to the first space and divided by 3.28 to get
                            ' metres, so 1234 ft becomes 376.22.
                            strElevM = Format(Val(Trim(Mid(strTTElems(3), 1, InStr(strTTElems(3) & " ", " ")))) / 3.28, "######.00")
                            fError = fError Or Not IsNumeric(strElevM)
                            ' In single-step mode the first usable line ends the loop for display;
                            ' only Do All goes on to apply it.
                            If fError Or Not fDoAll Then
                                Exit While
                            End If

                            strName = Trim(tbName.Text)
                            strCity = Trim(tbCity.Text)
                            strRegion = Trim(tbRegion.Text)
                            strCountry = Trim(tbCountry.Text)
                            ' The names come from the boxes, which ParseAPStr filled for a
                            ' replaced airport and ClearItems emptied for a new one.
                            If Not UpdateAirportList(ICAO_index) Then Exit While
                            APsReplaced += 1

                        End If
                    End If
                End If
            End While

            ' On error the bulk list is dropped, which disables navigation until a file is loaded
            ' again.
            If fError Then
                MsgBox(strAirMessage & "  Error was generated at line " & nBulkIndex + 1 & ".")
                alBulkList.Clear()
                fDoAll = False
            ElseIf fDoAll Then
                MsgBox(CStr(APsReplaced) & " airports updated")
                fDoAll = False
                nBulkIndex = 0
            ElseIf nBulkIndex < 0 Or nBulkIndex >= alBulkList.Count Then
                nBulkIndex -= nInc
                If nBulkIndex = 0 Then
                    strEndMessage = "Beginning"
                Else
                    strEndMessage = "End"
                End If
                MsgBox(strEndMessage & " of TTools file")

            Else
                DisplayPos()

                fNew = False
            End If
        Catch ex As Exception
            MsgBox(strAirMessage & vbCrLf & ex.Message)
        Finally
            EnableButtons()
        End Try

    End Sub

    ''' <summary>
    ''' Parses a degrees-and-minutes position such as S33 56.40000 or N51* 28.65' into signed
    ''' decimal degrees. An optional leading N, S, E, W or minus gives the sign, and degrees end at
    ''' an asterisk or the first space. For S33 56.40000 the result is -(33 + 56.4/60) = -33.94.
    ''' fError is set on bad direction letters or values out of range.
    ''' </summary>
    Private Function ValidateDDMMmmPos(ByVal strPos As String, ByVal fLat As Boolean) As Double
        ' Assume lead character(s), characters are valid for direciton (i.e., W/S for West/South and E/N for East/North)
        Dim nSign As Int32

        strPos = Trim(strPos)
        Dim nIndex As Int32
        Dim nAns As Double
        Dim dir As String

        ' Determine + or -; if lead digit, east/N


        dir = UCase(strPos(0))
        nSign = 1
        If (InStr("0123456789", dir) = 0) Then
            'char must be N, S, E, W or -
            'nSign = +1 for E,N or digit
            fError = (fLat And InStr("NS-", dir) = 0) Or ((Not fLat) And InStr("EW-", dir) = 0)
            If InStr("-WS", dir) <> 0 Then nSign = -1

            strPos = Mid(strPos, 2)
        End If
        If Not fError Then
            'process DDd*mm'ss.ss"
            nIndex = InStr(strPos, "*")

            ' The space form is what FormatPosForFile writes, so list entries parse back through
            ' this path.
            If nIndex = 0 Then nIndex = InStr(strPos, " ")

            Dim strDeg As String = Mid(strPos, 1, nIndex - 1)
            Dim strLess As String = Trim(Mid(strPos, nIndex + 1))


            'trim trailing single quote
            nIndex = Len(strLess) - 1
            ' Drops a trailing minute mark, as in 28.65'.
            If strLess(nIndex) = "'" Then strLess = Mid(strLess, 1, nIndex)

            Dim nVal1 As Int32 = Val(strDeg)
            Dim nVal2 As Double = Val(strLess)

            ' Degrees must be below 90 for latitude or 180 for longitude, and minutes must be from
            ' 0 to below 60.
            fError = Not IsNumeric(strDeg) Or Not IsNumeric(strLess) Or nVal1 < 0 Or fLat And nVal1 >= 90 Or Not fLat And nVal1 >= 180 Or nVal2 < 0 Or nVal2 >= 60
            If Not fError Then nAns = (nVal1 + nVal2 / 60) * nSign

        End If
        Return nAns
    End Function
    ''' <summary>
    ''' Loads an existing airport by ICAO into the form, switching Apply to replace mode and leaving
    ''' bulk navigation.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click

        If tbICAO.Text <> "" Then
            'Existing airport 

            Dim ICAO_index As Object = FindICAOInList(Trim(tbICAO.Text))

            If ICAO_index = -1 Then
                MsgBox("""" & tbICAO.Text & """ is not in the airport list.")
            Else

                ParseAPStr(ICAO_index)

                DisplayPos()
                fNew = False
                nBulkIndex = -1
            End If

            EnableButtons()
        Else
            MsgBox("Please enter an ICAO airport code.")
        End If
    End Sub
    ''' <summary>
    ''' Starts a blank new airport; Apply then refuses any ICAO already listed.
    ''' </summary>
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        ClearItems()
        fNew = True


        EnableButtons()
        nBulkIndex = -1
    End Sub


    ''' <summary>
    ''' Strips the ICAO% key and splits the stored record into its fields.
    ''' </summary>
    Private Function GetAPListItem(ByVal nIndex As Int32) As String()

        'get number in orig order
        Dim strAP As String = alAPList.Item(nIndex)
        Return Split(Mid(strAP, InStr(strAP, "%") + 1), "|")
    End Function

    ''' <summary>
    ''' Fills the form and the position and elevation fields from list entry nIndex. Returns False,
    ''' after a message, when the entry does not have ten fields or its altitude is malformed.
    ''' </summary>
    Private Function ParseAPStr(ByVal nIndex As Int32) As Boolean
        
        If nIndex >= 0 And nIndex < alAPList.Count Then
            Dim strAPElem() As String = GetAPListItem(nIndex)
            fError = strAPElem.GetUpperBound(0) <> AP_SIZE
            If Not fError Then

                strICAO = strAPElem(AP_ICAO)

                'Other fields
                tbName.Text = strAPElem(AP_NAME)
                tbCity.Text = strAPElem(AP_CITY)
                tbRegion.Text = strAPElem(AP_REGION)
                tbCountry.Text = strAPElem(AP_COUNTRY)
                'T/F
                chkFS9.Checked = (strAPElem(AP_FLAG_9) <> "")
                If Len(strAPElem(AP_FLAG_9)) > 1 Then
                    tbFSXRef.Text = strAPElem(AP_FLAG_9)
                Else
                    tbFSXRef.Text = ""
                End If
                chkFSX.Checked = (strAPElem(AP_FLAG_X) <> "")
                nLat = ValidateDDMMmmPos(strAPElem(AP_LAT), True)
                nLon = ValidateDDMMmmPos(strAPElem(AP_LON), False)

                'remove letters from altitude, but allow for commas if input in meters
                Dim strElevM = strAPElem(AP_ALT)
                ' The local strElevM shadows the field, which is why the result is stored through
                ' Me. Every character but the last must be a digit, point or comma.
                Dim strNum As String = "0123456789.,"
                Dim nPos As Int32
                For nPos = 0 To Len(strElevM) - 2
                    fError = (InStr(strNum, strElevM(nPos)) = 0)
                    If fError Then Exit For
                Next
                If Not fError Then
                    ' After a full pass nPos is the last index, which must hold M; for 450M the
                    ' loop covers 0 to 2, ends at 3, and stores 450.
                    fError = (strElevM(nPos) <> "M")
                    Me.strElevM = Mid(strElevM, 1, nPos)
                End If
            End If
            If fError Then
                MsgBox("The airport list entry for """ & strICAO & """ appears to be corrupt.")
            End If
        Else
            fError = True

        End If
        Return Not fError
    End Function
    ''' <summary>
    ''' Shows blank positions until an airport code is set; elevation is always reformatted.
    ''' </summary>
    Private Sub DisplayPos()
        If strICAO <> "" Then
            tbLat.Text = FormatPos(nLat, True)
            tbLon.Text = FormatPos(nLon, False)
        Else
            tbLat.Text = ""
            tbLon.Text = ""

        End If
        tbElev.Text = FormatElev(strElevM)
    End Sub


    ''' <summary>
    ''' Builds the display text from the nLat or nLon field chosen by fLat, in decimal degrees,
    ''' degrees and decimal minutes, or degrees, minutes and seconds, following the radio buttons.
    ''' </summary>
    Private Function FormatPos(ByVal nDDdd As Double, ByVal fLat As Boolean) As String
        'format pos to DD-MM[-.mm]mm'SS.SS", depending on rb selection
        Dim nDegrees As Int32
        Dim strPos As String
        If fLat Then
            nDDdd = nLat
        Else
            nDDdd = nLon
        End If
        If rbDDdd.Checked Then
            ' Decimal form keeps the sign instead of a letter, so -33.94 shows as -33.94*.
            strPos = Format(nDDdd, "#00.####") & "*"
        Else
            strPos = GetPosPrefix(nDDdd, fLat)

            nDDdd = Math.Abs(nDDdd)
            nDegrees = Int(nDDdd)
            If rbDDMM.Checked Then
                strPos = CStr(strPos & Format(nDegrees, "#00") & "* " & Format((nDDdd - nDegrees) * 60, "00.0000") & "'")
            Else
                ' For -33.94: 0.94 degrees gives 56.4 minutes, so 56 minutes and 24.00 seconds,
                ' shown as S33* 56' 24.00".
                Dim nLessSec As Double = (nDDdd - nDegrees) * 60
                Dim nMin As Int32 = Int(nLessSec)
                Dim nSec As Double = (nLessSec - nMin) * 60
                strPos = CStr(strPos & Format(nDegrees, "#00") & "* " &
                              Format(nMin, "00") & "' " & Format(nSec, "00.00") & """")
            End If
        End If
        Return strPos
    End Function

    ''' <summary>
    ''' Stored metres are shown in feet (times 3.28, one decimal) or metres (two decimals); 100 m
    ''' shows as 328.0 ft.
    ''' </summary>
    Private Function FormatElev(ByVal strElev As String) As String

        'could be blank for new entry
        If strElev <> "" Then
            If rbFeet.Checked Then
                strElev = Format(Val(strElev) * 3.28, "######.0")
            Else
                strElev = Format(Val(strElev), "######.00")
            End If
        End If
        Return strElev
    End Function

    ''' <summary>
    ''' Produces the same degrees and decimal-minutes text as the DDMM branch of FormatPos, but for
    ''' the value passed in.
    ''' </summary>
    Private Function FormatDDMMmm(ByVal nDDdd As Double, ByVal fLat As Boolean) As String
        Dim nDeg As Int32
        Dim strNew As String
        strNew = GetPosPrefix(nDDdd, fLat)
        nDDdd = Math.Abs(nDDdd)
        nDeg = Int(nDDdd)
        Return strNew & Format(nDeg, "#00") & "* " & Format((nDDdd - nDeg) * 60, "00.0000") & "'"
    End Function

    ''' <summary>
    ''' Produces the same degrees, minutes and seconds text as the last branch of FormatPos, but for
    ''' the value passed in.
    ''' </summary>
    Private Function FormatDDMMSSss(ByVal nDDdd As Double, ByVal fLat As Boolean) As String
        Dim nDeg As Int32
        Dim nMin As Int32
        Dim nSec As Double
        Dim strNew As String
        strNew = GetPosPrefix(nDDdd, fLat)
        nDDdd = Math.Abs(nDDdd)
        nDeg = Int(nDDdd)
        Dim nLessSec As Double = (nDDdd - nDeg) * 60
        nMin = Int(nLessSec)
        nSec = (nLessSec - nMin) * 60
        Return strNew & Format(nDeg, "#00") & "* " & Format(nMin, "00") & "' " & Format(nSec, "00.00") & """"
    End Function

    ''' <summary>
    ''' Zero counts as north or east.
    ''' </summary>
    Private Function GetPosPrefix(ByRef nPos As Double, ByVal flat As Boolean) As String
        If flat Then
            If nPos < 0 Then
                GetPosPrefix = "S"
            Else
                GetPosPrefix = "N"
            End If
        Else
            If nPos < 0 Then
                GetPosPrefix = "W"
            Else
                GetPosPrefix = "E"
            End If
        End If
    End Function

    ''' <summary>
    ''' Parses typed positions in up to three numeric segments: degrees, then minutes, then seconds,
    ''' each at most 59 after the first. A segment with a decimal point ends the parse. A leading -,
    ''' S or W makes the result negative, and failure returns 1000. For N51* 28.65' the degrees give
    ''' 51 and the minutes add 28.65/60, giving 51.4775.
    ''' </summary>
    Private Function EvaluatePos(ByVal strPos As String, ByVal nMax As Int32, ByVal strLead As String) As Double
        'Evaluates string in any format and returns a Double. If formatted correctly,
        'DDMMSS.SS, DDMMmm.mmmm or DDdddd.ddddd, remove punctuation and punctuate before evaluation.
        'Set fErr=true for entry error
        'return 1000 if error

        '1. find lead value
        Dim strChar As String
        Dim nPos As Int32
        Dim nSignPost1 As Int32
        Dim fNegative As Boolean
        Dim nCharPos As Int32 = InStr(strPos, ",")

        ' Only the first comma becomes a decimal point.
        If nCharPos <> 0 Then
            'decimal are none-plussed
            strPos = Mid(strPos, 1, nCharPos - 1) & "." & Mid(strPos, nCharPos + 1)
        End If

        strPos = Trim(strPos)

        nPos = 1
        strChar = UCase(Mid(strPos, 1, 1))
        If Not IsNumeric(strChar) Then
            nPos += 1
        End If

        fError = True
        ' fError stays True unless the parse reaches the end of the text.
        fNegative = (strChar = "-") Or (strChar = "S") Or (strChar = "W")

        ' A leading letter is accepted only if it is valid for the axis, for example N or S for
        ' latitude, or is a plus or minus sign.
        If nPos = 1 Or InStr(strLead & "+-", strChar) <> 0 Then
            'if char 1 or character not valid for that direction after
            strPos = Trim(Mid(strPos, nPos)) & "|"
            'fn pos is index of first character past number
            nPos = 1
            ' The length includes the pipe sentinel, so reaching it means all the input was used.
            nSignPost1 = Len(strPos)

            Dim nLen As Int32
            Dim nVal As Double
            Dim nSeg As Int32 = 1
            Dim fFinalIn As Boolean = False
            'Get DD, MM, SS until done or error
            While (nPos < nSignPost1 And Not fFinalIn)
                nLen = 0
                'read until anything but nos
                While True
                    strChar = strPos(nPos + nLen - 1)
                    If InStr("0123456789.", strChar) = 0 Then Exit While
                    ' A decimal point marks this segment as the last one.
                    fFinalIn = fFinalIn Or strChar = "." Or strChar = ","
                    nLen += 1

                End While
                If nLen = 0 Then Exit While
                nVal = Val(Mid(strPos, nPos, nLen))
                'increment remaining point to next terminator char
                nPos = nPos + nLen
                ' The function name itself serves as the running total across segments.
                Select Case nSeg
                    Case 1
                        'error if exceed nMax for type, else this becomes answer (DD.ddddd)
                        If nVal >= nMax Then Exit While
                        EvaluatePos = nVal
                    Case 2
                        If nVal > 59 Then Exit While
                        EvaluatePos = EvaluatePos + nVal / 60
                    Case 3
                        If nVal > 59 Then Exit While
                        EvaluatePos = EvaluatePos + nVal / 3600
                    Case Else
                        Exit While
                End Select
                'Increment for next segment: <no>" " ' "
                If InStr("*'""", strPos(nPos - 1)) <> 0 Then nPos = nPos + 1
                'if no more characters, finish. ok DD-only position
                If nPos >= nSignPost1 Then
                    ' Success is only declared here, once every character has been consumed.
                    fError = False
                    Exit While
                End If
                'Find the end of any secondary delimiters
                nLen = 0
                ' Skips spaces and other punctuation between segments, stopping at the next digit
                ' or letter.
                While (nPos + nLen) < nSignPost1
                    strChar = UCase(Mid(strPos, nPos + nLen, 1))
                    If InStr("0123456789.ABCDEFGHIJKLMNOPQRSTUVWXYZ", strChar) <> 0 Then Exit While
                    nLen += 1
                End While
                nPos = nPos + nLen
                'if terminator char not found, exit:
                If InStr("0123456789.*'""", strChar) = 0 Then Exit While
                ' Go to next segment
                nSeg += 1
            End While
        End If

        If fError Then
            Return 1000
        ElseIf fNegative Then
            Return -(EvaluatePos)
        Else
            Return EvaluatePos
        End If
    End Function

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The ICAO must match the one loaded or typed, so an edit cannot retarget an existing
        ' record. Positions are re-parsed here, and the 1000 that EvaluatePos returns on failure
        ' is caught by the test against 180.
        If tbICAO.Text <> strICAO Then
            MsgBox("The ICAO identifier of an airport may not be changed")
            tbICAO.Text = strICAO

        ElseIf EvaluatePos(tbLat.Text, 90, "NS") > 180 Or EvaluatePos(tbLon.Text, 180, "EW") > 180 Then
            MsgBox("One or both of ""Latitude"" and ""Longitude"" are still invalid.")

        Else
            ' find and review record in APList if it exists
            Dim ICAO_index As Object = FindICAOInList(tbICAO.Text)
            ' only test for new airports
            If fNew And ICAO_index <> -1 Then
                ' A new airport may not reuse a listed code; in replace mode the found index is
                ' passed on and that entry is overwritten.
                MsgBox("""" & strICAO & """ is already in the airport list.")
            Else
                strName = Trim(tbName.Text)
                strCity = Trim(tbCity.Text)
                strRegion = Trim(tbRegion.Text)
                strCountry = Trim(tbCountry.Text)

                ' Reads the stored nLat, nLon and strElevM, which the LostFocus handlers keep in
                ' step with the boxes.
                UpdateAirportList(ICAO_index) ' internal for now

            End If
        End If
        EnableButtons()

    End Sub
    Private Function xUpdateAirportList(ByVal iItem As Long)
        ' not used; included for reference
        'write all updates to memory work file but don't replace airportlist.dat

        Dim strElem() As String
        Dim nPosNewRecord As Int32
        Dim fNewCountry As Boolean = False
        Dim nPosCity As Int32
        Dim strList As String = ""
        Try
            If iItem <> 0 Then
                ' remove old record and line delimiter
                nPosNewRecord = InStr(Mid(strList, CInt(iItem)), vbCrLf)

                strList = Mid(strList, 1, iItem - 1) & Mid(strList, iItem + nPosNewRecord + 1)
            End If
            strCountry = UCase(strCountry(0)) & Mid(strCountry, 2)
            If strRegion <> "" Then
                strRegion = UCase(strRegion(0)) & Mid(strRegion, 2)
            End If
            strCity = UCase(strCity(0)) & Mid(strCity, 2)
            strName = UCase(strName(0)) & Mid(strName, 2)

            Dim nPos As Int32 = 1
            Dim nLenAPList As Int32 = Len(strList)
            Dim strFieldVal As String
            Dim nCase As Int32 = 1
            While nPos < nLenAPList
                If nCase <= 2 Then
                    If strCountry = "" Then
                        nCase = 3
                    Else
                        If nCase = 1 Then
                            strFieldVal = strCountry
                        Else
                            strFieldVal = strRegion
                        End If
                        nPosNewRecord = InStr(Mid(strList, nPos), "|" & strFieldVal & "|")
                        If nPosNewRecord <> 0 Then
                            'New region has been found; back up to last crlf for start of record
                            nPos = InStrRev(vbCrLf & Mid(strList, 1, nPos + nPosNewRecord - 1), vbCrLf)
                        Else
                            'either new region in different country (.DAT is <country><region>) or 
                            'first record for this region, in which case region remains as is.
                            nCase = 3
                        End If
                    End If
                End If
                nPosNewRecord = InStr(Mid(strList, nPos) & vbCrLf, vbCrLf)

                strElem = Split(Mid(strList, nPos, nPosNewRecord - 1), "|")

                ' blank line is eof
                fError = strElem.GetUpperBound(0) <> 9
                If fError Then Exit While
                'position of the next record
                nPosCity = nPos + nPosNewRecord + 1
                'case 3 existing record, may not be last in prev. region
                If nCase > 2 Then
                    'compare country, region, city or airport name to establish position of new record
                    If strElem(0) > strCountry Then
                        fNewCountry = True
                    ElseIf strCountry = "" Or strElem(0) = strCountry Then
                        If strElem(1) > strRegion Then
                            fNewCountry = True
                        ElseIf strRegion = "" Or strElem(1) = strRegion Then
                            If strElem(2) > strCity Then
                                fNewCountry = True
                            ElseIf strCity = "" Or strElem(2) = strCity Then
                                If strElem(Me.Name) > strName Then
                                    fNewCountry = True
                                End If
                            End If
                        End If
                    End If
                    If fNewCountry Then
                        'Pause at place where replacement record should go
                        Dim strNew As String = "", strNewFS As String = ""
                        'if strcountry="", region, city, name will not exist either
                        If chkFS9.Checked Then
                            strNew = Trim(tbFSXRef.Text)
                            If strNew = "" Then strNew = "*"
                        End If
                        If chkFSX.Checked Then strNewFS = "*"
                        If strCountry = "" Then strCountry = "-"
                        If strRegion = "" Then strRegion = "-"
                        If strCity = "" Then strCity = "-"
                        If strName = "" Then strName = "-"
                        Dim strFields() As String = {strCountry, strRegion, strCity, strName, "", "", "", strNew, strNewFS, ""}
                        strFields(AP_ICAO) = strICAO
                        strFields(AP_LAT) = FormatPosForFile(nLat, True)
                        strFields(AP_LON) = FormatPosForFile(nLon, False)
                        strFields(AP_ALT) = strElevM & "M"

                        ' insert new record before remainder of current record
                        strList = Mid(strList, 1, nPos - 1) & Join(strFields, "|") & vbCrLf & Mid(strList, nPos)

                        fFileChanged = True
                        Exit While
                    Else
                        nPos = nPosCity
                    End If
                ElseIf nCase = 1 And strElem(0) = strCountry Or nCase = 2 And strElem(1) = strRegion Then
                    nCase += 1
                Else
                    nPos = nPosCity

                End If
            End While

            If fError Then
                MsgBox("The ""AirportList.dat"" item for """ & strICAO & """ appears to be corrupt.")
            End If

            xUpdateAirportList = fError
        Catch ex As Exception
            MsgBox("Unable to update the airport list." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces or inserts one airport in alAPList and records it in alUpdates. The first letters
    ''' of country, region, city and name are capitalised, and empty fields become a dash. The other
    ''' fields come from the form state. As shown, it always returns True.
    ''' </summary>
    Private Function UpdateAirportList(ByVal nIndex As Long)
        Dim strNew, strNewFS As String

        If strCountry <> "" Then strCountry = UCase(strCountry(0)) & Mid(strCountry, 2)
        If strRegion <> "" Then strRegion = UCase(strRegion(0)) & Mid(strRegion, 2)
        If strCity <> "" Then strCity = UCase(strCity(0)) & Mid(strCity, 2)
        If strName <> "" Then strName = UCase(strName(0)) & Mid(strName, 2)


        ' find and review record in APList if it exists. fdoall forces update

        If nIndex <> -1 Then
            'remove existing
            alAPList.RemoveAt(nIndex)
        Else
            ' find post pointer
            nIndex = 0 - alAPList.BinarySearch(strICAO) - 1
        End If

        ' nIndex is now the slot for the record: the removed entry's place, or the insertion point
        ' recovered from the complement that BinarySearch returns for a new code.
        strNew = ""
        strNewFS = ""

        ' The FS9 column holds the reference text, or an asterisk when none is given; the FSX
        ' column holds an asterisk when ticked.
        If chkFS9.Checked Then
            strNew = Trim(tbFSXRef.Text)
            If strNew = "" Then strNew = "*"
        End If
        If chkFSX.Checked Then strNewFS = "*"
        If strCountry = "" Then strCountry = "-"
        If strRegion = "" Then strRegion = "-"
        If strCity = "" Then strCity = "-"
        If strName = "" Then strName = "-"

        ' create line item
        ' format to add to data list
        Dim strList() As String = {strCountry, strRegion, strCity, strName, "", "", "", strNew, strNewFS, ""}
        ' Positions are written as prefix, degrees, a space and minutes, the form
        ' ValidateDDMMmmPos reads back.
        strList(AP_ICAO) = strICAO
        strList(AP_LAT) = FormatPosForFile(nLat, True)
        strList(AP_LON) = FormatPosForFile(nLon, False)
        strList(AP_ALT) = strElevM & "M"


        Dim strListItem As String = Join(strList, "|")

        'if repositioning item is last
        If nIndex >= alAPList.Count Then
            ' Inserting at the same slot keeps the list sorted, since the ICAO key is unchanged.
            alAPList.Add(MakeAPListItem(strListItem))
        Else

            alAPList.Insert(nIndex, MakeAPListItem(strListItem))
        End If

        'remove update, but only if replacement update
        Dim nUpdIndex As Int32
        ' alUpdates holds unkeyed records, so the ICAO is at field 9; an earlier update for the
        ' same airport is replaced by the new one.
        For nUpdIndex = 0 To alUpdates.Count - 1
            Dim updateelem() As String = Split(alUpdates.Item(nUpdIndex), "|")
            'ICAO
            If updateelem(AP_ICAO) = strICAO Then Exit For
        Next
        If nUpdIndex < alUpdates.Count Then alUpdates.RemoveAt(nUpdIndex)
        alUpdates.Add(strListItem)

        fFileChanged = True

        If Not fDoAll Then
            MsgBox("Airport saved/updated")
        End If

        Return True


    End Function

    ''' <summary>
    ''' Formats a signed position as prefix, degrees and minutes to five decimals; 51.4775 gives N51
    ''' 28.65000.
    ''' </summary>
    Private Function FormatPosForFile(ByVal nPos As Double, ByVal fLat As Boolean) As String

        'formatted to DD<space>MM.mmmm for flight planning use
        Dim nDeg As Int32
        Dim strNew As String
        strNew = GetPosPrefix(nPos, fLat)
        nPos = Math.Abs(nPos)
        nDeg = Int(nPos)
        Return strNew & Format(nDeg, "#00") & " " & Format((nPos - nDeg) * 60, "00.00000")
    End Function

    ''' <summary>
    ''' Writes the master or custom list and then the updates file, each after renaming the previous
    ''' .dat to .bak. fFileChanged is cleared only if both writes finish, which btnSave relies on to
    ''' decide whether to close.
    ''' </summary>
    Private Sub SaveFile(ByVal fCustom As Boolean)
        Dim strFile As String
        Dim strList As StreamWriter

        ' Write the modified master or custom file, keeping a backup of the previous one
        If fCustom Then
            strFile = Application.StartupPath & "\AirportList-custom"
        Else
            strFile = Application.StartupPath & "\AirportList"
        End If
        ' Only one backup generation is kept; the older .bak is deleted first.
        If My.Computer.FileSystem.FileExists(strFile & ".bak") Then My.Computer.FileSystem.DeleteFile(strFile & ".bak")
        If My.Computer.FileSystem.FileExists(strFile & ".dat") Then My.Computer.FileSystem.RenameFile(strFile & ".dat", Mid(strFile, InStrRev(strFile, "\") + 1) & ".bak")
        strList = My.Computer.FileSystem.OpenTextFileWriter(strFile & ".dat", False)
        Try
            'Convert lookup list to unformatted list:
            Dim nIndex As Int32
            ' Strips the ICAO% keys in place, so the file is sorted by whole record, which begins
            ' with the country field.
            For nIndex = 0 To (alAPList.Count - 1)
                strFile = alAPList(nIndex)
                alAPList(nIndex) = Mid(strFile, InStr(strFile, "%") + 1)
            Next
            alAPList.Sort()

            For Each item As String In alAPList
                strList.WriteLine(item)
            Next
            strList.Close()

            'Write updates to update file
            strFile = Application.StartupPath & "\AirportList-Updates"
            ' The updates file keeps its own single backup in the same way.
            If My.Computer.FileSystem.FileExists(strFile & ".bak") Then My.Computer.FileSystem.DeleteFile(strFile & ".bak")
            If My.Computer.FileSystem.FileExists(strFile & ".dat") Then My.Computer.FileSystem.RenameFile(strFile & ".dat", Mid(strFile, InStrRev(strFile, "\") + 1) & ".bak")
            strList = My.Computer.FileSystem.OpenTextFileWriter(strFile & ".dat", False)

            For Each item As String In alUpdates
                strList.WriteLine(item)
            Next
            strList.Close()
            MsgBox("Updated airport lists saved.")
            ' Tells the calling planner that the airport list on disk has changed.
            myCaller.fAirportListUpdated = True
            fFileChanged = False

        Catch ex As Exception
            MsgBox("Unable to write file """ & strFile & ".dat""." & vbCrLf & ex.Message)
        Finally
            If strList IsNot Nothing Then strList.Close()

        End Try
    End Sub
    ''' <summary>
    ''' Closes only when SaveFile cleared fFileChanged, meaning the save completed.
    ''' </summary>
    Private Sub btnSaveAndExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveFile(rbCustom.Checked)
        If Not fFileChanged Then Me.Close()
    End Sub
    ''' <summary>
    ''' Asks before discarding unsaved changes.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If fFileChanged Then

            If MsgBox("Changes made to the file will not been saved. Exit anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

        End If
        Me.Close()
    End Sub


    ''' <summary>
    ''' Redisplays position and elevation in the newly chosen units from the stored fields, so no
    ''' precision is lost by switching.
    ''' </summary>
    Private Sub rbDDdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDMS.CheckedChanged, rbDDdd.CheckedChanged, rbFeet.CheckedChanged, rbFeet.CheckedChanged, rbMeters.CheckedChanged
        ' reformat pp position strings
        DisplayPos()

        EnableButtons()
    End Sub

    ''' <summary>
    ''' Stores the code in upper case, which Apply and the list lookups compare against.
    ''' </summary>
    Private Sub tbICAO_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbICAO.LostFocus
        strICAO = UCase(tbICAO.Text)
        tbICAO.Text = strICAO
    End Sub

    ''' <summary>
    ''' Accepts the parsed value only when it is below 90, which also rejects the 1000 error value,
    ''' and then redisplays it in the chosen format.
    ''' </summary>
    Private Sub tbLat_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbLat.LostFocus
        If tbLat.Text <> "" Then
            Dim nTemp As Double = EvaluatePos(tbLat.Text, 90, "NS")
            If nTemp < 90 Then
                nLat = nTemp
                tbLat.Text = FormatPos(nLat, True)
            Else
                MsgBox("Latitude is invalid")

            End If
        End If
    End Sub

    Private Sub tbLon_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbLon.LostFocus
        If tbLon.Text <> "" Then
            Dim nTemp As Double = EvaluatePos(tbLon.Text, 180, "EW")
            If nTemp < 180 Then
                nLon = nTemp
                tbLon.Text = FormatPos(nLon, False)
            Else
                MsgBox("Longitude is invalid")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores metres from the entry; in feet mode 1000 becomes 304.88 m and is shown back as
    ''' 1000.0.
    ''' </summary>
    Private Sub tbElev_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbElev.LostFocus
        Dim nElev As Double
        If tbElev.Text <> "" Then
            nElev = Val(tbElev.Text)
            If rbFeet.Checked Then nElev = nElev / 3.28

            strElevM = Format(nElev, "#####.00")

            tbElev.Text = FormatElev(strElevM)
        End If
    End Sub


    ''' <summary>
    ''' Runs for both radio buttons. Cancel flips the selection back. Yes saves to the list that was
    ''' selected before the switch: rbMaster now being checked means the custom list was the one
    ''' being edited.
    ''' </summary>
    Private Sub rbMaster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged, rbMaster.CheckedChanged
        If fFileChanged Then
            Select Case MsgBox("Save changes already entered?", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    If rbMaster.Checked Then
                        rbCustom.Checked = True
                    Else
                        rbMaster.Checked = True
                    End If
                Case MsgBoxResult.Yes
                    SaveFile(rbMaster.Checked)
            End Select
        End If


        ' Reloading also clears fFileChanged, so changes not saved here are discarded.
        GetAirportList(rbCustom.Checked)
    End Sub
    ' Bulk processing
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        GetAPFileItem(1)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        GetAPFileItem(-1)
    End Sub

    ''' <summary>
    ''' Restarts from the top of the bulk file and applies every usable line; GetAPFileItem resets
    ''' the flag afterwards.
    ''' </summary>
    Private Sub btnDoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoAll.Click
        fDoAll = True
        nBulkIndex = -1
        GetAPFileItem(1)
    End Sub

    Private Sub tbName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbName.TextChanged, tbCountry.TextChanged, tbCity.TextChanged, tbRegion.TextChanged, tbICAO.TextChanged, tbLon.TextChanged, tbLat.TextChanged, tbElev.TextChanged
        ' enable buttons whenever any value change is detected.
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Remembers the last simulator choice for the next session, with FS9 taking precedence when
    ''' both are ticked.
    ''' </summary>
    Private Sub chkFS9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFS9.CheckedChanged, chkFSX.CheckedChanged, chkReplace.CheckedChanged
        If chkFS9.Checked Then
            myCaller.strLastAirportEdit_FSVer = "FS9"
        ElseIf chkFSX.Checked Then
            myCaller.strLastAirportEdit_FSVer = "FSX"
        End If
        EnableButtons()
    End Sub
End Class
End Namespace
