' Shows the airport list file as a tree that fills in lazily and, in subset mode, writes the
' checked branches back out as a custom list. Each line of AirportList.dat is split on "|";
' GetNextLine turns the current line into a five-level path in strLine, and GetLines reads forward
' through the shared reader fr until that path matches the node path in strTVN up to depth nLevel.
' Expanding a node adds its children from the matching run of lines. The subset button walks the
' checked nodes with GetCheckedNodes and copies the matching lines to fw. Both passes read the
' file once, front to back, so they rely on the file being grouped in the same order as the tree.
Namespace WindowsApplication1
Public Class GetAirportInfo
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Zero-based column positions after a line is split on "|"; the ICAO code is read from index
    ''' 9, which is also the value of AP_SIZE.
    ''' </summary>
    Private Const AP_ICAO = 9, AP_NAME = 3, AP_CITY = 2, AP_REGION = 1, AP_COUNTRY = 0
    Private Const AP_LAT = 4, AP_LON = 5, AP_ALT = 6, AP_FLAG_9 = 7, AP_FLAG_X = 8, AP_SIZE = 9
    Private fr As System.IO.StreamReader = Nothing, fw As System.IO.StreamWriter = Nothing
    Private strAirport As String, strCity As String, strRegion As String, strCountry As String, str As String
    ''' <summary>
    ''' strTVN holds a tree path from the top-level text (index 0) down to depth nLevel, and strLine
    ''' holds the same kind of path built from the current file line. GetLines compares the two
    ''' index by index, so both must use the same level order. The Load handler declares its own
    ''' aplist, so only GetNextLine fills this one.
    ''' </summary>
    Private nLine As String, strTVN(4) As String, strLine(5) As String, nLevel As Integer, aplist() As String
    ''' <summary>
    ''' Parent of the node GetCheckedNodes is visiting, kept so the walk can climb back up when a
    ''' sibling list runs out.
    ''' </summary>
    Private tvnParent As TreeNode

    ''' <summary>
    ''' Builds only the top level: a node is added whenever column 0 differs from the previous line,
    ''' so equal countries must be adjacent in the file. Each node gets an empty-text child so the
    ''' expand arrow shows, and AfterExpand replaces that child with real children. Check boxes and
    ''' the subset button appear only when the caller's fTreeViewSubset flag is set.
    ''' </summary>
    Private Sub GetAirportICAO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aplist() As String, strTemp As String, strlevel1 As String = "*"
        btnSubset.Visible = myCaller.fTreeViewSubset
        TreeView1.CheckBoxes = myCaller.fTreeViewSubset
        Try
            fr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList.dat")
            Do Until fr.EndOfStream
                aplist = Split(fr.ReadLine, "|")
                If (aplist(0) <> strlevel1) Then    'if level 1 node doesn't exist yet
                    strTemp = aplist(0)
                    ' "-" marks an unspecified country; it is shown as "_Unspecified" and mapped
                    ' back to "-" before lines are matched.
                    If strTemp = "-" Then strTemp = "_Unspecified"
                    With TreeView1.Nodes.Add(strTemp)
                        .Nodes.Add("")
                    End With
                    strlevel1 = aplist(0)
                End If
            Loop
        Catch exc As Exception
            MsgBox("Unable to populate the Airport list treeview." & vbCrLf & exc.Message)
        Finally
            If Not fr Is Nothing Then fr.Close()
        End Try
    End Sub

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim strMsg = "Unable to populate the Airport List treeview."
        Try
            fr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList.dat")
            ' Each expansion reopens the file and scans from the first line, which is parsed here
            ' before GetLines compares anything.
            nLine = 1
            If GetNextLine() Then
                nLevel = 0
                With e.Node
                    ' An empty-text first child is the placeholder from Load or GetLines, so only
                    ' a node that has not been filled yet is loaded here.
                    If .FirstNode.Text = "" Then
                        .FirstNode.Remove()
                        Dim TVn As TreeNode : TVn = e.Node  'create temporary node
                        nLevel = 4
                        ' Walks up from the expanded node, storing texts from index 4 downwards;
                        ' nLevel ends at the index of the top-level node. Example: expanding a
                        ' city under a region under a country stores country, region and city at
                        ' 2, 3 and 4, and leaves nLevel = 2.
                        Do
                            strTVN(nLevel) = TVn.Text
                            If TVn.Parent Is Nothing Then Exit Do 'if already at top level
                            TVn = TVn.Parent
                            nLevel -= 1
                        Loop While nLevel >= 0
                        If nLevel > 0 Then
                            Dim I As Integer
                            ' Shifts the path down so the top level sits at index 0 and blanks the
                            ' slot after it; in the example, country, region and city move to 0, 1
                            ' and 2, and index 3 becomes "".
                            For I = nLevel To 4  'remove above entries from strTVN()
                                strTVN(I - nLevel) = strTVN(I)
                            Next : strTVN(I - nLevel) = ""
                        End If
                        If strTVN(0) = "_Unspecified" Then strTVN(0) = "-" 'the country field of AirportList.dat
                    End If
                    'indent one level for every extra "-" row level in Airportlist.dat
                    nLevel = 4 - nLevel
                    GetLines(e.Node)
                End With
            Else
                MsgBox(strMsg)
            End If 'If GetNextLine() Then

        Catch exc As Exception
            MsgBox(strMsg & vbCrLf & exc.Message)
        Finally
            If Not fr Is Nothing Then fr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Parses the next line into strLine: 0 country, 1 region, 2 city, 3 "ICAO - name" (just the
    ''' ICAO when the name is "-"), and 4 the marker "***" for the airport detail row. Every "-" is
    ''' then pushed toward the end, so unspecified levels drop out of the tree. Example: US, -,
    ''' Boston, KBOS, *** becomes US, Boston, KBOS, ***, -. A line with an empty ICAO column leaves
    ''' strLine unchanged but still replaces aplist. It returns False only when a field index is
    ''' missing, and nLine counts lines for that error message.
    ''' </summary>
    Private Function GetNextLine() As Boolean
        aplist = Split(fr.ReadLine, "|")
        If aplist(AP_ICAO) <> "" Then
            Try
                strLine(4) = "***"
                If aplist(AP_NAME) <> "-" Then
                    strLine(3) = " - " & aplist(AP_NAME)
                Else
                    strLine(3) = ""
                End If
                strLine(3) = aplist(AP_ICAO) & strLine(3)
                strLine(2) = aplist(AP_CITY)
                strLine(1) = aplist(AP_REGION)
                strLine(0) = aplist(AP_COUNTRY)

                Dim I As Integer : I += nLevel  'I loop from 0 to ...
                ' Each "-" swaps places with the next non-empty entry; once nothing is left after
                ' it, the pass ends.
                For I = 0 To 4
                    If strLine(I) = "-" Then
                        Dim J As Integer = I + 1 'J loop from I+1 to 4
                        While J <= 4 And strLine(J) = ""
                            J += 1
                        End While
                        If J > 4 Then GoTo EarlyLeave  'no more elements; finished
                        strLine(I) = strLine(J) : strLine(J) = "-"
                    End If
                Next
EarlyLeave:
            Catch exc As Exception
                MsgBox("""AirportList.dat"" appears to be corrupt at line " & nLine & "." & vbCrLf & exc.Message)
                Return False
            End Try
        End If
        nLine += 1
        Return True
    End Function

    ''' <summary>
    ''' Writes every file line under the checked nodes to AirportList-Custom.dat. An existing custom
    ''' file is first renamed to .bak, and any older .bak is deleted. The walk starts at the first
    ''' top-level node, with nLevel 0 and the first line already parsed.
    ''' </summary>
    Private Sub btnSubset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubset.Click
        Dim strMsg = "Unable to create custom airport list.  Please rename ""AirportList-Custom.bak"" file if another custon file existed previously"
        Try
            fr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList.dat")
            'see if AirportList-CUSTOM files are present, rename .DAT to .BAK
            If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.bak") Then My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\AirportList-Custom.bak")
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\AirportList-Custom.dat", "AirportList-Custom.bak")
            End If
            fw = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList-Custom.dat", False)
            nLine = 1
            If GetNextLine() Then
                nLevel = 0
                GetCheckedNodes(If(TreeView1.Nodes.Count > 0, TreeView1.Nodes(0), Nothing))   'get CHECKED records
            Else
                MsgBox(strMsg)
            End If

        Catch exc As Exception
            MsgBox(strMsg & vbCrLf & exc.Message)
        Finally
            If Not fr Is Nothing Then fr.Close()
            If Not fw Is Nothing Then fw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Visits nodes in tree order with one recursive call per step. A checked node that has real
    ''' children is entered, and its text is stored at strTVN(nLevel). A checked node with no
    ''' children, or only the placeholder, has its whole matching run copied by GetLines(Nothing).
    ''' Unchecked nodes and everything under them are skipped.
    ''' </summary>
    Private Function GetCheckedNodes(ByVal tvn As TreeNode) As Boolean
        Dim fIsChecked As Boolean
        If tvn Is Nothing Then  'no more nodes!
            nLevel -= 1
            If nLevel < 0 Then Return True
            ' Climbs one level: the walk continues with the parent's next sibling, and the
            ' grandparent becomes the new parent; dropping below level 0 ends the walk.
            tvn = tvnParent.NextNode : tvnParent = tvnParent.Parent
        Else    'node isn't null
            If tvn.Checked Then
                fIsChecked = True
                strTVN(nLevel) = tvn.Text
                If nLevel = 0 And strTVN(nLevel) = "_Unspecified" Then strTVN(nLevel) = "-" 'the country field of AirportList.dat
                If tvn.GetNodeCount(False) > 0 AndAlso tvn.FirstNode.Text <> "" Then    'node has children
                    nLevel += 1 : fIsChecked = False
                    tvnParent = tvn
                    tvn = tvn.FirstNode
                Else    'node has no dependent children
                    If GetLines(Nothing) Then   'get relevant data for the node
                        tvn = tvn.NextNode
                    Else    'unable to get Airport list
                        Return False
                    End If
                End If
            Else    'unchecked node
                tvn = tvn.NextNode
            End If
        End If
        GetCheckedNodes(tvn)    'recursive call
        Return True
    End Function

    ''' <summary>
    ''' Works in two phases over the shared reader. It first skips lines whose path differs from
    ''' strTVN at any index from 0 to nLevel, then handles each following matching line. It stops at
    ''' the first line that differs, or at end of file, and leaves that line parsed for the next
    ''' call. With tvn Nothing, each matching line is written to fw unchanged; otherwise tvn gets
    ''' one child per change in strLine(nLevel + 1).
    ''' </summary>
    Private Function GetLines(ByVal tvn As TreeNode) As Boolean
        Dim strL1 As String = ""
        While Not fr.EndOfStream And (strTVN(0) <> strLine(0) Or nLevel >= 1 And strTVN(1) <> strLine(1) Or nLevel >= 2 And strTVN(2) <> strLine(2) Or nLevel >= 3 And strTVN(3) <> strLine(3) Or nLevel >= 4 And strTVN(4) <> strLine(4))    'read lines prior to TreeView group
            If Not GetNextLine() Then Return False 'fatal error...give up
        End While
        While Not (strTVN(0) <> strLine(0) Or nLevel >= 1 And strTVN(1) <> strLine(1) Or nLevel >= 2 And strTVN(2) <> strLine(2) Or nLevel >= 3 And strTVN(3) <> strLine(3) Or nLevel >= 4 And strTVN(4) <> strLine(4)) 'read lines for records matching TreeView highest nodes
            If tvn Is Nothing Then  'if complete file copy
                fw.WriteLine(Join(aplist, "|"))
            Else
                ' strL1 remembers the last child value added, so consecutive lines with the same
                ' value at the next level produce only one node.
                str = strLine(nLevel + 1) : If str <> strL1 Then    'new treeview field
                    strL1 = str
                    ' "***" at the next level means tvn is an airport node; its single child shows
                    ' the current line's position, altitude and UTC offsets.
                    If strLine(nLevel + 1) = "***" Then 'subordinate records are airports
                        Dim strStdOff As String = "", strDSTOff As String = ""
                        ' Offsets need a city. At depth 3, country, region and city are passed; at
                        ' depth 2, the region is passed as "-" and strLine(1) as the city.
                        ' Shallower nodes get "insufficient information".
                        If nLevel >= 2 Then
                            If nLevel = 3 Then
                                myCaller.GetLocalTime(strLine(0), strLine(1), strLine(2), strStdOff, strDSTOff) 'get airport timezone
                            Else
                                myCaller.GetLocalTime(strLine(0), "-", strLine(1), strStdOff, strDSTOff) 'get airport timezone
                            End If
                            If strDSTOff = "" Then strDSTOff = "n/a"  'no daylight time for that offset
                            str = " - Standard: " & strStdOff & "  Summer: " & strDSTOff
                        Else
                            str = "insufficient information"
                        End If
                        str = "Pos: " & aplist(AP_LAT) & "   " & aplist(AP_LON) & "    Alt: " & aplist(AP_ALT) & "    UTC Offset (hr)" & str
                    End If
                    With tvn.Nodes.Add(str)
                        ' In subset mode a new child takes its parent's check state.
                        If myCaller.fTreeViewSubset Then .Checked = tvn.Checked
                        ' A placeholder is added only where another level follows; a "-" left by
                        ' GetNextLine means the path ends there.
                        If nLevel < 3 AndAlso strLine(nLevel + 2) <> "-" Then .Nodes.Add("")
                    End With
                End If
            End If
            If fr.EndOfStream Then Exit While
            ' Stops at the first line that no longer matches and keeps it parsed in strLine.
            If Not GetNextLine() Then Return False Else If (strTVN(0) <> strLine(0) Or nLevel >= 1 And strTVN(1) <> strLine(1) Or nLevel >= 2 And strTVN(2) <> strLine(2) Or nLevel >= 3 And strTVN(3) <> strLine(3) Or nLevel >= 4 And strTVN(4) <> strLine(4)) Then Exit While
        End While
        Return True
    End Function

    ''' <summary>
    ''' Handles NodeMouseClick. It climbs from the clicked node to the first node whose first word
    ''' is 3 or 4 characters long with no lowercase letters, then saves that word as the caller's
    ''' last selected ICAO, or "" if it passes the top. Example: "KBOS - Logan" gives nLoc 4 and
    ''' "KBOS"; a "Pos: ..." detail row fails the case test, so its parent is tried next.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim TVn As TreeNode : TVn = e.Node  'create temporary node
        Dim str As String, nLoc As Integer
        Do      'while not at top level
            ' nLoc is the length of the first word; the appended space makes a text with no spaces
            ' count as a single word.
            str = TVn.Text : nLoc = InStr(str & " ", " ") - 1
            str = Mid(str, 1, nLoc) 'extract ICAO from node
            If (nLoc = 3 Or nLoc = 4) And str = UCase(str) Then Exit Do 'found "ICAO ...
            TVn = TVn.Parent : str = ""   '...name & city" format; exit with ICAO
            If TVn Is Nothing Then Exit Do
        Loop
        myCaller.strLastICAOSelected = str  'save last selected ICAO
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes any reader or writer still open when the form closes.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not fr Is Nothing Then fr.Close()
        If Not fw Is Nothing Then fw.Close()
    End Sub

End Class
End Namespace
