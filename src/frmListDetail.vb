''' <summary>
''' Shows, for the file selected in frmListImport's grid, how many of its imported rows in each of
''' 17 all_* tables still have a null id, one grid row per table that has any. The Load handler
''' clears this form's grid and rebuilds three columns. It then runs the same count query against
''' each table in a fixed order, reusing the shared sql, command, reader and conn variables. A
''' running index i ties the rows together, so numbering stays consecutive even when tables are
''' skipped. Each reader must be closed before the next query runs on the same connection.
''' </summary>
Public Class frmListDetail

    Private Sub frmListDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing rows and columns first lets the form be loaded again without stacking old rows
        ' or duplicate columns. Because the grid then starts empty, each newly added row lands at
        ' index i.
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()

        ' With an Integer first argument, the value is converted to the column name ("1", "2",
        ' "3"). The code below never uses these names and addresses the columns by zero-based
        ' index 0 to 2 instead.
        DataGridView1.Columns.Add(1, "ลำดับ")
        DataGridView1.Columns.Add(2, "แฟ้ม")
        DataGridView1.Columns.Add(3, "จำนวนข้อมูลนำเข้า")

        ' Index 0 holds the running number, 1 the table label and 2 the count, matching the
        ' Cells(0..2) writes in every block below.
        DataGridView1.Columns(0).Width = 50
        DataGridView1.Columns(1).Width = 250
        DataGridView1.Columns(2).Width = 325

        DataGridView1.ForeColor = Color.Black

        ' i is the index of the next grid row and is shared by all blocks. It grows only when a
        ' query returns a row, so it also equals the number of table rows shown so far.
        Dim i As Integer = 0

        'anc
        sql = "SELECT count(*) as numr FROM all_anc where filename=@filename and id is null group by filename"
        ' AddWithValue goes onto a brand-new command each time, so earlier @filename parameters
        ' never carry over into this query.
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        ' The filename comes from column 1 of the row currently selected in frmListImport. That
        ' form must therefore have a current row when this form loads, or CurrentRow.Index fails.
        ' Every block below reads the same cell again.
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' Counting only rows whose id is null for one filename, grouped by filename, yields at
        ' most one result row. If the table has no such rows, GROUP BY returns no row at all
        ' rather than a zero, so the loop body is skipped.
        reader = command.ExecuteReader

        While reader.Read
            ' Rows.Add appends an empty row whose index equals i, and the following lines then
            ' fill its three cells.
            DataGridView1.Rows.Add()

            ' The displayed number is one-based. For example, if only ANC and DEATH have matching
            ' rows, they appear as 1 and 2, with no gap for the skipped CHRONIC and CHRONICFU.
            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "ANC"
            ' numr is the alias given to count(*) in the query and is written into the grid as
            ' returned.
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        ' The reader has to be closed here, since MySQL Connector/NET allows only one open reader
        ' per connection and the next ExecuteReader uses the same conn.
        reader.Close()

        'chronic
        sql = "SELECT count(*) as numr FROM all_chronic where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' The same pattern repeats from here on: the command replaces the previous one, the reader
        ' is reopened, and i continues from wherever the earlier tables left it.
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "CHRONIC"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'chronicfu
        sql = "SELECT count(*) as numr FROM all_chronicfu where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' Each block's label is a literal string written into column 1, so the table name in the
        ' SQL and the label must be kept in step by hand when adding or renaming a table.
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "CHRONICFU"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'death
        sql = "SELECT count(*) as numr FROM all_death where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "DEATH"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'diag
        sql = "SELECT count(*) as numr FROM all_diag where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' The order of these blocks is the order of rows on screen, because each block appends
        ' after the rows already added.
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "DIAG"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'drug
        sql = "SELECT count(*) as numr FROM all_drug where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "DRUG"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'epi
        sql = "SELECT count(*) as numr FROM all_epi where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "EPI"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'fp
        sql = "SELECT count(*) as numr FROM all_fp where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "FP"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'labfu
        sql = "SELECT count(*) as numr FROM all_labfu where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' LABFU rows appear only if all_labfu holds unassigned rows for this filename, like every
        ' other table here.
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "LABFU"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'mch
        sql = "SELECT count(*) as numr FROM all_mch where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "MCH"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'ncdscreen
        sql = "SELECT count(*) as numr FROM all_ncdscreen where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "NCDSCREEN"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'nutri
        sql = "SELECT count(*) as numr FROM all_nutri where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "NUTRI"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'person
        sql = "SELECT count(*) as numr FROM all_person where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' Any failure, such as a missing table or a closed connection, throws out of the Load
        ' handler. Rows added by the earlier blocks then stay in the grid, and the reader opened
        ' just before the failing read is not closed.
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "PERSON"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'pp
        sql = "SELECT count(*) as numr FROM all_pp where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "PP"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'proced
        sql = "SELECT count(*) as numr FROM all_proced where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "PROCED"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'service
        sql = "SELECT count(*) as numr FROM all_service where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "SERVICE"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            i = i + 1
        End While
        reader.Close()

        'surveil
        sql = "SELECT count(*) as numr FROM all_surveil where filename=@filename and id is null group by filename"
        command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        command.Parameters.AddWithValue("@filename", frmListImport.DataGridView1.Item(1, frmListImport.DataGridView1.CurrentRow.Index).Value)
        ' SURVEIL is the last query, so its row, if present, is always at the bottom of the grid.
        reader = command.ExecuteReader

        While reader.Read
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(i).Cells(0).Value = i + 1
            DataGridView1.Rows.Item(i).Cells(1).Value = "SURVEIL"
            DataGridView1.Rows.Item(i).Cells(2).Value = reader.Item("numr")

            ' After this block, i equals the number of tables that reported at least one null-id
            ' row for the selected file.
            i = i + 1
        End While
        ' Closing this final reader leaves conn free for whatever code runs next on the shared
        ' connection.
        reader.Close()

    End Sub
End Class
