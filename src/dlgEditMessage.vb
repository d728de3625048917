Public Class dlgEditMessage

    ' Support for moving the dialog.
    Private m_Dragging As Boolean
    Private m_DragStart As Point

    Private Sub dlgEditMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save the location of the message editing window.
        EditMessageWindowPosition = Location
        ' This runs on every close, Save or Cancel, so the position is written either way.
        SaveXMLdata(SetupFileName, dsSetup, "")
    End Sub

    Private Sub dlgEditMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Recover the location of the message editing window.
        Location = EditMessageWindowPosition
    End Sub

    Private Sub dlgEditMessage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, lblMessage.MouseDown, lblButton.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Capture keeps mouse moves coming while the cursor runs ahead of the window between
            ' events. They come to the form, so the start point is kept in form coordinates.
            Capture = True
            m_DragStart = PointToClient(sender.PointToScreen(e.Location))
            m_Dragging = True
        End If
    End Sub

    Private Sub dlgEditMessage_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, lblMessage.MouseMove, lblButton.MouseMove
        If m_Dragging Then
            ' The form moves by the cursor's offset from the drag start, so the grabbed point
            ' stays under the cursor and each move reports only a small offset. For example, a
            ' press at (40,20) and a move to (45,18) shift the form by (5,-2).
            Dim ptCursor As Point = PointToClient(sender.PointToScreen(e.Location))
            Location += New Size(ptCursor.X - m_DragStart.X, ptCursor.Y - m_DragStart.Y)
        End If
    End Sub

    Private Sub dlgEditMessage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, lblMessage.MouseUp, lblButton.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Capture = False
            m_Dragging = False
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' All done. This closes the form, returning OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub rtbMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMessage.KeyPress
        ' Don't accept lowercase characters.
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub rtbMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbMessage.TextChanged
        ' This also fires when MessageText is set, so loaded text is highlighted too.
        HighlightProsigns(rtbMessage)
    End Sub

    Friend Property MessageLabel() As String
        Get
            Return txtButton.Text
        End Get
        Set(ByVal value As String)
            txtButton.Text = value
        End Set
    End Property

    Friend Property MessageText() As String
        Get
            Return rtbMessage.Text
        End Get
        Set(ByVal value As String)
            rtbMessage.Text = value
        End Set
    End Property
End Class
