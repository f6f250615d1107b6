''' <summary>
''' Lets the user view, search and bulk-load one of fourteen code tables, chosen by the shared
''' TableLookup key, which picks the table name and its key and description columns. Load builds the
''' grid's columns for that key and fills every row, ordered by the key column. Search keeps those
''' columns, clears the rows and refills them with LIKE matches. Import writes rows from a
''' pipe-separated file, then clears the columns and calls Load to rebuild the view. All database
''' work shares conn, command, reader and sql, and each reader is closed before the next command
''' runs.
''' </summary>
Public Class frmImportLookup

    ''' <summary>
    ''' Undoes what Load set up: the menu that Load hid with "hide" is shown again, and the shared
    ''' connection is closed, so the queries in Load, import and search only work while this form is
    ''' open.
    ''' </summary>
    Private Sub frmImportLookup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ShowHideMenu("show")
        conn.Close()
    End Sub

    ''' <summary>
    ''' Builds the grid from an empty state and fills it from the table for TableLookup. Import
    ''' calls this handler directly after clearing the columns, so every branch must add its own
    ''' columns from scratch. If TableLookup matches no branch, the grid gets no columns and no
    ''' rows, the menu stays as it was, and the count label reads 0.
    ''' </summary>
    Private Sub frmImportLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Counts rows as they are added. It is also the index of the row just appended, which is
        ' correct only because the grid holds no rows on entry.
        Dim recCount As Integer = 0

        ' Each branch has the same shape: caption, hide the menu, add and size the columns, read
        ' the whole table ordered by its key, then set the search hint. Only the table, column
        ' names and widths differ.
        If TableLookup = "hospital" Then

            Me.Text = "นำเข้าข้อมูลหน่วยบริการ"


            ' Hidden in every recognised branch. FormClosed shows it again regardless of which
            ' branch ran.
            ShowHideMenu("hide")

            ' The first argument is the column name, and the Integer is converted to the string
            ' "1", "2" or "3". Cells are addressed by position (0, 1, 2), not by these names.
            DataGridView1.Columns.Add(1, "รหัสหน่วยบริการ")
            DataGridView1.Columns.Add(2, "ชื่อหน่วยบริการ")

            ' The widths add up to 870 in every branch (200+670 here, 200+500+170 for icd9,
            ' 200+335+335 for vaccine, 300+570 for surveil), so all tables fill the same grid
            ' width.
            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' SELECT * is read by column name below, so extra table columns are ignored. A renamed
            ' key or description column throws when the reader indexes it.
            sql = "SELECT * FROM hospital order by hmain "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            ' The reader stays open on the shared connection until it is closed after the loop. No
            ' other command can run on conn meanwhile, which is why each branch closes it before
            ' going on.
            reader = command.ExecuteReader()

            Do While reader.Read()
                ' Rows.Add() appends one empty row. The next lines fill it through index recCount:
                ' with an empty grid, the first record lands at row 0, the second at row 1, and so
                ' on.
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("hmain")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("hname")
                recCount = recCount + 1

            Loop
            reader.Close()
            ' This hint is shown in the search panel. btnSearch writes the same text back after a
            ' search, so both places must change together.
            Label2.Text = "*** ค้นหาจาก รหัสหน่วยบริการ และชื่อหน่วยบริการ"

        ElseIf TableLookup = "drug" Then

            Me.Text = "นำเข้าข้อมูลยา"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสยา 24 หลัก")
            DataGridView1.Columns.Add(2, "ชื่อยา")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' drug24 is the table behind the "drug" key. Import maps the same key to the same
            ' table, so the two must agree.
            sql = "SELECT * FROM drug24 order by didstd "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("didstd")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("drugname")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสยา 24 หลัก และชื่อยา"

        ElseIf TableLookup = "errorcode" Then

            Me.Text = "นำเข้าข้อมูล Error Code"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "Error code")
            DataGridView1.Columns.Add(2, "ความหมาย")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' The error_code table's description column is err_detail. Search matches only
            ' err_code, and this hint names only the code.
            sql = "SELECT * FROM error_code order by err_code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("err_code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("err_detail")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก Error code"

        ElseIf TableLookup = "clinic" Then

            Me.Text = "นำเข้าข้อมูลแผนกที่รับบริการ"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสคลินิค")
            DataGridView1.Columns.Add(2, "ชื่อคลินิค")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            sql = "SELECT * FROM clinic order by clinic_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("clinic_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("clinic_detail")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสคลินิค และชื่อคลินิค"

        ElseIf TableLookup = "icd10" Then

            Me.Text = "นำเข้าข้อมูล ICD10"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัส ICD10")
            DataGridView1.Columns.Add(2, "รายละเอียด")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' icd10 fills two columns. Search matches only the code column, as the hint below
            ' says.
            sql = "SELECT * FROM icd10 order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_r")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัส ICD10"

        ElseIf TableLookup = "icd9" Then

            Me.Text = "นำเข้าข้อมูล ICD9"

            ShowHideMenu("hide")

            ' icd9 is one of the two three-column branches. The third column holds validcode, so
            ' the key and description widths are narrowed to 200 and 500 to make room.
            DataGridView1.Columns.Add(1, "รหัส ICD9")
            DataGridView1.Columns.Add(2, "รายละเอียด")
            DataGridView1.Columns.Add(3, "VALID")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 500
            DataGridView1.Columns(2).Width = 170

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' The third column is centred like the key column, since it holds a short code rather
            ' than text.
            DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            sql = "SELECT * FROM icd9 order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_r")
                DataGridView1.Rows(recCount).Cells(2).Value = reader("validcode")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัส ICD9"

        ElseIf TableLookup = "vaccine" Then

            Me.Text = "นำเข้าข้อมูลวัคซีน"

            ShowHideMenu("hide")

            ' Vaccine keeps two name columns side by side, 335 each, and search matches the key
            ' and both names.
            DataGridView1.Columns.Add(1, "รหัสวัคซีน")
            DataGridView1.Columns.Add(2, "ชื่อวัคซีน ไทย")
            DataGridView1.Columns.Add(3, "ชื่อวัคซีน EN")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 335
            DataGridView1.Columns(2).Width = 335

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            sql = "SELECT * FROM vaccine order by vcctype "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("vcctype")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("vccname_th")
                DataGridView1.Rows(recCount).Cells(2).Value = reader("vccname_en")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสวัคซีน และชื่อวัคซีน"

        ElseIf TableLookup = "educate" Then

            Me.Text = "นำเข้าข้อมูลการศึกษา"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสการศึกษา")
            DataGridView1.Columns.Add(2, "รายละเอียด")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' The "educate" key reads from the education table. Import's dictionary maps it the
            ' same way.
            sql = "SELECT * FROM education order by educate_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("educate_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("educate_name")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสการศึกษา และรายละเอียด"

        ElseIf TableLookup = "nation" Then

            Me.Text = "นำเข้าข้อมูลสัญชาติ"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสสัญชาติ")
            DataGridView1.Columns.Add(2, "ชื่อสัญชาติ")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            sql = "SELECT * FROM nation order by nation_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("nation_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("nation_name")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสสัญชาติ และชื่อสัญชาติ"

        ElseIf TableLookup = "religion" Then

            Me.Text = "นำเข้าข้อมูลศาสนา"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสศาสนา")
            DataGridView1.Columns.Add(2, "ชื่อศาสนา")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            sql = "SELECT * FROM religion order by religion_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("religion_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("religion_name")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสศาสนา และชื่อศาสนา"

        ElseIf TableLookup = "occupation" Then

            Me.Text = "นำเข้าข้อมูลอาชีพ"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสอาชีพ")
            DataGridView1.Columns.Add(2, "รายละเอียด")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            sql = "SELECT * FROM occupation order by occupa_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("occupa_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("occupa_name")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสอาชีพ และรายละเอียด"

        ElseIf TableLookup = "chronic" Then

            Me.Text = "นำเข้าข้อมูลโรคเรื้อรัง"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสโรคเรื้อรัง")
            DataGridView1.Columns.Add(2, "รายละเอียด")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' chronic_diag shares its column names (code, desc_r) with icd10 and icd9. The table,
            ' not the columns, tells them apart.
            sql = "SELECT * FROM chronic_diag order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_r")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสโรคเรื้อรัง และรายละเอียด"

        ElseIf TableLookup = "surveil" Then

            Me.Text = "นำเข้าข้อมูลโรคเฝ้าระวังทางระบาดวิทยา"

            ShowHideMenu("hide")

            ' The first column is widened to 300 and the second narrowed to 570 to fit this longer
            ' header, keeping the 870 total.
            DataGridView1.Columns.Add(1, "รหัสโรคเฝ้าระวังทางระบาดวิทยา")
            DataGridView1.Columns.Add(2, "รายละเอียด")

            DataGridView1.Columns(0).Width = 300
            DataGridView1.Columns(1).Width = 570

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            sql = "SELECT * FROM surveil_diag order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                ' The description shown for surveil_diag is name_eng, which is also the second
                ' column that search matches.
                DataGridView1.Rows(recCount).Cells(1).Value = reader("name_eng")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสโรคเฝ้าระวังทางระบาดวิทยา และรายละเอียด"

        ElseIf TableLookup = "dental" Then

            Me.Text = "นำเข้าข้อมูลหัตถการทางทันตกรรม"

            ShowHideMenu("hide")

            DataGridView1.Columns.Add(1, "รหัสหัตถการทางทันตกรรม")
            DataGridView1.Columns.Add(2, "รายละเอียด")

            DataGridView1.Columns(0).Width = 200
            DataGridView1.Columns(1).Width = 670

            DataGridView1.ForeColor = Color.Black

            DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            sql = "SELECT * FROM dental_diag order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                ' dental_diag uses desc_dent for its description. The key column is code, as in
                ' the other diagnosis tables.
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_dent")
                recCount = recCount + 1

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสหัตถการทางทันตกรรม และรายละเอียด"

        End If

        ' The format groups digits with commas and keeps at least one digit: 0 shows "0", 1234
        ' shows "1,234", 1234567 shows "1,234,567". This is the total row count until a search
        ' replaces it with the match count.
        Label1.Text = "จำนวนข้อมูล " & Format(recCount, "###,###,##0") & " รายการ"

    End Sub

    ''' <summary>
    ''' Copies the dialog's chosen path into txtFilename, which is what import reads. The dialog
    ''' result is not checked: on Cancel, FileName keeps its previous value, so the text box gets
    ''' the last chosen path, or an empty string if none was chosen yet.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        OpenFileDialog1.ShowDialog()
        txtFilename.Text = OpenFileDialog1.FileName

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Loads the file in txtFilename into the table of TableLookup: a header line, then one row
        ' a line, fields separated by "|" in the table's column order. A row whose key is already
        ' there replaces it. No file, a missing file or a line with another field count shows the
        ' message and writes nothing; the grid is then filled again by Load.
        Dim tables As New Dictionary(Of String, String) From {{"hospital", "hospital"}, {"drug", "drug24"}, {"errorcode", "error_code"}, {"clinic", "clinic"}, {"icd10", "icd10"}, {"icd9", "icd9"}, {"vaccine", "vaccine"}, {"educate", "education"}, {"nation", "nation"}, {"religion", "religion"}, {"occupation", "occupation"}, {"chronic", "chronic_diag"}, {"surveil", "surveil_diag"}, {"dental", "dental_diag"}}
        ' Stays 0 unless every precondition passes and the table's column count is read. The check
        ' below uses 0 to mean the key, file name or file was unusable.
        Dim fields As Integer = 0
        ' Holds every data line split into fields, all in memory before anything is written. A bad
        ' line therefore stops the whole file, not just part of it.
        Dim rows As New List(Of String())

        ' Checked in order, so File.Exists is never called with an empty name, and an unknown
        ' TableLookup never reaches the dictionary lookup below.
        If tables.ContainsKey(TableLookup) AndAlso txtFilename.Text <> "" AndAlso System.IO.File.Exists(txtFilename.Text) Then
            ' LIMIT 0 returns no rows but still returns the table's column metadata. FieldCount
            ' therefore gives the number of values each file line must carry, with no hard-coded
            ' count per table.
            command = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM " & tables(TableLookup) & " LIMIT 0", conn)
            reader = command.ExecuteReader()
            fields = reader.FieldCount
            reader.Close()
            ' Encoding.Default is the system's ANSI code page, so the file must be saved in that
            ' encoding for Thai text to survive. The first line is dropped as a header even if it
            ' holds data, and blank lines are skipped wherever they appear.
            For Each line In System.IO.File.ReadAllLines(txtFilename.Text, System.Text.Encoding.Default).Skip(1).Where(Function(l) l <> "")
                ' Split keeps empty fields. With a three-column table, "A|B|C" gives 3 fields and
                ' passes, "A|B" gives 2 and fails, and "A|B|C|" gives 4 and fails, because of the
                ' trailing separator.
                rows.Add(Split(line, "|"))
            Next
        End If

        ' A file with only a header passes this check with no rows, writes nothing and still
        ' reloads the grid. A single line with the wrong field count rejects the whole file before
        ' any REPLACE runs.
        If fields = 0 OrElse rows.Exists(Function(r) r.Length <> fields) Then
            MsgBox("กรุณาเลือกข้อมูลให้ถูกต้อง ", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        ' Builds one placeholder per column: for 3 fields, names is {"@p0", "@p1", "@p2"}, and
        ' Join makes "@p0, @p1, @p2".
        Dim names = Enumerable.Range(0, fields).Select(Function(i) "@p" & i).ToArray()
        For Each row In rows
            ' VALUES with no column list fills the table's columns in their defined order, so
            ' field i of a line goes to column i. REPLACE deletes any existing row with the same
            ' primary or unique key and inserts the new one, so re-importing a file overwrites
            ' rather than duplicating.
            command = New MySql.Data.MySqlClient.MySqlCommand("REPLACE INTO " & tables(TableLookup) & " VALUES (" & Join(names, ", ") & ")", conn)
            For i = 0 To fields - 1
                ' Every value is bound as the string read from the file, and MySQL converts it to
                ' the column's type. An empty field is sent as an empty string, not NULL.
                command.Parameters.AddWithValue(names(i), row(i))
            Next
            ' Each line is its own statement. If one fails partway through, the lines before it
            ' are already stored and the rest are not attempted.
            command.ExecuteNonQuery()
        Next

        ' Load adds columns without removing any, so they must be cleared first, or a second set
        ' of headers would appear. In a DataGridView, clearing the columns also removes all rows,
        ' which gives Load the empty grid its row indexing needs.
        DataGridView1.Columns.Clear()
        ' Reruns the whole load path, so the grid and the count label show the table as it is
        ' after the import, ordered by key.
        frmImportLookup_Load(sender, e)

    End Sub

    ''' <summary>
    ''' Opens the search panel and locks the import controls and the grid, so a search is entered
    ''' before anything else runs. btnSearch undoes each of these settings once it finishes.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click

        Panel1.Visible = True
        Label2.Visible = True
        txtSearch.Visible = True
        btnSearch.Visible = True
        btnBrowse.Enabled = False
        btnFind.Enabled = False
        Button1.Enabled = False
        txtFilename.Enabled = False
        DataGridView1.Enabled = False
    End Sub

    ''' <summary>
    ''' Re-queries the current table with the typed text and refills the existing columns that Load
    ''' created. Because it only clears rows, a TableLookup with no Load branch has no columns to
    ''' fill.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Dim recCount As Integer = 0

        ' The progress bar is shown only for the length of this handler and hidden again at the
        ' end.
        ProgressBar1.Visible = True
        DataGridView1.Enabled = True
        ' Rows are cleared but columns are kept, so the row index below again starts at 0.
        DataGridView1.Rows.Clear()

        Label2.Text = "กำลังค้นหาข้อมูล ........"
        ' The search runs on the UI thread, which blocks painting. Refresh repaints the label now,
        ' so the "searching" text is visible while the queries run.
        Label2.Refresh()
        ' Reset first, so a smaller Maximum set by this search never sits below a Value left over
        ' from the last search.
        ProgressBar1.Value = 0

        If TableLookup = "hospital" Then

            ' The total row count of the whole table, aliased as bkk, sets the bar's range. The
            ' bar therefore shows matches found out of all rows, not progress through the matches.
            sql = "SELECT count(*) as bkk FROM hospital"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ' COUNT returns one row, so this loop runs once. With an empty table Maximum
                ' becomes 0, and no rows are read to move Value.
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' One @search parameter is used in both LIKE clauses, so a row matches if either its
            ' key or its name contains the text.
            sql = "SELECT * FROM hospital where hmain like @search or hname like @search order by hmain "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            ' Trimmed text is wrapped in % on both sides: "10" becomes "%10%" and finds any key or
            ' name containing "10". Empty text becomes "%%", which matches every row with non-null
            ' values. A typed % or _ still acts as a LIKE wildcard.
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("hmain")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("hname")
                recCount = recCount + 1
                ' Matches are a subset of the counted rows, so recCount never exceeds Maximum.
                ' Example: 20 matches in a 500-row table leave the bar at 20 of 500.
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            ' The hint is written back because it was replaced by the "searching" text. The panel
            ' hides it at the end anyway, so it only shows the next time btnFind opens the panel.
            Label2.Text = "*** ค้นหาจาก รหัสหน่วยบริการ และชื่อหน่วยบริการ"

        ElseIf TableLookup = "drug" Then

            sql = "SELECT count(*) as bkk FROM drug24"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            sql = "SELECT * FROM drug24 where didstd like @search or drugname like @search order by didstd "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("didstd")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("drugname")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสยา 24 หลัก และชื่อยา"

        ElseIf TableLookup = "errorcode" Then

            sql = "SELECT count(*) as bkk FROM error_code"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' Only err_code is matched here. Searching for words in err_detail finds nothing,
            ' which is what the hint names.
            sql = "SELECT * FROM error_code where err_code like @search order by err_code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("err_code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("err_detail")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก Error code"

        ElseIf TableLookup = "clinic" Then

            sql = "SELECT count(*) as bkk FROM clinic"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            sql = "SELECT * FROM clinic where clinic_id like @search or clinic_detail like @search order by clinic_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("clinic_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("clinic_detail")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสคลินิค และชื่อคลินิค"

        ElseIf TableLookup = "icd10" Then

            sql = "SELECT count(*) as bkk FROM icd10"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' icd10 search matches the code column only. desc_r is shown but not searched.
            sql = "SELECT * FROM icd10 where code like @search order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_r")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัส ICD10"

        ElseIf TableLookup = "icd9" Then

            sql = "SELECT count(*) as bkk FROM icd9"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' Like icd10, only code is matched. validcode is filled into the third column that
            ' Load created for icd9.
            sql = "SELECT * FROM icd9 where code like @search order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_r")
                DataGridView1.Rows(recCount).Cells(2).Value = reader("validcode")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัส ICD9"

        ElseIf TableLookup = "vaccine" Then

            sql = "SELECT count(*) as bkk FROM vaccine"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' The same pattern is tested against the key and both name columns, so text in either
            ' language can match.
            sql = "SELECT * FROM vaccine where vcctype like @search or vccname_th like @search or vccname_en like @search order by vcctype "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("vcctype")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("vccname_th")
                DataGridView1.Rows(recCount).Cells(2).Value = reader("vccname_en")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสวัคซีน และชื่อวัคซีน"

        ElseIf TableLookup = "educate" Then

            sql = "SELECT count(*) as bkk FROM education"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            sql = "SELECT * FROM education where educate_id like @search or educate_name like @search order by educate_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("educate_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("educate_name")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสการศึกษา และรายละเอียด"

        ElseIf TableLookup = "nation" Then

            sql = "SELECT count(*) as bkk FROM nation"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            sql = "SELECT * FROM nation where nation_id like @search or nation_name like @search order by nation_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("nation_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("nation_name")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสสัญชาติ และชื่อสัญชาติ"

        ElseIf TableLookup = "religion" Then

            sql = "SELECT count(*) as bkk FROM religion"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            sql = "SELECT * FROM religion where religion_id like @search or religion_name like @search order by religion_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("religion_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("religion_name")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสศาสนา และชื่อศาสนา"

        ElseIf TableLookup = "occupation" Then

            sql = "SELECT count(*) as bkk FROM occupation"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            sql = "SELECT * FROM occupation where occupa_id like @search or occupa_name like @search order by occupa_id "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("occupa_id")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("occupa_name")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสอาชีพ และรายละเอียด"

        ElseIf TableLookup = "chronic" Then

            sql = "SELECT count(*) as bkk FROM chronic_diag"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' Unlike icd10 and icd9, chronic_diag is searched on both code and desc_r, as its hint
            ' says.
            sql = "SELECT * FROM chronic_diag where code like @search or desc_r like @search order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_r")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสโรคเรื้อรัง และรายละเอียด"

        ElseIf TableLookup = "surveil" Then

            sql = "SELECT count(*) as bkk FROM surveil_diag"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' Matches code or the English name column, the same two columns Load shows for this
            ' table.
            sql = "SELECT * FROM surveil_diag where code like @search or name_eng like @search order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("name_eng")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสโรคเฝ้าระวังทางระบาดวิทยา และรายละเอียด"

        ElseIf TableLookup = "dental" Then

            sql = "SELECT count(*) as bkk FROM dental_diag"

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            reader = command.ExecuteReader()

            Do While reader.Read()
                ProgressBar1.Maximum = reader("bkk")
            Loop
            reader.Close()

            ' Matches code or desc_dent, the two columns shown for dental_diag.
            sql = "SELECT * FROM dental_diag where code like @search or desc_dent like @search order by code "

            command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            command.Parameters.AddWithValue("@search", "%" & Trim(txtSearch.Text) & "%")
            reader = command.ExecuteReader()

            Do While reader.Read()
                DataGridView1.Rows.Add()

                DataGridView1.Rows(recCount).Cells(0).Value = reader("code")
                DataGridView1.Rows(recCount).Cells(1).Value = reader("desc_dent")
                recCount = recCount + 1
                ProgressBar1.Value = recCount

            Loop
            reader.Close()
            Label2.Text = "*** ค้นหาจาก รหัสหัตถการทางทันตกรรม และรายละเอียด"

        End If

        ' Now shows the number of matches rather than the table total. Reloading through import
        ' restores the total.
        Label1.Text = "จำนวนข้อมูล " & Format(recCount, "###,###,##0") & " รายการ"

        ' Reverses every change btnFind made and hides the progress bar, returning the form to its
        ' import-ready state. The grid stays enabled so the results can be read.
        Panel1.Visible = False
        Label2.Visible = False
        txtSearch.Visible = False
        btnSearch.Visible = False
        btnBrowse.Enabled = True
        btnFind.Enabled = True
        Button1.Enabled = True
        txtFilename.Enabled = True
        DataGridView1.Enabled = True
        ProgressBar1.Visible = False

    End Sub
End Class
