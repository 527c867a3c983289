' Keeps a combo box's drop-down list on screen. The WndProc override catches the message Windows
' sends before it paints the drop-down list; that message's LParam holds the list's window handle.
' When DropDownWidth would cross the right edge of the working area, the list is moved left, and
' it is moved above the control if it is too tall to fit below. Default processing follows in
' every case.
Namespace WindowsApplication1
Public Class BetterComboBox : Inherits ComboBox

    Private Const SWP_NOSIZE As Integer = &H1

    Private Declare Auto Function GetWindow Lib "user32.dll" _
         (ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr

    Private Declare Auto Function SetWindowPos Lib "user32.dll" _
        (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, _
         ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, _
         ByVal cy As Integer, ByVal uFlags As UInt32) As Boolean

    Private Const WM_CTLCOLORLISTBOX As UInt32 = &H134UI
    Private Const GW_CHILD As Integer = 5

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_CTLCOLORLISTBOX Then
            Dim rect As System.Drawing.Rectangle

            ' Width is measured from the control's left screen edge to the working area's right
            ' edge, less a 15-pixel margin. For example, a right edge of 1280 and x of 1000 leave
            ' 265 pixels, so a 400-wide list overflows by 135.
            Dim x As Integer = Me.PointToScreen(New Point(0, 0)).X
            Dim newY As Integer = 0
            Dim newX As Integer = 0
            Dim height As Integer = 0
            Dim screenHeight As Integer

            'Compute the spaces available
            If Me.DropDownWidth > Screen.FromControl(Me).WorkingArea.Right - x - 15 Then
                ' The overflow (135 in the example) is subtracted from the control's left edge to
                ' give newX, and SWP_NOSIZE keeps the list's current size.
                rect = Me.RectangleToScreen(Me.ClientRectangle)

                height = 0
                newY = 0
                newX = 0
                ' List height is min(Items.Count, MaxDropDownItems) × ItemHeight. For example, 20
                ' items with a maximum of 8 and an ItemHeight of 13 give 104.
                screenHeight = Me.Items.Count
                If screenHeight > Me.MaxDropDownItems Then
                    screenHeight = Me.MaxDropDownItems
                End If
                While screenHeight > 0
                    height += Me.ItemHeight
                    screenHeight -= 1
                End While

                'Compute Y position
                If height > Screen.FromControl(Me).WorkingArea.Bottom - Me.PointToScreen(New Point(0, 0)).Y Then
                    'The list should be above
                    newY = rect.Top - height - 2
                Else
                    'The list can remain below
                    newY = rect.Bottom
                End If

                'Compute X position
                newX = rect.Left - (Me.DropDownWidth - (Screen.FromControl(Me).WorkingArea.Right - x - 15))

                'Real code which moves the panel
                SetWindowPos(m.LParam, IntPtr.Zero, newX, newY, 0, 0, SWP_NOSIZE)

            End If

        End If
        ' Runs for every message, including the one that triggered the move, so the base control
        ' still handles it normally.
        MyBase.WndProc(m)

    End Sub

End Class
End Namespace
