' Lets the user look up an airport by code, view the standard and summer time values held for its
' country, region and city, edit them and write them back to Timezone.dat. Lookups read the
' airport list and UTC offset list kept by FlightPlanner. Apply edits that offset list in memory
' and Save writes it to disk. Apply works from the state the last lookup left: nIndex_City and the
' two base strings, which it compares against the text boxes. Two flags track unapplied edits and
' unsaved list changes and decide which buttons are enabled.
Imports System.IO

Namespace AI_Flight_Planner
Public Class TimezoneEditor

    Public myCaller As FlightPlanner

    ''' <summary>
    ''' Field positions in a pipe-delimited timezone row of TZ_SIZE fields; for example country X,
    ''' empty region, city Y and offsets +1 and +2 are stored as X|-|Y|+1|+2.
    ''' </summary>
    Private Const TZ_COUNTRY As Integer = 0
    Private Const TZ_REGION As Integer = 1
    Private Const TZ_CITY As Integer = 2
    Private Const TZ_STANDARD As Integer = 3
    Private Const TZ_SUMMER As Integer = 4
    Private Const TZ_SIZE As Integer = 5

    ''' <summary>
    ''' Field positions in a pipe-delimited airport list row; only the name, city, region and
    ''' country positions are read here.
    ''' </summary>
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

    Public Class AsciiCompare
        Implements IComparer(Of String)
        ''' <summary>
        ''' Ordinal, case-insensitive comparison, so "abc" and "ABC" compare equal and order follows
        ''' character codes rather than culture rules.
        ''' </summary>
        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            Return String.Compare(x, y, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Private Sub EditLocalTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The offset list is sorted before any lookup, so every index later held in nIndex_City
        ' refers to a position in this sorted order.
        FlightPlanner.listUTCOffsets.Sort(New AsciiCompare)
        ClearItems()
        EnableButtons()
    End Sub

    Private bFileChanged As Boolean = False
    Private bTZDataChanged As Boolean = False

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
        ' Resetting the index to -1 makes a later Apply append a new row rather than replace or
        ' remove one.
        sTZStandard_Base = ""
        sTZSummer_Base = ""
        nIndex_City = -1
    End Sub

    Private sTZFile As String
    Private sTZStandard_Base As String
    Private sTZSummer_Base As String
    Private nIndex_City As Integer = -1

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click

        If tbICAO_IATA.Text <> "" Then
            Dim sICAO_IATA As String = tbICAO_IATA.Text
            ' If the code is not found as given, the other code system is tried, based on the IATA
            ' checkbox, and that match is used only if the user confirms it.
            Dim nIndex_Airport As Integer = FlightPlanner.GetAirportIndexByDes(sICAO_IATA)
            If nIndex_Airport = -1 Then
                Dim sUseCode As String
                Dim sNameCode As String
                If FlightPlanner.chkIATA.Checked = True Then
                    nIndex_Airport = FlightPlanner.GetAirportIndexByICAO(sICAO_IATA)
                    sUseCode = "ICAO"
                    sNameCode = "IATA"
                Else
                    nIndex_Airport = FlightPlanner.GetAirportIndexByIATA(sICAO_IATA)
                    sUseCode = "IATA"
                    sNameCode = "ICAO"
                End If
                If nIndex_Airport <> -1 Then
                    If MsgBox("Do you mean " & sUseCode & " code """ _
                        & sICAO_IATA & """?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        nIndex_Airport = -1
                    End If
                Else
                    MsgBox("No airport in AirportList.dat uses that " & sNameCode & " code.")
                End If
            End If

            If nIndex_Airport <> -1 Then
                Dim sArr() As String
                ' The row is split on "|" and read by the APLIST positions, so it must hold at
                ' least four fields.
                sArr = Split(FlightPlanner.listAirportList(nIndex_Airport), "|")
                lblName.Text = sArr(APLIST_NAME)
                lblCity.Text = sArr(APLIST_CITY)
                lblRegion.Text = sArr(APLIST_REGION)
                lblCountry.Text = sArr(APLIST_COUNTRY)

                GetTimeZoneIndex()
            Else
                ClearItems()
            End If
            EnableButtons()
        Else
            MsgBox("Please enter an ICAO airport code.")
        End If
    End Sub

    Private Sub GetTimeZoneIndex()
        ' The city lookup runs only if the country/region lookup with city "-" does not return -1;
        ' the index it returns is what Apply later replaces, inserts at or removes.
        If FlightPlanner.GetLocalTime(lblCountry.Text, lblRegion.Text, "-", _
                                sTZStandard_Base, sTZSummer_Base) <> -1 Then
            nIndex_City = FlightPlanner.GetLocalTime(lblCountry.Text, lblRegion.Text, lblCity.Text, _
                                tbStandard.Text, tbSummer.Text)
        Else
            sTZStandard_Base = ""
            sTZSummer_Base = ""
            nIndex_City = -1
            If MsgBox("No timezone data is available for this country/region.  " _
                + "Would you like to enter it now?", MsgBoxStyle.YesNo) = vbYes Then
                ' With "-" as the city, Apply builds a region-level row; because nIndex_City is -1
                ' and there is no old city, that row is appended.
                lblCity.Text = "-"
                lblName.Text = "-"
            Else
                nIndex_City = -1
            End If
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim sArr(TZ_SIZE - 1) As String
        Dim sOldCity As String = ""
        ' sOldCity holds the city field of the row the lookup pointed to, and stays empty when
        ' there is none.
        If nIndex_City >= 0 Then
            sOldCity = Split(FlightPlanner.listUTCOffsets(nIndex_City), "|")(TZ_CITY)
        End If
        ' When both boxes match the base values, a row for this same city only repeats them and is
        ' removed; with no such row nothing changes.
        If tbStandard.Text = sTZStandard_Base _
            AndAlso tbSummer.Text = sTZSummer_Base Then

            If nIndex_City >= 0 AndAlso sOldCity = lblCity.Text Then
                ' Delete
                FlightPlanner.listUTCOffsets.RemoveAt(nIndex_City)
                bFileChanged = True
            End If
        Else
            ' Change or added string
            sArr(TZ_COUNTRY) = lblCountry.Text
            ' Blank or space-only labels, such as the single space ClearItems leaves, are stored
            ' as "-" so the row keeps all five fields.
            If sArr(TZ_COUNTRY).Trim = "" Then
                sArr(TZ_COUNTRY) = "-"
            End If
            sArr(TZ_REGION) = lblRegion.Text
            If sArr(TZ_REGION).Trim = "" Then
                sArr(TZ_REGION) = "-"
            End If
            sArr(TZ_CITY) = lblCity.Text
            If sArr(TZ_CITY).Trim = "" Then
                sArr(TZ_CITY) = "-"
            End If
            sArr(TZ_STANDARD) = tbStandard.Text
            sArr(TZ_SUMMER) = tbSummer.Text
            ' Same city: the row is overwritten in place; a row for another city: the new row is
            ' inserted at that index, ahead of it; no row: it is appended.
            If nIndex_City >= 0 AndAlso sOldCity = lblCity.Text Then
                ' Change
                FlightPlanner.listUTCOffsets(nIndex_City) = _
                    Join(sArr, "|")
            ElseIf sOldCity <> "" Then
                ' Insert new line in list of changed strings
                FlightPlanner.listUTCOffsets.Insert(nIndex_City, Join(sArr, "|"))
            Else
                ' Add new line in list of changed strings
                FlightPlanner.listUTCOffsets.Add(Join(sArr, "|"))
            End If
            bFileChanged = True
        End If
        MsgBox("Update accepted")
        ' Apply is disabled again until the next key press in an offset box.
        bTZDataChanged = False
        EnableButtons()
    End Sub

    Private Sub SaveFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim file_stream As StreamWriter = Nothing

        Dim sTZFile As String = Application.StartupPath & "\Timezone"
        Dim nIndex As Integer

        Try
            ' The current file is copied to .bak, overwriting an older backup, before the .dat
            ' file is truncated and rewritten as ASCII.
            My.Computer.FileSystem.CopyFile(sTZFile & ".dat", sTZFile & ".bak", True)
            file_stream = My.Computer.FileSystem.OpenTextFileWriter(sTZFile & ".dat", _
                False, System.Text.Encoding.ASCII)
            For nIndex = 0 To FlightPlanner.listUTCOffsets.Count - 1
                ' Empty entries are skipped, so blank rows produce no blank lines in the file.
                If FlightPlanner.listUTCOffsets(nIndex) <> "" Then
                    file_stream.WriteLine(FlightPlanner.listUTCOffsets(nIndex))
                End If
            Next
            file_stream.Close()
            MsgBox("Updated timezone data saved.")
            bFileChanged = False
            EnableButtons()
        Catch ex As Exception
            MsgBox("Unable to write file """ & sTZFile & ".dat""." _
                 & vbCrLf & ex.Message)
        Finally
            If Not (file_stream Is Nothing) Then
                file_stream.Close()
                file_stream.Dispose()
            End If
        End Try
        ' The form closes after the save attempt whether or not the write succeeded.
        FlightPlanner.lbAP.Update()
        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Only applied but unsaved list changes trigger the warning; edits that were never applied
        ' are dropped without a prompt.
        If bFileChanged = True Then
            If vbYes <> MsgBox("Changes made to the file will not been saved. Exit anyway?", MsgBoxStyle.YesNo) Then
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    Private Sub tbICAO_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbICAO_IATA.LostFocus
        tbICAO_IATA.Text = tbICAO_IATA.Text.ToUpper()
    End Sub

    ''' <summary>
    ''' Any key press in either offset box, including keys that leave the text unchanged, marks the
    ''' data as edited and enables Apply.
    ''' </summary>
    Private Sub tbStandard_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSummer.KeyPress, tbStandard.KeyPress
        bTZDataChanged = True
        EnableButtons()
    End Sub
End Class
End Namespace
