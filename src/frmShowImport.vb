''' <summary>
''' Lists the files recorded in the file_import table and lets the user either open the selected one
''' for checking or delete everything stored for it. The Load handler fills the grid from the
''' database. The check handler resets shared file-name variables, scans a folder beside the
''' executable named after the selected entry, records which known text files are present, then
''' closes this form and shows frmAnalysis inside frmMain. The delete handler removes the entry's
''' rows from file_import and from matching error_ and tmp tables, then rebuilds the grid the same
''' way Load does. The database work goes through shared conn, sql, command and reader variables
''' that this form uses but does not declare.
''' </summary>
Public Class frmShowImport
    Private Sub btnCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheck.Click

        ' Clears the names of the seventeen tracked files first, so a file missing from this
        ' folder leaves an empty string instead of a name kept from a folder checked earlier.
        TbPerson = ""
        TbDeath = ""
        TbChronic = ""
        TbService = ""
        TbDiag = ""
        TbSurveil = ""
        TbDrug = ""
        TbProced = ""
        TbFp = ""
        TbEpi = ""
        TbNutri = ""
        TbAnc = ""
        TbPp = ""
        TbMch = ""
        TbNcdscreen = ""
        TbChronicfu = ""
        TbLabfu = ""

        Dim strx As String
        ' Column index 1 holds the stored file name. CurrentRow is only reached with rows present,
        ' because Load disables this button when the grid is empty.
        strx = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value
        ' Mid from position 1 for Len minus 4 characters drops the last four characters, so
        ' "import01.zip" becomes "import01". A name shorter than four characters gives a negative
        ' length, and Mid raises an exception.
        FnamePrint = Mid(strx, 1, Len(strx) - 4)


        ' The folder sits under the application directory and has the trimmed name, so
        ' "import01.zip" maps to the "import01" folder in the executable's folder.
        Dim InputPath As String = My.Application.Info.DirectoryPath & "\" & Mid(strx, 1, Len(strx) - 4)

        Dim filter As String = "*.txt"

        ' The same trimmed name and folder path go into shared variables, so they stay available
        ' after this form closes.
        File_check = Mid(strx, 1, Len(strx) - 4)
        mpath_import = My.Application.Info.DirectoryPath & "\" & Mid(strx, 1, Len(strx) - 4)

        Dim Dir As New System.IO.DirectoryInfo(InputPath)
        ' GetFiles raises an exception if the folder does not exist. The name is lower-cased
        ' before the Like test, so "PERSON.TXT" and "person.txt" both pass the "*.txt" pattern.
        Dim Files As System.IO.FileInfo() = Dir.GetFiles().Where(Function(f) LCase(f.Name) Like filter).ToArray()


        Dim i As Integer = 0
        Dim counting As Integer = 0

        For Each objfile As System.IO.FileInfo In Files

            ' The comparison upper-cases the name, so case is ignored, but the stored value is the
            ' name exactly as it is on disk. CARD, APPOINT, WOMEN and HOME match but record
            ' nothing, and any other .txt name falls through without effect.
            If objfile.Name.ToUpper() = "PERSON.TXT" Then
                TbPerson = objfile.Name
            ElseIf objfile.Name.ToUpper() = "DEATH.TXT" Then
                TbDeath = objfile.Name
            ElseIf objfile.Name.ToUpper() = "CHRONIC.TXT" Then
                TbChronic = objfile.Name
            ElseIf objfile.Name.ToUpper() = "CARD.TXT" Then
            ElseIf objfile.Name.ToUpper() = "SERVICE.TXT" Then
                TbService = objfile.Name
                ' Finding SERVICE.TXT also sets TbRefer and TbOP to fixed labels rather than to
                ' file names, and the reset at the top of this handler does not clear them.
                TbRefer = "REFER"
                TbOP = "OP"
            ElseIf objfile.Name.ToUpper() = "DIAG.TXT" Then
                TbDiag = objfile.Name
            ElseIf objfile.Name.ToUpper() = "APPOINT.TXT" Then
            ElseIf objfile.Name.ToUpper() = "SURVEIL.TXT" Then
                TbSurveil = objfile.Name
            ElseIf objfile.Name.ToUpper() = "DRUG.TXT" Then
                TbDrug = objfile.Name
            ElseIf objfile.Name.ToUpper() = "PROCED.TXT" Then
                TbProced = objfile.Name
            ElseIf objfile.Name.ToUpper() = "WOMEN.TXT" Then
            ElseIf objfile.Name.ToUpper() = "FP.TXT" Then
                TbFp = objfile.Name
            ElseIf objfile.Name.ToUpper() = "EPI.TXT" Then
                TbEpi = objfile.Name
            ElseIf objfile.Name.ToUpper() = "NUTRI.TXT" Then
                TbNutri = objfile.Name
            ElseIf objfile.Name.ToUpper() = "ANC.TXT" Then
                TbAnc = objfile.Name
            ElseIf objfile.Name.ToUpper() = "PP.TXT" Then
                TbPp = objfile.Name
            ElseIf objfile.Name.ToUpper() = "MCH.TXT" Then
                TbMch = objfile.Name
            ElseIf objfile.Name.ToUpper() = "HOME.TXT" Then
            ElseIf objfile.Name.ToUpper() = "NCDSCREEN.TXT" Then
                TbNcdscreen = objfile.Name
            ElseIf objfile.Name.ToUpper() = "CHRONICFU.TXT" Then
                TbChronicfu = objfile.Name
            ElseIf objfile.Name.ToUpper() = "LABFU.TXT" Then
                TbLabfu = objfile.Name
            End If

        Next

        ' Closing this form raises FormClosed, which shows the menu again, before frmAnalysis
        ' opens. The values set above stay in the shared variables.
        Close()


        ' frmAnalysis is used through its default instance and is parented to frmMain, so it opens
        ' as an MDI child.
        frmAnalysis.MdiParent = frmMain
        frmAnalysis.Show()
    End Sub

    Private Sub frmShowImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs whenever this form closes, whether through Close in the check handler or by the
        ' user, so the menu comes back either way.
        ShowHideMenu("show")
    End Sub

    Private Sub frmShowImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The column keys are "1", "2" and "3", but the rest of the code addresses cells by
        ' position 0, 1 and 2.
        Me.DataGridView1.Columns.Add("1", "ลำดับ")
        Me.DataGridView1.Columns.Add("2", "ชื่อไฟล์")
        Me.DataGridView1.Columns.Add("3", "วันที่นำเข้าข้อมูล")

        Me.DataGridView1.Columns(0).Width = 50
        Me.DataGridView1.Columns(1).Width = 250
        Me.DataGridView1.Columns(2).Width = 325
        Me.DataGridView1.ForeColor = Color.Black

        Dim i As Integer = 0

        ' The query has no ORDER BY, so rows appear in the order the server returns them.
        sql = "SELECT * FROM file_import "
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        ' The reader is shared and must be closed before another command runs on conn, because a
        ' MySQL connection allows only one open reader at a time.
        reader = command.ExecuteReader
        Do While reader.Read
            DataGridView1.Rows.Add()
            ' The counter i is both the row index just added and, plus one, the 1-based number
            ' shown in the first column.
            DataGridView1.Rows(i).Cells(0).Value = i + 1
            DataGridView1.Rows(i).Cells(1).Value = reader.Item("file_name")
            DataGridView1.Rows(i).Cells(2).Value = reader.Item("date_create")
            i = i + 1
        Loop

        reader.Close()

        ' With no rows, both buttons are disabled, so neither click handler reads CurrentRow on an
        ' empty grid.
        If DataGridView1.Rows.Count < 1 Then
            btnDel.Enabled = False
            btnCheck.Enabled = False
        End If

    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim i As Integer = 0
        ' The prompt names the selected file, and nothing is deleted unless the user answers Yes.
        Dim msg As String = "ข้อมูลและผลการตรวจสอบ ของไฟล์ " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " จะถูกลบออกจากฐานข้อมูลทั้งหมด" & vbNewLine & "คุณต้องการที่จะลบข้อมูลหรือไม่ ? "
        If MsgBox(msg, vbYesNo, "Warning") = vbYes Then

            ' The wait cursor is set back to the arrow only after the grid is reloaded.
            Cursor = Cursors.WaitCursor
            Dim strx As String
            strx = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value
            ' The full name, extension included, is the key for every table.
            sql = "delete FROM file_import where file_name = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            ' Each delete runs on its own with no transaction. If one statement raises an
            ' exception, the tables deleted earlier stay cleared and the later ones keep their
            ' rows.
            command.ExecuteNonQuery()
            ' DoEvents between statements lets the window repaint and handle pending messages
            ' during the long run of deletes.
            System.Windows.Forms.Application.DoEvents()

            ' One error_ table is deleted for each of the seventeen file types tracked by the
            ' check handler, in alphabetical order. A new file type needs its own delete here.
            sql = "delete FROM error_anc where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_chronic where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_chronicfu where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_death where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_diag where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_drug where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_epi where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_fp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_labfu where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_mch where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_ncdscreen where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_nutri where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_person where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_pp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_proced where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_service where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM error_surveil where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()

            ' The tmp tables cover the same seventeen file types in the same order, and they are
            ' matched on the full file name as well.
            sql = "delete FROM anctmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM chronictmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM chronicfutmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM deathtmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM diagtmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM drugtmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM epitmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM fptmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM labfutmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM mchtmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM ncdscreentmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM nutritmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM persontmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM pptmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM procedtmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM servicetmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            command.ExecuteNonQuery()
            System.Windows.Forms.Application.DoEvents()
            sql = "delete FROM surveiltmp where filename = @filename "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@filename", strx)
            ' The last delete is not followed by DoEvents, because the grid reload comes right
            ' after it.
            command.ExecuteNonQuery()

            ' The grid is cleared so that row indexes restart at zero, matching i, which is still
            ' 0 from the start of this handler.
            DataGridView1.Rows.Clear()
            sql = "SELECT * FROM file_import "
            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader
            Do While reader.Read
                DataGridView1.Rows.Add()
                DataGridView1.Rows(i).Cells(0).Value = i + 1
                DataGridView1.Rows(i).Cells(1).Value = reader.Item("file_name")
                DataGridView1.Rows(i).Cells(2).Value = reader.Item("date_create")
                i = i + 1
            Loop

            reader.Close()

            ' Deleting the last remaining file empties the grid, and this disables both buttons
            ' just as Load does.
            If DataGridView1.Rows.Count < 1 Then
                btnDel.Enabled = False
                btnCheck.Enabled = False
            End If
            Cursor = Cursors.Arrow
            ' The completion message appears only after all deletes and the reload finish without
            ' an exception.
            MsgBox("ลบข้อมูลเรียบร้อยแล้ว", vbOKOnly, "Complete")

        End If
    End Sub

End Class
