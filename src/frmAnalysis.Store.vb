' Copies each record type of one uploaded file from its staging table (persontmp, servicetmp and
' the rest) into the matching all_ table. Rows are left out when their error table marks them with
' any code other than 'CID CHECK'. The file is keyed everywhere by File_check with ".zip"
' appended: that key selects staging and error rows, is written into every copied row, and is
' finally recorded in file_rec with a timestamp. Reads run on conn and inserts on conn1, so one
' connection can keep a reader open while the other writes. Each of the 17 record sections follows
' the same order: count the rows, reset the progress bar, check that the matching Tb field holds
' the expected file name, then stream the rows and insert them one by one. The shared sql, sql2,
' Command, command1 and Reader variables are overwritten at every step, so each reader is closed
' before the next command runs on conn.
Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole copy on the UI thread in one pass. The window gets a chance to repaint or
    ''' react only at the Label4.Refresh calls and at the DoEvents every 200 rows. Any exception
    ''' from a count, select or insert leaves through the Catch, which enables the button again and
    ''' rethrows to whoever raised the click.
    ''' </summary>
    Private Sub btnStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStore.Click

        ' Holds the moment written to file_rec. It is set once, after the last record section, so
        ' it marks when copying finished rather than when it started.
        Dim uptime As Date

        ' Counts rows since the last DoEvents within the current section. It is reset to 0 at each
        ' DoEvents and again before every section.
        Dim n As Integer = 0
        ' Holds the row count of the current staging table for this file. It is read again before
        ' every section and only sizes the progress bar; it never limits how many rows are copied.
        Dim tt As Integer = 0

        ' The wait cursor, panel, bar and label are shown once here and hidden at the end, after
        ' the file_rec step or an exception.
        Me.Cursor = Cursors.WaitCursor
        Panel1.Visible = True
        ProgressBar1.Visible = True
        Label4.Visible = True
        ' The button is off while the copy runs, so a click let in by DoEvents starts no second copy.
        btnStore.Enabled = False

        ' Every insert runs on conn1 inside this transaction, committed after file_rec, so a
        ' failure partway stores nothing of this run and a retry copies each record once.
        Using tr As MySql.Data.MySqlClient.MySqlTransaction = conn1.BeginTransaction()
        ' Every step from the first count to the commit sits inside this one Try. A failure in any
        ' section therefore skips all later sections, the file_rec write and the commit.
        Try
        ' Counts the rows actually read by the copy query in the current section and drives
        ' ProgressBar1.Value. Unlike n, it is not reset inside a loop, only between sections.
        Dim running As Integer
        tt = 0
        ' count(*) with no GROUP BY returns exactly one row, so the loop below runs once and
        ' leaves tt at the number of persontmp rows for this file. The count includes rows that
        ' the copy query later skips because of errors.
        sql = "SELECT count(*) as numrec FROM persontmp where filename = @filename"
        ' The count runs on conn. No reader may still be open on conn at this point, and none is,
        ' because every reader in this method is closed right after its loop.
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        ' The bound value is the same File_check & ".zip" key that tags the staging rows, filters
        ' the error rows and goes into each copied row.
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Reader = Command.ExecuteReader
        While Reader.Read
            ' count(*) comes back as a 64-bit number and is narrowed to Integer on assignment. A
            ' count above Integer.MaxValue would throw an OverflowException here and end the run.
            tt = Reader.Item("numrec")
        End While
        ' Closing here matters because conn serves one open reader at a time, and the next Command
        ' also runs on conn.
        Reader.Close()

        ' The maximum is one more than the count, so it stays at least 1 when the table is empty.
        ' The copy query returns a subset of the counted rows, so running never passes the
        ' maximum. With tt = 350 the range is 0 to 351, and the bar stops at 350 at most.
        ProgressBar1.Maximum = tt + 1
        ' Starting from 0 makes the bar show only this section's progress, not where the previous
        ' section ended.
        ProgressBar1.Value = 0
        ' running and n restart together, so both the bar position and the DoEvents spacing begin
        ' fresh for the PERSON rows.
        running = 0
        n = 0

        ' The label ends with the current record type in Latin letters. Refresh repaints it at
        ' once, because no window messages are processed until the first DoEvents inside a loop.
        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม PERSON "
        Label4.Refresh()

        ' PERSON rows are copied only when TbPerson, upper-cased, equals PERSON.TXT. For example,
        ' "person.txt" passes. Any other value skips the copy, but the count, bar reset and label
        ' above have already run.
        If TbPerson.ToUpper = "PERSON.TXT" Then
            ' A row passes when its id is absent from error_person for this file under every code
            ' other than 'CID CHECK'. A row flagged only with 'CID CHECK' is still copied; a row
            ' with that code plus one other is left out. The GROUP BY only collapses repeated ids
            ' and does not change which rows pass.
            sql = "select * from persontmp where " & _
                  "persontmp.id not in(select error_person.id from error_person where error_person.filename = @filename and error_person.err_code not like 'CID CHECK' group by error_person.id) and " & _
                  "persontmp.filename = @filename"

            ' The select runs on conn, and its reader stays open through the whole loop. That is
            ' why each insert below uses conn1 instead.
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            ' A timeout of 0 lets this select wait without a time limit, so a large file is not
            ' cut off partway through streaming its rows.
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                ' running counts copied rows, not counted rows. With 500 persontmp rows of which
                ' 20 carry a non-'CID CHECK' error, it ends at 480.
                running = running + 1

                n = n + 1
                ' Because n is reset here, DoEvents fires after rows 200, 400, 600 and so on.
                ' Between those points, queued window messages wait.
                If n >= 200 Then
                    n = 0
                    ' DoEvents handles queued window messages, so the bar and label repaint and
                    ' other handlers on this form can run while the reader is still open on conn.
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' The statement text is rebuilt for every row. Its 34 columns match the parameters
                ' added below one to one. The last column, filename, comes from File_check, not
                ' from the staging row.
                sql2 = "insert into all_person(pcucode,cid,pid,hid,prename,fname,lname,hn,sex,birth," & _
                    "house,village,tambon,ampur,changwat,mstatus,occupa,race,nation,religion," & _
                    "educate,fstatus,father,mother,couple,movein,dischar,ddisch,bgroup,labor," & _
                    "vhid,typearea,d_update,filename" & _
                    ") values(@pcucode,@cid,@pid,@hid,@prename,@fname,@lname,@hn,@sex,@birth," & _
                    "@house,@village,@tambon,@ampur,@changwat,@mstatus,@occupa,@race,@nation,@religion," & _
                    "@educate,@fstatus,@father,@mother,@couple,@movein,@dischar,@ddisch,@bgroup,@labor," & _
                    "@vhid,@typearea,@d_update,@filename)"

                ' A new command is created on conn1 for each row, so parameters from the previous
                ' row do not pile up. Adding them again to one reused command would repeat every
                ' name.
                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                ' Each value is read as text with ToString, so a database NULL arrives as an empty
                ' string. Dates and numbers are passed in their .NET string form, and the server
                ' converts them to the column types.
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@hid", Reader.Item("hid").ToString)
                command1.Parameters.AddWithValue("@prename", Reader.Item("prename").ToString)
                command1.Parameters.AddWithValue("@fname", Reader.Item("fname").ToString)
                command1.Parameters.AddWithValue("@lname", Reader.Item("lname").ToString)
                command1.Parameters.AddWithValue("@hn", Reader.Item("hn").ToString)
                command1.Parameters.AddWithValue("@sex", Reader.Item("sex").ToString)
                command1.Parameters.AddWithValue("@birth", Reader.Item("birth").ToString)
                command1.Parameters.AddWithValue("@house", Reader.Item("house").ToString)
                command1.Parameters.AddWithValue("@village", Reader.Item("village").ToString)
                command1.Parameters.AddWithValue("@tambon", Reader.Item("tambon").ToString)
                command1.Parameters.AddWithValue("@ampur", Reader.Item("ampur").ToString)
                command1.Parameters.AddWithValue("@changwat", Reader.Item("changwat").ToString)
                command1.Parameters.AddWithValue("@mstatus", Reader.Item("mstatus").ToString)
                command1.Parameters.AddWithValue("@occupa", Reader.Item("occupa").ToString)
                command1.Parameters.AddWithValue("@race", Reader.Item("race").ToString)
                command1.Parameters.AddWithValue("@nation", Reader.Item("nation").ToString)
                command1.Parameters.AddWithValue("@religion", Reader.Item("religion").ToString)
                command1.Parameters.AddWithValue("@educate", Reader.Item("educate").ToString)
                command1.Parameters.AddWithValue("@fstatus", Reader.Item("fstatus").ToString)
                command1.Parameters.AddWithValue("@father", Reader.Item("father").ToString)
                command1.Parameters.AddWithValue("@mother", Reader.Item("mother").ToString)
                command1.Parameters.AddWithValue("@couple", Reader.Item("couple").ToString)
                command1.Parameters.AddWithValue("@movein", Reader.Item("movein").ToString)
                command1.Parameters.AddWithValue("@dischar", Reader.Item("dischar").ToString)
                command1.Parameters.AddWithValue("@ddisch", Reader.Item("ddisch").ToString)
                command1.Parameters.AddWithValue("@bgroup", Reader.Item("bgroup").ToString)
                command1.Parameters.AddWithValue("@labor", Reader.Item("labor").ToString)
                command1.Parameters.AddWithValue("@vhid", Reader.Item("vhid").ToString)
                command1.Parameters.AddWithValue("@typearea", Reader.Item("typearea").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                ' Bound per row from File_check, this ties each copied person row to the same key
                ' as the file_rec entry written at the end.
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' Each insert runs on its own inside the transaction above. If an insert throws,
                ' the handler stops, and rows already inserted for this and earlier record types
                ' are rolled back.
                command1.ExecuteNonQuery()

            End While
            ' This runs only when the name check passed. When it failed, Reader still points at
            ' the count reader, which is already closed.
            Reader.Close()
        End If


        tt = 0
        ' Same count-then-copy order for SERVICE. This count keeps the command's default timeout,
        ' because CommandTimeout is not set on it.
        sql = "SELECT count(*) as numrec FROM servicetmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        ' Closed before the next Command so that conn is free for the SERVICE select.
        Reader.Close()

        ' Example: 1,200 counted service rows, of which 30 carry a non-'CID CHECK' error, give a
        ' maximum of 1,201 and a final value of 1,170.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        ' The label switches to SERVICE before any service row is read, so an empty or skipped
        ' section still shows its name briefly.
        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม SERVICE "
        Label4.Refresh()

        ' SERVICE rows need TbService to equal SERVICE.TXT after upper-casing. This check is
        ' independent of the PERSON one, so service rows can be copied while person rows are not.
        If TbService.ToUpper = "SERVICE.TXT" Then
            ' Filtering mirrors PERSON but uses error_service, so each record type is judged only
            ' by its own error table. An error logged against a person does not hold back that
            ' person's service rows.
            sql = "select * from servicetmp where " & _
                  "servicetmp.id not in(select error_service.id from error_service where error_service.filename = @filename and error_service.err_code not like 'CID CHECK' group by error_service.id) and " & _
                  "servicetmp.filename = @filename"

            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            ' No time limit, as for the PERSON select, since the reader stays open for the whole
            ' loop.
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                ' Rises by one per service row read and feeds the bar; it never exceeds tt,
                ' because every row read here was also counted above.
                running = running + 1

                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Twenty-two columns, in the same order as the parameters below, ending with cid
                ' and filename.
                sql2 = "insert into all_service(pcucode,pid,seq,date_serv,locate,pttype,intime,price,instype,insid," & _
                    "main,pay,referin,refinhos,referout,refouhos,d_update,clinic,service_type,cost,cid,filename" & _
                    ") values(@pcucode,@pid,@seq,@date_serv,@locate,@pttype,@intime,@price,@instype,@insid," & _
                    "@main,@pay,@referin,@refinhos,@referout,@refouhos,@d_update,@clinic,@service_type,@cost,@cid,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                ' Every value again goes through ToString, so columns such as price and cost
                ' travel as text and depend on the server to parse them.
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@seq", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@locate", Reader.Item("locate").ToString)
                command1.Parameters.AddWithValue("@pttype", Reader.Item("pttype").ToString)
                command1.Parameters.AddWithValue("@intime", Reader.Item("intime").ToString)
                command1.Parameters.AddWithValue("@price", Reader.Item("price").ToString)
                command1.Parameters.AddWithValue("@instype", Reader.Item("instype").ToString)
                command1.Parameters.AddWithValue("@insid", Reader.Item("insid").ToString)
                command1.Parameters.AddWithValue("@main", Reader.Item("main").ToString)
                command1.Parameters.AddWithValue("@pay", Reader.Item("pay").ToString)
                command1.Parameters.AddWithValue("@referin", Reader.Item("referin").ToString)
                command1.Parameters.AddWithValue("@refinhos", Reader.Item("refinhos").ToString)
                command1.Parameters.AddWithValue("@referout", Reader.Item("referout").ToString)
                command1.Parameters.AddWithValue("@refouhos", Reader.Item("refouhos").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@clinic", Reader.Item("clinic").ToString)
                command1.Parameters.AddWithValue("@service_type", Reader.Item("service_type").ToString)
                command1.Parameters.AddWithValue("@cost", Reader.Item("cost").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' A service insert that the server rejects, for example a value the column type
                ' cannot hold, throws here and ends the whole run through the Catch.
                command1.ExecuteNonQuery()

            End While
            ' Closing frees conn for the DIAG count that follows.
            Reader.Close()
        End If

        tt = 0
        ' The DIAG count sets CommandTimeout to 0, as do all later counts except LABFU and
        ' file_rec.
        sql = "SELECT count(*) as numrec FROM diagtmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0

        Reader = Command.ExecuteReader
        While Reader.Read
            ' Same single-row read as the earlier counts; tt ends as the diagtmp total for this
            ' file.
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ' With tt = 0 the maximum is 1 and the value stays 0, so an empty DIAG table shows an
        ' empty bar instead of an invalid range.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        ' The label text changes per section only in its trailing record name.
        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม DIAG "
        Label4.Refresh()

        ' DIAG rows need TbDiag to equal DIAG.TXT after upper-casing.
        If TbDiag.ToUpper = "DIAG.TXT" Then
            ' Rows are excluded by error_diag ids only. Diag rows are not checked against
            ' servicetmp, so a diagnosis is copied even when its visit was not.
            sql = "select * from diagtmp where " & _
                  "diagtmp.id not in(select error_diag.id from error_diag where error_diag.filename = @filename and error_diag.err_code not like 'CID CHECK' group by error_diag.id) and " & _
                  "diagtmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                ' Advances once per diagnosis row; 2,000 rows bring 10 DoEvents calls.
                running = running + 1

                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Ten columns. pcucode, pid, seq, date_serv and clinic are carried over unchanged
                ' from diagtmp.
                sql2 = "insert into all_diag(pcucode,pid,seq,date_serv,diagtype,diagcode,d_update,clinic,cid,filename" & _
                    ") values(@pcucode,@pid,@seq,@date_serv,@diagtype,@diagcode,@d_update,@clinic,@cid,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@seq", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@diagtype", Reader.Item("diagtype").ToString)
                command1.Parameters.AddWithValue("@diagcode", Reader.Item("diagcode").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@clinic", Reader.Item("clinic").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One statement per diagnosis row. Nothing here checks for rows already present in
                ' all_diag, so repeated runs for the same file rely on the transaction to keep a
                ' failed run from leaving partial rows.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If

        tt = 0
        ' Counts every drugtmp row for the file. The copy below also requires a matching service
        ' row, so the bar can stop well short of its maximum.
        sql = "SELECT count(*) as numrec FROM drugtmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ' Example: 800 drug rows counted, 50 with no matching service row and 10 with errors, give
        ' a maximum of 801 and a final value of 740.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม DRUG "
        Label4.Refresh()

        ' DRUG rows need TbDrug to equal DRUG.TXT after upper-casing; servicetmp is joined whether
        ' or not TbService matched.
        If TbDrug.ToUpper = "DRUG.TXT" Then
            ' A drug row is copied only when servicetmp holds a row for the same file with equal
            ' pcucode, pid, seq, date_serv and clinic. That service row only has to exist; it is
            ' not checked against error_service. DISTINCT b.* covers one drug row matching two
            ' service rows: the join yields it twice, and because b.* includes the id, the two
            ' copies are identical and collapse into one insert.
            sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic " & _
                  "where b.id not in (SELECT id FROM error_drug where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            ' The join can take longer than the single-table selects, and the timeout of 0 set
            ' above lets it run without a limit.
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                ' Counts joined, distinct drug rows rather than drugtmp rows.
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Sixteen columns: dispensing detail from did to unit_packing, then d_update,
                ' clinic, cid and filename.
                sql2 = "insert into all_drug(pcucode,pid,seq,date_serv,did,amount,drugpric,drugcost,dname,didstd,unit,unit_packing,d_update,clinic,cid,filename" & _
                    ") values(@pcucode,@pid,@seq,@date_serv,@did,@amount,@drugpric,@drugcost,@dname,@didstd,@unit,@unit_packing,@d_update,@clinic,@cid,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@seq", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@did", Reader.Item("did").ToString)
                ' amount, drugpric and drugcost are passed as text like every other field.
                command1.Parameters.AddWithValue("@amount", Reader.Item("amount").ToString)
                command1.Parameters.AddWithValue("@drugpric", Reader.Item("drugpric").ToString)
                command1.Parameters.AddWithValue("@drugcost", Reader.Item("drugcost").ToString)
                command1.Parameters.AddWithValue("@dname", Reader.Item("dname").ToString)
                command1.Parameters.AddWithValue("@didstd", Reader.Item("didstd").ToString)
                command1.Parameters.AddWithValue("@unit", Reader.Item("unit").ToString)
                command1.Parameters.AddWithValue("@unit_packing", Reader.Item("unit_packing").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@clinic", Reader.Item("clinic").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per distinct drug row returned by the join.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If


        tt = 0
        ' Counts every procedtmp row for the file; as with DRUG, the join below can return fewer.
        sql = "SELECT count(*) as numrec FROM procedtmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        ' The label moves to PROCED while the bar restarts at 0.
        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม PROCED "
        Label4.Refresh()

        ' PROCED rows need TbProced to equal PROCED.TXT after upper-casing.
        If TbProced.ToUpper = "PROCED.TXT" Then

            ' Same visit rule as DRUG: a procedure row needs a servicetmp row for this file with
            ' matching pcucode, pid, seq, date_serv and clinic. It is then filtered by
            ' error_proced ids under codes other than 'CID CHECK'. DISTINCT keeps one copy when
            ' several service rows match.
            sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic " & _
                  "where b.id not in (SELECT id FROM error_proced where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "

            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                ' Ends at the number of distinct procedure rows that matched a visit and passed
                ' the error filter.
                running = running + 1

                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Eleven columns, with serv_per placed after clinic and before cid.
                sql2 = "insert into all_proced(pcucode,pid,seq,date_serv,proced,servpric,d_update,clinic,serv_per,cid,filename" & _
                    ") values(@pcucode,@pid,@seq,@date_serv,@proced,@servpric,@d_update,@clinic,@serv_per,@cid,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@seq", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@proced", Reader.Item("proced").ToString)
                command1.Parameters.AddWithValue("@servpric", Reader.Item("servpric").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@clinic", Reader.Item("clinic").ToString)
                command1.Parameters.AddWithValue("@serv_per", Reader.Item("serv_per").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per procedure row returned by the join.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()

        End If

        tt = 0
        ' The EPI section returns to the single-table pattern with no join to servicetmp.
        sql = "SELECT count(*) as numrec FROM epitmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ' As before, the maximum is the epitmp count plus one.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม EPI "
        Label4.Refresh()

        ' EPI rows need TbEpi to equal EPI.TXT after upper-casing.
        If TbEpi.ToUpper = "EPI.TXT" Then
            ' Only error_epi decides which vaccination rows are left out; the 'CID CHECK'
            ' exception applies as in every section.
            sql = "select * from epitmp where " & _
                  "epitmp.id not in(select error_epi.id from error_epi where error_epi.filename = @filename and error_epi.err_code not like 'CID CHECK' group by error_epi.id) and " & _
                  "epitmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1

                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Nine columns, written in upper case. cid is filled from the CID column of
                ' epitmp.
                sql2 = "insert into all_epi(PCUCODE,PID,SEQ,DATE_SERV,VCCTYPE,VCCPLACE,D_UPDATE,cid,filename" & _
                    ") values(@PCUCODE,@PID,@SEQ,@DATE_SERV,@VCCTYPE,@VCCPLACE,@D_UPDATE,@cid,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@SEQ", Reader.Item("SEQ").ToString)
                command1.Parameters.AddWithValue("@DATE_SERV", Reader.Item("DATE_SERV").ToString)
                command1.Parameters.AddWithValue("@VCCTYPE", Reader.Item("VCCTYPE").ToString)
                command1.Parameters.AddWithValue("@VCCPLACE", Reader.Item("VCCPLACE").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per vaccination row that passed the error filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If


        tt = 0
        ' Counts fptmp rows for the file to size the bar.
        sql = "SELECT count(*) as numrec FROM fptmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม FP "
        Label4.Refresh()

        ' FP rows need TbFp to equal FP.TXT after upper-casing.
        If TbFp.ToUpper = "FP.TXT" Then
            ' Filtered only by error_fp ids under codes other than 'CID CHECK'.
            sql = "select * from fptmp where " & _
                  "fptmp.id not in(select error_fp.id from error_fp where error_fp.filename = @filename and error_fp.err_code not like 'CID CHECK' group by error_fp.id) and " & _
                  "fptmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Eleven columns. DID and AMOUNT appear here as in DRUG, but FP rows are not
                ' joined to servicetmp.
                sql2 = "insert into all_fp(PCUCODE,PID,SEQ,DATE_SERV,FPTYPE,DID,AMOUNT,FPPLACE,D_UPDATE,CID,filename" & _
                    ") values(@PCUCODE,@PID,@SEQ,@DATE_SERV,@FPTYPE,@DID,@AMOUNT,@FPPLACE,@D_UPDATE,@CID,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@SEQ", Reader.Item("SEQ").ToString)
                command1.Parameters.AddWithValue("@DATE_SERV", Reader.Item("DATE_SERV").ToString)
                command1.Parameters.AddWithValue("@FPTYPE", Reader.Item("FPTYPE").ToString)
                command1.Parameters.AddWithValue("@DID", Reader.Item("DID").ToString)
                command1.Parameters.AddWithValue("@AMOUNT", Reader.Item("AMOUNT").ToString)
                command1.Parameters.AddWithValue("@FPPLACE", Reader.Item("FPPLACE").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@CID", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per FP row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If

        tt = 0
        ' Counts anctmp rows for the file.
        sql = "SELECT count(*) as numrec FROM anctmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ' Example: 40 antenatal rows give a maximum of 41; if all pass, the bar stops at 40.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม ANC "
        Label4.Refresh()

        ' ANC rows need TbAnc to equal ANC.TXT after upper-casing.
        If TbAnc.ToUpper = "ANC.TXT" Then

            ' Filtered only by error_anc ids under codes other than 'CID CHECK'.
            sql = "select * from anctmp where " & _
                  "anctmp.id not in(select error_anc.id from error_anc where error_anc.filename = @filename and error_anc.err_code not like 'CID CHECK' group by error_anc.id) and " & _
                  "anctmp.filename = @filename"

            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1

                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Twelve columns, from the visit keys through GRAVIDA, ANCNO, GA and ANCRES to cid
                ' and filename.
                sql2 = "insert into all_anc(PCUCODE,PID,SEQ,DATE_SERV,APLACE,GRAVIDA,ANCNO,GA,ANCRES,D_UPDATE,cid,filename" & _
                    ") values(@PCUCODE,@PID,@SEQ,@DATE_SERV,@APLACE,@GRAVIDA,@ANCNO,@GA,@ANCRES,@D_UPDATE,@cid,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@SEQ", Reader.Item("SEQ").ToString)
                command1.Parameters.AddWithValue("@DATE_SERV", Reader.Item("DATE_SERV").ToString)
                command1.Parameters.AddWithValue("@APLACE", Reader.Item("APLACE").ToString)
                command1.Parameters.AddWithValue("@GRAVIDA", Reader.Item("GRAVIDA").ToString)
                command1.Parameters.AddWithValue("@ANCNO", Reader.Item("ANCNO").ToString)
                command1.Parameters.AddWithValue("@GA", Reader.Item("GA").ToString)
                command1.Parameters.AddWithValue("@ANCRES", Reader.Item("ANCRES").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per ANC row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()

        End If

        tt = 0
        ' Counts mchtmp rows for the file.
        sql = "SELECT count(*) as numrec FROM mchtmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม MCH "
        Label4.Refresh()

        ' MCH rows need TbMch to equal MCH.TXT after upper-casing.
        If TbMch.ToUpper = "MCH.TXT" Then
            ' Filtered only by error_mch ids under codes other than 'CID CHECK'.
            sql = "select * from mchtmp where " & _
                  "mchtmp.id not in(select error_mch.id from error_mch where error_mch.filename = @filename and error_mch.err_code not like 'CID CHECK' group by error_mch.id) and " & _
                  "mchtmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1

                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Thirty columns and no SEQ or DATE_SERV. The row is keyed by PCUCODE, PID and
                ' GRAVIDA and holds test results, birth details and three postpartum care entries.
                sql2 = "insert into all_mch(PCUCODE,PID,GRAVIDA,LMP,EDC,VDRL_RS,HB_RS,HIV_RS,DATEHCT,HCT_RS,THALASS,DENTAL,TCARIES,TARTAR,GUMINF,BDATE,BRESULT,BPLACE,BHOSP,BTYPE,BDOCTOR,LBORN,SBORN,PPCARE1,PPCARE2,PPCARE3,PPRES,D_UPDATE,cid,filename" & _
                    ") values(@PCUCODE,@PID,@GRAVIDA,@LMP,@EDC,@VDRL_RS,@HB_RS,@HIV_RS,@DATEHCT,@HCT_RS,@THALASS,@DENTAL,@TCARIES,@TARTAR,@GUMINF,@BDATE,@BRESULT,@BPLACE,@BHOSP,@BTYPE,@BDOCTOR,@LBORN,@SBORN,@PPCARE1,@PPCARE2,@PPCARE3,@PPRES,@D_UPDATE,@cid,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@GRAVIDA", Reader.Item("GRAVIDA").ToString)
                ' Dates such as LMP, EDC and BDATE are passed as the text ToString produces, so
                ' their stored form depends on how the server parses that text.
                command1.Parameters.AddWithValue("@LMP", Reader.Item("LMP").ToString)
                command1.Parameters.AddWithValue("@EDC", Reader.Item("EDC").ToString)
                command1.Parameters.AddWithValue("@VDRL_RS", Reader.Item("VDRL_RS").ToString)
                command1.Parameters.AddWithValue("@HB_RS", Reader.Item("HB_RS").ToString)
                command1.Parameters.AddWithValue("@HIV_RS", Reader.Item("HIV_RS").ToString)
                command1.Parameters.AddWithValue("@DATEHCT", Reader.Item("DATEHCT").ToString)
                command1.Parameters.AddWithValue("@HCT_RS", Reader.Item("HCT_RS").ToString)
                command1.Parameters.AddWithValue("@THALASS", Reader.Item("THALASS").ToString)
                command1.Parameters.AddWithValue("@DENTAL", Reader.Item("DENTAL").ToString)
                command1.Parameters.AddWithValue("@TCARIES", Reader.Item("TCARIES").ToString)
                command1.Parameters.AddWithValue("@TARTAR", Reader.Item("TARTAR").ToString)
                command1.Parameters.AddWithValue("@GUMINF", Reader.Item("GUMINF").ToString)
                command1.Parameters.AddWithValue("@BDATE", Reader.Item("BDATE").ToString)
                command1.Parameters.AddWithValue("@BRESULT", Reader.Item("BRESULT").ToString)
                command1.Parameters.AddWithValue("@BPLACE", Reader.Item("BPLACE").ToString)
                command1.Parameters.AddWithValue("@BHOSP", Reader.Item("BHOSP").ToString)
                command1.Parameters.AddWithValue("@BTYPE", Reader.Item("BTYPE").ToString)
                command1.Parameters.AddWithValue("@BDOCTOR", Reader.Item("BDOCTOR").ToString)
                command1.Parameters.AddWithValue("@LBORN", Reader.Item("LBORN").ToString)
                command1.Parameters.AddWithValue("@SBORN", Reader.Item("SBORN").ToString)
                command1.Parameters.AddWithValue("@PPCARE1", Reader.Item("PPCARE1").ToString)
                command1.Parameters.AddWithValue("@PPCARE2", Reader.Item("PPCARE2").ToString)
                command1.Parameters.AddWithValue("@PPCARE3", Reader.Item("PPCARE3").ToString)
                command1.Parameters.AddWithValue("@PPRES", Reader.Item("PPRES").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per MCH row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If

        tt = 0
        ' Counts pptmp rows for the file.
        sql = "SELECT count(*) as numrec FROM pptmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม PP "
        Label4.Refresh()

        ' PP rows need TbPp to equal PP.TXT after upper-casing.
        If TbPp.ToUpper = "PP.TXT" Then
            ' Filtered only by error_pp ids under codes other than 'CID CHECK'.
            sql = "select * from pptmp where " & _
                  "pptmp.id not in(select error_pp.id from error_pp where error_pp.filename = @filename and error_pp.err_code not like 'CID CHECK' group by error_pp.id) and " & _
                  "pptmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Nineteen columns. MPID is carried alongside PID, and there is no SEQ, as in MCH.
                sql2 = "insert into all_pp(PCUCODE,PID,MPID,GRAVIDA,BDATE,BPLACE,BHOSP,BTYPE,BDOCTOR,BWEIGHT,ASPHYXIA,VITK,BCARE1,BCARE2,BCARE3,BCRES,D_UPDATE,cid,filename" & _
                    ") values(@PCUCODE,@PID,@MPID,@GRAVIDA,@BDATE,@BPLACE,@BHOSP,@BTYPE,@BDOCTOR,@BWEIGHT,@ASPHYXIA,@VITK,@BCARE1,@BCARE2,@BCARE3,@BCRES,@D_UPDATE,@cid,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@MPID", Reader.Item("MPID").ToString)
                command1.Parameters.AddWithValue("@GRAVIDA", Reader.Item("GRAVIDA").ToString)
                command1.Parameters.AddWithValue("@BDATE", Reader.Item("BDATE").ToString)
                command1.Parameters.AddWithValue("@BPLACE", Reader.Item("BPLACE").ToString)
                command1.Parameters.AddWithValue("@BHOSP", Reader.Item("BHOSP").ToString)
                command1.Parameters.AddWithValue("@BTYPE", Reader.Item("BTYPE").ToString)
                command1.Parameters.AddWithValue("@BDOCTOR", Reader.Item("BDOCTOR").ToString)
                command1.Parameters.AddWithValue("@BWEIGHT", Reader.Item("BWEIGHT").ToString)
                command1.Parameters.AddWithValue("@ASPHYXIA", Reader.Item("ASPHYXIA").ToString)
                command1.Parameters.AddWithValue("@VITK", Reader.Item("VITK").ToString)
                command1.Parameters.AddWithValue("@BCARE1", Reader.Item("BCARE1").ToString)
                command1.Parameters.AddWithValue("@BCARE2", Reader.Item("BCARE2").ToString)
                command1.Parameters.AddWithValue("@BCARE3", Reader.Item("BCARE3").ToString)
                command1.Parameters.AddWithValue("@BCRES", Reader.Item("BCRES").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per PP row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()

        End If

        tt = 0
        ' Counts chronictmp rows for the file.
        sql = "SELECT count(*) as numrec FROM chronictmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม CHRONIC "
        Label4.Refresh()

        ' CHRONIC rows need TbChronic to equal CHRONIC.TXT after upper-casing.
        If TbChronic.ToUpper = "CHRONIC.TXT" Then

            ' Filtered only by error_chronic ids under codes other than 'CID CHECK'.
            sql = "select * from chronictmp where " & _
                  "chronictmp.id not in(select error_chronic.id from error_chronic where error_chronic.filename = @filename and error_chronic.err_code not like 'CID CHECK' group by error_chronic.id) and " & _
                  "chronictmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Nine columns. cid comes second here, right after pcucode, instead of near the
                ' end as in the visit-based sections.
                sql2 = "insert into all_chronic(pcucode,cid,pid,datedx,chronic,datedis,typedis,d_update,filename" & _
                    ") values(@pcucode,@cid,@pid,@datedx,@chronic,@datedis,@typedis,@d_update,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@datedx", Reader.Item("datedx").ToString)
                command1.Parameters.AddWithValue("@chronic", Reader.Item("chronic").ToString)
                command1.Parameters.AddWithValue("@datedis", Reader.Item("datedis").ToString)
                command1.Parameters.AddWithValue("@typedis", Reader.Item("typedis").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per chronic row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()

        End If

        tt = 0
        ' Counts surveiltmp rows for the file.
        sql = "SELECT count(*) as numrec FROM surveiltmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ' Example: 5 surveillance rows give a maximum of 6, and the loop never reaches a DoEvents,
        ' since that needs 200 rows.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม SURVEIL "
        Label4.Refresh()

        ' SURVEIL rows need TbSurveil to equal SURVEIL.TXT after upper-casing.
        If TbSurveil.ToUpper = "SURVEIL.TXT" Then

            ' Filtered only by error_surveil ids under codes other than 'CID CHECK'.
            sql = "select * from surveiltmp where " & _
                  "surveiltmp.id not in(select error_surveil.id from error_surveil where error_surveil.filename = @filename and error_surveil.err_code not like 'CID CHECK' group by error_surveil.id) and " & _
                  "surveiltmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Nineteen columns, including the illness location fields illhouse through illchan
                ' and the outcome fields ptstat and date_death.
                sql2 = "insert into all_surveil(pcucode,cid,pid,seq,date_serv,diagcode,code506,illdate,illhouse,illvill,illtamb,illampu,illchan,ptstat,date_death,complica,organism,d_update,filename" & _
                    ") values(@pcucode,@cid,@pid,@seq,@date_serv,@diagcode,@code506,@illdate,@illhouse,@illvill,@illtamb,@illampu,@illchan,@ptstat,@date_death,@complica,@organism,@d_update,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@seq", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@diagcode", Reader.Item("diagcode").ToString)
                command1.Parameters.AddWithValue("@code506", Reader.Item("code506").ToString)
                command1.Parameters.AddWithValue("@illdate", Reader.Item("illdate").ToString)
                command1.Parameters.AddWithValue("@illhouse", Reader.Item("illhouse").ToString)
                command1.Parameters.AddWithValue("@illvill", Reader.Item("illvill").ToString)
                command1.Parameters.AddWithValue("@illtamb", Reader.Item("illtamb").ToString)
                command1.Parameters.AddWithValue("@illampu", Reader.Item("illampu").ToString)
                command1.Parameters.AddWithValue("@illchan", Reader.Item("illchan").ToString)
                command1.Parameters.AddWithValue("@ptstat", Reader.Item("ptstat").ToString)
                command1.Parameters.AddWithValue("@date_death", Reader.Item("date_death").ToString)
                command1.Parameters.AddWithValue("@complica", Reader.Item("complica").ToString)
                command1.Parameters.AddWithValue("@organism", Reader.Item("organism").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per surveillance row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If



        tt = 0
        ' Counts nutritmp rows for the file.
        sql = "SELECT count(*) as numrec FROM nutritmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม NUTRI "
        Label4.Refresh()

        ' NUTRI rows need TbNutri to equal NUTRI.TXT after upper-casing.
        If TbNutri.ToUpper = "NUTRI.TXT" Then

            ' Filtered only by error_nutri ids under codes other than 'CID CHECK'.
            sql = "select * from nutritmp where " & _
                  "nutritmp.id not in(select error_nutri.id from error_nutri where error_nutri.filename = @filename and error_nutri.err_code not like 'CID CHECK' group by error_nutri.id) and " & _
                  "nutritmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Eleven columns. agemonth, weight, height and nlevel travel as text like every
                ' other value.
                sql2 = "insert into all_nutri(pcucode,pid,seq,date_serv,agemonth,weight,height,nlevel,d_update,cid,filename" & _
                    ") values(@pcucode,@pid,@seq,@date_serv,@agemonth,@weight,@height,@nlevel,@d_update,@cid,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@seq", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@agemonth", Reader.Item("agemonth").ToString)
                command1.Parameters.AddWithValue("@weight", Reader.Item("weight").ToString)
                command1.Parameters.AddWithValue("@height", Reader.Item("height").ToString)
                command1.Parameters.AddWithValue("@nlevel", Reader.Item("nlevel").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per nutrition row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()

        End If
        tt = 0
        ' Counts deathtmp rows for the file.
        sql = "SELECT count(*) as numrec FROM deathtmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม DEATH "
        Label4.Refresh()

        ' DEATH rows need TbDeath to equal DEATH.TXT after upper-casing.
        If TbDeath.ToUpper = "DEATH.TXT" Then
            ' Filtered only by error_death ids under codes other than 'CID CHECK'.
            sql = "select * from deathtmp where " & _
                  "deathtmp.id not in(select error_death.id from error_death where error_death.filename = @filename and error_death.err_code not like 'CID CHECK' group by error_death.id) and " & _
                  "deathtmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Fourteen columns with no SEQ or DATE_SERV. The cause fields CDEATH_A to
                ' CDEATH_D, ODISEASE and CDEATH are copied as they stand.
                sql2 = "insert into all_death(PCUCODE,CID,PID,DDEATH,CDEATH_A,CDEATH_B,CDEATH_C,CDEATH_D,ODISEASE,CDEATH,PDEATH,D_UPDATE,PREGNANCY,filename" & _
                    ") values(@PCUCODE,@CID,@PID,@DDEATH,@CDEATH_A,@CDEATH_B,@CDEATH_C,@CDEATH_D,@ODISEASE,@CDEATH,@PDEATH,@D_UPDATE,@PREGNANCY,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@CID", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@DDEATH", Reader.Item("DDEATH").ToString)
                command1.Parameters.AddWithValue("@CDEATH_A", Reader.Item("CDEATH_A").ToString)
                command1.Parameters.AddWithValue("@CDEATH_B", Reader.Item("CDEATH_B").ToString)
                command1.Parameters.AddWithValue("@CDEATH_C", Reader.Item("CDEATH_C").ToString)
                command1.Parameters.AddWithValue("@CDEATH_D", Reader.Item("CDEATH_D").ToString)
                command1.Parameters.AddWithValue("@ODISEASE", Reader.Item("ODISEASE").ToString)
                command1.Parameters.AddWithValue("@CDEATH", Reader.Item("CDEATH").ToString)
                command1.Parameters.AddWithValue("@PDEATH", Reader.Item("PDEATH").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@PREGNANCY", Reader.Item("PREGNANCY").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per death row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If


        tt = 0
        ' Counts ncdscreentmp rows for the file.
        sql = "SELECT count(*) as numrec FROM ncdscreentmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม NCDSCREEN "
        Label4.Refresh()

        ' NCDSCREEN rows need TbNcdscreen to equal NCDSCREEN.TXT after upper-casing.
        If TbNcdscreen.ToUpper = "NCDSCREEN.TXT" Then

            ' Filtered only by error_ncdscreen ids under codes other than 'CID CHECK'.
            sql = "select * from ncdscreentmp where " & _
                  "ncdscreentmp.id not in(select error_ncdscreen.id from error_ncdscreen where error_ncdscreen.filename = @filename and error_ncdscreen.err_code not like 'CID CHECK' group by error_ncdscreen.id) and " & _
                  "ncdscreentmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running
                ' Twenty-two columns. The date column here is DATE_EXAM rather than DATE_SERV, and
                ' the two blood pressure readings are kept as BPH_1/BPL_1 and BPH_2/BPL_2.
                sql2 = "insert into all_ncdscreen(PCUCODE,PID,SEQ,DATE_EXAM,SERVPLACE,SMOKE,ALCOHOL,DMFAMILY,HTFAMILY,WEIGHT,HEIGHT,WAIST_CM,BPH_1,BPL_1,BPH_2,BPL_2,BSLEVEL,BSTEST,SCRPLACE,D_UPDATE,CID,filename" & _
                    ") values(@PCUCODE,@PID,@SEQ,@DATE_EXAM,@SERVPLACE,@SMOKE,@ALCOHOL,@DMFAMILY,@HTFAMILY,@WEIGHT,@HEIGHT,@WAIST_CM,@BPH_1,@BPL_1,@BPH_2,@BPL_2,@BSLEVEL,@BSTEST,@SCRPLACE,@D_UPDATE,@CID,@filename)"


                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@PCUCODE", Reader.Item("PCUCODE").ToString)
                command1.Parameters.AddWithValue("@PID", Reader.Item("PID").ToString)
                command1.Parameters.AddWithValue("@SEQ", Reader.Item("SEQ").ToString)
                command1.Parameters.AddWithValue("@DATE_EXAM", Reader.Item("DATE_EXAM").ToString)
                command1.Parameters.AddWithValue("@SERVPLACE", Reader.Item("SERVPLACE").ToString)
                command1.Parameters.AddWithValue("@SMOKE", Reader.Item("SMOKE").ToString)
                command1.Parameters.AddWithValue("@ALCOHOL", Reader.Item("ALCOHOL").ToString)
                command1.Parameters.AddWithValue("@DMFAMILY", Reader.Item("DMFAMILY").ToString)
                command1.Parameters.AddWithValue("@HTFAMILY", Reader.Item("HTFAMILY").ToString)
                command1.Parameters.AddWithValue("@WEIGHT", Reader.Item("WEIGHT").ToString)
                command1.Parameters.AddWithValue("@HEIGHT", Reader.Item("HEIGHT").ToString)
                command1.Parameters.AddWithValue("@WAIST_CM", Reader.Item("WAIST_CM").ToString)
                command1.Parameters.AddWithValue("@BPH_1", Reader.Item("BPH_1").ToString)
                command1.Parameters.AddWithValue("@BPL_1", Reader.Item("BPL_1").ToString)
                command1.Parameters.AddWithValue("@BPH_2", Reader.Item("BPH_2").ToString)
                command1.Parameters.AddWithValue("@BPL_2", Reader.Item("BPL_2").ToString)
                command1.Parameters.AddWithValue("@BSLEVEL", Reader.Item("BSLEVEL").ToString)
                command1.Parameters.AddWithValue("@BSTEST", Reader.Item("BSTEST").ToString)
                command1.Parameters.AddWithValue("@SCRPLACE", Reader.Item("SCRPLACE").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@CID", Reader.Item("CID").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per screening row that passed the filter.
                command1.ExecuteNonQuery()
            End While
            Reader.Close()
        End If

        'chronicfu
        tt = 0
        ' Counts chronicfutmp rows for the file.
        sql = "SELECT count(*) as numrec FROM chronicfutmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม CHRONICFU "
        Label4.Refresh()

        ' CHRONICFU rows need TbChronicfu to equal CHRONICFU.TXT after upper-casing.
        If TbChronicfu.ToUpper = "CHRONICFU.TXT" Then
            ' Filtered only by error_chronicfu ids under codes other than 'CID CHECK'.
            sql = "select * from chronicfutmp where " & _
                  "chronicfutmp.id not in(select error_chronicfu.id from error_chronicfu where error_chronicfu.filename = @filename and error_chronicfu.err_code not like 'CID CHECK' group by error_chronicfu.id) and " & _
                  "chronicfutmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running

                ' Fourteen columns: follow-up measurements, foot and retina results, then
                ' d_update, cid and filename.
                sql2 = "insert into all_chronicfu(pcucode,pid,SEQ,date_serv,weight,height,waist_cm,sbp,dbp,foot,retina,d_update,cid,filename" & _
                    ") values(@pcucode,@pid,@SEQ,@date_serv,@weight,@height,@waist_cm,@sbp,@dbp,@foot,@retina,@d_update,@cid,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                ' The @SEQ parameter is filled from the lower-case seq column of the staging row.
                command1.Parameters.AddWithValue("@SEQ", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@date_serv", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@weight", Reader.Item("weight").ToString)
                command1.Parameters.AddWithValue("@height", Reader.Item("height").ToString)
                command1.Parameters.AddWithValue("@waist_cm", Reader.Item("waist_cm").ToString)
                command1.Parameters.AddWithValue("@sbp", Reader.Item("sbp").ToString)
                command1.Parameters.AddWithValue("@dbp", Reader.Item("dbp").ToString)
                command1.Parameters.AddWithValue("@foot", Reader.Item("foot").ToString)
                command1.Parameters.AddWithValue("@retina", Reader.Item("retina").ToString)
                command1.Parameters.AddWithValue("@d_update", Reader.Item("d_update").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' One insert per follow-up row that passed the filter.
                command1.ExecuteNonQuery()

            End While
            Reader.Close()
        End If

        'labfu
        tt = 0
        ' This count sets no CommandTimeout, so it keeps the command's default.
        sql = "SELECT count(*) as numrec FROM labfutmp where filename = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Reader = Command.ExecuteReader
        While Reader.Read
            tt = Reader.Item("numrec")
        End While
        Reader.Close()

        ' Example: 3,000 lab rows give a maximum of 3,001 and 15 DoEvents calls during the loop.
        ProgressBar1.Maximum = tt + 1
        ProgressBar1.Value = 0
        running = 0
        n = 0

        Label4.Text = "กำลังจัดเก็บข้อมูล --> แฟ้ม LABFU "
        Label4.Refresh()

        ' LABFU rows need TbLabfu to equal LABFU.TXT after upper-casing.
        If TbLabfu.ToUpper = "LABFU.TXT" Then
            ' Filtered only by error_labfu ids under codes other than 'CID CHECK'. This is the
            ' last record section before file_rec.
            sql = "select * from labfutmp where " & _
                  "labfutmp.id not in(select error_labfu.id from error_labfu where error_labfu.filename = @filename and error_labfu.err_code not like 'CID CHECK' group by error_labfu.id) and " & _
                  "labfutmp.filename = @filename"
            Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor
            While Reader.Read
                running = running + 1


                n = n + 1
                If n >= 200 Then
                    n = 0
                    Application.DoEvents()
                End If

                ProgressBar1.Value = running

                ' Nine columns. LABTEST and LABRESULT are the only fields beyond the visit keys,
                ' d_update, cid and filename.
                sql2 = "insert into all_labfu(pcucode,pid,SEQ,DATE_SERV,LABTEST,LABRESULT,D_UPDATE,cid,filename" & _
                    ") values(@pcucode,@pid,@SEQ,@DATE_SERV,@LABTEST,@LABRESULT,@D_UPDATE,@cid,@filename)"

                command1 = New MySql.Data.MySqlClient.MySqlCommand(sql2, conn1)
                command1.Parameters.AddWithValue("@pcucode", Reader.Item("pcucode").ToString)
                command1.Parameters.AddWithValue("@pid", Reader.Item("pid").ToString)
                command1.Parameters.AddWithValue("@SEQ", Reader.Item("seq").ToString)
                command1.Parameters.AddWithValue("@DATE_SERV", Reader.Item("date_serv").ToString)
                command1.Parameters.AddWithValue("@LABTEST", Reader.Item("LABTEST").ToString)
                command1.Parameters.AddWithValue("@LABRESULT", Reader.Item("LABRESULT").ToString)
                command1.Parameters.AddWithValue("@D_UPDATE", Reader.Item("D_UPDATE").ToString)
                command1.Parameters.AddWithValue("@cid", Reader.Item("cid").ToString)
                command1.Parameters.AddWithValue("@filename", File_check & ".zip")

                ' The last staging insert of the run; after it, only the file_rec write and the
                ' commit remain.
                command1.ExecuteNonQuery()
            End While
            Reader.Close()

        End If

        ' Now is formatted to text and converted back to a Date, so uptime keeps whole seconds
        ' only. Every culture reads this layout the same way.
        uptime = Format(Now, "yyyy-MM-dd HH:mm:ss")

        'file_rec
        Dim count_check As Integer

        ' Starts at 0 so that a count read that returns nothing would lead to an insert, not an
        ' update.
        count_check = 0
        ' file_rec is matched on file_name with the same .zip key. Counting first decides whether
        ' to update an existing entry or add one.
        sql = "SELECT count(*) as numf FROM file_rec where file_name = @filename"
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Reader = Command.ExecuteReader
        While Reader.Read
            count_check = Reader.Item("numf")
        End While
        Reader.Close()
        ' Example: a file stored once before gives count_check = 1, and only its date_create
        ' changes. A new file gives 0, and a row is added. If the table already holds two entries
        ' for the name, the update rewrites both.
        If count_check >= 1 Then
            sql = "update file_rec set date_create = @date_create where file_name = @filename"

        Else
            sql = "insert into file_rec(file_name,date_create) values(@filename,@date_create)"

        End If

        ' This write runs on conn, the connection used for all reads, rather than on conn1, where
        ' the inserts ran.
        Command = New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        ' uptime.ToString formats the date with the current culture's settings. The text sent for
        ' date_create therefore follows the machine's regional format, not the yyyy-MM-dd layout
        ' used to build uptime.
        Command.Parameters.AddWithValue("@date_create", uptime.ToString)
        Command.ExecuteNonQuery()
        ' The commit comes only after every section and the file_rec write have succeeded. An
        ' exception anywhere before it skips this line.
        tr.Commit()

        ' The button stays disabled after a complete run. A failure in any section, which stores
        ' nothing, enables it again for a retry.
        btnStore.Enabled = False
        Catch
            ' The button is enabled before the rethrow, so it is usable again even though the
            ' exception travels on to the caller.
            btnStore.Enabled = True
            ' Throw with no argument rethrows the same exception and keeps its original stack
            ' trace.
            Throw
        Finally
        ' A reader left open on conn by an exception is closed, so conn serves later commands.
        If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
        ' These lines run inside the Using block, so the form is restored before the Using block
        ' ends and disposes tr.
        Panel1.Visible = False
        ProgressBar1.Visible = False
        Label4.Visible = False
        ' The cursor is set to Arrow outright, not restored to whatever cursor the form had before
        ' the click.
        Me.Cursor = Cursors.Arrow
        End Try
        End Using
    End Sub

End Class
