''' <summary>
''' Splash form that starts a timer when it loads, then shows the main form and closes itself on the
''' first tick.
''' </summary>
Public Class frmSplash
    Private mhmain As String

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        frmMain.Show()
        Me.Close()
    End Sub

    Private Sub frmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Timer interval is in milliseconds, so the splash stays up for about 300 ms.
        Timer1.Interval = 300
        Timer1.Start()
    End Sub
End Class
