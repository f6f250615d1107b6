Imports MySql.Data.MySqlClient 'Database

''' <summary>
''' Shows the program's title and version and the service unit held in setup. frmMain has already
''' run ConnectMysql, so the shared conn is open when this form loads.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The same text the main window shows in its title bar.
        lblProgram.Text = Trim(frmMain.Text)
        lblVersion.Text = "เวอร์ชัน " & My.Application.Info.Version.ToString()

        lblHmain.Text = "ไม่พบข้อมูล"
        lblHname.Text = ""
        Try
            Dim Cmd As New MySqlCommand("SELECT hmain, hname FROM setup", conn)
            ' As in frmMain, the last setup row read wins.
            Using myData As MySqlDataReader = Cmd.ExecuteReader
                Do While myData.Read
                    lblHmain.Text = myData.Item("hmain").ToString()
                    lblHname.Text = myData.Item("hname").ToString()
                Loop
            End Using
        Catch ex As Exception
            lblHmain.Text = "ไม่พบข้อมูล"
            lblHname.Text = ""
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ShowHideMenu("show")
    End Sub
End Class
