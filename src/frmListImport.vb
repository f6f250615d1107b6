''' <summary>
''' Lists the imported files recorded in the file_rec table and lets the user delete every row tied
''' to one of them. On load, and again after each delete, all file_rec rows are read into a
''' three-column grid numbered from 1, and the delete and check buttons are disabled when the grid
''' is empty. A delete takes the file name from the selected row, asks for confirmation, then
''' removes matching rows from file_rec and from seventeen all_* tables. Every query runs on the
''' shared conn connection through the shared sql, command and reader variables, so each reader must
''' be closed before the next command runs.
''' </summary>
Public Class frmListImport

    Private Sub frmListImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Columns.Add takes a column name and header text here, so the integers become the names
        ' "1", "2" and "3". The code below addresses the columns by zero-based index 0 to 2
        ' instead.
        DataGridView1.Columns.Add(1, "ลำดับ")
        DataGridView1.Columns.Add(2, "ชื่อไฟล์")
        DataGridView1.Columns.Add(3, "วันที่นำเข้าข้อมูล")

        DataGridView1.Columns(0).Width = 50
        DataGridView1.Columns(1).Width = 250
        DataGridView1.Columns(2).Width = 325

        DataGridView1.ForeColor = Color.Black
        ' Clearing first keeps the counter i in step with the grid, so Rows(i) is always the row
        ' just added.
        DataGridView1.Rows.Clear()

        Dim i As Integer = 0
        ' There is no ORDER BY, so the numbering follows whatever order the database returns.
        sql = "SELECT * FROM file_rec "
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        reader = command.ExecuteReader()
        While reader.Read
            DataGridView1.Rows.Add()
            ' The shown number is only a position. The third record read has i = 2 and displays 3.
            DataGridView1.Rows(i).Cells(0).Value = i + 1
            DataGridView1.Rows(i).Cells(1).Value = reader("file_name")
            DataGridView1.Rows(i).Cells(2).Value = reader("date_create")
            i += 1
        End While
        ' The reader must be closed here because a MySQL connection allows only one open reader,
        ' and later commands reuse conn.
        reader.Close()
        ' With no imported files, both buttons are disabled. This also stops btnDel_Click from
        ' reading CurrentRow on an empty grid.
        If DataGridView1.Rows.Count < 1 Then
            btnDel.Enabled = False
            btnCheck.Enabled = False
        End If
    End Sub

    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        ' ShowDialog blocks this form until the default frmListDetail instance is closed.
        frmListDetail.ShowDialog()
    End Sub


    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim i As Integer = 0
        Dim f As String
        Dim ch As Boolean

        ' ch is True only when the user answers Yes. Any other answer leaves the database
        ' untouched. The message names the file held in column 1 of the current row.
        ch = MsgBox("ข้อมูลของไฟล์ " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " จะถูกลบออกจากฐานข้อมูลทั้งหมด" & vbNewLine & "คุณต้องการที่จะลบข้อมูลหรือไม่ ? ", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes
        If ch = True Then
            Cursor = Cursors.WaitCursor
            ' f is the single key for every delete below. It is passed as the @f parameter value,
            ' so rows must match the name exactly.
            f = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value

            ' file_rec names its column file_name, while every all_* table below uses filename.
            sql = "delete FROM file_rec where file_name = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            ' DoEvents lets the form process pending messages between statements, so the window
            ' keeps repainting during the long sequence.
            Application.DoEvents()

            ' A fresh command is built for each table, so only one @f parameter is ever attached
            ' to the statement being run.
            sql = "delete FROM all_anc where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_chronic where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_chronicfu where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_death where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_diag where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_drug where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_epi where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_fp where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_labfu where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_mch where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_ncdscreen where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_nutri where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_person where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_pp where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_proced where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            sql = "delete FROM all_service where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()
            Application.DoEvents()

            ' This is the last table. No DoEvents follows because the grid refill starts
            ' immediately.
            sql = "delete FROM all_surveil where filename = @f "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@f", f)
            command.ExecuteNonQuery()

            ' The refill repeats the Load logic. Nothing above has changed i, so it is still 0 and
            ' the numbering restarts at 1.
            DataGridView1.Rows.Clear()
            sql = "SELECT * FROM file_rec "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()
            While reader.Read
                DataGridView1.Rows.Add()
                DataGridView1.Rows(i).Cells(0).Value = i + 1
                DataGridView1.Rows(i).Cells(1).Value = reader("file_name")
                DataGridView1.Rows(i).Cells(2).Value = reader("date_create")
                i += 1
            End While
            reader.Close()
            ' After the last remaining file is deleted, the grid is empty and both buttons are
            ' disabled, just as on load.
            If DataGridView1.Rows.Count < 1 Then
                btnDel.Enabled = False
                btnCheck.Enabled = False
            End If
            ' The cursor goes back to the arrow before the completion message appears.
            Cursor = Cursors.Arrow
            MsgBox("ลบข้อมูลเรียบร้อยแล้ว", MsgBoxStyle.OkOnly, "Complete")
        End If
    End Sub

End Class
