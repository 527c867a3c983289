Namespace AI_Flight_Planner
''' <summary>
''' Saves the current flight plans and compiles them into a traffic file, remembering the settings
''' so a later "compile again" can repeat them without input.
''' </summary>
Public Class CompileDialog
    Public myCaller As FlightPlanner
    Private sCompileDir As String = ""

    Private Sub Compile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Compile again: reuse the last path, version and suffix, then close without waiting for
        ' the user.
        If FlightPlanner.bCompileAgain AndAlso FlightPlanner.sLastCompile_FPPath <> "" Then
            sCompileDir = FlightPlanner.sLastCompile_Dir
            Compile(FlightPlanner.sLastCompile_FPPath, FlightPlanner.sLastCompile_FSVer = "FSX", FlightPlanner.bLastCompile_Suffix)
            Me.Close()
        Else
            sCompileDir = FlightPlanner.sLastCompile_Dir
            If sCompileDir = "" Then sCompileDir = FlightPlanner.sLastTfcFileDir
            If sCompileDir <> "" AndAlso FlightPlanner.sLastFileLoaded <> "" Then
                Dim str As String
                If FlightPlanner.sLastFileLoaded.ToLower.EndsWith(".bgl") Then
                    str = "Traffic"
                Else
                    str = "Flightplans"
                End If
                Dim sFN As String = FlightPlanner.UniquePartOfFilename(FlightPlanner.sLastFileLoaded, str, False)
                If sFN <> "" Then tbFile.Text = sCompileDir & "\Traffic" & sFN & ".bgl"
            End If
            ' Use the main window's choice only when exactly one version is ticked there;
            ' otherwise fall back to the last compile.
            If FlightPlanner.chkFS9.Checked Xor FlightPlanner.chkFSX.Checked Then
                rbFS9.Checked = FlightPlanner.chkFS9.Checked
                rbFSX.Checked = FlightPlanner.chkFSX.Checked
            Else
                rbFS9.Checked = FlightPlanner.sLastCompile_FSVer = "FS9"
                rbFSX.Checked = FlightPlanner.sLastCompile_FSVer = "FSX"
            End If
            Me.chkSuffix.Checked = FlightPlanner.bLastCompile_Suffix
            EnableButtons()
        End If
    End Sub

    Private Function CheckTrafficFileName(ByVal sFile As String) As String
        If FlightPlanner.UniquePartOfFilename(sFile, "Traffic", False) = "" Then
            Dim oRes As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Compiled traffic is usually saved in files with names begining with ""Traffic"".  Do you wish this name to be prepended?", MsgBoxStyle.YesNoCancel)
            ' Cancel gives back an empty name, No keeps the name as typed, Yes prepends
            ' "Traffic_".
            If oRes = MsgBoxResult.Cancel Then
                sFile = ""
                Return ""
            ElseIf oRes = MsgBoxResult.No Then
                Return sFile
            Else
                Return "Traffic_" & sFile
            End If
        End If
        Return sFile
    End Function

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim sFN As String = FlightPlanner.GetFileForSave(sCompileDir, True, tbFile.Text, "Traffic", True, AddressOf CheckTrafficFileName)
        If sFN <> "" Then
            Me.tbFile.Text = sFN
            FlightPlanner.ParseFilePath(sFN, sCompileDir, Nothing, Nothing)
            FlightPlanner.sLastCompile_Dir = sCompileDir
        End If
        EnableButtons()
    End Sub

    Private Sub EnableButtons()
        Dim sFN As String = tbFile.Text
        FlightPlanner.ParseFilePath(sFN, Nothing, Nothing, Nothing)
        ' Compile stays disabled until the name has text beyond "Traffic" and a target folder is
        ' known.
        btnCompile.Enabled = (FlightPlanner.UniquePartOfFilename(sFN, "Traffic", False) <> "" AndAlso sCompileDir <> "")
        ' The "_FS" prefix makes LastIndexOf never return -1, and its index in the longer string
        ' lands just past the last "_FS" of the name, e.g. "Traffic_A_FSX.bgl" gives "X.BGL". With
        ' no "_FS", the index is 0 and the whole name is kept.
        sFN = sFN.Substring(("_FS" & sFN.ToUpper).LastIndexOf("_FS")).ToUpper
        chkSuffix.Enabled = (sFN <> "9.BGL" AndAlso sFN <> "X.BGL")
        ' A name that already ends in _FS9 or _FSX fixes the version and makes the suffix option
        ' redundant.
        If Not chkSuffix.Enabled Then
            chkSuffix.Checked = False
            If sFN = "9.BGL" Then
                rbFS9.Checked = True
            Else
                rbFSX.Checked = True
            End If
        End If
    End Sub

    Private Function Compile(ByVal sFPPath As String, ByVal bForFSX As Boolean, ByVal bSuffix As Boolean) As Boolean
        Dim FPList As New List(Of FPListItem), APList As New List(Of APListItem), ACList As New List(Of ACListItem)

        ' Stored before compiling, so "compile again" repeats these settings even after a failed
        ' compile.
        FlightPlanner.sLastCompile_FPPath = sFPPath
        FlightPlanner.sLastCompile_Dir = sCompileDir
        FlightPlanner.bLastCompile_Suffix = bSuffix
        If bForFSX Then
            FlightPlanner.sLastCompile_FSVer = "FSX"
        Else
            FlightPlanner.sLastCompile_FSVer = "FS9"
        End If

        Dim sUPoF As String = FlightPlanner.UniquePartOfFilename(sFPPath, "Traffic", False)
        ' Dropped because the names built below already insert "_".
        If sUPoF.StartsWith("_") Then sUPoF = sUPoF.Substring(1)
        ' Built before the suffix is applied, so the flight plan file keeps the name as chosen.
        sFPPath = Application.StartupPath & "\Work\Flightplans_" & sUPoF & ".txt"
        Dim sSuffix As String
        If bSuffix Then
            If bForFSX Then
                sSuffix = "_FSX"
            Else
                sSuffix = "_FS9"
            End If
            ' Swap an existing suffix instead of adding a second one, e.g. "A_FS9" for FSX becomes
            ' "A_FSX".
            If sUPoF.EndsWith("_FS9") Or sUPoF.EndsWith("_FSX") Then sUPoF = sUPoF.Substring(0, sUPoF.Length - 4)
            sUPoF = sUPoF & sSuffix
        End If
        Dim sNewBGLPath As String = sCompileDir & "\Traffic_" & sUPoF & ".bgl"

        Dim i As Integer = 0
        If FlightPlanner.SaveFiles(sFPPath, FPList, APList, ACList, FlightPlanner.sLastCompile_FSVer, i, True) Then
            If Compiler.CompileTrafficFile(sNewBGLPath, FPList, APList, ACList, bForFSX) Then
                MsgBox("Compile successful")
                FlightPlanner.SetTitleBar(sNewBGLPath, False)
                FlightPlanner.sLastCompile_Dir = sCompileDir
            End If
        End If
    End Function

    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        If Not (rbFS9.Checked Or rbFSX.Checked) Then
            MsgBox("Please select Flight Simulator version (FS9/FSX)")
            Exit Sub
        End If
        Dim blnOK As Boolean = Compile(tbFile.Text, rbFSX.Checked, chkSuffix.Checked)
        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub tbFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFile.TextChanged
        EnableButtons()
    End Sub

    Private Sub tbFile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFile.LostFocus
        If tbFile.Text <> "" Then CheckTrafficFileName(tbFile.Text)
    End Sub

End Class
End Namespace
