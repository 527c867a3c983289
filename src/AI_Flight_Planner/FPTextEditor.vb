' Two pieces work here: a combo box that moves its drop-down list back onto the primary screen's
' working area, and a form for editing one flight plan line as text. The form loads the entry
' selected in FlightPlanner.lbFP and lays out an "AC#" line as a header plus one indented line per
' six-field leg. On save it joins the lines back into one comma line and validates it through
' FlightPlanner. It then adds, inserts or replaces the entry in that list. Button states are
' recomputed on load and after every text change.
Imports System.Windows.Forms

Namespace AI_Flight_Planner
Public Class BetterComboBox
    Inherits ComboBox

    Private Const SWP_NOSIZE As Integer = &H1
    Private Const WM_CTLCOLORLISTBOX As UInt32 = &H134
    Private Const GW_CHILD As Integer = 5
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetWindow", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto, CallingConvention:=System.Runtime.InteropServices.CallingConvention.Winapi)> _
    Private Shared Function GetWindow(ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowPos", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto, CallingConvention:=System.Runtime.InteropServices.CallingConvention.Winapi)> _
    Private Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInt32) As Boolean
    End Function

    ''' <summary>
    ''' Repositioning happens only for WM_CTLCOLORLISTBOX, whose LParam is the list window's handle.
    ''' It also happens only when DropDownWidth is wider than the room from the control's left edge
    ''' to the working area's right edge, less a 15-pixel scrollbar allowance. Every message, moved
    ''' or not, is still passed to the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const CX_SCROLLBAR As Integer = 15
        Dim DropTop As Integer

        Dim Lst As Rectangle
        Dim ScreenX, ScreenY As Integer
        Dim DropY As Integer = 0
        Dim DropX As Integer = 0
        Dim ShowItems As Integer
        Dim DropDownHeight As Integer

        ScreenX = Me.PointToScreen(New System.Drawing.Point()).X
        Lst = RectangleToScreen(ClientRectangle)
        DropTop = 0
        DropY = 0
        DropX = 0
        ShowItems = Items.Count
        ' Horizontal drop    
        If (m.Msg = WM_CTLCOLORLISTBOX) Then
            ScreenX = Me.PointToScreen(New System.Drawing.Point()).X
            If Me.DropDownWidth > Screen.PrimaryScreen.WorkingArea.Width - ScreenX - CX_SCROLLBAR Then
                ShowItems = Items.Count
                If ShowItems > MaxDropDownItems Then ShowItems = MaxDropDownItems
                ' The list height is the visible item count, capped at MaxDropDownItems, times
                ' ItemHeight. For example, 12 items with a cap of 8 and an ItemHeight of 15 gives
                ' 120.
                Do While ShowItems > 0
                    DropTop = DropTop + ItemHeight
                    ShowItems = ShowItems - 1
                Loop

                ' Vertical drop

                If DropTop > Screen.PrimaryScreen.WorkingArea.Height - Me.PointToScreen(New System.Drawing.Point()).Y Then
                    ' If that height exceeds the space below the control's top edge, the list is
                    ' placed above the control with a 2-pixel gap. Otherwise it starts at the
                    ' control's bottom.
                    DropY = Lst.Top - DropTop - 2
                Else
                    DropY = Lst.Bottom
                End If
                ' The list shifts left by the overflow. For example, with DropDownWidth 300, a
                ' working width of 1920 and ScreenX 1700, the room is 1920-1700-15=205. The list
                ' therefore starts 95 pixels left of the control.
                DropX = Lst.Left - (Me.DropDownWidth - (Screen.PrimaryScreen.WorkingArea.Width - ScreenX - CX_SCROLLBAR))

                ' SWP_NOSIZE keeps the list's own size, so only its position changes.
                SetWindowPos(m.LParam, IntPtr.Zero, DropX, DropY, 0, 0, SWP_NOSIZE)
            End If
        End If
        MyBase.WndProc(m)
    End Sub ' WndProc
End Class

Public Class FPTextEditor

    ''' <summary>
    ''' FPBASE_* index the five header fields of a comma-split plan. FPLEG_* are offsets within each
    ''' six-field leg, and the legs begin at index 5.
    ''' </summary>
    Private Const FPBASE_ACREFNO As Integer = 0
    Private Const FPBASE_ACREG As Integer = 1
    Private Const FPBASE_LEVEL As Integer = 2
    Private Const FPBASE_REPEAT As Integer = 3
    Private Const FPBASE_IFR_VFR As Integer = 4
    Private Const FPBASE_SIZE As Integer = 5
    Private Const FPLEG_START As Integer = 5
    Private Const FPLEG_DEPTIME As Integer = 0
    Private Const FPLEG_ARRTIME As Integer = 1
    Private Const FPLEG_ALT As Integer = 2
    Private Const FPLEG_FR As Integer = 3
    Private Const FPLEG_FN As Integer = 4
    Private Const FPLEG_DEST As Integer = 5
    Private Const FPLEG_SIZE As Integer = 6

    Public myCaller As FlightPlanner

    Private Sub FPText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If FlightPlanner.lbFP.SelectedIndex <> -1 Then
            FormatFP(FlightPlanner.ListItemToFileLine_FP(DirectCast(FlightPlanner.lbFP.SelectedItem, FPListItem), False))
        End If
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Only "AC#" text with at least five fields, whose remaining fields split evenly into
    ''' six-field legs, is laid out. Anything else is shown unchanged. For example, 17 fields leave
    ''' 12, giving two legs. Each line except the last ends with a comma, and each leg's sixth field
    ''' is shown through GetAirportDesByICAO.
    ''' </summary>
    Private Sub FormatFP(ByVal sFP As String)
        If sFP.StartsWith("AC#") Then
            Dim SplitStr As String()
            Dim spos As Integer

            SplitStr = Split(sFP, ",")
            If SplitStr.Length < FPBASE_SIZE OrElse (SplitStr.Length - FPLEG_START) Mod FPLEG_SIZE <> 0 Then
                tbEdit.Text = sFP
                Exit Sub
            End If
            tbEdit.Text = SplitStr(0) & "," & SplitStr(1) & "," & SplitStr(2) & "," & SplitStr(3) & "," & SplitStr(4)
            For spos = 5 To SplitStr.GetUpperBound(0) Step 6
                tbEdit.Text = tbEdit.Text & "," & vbCrLf & vbTab & SplitStr(spos + 0) & "," & SplitStr(spos + 1) & "," & SplitStr(spos + 2) & "," & SplitStr(spos + 3) & "," & SplitStr(spos + 4) & "," & FlightPlanner.GetAirportDesByICAO(SplitStr(spos + 5), False)
            Next
        Else
            tbEdit.Text = sFP
        End If
    End Sub

    ''' <summary>
    ''' Add and Replace need non-blank text. Insert also needs an entry selected in lbFP. Format is
    ''' offered only for "AC#" text.
    ''' </summary>
    Private Sub EnableButtons()
        Dim bTbEditHasFP As Boolean

        bTbEditHasFP = Trim(tbEdit.Text) <> ""
        btnAdd.Enabled = bTbEditHasFP
        btnReplace.Enabled = bTbEditHasFP
        btnInsert.Enabled = (bTbEditHasFP AndAlso FlightPlanner.lbFP.Items.Count > 0 AndAlso FlightPlanner.lbFP.SelectedIndex <> -1)
        btnFormat.Enabled = tbEdit.Text.StartsWith("AC#")
    End Sub

    ''' <summary>
    ''' Text that does not start with "AC#" is stored whole as ACReg, with ACRefNo -1. If parsing or
    ''' validation fails, the user may still choose to save; a leading CRLF is removed from the
    ''' message first.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click, btnReplace.Click, btnInsert.Click
        Dim FPItem As New FPListItem
        Dim FPStr As String
        Dim InsertAt As Integer
        Dim ErrStr As String = ""

        If tbEdit.Text.StartsWith("AC#") Then
            If Not FlightPlanner.FileLineToListItem_FP(MakeTToolsFP(), ErrStr, FPItem, False) OrElse Not FlightPlanner.ValidateFP(FPItem, ErrStr, "", Nothing, Nothing, "*", False) Then
                If ErrStr.StartsWith(vbCrLf) Then
                    ErrStr = ErrStr.Substring(2)
                End If
                If MsgBox(ErrStr & vbCrLf & vbCrLf & "Do you wish to save anyway?", vbYesNo) <> vbYes Then
                    Exit Sub
                End If
            End If
        Else
            FPItem.ACRefNo = -1
            FPItem.ACReg = tbEdit.Text
        End If

        ' InsertAt means -1 to add, -2 to insert, or the selected index to replace. The index
        ' PutItemIntoList_FP returns is selected unless it is -1.
        If sender Is btnAdd Then
            InsertAt = -1
        ElseIf sender Is btnInsert Then
            InsertAt = -2
        Else
            InsertAt = FlightPlanner.lbFP.SelectedIndex
        End If
        InsertAt = FlightPlanner.PutItemIntoList_FP(FPItem, InsertAt)
        If InsertAt <> -1 Then
            FlightPlanner.lbFP.SelectedIndex = InsertAt
        End If
        FlightPlanner.ListChanged_FP(1)

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub tbEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEdit.TextChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' This reverses FormatFP's layout. Leading tabs are removed from each line, the line is
    ''' trimmed, and the lines are joined with no separator. The result stays a valid comma list
    ''' because each line except the last already ends with a comma.
    ''' </summary>
    Private Function MakeTToolsFP() As String
        Dim SplitStr() As String
        Dim spos As Integer
        Dim TToolsFP As String

        SplitStr = Split(tbEdit.Text, vbCrLf)

        TToolsFP = ""

        For spos = 0 To SplitStr.GetUpperBound(0)
            Dim tmpStr As String = SplitStr(spos)

            While tmpStr.StartsWith(vbTab)
                tmpStr = tmpStr.Substring(1)
            End While
            TToolsFP &= tmpStr.Trim
        Next

        Return TToolsFP
    End Function

    Private Sub btnFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormat.Click
        FormatFP(MakeTToolsFP())
    End Sub
End Class
End Namespace
