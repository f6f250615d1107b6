Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds DataGridView4 for one record type of the current upload and fills it from the
    ''' matching tmp table. The error, clean and ID-number radio buttons choose which rows are
    ''' loaded. If rows are loaded, the error details of the current row go to DataGridView3, and
    ''' Label1 shows the row count.
    ''' </summary>
    Function ShowDataGridTable(ByVal mtable As String)
        ' Declared once, outside every branch, so the label text after the final End If can read
        ' the count left by whichever branch ran. A Visual Basic Integer starts at 0, and each
        ' matching branch sets it to 0 again before its read loop, so the count never mixes two
        ' loads.
        Dim i As Integer

        ' Every call starts from an empty grid, so each branch must add all of its own columns
        ' before any rows are added.
        DataGridView4.Rows.Clear()
        ' Columns are removed as well as rows because each record type has its own column count,
        ' for example 17 for PERSON and 10 for DIAG. Columns.Add appends, so any column left from
        ' an earlier load would push every new column, and with it the ID cell, to a higher index
        ' than the one each branch reads back.
        DataGridView4.Columns.Clear()
        ' The comparison upper-cases mtable, so "person" also matches. mtable itself is passed
        ' unchanged to ShowDataGridError.
        If mtable.ToUpper = "PERSON" Then
            ' Columns.Add(name, header) gets an Integer name here, so the columns are named "1",
            ' "2", … while cells are addressed from 0. The column named "17" is Cells(16).
            DataGridView4.Columns.Add(1, "ลำดับ")
            ' Header order mirrors the Cells assignments in the read loop: the header added k-th
            ' sits over Cells(k − 1). So PCUCODE, the second header, receives Cells(1), and CID,
            ' the third, receives Cells(2).
            DataGridView4.Columns.Add(2, "PCUCODE")
            ' Every branch keeps PCUCODE, CID and PID at Cells(1), Cells(2) and Cells(3), so these
            ' three identifying cells stay in the same place whichever record type is shown.
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "HN")
            ' The header reads NAME, but the read loop fills this cell from the FNAME field of
            ' persontmp. Header text and field name are separate strings, so changing one does not
            ' change the other.
            DataGridView4.Columns.Add(6, "NAME")
            DataGridView4.Columns.Add(7, "LNAME")
            DataGridView4.Columns.Add(8, "SEX")
            ' BIRTH is not parsed as a date in this function. It goes through the same quote
            ' removal as every other text cell and is shown in the form the tmp table returns it.
            DataGridView4.Columns.Add(9, "BIRTH")
            DataGridView4.Columns.Add(10, "MSTATUS")
            DataGridView4.Columns.Add(11, "OCCUPA")
            DataGridView4.Columns.Add(12, "NATION")
            DataGridView4.Columns.Add(13, "RELIGION")
            DataGridView4.Columns.Add(14, "EDUCATE")
            DataGridView4.Columns.Add(15, "DISCHAR")
            DataGridView4.Columns.Add(16, "TYPEAREA")
            ' This header sits over the ID cell (index 16), which is the value handed to
            ' ShowDataGridError below.
            DataGridView4.Columns.Add(17, "INDEX")
            ' Sets the text colour of the whole grid, not of single cells. Every matching branch
            ' sets it right after its columns, so each listing starts black whichever record type
            ' was shown before.
            DataGridView4.ForeColor = Color.Black
            ' i is both the index of the next grid row and the running count that Label1 shows at
            ' the end.
            i = 0
            ' The filter buttons are tested in a fixed order: rbnFalse, then rbnTrue, then rbnCID.
            ' The first checked one in that order decides the query, and the Else branch, which
            ' lists every row, runs only when none of the three is checked.
            If rbnFalse.Checked = True Then
                ' This is the with-errors list. Grouping the error ids gives one id per row, so
                ' the inner join returns each row once even when it has several errors. A row
                ' whose only error is 'CID CHECK' does not count here.
                sql = "select a.* from persontmp a inner join (select id from error_person where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename"
            ElseIf rbnTrue.Checked = True Then
                ' This is the clean list: rows with no error other than 'CID CHECK'. A row whose
                ' only error is 'CID CHECK' appears both here and in the ID-number list.
                sql = "select * from persontmp where persontmp.id not in(select error_person.id from error_person where error_person.filename = @filename and error_person.err_code not like 'CID CHECK' group by error_person.id) and persontmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                ' Rows with at least one 'CID CHECK' error, each returned once because the error
                ' ids are grouped.
                sql = "select a.* from persontmp a inner join (select id from error_person where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                ' When no filter button is checked, every row of this upload is listed.
                sql = "SELECT * FROM persontmp where filename = @filename "
            End If
            ' The command runs on conn, which this function never opens or closes, so conn must
            ' already be open when a listing is requested. Command, Reader and sql are not
            ' declared here, so each load overwrites the values they held after the previous call.
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            ' The tmp and error tables are keyed by the zip file name, for example File_check
            ' "abc" gives "abc.zip". Every @filename in the query binds this one value.
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            ' A timeout of 0 lets the query run without limit, so a large upload is never cut off
            ' by a timeout.
            Command.CommandTimeout = 0
            ' ExecuteReader sends the query and returns a forward-only reader. The loop below
            ' pulls rows one at a time, so the grid grows as rows are read instead of being filled
            ' from a table built first.
            Reader = Command.ExecuteReader
            ' The wait cursor stays on through the row loop and the error lookup, and it is reset
            ' only at the end of the branch.
            Cursor = Cursors.WaitCursor
            ' Read moves to the next row and returns False after the last one. For an empty result
            ' it returns False at once, the body never runs, i stays 0, and control reaches the
            ' empty-grid path after the loop.
            Do While Reader.Read
                ' Rows.Add puts the new row at index i because exactly i rows exist before it.
                ' Cells(…) of row i therefore addresses the row just added.
                DataGridView4.Rows.Add()
                ' Cell 0 holds a display number, i + 1, so the third row read shows 3. It is the
                ' position in this result, not a stored value, so the same record can show a
                ' different number under another filter.
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                ' Reader(...) returns Object, so Replace is bound at run time. A NULL column
                ' arrives as DBNull and raises an exception that ends the load with the reader
                ' still open. Quotes are removed only from the displayed text.
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                ' CID goes through the same quote removal as the other text cells, so the shown
                ' value differs from the stored one whenever the stored CID contains an
                ' apostrophe.
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("HN").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("FNAME").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("LNAME").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("SEX").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("BIRTH").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("MSTATUS").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("OCCUPA").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("NATION").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("RELIGION").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("EDUCATE").Replace("'", "")
                DataGridView4.Rows(i).Cells(14).Value() = Reader("DISCHAR").Replace("'", "")
                DataGridView4.Rows(i).Cells(15).Value() = Reader("TYPEAREA").Replace("'", "")
                ' ID is stored without Replace so that the value passed to ShowDataGridError is
                ' the raw key.
                DataGridView4.Rows(i).Cells(16).Value() = Reader("ID")
                ' Incrementing only after every cell is filled keeps i equal to the number of rows
                ' added. After 250 rows i is 250, which is both the index the next row would take
                ' and the count the label prints as "250".
                i = i + 1
            Loop
            ' Connector/NET allows only one open reader per connection, so the reader on the
            ' shared conn is closed before ShowDataGridError runs.
            Reader.Close()
            ' With no rows there is no current row to look up. The error grid is emptied so that
            ' details from an earlier load do not stay on screen.
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' The column index must point at the ID cell, which is the last column added in
                ' this branch.
                ShowDataGridError(mtable, DataGridView4.Item(16, DataGridView4.CurrentRow.Index).Value)
            End If
            ' Resets the cursor only on normal completion. An exception above leaves the wait
            ' cursor set.
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "OP   " Then

            ' OP uses sixteen columns: the numbering column, fourteen data columns from PCUCODE to
            ' COST, and ID. That puts ID at cell index 15, one lower than in the PERSON layout.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "PRICE")
            DataGridView4.Columns.Add(8, "PAY")
            DataGridView4.Columns.Add(9, "REFERIN")
            DataGridView4.Columns.Add(10, "REFINHOS")
            DataGridView4.Columns.Add(11, "REFEROUT")
            DataGridView4.Columns.Add(12, "REFOUHOS")
            DataGridView4.Columns.Add(13, "CLINIC")
            DataGridView4.Columns.Add(14, "SERVICE_TYPE")
            ' COST is the last data column. The read loop fills it at Cells(14), right before the
            ' ID cell.
            DataGridView4.Columns.Add(15, "COST")
            ' ID is the last column at cell index 15, the index used with ShowDataGridError in
            ' this branch.
            DataGridView4.Columns.Add(16, "ID")
            DataGridView4.ForeColor = Color.Black
            ' Reset before the read loop, so the first added row goes to index 0 and its number
            ' cell starts at 1.
            i = 0
            If rbnFalse.Checked = True Then
                ' Service rows use servicetmp with errors from error_service. The filter rules are
                ' the same as for PERSON.
                sql = "select a.* from servicetmp a inner join (select id from error_service where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename"
            ElseIf rbnTrue.Checked = True Then
                ' Worked case: a service row whose error entries are 'CID CHECK' and one other
                ' code is left out here, because the other code puts its id into the subquery.
                ' With 'CID CHECK' as its only error, the same row is listed here.
                sql = "select * from servicetmp where servicetmp.id not in(select error_service.id from error_service where error_service.filename = @filename and error_service.err_code not like 'CID CHECK' group by error_service.id) and servicetmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                ' A service row with several 'CID CHECK' entries is still returned once, because
                ' the subquery groups by id before the inner join. A row with no 'CID CHECK' entry
                ' is never returned by this query.
                sql = "select a.* from servicetmp a inner join (select id from error_service where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                ' Lists every servicetmp row of the upload, including the referral rows that the
                ' REFER branch narrows its own listing to.
                sql = "SELECT * FROM servicetmp  where filename = @filename"
            End If
            ' A new command object replaces the previous one on each load. AddWithValue below
            ' therefore starts from this command's empty parameter list, and no parameter from an
            ' earlier listing carries over.
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            ' The upload name travels as a parameter value, not as part of the SQL text, so
            ' characters in File_check such as quotes do not change the query text itself.
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                ' Rows.Add with no arguments adds one empty row with a cell for each of the
                ' sixteen columns, so Cells(0) to Cells(15) exist before they are assigned below.
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                ' Here PCUCODE comes from servicetmp, the only table that the OP queries select
                ' from.
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                ' Replace is bound at run time on the returned Object, so this line relies on
                ' PRICE being read as a string. The cell then holds a String, not a number, like
                ' every cell filled this way.
                DataGridView4.Rows(i).Cells(6).Value() = Reader("PRICE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("PAY").Replace("'", "")
                ' The REFERIN and REFEROUT cells show the same fields that the REFER branch
                ' compares with the string '1' to decide which service rows count as referrals.
                DataGridView4.Rows(i).Cells(8).Value() = Reader("REFERIN").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("REFINHOS").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("REFEROUT").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("REFOUHOS").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("CLINIC").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("SERVICE_TYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(14).Value() = Reader("COST").Replace("'", "")
                ' ID goes into the cell at index 15, the last one, which is the index read back
                ' after the loop.
                DataGridView4.Rows(i).Cells(15).Value() = Reader("ID")
                i = i + 1
            Loop
            ' Closing here, before the count check, frees the connection on both the empty and the
            ' non-empty path.
            Reader.Close()
            If i = 0 Then
                ' Only the rows of DataGridView3 are removed. Its columns stay, so the error grid
                ' keeps the layout it had before.
                DataGridView3.Rows.Clear()
            Else
                ' The ID is taken from whichever row the grid reports as current after the fill.
                ' Column index 15 is used because the OP layout puts ID sixteenth.
                ShowDataGridError(mtable, DataGridView4.Item(15, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "REFER" Then

            ' REFER repeats the OP column layout because it reads the same servicetmp table. The
            ' two listings differ only in which rows their queries keep and which error codes
            ' count.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "PRICE")
            DataGridView4.Columns.Add(8, "PAY")
            DataGridView4.Columns.Add(9, "REFERIN")
            DataGridView4.Columns.Add(10, "REFINHOS")
            DataGridView4.Columns.Add(11, "REFEROUT")
            DataGridView4.Columns.Add(12, "REFOUHOS")
            DataGridView4.Columns.Add(13, "CLINIC")
            DataGridView4.Columns.Add(14, "SERVICE_TYPE")
            DataGridView4.Columns.Add(15, "COST")
            DataGridView4.Columns.Add(16, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Error codes starting with SE, OP or DX, and 'CID CHECK', are left out. Only the
                ' remaining codes make a service row count as having errors in this list.
                sql = "select a.* from servicetmp a inner join (select id from error_service where filename = @filename and err_code not like 'CID CHECK' and err_code not like 'SE%' and err_code not like 'OP%' and err_code not like 'DX%' group by id) b on a.id = b.id  where a.filename = @filename and (a.referin='1' or a.referout='1')"
            ElseIf rbnTrue.Checked = True Then
                ' A clean row must also have referin or referout equal to the string '1'. The same
                ' code prefixes as in the error list are ignored.
                sql = "select * from servicetmp where servicetmp.id not in(select error_service.id from error_service where error_service.filename = @filename and error_service.err_code not like 'CID CHECK' and error_service.err_code not like 'SE%' and error_service.err_code not like 'OP%' and error_service.err_code not like 'DX%' group by error_service.id) and (servicetmp.referin='1' or servicetmp.referout='1')  and servicetmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                ' ID-number errors, limited to service rows marked with referin or referout '1'.
                sql = "select a.* from servicetmp a inner join (select id from error_service where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id  where a.filename = @filename and (a.referin='1' or a.referout='1') "
            Else
                ' All referral rows of this upload: referin or referout equal to '1'.
                sql = "SELECT * FROM servicetmp  where filename = @filename and (referin='1' or referout='1') "
            End If
            ' Worked case for the clean list: a referral row whose only error code starts with SE
            ' is listed here as clean, although the OP clean list leaves it out. The SE prefix is
            ' ignored only in this branch's subqueries.
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("PRICE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("PAY").Replace("'", "")
                ' Every row in this listing has REFERIN or REFEROUT equal to '1', since each of
                ' this branch's four queries requires it. At least one of this cell and the
                ' REFEROUT cell therefore shows 1.
                DataGridView4.Rows(i).Cells(8).Value() = Reader("REFERIN").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("REFINHOS").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("REFEROUT").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("REFOUHOS").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("CLINIC").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("SERVICE_TYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(14).Value() = Reader("COST").Replace("'", "")
                DataGridView4.Rows(i).Cells(15).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            ' REFER can be empty even when OP shows many rows, for an upload that has no service
            ' row whose referin or referout is '1'. That case takes this path and empties the
            ' error grid.
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' ID sits at cell index 15, as in the OP layout that this branch repeats.
                ShowDataGridError(mtable, DataGridView4.Item(15, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "DIAG" Then

            ' The first six headers, from the numbering column through DATE_SERV, repeat the visit
            ' layout of OP. DIAGTYPE, DIAGCODE and CLINIC follow at Cells(6) to Cells(8).
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "DIAGTYPE")
            DataGridView4.Columns.Add(8, "DIAGCODE")
            DataGridView4.Columns.Add(9, "CLINIC")
            DataGridView4.Columns.Add(10, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Diagnosis rows use diagtmp and error_diag. The filter rules are the same as for
                ' PERSON.
                sql = "select a.* from diagtmp a inner join (select id from error_diag where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id  where a.filename = @filename"
            ElseIf rbnTrue.Checked = True Then
                ' A diagnosis row is clean here when error_diag holds no entry for its id in this
                ' upload except 'CID CHECK'. A row with no error_diag entries at all is also
                ' clean, because NOT IN over an empty set is true.
                sql = "select * from diagtmp where diagtmp.id not in(select error_diag.id from error_diag where error_diag.filename = @filename and error_diag.err_code not like 'CID CHECK' group by error_diag.id) and diagtmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                ' Differs from the error list only in LIKE against NOT LIKE. Together the two
                ' lists cover every diagnosis row that has any error_diag entry, and a row with
                ' both kinds of entry appears in each.
                sql = "select a.* from diagtmp a inner join (select id from error_diag where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id  where a.filename = @filename"
            Else
                ' The unfiltered list holds both the clean and the error rows of diagtmp. Each row
                ' appears once because no join is involved.
                sql = "SELECT * FROM diagtmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("DIAGTYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("DIAGCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("CLINIC").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' ID is the last of the ten columns, at cell index 9.
                ShowDataGridError(mtable, DataGridView4.Item(9, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "DRUG" Then

            ' DRUG has twelve columns, with ID twelfth at cell index 11, the index read after the
            ' loop.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "AMOUNT")
            DataGridView4.Columns.Add(8, "DRUGPRIC")
            DataGridView4.Columns.Add(9, "DRUGCOST")
            DataGridView4.Columns.Add(10, "DIDSTD")
            DataGridView4.Columns.Add(11, "CLINIC")
            DataGridView4.Columns.Add(12, "ID")
            ' Columns(9) is the DIDSTD column, named "10", which is widened to 200 pixels.
            DataGridView4.Columns(9).Width = 200
            ' Only DRUG sets a column width. Because Columns.Clear runs at the start of each call,
            ' the wider column does not carry over to the next record type.
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Drug rows are listed only when a servicetmp row of the same upload matches on
                ' pcucode, pid, seq, date_serv and clinic. A drug row that matches several service
                ' rows is listed once, by DISTINCT. Error ids are checked against drugtmp's id
                ' (b.id).
                sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id in (SELECT id FROM error_drug where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                ' The clean list uses NOT IN on the grouped error ids, joined to servicetmp in the
                ' same way as the error list.
                sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id not in (SELECT id FROM error_drug where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            ElseIf rbnCID.Checked = True Then
                ' A drug row appears here only when it has a 'CID CHECK' entry in error_drug and
                ' also matches a service row of the same upload on all five join columns. SQL
                ' equality is never true for NULL, so a NULL in any of those columns keeps the row
                ' out of every drug list.
                sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic  where b.id in (SELECT id FROM error_drug where filename = @filename and err_code like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            Else
                ' Without a filter, all drug rows that have a matching service row in this upload
                ' are listed.
                sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where a.filename = @filename and b.filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                ' Because the query selects b.*, PCUCODE and the other fields here come from
                ' drugtmp, not from the matched servicetmp row, even though the two rows agree on
                ' the join columns.
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                ' AMOUNT, DRUGPRIC and DRUGCOST pass through the same run-time Replace as the text
                ' fields, so these cells hold strings. Sorting them in the grid orders them as
                ' text, where "10" comes before "9".
                DataGridView4.Rows(i).Cells(6).Value() = Reader("AMOUNT").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("DRUGPRIC").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("DRUGCOST").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("DIDSTD").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("CLINIC").Replace("'", "")
                ' Because the query selects b.*, ID here is drugtmp's id, which is the key
                ' ShowDataGridError receives.
                DataGridView4.Rows(i).Cells(11).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                ' With the join, an empty drug list can also mean that no service row matches, not
                ' only that no drug row fits the filter. The error grid is emptied in both cases.
                DataGridView3.Rows.Clear()
            Else
                ShowDataGridError(mtable, DataGridView4.Item(11, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow

        ElseIf mtable.ToUpper = "PROCED" Then
            ' PROCED has nine columns: PROCED and CLINIC sit at Cells(6) and Cells(7), and ID at
            ' index 8, the value handed on after the loop.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "PROCED")
            DataGridView4.Columns.Add(8, "CLINIC")
            DataGridView4.Columns.Add(9, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Procedure rows follow the drug rule. They must match a servicetmp row on the
                ' same five columns, and b.id is procedtmp's id.
                sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id in (SELECT id FROM error_proced where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                ' A procedure row counted as clean still has to match a service row. A clean
                ' procedure row with no matching visit in servicetmp is absent from all four
                ' procedure lists.
                sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id not in (SELECT id FROM error_proced where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            ElseIf rbnCID.Checked = True Then
                ' Uses the same join as the error list. DISTINCT removes the duplicates that arise
                ' when one procedure row matches two servicetmp rows with identical pcucode, pid,
                ' seq, date_serv and clinic.
                sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic  where b.id in (SELECT id FROM error_proced where filename = @filename and err_code like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            Else
                ' Unlike the single-table branches, this unfiltered list can be shorter than
                ' procedtmp's row count for the upload, because the inner join drops procedure
                ' rows that have no matching service row.
                sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where a.filename = @filename and b.filename = @filename "
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("PROCED").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("CLINIC").Replace("'", "")
                ' ID comes from procedtmp because the query selects b.* only.
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ShowDataGridError(mtable, DataGridView4.Item(8, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow

        ElseIf mtable.ToUpper = "FP" Then

            ' FP has nine columns, with FPTYPE and FPPLACE at Cells(6) and Cells(7) and ID at
            ' index 8, the same positions that EPI, PROCED and LABFU use for their last three
            ' cells.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "FPTYPE")
            DataGridView4.Columns.Add(8, "FPPLACE")
            DataGridView4.Columns.Add(9, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Family-planning rows use fptmp and error_fp. The filter rules are the same as
                ' for PERSON.
                sql = "select a.* from fptmp a inner join (select id from error_fp where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                ' Worked case: if error_fp holds three entries for id 5, two 'CID CHECK' and one
                ' other code, id 5 enters the grouped subquery once and row 5 is left out here. It
                ' still appears in both the error list and the ID-number list.
                sql = "select * from fptmp where fptmp.id not in(select error_fp.id from error_fp where error_fp.filename = @filename and error_fp.err_code not like 'CID CHECK' group by error_fp.id) and fptmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from fptmp a inner join (select id from error_fp where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM fptmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("FPTYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("FPPLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ShowDataGridError(mtable, DataGridView4.Item(8, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "EPI" Then
            ' EPI mirrors the FP layout cell for cell, with VCCTYPE and VCCPLACE in place of
            ' FPTYPE and FPPLACE, so its ID is read from index 8 as well.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "VCCTYPE")
            DataGridView4.Columns.Add(8, "VCCPLACE")
            DataGridView4.Columns.Add(9, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Vaccination rows use epitmp and error_epi. The filter rules are the same as for
                ' PERSON.
                sql = "select a.* from epitmp a inner join (select id from error_epi where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                ' The clean and error lists of epitmp never share a row: the clean list keeps ids
                ' outside the grouped subquery, and the error list joins to exactly those ids.
                sql = "select * from epitmp where epitmp.id not in(select error_epi.id from error_epi where error_epi.filename = @filename and error_epi.err_code not like 'CID CHECK' group by error_epi.id) and epitmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from epitmp a inner join (select id from error_epi where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM epitmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("VCCTYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("VCCPLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ShowDataGridError(mtable, DataGridView4.Item(8, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "ANC" Then

            ' ANC adds four data columns after DATE_SERV: APLACE, ANCNO, GA and ANCRES, at
            ' Cells(6) to Cells(9).
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "APLACE")
            DataGridView4.Columns.Add(8, "ANCNO")
            DataGridView4.Columns.Add(9, "GA")
            DataGridView4.Columns.Add(10, "ANCRES")
            DataGridView4.Columns.Add(11, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' ANC rows use anctmp and error_anc. The filter rules are the same as for PERSON.
                sql = "select a.* from anctmp a inner join (select id from error_anc where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                ' Grouping inside NOT IN does not change which ids are excluded. An id listed
                ' twice in error_anc is excluded exactly as one listed once.
                sql = "select * from anctmp where anctmp.id not in(select error_anc.id from error_anc where error_anc.filename = @filename and error_anc.err_code not like 'CID CHECK' group by error_anc.id) and anctmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from anctmp a inner join (select id from error_anc where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM anctmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("APLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("ANCNO").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("GA").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("ANCRES").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' ID is the last of the eleven columns, at cell index 10.
                ShowDataGridError(mtable, DataGridView4.Item(10, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "MCH" Then

            ' MCH rows carry no SEQ or DATE_SERV. After PID the layout goes straight to GRAVIDA,
            ' so Cells(4) holds GRAVIDA here, where the visit-based branches put SEQ.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "GRAVIDA")
            DataGridView4.Columns.Add(6, "LMP")
            DataGridView4.Columns.Add(7, "EDC")
            DataGridView4.Columns.Add(8, "VDRL_RS")
            DataGridView4.Columns.Add(9, "HB_RS")
            DataGridView4.Columns.Add(10, "THALASS")
            DataGridView4.Columns.Add(11, "DENTAL")
            DataGridView4.Columns.Add(12, "TCARIES")
            DataGridView4.Columns.Add(13, "TARTAR")
            DataGridView4.Columns.Add(14, "GUMINF")
            DataGridView4.Columns.Add(15, "BDATE")
            DataGridView4.Columns.Add(16, "BPLACE")
            DataGridView4.Columns.Add(17, "BTYPE")
            DataGridView4.Columns.Add(18, "BDOCTOR")
            DataGridView4.Columns.Add(19, "LBORN")
            DataGridView4.Columns.Add(20, "SBORN")
            DataGridView4.Columns.Add(21, "PPCARE1")
            DataGridView4.Columns.Add(22, "PPCARE2")
            DataGridView4.Columns.Add(23, "PPCARE3")
            DataGridView4.Columns.Add(24, "PPRES")
            DataGridView4.Columns.Add(25, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' MCH rows use mchtmp and error_mch. The filter rules are the same as for PERSON.
                sql = "select a.* from mchtmp a inner join (select id from error_mch where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from mchtmp where mchtmp.id not in(select error_mch.id from error_mch where error_mch.filename = @filename and error_mch.err_code not like 'CID CHECK' group by error_mch.id) and mchtmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                ' This list and the error list can share rows: an mchtmp row with both a 'CID
                ' CHECK' entry and another code appears in each. The three filtered counts
                ' therefore need not add up to the unfiltered count.
                sql = "select a.* from mchtmp a inner join (select id from error_mch where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM mchtmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("GRAVIDA").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("LMP").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("EDC").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("VDRL_RS").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("HB_RS").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("THALASS").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("DENTAL").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("TCARIES").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("TARTAR").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("GUMINF").Replace("'", "")
                DataGridView4.Rows(i).Cells(14).Value() = Reader("BDATE").Replace("'", "")
                DataGridView4.Rows(i).Cells(15).Value() = Reader("BPLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(16).Value() = Reader("BTYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(17).Value() = Reader("BDOCTOR").Replace("'", "")
                DataGridView4.Rows(i).Cells(18).Value() = Reader("LBORN").Replace("'", "")
                DataGridView4.Rows(i).Cells(19).Value() = Reader("SBORN").Replace("'", "")
                DataGridView4.Rows(i).Cells(20).Value() = Reader("PPCARE1").Replace("'", "")
                DataGridView4.Rows(i).Cells(21).Value() = Reader("PPCARE2").Replace("'", "")
                DataGridView4.Rows(i).Cells(22).Value() = Reader("PPCARE3").Replace("'", "")
                DataGridView4.Rows(i).Cells(23).Value() = Reader("PPRES").Replace("'", "")
                ' Cells(24) is the last cell of the twenty-five-column row. The twenty-three data
                ' cells before it run from PCUCODE at Cells(1) to PPRES at Cells(23).
                DataGridView4.Rows(i).Cells(24).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' ID is the last of the twenty-five columns, at cell index 24. The index must
                ' change if a column is added before it.
                ShowDataGridError(mtable, DataGridView4.Item(24, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "PP" Then
            ' Like MCH, PP has GRAVIDA at Cells(4), but its birth fields BDATE to BDOCTOR follow
            ' at Cells(5) to Cells(8) rather than at Cells(14) to Cells(17). The newborn fields
            ' from BWEIGHT to BCRES come next, before ID.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "GRAVIDA")
            DataGridView4.Columns.Add(6, "BDATE")
            DataGridView4.Columns.Add(7, "BPLACE")
            DataGridView4.Columns.Add(8, "BTYPE")
            DataGridView4.Columns.Add(9, "BDOCTOR")
            DataGridView4.Columns.Add(10, "BWEIGHT")
            DataGridView4.Columns.Add(11, "ASPHYXIA")
            DataGridView4.Columns.Add(12, "VITK")
            DataGridView4.Columns.Add(13, "BCARE1")
            DataGridView4.Columns.Add(14, "BCARE2")
            DataGridView4.Columns.Add(15, "BCARE3")
            DataGridView4.Columns.Add(16, "BCRES")
            DataGridView4.Columns.Add(17, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' PP rows use pptmp and error_pp. The filter rules are the same as for PERSON.
                sql = "select a.* from pptmp a inner join (select id from error_pp where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from pptmp where pptmp.id not in(select error_pp.id from error_pp where error_pp.filename = @filename and error_pp.err_code not like 'CID CHECK' group by error_pp.id) and pptmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from pptmp a inner join (select id from error_pp where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM pptmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("GRAVIDA").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("BDATE").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("BPLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("BTYPE").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("BDOCTOR").Replace("'", "")
                ' BWEIGHT is kept as text after quote removal. No unit conversion or rounding
                ' happens on the way to the grid.
                DataGridView4.Rows(i).Cells(9).Value() = Reader("BWEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("ASPHYXIA").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("VITK").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("BCARE1").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("BCARE2").Replace("'", "")
                DataGridView4.Rows(i).Cells(14).Value() = Reader("BCARE3").Replace("'", "")
                DataGridView4.Rows(i).Cells(15).Value() = Reader("BCRES").Replace("'", "")
                DataGridView4.Rows(i).Cells(16).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' ID is the last of the seventeen columns, at cell index 16.
                ShowDataGridError(mtable, DataGridView4.Item(16, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "CHRONIC" Then

            ' CHRONIC has eight columns, the fewest of any branch here: numbering, PCUCODE, CID,
            ' PID, DATEDX, CHRONIC, TYPEDIS, and ID at index 7.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "DATEDX")
            DataGridView4.Columns.Add(6, "CHRONIC")
            DataGridView4.Columns.Add(7, "TYPEDIS")
            DataGridView4.Columns.Add(8, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Chronic rows use chronictmp and error_chronic. The filter rules are the same as
                ' for PERSON.
                sql = "select a.* from chronictmp a inner join (select id from error_chronic where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from chronictmp where chronictmp.id not in(select error_chronic.id from error_chronic where error_chronic.filename = @filename and error_chronic.err_code not like 'CID CHECK' group by error_chronic.id) and chronictmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from chronictmp a inner join (select id from error_chronic where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM chronictmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                ' This record type has no SEQ. Its date field DATEDX takes Cells(4), the position
                ' that SEQ holds in the visit-based layouts.
                DataGridView4.Rows(i).Cells(4).Value() = Reader("DATEDX").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("CHRONIC").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("TYPEDIS").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' Index 7 is ID in the eight-column CHRONIC layout. TYPEDIS sits just before it,
                ' at index 6.
                ShowDataGridError(mtable, DataGridView4.Item(7, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "SURVEIL" Then

            ' SURVEIL has fourteen columns. DIAGCODE and CODE506 come before the four illness
            ' fields ILLDATE, ILLTAMB, ILLAMPU and ILLCHAN, and PTSTAT is the last data cell
            ' before ID at index 13.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "DIAGCODE")
            DataGridView4.Columns.Add(8, "CODE506")
            DataGridView4.Columns.Add(9, "ILLDATE")
            DataGridView4.Columns.Add(10, "ILLTAMB")
            DataGridView4.Columns.Add(11, "ILLAMPU")
            DataGridView4.Columns.Add(12, "ILLCHAN")
            DataGridView4.Columns.Add(13, "PTSTAT")
            DataGridView4.Columns.Add(14, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Surveillance rows use surveiltmp and error_surveil. The filter rules are the
                ' same as for PERSON.
                sql = "select a.* from surveiltmp a inner join (select id from error_surveil where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from surveiltmp where surveiltmp.id not in(select error_surveil.id from error_surveil where error_surveil.filename = @filename and error_surveil.err_code not like 'CID CHECK' group by error_surveil.id) and surveiltmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from surveiltmp a inner join (select id from error_surveil where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM surveiltmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("DIAGCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("CODE506").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ILLDATE").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("ILLTAMB").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("ILLAMPU").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("ILLCHAN").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("PTSTAT").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' Index 13 is ID in the fourteen-column SURVEIL layout. PTSTAT sits just before
                ' it, at index 12.
                ShowDataGridError(mtable, DataGridView4.Item(13, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "NUTRI" Then

            ' NUTRI has ten columns, with AGEMONTH, WEIGHT and HEIGHT at Cells(6) to Cells(8).
            ' That gives the same column count and the same ID index, 9, as DIAG.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "AGEMONTH")
            DataGridView4.Columns.Add(8, "WEIGHT")
            DataGridView4.Columns.Add(9, "HEIGHT")
            DataGridView4.Columns.Add(10, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Nutrition rows use nutritmp and error_nutri. The filter rules are the same as
                ' for PERSON.
                sql = "select a.* from nutritmp a inner join (select id from error_nutri where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from nutritmp where nutritmp.id not in(select error_nutri.id from error_nutri where error_nutri.filename = @filename and error_nutri.err_code not like 'CID CHECK' group by error_nutri.id) and nutritmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from nutritmp a inner join (select id from error_nutri where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM nutritmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("AGEMONTH").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("WEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("HEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' Index 9 matches the ten-column NUTRI layout. HEIGHT, at index 8, is the cell
                ' just before the key.
                ShowDataGridError(mtable, DataGridView4.Item(9, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "DEATH" Then

            ' DEATH has nine columns and no SEQ or DATE_SERV. DDEATH, CDEATH_A, CDEATH and PDEATH
            ' take Cells(4) to Cells(7), so ID is at index 8.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "DDEATH")
            DataGridView4.Columns.Add(6, "CDEATH_A")
            DataGridView4.Columns.Add(7, "CDEATH")
            DataGridView4.Columns.Add(8, "PDEATH")
            DataGridView4.Columns.Add(9, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Death rows use deathtmp and error_death. The filter rules are the same as for
                ' PERSON.
                sql = "select a.* from deathtmp a inner join (select id from error_death where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from deathtmp where deathtmp.id not in(select error_death.id from error_death where error_death.filename = @filename and error_death.err_code not like 'CID CHECK' group by error_death.id) and deathtmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from deathtmp a inner join (select id from error_death where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM deathtmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("DDEATH").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("CDEATH_A").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("CDEATH").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("PDEATH").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' Index 8 is ID in the DEATH layout, the same index FP, EPI, PROCED and LABFU use,
                ' although the cells before it hold different fields.
                ShowDataGridError(mtable, DataGridView4.Item(8, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "NCDSCREEN" Then
            ' NCDSCREEN has twenty columns, the second-largest layout after MCH. Its date column
            ' is DATE_EXAM at Cells(5), and the two blood-pressure pairs take Cells(14) to
            ' Cells(17).
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_EXAM")
            DataGridView4.Columns.Add(7, "SERVPLACE")
            DataGridView4.Columns.Add(8, "SMOKE")
            DataGridView4.Columns.Add(9, "ALCOHOL")
            DataGridView4.Columns.Add(10, "DMFAMILY")
            DataGridView4.Columns.Add(11, "HTFAMILY")
            DataGridView4.Columns.Add(12, "WEIGHT")
            DataGridView4.Columns.Add(13, "HEIGHT")
            DataGridView4.Columns.Add(14, "WAIST_CM")
            DataGridView4.Columns.Add(15, "BPH_1")
            DataGridView4.Columns.Add(16, "BPL_1")
            DataGridView4.Columns.Add(17, "BPH_2")
            DataGridView4.Columns.Add(18, "BPL_2")
            DataGridView4.Columns.Add(19, "SCRPLACE")
            DataGridView4.Columns.Add(20, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' NCD screening rows use ncdscreentmp and error_ncdscreen. The filter rules are
                ' the same as for PERSON.
                sql = "select a.* from ncdscreentmp a inner join (select id from error_ncdscreen where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from ncdscreentmp where ncdscreentmp.id not in(select error_ncdscreen.id from error_ncdscreen where error_ncdscreen.filename = @filename and error_ncdscreen.err_code not like 'CID CHECK' group by error_ncdscreen.id) and ncdscreentmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from ncdscreentmp a inner join (select id from error_ncdscreen where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM ncdscreentmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                ' This table stores its date as DATE_EXAM, not DATE_SERV, and the header above
                ' matches that name.
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_EXAM").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("SERVPLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("SMOKE").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ALCOHOL").Replace("'", "")
                DataGridView4.Rows(i).Cells(9).Value() = Reader("DMFAMILY").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("HTFAMILY").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("WEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("HEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("WAIST_CM").Replace("'", "")
                DataGridView4.Rows(i).Cells(14).Value() = Reader("BPH_1").Replace("'", "")
                DataGridView4.Rows(i).Cells(15).Value() = Reader("BPL_1").Replace("'", "")
                DataGridView4.Rows(i).Cells(16).Value() = Reader("BPH_2").Replace("'", "")
                DataGridView4.Rows(i).Cells(17).Value() = Reader("BPL_2").Replace("'", "")
                DataGridView4.Rows(i).Cells(18).Value() = Reader("SCRPLACE").Replace("'", "")
                DataGridView4.Rows(i).Cells(19).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' ID is the last of the twenty columns, at cell index 19.
                ShowDataGridError(mtable, DataGridView4.Item(19, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "CHRONICFU" Then
            ' CHRONICFU shows WEIGHT, HEIGHT and WAIST_CM like NCDSCREEN, but here they sit at
            ' Cells(6) to Cells(8) rather than at Cells(11) to Cells(13).
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "WEIGHT")
            DataGridView4.Columns.Add(8, "HEIGHT")
            DataGridView4.Columns.Add(9, "WAIST_CM")
            DataGridView4.Columns.Add(10, "SBP")
            DataGridView4.Columns.Add(11, "DBP")
            DataGridView4.Columns.Add(12, "FOOT")
            DataGridView4.Columns.Add(13, "RETINA")
            DataGridView4.Columns.Add(14, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Chronic follow-up rows use chronicfutmp and error_chronicfu. The filter rules
                ' are the same as for PERSON.
                sql = "select a.* from chronicfutmp a inner join (select id from error_chronicfu where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                sql = "select * from chronicfutmp where chronicfutmp.id not in(select error_chronicfu.id from error_chronicfu where error_chronicfu.filename = @filename and error_chronicfu.err_code not like 'CID CHECK' group by error_chronicfu.id) and chronicfutmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from chronicfutmp a inner join (select id from error_chronicfu where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                sql = "SELECT * FROM chronicfutmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("WEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("HEIGHT").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("WAIST_CM").Replace("'", "")
                ' SBP and DBP are one reading each here, while NCDSCREEN shows two pairs of
                ' readings as BPH_1 with BPL_1 and BPH_2 with BPL_2.
                DataGridView4.Rows(i).Cells(9).Value() = Reader("SBP").Replace("'", "")
                DataGridView4.Rows(i).Cells(10).Value() = Reader("DBP").Replace("'", "")
                DataGridView4.Rows(i).Cells(11).Value() = Reader("FOOT").Replace("'", "")
                DataGridView4.Rows(i).Cells(12).Value() = Reader("RETINA").Replace("'", "")
                DataGridView4.Rows(i).Cells(13).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' Index 13 is ID in the fourteen-column CHRONICFU layout. RETINA, at index 12, is
                ' the last data cell.
                ShowDataGridError(mtable, DataGridView4.Item(13, DataGridView4.CurrentRow.Index).Value)
            End If
            Cursor = Cursors.Arrow
        ElseIf mtable.ToUpper = "LABFU" Then
            ' LABFU has nine columns: LABTEST and LABRESULT sit at Cells(6) and Cells(7), and ID
            ' at index 8.
            DataGridView4.Columns.Add(1, "ลำดับ")
            DataGridView4.Columns.Add(2, "PCUCODE")
            DataGridView4.Columns.Add(3, "CID")
            DataGridView4.Columns.Add(4, "PID")
            DataGridView4.Columns.Add(5, "SEQ")
            DataGridView4.Columns.Add(6, "DATE_SERV")
            DataGridView4.Columns.Add(7, "LABTEST")
            DataGridView4.Columns.Add(8, "LABRESULT")
            DataGridView4.Columns.Add(9, "ID")
            DataGridView4.ForeColor = Color.Black
            i = 0
            If rbnFalse.Checked = True Then
                ' Lab follow-up rows use labfutmp and error_labfu. The filter rules are the same
                ' as for PERSON.
                sql = "select a.* from labfutmp a inner join (select id from error_labfu where filename = @filename and err_code not like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            ElseIf rbnTrue.Checked = True Then
                ' The subquery filters error_labfu by the same filename, so error entries recorded
                ' for another upload never exclude a lab row of this one. A lab row with no
                ' error_labfu entry for this upload is listed here.
                sql = "select * from labfutmp where labfutmp.id not in(select error_labfu.id from error_labfu where error_labfu.filename = @filename and error_labfu.err_code not like 'CID CHECK' group by error_labfu.id) and labfutmp.filename = @filename"
            ElseIf rbnCID.Checked = True Then
                sql = "select a.* from labfutmp a inner join (select id from error_labfu where filename = @filename and err_code like 'CID CHECK' group by id) b on a.id = b.id where a.filename = @filename "
            Else
                ' SELECT * returns every labfutmp column, but the loop reads only the eight named
                ' fields and ID. Any other column in the result is ignored.
                sql = "SELECT * FROM labfutmp where filename = @filename"
            End If
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Cursor = Cursors.WaitCursor
            Do While Reader.Read
                DataGridView4.Rows.Add()
                DataGridView4.Rows(i).Cells(0).Value() = i + 1
                DataGridView4.Rows(i).Cells(1).Value() = Reader("PCUCODE").Replace("'", "")
                DataGridView4.Rows(i).Cells(2).Value() = Reader("CID").Replace("'", "")
                DataGridView4.Rows(i).Cells(3).Value() = Reader("PID").Replace("'", "")
                DataGridView4.Rows(i).Cells(4).Value() = Reader("SEQ").Replace("'", "")
                DataGridView4.Rows(i).Cells(5).Value() = Reader("DATE_SERV").Replace("'", "")
                DataGridView4.Rows(i).Cells(6).Value() = Reader("LABTEST").Replace("'", "")
                DataGridView4.Rows(i).Cells(7).Value() = Reader("LABRESULT").Replace("'", "")
                DataGridView4.Rows(i).Cells(8).Value() = Reader("ID")
                i = i + 1
            Loop
            Reader.Close()
            If i = 0 Then
                DataGridView3.Rows.Clear()
            Else
                ' Index 8 matches the nine-column LABFU layout. A lower index would hand
                ' LABRESULT's text to the error lookup instead of the key.
                ShowDataGridError(mtable, DataGridView4.Item(8, DataGridView4.CurrentRow.Index).Value)
            End If
            ' The arrow cursor is restored in this last branch as in every other. When mtable
            ' matches no branch, the cursor is not changed at all, since the wait cursor is set
            ' only inside the branches.
            Cursor = Cursors.Arrow
        End If

        ' The format groups the thousands, for example 1234567 gives "1,234,567". The trailing 0
        ' makes an empty result show "0", not an empty string. When mtable matches no branch, i
        ' stays 0, the grid stays empty and DataGridView3 is left as it was.
        Label1.Text = "จำนวนข้อมูล " & Format(i, "###,###,##0") & " รายการ"
        ' Always returns True. A failing query or row read raises an exception rather than
        ' returning a different value.
        Return True
    End Function
End Class
