' Provides a dialog for editing the standard and summer UTC offsets of an airport's location. The
' user looks up an airport by code; its name, city, region and country are read from
' AIFP.listAirportList. The region-wide offsets and any city entry are then looked up in
' AIFP.listUTCOffsets. Apply changes that in-memory list, and Save writes it to Timezone.dat. Two
' flags hold state across handlers: bTZDataChanged enables Apply and bFileChanged enables Save,
' and both are read by EnableButtons.
Namespace AIFP
Public Class TimezoneEditor
    Private Const TZ_COUNTRY As Integer = 0
    Private Const TZ_REGION As Integer = 1
    Private Const TZ_CITY As Integer = 2
    Private Const TZ_STANDARD As Integer = 3
    Private Const TZ_SUMMER As Integer = 4
    Private Const TZ_SIZE As Integer = 5

    Private Const APLIST_ICAO As Integer = 9    ' ICAO code
    Private Const APLIST_IATA As Integer = 10   ' IATA code
    Private Const APLIST_NAME As Integer = 3    ' Airport name (without city)
    Private Const APLIST_CITY As Integer = 2    ' City where airport resides
    Private Const APLIST_REGION As Integer = 1  ' State or Provincial code
    Private Const APLIST_COUNTRY As Integer = 0 ' Country code
    Private Const APLIST_LAT As Integer = 4     ' Decimal latitude of airport
    Private Const APLIST_LON As Integer = 5     ' Decimal longitude of airport
    Private Const APLIST_ELEV As Integer = 6    ' Elevation of airport
    Private Const APLIST_FLAG_9 As Integer = 7
    Private Const APLIST_FLAG_X As Integer = 8
    Private Const APLIST_SIZE As Integer = 11

    Private bFileChanged As Boolean = False
    Private bTZDataChanged As Boolean = False
    Private sTZFile As String
    ''' <summary>
    ''' Region-wide offsets found for the airport's country and region. btnApply compares the edited
    ''' offsets against them to decide whether a city entry is needed at all.
    ''' </summary>
    Private sTZStandard_Base, sTZSummer_Base As String
    ''' <summary>
    ''' Index into AIFP.listUTCOffsets of the entry returned by the city lookup, or -1 when there is
    ''' none. It is set in GetTimeZoneIndex and used by btnApply.
    ''' </summary>
    Private nIndex_City As Integer = -1

    ''' <summary>
    ''' Shared so that Open can set it before ShowDialog raises Load, which reads it. It keeps its
    ''' value between openings.
    ''' </summary>
    Public Shared sOpeningICAO As String = ""   'ICAO Code to load when the form opens
    Public Shared Sub Open(ByVal sICAO As String)
        Dim tz As New TimezoneEditor()

        sOpeningICAO = sICAO
        tz.ShowDialog()
        tz.Dispose()
        tz = Nothing

    End Sub
    Private Sub EditLocalTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nIndex As Integer

        ' Sorts the offsets list case-insensitively with the invariant culture before any index
        ' into it is taken, so the stored indices stay valid while the dialog is open.
        AIFP.listUTCOffsets.Sort(New AsciiCompare)

        ClearItems()

        ' Set after ClearItems, which blanks this box.
        tbICAO_IATA.Text = sOpeningICAO
        If sOpeningICAO <> "" Then
            nIndex = AIFP.GetAirportIndexByICAO(sOpeningICAO)
            If nIndex <> -1 Then DisplayData(nIndex)

        End If

        EnableButtons()

    End Sub
    Public Class AsciiCompare
        Implements System.Collections.Generic.IComparer(Of String)

        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            Return String.Compare(x, y, System.StringComparison.InvariantCultureIgnoreCase)

        End Function
    End Class
    Private Sub EnableButtons()
        btnApply.Enabled = bTZDataChanged
        btnSave.Enabled = bFileChanged

    End Sub
    Private Sub ClearItems()

        tbICAO_IATA.Text = ""
        tbSummer.Text = ""
        tbStandard.Text = ""
        lblName.Text = " "
        lblCity.Text = " "
        lblRegion.Text = " "
        lblCountry.Text = " "

        sTZStandard_Base = ""
        sTZSummer_Base = ""
        nIndex_City = -1
    End Sub
    Private Sub DisplayData(ByVal nIndex As Integer)
        Dim sLine() As String
        Dim sTmp As String

        If nIndex <> -1 Then
            sTmp = AIFP.listAirportList(nIndex)
            sLine = Split(sTmp, "|")

            ' Labels must be filled before GetTimeZoneIndex, which reads its lookup keys from
            ' them.
            lblName.Text = sLine(APLIST_NAME)
            lblCity.Text = sLine(APLIST_CITY)
            lblRegion.Text = sLine(APLIST_REGION)
            lblCountry.Text = sLine(APLIST_COUNTRY)

            GetTimeZoneIndex()

        End If
    End Sub
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim nIndex As Integer
        Dim sCode, sNew As String

        If tbICAO_IATA.Text <> "" Then
            Dim sDes As String
            sDes = tbICAO_IATA.Text

            ' If the code is not found as the kind of code currently in use, it is retried as the
            ' other kind. A hit there is only used once the user confirms it in the Yes/No prompt.
            nIndex = AIFP.GetAirportIndexByDes(sDes)    'Check if ICAO (or IATA) code exists.
            If nIndex = -1 Then           'Airport code does not exist, try the other kind of code
                If AIFP.bUseIATA Then
                    nIndex = AIFP.GetAirportIndexByICAO(sDes)
                    sCode = "ICAO" : sNew = "IATA"
                Else
                    nIndex = AIFP.GetAirportIndexByIATA(sDes)
                    sCode = "IATA" : sNew = "ICAO"
                End If

                If nIndex <> -1 Then
                    If MsgBox("Do you mean " & sCode & " code """ & sDes & """?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        nIndex = -1
                    End If
                Else
                    MsgBox("No airport in AirportList.dat uses that " & sNew & " code.")
                End If
            End If
            If nIndex <> -1 Then
                DisplayData(nIndex)
            Else
                ClearItems()

            End If

            EnableButtons()
        Else
            MsgBox("Please enter an ICAO airport code.")

        End If

    End Sub
    Private Sub GetTimeZoneIndex()  'Obtains timezone information and displays it.  
        Dim sCountry, sRegion, sCity As String
        Dim nResult As Integer

        ' The first lookup uses "-" as the city, the same placeholder btnApply writes for a blank
        ' city, so it finds the region-wide entry. Only when that succeeds is the actual city
        ' looked up.
        nResult = AIFP.GetLocalTimeOffsets(lblCountry.Text, lblRegion.Text, "-", sTZStandard_Base, sTZSummer_Base)
        If nResult <> -1 Then
            sCountry = lblCountry.Text
            sRegion = lblRegion.Text
            sCity = lblCity.Text

            nIndex_City = AIFP.GetLocalTimeOffsets(sCountry, sRegion, sCity, tbStandard.Text, tbSummer.Text)
        Else
            sTZStandard_Base = ""
            sTZSummer_Base = ""
            nIndex_City = -1
            If MsgBox("No timezone data is available for this country/region.  Would you like to enter it now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Setting the city and name to "-" makes Apply write a region-wide entry. Because
                ' both base strings are blank, any non-blank offset counts as a change.
                lblCity.Text = "-" : lblName.Text = "-"
            Else
                nIndex_City = -1
            End If
        End If

    End Sub
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim sExistingCity As String = "",
            sLine(TZ_SIZE - 1) As String,
            sTmp() As String

        If nIndex_City >= 0 Then
            sTmp = Split(AIFP.listUTCOffsets(nIndex_City), "|")
            sExistingCity = sTmp(TZ_CITY)
        End If

        ' Edited offsets equal to the region base make a city entry redundant. If a matching city
        ' entry exists, it is removed rather than rewritten; otherwise nothing in the list
        ' changes.
        If ((tbStandard.Text.Equals(sTZStandard_Base, StringComparison.InvariantCultureIgnoreCase)) AndAlso _
            (tbSummer.Text.Equals(sTZSummer_Base, StringComparison.InvariantCultureIgnoreCase))) Then
            If sExistingCity.Equals(lblCity.Text, StringComparison.InvariantCultureIgnoreCase) Then
                AIFP.listUTCOffsets.RemoveAt(nIndex_City)       'Unchanged - remove existing city timezone entry.
                bFileChanged = True         'Flag that the file will need to be updated.
            End If
        Else            'UTC offset is different, changes were accepted.
            ' Builds a five-field, pipe-joined line, with blank country, region or city stored as
            ' "-". For example, country "US", region "AZ" and a blank city give "US|AZ|-|"
            ' followed by the two offsets.
            sLine(TZ_COUNTRY) = lblCountry.Text         'Store each of the 5 fields in an array.          
            If sLine(TZ_COUNTRY).Trim = "" Then sLine(TZ_COUNTRY) = "-"
            sLine(TZ_REGION) = lblRegion.Text
            If sLine(TZ_REGION).Trim = "" Then sLine(TZ_REGION) = "-"
            sLine(TZ_CITY) = lblCity.Text
            If sLine(TZ_CITY).Trim = "" Then sLine(TZ_CITY) = "-"
            sLine(TZ_STANDARD) = tbStandard.Text
            sLine(TZ_SUMMER) = tbSummer.Text

            ' Three cases: the city at nIndex_City matches, so it is replaced in place; a
            ' different city is there, so the new line is inserted before it; or there is no
            ' entry, so the line is appended and nIndex_City points at it for later Applies.
            If sExistingCity.Equals(lblCity.Text, StringComparison.InvariantCultureIgnoreCase) Then    'Update existing data
                AIFP.listUTCOffsets(nIndex_City) = Join(sLine, "|")
            ElseIf sExistingCity <> "" Then                         'Programm found City in wrong spot.  Insert in correct spot alphabetically.
                AIFP.listUTCOffsets.Insert(nIndex_City, Join(sLine, "|"))
            Else
                AIFP.listUTCOffsets.Add(Join(sLine, "|"))
                nIndex_City = AIFP.listUTCOffsets.Count - 1
            End If
            bFileChanged = True         'Flag that the file will need to be updated.
        End If

        MsgBox("Update accepted")
        bTZDataChanged = False
        EnableButtons()

    End Sub
    Private Sub SaveFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim bResult As Boolean

        ' The file is written to the application's startup folder. On failure bFileChanged stays
        ' True, so Save remains enabled.
        bResult = Utilities.WriteTextFile_List(Application.StartupPath & "\Timezone.dat", AIFP.listUTCOffsets)
        If bResult Then
            bFileChanged = False
            MsgBox("Updated timezone data saved.")
            AIFP.lbAP.Update()
            Me.Close()
        End If

    End Sub
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save is enabled only when bFileChanged is True, so the prompt appears exactly when Apply
        ' has changed the list without a successful save.
        Select Case btnSave.Enabled And bFileChanged
            Case True
                Select Case MsgBox("Changes have not yet been saved.  Do you wish to save them?", MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Cancel
                        e.Cancel = True
                    Case MsgBoxResult.Yes
                        SaveFile(Nothing, Nothing)
                        ' SaveFile clears bFileChanged only on a successful write, so a failed
                        ' save keeps the form open.
                        If bFileChanged Then
                            e.Cancel = True
                        Else
                            MessageBox_NonModal.MsgBox_NonModal("Updates saved to ""Timezone.dat"".", MessageBoxButtons.OK, 2000, False)
                        End If
                End Select
        End Select
    End Sub
    Private Sub tbICAO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbICAO_IATA.LostFocus
        ' Upper-cases the typed code when the box loses focus.
        tbICAO_IATA.Text = tbICAO_IATA.Text.ToUpper

    End Sub
    ''' <summary>
    ''' Fires on every key press in either offset box, even one that leaves the text unchanged, and
    ''' enables Apply.
    ''' </summary>
    Private Sub tbStandard_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbStandard.KeyPress, tbSummer.KeyPress
        bTZDataChanged = True
        EnableButtons()

    End Sub
End Class
End Namespace
