' Lets the user pick an output .bgl file and target simulator version (FS9 or FSX), then compiles
' the main window's flight plans, aircraft and airports into a traffic file through
' Compiler.CompileTrafficFile. Shared fields remember the last path, version, directory and suffix
' choice across dialog instances. When the main window asks to compile again, the load handler
' reuses those values and closes without showing controls. Otherwise the controls are prefilled
' and EnableButtons keeps the compile button, suffix box and version buttons consistent with the
' typed file name.
Namespace AIFP
Public Class CompileDialog
    ''' <summary>
    ''' Shared so that they outlive each dialog instance; Compile writes them and the compile-again
    ''' path in Compile_Load reads them back.
    ''' </summary>
    Public Shared sLastCompile_FPPath As String = ""
    Public Shared sLastCompile_FSVer As String = ""
    Public Shared sLastCompile_Dir As String = ""
    Public Shared bLastCompile_Suffix As Boolean = False
    ''' <summary>
    ''' Per-instance output folder; Compile builds the output path from it rather than from the
    ''' directory in tbFile.
    ''' </summary>
    Private sCompileDir As String = ""

    Public Shared Sub Open()
        ' Shown modally and disposed as soon as it closes, so each call starts with fresh controls
        ' while the shared fields persist.
        Dim compileDlg As New CompileDialog
        compileDlg.ShowDialog()
        compileDlg.Dispose()
    End Sub

    Private Sub Compile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If AIFP.bCompileAgain AndAlso sLastCompile_FPPath <> "" Then
            sCompileDir = sLastCompile_Dir
            ' The stored version string becomes the FSX flag, so any value other than "FSX"
            ' compiles for FS9.
            Compile(sLastCompile_FPPath, sLastCompile_FSVer = "FSX", bLastCompile_Suffix)
            Me.Close()
        Else
            sCompileDir = sLastCompile_Dir
            If sCompileDir = "" Then sCompileDir = AIFP.sLastTfcFileDir
            If sCompileDir <> "" AndAlso AIFP.sLastFileLoaded <> "" Then
                Dim str As String
                If AIFP.sLastFileLoaded.ToLower.EndsWith(".bgl") Then
                    str = "Traffic"
                Else
                    str = "Flightplans"
                End If
                Dim sFN As String = UniquePartOfFilename(AIFP.sLastFileLoaded, str, False)
                If sFN <> "" Then tbFile.Text = sCompileDir & "\Traffic" & sFN & ".bgl"
            End If
            ' The main window's version choice wins only when exactly one of its two boxes is
            ' checked; with both or neither checked, the last compiled version is restored.
            If AIFP.chkVer_FS9.Checked Xor AIFP.chkVer_FSX.Checked Then
                rbFS9.Checked = AIFP.chkVer_FS9.Checked
                rbFSX.Checked = AIFP.chkVer_FSX.Checked
            Else
                rbFS9.Checked = sLastCompile_FSVer = "FS9"
                rbFSX.Checked = sLastCompile_FSVer = "FSX"
            End If
            Me.chkSuffix.Checked = bLastCompile_Suffix
            EnableButtons()
        End If
    End Sub

    Private Function CheckTrafficFileName(ByVal sFile As String) As String
        If UniquePartOfFilename(sFile, "Traffic", False) = "" Then
            Dim oRes As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Compiled traffic is usually saved in files with names begining with ""Traffic"".  Do you wish this name to be prepended?", MsgBoxStyle.YesNoCancel)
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
        ' CheckTrafficFileName is handed over as a callback so the save dialog can offer to
        ' prepend "Traffic_".
        Dim sFN As String = GetFileForSave(sCompileDir, True, tbFile.Text, AIFP.TEMPLATE_TRAFFIC, "bgl", True, AddressOf CheckTrafficFileName, "Compile to Traffic File")
        If sFN <> "" Then
            Me.tbFile.Text = sFN
            ' The chosen file's folder becomes the compile directory and is remembered for the
            ' next dialog.
            ParseFilePath(sFN, sCompileDir, Nothing, Nothing)
            sLastCompile_Dir = sCompileDir
        End If
        EnableButtons()
    End Sub

    Private Sub EnableButtons()
        Dim sFN As String = tbFile.Text
        ParseFilePath(sFN, Nothing, Nothing, Nothing)
        ' Compiling requires a name with a unique part after "Traffic" and a known output folder.
        btnCompile.Enabled = (UniquePartOfFilename(sFN, "Traffic", False) <> "" AndAlso sCompileDir <> "")
        ' Prepending "_FS" keeps LastIndexOf from returning -1; because the index is found in a
        ' string three characters longer, it lands just past the last "_FS" in the real name. For
        ' "Traffic_Foo_FSX.bgl" this yields "X.BGL". With no "_FS", the index is 0 and the whole
        ' name comes back.
        sFN = sFN.Substring(("_FS" & sFN.ToUpper).LastIndexOf("_FS")).ToUpper
        chkSuffix.Enabled = (sFN <> "9.BGL" AndAlso sFN <> "X.BGL")
        ' A name already ending in _FS9.bgl or _FSX.bgl fixes the version, so the suffix option is
        ' cleared and the matching version button is forced on.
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
        Dim listUsedACs As New List(Of Integer), listUsedAPs As New List(Of String)

        sLastCompile_FPPath = sFPPath
        sLastCompile_Dir = sCompileDir
        bLastCompile_Suffix = bSuffix
        If bForFSX Then
            sLastCompile_FSVer = "FSX"
        Else
            sLastCompile_FSVer = "FS9"
        End If

        Dim sUPoF As String = UniquePartOfFilename(sFPPath, "Traffic", False)
        ' Dropped because the name built below already inserts "_".
        If sUPoF.StartsWith("_") Then sUPoF = sUPoF.Substring(1)
        Dim sSuffix As String
        If bSuffix Then
            If bForFSX Then
                sSuffix = "_FSX"
            Else
                sSuffix = "_FS9"
            End If
            ' An existing version tag is replaced, not doubled: "Foo_FS9" compiled for FSX with
            ' the suffix becomes "Foo_FSX".
            If sUPoF.EndsWith("_FS9") Or sUPoF.EndsWith("_FSX") Then sUPoF = sUPoF.Substring(0, sUPoF.Length - 4)
            sUPoF = sUPoF & sSuffix
        End If
        Dim sNewBGLPath As String = sCompileDir & "\Traffic_" & sUPoF & ".bgl"

        ' Validation failure stops the compile before anything is written; the two lists passed in
        ' are the ones the filters below read.
        If Not AIFP.ValidateListsForSave(listUsedACs, listUsedAPs, sLastCompile_FSVer) Then Return False
        For Each fp As FPListItem In AIFP.lbFP.Items
            ' Only flight plans with a positive aircraft reference are compiled.
            If fp.ACRefNo > 0 Then FPList.Add(fp)
        Next
        For Each ac As ACListItem In AIFP.cbAC.Items
            If listUsedACs.Contains(ac.RefNo) Then ACList.Add(ac)
        Next
        Dim sNonStock As String = ""
        For Each sICAO As String In listUsedAPs
            Dim ap As APListItem = AIFP.GetListItemByICAO_AP(sICAO)
            If ap IsNot Nothing Then APList.Add(ap)
            ' Non-stock airports are only reported; they are still added to the compiled list.
            If AIFP.bIDNonStockAPs AndAlso Not IsStockAirport(sICAO, bForFSX) Then sNonStock &= sICAO.Trim & vbCrLf
        Next
        If sNonStock <> "" Then OutputLongMsg(sNonStock, "Airports that are not stock " & sLastCompile_FSVer & " airports:", "Non-Stock Airports", Nothing, Nothing, "")

        If Compiler.CompileTrafficFile(sNewBGLPath, FPList, APList, ACList, bForFSX) Then
            MsgBox("Compile successful")
            AIFP.SetTitleBar(sNewBGLPath, False)
            sLastCompile_Dir = sCompileDir
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' An airport is stock when AirportList.dat flags it "*" for the target version; an FS9 flag
    ''' longer than one character names the FSX airport that replaces a stock FS9 one.
    ''' </summary>
    Private Shared Function IsStockAirport(ByVal sICAO As String, ByVal bForFSX As Boolean) As Boolean
        Dim sFlag As String = AIFP.GetAirportDataByICAO(sICAO)(If(bForFSX, 8, 7))
        Return sFlag = "*" OrElse (Not bForFSX AndAlso sFlag.Length > 1)
    End Function

    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        If Not (rbFS9.Checked Or rbFSX.Checked) Then
            MsgBox("Please select Flight Simulator version (FS9/FSX)")
            Exit Sub
        End If
        ' A directory typed into the box overrides the selected one; a bare file name yields ""
        ' and keeps sCompileDir.
        Dim sTypedDir As String = System.IO.Path.GetDirectoryName(tbFile.Text)
        If sTypedDir <> "" Then sCompileDir = sTypedDir
        Dim blnOK As Boolean = Compile(tbFile.Text, rbFSX.Checked, chkSuffix.Checked)
        ' The dialog closes whether or not the compile succeeded.
        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub tbFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFile.TextChanged
        EnableButtons()
    End Sub

    Private Sub tbFile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFile.LostFocus
        If tbFile.Text <> "" Then
            Dim sDir As String = System.IO.Path.GetDirectoryName(tbFile.Text)
            ' On Cancel the returned name is "", so the text is left unchanged.
            Dim sName As String = CheckTrafficFileName(System.IO.Path.GetFileName(tbFile.Text))
            If sName <> "" Then tbFile.Text = System.IO.Path.Combine(sDir, sName)
        End If
    End Sub

End Class
End Namespace
