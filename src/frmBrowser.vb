Public Class frmBrowser

    Private Sub frmBrowser_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Brings the menu back whenever this window closes, whatever the close reason.
        ShowHideMenu("show")
    End Sub

    Private Sub frmBrowser_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Keeps the form inside its parent's client area, not the screen. It reads Me.Parent, so it
    ''' needs a parent.
    ''' </summary>
    Private Sub frmBrowser_Move(sender As Object, e As System.EventArgs) Handles Me.Move

        If Me.Left < 0 Then
                ' Keep the form from moving beyond the left edge of the screen.
                Me.Left = 0
            End If
            If Me.Top < 0 Then
                ' Keep the form from moving beyond the top edge of the screen.
                Me.Top = 0
            End If
            ' With a parent 1000 wide and this form 847 wide, Left can be at most 153.
            If Me.Left > (Me.Parent.ClientSize.Width - Me.Width) Then
                ' Keep the form from moving beyond the right edge of the screen.
                Me.Left = (Me.Parent.ClientSize.Width - Me.Width)
            End If
            If Me.Top > (Me.Parent.ClientSize.Height - Me.Height) Then
                ' Keep the form from moving beyond the bottom edge of the screen.
                Me.Top = (Me.Parent.ClientSize.Height - Me.Height)
        End If
    End Sub
End Class
