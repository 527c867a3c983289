Option Explicit On
Option Compare Binary

Namespace WindowsApplication1
Public Class TimezoneEditor
    ''' <summary>
    ''' This must be assigned before the form loads. Load and Open call it for the progress bar and
    ''' the airport lookup.
    ''' </summary>
    Public myCaller As FlightPlanner

    '******************************************************************************************
    '* TimezoneEditor
    '*
    '* Provides a GUI interface for creating and editing timezone data (used by all
    '* my programs to calculate local times outside of Flight Planner).
    '*
    '* Timezone    = Info about local and summer (DST) timezones for country/region/city.
    '*               There will be one record for every iteration of the country/city.
    '* Airport     = Info about airports. The country, city, and region data will be used 
    '*               to match airports and timezones.
    '*
    '******************************************************************************************

    'Maps Timezone data stored in arraylist with format: 
    Const TZ_COUNTRY = 0
    ''' <summary>
    ''' These are field positions within one "|"-separated line of alTZ.
    ''' </summary>
    Const TZ_REGION = 1
    Const TZ_CITY = 2
    Const TZ_STANDARD = 3
    Const TZ_SUMMER = 4
    Const TZ_SIZE = 4

    'Maps Airport data stored in arraylist with format: 
    Const AP_ICAO = 9       'AirportID (note decimal point)
    Const AP_NAME = 3       'Name
    Const AP_CITY = 2       'City: "" for oceans
    Const AP_REGION = 1     'Country/state/region within country
    Const AP_COUNTRY = 0    'Country
    Const AP_LAT = 4        'Lat(North)
    Const AP_LON = 5        'Lon(East)
    Const AP_ALT = 6        'Elevation in feet
    Const AP_FLAG_9 = 7     'Flag consisting of characters 1-9 (= 9 if char >= 9 or fl. level)
    Const AP_FLAG_X = 8     'Flag consisting of character 10 (* for special airport, - for >9) - rarely used now
    ''' <summary>
    ''' Like TZ_SIZE, this is the highest index, not a count.
    ''' </summary>
    Const AP_SIZE = 9

    'Whether data has been written to file in current session
    Dim fFileChanged As Boolean = False

    'Filenames
    Dim strTZFile As String

    'Whether this timezone is a new one
    Dim fNew As Boolean = True
    Dim fError As Boolean

    ''' <summary>
    ''' These hold the offsets of the first record for the airport's country and region.
    ''' </summary>
    Dim strTZStandard_Base, strTZSummer_Base As String
    Dim nIndex_Base, nIndex_Item As Integer

    'ArrayList for the csv data taken from "timezones.dat"
    Dim alTZ As New ArrayList

    Private Sub EditLocalTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set up initial parameters:

        Dim sr As IO.StreamReader

        'Open  Timezones file and read in data from file. Code taken from MapperLayerData:

        myCaller.NewProgressBar(5000, "Loading time zone data", "EditLocalTime")

        sr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\Timezone.dat")
        Do Until sr.EndOfStream = True
            Application.DoEvents()                      'Allow other events (e.g. clock tick) to occur

            If myCaller.fAbort Then
                sr.Close()
                myCaller.CloseProgressBar("EditLocalTime")
                Me.Close()
                Exit Sub
            End If

            alTZ.Add(sr.ReadLine)

            myCaller.IncProgressBar(1)                  'Increment the progress bar
        Loop
        sr.Close()

        'Sort the data into ascending order (countryname,province,city):
        alTZ.Sort()

        myCaller.CloseProgressBar("EditLocalTime")

        fFileChanged = False

        ClearItems()
        EnableButtons()
    End Sub

    Private Sub EnableButtons()
        ' A summer offset is not required, since it is left blank where there is no DST.
        btnApply.Enabled = (tbICAO.Text <> "") And (tbStandard.Text <> "")
    End Sub

    Private Sub ClearItems()
        'Clear all items on the form:
        tbICAO.Text = ""
        tbSummer.Text = ""
        tbStandard.Text = ""

        ' The labels get a single space rather than "", and GetTimeZoneIndex builds its key from
        ' these texts.
        lblName.Text = " "
        lblCity.Text = " "
        lblRegion.Text = " "
        lblCountry.Text = " "

        strTZStandard_Base = ""
        strTZSummer_Base = ""
        nIndex_Base = 0
        nIndex_Item = 0

    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        'Opens the dialog box for the timezone corresponding to the icao airport code in the
        'source textbox
        Dim values() As String

        'If a value was entered into Source textbox
        '-----------------------------------------------------------------------------------

        If tbICAO.Text <> "" Then
            values = myCaller.GetAirportData(tbICAO.Text, False)

            If Not values Is Nothing Then
                'Put airport data in display:
                lblName.Text = values(AP_NAME)
                lblCity.Text = values(AP_CITY)
                lblRegion.Text = values(AP_REGION)
                lblCountry.Text = values(AP_COUNTRY)

                ' This is -1 when the lookup failed inside the Catch.
                nIndex_Item = CInt(GetTimeZoneIndex(True))
            Else
                ClearItems()
            End If

            EnableButtons()
        Else
            MsgBox("Please enter an ICAO airport code.")
        End If

    End Sub

    Private Function GetTimeZoneIndex(ByVal fGetValues As Boolean) As Object
        'Locates the timezone info for the given country/city.
        'If fGetValues is true, then the value is copied to the textboxes to the dialog.
        'Searches through the cityname for the closest match.
        '-----------------------------------------------------------------------------------
        Dim values() As String
        Dim nindex As Integer
        Dim strCountry, strRegion, strCity As String
        Dim strLook As String

        strCountry = lblCountry.Text
        strRegion = lblRegion.Text
        strCity = lblCity.Text
        fNew = True

        'Build the search key from country and region
        strLook = strCountry & "|" & strRegion & "|"

        ' Look up the nearest country/city
        '-----------------------------------------
        nindex = -alTZ.BinarySearch(strLook) - 1

        'Look through array, starting from where the search key was found (if found), until a match
        'is found.
        Try
            ' Each record sorts after its own "country|region|" prefix, so the complement of
            ' BinarySearch's result is the first record for this country and region. If no record
            ' sorts after the key, the index equals alTZ.Count, which is returned as the place
            ' for a new record.
            If nindex < alTZ.Count AndAlso alTZ(nindex).startswith(strLook) Then

                nIndex_Base = nindex
                While nindex < alTZ.Count
                    values = Split(CStr(alTZ.Item(nindex)), "|")

                    'Check the array returns the correct number of values
                    fError = values.GetUpperBound(0) <> TZ_SUMMER

                    ' A record is valid only with five fields (upper bound 4). On a malformed line
                    ' its index is returned and fError stays set.
                    If fError Then Return nindex

                    'Check that we can escape from the loop if the desired values have been found
                    If values(TZ_COUNTRY) <> strCountry Or values(TZ_REGION) <> strRegion Or _
                    values(TZ_CITY) > strCity Then
                        ' The city names have passed the wanted city in sort order, so there is no
                        ' record for this city. The place for a new record is returned, and the form
                        ' keeps the values of the region's first record.
                        fNew = True
                        Return nindex

                    ElseIf fGetValues And (nindex = nIndex_Base Or values(TZ_CITY) = strCity) Then
                        'Possible that GetValues = True (data added to form) but nindex = Nindex_Base,
                        ' if the first cityname is closest. Still need to do comparison of the cityname though!

                        tbStandard.Text = values(TZ_STANDARD)
                        tbSummer.Text = values(TZ_SUMMER)

                        ' Only the region's first record sets the base values. btnApply compares
                        ' the textboxes against these to tell whether anything was edited.
                        If nindex = nIndex_Base Then
                            strTZStandard_Base = values(TZ_STANDARD)
                            strTZSummer_Base = values(TZ_SUMMER)
                        End If

                    End If

                    ' An exact city match leaves nIndex_Item on that city's own record, distinct
                    ' from nIndex_Base.
                    If values(TZ_CITY) = strCity Then
                        fNew = False
                        Return nindex
                    End If

                    nindex += 1

                End While
            Else
                MsgBox("No timezone has been set for this country/region")
            End If
        Catch ex As Exception
            MsgBox("Unable to read ""Timezones.dat""." & vbCrLf & ex.Message)
            nindex = -1
        End Try

        Return nindex
    End Function

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        'Write the information to the  arraylist:
        Dim StringOut As String
        ' TZ_SIZE is an upper bound, so this gives five elements. Join puts four "|" between them,
        ' the same layout that Split reads back.
        Dim com(TZ_SIZE) As String
        Dim n As Integer

        ' If the values match the region's first record and a separate city record exists, that
        ' record is removed.
        If (tbStandard.Text = strTZStandard_Base) And (tbSummer.Text = strTZSummer_Base) Then
            'No changes have been made to items on form
            If Not fNew And nIndex_Item <> nIndex_Base Then
                alTZ.RemoveAt(nIndex_Item)
                fNew = True
                fFileChanged = True
            End If
        Else
            'Changes have been made to items on form

            ' If any items are blank, insert a '-' character in that place: 
            com(TZ_COUNTRY) = lblCountry.Text
            ' ClearItems sets the labels to " ", so Trim is needed to treat those as blank. The
            ' "-" keeps every field non-empty in the joined record.
            If Trim(com(TZ_COUNTRY)) = "" Then com(TZ_COUNTRY) = "-"
            com(TZ_REGION) = lblRegion.Text
            If Trim(com(TZ_REGION)) = "" Then com(TZ_REGION) = "-"
            com(TZ_CITY) = lblCity.Text
            If Trim(com(TZ_CITY)) = "" Then com(TZ_CITY) = "-"

            'Fill in the standard and summer offsets
            com(TZ_STANDARD) = tbStandard.Text
            com(TZ_SUMMER) = tbSummer.Text

            If fNew Then
                alTZ.Insert(nIndex_Item, Join(com, "|"))
                fNew = False
            Else
                alTZ.Item(nIndex_Item) = Join(com, "|")
            End If

            fFileChanged = True

        End If

    End Sub

    Private Sub SaveFile(ByVal fCustom As Boolean)
        Dim sw As IO.StreamWriter
        Dim strFilename As String
        Dim i, n As Integer
        Dim x As Long

        'Write the arraylist to file
        '---------------------------
        strFilename = Application.StartupPath & "\Timezone"

        ' The old file is copied to .bak before the writer truncates it. True lets an existing
        ' .bak be overwritten.
        My.Computer.FileSystem.CopyFile(strFilename & ".dat", _
                strFilename & ".bak", True)

        sw = My.Computer.FileSystem.OpenTextFileWriter(strFilename & ".dat", False)
        Try
            'Put file in array alTZ  into the sw stream:
            For i = 0 To alTZ.Count - 1
                sw.WriteLine(alTZ.Item(i))
            Next
            sw.Close()

            MsgBox("Updated airport list saved.")
            fFileChanged = False
            EnableButtons()
        Catch ex As Exception
            MsgBox("Unable to write file """ & strFilename & ".dat""." & vbCrLf & ex.Message)
        Finally
            If Not sw Is Nothing Then sw.Close()
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If fFileChanged Then
            ' The form closes only on an explicit Yes.
            If MsgBox("Changes made to the file will not been saved. Exit anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub tbICAO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbICAO.LostFocus
        ' Clicking Open moves focus off this box first, so the lookup receives the uppercased
        ' code.
        tbICAO.Text = UCase(tbICAO.Text)
    End Sub
End Class
End Namespace
