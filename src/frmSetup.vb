' Looks up a hospital by the code typed in txtHmain, shows its name and province, and saves that
' choice into the setup row with id 1. Each text change reruns the lookup, so the fields always
' reflect the latest code. The province id and zone from the lookup are held in fields for
' btnSave_Click to write.
Imports MySql.Data.MySqlClient 'Database
Public Class frmSetup
    ''' <summary>
    ''' mprovince_id and mnhso_zone stay Nothing until a lookup returns a row.
    ''' </summary>
    Dim mhname, msearch, mprovince_id, mnhso_zone As String
    Private Sub txtHmain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHmain.TextChanged

        ' This placeholder survives only when no row matches, and btnSave_Click rejects it.
        txtHname.Text = "ไม่พบข้อมูล"

        msearch = Trim(txtHmain.Text)
        Dim strSQL As String = "SELECT a.hname,a.province_id,(select b.province_name from province b where b.province_id = a.province_id) as mprovince_name,(select b.nhso_zone from province b where b.province_id = a.province_id) as mnhso_zone FROM hospital a where hmain = @hmain"
        Dim Cmd As New MySqlCommand(strSQL, conn)
        Cmd.Parameters.AddWithValue("@hmain", msearch)
        Dim myData As MySqlDataReader = Cmd.ExecuteReader
        ' If several hospital rows share the code, the values of the last one read are kept.
        Do While myData.Read
            txtHname.Text = myData.Item("hname")
            ' A province_id with no province row gives NULL in the two province columns, read as "".
            txtProv.Text = myData.Item("mprovince_name").ToString
            mprovince_id = myData.Item("province_id")
            mnhso_zone = myData.Item("mnhso_zone").ToString
        Loop
        myData.Close()

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' A code shorter than 5 characters, or one with no matching hospital, is refused before
        ' any update.
        If Len(txtHmain.Text) < 5 Or Trim(txtHname.Text) = "ไม่พบข้อมูล" Then
            MsgBox("กรุณาระบุ รหัสหน่วยบริการให้ถูกต้อง", , "Error")
            Exit Sub
        End If
        msearch = Trim(txtHmain.Text)
        Dim strSQL As String
        strSQL = "update setup set hmain=@hmain,hname=@hname,province_id=@province_id,province_name=@province_name,nhso_zone=@nhso_zone where id = 1"
        Dim Cmd As New MySqlCommand(strSQL, conn)
        Cmd.Parameters.AddWithValue("@hmain", Trim(txtHmain.Text))
        Cmd.Parameters.AddWithValue("@hname", txtHname.Text)
        ' If(x, "") writes an empty string when no lookup has filled the field.
        Cmd.Parameters.AddWithValue("@province_id", If(mprovince_id, ""))
        Cmd.Parameters.AddWithValue("@province_name", txtProv.Text)
        Cmd.Parameters.AddWithValue("@nhso_zone", If(mnhso_zone, ""))
        Cmd.ExecuteNonQuery()
        ' ses_hmain is set only after ExecuteNonQuery returns without throwing.
        ses_hmain = Trim(txtHmain.Text)

        MsgBox("บันทึก ตั้งค่าหน่วยบริการเรียบร้อยแล้ว", , "บันทึกข้อมูล")
        frmMain.Show()
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        ShowHideMenu("show")
    End Sub

    Private Sub frmSetup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ShowHideMenu("show")
    End Sub

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
