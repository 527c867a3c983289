' Edits entries of the planner's shared airport list, one airport at a time or by stepping through
' a bulk file whose lines hold ICAO, latitude, longitude and elevation in feet. Each applied edit
' goes straight into FlightPlanner.listAirportList and is also kept in listUpdates, which SaveFile
' writes to AirportList-Updates.dat. IATA changes also update the sorted listICAO_IATA table,
' written to ICAO-IATA.dat. Positions are held as signed decimal degrees in nLat/nLon and
' elevation as a metre string in sElevM; DisplayPos renders them in the chosen units and the
' LostFocus handlers parse typed text back. Module fields such as bError, nBulkIndex and bDoAll
' pass state between the parsers, GetAPFileItem and UpdateAirportList, so bError is only
' meaningful right after a parse call.
Option Explicit On
Option Strict On

Imports System.Math
Imports System.IO
Imports System.Text

Namespace AI_Flight_Planner
Public Class AirportEditor
    Inherits System.Windows.Forms.Form

    Public myCaller As FlightPlanner

    ''' <summary>
    ''' Column indexes into a "|"-separated airport record. UpdateAirportList writes a record in
    ''' this order and ParseAPStr reads it back, so both depend on these values. APLIST_SIZE is the
    ''' number of columns.
    ''' </summary>
    Private Const APLIST_ICAO = 9
    Private Const APLIST_IATA = 10
    Private Const APLIST_NAME = 3
    Private Const APLIST_CITY = 2
    Private Const APLIST_REGION = 1
    Private Const APLIST_COUNTRY = 0
    Private Const APLIST_LAT = 4
    Private Const APLIST_LON = 5
    Private Const APLIST_ELEV = 6
    Private Const APLIST_FLAG_9 = 7
    Private Const APLIST_FLAG_X = 8
    Private Const APLIST_SIZE = 11
    ''' <summary>
    ''' One-shot timer started by Load in bulk mode so that its prompt appears only after Load has
    ''' returned.
    ''' </summary>
    Private tmrTimezone As Timer = Nothing

    ''' <summary>
    ''' True once an edit has been added to listUpdates and not yet saved. It enables Save and makes
    ''' Exit ask before discarding.
    ''' </summary>
    Private bFileChanged As Boolean = False
    Private sICAO As String
    Private sNewIATA As String
    ''' <summary>
    ''' IATA code of the loaded record. btnApply compares the text box against it to detect an IATA
    ''' change.
    ''' </summary>
    Private sOldIATA As String
    Private sName As String
    Private sCity As String
    Private sRegion As String
    Private sCountry As String
    Private sElevM As String
    ''' <summary>
    ''' Signed decimal degrees: north and east are positive, south and west are negative.
    ''' </summary>
    Private nLat As Double
    Private nLon As Double
    Private sFilePath As String
    ''' <summary>
    ''' True while the form holds a new airport rather than one loaded from the list. btnApply then
    ''' refuses an ICAO that already exists.
    ''' </summary>
    Private bNew As Boolean = True
    Private nBulkIndex As Integer = -1
    ''' <summary>
    ''' Error flag shared by ValidateDDMMmmPos, EvaluatePos, ParseAPStr and GetAPFileItem. Each of
    ''' them sets or overwrites it.
    ''' </summary>
    Private bError As Boolean
    Private listBulkAPs As New List(Of String)
    ''' <summary>
    ''' Full records edited in this session, at most one per ICAO, because UpdateAirportList
    ''' replaces an earlier entry for the same airport.
    ''' </summary>
    Private listUpdates As New List(Of String)
    ''' <summary>
    ''' Lines of the form "ICAO,IATA", kept in sorted order so that UpdateAirportList can locate
    ''' them with BinarySearch.
    ''' </summary>
    Private listICAO_IATA As New List(Of String)
    ''' <summary>
    ''' When True, GetAPFileItem applies every eligible bulk line in one pass instead of stopping at
    ''' the first one.
    ''' </summary>
    Private bDoAll As Boolean = False
    ''' <summary>
    ''' fThisIATAChanged marks the record being applied. bIATAChanged stays set until the form
    ''' closes, so SaveFile knows to rewrite ICAO-IATA.dat.
    ''' </summary>
    Private bIATAChanged As Boolean = False
    Private fThisIATAChanged As Boolean = False
    ''' <summary>
    ''' Set while rbMaster_CheckedChanged restores the previous radio choice, so the CheckedChanged
    ''' events that the restore raises are ignored.
    ''' </summary>
    Private bListSwitchReverting As Boolean = False

    Private Sub EditAirportList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim bMaster As Boolean
        Dim sr As StreamReader

        ' Earlier unsaved-session updates are loaded so that saving rewrites the complete updates
        ' file, not only this session's edits.
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Updates.dat") Then

            sr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList-Updates.dat")
            Do While Not sr.EndOfStream : listUpdates.Add(sr.ReadLine) : Loop
            sr.Close()

        End If

        ' This file is opened without an existence check, so Load throws if ICAO-IATA.dat is
        ' absent.
        sr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\ICAO-IATA.dat", Encoding.ASCII)
        Do While Not sr.EndOfStream : listICAO_IATA.Add(sr.ReadLine) : Loop
        sr.Close() : sr.Dispose()

        rbDDdd.Checked = True
        rbMeters.Checked = True
        bNew = True
        nLat = 0
        nLon = 0
        sElevM = ""
        ' The master/custom choice is offered only when a custom list file exists; otherwise both
        ' radio buttons stay disabled.
        bMaster = My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat")
        lblUpdateFile.Enabled = bMaster
        rbMaster.Enabled = bMaster
        rbCustom.Enabled = bMaster
        rbMaster.Checked = FlightPlanner.bUseMasterAirportList

        ' With a non-empty sAirportEditFirstDes, GetBulkUpdateFile keeps only the bulk lines whose
        ' ICAO appears in that comma list.
        If FlightPlanner.sAirportEditBulkPath <> "" Then GetBulkUpdateFile(FlightPlanner.sAirportEditBulkPath, FlightPlanner.sAirportEditFirstDes)
        ' Bulk mode is used only when more than one line was loaded. With a single line, the code
        ' falls through to single-airport mode.
        If listBulkAPs.Count > 1 Then

            tbAPFile.Text = FlightPlanner.GetLastElement(FlightPlanner.sAirportEditBulkPath)
            tmrTimezone = New Timer
            AddHandler tmrTimezone.Tick, AddressOf TimedMessage
            tmrTimezone.Interval = 100
            tmrTimezone.Start()

            If FlightPlanner.sLastAirportEdit_FSVer <> "" Then

                chkFS9.Checked = (FlightPlanner.sLastAirportEdit_FSVer = "FS9")
                chkFSX.Checked = (FlightPlanner.sLastAirportEdit_FSVer = "FSX")

            End If

        Else

            ' The leading comma is removed only here. GetBulkUpdateFile received the string before
            ' this strip, when it may still have begun with a comma.
            If FlightPlanner.sAirportEditFirstDes.StartsWith(",") Then FlightPlanner.sAirportEditFirstDes = FlightPlanner.sAirportEditFirstDes.Substring(1)
            If FlightPlanner.sAirportEditFirstDes <> "" Then

                Dim sICAO = FlightPlanner.sAirportEditFirstDes
                ' Appending "," guarantees that IndexOf finds a comma, so for example "KJFK,KLAX"
                ' yields "KJFK" and "KJFK" alone yields itself.
                sICAO = FlightPlanner.sAirportEditFirstDes.Substring(0, CStr(FlightPlanner.sAirportEditFirstDes & ",").IndexOf(","))
                tbICAO.Text = sICAO
                ' When a bulk file was named but the airport is missing from it, only a message is
                ' shown and nothing is loaded.
                If FlightPlanner.sAirportEditBulkPath <> "" AndAlso Not listBulkAPs.Exists(Function(s) Split(s, ",")(0) = sICAO) Then

                    MsgBox("ICAO """ & sICAO & """ not found in the airport file.")

                Else

                    OpenAirportListItem(sICAO, "ICAO", False)

                End If
                ' Single-airport mode: all bulk-navigation controls are disabled.
                lblAPFile.Enabled = False
                tbAPFile.Enabled = False
                btnSelect.Enabled = False
                btnNext.Enabled = False
                chkReplace.Enabled = False

            End If

        End If

        EnableButtons()

    End Sub

    Private Sub TimedMessage(ByVal sender As Object, ByVal e As EventArgs)

        ' Stopping and disposing on the first tick makes the message appear once.
        tmrTimezone.Stop()
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then MsgBox("Select master/custom airport file as necessary and proceed.")
        tmrTimezone.Dispose()

    End Sub

    Private Sub EnableButtons()

        btnApply.Enabled = (sICAO <> "" AndAlso tbLat.Text <> "" AndAlso tbLon.Text <> "" AndAlso tbElev.Text <> "" AndAlso (chkFS9.Checked Or chkFSX.Checked))
        If FlightPlanner.sAirportEditBulkPath = "" Or listBulkAPs.Count > 0 Then btnApply.Enabled = (btnApply.Enabled AndAlso tbCountry.Text <> "")
        btnSave.Enabled = bFileChanged
        ' Next is allowed only before the last line and Previous only after the first. Both need a
        ' current index of at least 0.
        btnNext.Enabled = (listBulkAPs.Count > 0 AndAlso nBulkIndex >= 0 AndAlso nBulkIndex < listBulkAPs.Count - 1)
        btnPrevious.Enabled = (listBulkAPs.Count > 0 AndAlso nBulkIndex >= 0 AndAlso nBulkIndex > 0)
        btnDoAll.Enabled = (listBulkAPs.Count > 0 AndAlso nBulkIndex >= 0 AndAlso btnApply.Enabled)

    End Sub

    Private Function GetBulkUpdateFile(ByVal sFile As String, ByVal sAP As String) As Boolean

        GetBulkUpdateFile = False

        If My.Computer.FileSystem.FileExists(sFile) Then

            Dim sNext As String
            Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(sFile)

            Try

                Do While Not sr.EndOfStream

                    Dim nPos As Integer
                    sNext = sr.ReadLine

                    If sAP <> "" Then

                        ' sAP_2 is the ICAO of this file line, taken as the text up to the first
                        ' comma.
                        Dim sAP_2 = sNext.Substring(0, (sNext & ",").IndexOf(","))
                        nPos = sAP.IndexOf(sAP_2)
                        ' A line is kept only if its ICAO occurs in sAP at an index above 0 and
                        ' the comma-delimited token starting there equals it exactly. Example: sAP
                        ' ",KJFK,KLAX" and line "KLAX,..." give nPos 6 and token "KLAX", so the
                        ' line is kept. A match at index 0 is rejected.
                        If nPos <= 0 OrElse sAP_2 <> sAP.Substring(nPos, CStr(sAP.Substring(nPos) & ",").IndexOf(",")).Trim Then sNext = ""

                    End If

                    If sNext <> "" Then listBulkAPs.Add(sNext)

                Loop

                ' Resetting to -1 and stepping +1 makes the first usable line, from index 0
                ' onward, the current item.
                If listBulkAPs.Count > 0 Then nBulkIndex = -1 : GetAPFileItem(1) : GetBulkUpdateFile = True

            Catch ex As Exception

                MsgBox("Unable to load airport file """ & tbAPFile.Text & """." & vbCrLf & ex.Message)

            Finally

                sr.Close() : sr.Dispose()
                ' The simulator boxes are cleared after any load, so the user must choose FS9 or
                ' FSX for the bulk airports.
                chkFS9.Checked = False
                chkFSX.Checked = False

            End Try

        End If

    End Function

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
        sName = ""
        sCity = ""
        sRegion = ""
        sCountry = ""
        nLat = 0
        nLon = 0
        sElevM = ""

    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        Dim sPath As String = FlightPlanner.GetFileToOpen(Application.StartupPath & "\Work", False, "Airports")

        If sPath <> "" Then

            tbAPFile.Text = FlightPlanner.GetLastElement(sPath)
            listBulkAPs.Clear()
            ' A new file replaces the previous bulk list. Passing an empty filter keeps every
            ' line.
            GetBulkUpdateFile(sPath, "")
            EnableButtons()

        End If

    End Sub

    Private Sub GetAPFileItem(ByVal nInc As Integer)

        ' Each call moves nBulkIndex by nInc, +1 or -1. Blank lines, lines starting with ";" or
        ' "\\", and airports already in the list (unless Replace is checked) are skipped. Normally
        ' it stops on the first usable line and displays it; in bulk-all mode it saves every
        ' usable line.
        Dim sErrMsg As String = """" & tbAPFile.Text & """ is not a valid flight planning airports file or contains errors."

        Try

            Dim sa() As String
            Dim nCount, nPos, nSaved, nStart As Integer

            bError = False
            nCount = listBulkAPs.Count
            nSaved = 0 : nStart = nBulkIndex

            Do While nBulkIndex < nCount AndAlso Not bError

                nBulkIndex += nInc
                If nBulkIndex < 0 Or nBulkIndex >= nCount Then Exit Do

                Dim sTemp = listBulkAPs(nBulkIndex)
                ' Skipped lines leave the display unchanged and do not count as errors.
                If sTemp = "" Or sTemp.StartsWith(";") Or sTemp.StartsWith("\\") Then Continue Do

                ClearItems()
                sa = Split(sTemp, ",")
                ' A bulk line must have exactly four comma-separated fields: ICAO, latitude,
                ' longitude and elevation.
                bError = (sa.GetUpperBound(0) <> 3)
                If Not bError Then

                    nPos = FlightPlanner.GetAirportIndexByICAO(sa(0))
                    ' When Replace is checked and the airport exists, ParseAPStr loads its current
                    ' record. Name, city, region, country and IATA are then kept from that record;
                    ' only position and elevation come from the file.
                    If nPos = -1 Or chkReplace.Checked Then

                        If nPos <> -1 Then ParseAPStr(nPos)
                        sName = tbName.Text.Trim : sCity = tbCity.Text.Trim : sRegion = tbRegion.Text.Trim : sCountry = tbCountry.Text.Trim : sNewIATA = If(nPos = -1, "", tbIATA.Text.Trim.ToUpper)
                        tbICAO.Text = sa(0) : sICAO = sa(0)
                        nLat = ValidateDDMMmmPos(sa(1), True)
                        nLon = ValidateDDMMmmPos(sa(2), False)
                        ' Elevation is the first space-delimited token, read as feet and divided
                        ' by 3.28 to give metres. For example, "1234 ft" gives 1234 / 3.28 =
                        ' 376.22, stored as "376.22".
                        sElevM = Format(Val(sa(3).Substring(0, CStr(sa(3) & " ").IndexOf(" ")).Trim) / 3.28, "######.00")
                        bError = bError OrElse (Not IsNumeric(sElevM))
                        If Not bDoAll Then Exit Do
                        If Not UpdateAirportList(nPos) Then Exit Do
                        nSaved += 1

                    End If

                End If

            Loop

            If bError Then

                ' On a format error, the bulk list is cleared, so navigation is disabled until a
                ' file is selected again.
                MsgBox(sErrMsg & "  Error was generated at line " & CStr(nBulkIndex + 1) & ".") : listBulkAPs.Clear()

                Exit Sub

            ElseIf bDoAll Then

                MsgBox(nSaved & " airports updated")
                ' After a bulk-all pass, the index is left at 0 and nothing is displayed.
                bDoAll = False : nBulkIndex = 0

                Exit Sub

            ElseIf nBulkIndex < 0 Or nBulkIndex >= nCount Then

                ' Running off the end from the start (nStart -1) without Replace means every line
                ' was skipped because each airport already exists.
                If nBulkIndex >= nCount AndAlso nStart = -1 AndAlso Not chkReplace.Checked Then

                    MsgBox("All airports in the selected file are already in AirportList.dat.")

                Else

                    ' Stepping back undoes the final out-of-range move, so Next or Previous at the
                    ' bounds leaves the index at the first or last line.
                    nBulkIndex -= nInc
                    Dim sEnd As String = "End"
                    If nBulkIndex = 0 Then sEnd = "Beginning"
                    MsgBox(sEnd & " of TTools file")

                End If

                Exit Sub

            End If

            DisplayPos()
            bNew = False

        Catch ex As Exception

            MsgBox(sErrMsg & vbCrLf & ex.Message)

        Finally

            EnableButtons()

        End Try

    End Sub

    ' Convert a position string entered by the user to decimal degrees.  In case of error, set bError.
    Private Function ValidateDDMMmmPos(ByVal sPos As String, ByVal bLat As Boolean) As Double

        Dim sTmp, sHours, sMinutes As String
        Dim nSeconds, nHours, nMinutes As Double
        Dim nPos, nPosNeg As Integer

        ' Expects the stored form written by FormatPosForFile: an optional N/S (latitude), E/W
        ' (longitude) or "-" prefix, then degrees, a "*" or space, then minutes with an optional
        ' trailing apostrophe. Example: "W073* 46.50000'" gives -(73 + 46.5/60) = -73.775. On
        ' error it returns 0 and leaves bError set.
        sPos = FlightPlanner.PeriodAsDecSeperator(sPos.Trim)
        If sPos = "" Then bError = True : Exit Function

        ' At this point the position string must consist of valid characters.

        sTmp = sPos.Substring(0, 1).ToUpper() : nPosNeg = 1
        If "0123456789".IndexOf(sTmp) = -1 Then

            bError = ((bLat AndAlso "NS-".IndexOf(sTmp) = -1) Or ((Not bLat) AndAlso "EW-".IndexOf(sTmp) = -1))    ' "N|S" for Lat or "E|W" for +|- Lon
            If "-WS".IndexOf(sTmp) >= 0 Then nPosNeg = -1    ' Invert Lon if West, South or negative
            sPos = sPos.Substring(1)

        End If
        If bError Then Exit Function

        nPos = sPos.IndexOf("*")
        ' Without a "*", the degrees and minutes must be separated by a space.
        If nPos = -1 Then nPos = sPos.IndexOf(" ")
        sHours = sPos.Substring(0, nPos)
        sMinutes = sPos.Substring(nPos + 1).Trim

        ' Remove a trailing apostrophe if any.
        nPos = sMinutes.Length - 1
        If sMinutes(nPos) = "'" Then sMinutes = sMinutes.Substring(0, nPos)

        nHours = Int(Val(sHours)) : nMinutes = Val(sMinutes)
        ' Degrees must be below 90 for latitude or below 180 for longitude, and minutes must be in
        ' the range 0 to below 60.
        bError = ((Not IsNumeric(sHours)) Or (Not IsNumeric(sMinutes)) Or nHours < 0 Or (bLat AndAlso nHours >= 90) Or (Not bLat AndAlso nHours >= 180) _
             Or nMinutes < 0 Or nMinutes >= 60)
        If Not bError Then ValidateDDMMmmPos = (nHours + nMinutes / 60) * nPosNeg

    End Function

    Private Sub OpenAirportListItem(ByVal sDes As String, ByVal sDesType As String, ByVal bMsg As Boolean)

        If sDes <> "" Then

            Dim nIndex As Integer
            ' Any sDesType other than "ICAO" is looked up as IATA.
            If sDesType = "ICAO" Then

                nIndex = FlightPlanner.GetAirportIndexByICAO(sDes.Trim)

            Else

                nIndex = FlightPlanner.GetAirportIndexByIATA(sDes.Trim)

            End If
            If nIndex = -1 Then

                If bMsg Then MsgBox(sDesType & " code """ & sDes & """ is not in the airport list.")

            Else

                ParseAPStr(nIndex)
                DisplayPos()
                bNew = False
                ' A record opened directly is not part of the bulk sequence, so the bulk position
                ' is reset.
                nBulkIndex = -1

            End If
            EnableButtons()

        Else

            MsgBox("Please enter an " & sDesType & " airport code.")

        End If

    End Sub

    Private Sub btnOpen_ICAO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen_ICAO.Click

        OpenAirportListItem(tbICAO.Text, "ICAO", True)

    End Sub

    Private Sub btnOpen_IATA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen_IATA.Click

        OpenAirportListItem(tbIATA.Text, "IATA", True)

    End Sub

    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click

        ClearItems()
        bNew = True
        EnableButtons()
        ' Resetting the bulk index disables Next, Previous and Do All until a bulk item is loaded
        ' again.
        nBulkIndex = -1

    End Sub

    Private Function ParseAPStr(ByVal nIndex As Integer) As Boolean

        Dim sa() As String = FlightPlanner.GetAirportDataByIndex(nIndex)
        ' Column 4 is APLIST_LAT. An empty latitude marks the record as unusable.
        bError = sa(4) = ""
        If Not bError Then

            sICAO = sa(APLIST_ICAO) : tbICAO.Text = sICAO
            sOldIATA = sa(APLIST_IATA) : tbIATA.Text = sOldIATA
            tbName.Text = sa(APLIST_NAME)
            tbCity.Text = sa(APLIST_CITY)
            tbRegion.Text = sa(APLIST_REGION)
            tbCountry.Text = sa(APLIST_COUNTRY)
            chkFS9.Checked = (sa(APLIST_FLAG_9) <> "")
            ' The FS9 column holds "*" when there is no FSX reference and the reference text
            ' otherwise, as UpdateAirportList writes it. Only text longer than one character is
            ' shown as a reference.
            If sa(APLIST_FLAG_9).Length > 1 Then
                tbFSXRef.Text = sa(APLIST_FLAG_9)
            Else
                tbFSXRef.Text = ""
            End If
            chkFSX.Checked = (sa(APLIST_FLAG_X) <> "")
            nLat = ValidateDDMMmmPos(sa(APLIST_LAT), True)
            nLon = ValidateDDMMmmPos(sa(APLIST_LON), False)
            Dim sTemp As String = sa(APLIST_ELEV) : Dim i As Integer
            ' All characters except the last must be digits, "." or ",". A completed loop leaves i
            ' on the last character, which must be the "M" unit suffix. Example: "376.22M" gives
            ' sElevM "376.22".
            For i = 0 To sTemp.Length - 2
                bError = ("0123456789.,".IndexOf(sTemp.Chars(i)) = -1)
                If bError Then Exit For
            Next
            If Not bError Then

                bError = (sTemp.Chars(i) <> "M")
                sElevM = sTemp.Substring(0, i)

            End If

        End If
        If bError Then MsgBox("The airport list entry for """ & sICAO & """ appears to be corrupt.")
        Return Not bError

    End Function

    Private Sub DisplayPos()

        If sICAO <> "" Then

            tbLat.Text = FormatPos(nLat, True)
            tbLon.Text = FormatPos(nLon, False)

        Else

            tbLat.Text = ""
            tbLon.Text = ""

        End If
        tbElev.Text = FormatElev(sElevM)

    End Sub

    Private Function FormatPos(ByVal nDDdd As Double, ByVal bLat As Boolean) As String

        Dim nD, nM, nS As Double
        Dim Prefix As String

        If rbDDdd.Checked Then

            ' Decimal mode keeps the sign and uses no hemisphere letter. Example: -73.775 gives
            ' "-73.775*".
            FormatPos = Format(nDDdd, "#00.######") & "*"

        Else

            Prefix = GetPosPrefix(nDDdd, bLat)
            nDDdd = Abs(nDDdd)
            nD = Int(nDDdd)
            ' Example: 73.775 gives nD 73 and nM 46.5. DDMM shows "W73* 46.5000'". DMS takes 46
            ' whole minutes and (46.5 - 46) * 60 = 30 seconds, giving "W73* 46' 30.00\"".
            nM = (nDDdd - nD) * 60
            If rbDDMM.Checked Then

                FormatPos = Prefix & Format(nD, "#00") & "* " & Format(nM, "00.0000") & "'"

            Else

                nS = Int(nM)
                FormatPos = Prefix & Format(nD, "#00") & "* " & Format(nS, "00") & "' " & Format((nM - nS) * 60, "00.00") & """"

            End If

        End If

    End Function

    Private Function FormatElev(ByVal sElev As String) As String

        ' sElev is always in metres. The feet display multiplies by 3.28 with one decimal, so
        ' "376.22" shows as "1234.0"; the metres display uses two decimals.
        If sElev <> "" Then

            sElev = FlightPlanner.PeriodAsDecSeperator(sElev)
            If rbFeet.Checked Then

                sElev = Format(Val(sElev) * 3.28, "######.0")

            Else

                sElev = Format(Val(sElev), "######.00")

            End If

        End If

        Return sElev

    End Function

    Private Function GetPosPrefix(ByRef nPos As Double, ByVal bLat As Boolean) As String

        If (bLat) Then

            ' Zero counts as north or east. The ByRef argument is not modified.
            If nPos < 0.0 Then Return "S" Else Return "N"

        Else

            If nPos < 0.0 Then Return "W" Else Return "E"

        End If

    End Function

    ' Convert a position string entered by the user to decimal degrees.  In case of error, return 1000.
    ' Format: "[<Lead>]nnn[.ddd...][*][nn['nn.dd]["]".
    Private Function EvaluatePos(ByVal sPos As String, ByVal nMax As Integer, ByVal sLead As String) As Double

        Dim sTemp As String

        ' Accepts freer input than ValidateDDMMmmPos: up to three numbers (degrees, minutes,
        ' seconds), each optionally followed by *, ' or ", separated by other non-alphanumeric
        ' characters. Example: "N40 38 12" gives 40 + 38/60 + 12/3600 = 40.63667.
        EvaluatePos = 1000
        sPos = FlightPlanner.PeriodAsDecSeperator(sPos.Trim)
        If sPos = "" Then bError = True : Exit Function

        ' At this point the position string must consist of valid characters.

        Dim nPos, nLen, nLevel, nPart As Integer
        Dim nPosNeg As Boolean
        Dim nValue As Double

        nPos = 0
        sTemp = sPos.Substring(0, 1).ToUpper()
        If Not IsNumeric(sTemp) Then nPos += 1
        ' bError starts True and is cleared only when the parse consumes the whole string. Every
        ' early Exit Do therefore yields 1000.
        bError = True

        nPosNeg = (sTemp = "-" Or sTemp = "S" Or sTemp = "W")
        ' A leading non-digit must be one of the sLead letters or "+" or "-". Only "-", "S" and
        ' "W" negate the result.
        If nPos = 0 Or (sLead & "+-").IndexOf(sTemp) <> -1 Then

            ' The "|" sentinel keeps Chars(nPos + nPart) inside the string when the last number
            ' runs to the end. nLen excludes it.
            sPos = sPos.Substring(nPos).Trim & "|"
            nPos = 0
            nLen = sPos.Length - 1 : nLevel = 1
            Do While nPos < nLen

                For nPart = 0 To 9999

                    sTemp = sPos.Chars(nPos + nPart)
                    If "0123456789.".IndexOf(sTemp) = -1 Then Exit For

                Next
                If nPart = 0 Then Exit Do

                nValue = Val(sPos.Substring(nPos, nPart))
                nPos += nPart
                Select Case nLevel

                    Case 1
                        ' Degrees must be strictly below nMax (90 or 180). Minutes and seconds may
                        ' be at most 59.
                        If nValue >= nMax Then Exit Do
                        EvaluatePos = nValue

                    Case 2
                        If nValue > 59 Then Exit Do
                        EvaluatePos += nValue / 60

                    Case 3
                        If nValue > 59 Then Exit Do
                        EvaluatePos += nValue / 3600

                    Case Else
                        Exit Do

                End Select
                If "*'""".IndexOf(sPos.Chars(nPos)) >= 0 Then nPos += 1
                If nPos >= nLen Then

                    bError = False
                    Exit Do

                End If

                For nPart = 0 To 9999

                    If nPos + nPart >= nLen Then Exit For
                    sTemp = sPos.Substring(nPos + nPart, 1).ToUpper
                    If "0123456789.,ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(sTemp) >= 0 Then Exit For

                Next
                nPos += nPart
                If "0123456789.,*'""".IndexOf(sTemp) = -1 Then Exit Do
                nLevel += 1

            Loop

        End If
        If Not bError Then

            If nPosNeg Then EvaluatePos = -EvaluatePos

        Else

            EvaluatePos = 1000

        End If

    End Function

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        Dim nPos As Integer = FlightPlanner.GetAirportIndexByICAO(tbICAO.Text)
        Dim nIATAPos As Integer
        Dim bReject As Boolean

        ' These three checks stop Apply without changing anything: a new ICAO that already exists,
        ' an ICAO edited on a loaded airport, and an unparsable position.
        If bNew AndAlso nPos <> -1 Then

            MsgBox("""" & sICAO & """ is already in the airport list.") : EnableButtons() : Exit Sub

        ElseIf tbICAO.Text.Trim <> sICAO AndAlso Not bNew Then

            MsgBox("The ICAO identifier of an airport may not be changed")
            tbICAO.Text = sICAO
            EnableButtons()
            Exit Sub

        ElseIf EvaluatePos(tbLat.Text, 90, "NS") > 180 Or EvaluatePos(tbLon.Text, 180, "EW") > 180 Then

            MsgBox("One or both of ""Latitude"" and ""Longitude"" are still invalid.")
            EnableButtons()
            Exit Sub

        End If
        ' A changed IATA is checked against the airports already holding that code. It is rejected
        ' when the holder's ICAO field differs from sOldIATA. An empty IATA is always accepted,
        ' and it removes the mapping later.
        bReject = (tbIATA.Text <> sOldIATA)
        If bReject Then

            fThisIATAChanged = True
            If tbIATA.Text <> "" Then

                nIATAPos = FlightPlanner.GetAirportIndexByIATA(tbIATA.Text)
                bReject = False
                If nIATAPos <> -1 Then

                    Dim sTemp As String = Split(FlightPlanner.listAirportList(nIATAPos), "|")(APLIST_ICAO)
                    If sTemp <> sOldIATA Then

                        MsgBox("The entered IATA code is already in use (Airport ICAO = " & sTemp & ").  You must delete that assignment before you can use it for this airport.")
                        bReject = True

                    End If

                End If

            Else

                bReject = False

            End If

        End If

        If Not bReject Then

            ' Text fields are copied into the module fields that UpdateAirportList reads. Position
            ' and elevation come from nLat, nLon and sElevM, which the LostFocus handlers keep
            ' current.
            sICAO = tbICAO.Text.Trim.ToUpper
            sNewIATA = tbIATA.Text.Trim.ToUpper
            sName = tbName.Text.Trim
            sCity = tbCity.Text.Trim
            sRegion = tbRegion.Text.Trim
            sCountry = tbCountry.Text.Trim
            UpdateAirportList(nPos)

        End If
        EnableButtons()

    End Sub

    Private Function UpdateAirportList(ByVal nIndex As Integer) As Boolean

        Dim sOut(APLIST_SIZE - 1), sAP, sFSXRef, sFSX As String
        Dim nPos As Integer
        Dim sICAO_IATA As String
        Dim sTemp() As String

        sFSXRef = ""
        sFSX = ""
        Try

            ' An existing record is removed and the rebuilt one is added through AddToAirportList.
            ' nIndex must therefore still refer to this airport.
            If nIndex <> -1 Then FlightPlanner.listAirportList.RemoveAt(nIndex)

            ' Change the first letter of each field to uppercase.
            If Not sCountry = "" Then sCountry = sCountry.Substring(0, 1).ToUpper & sCountry.Substring(1)
            If Not sRegion = "" Then sRegion = sRegion.Substring(0, 1).ToUpper & sRegion.Substring(1)
            If Not sCity = "" Then sCity = sCity.Substring(0, 1).ToUpper & sCity.Substring(1)
            If Not sName = "" Then sName = sName.Substring(0, 1).ToUpper & sName.Substring(1)

            ' Convert flags to a code.
            If chkFS9.Checked Then

                sFSXRef = tbFSXRef.Text.Trim
                If (sFSXRef = "") Then
                    sFSXRef = "*"
                End If
            End If
            If chkFSX.Checked Then

                sFSX = "*"

            End If

            ' Empty text fields are stored as "-".
            If sCountry = "" Then sCountry = "-"
            If sRegion = "" Then sRegion = "-"
            If sCity = "" Then sCity = "-"
            If sName = "" Then sName = "-"
            sOut(APLIST_ICAO) = sICAO
            sOut(APLIST_IATA) = sNewIATA
            sOut(APLIST_COUNTRY) = sCountry
            sOut(APLIST_REGION) = sRegion
            sOut(APLIST_CITY) = sCity
            sOut(APLIST_NAME) = sName
            sOut(APLIST_LAT) = FormatPosForFile(nLat, True)
            sOut(APLIST_LON) = FormatPosForFile(nLon, False)
            sOut(APLIST_ELEV) = sElevM & "M"
            ' The FS9 column holds the FSX reference, or "*" when the reference is blank. The FSX
            ' column holds "*" or nothing. An empty column means the simulator is not flagged.
            sOut(APLIST_FLAG_9) = sFSXRef
            sOut(APLIST_FLAG_X) = sFSX
            sAP = Join(sOut, "|")
            FlightPlanner.AddToAirportList(sAP)

            ' Only the latest record per ICAO is kept in listUpdates. If no match is found, nPos
            ' ends at Count and nothing is removed.
            For nPos = 0 To listUpdates.Count - 1

                sTemp = Split(listUpdates(nPos), "|")
                If sTemp(APLIST_ICAO) = sICAO Then Exit For

            Next
            If nPos < listUpdates.Count Then listUpdates.RemoveAt(nPos)
            listUpdates.Add(sAP) : bFileChanged = True
            If fThisIATAChanged Then

                fThisIATAChanged = False
                bIATAChanged = True
                sICAO_IATA = sICAO & "," & sNewIATA
                ' "ICAO," sorts before any "ICAO,IATA" line, so the complement of the BinarySearch
                ' result gives the index where such a line would be. Example: searching
                ' ["KJFK,JFK","KLAX,LAX"] for "KJFK," returns -1, so nPos is 0 and the KJFK line
                ' there is replaced or removed. Otherwise the new pair is inserted at that index,
                ' keeping the list sorted.
                nPos = -listICAO_IATA.BinarySearch(sICAO & ",") - 1
                If nPos < listICAO_IATA.Count AndAlso listICAO_IATA(nPos).StartsWith(sICAO & ",") Then

                    If sNewIATA <> "" Then

                        listICAO_IATA(nPos) = sICAO_IATA

                    Else

                        listICAO_IATA.RemoveAt(nPos)

                    End If

                Else

                    listICAO_IATA.Insert(nPos, sICAO_IATA)

                End If

            End If
            ' Bulk-all mode suppresses the per-airport message; GetAPFileItem reports a total at
            ' the end.
            If Not bDoAll Then MsgBox("Airport saved/updated")

        Catch ex As Exception

            MsgBox("Unable to update the airport list." & vbCrLf & ex.Message) : Return False

        End Try

        Return True

    End Function

    Private Function FormatPosForFile(ByVal nPos As Double, ByVal bLat As Boolean) As String

        Dim nD, nM, nS As Double
        Dim Prefix As String

        Prefix = GetPosPrefix(nPos, bLat)
        nPos = Math.Abs(nPos)
        nD = Int(nPos)
        ' Always written as hemisphere, degrees and five-decimal minutes, for example "W73*
        ' 46.50000'". This is the form ValidateDDMMmmPos reads back.
        Return Prefix & Format(nD, "#00") & "* " & Format((nPos - nD) * 60, "00.00000") & "'"

    End Function

    Private Sub SaveFile(ByVal bCustom As Boolean)

        Dim sPath As String = ""
        Dim nPos As Integer
        Dim sw As StreamWriter = Nothing

        ' Make sure that the file exists in non-updated form.
        FlightPlanner.SaveAirportList(Not bCustom)
        Try

            sPath = Application.StartupPath & "\AirportList-Updates"
            If My.Computer.FileSystem.FileExists(sPath & ".dat") Then My.Computer.FileSystem.CopyFile(sPath & ".dat", sPath & ".bak", True)
            sw = My.Computer.FileSystem.OpenTextFileWriter(sPath & ".dat", False, Encoding.ASCII)
            For nPos = 0 To listUpdates.Count - 1

                sw.WriteLine(listUpdates(nPos))

            Next
            sw.Close()

            If bIATAChanged Then

                sPath = Application.StartupPath & "\ICAO-IATA"
                My.Computer.FileSystem.CopyFile(sPath & ".dat", sPath & ".bak", True)
                sw = My.Computer.FileSystem.OpenTextFileWriter(sPath & ".dat", False, Encoding.ASCII)
                For nPos = 0 To listICAO_IATA.Count - 1

                    sw.WriteLine(listICAO_IATA(nPos))

                Next
                sw.Close()

            End If
            MsgBox("Updated airport lists saved.")
            ' bFileChanged is cleared only on success, so a failed save keeps the form open and
            ' keeps the exit warning.
            FlightPlanner.bAirportListUpdated = True
            bFileChanged = False

        Catch ex As Exception

            MsgBox("Unable to write file """ & sPath & ".dat""." & vbCrLf & ex.Message)

        Finally

            If Not sw Is Nothing Then sw.Close() : sw.Dispose()

        End Try
        FlightPlanner.lbAP.Update()

    End Sub

    Private Sub btnSaveAndExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        SaveFile(rbCustom.Checked)
        ' The form closes only if SaveFile succeeded.
        If Not bFileChanged Then Me.Close()

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        If bFileChanged AndAlso MsgBox("Changes made to the file will not been saved. Exit anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        ' UpdateAirportList edited FlightPlanner.listAirportList in place, so the list is reloaded
        ' for the current master setting and its index lists rebuilt before closing.
        FlightPlanner.GetAirportList(FlightPlanner.bUseMasterAirportList)
        FlightPlanner.MakeAPIndicesLists()
        Me.Close()

    End Sub

    Private Sub rbDDdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDDdd.CheckedChanged, rbDMS.CheckedChanged, rbFeet.CheckedChanged, rbFeet.CheckedChanged, rbMeters.CheckedChanged

        DisplayPos()
        EnableButtons()

    End Sub

    Private Sub tbICAO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbICAO.LostFocus

        sICAO = tbICAO.Text.ToUpper
        tbICAO.Text = sICAO

    End Sub

    Private Sub tbIATA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIATA.LostFocus

        sNewIATA = tbIATA.Text.ToUpper
        tbIATA.Text = sNewIATA

    End Sub

    Private Sub tbLat_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLat.LostFocus

        Dim nPos As Double
        If tbLat.Text <> "" Then

            nPos = EvaluatePos(tbLat.Text, 90, "NS")
            If nPos < 90 Then

                nLat = nPos
                tbLat.Text = FormatPos(nLat, True)

            Else

                MsgBox("Latitude is invalid")

            End If

        End If

    End Sub

    Private Sub tbLon_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLon.LostFocus

        Dim nPos As Double
        If tbLon.Text <> "" Then

            nPos = EvaluatePos(tbLon.Text, 180, "EW")
            If nPos < 180 Then

                nLon = nPos
                tbLon.Text = FormatPos(nLon, False)

            Else

                MsgBox("Longitude is invalid")

            End If

        End If

    End Sub

    Private Sub tbElev_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbElev.LostFocus

        Dim nPos As Double

        If tbElev.Text <> "" Then

            nPos = Val(FlightPlanner.PeriodAsDecSeperator(tbElev.Text))
            If rbFeet.Checked Then nPos /= 3.28
            sElevM = Format(nPos, "#####.00")
            tbElev.Text = FormatElev(sElevM)

        End If

    End Sub

    Private Sub rbMaster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMaster.CheckedChanged, rbCustom.CheckedChanged

        ' Both radio buttons raise this event on a switch. The one becoming unchecked is ignored,
        ' as are events raised while reverting.
        If bListSwitchReverting OrElse (Not CType(sender, RadioButton).Checked AndAlso (rbMaster.Checked Or rbCustom.Checked)) Then Exit Sub
        If bFileChanged Then

            Select Case MsgBox("Save changes already entered?", MsgBoxStyle.YesNoCancel)

                Case MsgBoxResult.Cancel
                    ' Cancel restores the previous choice. The guard flag stops that change from
                    ' prompting again.
                    bListSwitchReverting = True
                    If rbMaster.Checked Then

                        rbCustom.Checked = True

                    Else

                        rbMaster.Checked = True

                    End If
                    bListSwitchReverting = False
                    Exit Sub

                Case MsgBoxResult.Yes
                    ' After the switch rbMaster is already checked, so passing rbMaster.Checked as
                    ' bCustom saves to the list being left.
                    SaveFile(rbMaster.Checked)

            End Select
        End If
        ' The list for the new choice is loaded and its index lists rebuilt.
        FlightPlanner.GetAirportList(rbMaster.Checked)
        FlightPlanner.MakeAPIndicesLists()

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        GetAPFileItem(1)

    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        GetAPFileItem(-1)

    End Sub

    Private Sub btnDoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoAll.Click

        bDoAll = True
        ' Starts from before the first line so that the whole bulk file is processed.
        nBulkIndex = -1
        GetAPFileItem(1)

    End Sub

    Private Sub tb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbIATA.TextChanged, tbLat.TextChanged, tbLon.TextChanged, tbElev.TextChanged, tbICAO.TextChanged, tbName.TextChanged, tbCity.TextChanged, tbRegion.TextChanged, tbCountry.TextChanged

        EnableButtons()

    End Sub

    Private Sub chkFS9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFS9.CheckedChanged, chkFSX.CheckedChanged, chkReplace.CheckedChanged
        ' FS9 takes priority when both boxes are checked. With neither checked, the remembered
        ' version is left unchanged.
        If chkFS9.Checked Then
            FlightPlanner.sLastAirportEdit_FSVer = "FS9"
        ElseIf chkFSX.Checked Then
            FlightPlanner.sLastAirportEdit_FSVer = "FSX"
        End If
        EnableButtons()

    End Sub
End Class
End Namespace
