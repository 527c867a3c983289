' Runs a modal dialog that searches AIFP's flight-plan list on one chosen field and can overwrite
' that field. Each list item is converted to a comma-separated file line and the chosen column is
' compared with the search text, as a number or as text. Matching lines are selected in the list.
' When replacing, the edited line is parsed and validated back into an FPListItem before it takes
' the original's place. Column positions follow the constants: base fields first, then repeating
' legs, and EnableControls keeps the buttons in step with the field type and the list selection.
Namespace AIFP
Public Class FPFindReplace

    ''' <summary>
    ''' Column indices of the per-plan fields within a split file line; a field's index also serves
    ''' as its combo-box Field value.
    ''' </summary>
    Private Const FPBASE_ACREFNO As Integer = 0
    Private Const FPBASE_ACREG As Integer = 1
    Private Const FPBASE_LEVEL As Integer = 2
    Private Const FPBASE_REPEAT As Integer = 3
    Private Const FPBASE_IFR_VFR As Integer = 4
    Private Const FPBASE_SIZE = 5

    ''' <summary>
    ''' Legs begin at column 5 and repeat every FPLEG_SIZE columns; the FPLEG_ values are offsets
    ''' inside one leg, so Altitude in leg n sits at 5 + 2 + 6n.
    ''' </summary>
    Private Const FPLEG_START As Integer = 5
    Private Const FPLEG_DEPTIME As Integer = 0
    Private Const FPLEG_ARRTIME As Integer = 1
    Private Const FPLEG_ALT As Integer = 2
    Private Const FPLEG_FR As Integer = 3
    Private Const FPLEG_FN As Integer = 4
    Private Const FPLEG_DEST As Integer = 5
    Private Const FPLEG_SIZE As Integer = 6

    ''' <summary>
    ''' Shows the dialog modally and disposes it once it closes, so each call starts with fresh
    ''' control state.
    ''' </summary>
    Public Shared Sub Open()
        Dim frmFPFindReplace As New FPFindReplace
        frmFPFindReplace.ShowDialog()
        frmFPFindReplace.Dispose()
        frmFPFindReplace = Nothing
    End Sub

    Private Sub FPFindReplace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Entries 0–4 are base fields and 5–10 are leg fields (FPLEG_START + offset); the three
        ' arrays must stay the same length and in this order because Ind becomes the column index
        ' used in the search.
        Dim Ind() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
        Dim Names() As String = {"AC#", "Tail/Reg #", "Activity level", "Repeat period", "FP Type", "Dep. Time", "Arr. Time", "Altitude", "ATC Callsign", "Flight #", "Destination"}
        Dim Numeric() As Boolean = {True, False, True, True, False, False, False, True, False, True, False}

        Dim I As Integer
        For I = 0 To UBound(Ind)
            Me.cbField.Items.Add(New FindInFP(Ind(I), Names(I)) With {.Numeric = Numeric(I)})
        Next I

        rbEQ.Checked = True

        ' Places the dialog 300 pixels to the right of AIFP's left edge.
        Left = AIFP.Left + 300

        Call EnableControls()

    End Sub

    ''' <summary>
    ''' Relational buttons apply only to numeric fields; for text fields only "equals" can search.
    ''' </summary>
    Private Sub EnableControls()

        Dim IsNumeric As Boolean
        If cbField.SelectedIndex <> -1 Then
            IsNumeric = CType(cbField.SelectedItem, FindInFP).Numeric
            rbEQ.Enabled = True
        Else
            IsNumeric = False
            rbEQ.Enabled = False
        End If

        rbLT.Enabled = IsNumeric
        rbLE.Enabled = IsNumeric
        rbGE.Enabled = IsNumeric
        rbGT.Enabled = IsNumeric

        ' Searching is allowed when the field is numeric or "equals" is checked, which stops a
        ' text field from being searched with a relational button left checked.
        IsNumeric = IsNumeric Or rbEQ.Checked
        btnFind.Enabled = IsNumeric
        btnFindNext.Enabled = IsNumeric
        btnReplaceAll.Enabled = IsNumeric

        ' Find Next and Replace both work from the current list position, so they need exactly one
        ' selected flight plan; Find All is not governed here.
        IsNumeric = IsNumeric And (AIFP.lbFP.SelectedIndices.Count = 1)
        btnFindNext.Enabled = IsNumeric
        btnReplace.Enabled = IsNumeric

    End Sub

    Private Sub cbField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbField.SelectedIndexChanged

        Call EnableControls()

    End Sub

    ''' <summary>
    ''' Rewrites typed search or replace text into the form the field holds in a file line, so
    ''' equality comparisons can match; when a value is rejected the box keeps what was typed.
    ''' </summary>
    Private Sub Field_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFind.LostFocus, tbReplace.LostFocus

        Dim Temp As String = ""
        Dim Min As Integer
        Dim AbortIt As Boolean = False
        Dim Fld As Integer

        If cbField.SelectedIndex <> -1 Then

            Fld = CType(cbField.SelectedItem, FindInFP).Field
            If sender Is tbFind Then
                Temp = tbFind.Text
            Else
                Temp = tbReplace.Text
            End If

            ' For example, "12" in the AC# field becomes "AC#12" and "50" in Activity level
            ' becomes "50%".
            If Fld = FPBASE_ACREFNO AndAlso Not Temp.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then
                Temp = "AC#" & Temp
            ElseIf Fld = FPBASE_LEVEL AndAlso Not Temp.EndsWith("%") Then
                Temp = Temp & "%"
            ElseIf Fld = FPBASE_REPEAT Then
                If Temp.StartsWith("w", StringComparison.InvariantCultureIgnoreCase) Then
                    Temp = "Week"
                Else
                    Min = Val(Temp)
                    If Val(Min > 0) Then
                        Temp = Min & "Hr"
                    End If
                End If
            ElseIf Fld = FPBASE_IFR_VFR Then
                If Temp.StartsWith("I", StringComparison.InvariantCultureIgnoreCase) Then
                    Temp = "IFR"
                ElseIf Temp.StartsWith("V", StringComparison.InvariantCultureIgnoreCase) Then
                    Temp = "VFR"
                Else
                    MsgBox("Value must start with either ""I"" or ""V"".")
                    AbortIt = True
                End If
            ElseIf Fld = FPLEG_START + FPLEG_FR Then
                If Temp.Equals("f", StringComparison.InvariantCultureIgnoreCase) OrElse Temp.Equals("r", StringComparison.InvariantCultureIgnoreCase) Then
                    Temp = Temp.ToUpper()
                Else
                    MsgBox("Value must be either ""F"" or ""R"".")
                    AbortIt = True
                End If
            ElseIf Fld = FPBASE_ACREG And Temp.StartsWith("@") Then
                MsgBox("The ""@"" symbol is not used by AI Flight Planner.")
                AbortIt = True
            End If

        End If

        If Not AbortIt Then
            If sender Is tbFind Then
                tbFind.Text = Temp
            Else
                tbReplace.Text = Temp
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles all five action buttons; the sender decides the start row, whether matches are
    ''' written back, and whether the scan stops at the first hit.
    ''' </summary>
    Private Sub btnFindFP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFind.Click, btnFindNext.Click, btnFindAll.Click, btnReplace.Click, btnReplaceAll.Click

        Dim AbortIt As Boolean = False
        Dim Value As Integer
        Dim Temp As String
        Dim LineSv As Integer

        Dim ValueChanged As Boolean
        Dim LineFound As Boolean
        Dim Matchup As Boolean


        Dim Line As Integer = AIFP.lbFP.SelectedIndex

        If cbField.SelectedIndex = -1 Then
            MsgBox("No flight plan field selected.")
        ElseIf (sender Is Me.btnReplace) AndAlso (AIFP.lbFP.SelectedIndex = -1) Then
            MsgBox("No flight plan selected.")
        Else

            Dim FPField As Integer = CType(cbField.SelectedItem, FindInFP).Field
            Dim Numeric As Boolean = CType(cbField.SelectedItem, FindInFP).Numeric

            Dim StartAt, Default_StartAt As Integer
            Dim SrchNum, LstNum As Integer
            Dim MatchVal, FileLine(), NewLine As String
            Dim FP As FPListItem

            MatchVal = ""

            ' The starting row is taken before the selection is cleared, so only matches end up
            ' selected afterwards.
            Line = AIFP.lbFP.SelectedIndex
            AIFP.lbFP.SelectedIndex = -1

            ' Replace starts at the selected row itself, while Replace All asks for confirmation
            ' and then starts at row 0.
            If sender Is Me.btnReplace Or sender Is Me.btnReplaceAll Then
                ValueChanged = True
                If sender Is Me.btnReplaceAll Then
                    Temp = cbField.SelectedItem.ToString()
                    If tbFind.Text = "" AndAlso cbField.SelectedIndex = -1 Then
                        MatchVal = "empty " & Temp & " fields are to be filled with " & tbReplace.Text
                    ElseIf sender Is Me.btnReplaceAll Then
                        MatchVal = "all flight plan " & Temp & " fields "
                        If rbEQ.Checked Then
                            MatchVal += "containing"
                        Else
                            If rbLT.Checked Or rbLE.Checked Then
                                MatchVal += "less than"
                            Else
                                MatchVal += "greater than"
                            End If
                            If rbLE.Checked Or rbGE.Checked Then
                                MatchVal += " or equal to"
                            End If
                        End If
                        MatchVal = MatchVal & " """ & tbFind.Text & """ are to be "
                        If tbReplace.Text <> "" Then
                            MatchVal = MatchVal & "replaced with """ & tbReplace.Text & """"
                        Else
                            MatchVal += "cleared"
                        End If
                    End If
                    If MatchVal <> "" Then
                        If (MsgBox("Please confirm " & MatchVal & ". (The changes cannot be undone.)", MsgBoxStyle.OkCancel)) = MsgBoxResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                    Line = 0
                End If
            Else
                ValueChanged = False
                If sender Is Me.btnFindAll Then
                    Line = 0
                Else
                    ' Find and Find Next start one row past the selection; with nothing selected,
                    ' -1 + 1 gives row 0.
                    Line = Line + 1
                End If
            End If

            If Not AbortIt Then
                Dim FindText As String = tbFind.Text
                ' The search text is reduced the same way as each list value below, so both sides
                ' compare in the same form.
                If FPField = FPBASE_ACREFNO Then
                    ' LostFocus adds the "AC#" prefix, but a box never entered has none.
                    If FindText.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then FindText = FindText.Substring(3)
                ElseIf FPField = FPBASE_REPEAT And FindText.StartsWith("W") Then
                    FindText = CStr(25)
                End If
                ' Val yields 0 for empty or non-numeric text, so a numeric search for 0 also
                ' matches empty fields.
                Value = Val(FindText)

                For StartAt = Line To AIFP.lbFP.Items.Count() - 1

                    ' The item is rendered as its file line and split on commas, so FPField
                    ' indexes straight into the columns.
                    FileLine = Split(AIFP.ListItemToFileLine_FP(CType(AIFP.lbFP.Items(StartAt), FPListItem), False, True), ",")

                    SrchNum = FileLine.GetUpperBound(0)
                    Default_StartAt = 0
                    LineFound = False

                    ' Steps leg by leg while the column still exists: with upper bound 16 and
                    ' FPField 7, columns 7 and 13 are checked, then 16 - 12 = 4 < 7 ends the loop.
                    Do While SrchNum - Default_StartAt >= FPField

                        MatchVal = FileLine(Default_StartAt + FPField)
                        If FPField = FPBASE_ACREFNO Then
                            ' A comment line has no "AC#" prefix.
                            If MatchVal.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then MatchVal = MatchVal.Substring(3)
                        ElseIf FPField = FPBASE_REPEAT And MatchVal.StartsWith("W") Then
                            MatchVal = CStr(25)
                        End If

                        LstNum = Val(MatchVal)
                        ' Numeric fields compare Val results, while text fields use
                        ' case-insensitive equality but ordinal-free, case-sensitive
                        ' String.Compare ordering.
                        If Numeric Then
                            Matchup = ((rbEQ.Checked AndAlso (LstNum = Value))) OrElse
                                        ((rbLT.Checked AndAlso (LstNum < Value))) OrElse
                                        ((rbLE.Checked AndAlso (LstNum <= Value))) OrElse
                                        ((rbGE.Checked AndAlso (LstNum >= Value))) OrElse
                                        ((rbGT.Checked AndAlso (LstNum > Value)))
                        Else
                            Matchup = ((rbEQ.Checked AndAlso MatchVal.Equals(FindText, StringComparison.InvariantCultureIgnoreCase))) OrElse
                                        ((rbLT.Checked AndAlso (String.Compare(MatchVal, FindText) < 0))) OrElse
                                        ((rbLE.Checked AndAlso (String.Compare(MatchVal, FindText) <= 0))) OrElse
                                        ((rbGE.Checked AndAlso (String.Compare(MatchVal, FindText) >= 0))) OrElse
                                        ((rbGT.Checked AndAlso (String.Compare(MatchVal, FindText) > 0)))
                        End If

                        ' The column is overwritten on every match, but the array is only written
                        ' back when ValueChanged is set.
                        If Matchup Then
                            LineFound = True
                            FileLine(Default_StartAt + FPField) = tbReplace.Text
                        End If

                        ' A find stops at the first matching leg, while a replace goes on so every
                        ' matching leg in the line is changed.
                        If LineFound AndAlso Not ValueChanged Then Exit Do
                        ' Base fields occur once per line, so there are no further legs to step
                        ' through.
                        If FPField < FPLEG_START Then Exit Do
                        Default_StartAt += FPLEG_SIZE
                    Loop

                    If LineFound Then

                        AIFP.lbFP.SetSelected(StartAt, True)

                        If ValueChanged Then
                            FP = New FPListItem()
                            LineSv = StartAt + 1
                            MatchVal = ""
                            NewLine = Join(FileLine, ",")
                            ' MatchVal is reused as the message buffer for parse and validation
                            ' errors.
                            If AIFP.FileLineToListItem_FP(NewLine, MatchVal, FP, True) Then
                                If Not AIFP.ValidateFP(FP, MatchVal, "", Nothing, Nothing) Then
                                    MsgBox(MatchVal)
                                    ' A plan that fails validation but still has Valid set is
                                    ' stored after the message is shown; an invalid plan ends the
                                    ' whole scan and leaves the original item in place.
                                    If Not FP.Valid Then Exit For
                                End If
                            Else
                                MsgBox(MatchVal)
                                If Not FP.Valid Then Exit For
                            End If
                            AIFP.lbFP.Items(StartAt) = FP
                            AIFP.lbFP.SetSelected(StartAt, True)
                        End If

                        ' Find All and Replace All scan through the last row; the other buttons
                        ' stop at the first matching line.
                        If sender Is Me.btnReplaceAll OrElse sender Is Me.btnFindAll Then
                            ' above two cases just go until the end of the flight plan list.
                        Else
                            Exit For
                        End If
                    ElseIf sender Is Me.btnReplace Then
                        Exit For
                    End If

                Next

                ' Any replace action reports a list change, even when no line matched.
                If ValueChanged Then
                    AIFP.ListChanged_FP(1)
                End If

                Beep()

            End If

        End If

        ' The selection changed, so button states are recomputed.
        EnableControls()

     End Sub

End Class
End Namespace
