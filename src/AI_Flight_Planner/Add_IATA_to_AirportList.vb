' Runs once when the form loads to add IATA codes and FS9 values to the airport list files in
' place, then closes itself. It reads two comma-separated lookup files and sorts them. For each
' pipe-delimited row of the caller's airport list, it looks up the entry keyed by that row's ICAO
' code. The updated list is saved over AirportList.dat after a backup, and the same pass then
' repeats for AirportList-Custom.dat if that file exists. myCaller must be set before the form
' loads.
Namespace AI_Flight_Planner
Public Class Add_IATA_to_AirportList

    ''' <summary>
    ''' Field positions within one pipe-split row of the airport list.
    ''' </summary>
    Private Const APLIST_ICAO As Integer = 9
    Private Const APLIST_IATA As Integer = 10
    Private Const APLIST_NAME As Integer = 3
    Private Const APLIST_CITY As Integer = 2
    Private Const APLIST_REGION As Integer = 1
    Private Const APLIST_COUNTRY As Integer = 0
    Private Const APLIST_LAT As Integer = 4
    Private Const APLIST_LON As Integer = 5
    Private Const AP_ALT As Integer = 6
    Private Const APLIST_FLAG_9 As Integer = 7
    Private Const APLIST_FLAG_X As Integer = 8
    Private Const APLIST_SIZE As Integer = 11

    ''' <summary>
    ''' Supplies GetAirportList and listAirportList, whose rows this form rewrites in place.
    ''' </summary>
    Public myCaller As FlightPlanner

    Private Sub Add_IATA_to_AirportList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim s() As String
        Dim sr As IO.StreamReader
        Dim sw As IO.StreamWriter
        Dim sICAOList As New List(Of String)
        Dim sFS9List As New List(Of String)
        Dim istart As Integer
        Dim strSearch As String
        Dim rownum As Integer

        If My.Computer.FileSystem.FileExists("ICAO-IATA.dat") = False Then
            MsgBox("""ICAO-IATA.txt"" not found.")
            Me.Close()
            Exit Sub
        End If

        If My.Computer.FileSystem.FileExists("FS9Chg_AIFP.txt") = False Then
            MsgBox("""FS9AirportReplacement.txt"" not found.")
            Me.Close()
            Exit Sub
        End If

        myCaller.GetAirportList(True)  'load in AirportList.dat

        sr = My.Computer.FileSystem.OpenTextFileReader("ICAO-IATA.dat", System.Text.Encoding.ASCII)
        While sr.EndOfStream = False
            sICAOList.Add(sr.ReadLine)
        End While
        sr.Close()
        ' BinarySearch below only works on a sorted list.
        sICAOList.Sort()

        sr = My.Computer.FileSystem.OpenTextFileReader("FS9Chg_AIFP.txt", System.Text.Encoding.ASCII)
        While sr.EndOfStream = False
            sFS9List.Add(sr.ReadLine)
        End While
        sr.Close()
        sFS9List.Sort()

        Dim sfn As String
        Dim newfn As String = "AirportList"

        Dim keepgoing As Boolean = True
        While keepgoing = True

            For rownum = 0 To myCaller.listAirportList.Count - 1
                s = Split(myCaller.listAirportList(rownum), "|")

                strSearch = s(APLIST_ICAO) & ","   'to distinguish between, say, "VHXX" from "VHXXX"
                ' Only rows too short to hold an IATA field get one; appending "|" to the ICAO
                ' field adds the new field when the row is rejoined.
                If s.GetUpperBound(0) < APLIST_IATA Then
                    s(APLIST_ICAO) = s(APLIST_ICAO) & "|"
                    ' A key like "YSSY," sorts just before "YSSY,SYD", so the search returns the
                    ' complement of that entry's index. For example, in ["YSCB,CBR","YSSY,SYD"] it
                    ' returns -2, and -(-2+1) gives 1.
                    istart = -(sICAOList.BinarySearch(strSearch) + 1)
                    If istart < sICAOList.Count Then
                        If sICAOList(istart).StartsWith(strSearch) Then
                            ' Takes the trimmed text after the first comma, e.g. "SYD", or an
                            ' empty string if nothing follows the comma.
                            s(APLIST_ICAO) = s(APLIST_ICAO) & (sICAOList(istart) & " ").Substring(sICAOList(istart).IndexOf(",") + 1).Trim
                        End If
                    End If
                End If

                ' The same lookup runs for every row, so the FS9 field is overwritten even when an
                ' IATA code was already present.
                istart = -(sFS9List.BinarySearch(strSearch) + 1)
                If istart < sFS9List.Count Then
                    If sFS9List(istart).StartsWith(strSearch) Then
                        s(APLIST_FLAG_9) = (sFS9List(istart) & " ").Substring(sFS9List(istart).IndexOf(",") + 1).Trim
                    End If
                End If

                myCaller.listAirportList(rownum) = Join(s, "|")
            Next rownum

            sfn = Application.StartupPath & "\" & newfn
            ' An existing .bak file is overwritten, so only the version from just before this run
            ' is kept.
            My.Computer.FileSystem.CopyFile(sfn & ".dat", sfn & ".bak", True)
            sw = My.Computer.FileSystem.OpenTextFileWriter(sfn & ".dat", False)
            For rownum = 0 To myCaller.listAirportList.Count - 1
                sw.WriteLine(myCaller.listAirportList(rownum))
            Next
            sw.Close()
            sw.Dispose()

            ' The second pass reloads the list from the custom file. After that pass, newfn is no
            ' longer "AirportList", so the loop ends.
            If newfn = "AirportList" And My.Computer.FileSystem.FileExists(Application.StartupPath & "\" & "AirportList-Custom.dat") Then
                newfn = "AirportList-Custom"
                myCaller.GetAirportList(False) 'load in AirportList-Custom.dat
            Else
                keepgoing = False
            End If
        End While

        sr.Dispose()
        MsgBox("""AirportList.dat"" and ""AirportList-custom.dat"" (if it existed) have been updated.  The original versions have been labelled "".bak"".")

        Me.Close()

    End Sub

End Class
End Namespace
