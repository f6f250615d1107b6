''' <summary>
''' Warning form whose button passes "show" to ShowHideMenu and then closes the form.
''' </summary>
Public Class frmWarning

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ShowHideMenu("show")
        Me.Close()
    End Sub
End Class
