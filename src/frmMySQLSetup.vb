''' <summary>
''' Edits mysql_connect.txt, the one line ip|dbname|user|pass|port that ConnectMysql, ConnectMysql1
''' and TestConnectMysql read from the program's folder.
''' </summary>
Public Class frmMySQLSetup
    Dim mpath As String = My.Application.Info.DirectoryPath & "\mysql_connect.txt"

    Private Sub frmMySQLSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If System.IO.File.Exists(mpath) = False Then
            Exit Sub
        End If

        Dim readText As String
        Dim objReader As New System.IO.StreamReader(mpath, System.Text.Encoding.Default)
        readText = objReader.ReadLine()
        objReader.Close()
        If readText Is Nothing Then
            Exit Sub
        End If

        ' Fields are taken in file order; a short line leaves the remaining boxes empty.
        Dim arrtmp() As String = readText.Split("|")
        Dim fields() As TextBox = {txtIP, txtDbname, txtUser, txtPass, txtPort}
        Dim i As Integer
        For i = 0 To Math.Min(arrtmp.Length, fields.Length) - 1
            fields(i).Text = arrtmp(i)
        Next
    End Sub

    ''' <summary>
    ''' Writes the connection line in the same encoding the readers use. Returns False when the file
    ''' cannot be written; the confirmation is shown only when showMessage is True.
    ''' </summary>
    Private Function SaveConnectFile(ByVal showMessage As Boolean) As Boolean
        Try
            Using objWriter As New System.IO.StreamWriter(mpath, False, System.Text.Encoding.Default)
                objWriter.WriteLine(Trim(txtIP.Text) & "|" & Trim(txtDbname.Text) & "|" & Trim(txtUser.Text) & "|" & txtPass.Text & "|" & Trim(txtPort.Text))
            End Using
        Catch ex As Exception
            MsgBox("ไม่สามารถบันทึกการตั้งค่าการเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Error")
            Return False
        End Try

        If showMessage Then
            MsgBox("บันทึกการตั้งค่าการเชื่อมต่อฐานข้อมูล MySQL เรียบร้อยแล้ว", , "บันทึกข้อมูล")
        End If
        Return True
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveConnectFile(True)
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' TestConnectMysql reads the file back and shows its own result message.
        If SaveConnectFile(False) Then
            TestConnectMysql()
        End If
    End Sub

    Private Sub frmMySQLSetup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ShowHideMenu("show")
    End Sub
End Class
