' A modal editor for the airport list kept by AIFP, used to show, add and change one airport
' record at a time, or to step through a list of ICAO codes. Open puts the caller's code list into
' the shared listICAO and shows the form. Load reads ICAO-IATA.dat and AirportList-Updates.dat,
' then a short timer loads the first listed airport, or switches to bulk edit when the first entry
' is "*". Lookups fill the text boxes and the fields nLat, nLon and sElevM, and Apply or Do All
' joins them into a "|" record through UpdateAirportList. The form writes its three files only in
' SaveFile, and a close that is not cancelled makes AIFP rebuild its airport list and index lists.
Option Explicit On
Namespace AIFP
Public Class AirportEditor
    ''' <summary>
    ''' Open stores the caller's list object here rather than a copy, so bulk edit's Clear and Add
    ''' calls change the caller's list as well.
    ''' </summary>
    Public Shared listICAO As List(Of String)
    ''' <summary>
    ''' Shared, so it carries over between openings of the editor; Load uses it to preset the
    ''' FS9/FSX boxes, and chkVer_CheckedChanged rewrites it on every change.
    ''' </summary>
    Public Shared sLastAirportEdit_FSVer As String = ""
    '
    'airportlist data indices
    Private Const APLIST_ICAO As Integer = 9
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
    '
    'Airport data indices
    Private Const AP_ICAO As Integer = 0
    Private Const AP_LAT As Integer = 1
    Private Const AP_LON As Integer = 2
    Private Const AP_ELEV As Integer = 3
    Private Const AP_SIZE As Integer = 4
    '
    'Instance variables
    Private tmrStartup As New Timer
    Private bFileChanged As Boolean = False
    '
    Private sICAO As String
    Private sNewIATA As String      'the IATA code entered by the user - may be "" or duplicate of another one
    Private sOldIATA As String      'the saved IATA assoc with sICAO - may be ""
    Private sName As String
    Private sCity As String
    Private sRegion As String
    Private sCountry As String
    Private sElevM As String
    Private nLat As Double
    Private nLon As Double
    Private sFilePath As String
    ''' <summary>
    ''' While set, Apply refuses an ICAO that is already listed. GetAirport clears it when it finds
    ''' the airport in the list.
    ''' </summary>
    Private bNew As Boolean = True      'value is not necessarily accurate after a new airport has been committed
    Private bBulkEdit As Boolean = False
    ''' <summary>
    ''' A value of -1 means no list item is current; the Do All loop stops on it.
    ''' </summary>
    Private nIndex_listICAO As Integer = -1 'refers to the current item in listICAO
    Private bError As Boolean           'to signal invalid input from user
    Private listUpdates As New List(Of String)
    Private listICAO_IATA As New List(Of String)
    Private bDoAll As Boolean = False   'set/unset by btnDoAll and used to suppress msgs during bulk updates
    Private bIATAChanged As Boolean = False     'flag to indicate at least one IATA change was done this session
    Private fThisIATAChanged As Boolean = False 'flag to indicate that sThisIATA was changed this edit
    ''' <summary>
    ''' nNextUp and nNextDn are the indices that the next forward or backward step will make
    ''' current. listICAO.Count means nothing lies ahead and -1 means nothing lies behind, and
    ''' EnableControls turns btnNext and btnPrevious on or off from them.
    ''' </summary>
    Private nNextUp As Integer = 0
    Private nNextDn As Integer = -1
    '
    Public Shared Sub Open(ByRef listAPs As List(Of String))
        ' The form is shown modally and disposed once the dialog returns.
        Dim form As New AirportEditor
        '
        listICAO = listAPs
        form.ShowDialog()
        form.Dispose()
        form = Nothing
    End Sub
    Private Sub EditAirportList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sAPUpdates As String = Application.StartupPath & "\AirportList-Updates.dat"
        '
        If Utilities.ReadTextFile_List(Application.StartupPath & "\ICAO-IATA.dat", listICAO_IATA) Then
            If Not My.Computer.FileSystem.FileExists(sAPUpdates) OrElse Utilities.ReadTextFile_List(sAPUpdates, listUpdates) Then
                rbDDdd.Checked = True
                rbMeters.Checked = True
                bNew = True
                nLat = 0.0
                nLon = 0.0
                sElevM = ""
                '
                If sLastAirportEdit_FSVer <> "" Then
                    chkFS9.Checked = (sLastAirportEdit_FSVer = "FS9")
                    chkFSX.Checked = (sLastAirportEdit_FSVer = "FSX")
                End If
                '
                'load the current aircraft if there is one
                If listICAO.Count > 0 AndAlso listICAO(0) <> "" Then
                    'Allow time for the form to display and take its final size and shape
                    AddHandler tmrStartup.Tick, AddressOf LoadAirportOnStartup
                    tmrStartup.Interval = 100
                    tmrStartup.Start()
                End If
            End If
        End If

    End Sub
    Private Sub LoadAirportOnStartup(sender As Object, e As EventArgs)
        ' Stopped first so the tick handler runs only once.
        tmrStartup.Stop()
        If listICAO.Count > 0 Then
            sICAO = listICAO(0)
            ' A first entry of "*" means bulk edit: the list is emptied and later filled from the
            ' file chosen in tbAPFile. Otherwise the step below makes index 0 current and works
            ' out the next index.
            bBulkEdit = sICAO = "*"
            If bBulkEdit Then
                bBulkEdit = True
                listICAO.Clear()
            Else
                nNextUp = 0
                nNextDn = -1
                nIndex_listICAO = -1
                GetNextAirport(1)
            End If
        End If
        EnableControls()
    End Sub
    Private Sub EnableControls()
        Dim bFillsDone As Boolean
        Dim bFilesFilled As Boolean
        '
        bFillsDone = (sICAO = "" OrElse tbLat.Text = "" OrElse tbLon.Text = "" OrElse tbElev.Text = "" OrElse
                      (Not chkFS9.Checked And Not chkFSX.Checked))
        btnApply.Enabled = Not bFillsDone
        btnSave.Enabled = bFileChanged
        bFilesFilled = listICAO.Count > 0
        chkReplace.Enabled = bFilesFilled
        btnNext.Enabled = bFilesFilled AndAlso nNextUp < listICAO.Count
        btnPrevious.Enabled = bFilesFilled AndAlso nNextDn >= 0
        ' Do All needs a loaded list and everything that Apply needs.
        btnDoAll.Enabled = bFilesFilled AndAlso btnApply.Enabled
        '
        lblAPFile.Enabled = bBulkEdit
        btnSelect.Enabled = bBulkEdit
        tbAPFile.Enabled = bBulkEdit
        chkReplace.Enabled = chkReplace.Enabled And bBulkEdit
    End Sub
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
        nLat = 0.0
        nLon = 0.0
        sElevM = ""
    End Sub
    Private Sub tbAPFile_LostFocus(sender As Object, e As EventArgs) Handles tbAPFile.LostFocus
        ' Each time the box loses focus the file is re-read, which moves navigation back to the
        ' first airport.
        GetBulkUpdateFile(tbAPFile.Text)
    End Sub
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Dim sDir As String = tbAPFile.Text
        Dim sFile As String
        '
        If sDir = "" Then sDir = AIFP.sLastFPDir
        sFile = Utilities.GetFileToOpen(sDir, False, "Airports", "txt", "")
        If sFile <> "" Then
            tbAPFile.Text = sFile
            GetBulkUpdateFile(sFile)
        End If
    End Sub
    ''' <summary>
    ''' Each line must split into exactly four comma fields (upper bound 3), and its first field,
    ''' trimmed, becomes an ICAO code. For example, "ABCD,1,2,3" adds "ABCD". One bad line empties
    ''' the whole list. If the read fails, listICAO is left as it was and is still used below.
    ''' </summary>
    Private Sub GetBulkUpdateFile(ByVal sFile As String)
        Dim listAirports As New List(Of String)
        Dim as1() As String
        '
        If Utilities.ReadTextFile_List(sFile, listAirports) Then
            listICAO.Clear()
            For Each sLine As String In listAirports
                as1 = Split(sLine, ",")
                If as1.GetUpperBound(0) = 3 Then
                    listICAO.Add(as1(0).Trim)
                Else
                    MsgBox("This does not appear to be a valid Airport text file")
                    listICAO.Clear()
                    Exit For
                End If
            Next sLine
        End If
        '
        GetFirstBulkAirport()
        '
        EnableControls()
    End Sub
    ''' <summary>
    ''' With chkReplace checked, every code is a candidate, so the walk starts at index 0. Otherwise
    ''' GetNextIndices starts from -1 and finds the first code to offer. A result equal to Count
    ''' means none is left.
    ''' </summary>
    Private Sub GetFirstBulkAirport()
        If listICAO.Count > 0 Then
            nNextDn = -1
            nIndex_listICAO = -1
            If chkReplace.Checked Then
                nNextUp = 0
            Else
                nNextUp = GetNextIndices(1)
            End If
            If nNextUp < listICAO.Count Then
                ' Navigation was reset to -1 above, so this step leaves nothing behind and makes
                ' nNextUp the current item.
                GetNextAirport(1)
            Else
                MsgBox("All airports in the selected file are already in AirportList.dat.")
            End If
        End If
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        GetNextAirport(1)
    End Sub
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        GetNextAirport(-1)
    End Sub
    Private Sub btnDoAll_Click(sender As Object, e As EventArgs) Handles btnDoAll.Click
        Dim nIndex As Integer
        Dim nCount As Integer = 0
        Dim bFS9 As Boolean
        Dim bFSX As Boolean
        '
        bDoAll = True
        ' The version boxes are saved because each loaded record resets them from its own flags. A
        ' record with neither flag gets the saved choice back, so the flags written come from the
        ' user's original selection.
        bFS9 = chkFS9.Checked
        bFSX = chkFSX.Checked
        GetFirstBulkAirport()
        ' No current item means no airport is left to update. Listed airports are stepped over
        ' unless chkReplace is checked.
        Do While nIndex_listICAO <> -1
            ' The index is looked up again on each pass because UpdateAirportList removes one
            ' record and adds another, which can shift positions in the list.
            nIndex = AIFP.GetAirportIndexByICAO(listICAO(nIndex_listICAO))
            If nIndex = -1 Or chkReplace.Checked Then
                If Not chkFS9.Checked And Not chkFSX.Checked Then
                    chkFS9.Checked = bFS9
                    chkFSX.Checked = bFSX
                End If
                GetNamesFromForm()
                ' A failed update ends the run, and the count shows only the airports written
                ' before it.
                If Not UpdateAirportList(nIndex) Then Exit Do
                nCount += 1
            End If
            If nNextUp >= listICAO.Count Then Exit Do
            GetNextAirport(1)
        Loop
        MsgBox(nCount & " airport(s) updated")
        bDoAll = False
    End Sub
    Private Sub tb_TextChanged(sender As Object, e As EventArgs) Handles tbICAO.TextChanged, tbName.TextChanged, tbCity.TextChanged,
                            tbRegion.TextChanged, tbCountry.TextChanged, tbLat.TextChanged, tbLon.TextChanged, tbElev.TextChanged, tbIATA.TextChanged
        EnableControls()
    End Sub
    Private Sub chkUpdate_CheckedChanged(sender As Object, e As MouseEventArgs) Handles chkReplace.MouseClick
        ' Re-reading the file recomputes the start point with the new chkReplace setting.
        GetBulkUpdateFile(tbAPFile.Text)
        EnableControls()
    End Sub
    ''' <summary>
    ''' Walks from the current item by nInc (+1 or -1) and returns the first index to offer. An
    ''' unlisted code is always offered. A listed code is offered when chkReplace is checked or when
    ''' not in bulk edit, so only bulk edit without replace skips it. For example, with codes
    ''' [listed, unlisted], bulk edit and current -1, index 0 is skipped and 1 is returned. When the
    ''' end is reached it returns -1 going back and Count going forward.
    ''' </summary>
    Private Function GetNextIndices(ByVal nInc As Integer) As Integer
        Dim nIndex As Integer
        '
        nIndex = nIndex_listICAO + nInc
        Do While nIndex >= 0 And nIndex < listICAO.Count
            If AIFP.GetAirportIndexByICAO(listICAO(nIndex)) <> -1 Then
                If chkReplace.Checked Then
                    Return nIndex
                ElseIf bBulkEdit Then
                    'skip airports already in the list
                Else
                    Return nIndex
                End If
            Else
                Return nIndex
            End If
            nIndex += nInc
        Loop
        '
        If nInc < 0 Then
            Return -1
        Else
            Return listICAO.Count
        End If
    End Function
    ''' <summary>
    ''' Moves a window of three indices. Going forward, the old current becomes the previous item,
    ''' the former next becomes current, and a new next is searched from it; going back mirrors
    ''' this. The target index must be valid, which the button enabling ensures.
    ''' </summary>
    Private Sub GetNextAirport(ByVal nInc As Integer)
        If nInc > 0 Then
            nNextDn = nIndex_listICAO
            nIndex_listICAO = nNextUp
            nNextUp = GetNextIndices(1)
        Else
            nNextUp = nIndex_listICAO
            nIndex_listICAO = nNextDn
            nNextDn = GetNextIndices(-1)
        End If
        GetAirport(listICAO(nIndex_listICAO), "ICAO", True)
        EnableControls()
    End Sub
    ''' <summary>
    ''' Parses a stored position such as "S33* 56.40000'". Trace: sign letter S gives n = -1; the
    ''' text before "*" is "33"; the trailing prime is dropped, leaving "56.40000". The result is 33
    ''' + 56.4/60 = 33.94, returned as -33.94. On bad input it sets bError and returns Nothing,
    ''' which for a Double is 0.
    ''' </summary>
    Private Function ValidateDDMMmmPos(ByVal sPos As String, ByVal bLat As Boolean) As Double
        Dim nParseIndex As Integer
        Dim nDeg, nMIn As Double
        Dim s1 As String
        Dim n As Integer
        '
        sPos = AIFP.PeriodAsDecSeperator(sPos.Trim)
        If sPos <> "" Then
            Dim nPos As Double
            Dim sFirst As String = sPos.Substring(0, 1).ToUpper
            '
            n = 1
            If "0123456789".IndexOf(sFirst) = -1 Then
                ' A latitude may start only with N, S or "-", and a longitude only with E, W or
                ' "-".
                bError = (bLat AndAlso Not "NS-".IndexOf(sFirst, StringComparison.InvariantCultureIgnoreCase) <> -1) OrElse
                         (Not bLat AndAlso Not "EW-".IndexOf(sFirst, StringComparison.InvariantCultureIgnoreCase) <> -1)
                If "-WS".IndexOf(sFirst, StringComparison.InvariantCultureIgnoreCase) >= 0 Then n = -1
                sPos = sPos.Substring(1)
            End If
            '
            If Not bError Then
                nParseIndex = sPos.IndexOf("*")                  'looking for degree symbol
                ' When there is no "*", the first space separates degrees from minutes.
                If nParseIndex = -1 Then nParseIndex = sPos.IndexOf(" ")    'In case this is a bulk download file
                s1 = sPos.Substring(0, nParseIndex)             'DD part of DD:MM:SS
                sPos = sPos.Substring(nParseIndex + 1).Trim     'MM.mmmm part
                nParseIndex = sPos.Length - 1                   'check len-1 to see if last char is prime
                If sPos.Chars(nParseIndex) = "'" Then
                    sPos = sPos.Substring(0, nParseIndex)
                End If
                ' Int drops any fraction in the degree part, so only the minutes carry decimals.
                nDeg = Int(Val(s1))
                nMIn = Val(sPos)
                bError = (Not IsNumeric(s1)) Or (Not IsNumeric(sPos)) Or nDeg < 0 _
                    Or (bLat AndAlso nDeg >= 90) _
                    Or (Not bLat AndAlso nDeg >= 180) _
                    Or nMIn < 0 Or nMIn >= 60
                If Not bError Then
                    nPos = nDeg + nMIn / 60
                    Return nPos * n        'S or W is negative
                End If
            End If
        Else
            bError = True
        End If
        '
        Return Nothing
    End Function
    ''' <summary>
    ''' sDesType "ICAO" looks up by ICAO; anything else looks up by IATA. An unlisted airport is
    ''' filled from its APListItem, else from the bulk file in bulk edit, else from
    ''' Airport_Temp.dat, and stays new. For a listed airport in bulk edit with chkReplace, only
    ''' position and elevation come from the bulk file.
    ''' </summary>
    Private Sub GetAirport(ByVal sDes As String, ByVal sDesType As String, ByVal bMsg As Boolean)
        Dim listItem As APListItem
        Dim aAP() As String
        Dim nAPIndex As Integer
        '
        If sDes <> "" Then
            If sDesType.Equals("ICAO", StringComparison.InvariantCultureIgnoreCase) Then
                nAPIndex = AIFP.GetAirportIndexByICAO(sDes.Trim)
            Else
                nAPIndex = AIFP.GetAirportIndexByIATA(sDes.Trim)
            End If
            If nAPIndex = -1 Then
                listItem = AIFP.GetListItemByICAO_AP(sDes)
                If listItem IsNot Nothing Then
                    aAP = AIFP.MakeAirportListItemFromAPListItem(listItem)
                ElseIf bBulkEdit Then
                    aAP = AIFP.MakeAirportListItemFromAPFile(tbAPFile.Text, sDes)
                Else
                    aAP = AIFP.MakeAirportListItemFromAPFile(Application.StartupPath & "\Airport_Temp.dat", sDes)
                End If
                ' An empty ICAO slot in the returned item means no source had data for this code.
                If aAP(APLIST_ICAO) <> "" Then
                    ' DisplayAPData returns True when the record parsed, so the warning about
                    ' external data appears only for a good record and never during Do All.
                    If DisplayAPData(aAP) And Not bDoAll Then
                        MsgBox("The data displayed for this airport is from external sources and may not be reliable.")
                    End If
                ElseIf bMsg Then
                    MsgBox("No information is available for airport """ & sDes & """.")
                End If
            Else
                ' The airport is already listed, so the list's own record is shown first.
                DisplayAPData(AIFP.GetAirportDataByIndex(nAPIndex))
                '
                If bBulkEdit AndAlso chkReplace.Checked Then
                    aAP = AIFP.MakeAirportListItemFromAPFile(tbAPFile.Text, sDes)
                    If aAP(0) <> "" Then
                        ' With chkReplace, the list's names, IATA code and flags stay as shown,
                        ' and only position and elevation are replaced from the bulk file.
                        nLat = ValidateDDMMmmPos(aAP(APLIST_LAT), True)
                        nLon = ValidateDDMMmmPos(aAP(APLIST_LON), False)
                        ' The list item already holds the bulk file's elevation in metres.
                        sElevM = Val(aAP(APLIST_ELEV))
                        DisplayPos()
                    End If
                ElseIf Not bBulkEdit Then
                    nIndex_listICAO = -1
                End If
                ' Cleared so that Apply updates this record instead of rejecting it as a
                ' duplicate.
                bNew = False
            End If
            EnableControls()
        Else
            ' The lookup type is inserted into the message, so it reads "an ICAO" or "an IATA".
            MsgBox("Please enter an " & sDesType & " airport code.")
        End If
    End Sub
    Private Sub btnOpen_ICAO_Click(sender As Object, e As EventArgs) Handles btnOpen_ICAO.Click
        GetAirport(tbICAO.Text, "ICAO", True)
    End Sub
    Private Sub btnOpen_IATA_Click(sender As Object, e As EventArgs) Handles btnOpen_IATA.Click
        GetAirport(tbIATA.Text, "IATA", True)
    End Sub
    Private Sub BtnNew_Click(sender As Object, e As EventArgs) Handles BtnNew.Click
        ClearItems()
        bNew = True
        EnableControls()
        ' With no current item, the next forward step makes nNextUp current.
        nIndex_listICAO = -1
    End Sub
    ''' <summary>
    ''' Fills the form from an 11-field record and checks its elevation. A FLAG_9 value longer than
    ''' one character is shown as the FSX reference, and a single "*" only ticks FS9, matching what
    ''' UpdateAirportList writes. Elevation must be digits and separators ending in "M". For
    ''' "12.50M", the loop accepts indices 0 to 4, n ends at 5, Chars(5) is "M", and sElevM becomes
    ''' "12.50". It returns True when bError is clear.
    ''' </summary>
    Private Function DisplayAPData(ByRef aplist() As String) As Boolean
        Dim n As Integer
        Dim sElev As String
        '
        If aplist.GetUpperBound(0) = APLIST_IATA Then
            sICAO = aplist(APLIST_ICAO)
            tbICAO.Text = sICAO
            sOldIATA = aplist(APLIST_IATA)          'store the original code in sOldIATA (may be "")
            tbIATA.Text = sOldIATA                  'display the original code as the entered code
            tbName.Text = aplist(APLIST_NAME)
            tbCity.Text = aplist(APLIST_CITY)
            tbRegion.Text = aplist(APLIST_REGION)
            tbCountry.Text = aplist(APLIST_COUNTRY)
            chkFS9.Checked = aplist(APLIST_FLAG_9) <> ""
            If aplist(APLIST_FLAG_9).Length > 1 Then
                tbFSXRef.Text = aplist(APLIST_FLAG_9)
            Else
                tbFSXRef.Text = ""
            End If
            chkFSX.Checked = aplist(APLIST_FLAG_X) <> ""
            nLat = ValidateDDMMmmPos(aplist(APLIST_LAT), True)
            nLon = ValidateDDMMmmPos(aplist(APLIST_LON), False)
            sElev = aplist(APLIST_ELEV)
            ' After a full pass, the For loop leaves n at Length - 1, the index of the unit letter
            ' checked below.
            For n = 0 To sElev.Length - 2
                bError = "0123456789.,".IndexOf(sElev.Chars(n)) = -1
                If bError Then Exit For
            Next n
            If Not bError Then
                bError = sElev.Chars(n) <> "M"
                sElevM = sElev.Substring(0, n)
            End If
            DisplayPos()
        End If
        If bError Then MsgBox("The data for """ & sICAO & """ appears to be corrupt.")
        Return Not bError
    End Function
    Private Sub DisplayPos()
        ' Latitude and longitude are shown only while an ICAO code is set; elevation is always
        ' formatted from sElevM.
        If sICAO <> "" Then
            tbLat.Text = FormatPos(nLat, True)
            tbLon.Text = FormatPos(nLon, False)
        Else
            tbLat.Text = ""
            tbLon.Text = ""
        End If
        tbElev.Text = FormatElev(sElevM)
    End Sub
    ''' <summary>
    ''' Formats by the selected radio button. Decimal mode keeps the sign, so -33.94 gives
    ''' "-33.94*". DD MM gives "S33* 56.4000'". DMS splits the 56.4 minutes into 56 and 0.4 × 60 =
    ''' 24 seconds, giving "S33* 56' 24.00"".
    ''' </summary>
    Private Function FormatPos(ByVal nDDdd As Double, ByVal bLat As Boolean) As String
        Dim nDegWhole, nMIn, nSec As Double
        Dim s1 As String
        '
        If rbDDdd.Checked Then
            s1 = Format(nDDdd, "#00.######") & "*"

        Else
            s1 = GetPosPrefix(nDDdd, bLat)
            nDDdd = Math.Abs(nDDdd)
            nDegWhole = Int(nDDdd)
            nMIn = (nDDdd - nDegWhole) * 60
            If rbDDMM.Checked Then
                s1 &= Format(nDegWhole, "#00") & "* " & Format(nMIn, "00.0000") & "'"
            Else
                nSec = Int(nMIn)
                s1 &= Format(nDegWhole, "#00") & "* " & Format(nSec, "00") & "' " & Format((nMIn - nSec) * 60, "00.00") & """"
            End If
        End If
        '
        Return s1
    End Function
    ''' <summary>
    ''' sElev is always in metres; feet are shown as metres × 3.28, so "100" displays as "328.0" in
    ''' feet or "100.00" in metres.
    ''' </summary>
    Private Function FormatElev(ByVal sElev As String) As String
        '
        If sElev <> "" Then
            ' Val reads only a period as the decimal point, so the separator is normalised first.
            sElev = AIFP.PeriodAsDecSeperator(sElev)
            If rbFeet.Checked Then
                sElev = Format(Val(sElev) * 3.28, "######.0")
            Else
                sElev = Format(Val(sElev), "######.00")
            End If
        End If
        '
        Return sElev
    End Function
    ''' <summary>
    ''' Zero counts as N or E. The ByRef argument is only read.
    ''' </summary>
    Private Function GetPosPrefix(ByRef nPos As Double, ByVal bLat As Boolean) As String
        Dim sPrefix As String
        '
        If bLat Then            'for latitude
            If nPos < 0 Then sPrefix = "S" Else sPrefix = "N"
        Else                    'for longitude
            If nPos < 0 Then sPrefix = "W" Else sPrefix = "E"
        End If
        '
        Return sPrefix
    End Function
    ''' <summary>
    ''' Parses a typed position: an optional leading sign or hemisphere letter, then up to three
    ''' numbers for degrees, minutes and seconds. Each number may be followed by *, ' or " and
    ''' separated by other punctuation. Degrees must be below nMax, and minutes and seconds below
    ''' 60. Any failure returns 1000, which callers treat as invalid because it is above every limit
    ''' they test.
    ''' </summary>
    Private Function EvaluatePos(ByVal sPos As String, ByVal nMax As Integer, ByVal sLead As String) As Double
        Dim nTemp As Double
        Dim nPos As Double
        Dim nLen As Integer
        Dim nNum, nSep As Integer
        Dim s1 As String
        Dim bHasSign As Boolean
        '
        sPos = AIFP.PeriodAsDecSeperator(sPos.Trim)
        If sPos <> "" Then
            '
            'Skip leading sign, update of position type as it is optional and defaults to sLead (where positive = N/E)
            nNum = 0
            s1 = sPos.Substring(0, 1).ToUpper
            If Not IsNumeric(s1) Then nNum += 1
            ' An error is assumed until the whole string has been consumed without a problem.
            bError = True
            bHasSign = s1 = "-" Or s1 = "S" Or s1 = "W"
            ' A leading letter is accepted only if it is in sLead or is a sign, so "E" on a
            ' latitude fails. A "+" is skipped but is not negative.
            If nNum = 0 Or ((sLead & "+-").IndexOf(s1, StringComparison.InvariantCultureIgnoreCase) <> -1) Then
                ' The "|" stop character ends each digit scan inside the string, so Chars never
                ' reads past its end.
                sPos = sPos.Substring(nNum).Trim & "|"
                nNum = 0
                nLen = sPos.Length - 1          'ignoring the intentionally added stop character
                nSep = 1
                Do While nNum < nLen
                    Dim nStart As Integer = 0
                    Do
                        s1 = sPos.Chars(nNum + nStart)
                        If "0123456789.".IndexOf(s1, StringComparison.InvariantCultureIgnoreCase) = -1 Then Exit Do
                        nStart += 1
                    Loop
                    If nStart = 0 Then Exit Do               'not a number?
                    ' Trace for "S 33 56 24": the numbers read are 33, 56 and 24, which give 33 +
                    ' 56/60 + 24/3600 = 33.94. The S then makes the result -33.94.
                    nTemp = Val(sPos.Substring(nNum, nStart))
                    nNum += nStart                          'nNum now = index to the actual character
                    If nSep = 1 Then                        'first number is degrees
                        If nTemp >= nMax Then Exit Do       'greater than max?
                        nPos = nTemp
                    ElseIf nSep = 2 Then                    'second number is minutes
                        If nTemp >= 60 Then Exit Do         'greater than 59?
                        nPos += nTemp / 60
                    ElseIf nSep = 3 Then                    'third number is seconds
                        If nTemp >= 60 Then Exit Do         'greater than 59?
                        nPos += nTemp / 3600
                    Else
                        Exit Do             'a fourth number is error
                    End If
                    If "*'""".IndexOf(sPos.Chars(nNum)) >= 0 Then nNum += 1     'skip trailing  *'"
                    If nNum >= nLen Then                                        'end of string?
                        bError = False
                        Exit Do
                    End If
                    nStart = 0
                    Do While nNum + nStart < nLen
                        s1 = sPos.Substring(nNum + nStart, 1).ToUpper
                        If "0123456789.,ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(s1) >= 0 Then Exit Do
                        nStart += 1
                    Loop
                    nNum += nStart
                    ' A letter after a number, or any character outside this set, ends the parse
                    ' with the error still set.
                    If "0123456789.,*'""".IndexOf(s1) = -1 Then Exit Do           'separator must be one of these or end of string
                    nSep += 1
                Loop
            End If
        Else
            bError = True
        End If
        '
        If Not bError Then
            If bHasSign Then nPos = -nPos
        Else
            nPos = 1000
        End If
        '
        Return nPos
    End Function
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Dim nCount As Integer
        Dim nIndex As Integer
        Dim bNotOK As Boolean
        '
        nIndex = AIFP.GetAirportIndexByICAO(tbICAO.Text)
        If bNew AndAlso nIndex <> -1 Then
            MsgBox("""" & sICAO & """ is already in the airport list.")
        ElseIf Not tbICAO.Text.Trim.Equals(sICAO, StringComparison.InvariantCultureIgnoreCase) AndAlso Not bNew Then
            MsgBox("The ICAO identifier of an airport may not be changed")
            tbICAO.Text = sICAO
        ElseIf EvaluatePos(tbLat.Text, 90, "NS") > 180 Or EvaluatePos(tbLon.Text, 180, "EW") > 180 Then
            MsgBox("One or both of ""Latitude"" and ""Longitude"" are still invalid.")
        Else
            ' An IATA change is checked against the list before anything is written, and a
            ' conflict leaves bNotOK set so no update happens.
            bNotOK = tbIATA.Text <> sOldIATA
            If bNotOK Then
                fThisIATAChanged = True             'a change was made to an IATA code
                If tbIATA.Text <> "" Then           'confirm it is a unique code before allowing a change
                    nCount = AIFP.GetAirportIndexByIATA(tbIATA.Text)
                    bNotOK = False
                    If nCount <> -1 Then
                        Dim as1() As String = Split(AIFP.listAirportList(nCount), "|")
                        Dim sOtherICAO As String = as1(APLIST_ICAO)
                        If Not sOtherICAO.Equals(sOldIATA, StringComparison.InvariantCultureIgnoreCase) Then
                            MsgBox("The entered IATA code is already in use (Airport ICAO = " & sOtherICAO & ").  You must delete that assignment before you can use it for this airport.")
                            bNotOK = True
                        End If
                    End If
                Else
                    bNotOK = False
                End If
            End If
            If Not bNotOK Then
                sICAO = tbICAO.Text.Trim.ToUpper
                GetNamesFromForm()
                '
                UpdateAirportList(nIndex)
            End If
        End If
        '
        EnableControls()
    End Sub
    ''' <summary>
    ''' Takes the IATA code and the name fields that UpdateAirportList writes from the form.
    ''' </summary>
    Private Sub GetNamesFromForm()
        sNewIATA = tbIATA.Text.Trim.ToUpper
        sName = tbName.Text.Trim
        sCity = tbCity.Text.Trim
        sRegion = tbRegion.Text.Trim
        sCountry = tbCountry.Text.Trim
    End Sub
    ''' <summary>
    ''' Builds and stores one record from the fields; nIndex -1 means a new airport. The old record
    ''' is removed before the new one is added, and the same ICAO replaces its earlier line in
    ''' listUpdates, so that list keeps one line per edited airport. Any exception shows its message
    ''' and returns False, which ends a Do All run.
    ''' </summary>
    Private Function UpdateAirportList(ByVal nIndex As Integer) As Boolean
        Dim aAP(APLIST_SIZE - 1) As String
        Dim i As Integer
        Dim sKey, sICAO_IATA As String
        Dim sFlag_9 As String = ""
        Dim sFlag_X As String = ""
        Dim sMsg As String
        Dim as1() As String
        '
        Try
            If nIndex <> -1 Then AIFP.listAirportList.RemoveAt(nIndex)
            '
            'Capitalize first letter of name entries
            If sCountry <> "" Then sCountry = sCountry.Substring(0, 1).ToUpper & sCountry.Substring(1)
            If sRegion <> "" Then sRegion = sRegion.Substring(0, 1).ToUpper & sRegion.Substring(1)
            If sCity <> "" Then sCity = sCity.Substring(0, 1).ToUpper & sCity.Substring(1)
            If sName <> "" Then sName = sName.Substring(0, 1).ToUpper & sName.Substring(1)
            '
            'Set FS9 and FSX flags based on checkboxes and the content of each textbox
            If chkFS9.Checked Then
                sFlag_9 = tbFSXRef.Text.Trim
                If sFlag_9 = "" Then sFlag_9 = "*"         'old style if no FSX ICAO assigned
            End If
            If chkFSX.Checked Then
                sFlag_X = "*"
            End If
            '
            'ensure that all fields contain something before updating the list
            If sCountry = "" Then sCountry = "-"
            If sRegion = "" Then sRegion = "-"
            If sCity = "" Then sCity = "-"
            If sName = "" Then sName = "-"
            aAP(APLIST_ICAO) = sICAO                'stick to 4-letter ICAO code if defined
            aAP(APLIST_IATA) = sNewIATA             'IATA code may or may not be a match
            aAP(APLIST_COUNTRY) = sCountry
            aAP(APLIST_REGION) = sRegion
            aAP(APLIST_CITY) = sCity
            aAP(APLIST_NAME) = sName
            ' FormatPosForFile writes the same layout that ValidateDDMMmmPos reads back, and the
            ' "M" suffix matches the elevation check in DisplayAPData.
            aAP(APLIST_LAT) = FormatPosForFile(nLat, True)
            aAP(APLIST_LON) = FormatPosForFile(nLon, False)
            aAP(APLIST_ELEV) = sElevM & "M"
            aAP(APLIST_FLAG_9) = sFlag_9            'flag alone is sufficient file entry
            aAP(APLIST_FLAG_X) = sFlag_X            'same
            sKey = Join(aAP, "|")
            'add a new airport and alpha sort it
            AIFP.AddToAirportList(sKey)
            '
            For i = 0 To listUpdates.Count - 1
                as1 = Split(listUpdates(i), "|", -1)
                If as1(APLIST_ICAO).Equals(sICAO, StringComparison.InvariantCultureIgnoreCase) Then Exit For
            Next i
            If i < listUpdates.Count Then listUpdates.RemoveAt(i)
            listUpdates.Add(sKey)
            bFileChanged = True
            If fThisIATAChanged Then
                fThisIATAChanged = False            'the change is written once, for this airport
                bIATAChanged = True
                sICAO_IATA = sICAO & "," & sNewIATA
                ' BinarySearch needs the list sorted. Searching "ICAO," gives the insertion point,
                ' so an existing "ICAO,IATA" line sorts right there. For example, in
                ' ["ABCD,AB1","EFGH,EF2"], searching "EFGH," returns -2, so i = 1, and that line
                ' is replaced, or removed when the new IATA code is empty.
                i = -listICAO_IATA.BinarySearch(sICAO & ",") - 1
                If i < listICAO_IATA.Count AndAlso listICAO_IATA(i).StartsWith(sICAO & ",", StringComparison.InvariantCultureIgnoreCase) Then
                    If sNewIATA <> "" Then
                        listICAO_IATA(i) = sICAO_IATA
                    Else
                        listICAO_IATA.RemoveAt(i)
                    End If
                Else
                    listICAO_IATA.Insert(i, sICAO_IATA)
                End If
            End If
            sMsg = "Airport saved/updated"
            If (sCountry = "-" Or sCity = "-") And Not AIFP.bSuppressWarnings Then
                sMsg &= " However, without a country/region/city entry, you will not be able to use local times."
            End If
            If Not bDoAll Then MsgBox(sMsg)
        Catch ex As Exception
            MsgBox("Unable to update the airport list." & vbCrLf & ex.Message)
            Return False
        End Try
        '
        Return True
    End Function
    ''' <summary>
    ''' For example, -33.94 gives prefix "S", whole degrees 33 and minutes 0.94 × 60 = 56.4, so the
    ''' result is "S33* 56.40000'".
    ''' </summary>
    Private Function FormatPosForFile(ByVal nPos As Double, ByVal bLat As Boolean) As String
        Dim nDegWhole As Double
        Dim sLead As String
        '
        sLead = GetPosPrefix(nPos, bLat)
        nPos = Math.Abs(nPos)
        nDegWhole = Int(nPos)
        Return sLead & Format(nDegWhole, "#00") & "* " & Format((nPos - nDegWhole) * 60, "00.00000") & "'"
    End Function
    ''' <summary>
    ''' The three files are written in order, and AndAlso stops at the first failed write, leaving
    ''' bFileChanged set and showing no message. After a full write, each temporary airport now in
    ''' the list is dropped from AIFP.listAirports_Temp and from the lines read into listU2.
    ''' </summary>
    Private Sub SaveFile()
        Dim i As Integer
        Dim s As String = ""
        Dim listU2 As New List(Of String)
        '
        If Utilities.WriteTextFile_List(Application.StartupPath & "\AirportList.dat", AIFP.listAirportList) AndAlso
            Utilities.WriteTextFile_List(Application.StartupPath & "\AirportList-Updates.dat", listUpdates) AndAlso
            Utilities.WriteTextFile_List(Application.StartupPath & "\ICAO-IATA.dat", listICAO_IATA) Then
            'remove already assigned airports from Airport_Temp.dat and its loaded list
            If Utilities.ReadTextFile_List(Application.StartupPath & "\Airport_Temp.dat", listU2) Then
                ' Both loops run backwards so RemoveAt does not shift items not yet visited.
                For i = AIFP.listAirports_Temp.Count - 1 To 0 Step -1
                    s = AIFP.listAirports_Temp(i).Trim
                    If AIFP.GetAirportIndexByICAO(s) <> -1 Then
                        s &= ","
                        Dim z As Integer
                        For z = listU2.Count - 1 To 0 Step -1
                            If listU2(z).StartsWith(s, StringComparison.InvariantCultureIgnoreCase) Then
                                listU2.RemoveAt(z)
                                Exit For
                            End If
                        Next z
                        AIFP.listAirports_Temp.RemoveAt(i)
                    End If
                Next i
            End If
            bFileChanged = False

            MsgBox("Updated airport list saved.")

        End If
    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveFile()
        MessageBox_NonModal.MsgBox_NonModal("Updates saved to ""AirportList.dat"".", 0, 2000, False)
    End Sub
    Private Sub Form_Closing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Answering No closes without saving; Cancel keeps the editor open.
        If btnSave.Enabled And bFileChanged Then
            Dim nResponse As Integer
            '
            nResponse = MsgBox("Changes have not yet been saved.  Do you wish to save them?", vbYesNoCancel)
            If nResponse = vbCancel Then
                e.Cancel = True
            ElseIf nResponse = vbYes Then
                ' SaveFile clears bFileChanged only when all three files were written.
                btnSave_Click(Nothing, Nothing)
                ' A failed save keeps the editor, and its changes, open.
                e.Cancel = bFileChanged
            End If
        End If
        ' These run only when the editor closes.
        If e.Cancel Then Exit Sub
        AIFP.GetAirportList()
        AIFP.MakeAPIndicesLists()
    End Sub
    Private Sub rbDDdd_CheckedChanged(sender As Object, e As EventArgs) Handles rbDDdd.CheckedChanged, rbMeters.CheckedChanged,
        rbDMS.CheckedChanged, rbFeet.CheckedChanged, rbFeet.CheckedChanged
        ' Redisplays from the stored nLat, nLon and sElevM, so changing the format or unit never
        ' re-parses the text boxes.
        DisplayPos()
        EnableControls()
    End Sub
    Private Sub tbICAO_LostFocus(sender As Object, e As EventArgs) Handles tbICAO.LostFocus
        ' Upper-cases the code and keeps sICAO in step with the box, which EnableControls reads.
        sICAO = tbICAO.Text.ToUpper
        tbICAO.Text = sICAO
    End Sub
    Private Sub tbIATA_LostFocus(sender As Object, e As EventArgs) Handles tbIATA.LostFocus
        sNewIATA = tbIATA.Text.ToUpper
        tbIATA.Text = sNewIATA
    End Sub
    Private Sub tbLat_LostFocus(sender As Object, e As EventArgs) Handles tbLat.LostFocus
        Dim nLatitude As Double
        '
        If tbLat.Text <> "" Then
            ' nLat changes only on valid input. Invalid text stays in the box and is caught again
            ' by Apply's check.
            nLatitude = EvaluatePos(tbLat.Text, 90, "NS")
            If nLatitude < 90 Then
                nLat = nLatitude
                tbLat.Text = FormatPos(nLat, True)
            Else
                MsgBox("Latitude is invalid")
            End If
        End If
    End Sub
    Private Sub tbLon_LostFocus(sender As Object, e As EventArgs) Handles tbLon.LostFocus
        Dim nLongitude As Double
        '
        If tbLon.Text <> "" Then
            nLongitude = EvaluatePos(tbLon.Text, 180, "EW")
            If nLongitude < 180 Then
                nLon = nLongitude
                tbLon.Text = FormatPos(nLon, False)
            Else
                MsgBox("Longitude is invalid")
            End If
        End If
    End Sub
    Private Sub tbElev_LostFocus(sender As Object, e As EventArgs) Handles tbElev.LostFocus
        Dim nElev As Double
        '
        If tbElev.Text <> "" Then
            ' Input in feet is divided by 3.28 and stored in metres. For example, 328 ft becomes
            ' "100.00", which shows as "328.0" in feet.
            nElev = Val(AIFP.PeriodAsDecSeperator(tbElev.Text))
            If rbFeet.Checked Then
                nElev /= 3.28
            End If
            sElevM = Format(nElev, "#####.00")
            tbElev.Text = FormatElev(sElevM)
        End If
    End Sub
    Private Sub chkVer_CheckedChanged(sender As Object, e As EventArgs) Handles chkFS9.CheckedChanged, chkFSX.CheckedChanged
        ' Any change with FS9 unchecked records "FSX", whatever the FSX box shows.
        If chkFS9.Checked Then
            sLastAirportEdit_FSVer = "FS9"
        Else
            sLastAirportEdit_FSVer = "FSX"
        End If
        EnableControls()
    End Sub
End Class
End Namespace
