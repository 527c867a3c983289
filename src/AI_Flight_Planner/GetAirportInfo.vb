Imports System.IO
Imports System.Text

Namespace AI_Flight_Planner
Public Class GetAirportInfo
    Public myCaller As FlightPlanner

    ' constants in AirportList - matches line from FlightPlanner GetAirportList funciton
    ' useful to identify row fields 0 though 10 (in aplist array)
    Const APLIST_ICAO = 9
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
    Const NOCOUNTRY = "-Unspecified"

    ' Private variables used to process line from airportlist
    Private fw As StreamWriter = Nothing
    Private sAirport As String
    Private sCity As String
    Private sRegion As String
    Private sCountry As String
    Private sLine(5) As String
    Private nIndex, nLevel As Integer
    Private tvnTopNode As TreeNode = Nothing
    Private bForFile As Boolean = False
    Private aplist() As String

    Private Sub GetAirportICAO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim sCountryName, sCountryPrior As String

        ' Checkboxes and the subset button appear only in subset mode.
        btnSubset.Visible = FlightPlanner.bTreeViewSubset
        TreeView1.CheckBoxes = FlightPlanner.bTreeViewSubset

        ' top level countries
        sCountryPrior = "*"
        For i = 0 To FlightPlanner.listAirportList.Count - 1

            ' process each country
            aplist = Split(FlightPlanner.listAirportList(i), "|")

            ' Only the first line of each run of one country adds a node. A country that appears
            ' again later in the list would get a second node.
            If aplist(APLIST_COUNTRY) = sCountryPrior Then
                GoTo NextOne
            End If

            sCountryName = aplist(APLIST_COUNTRY)
            sCountryPrior = sCountryName
            If sCountryName = "-" Then
                sCountryName = NOCOUNTRY
            End If

            ' create node for the country
            Dim tvnNode As TreeNode = TreeView1.Nodes.Add(sCountryName)
            ' The first country node is where the checked-node walk starts when saving.
            If tvnTopNode Is Nothing Then tvnTopNode = tvnNode

            ' add the filler node so the expand function is enabled
            tvnNode.Nodes.Add("")

NextOne:
        Next

    End Sub


    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        OpenAirportList()

        If e.Node.FirstNode.Text = "" Then
            e.Node.FirstNode.Remove()
        Else
            Exit Sub
        End If

        ' False builds child nodes; SaveCheckedPath sets True to write matching lines instead.
        bForFile = False
        GetLines(e.Node)
    End Sub

    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        Dim i, charIndex As Integer
        Dim nodeCurrent As TreeNode
        Dim sICAO As String

        ' adjust tree based on checking action just performed
        FlightPlanner.TreeView_AfterCheck(e.Node)

        ' check whether at least one node is checked
        For i = 0 To TreeView1.Nodes.Count - 1
            If FlightPlanner.TreeView_AnyNodesChecked(TreeView1.Nodes(i)) = True Then
                Exit For
            End If
        Next


        ' get ICAO code or BASE19 identifiers
        nodeCurrent = e.Node
        Do
            sICAO = nodeCurrent.Text
            ' Takes the word before the first space. For "KJFK (Kennedy)..." charIndex is 3 and
            ' the code is "KJFK". Only an all-uppercase word of 3 or 4 characters is accepted;
            ' otherwise the parents are tried, and "" results if none match.
            charIndex = (sICAO & " ").IndexOf(" ") - 1
            sICAO = sICAO.Substring(0, charIndex + 1)
            If (charIndex = 2 Or charIndex = 3) Then
                If sICAO = sICAO.ToUpper Then
                    Exit Do
                End If
            End If
            nodeCurrent = nodeCurrent.Parent
            sICAO = ""
            If nodeCurrent Is Nothing Then Exit Do
        Loop
        FlightPlanner.sLastICAOSelected = sICAO

    End Sub

    Private Function SaveCheckedPath(ByRef tvn As TreeNode) As Boolean

        bForFile = True
        Return GetLines(tvn)

    End Function

    Private Sub btnSubset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubset.Click
        Try
            Dim filename As String

            ' open existing AirportList-Custom.dat, copy to .bak.  Ignore any error.
            ' This is a backup feature so we don't lose the customization.
            ' But don't error if no .dat exists or we don't have permission to copy

            Try
                OpenAirportList()
                filename = Application.StartupPath & "\AirportList-Custom."
                If My.Computer.FileSystem.FileExists(filename & "dat") Then
                    My.Computer.FileSystem.CopyFile(filename & "dat", filename & "bak", True)
                End If
                ' Overwrites any existing file, in ASCII.
                fw = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList-Custom.dat", False, Encoding.ASCII)

                ' The scan position is not reset between SaveCheckedPath calls, so a checked
                ' node's lines are found only if it is reached in list order.
                FlightPlanner.TreeView_GetCheckedNodes(tvnTopNode, AddressOf SaveCheckedPath)

                MsgBox("New custom airport list generated.")
            Catch ex As Exception
                MsgBox("Unable to create custom airport list.  Please rename ""AirportList-Custom.bak"" file if another custom file existed previously" & vbCrLf & ex.Message)

            End Try
        Finally
            ' Closes the writer whether or not the save succeeded.
            If Not fw Is Nothing Then
                fw.Close()
                fw.Dispose()
            End If
        End Try


    End Sub

    Private Sub OpenAirportList()
        ' Restarts the scan at the first list line. GetLines only reads forward from nIndex, so
        ' the airport list must be sorted in the same field order as the tree.
        aplist = Split(FlightPlanner.listAirportList(0), "|")
        nIndex = 0

    End Sub

    Private Function GetLines(ByVal tvn As TreeNode) As Boolean

        Dim aSelected() As String
        Dim nLevel, charIndex1, charIndex2 As Integer
        Dim ix, nLevelPrior As Integer
        Dim sCurrent, sStandard, prefix, sSummer, sCurrentSuffix As String
        Dim tvn1, nodeParent As TreeNode

        Try
            ReDim aSelected(APLIST_SIZE)

            ' Our algorithm here assumes TreeView is created in the same hierarchy as 1) the order of the
            ' entries, and 2) the hierarchy tree as dictate by the fields.  In other words, if we check items
            ' 1:1 to the AirportList file line by line, and further require that each field be present
            ' and not be null, then we don't over run the index.  We don't check that any entries are skipped
            ' We would miss checking duplicate lines.
            ' To simplify the algorighm, as we travel up the tree from leaf to root, we simply move up the aplist line
            ' by line.  By this method, we guarantee that the aplist and treeview are in sync at every level.
            ' This does, of course, require the treeview to be built in the same order, and reflect every level.

            ' First fill in the array from the treeview leaf to root node
            nLevel = 0
            ' Levels not on the path stay "-", the placeholder the list uses for empty fields.
            Do
                aSelected(nLevel) = "-"
                nLevel += 1
            Loop While nLevel <= APLIST_IATA

            ' Stays at the level of the node passed in (the leaf), and limits how many fields must
            ' match.
            nLevelPrior = 0
            nodeParent = tvn
            Do
                sCurrent = nodeParent.Text

                nodeParent = nodeParent.Parent
                If nodeParent Is Nothing Then
                    aSelected(0) = sCurrent
                    ' Maps the display name back to "-" so it matches the list line.
                    If aSelected(0) = NOCOUNTRY Then aSelected(APLIST_COUNTRY) = "-" ' match line from AirportList.dat
                    Exit Do
                End If
                ' The node text shows its level. City text ends with a space, airport text
                ' contains " - Pos:", the root is the country and any other node is a region.
                If sCurrent.EndsWith(" ") Then
                    nLevel = APLIST_CITY
                    sCurrent = sCurrent.Trim
                ElseIf sCurrent.IndexOf(" - Pos:") >= 0 Then
                    charIndex1 = sCurrent.IndexOf("(")
                    charIndex2 = sCurrent.IndexOf(")")
                    If charIndex2 > charIndex1 AndAlso charIndex1 >= 0 Then
                        aSelected(APLIST_ICAO) = Split(sCurrent.Substring(0, charIndex1 - 1), "/")(0)
                        sCurrent = sCurrent.Substring(charIndex1 + 1, charIndex2 - charIndex1 - 1)
                        nLevel = APLIST_NAME
                    End If
                Else
                    nLevel = APLIST_REGION
                End If

                aSelected(nLevel) = sCurrent
                If nLevelPrior = 0 Then nLevelPrior = nLevel

            Loop

            sStandard = ""
            sSummer = ""
            sCurrentSuffix = ""
            Do While aplist(APLIST_ICAO) <> ""

                ' now check entry to see if it matches
                For ix = 0 To nLevelPrior
                    ' Each field compares with a trailing "|" so it orders as it does inside the
                    ' joined list line. A lower line is skipped and the scan goes on; a higher
                    ' line means the list has passed the selection, and ix = -1 ends the scan.
                    ' Matching every level leaves ix at nLevelPrior + 1.
                    If aplist(ix) + "|" <> aSelected(ix) + "|" Then
                        If aplist(ix) + "|" < aSelected(ix) + "|" Then
                            Exit For
                        Else
                            ix = -1
                            Exit For
                        End If
                    End If
                Next

                ' stop once the list has moved past the selected entry
                If ix = -1 Then Exit Do

                ' If match then create nodes to satisfy tree
                If ix > nLevelPrior AndAlso (nLevelPrior < APLIST_NAME Or aplist(APLIST_ICAO) = aSelected(APLIST_ICAO)) Then

                    If bForFile Then
                        fw.WriteLine(Join(aplist, "|"))

                    Else

                        ' check the suffix to make sure it hasn't been used yet.  
                        nLevel = nLevelPrior + 1
                        ' Skips "-" placeholder levels below the selection. From the name level it
                        ' jumps straight to ICAO, so airports with blank intermediate levels are
                        ' listed directly.
                        Do
                            sCurrent = aplist(nLevel).Trim
                            If sCurrent = "-" And nLevel <= APLIST_NAME Then
                                If nLevel = APLIST_NAME Then
                                    nLevel = APLIST_ICAO
                                Else
                                    nLevel += 1
                                End If
                            Else
                                Exit Do
                            End If
                        Loop

                        ' Adds a child only when its text differs from the previous one, so many
                        ' lines sharing a city make one node. This merges only consecutive
                        ' duplicates.
                        If sCurrent <> sCurrentSuffix Then
                            sCurrentSuffix = sCurrent
                            If nLevel = APLIST_CITY Then
                                sCurrent = sCurrent & " "

                            ElseIf nLevel >= APLIST_NAME Then
                                If aplist(APLIST_COUNTRY) <> "-" Then
                                    FlightPlanner.GetLocalTime(aplist(APLIST_COUNTRY), aplist(APLIST_REGION), aplist(APLIST_CITY), sStandard, sSummer)
                                    ' A zone without a summer offset shows "n/a".
                                    If sSummer = "" Then sSummer = "n/a"
                                    sCurrent = " - Standard: " & sStandard & "  Summer: " & sSummer
                                Else
                                    sCurrent = " - insufficient information"
                                End If

                                ' for airports with one record on one page this is the bottom level displayed
                                ' also, if if two or more intermediate levels are all blank (typical condition)
                                ' then display this level anyway.
                                prefix = aplist(APLIST_ICAO)
                                If aplist(APLIST_IATA) <> "" Then prefix &= "/" & aplist(APLIST_IATA)
                                sCurrent = prefix & " (" & aplist(APLIST_NAME) & ") - Pos: " & aplist(APLIST_LAT) & _
                                                    "   " & aplist(APLIST_LON) & "    Alt: " & aplist(APLIST_ELEV) & _
                                                    "    UTC Offset (hr)" & sCurrent
                            End If

                            tvn1 = tvn.Nodes.Add(sCurrent)

                            ' The empty filler child makes the node expandable; AfterExpand
                            ' removes it and loads the real children.
                            If nLevel < APLIST_NAME Then
                                tvn1.Nodes.Add("")
                            End If
                        End If

                    End If
                End If

                ' Go down the list of airports
                If nIndex + 1 >= FlightPlanner.listAirportList.Count Then
                    aplist(APLIST_ICAO) = ""
                    Exit Do
                End If

                aplist(APLIST_ICAO) = ""
                nIndex += 1

                aplist = Split(FlightPlanner.listAirportList(nIndex), "|")

            Loop

        Catch ex As Exception
            MsgBox("Unable to extract nodes from tree." & vbCrLf & ex.Message)
            Return False
        End Try
        Return True
    End Function

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not fw Is Nothing Then fw.Close()
    End Sub

End Class
End Namespace
