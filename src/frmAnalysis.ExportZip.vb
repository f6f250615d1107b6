' Exports one checked batch, identified by File_check, from the MySQL staging tables to
' pipe-delimited text files and packs them into a single zip inside a folder the user picks. The
' click handler walks seventeen file types in a fixed order. For each type whose Tb field names
' the expected text file, it runs a query on the shared connection, streams the rows through the
' shared Reader into a new StreamWriter, and closes both before the next type starts. Rows that
' have any recorded error other than 'CID CHECK' are left out. After the last type, the
' timestamped folder is zipped into a file beside it, the folder is deleted, and the zip path is
' shown.
Imports MySql.Data.MySqlClient
Imports System.Linq
Imports System.Windows.Forms
Imports System.IO
Imports Ionic.Zip
Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Everything runs on the UI thread. The progress panel, label and cursor are the only
    ''' feedback, and Application.DoEvents before each query lets them repaint. All stages share one
    ''' connection and the form-level Command, Reader and sql members. So each stage must close its
    ''' Reader before the next stage calls ExecuteReader, because MySQL Connector/NET allows only
    ''' one open reader per connection.
    ''' </summary>
    Private Sub btnExportZip_Click(sender As System.Object, e As System.EventArgs) Handles btnExportZip.Click

        Dim dialog = New FolderBrowserDialog
        ' A cancelled or closed dialog exports nothing. Every output path and the final zip
        ' location are built on SelectedPath.
        If dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' SelectedPath is the parent of everything written. sPath is just a second name for it,
        ' and every path below is built from it.
        Dim folderName As String = dialog.SelectedPath()
        Dim sPath As String = folderName

        ' There is one writer per output file. Each writer is created and closed inside its own
        ' stage and is never reused, so a skipped stage leaves its writer unassigned and
        ' untouched.
        Dim objWriter_person As System.IO.StreamWriter
        Dim objWriter_service As System.IO.StreamWriter
        Dim objWriter_diag As System.IO.StreamWriter
        Dim objWriter_drug As System.IO.StreamWriter
        Dim objWriter_proced As System.IO.StreamWriter
        Dim objWriter_epi As System.IO.StreamWriter
        Dim objWriter_fp As System.IO.StreamWriter
        Dim objWriter_anc As System.IO.StreamWriter
        Dim objWriter_mch As System.IO.StreamWriter
        Dim objWriter_pp As System.IO.StreamWriter
        Dim objWriter_chronic As System.IO.StreamWriter
        Dim objWriter_surveil As System.IO.StreamWriter
        Dim objWriter_nutri As System.IO.StreamWriter
        Dim objWriter_death As System.IO.StreamWriter
        Dim objWriter_ncdscreen As System.IO.StreamWriter
        Dim objWriter_chronicfu As System.IO.StreamWriter
        Dim objWriter_labfu As System.IO.StreamWriter
        Dim Line As String
        ' Inside this method the name File refers to this string, so the System.IO.File type would
        ' have to be written with its full name here.
        Dim File As String
        ' first is passed to StreamWriter as its append argument and is never changed, so every
        ' writer opens its file in append mode. A new file is created when none exists, and an
        ' existing file with the same name would get the header and rows added to its end.
        Dim first As Boolean = True
        ' "HH" is the 24-hour clock, so a run at 14:05:09 ends in 140509 and one at 02:05:09 in
        ' 020509. The folder, and therefore the zip name, depends only on this stamp and the batch
        ' prefix.
        Dim DateProcess As String = Format(Now, "yyyyMMddHHmmss")
        ' One call creates both levels: an outer folder and an inner folder with the same name.
        ' That name is the first 10 characters of File_check followed by the 14-digit stamp, and
        ' Mid returns the whole string when File_check is shorter. For File_check "ABCDEFGHIJKL"
        ' the name is "ABCDEFGHIJ" plus the stamp. The text files go into
        ' sPath/ABCDEFGHIJ<stamp>/ABCDEFGHIJ<stamp>/.
        My.Computer.FileSystem.CreateDirectory(sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess)
        Dim i As Integer = 0

        ' The panel, bar and label stay visible until the message box at the end has been
        ' dismissed, and the cursor is only put back after that.
        Me.Cursor = Cursors.WaitCursor
        Panel1.Visible = True
        ProgressBar1.Visible = True
        Label4.Visible = True
        ' The Maximum of 17 matches the seventeen stages. Each stage sets Value to its own
        ' position before it starts, so the bar is full when LABFU begins rather than when it
        ' ends, and a skipped stage still moves the bar forward.
        ProgressBar1.Maximum = 17
        ProgressBar1.Value = 1
        ' The label names the stage about to run. Refresh repaints it at once, because the handler
        ' keeps the UI thread busy and a normal repaint would wait.
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม PERSON "
        Label4.Refresh()
        ' The stage runs only when TbPerson, compared without regard to case, equals PERSON.TXT.
        ' Otherwise no person.txt is created and the zip simply lacks it. TbPerson must not be
        ' Nothing, because ToUpper is called on it.
        If TbPerson.ToUpper = "PERSON.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/person.txt"
            ' Every output file is written in code page 874 rather than UTF-8, so anything that
            ' reads these files must decode them with the same code page.
            objWriter_person = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' The header is literal text and is not taken from the query, so its names and order
            ' must be kept in step with the row-building line. Here the header says name while the
            ' row reads the fname column.
            objWriter_person.WriteLine("pcucode|cid|pid|hid|prename|name|lname|hn|sex|birth|house|village|tambon|ampur|changwat|mstatus|occupa|race|nation|religion|educate|fstatus|father|mother|couple|movein|dischar|ddisch|bgroup|labor|vhid|typearea|d_update")
            Application.DoEvents()
            ' A person row is dropped when its id appears in error_person for this batch with any
            ' err_code other than 'CID CHECK'. A row whose only errors are 'CID CHECK' is still
            ' exported. GROUP BY in the subquery only collapses repeated ids and does not change
            ' which rows pass. The subquery and the outer filter use the same @filename value,
            ' File_check with ".zip" appended.
            sql = "select * from persontmp where persontmp.id not in(select error_person.id from error_person where error_person.filename = @filename and error_person.err_code not like 'CID CHECK' group by error_person.id) and persontmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            ' A CommandTimeout of 0 removes the time limit, so a large batch waits for the query
            ' to finish instead of failing with a timeout.
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            ' Rows are streamed: each Read fetches one row and it is written straight away, so
            ' memory use does not grow with the size of the batch.
            While Reader.Read

                ' The fields are joined with "|" in exactly the header's order, with no quoting:
                ' 33 values for the 33 header names. A column is read by name, so a column missing
                ' from persontmp makes this line throw at run time.
                Line = Reader("pcucode") & "|" & Reader("cid") & "|" & Reader("pid") & "|" & Reader("hid") & "|" & Reader("prename") & "|" & Reader("fname") & "|" & Reader("lname") & "|" & Reader("hn") & "|" & Reader("sex") & "|" & Reader("birth") & "|" & Reader("house") & "|" & Reader("village") & "|" & Reader("tambon") & "|" & Reader("ampur") & "|" & Reader("changwat") & "|" & Reader("mstatus") & "|" & Reader("occupa") & "|" & Reader("race") & "|" & Reader("nation") & "|" & Reader("religion") & "|" & Reader("educate") & "|" & Reader("fstatus") & "|" & Reader("father") & "|" & Reader("mother") & "|" & Reader("couple") & "|" & Reader("movein") & "|" & Reader("dischar") & "|" & Reader("ddisch") & "|" & Reader("bgroup") & "|" & Reader("labor") & "|" & Reader("vhid") & "|" & Reader("typearea") & "|" & Reader("d_update")
                objWriter_person.WriteLine(Line)

            End While
            ' The Reader is closed before the writer and before the next stage opens a reader on
            ' the same connection. Closing the writer flushes the buffered lines to person.txt.
            Reader.Close()
            objWriter_person.Close()
        End If
        ProgressBar1.Value = 2
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม SERVICE "
        Label4.Refresh()
        ' Stages do not depend on one another. A TbService value that does not match skips only
        ' service.txt, and the drug and proced stages further down still read servicetmp directly.
        If TbService.ToUpper = "SERVICE.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/service.txt"
            objWriter_service = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' service.txt has 21 fields with cid last, while person.txt puts cid second. The
            ' pcucode, pid, seq, date_serv and clinic columns here are the five that the drug and
            ' proced queries use to match rows.
            objWriter_service.WriteLine("pcucode|pid|seq|date_serv|locate|pttype|intime|price|instype|insid|main|pay|referin|refinhos|referout|refouhos|d_update|clinic|service_type|cost|cid")
            Application.DoEvents()
            ' Service rows are filtered only by error_service. The drug and proced queries join
            ' servicetmp again without this filter, so a drug or procedure can be exported even
            ' when the service row it matches was left out of service.txt.
            sql = "select * from servicetmp where servicetmp.id not in(select error_service.id from error_service where error_service.filename = @filename and error_service.err_code not like 'CID CHECK' group by error_service.id) and servicetmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("locate") & "|" & Reader("pttype") & "|" & Reader("intime") & "|" & Reader("price") & "|" & Reader("instype") & "|" & Reader("insid") & "|" & Reader("main") & "|" & Reader("pay") & "|" & Reader("referin") & "|" & Reader("refinhos") & "|" & Reader("referout") & "|" & Reader("refouhos") & "|" & Reader("d_update") & "|" & Reader("clinic") & "|" & Reader("service_type") & "|" & Reader("cost") & "|" & Reader("cid")
                objWriter_service.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_service.Close()
        End If
        ProgressBar1.Value = 3
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม DIAG "
        Label4.Refresh()
        ' The diagnosis stage uses the plain single-table filter even though its rows carry the
        ' same five matching columns as service.
        If TbDiag.ToUpper = "DIAG.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/diag.txt"
            objWriter_diag = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' The nine diag fields include seq, date_serv and clinic. Unlike drug and proced, this
            ' stage is not joined to servicetmp, so a diagnosis is exported whether or not a
            ' matching service row exists.
            objWriter_diag.WriteLine("pcucode|pid|seq|date_serv|diagtype|diagcode|d_update|clinic|cid")
            Application.DoEvents()
            sql = "select * from diagtmp where diagtmp.id not in(select error_diag.id from error_diag where error_diag.filename = @filename and error_diag.err_code not like 'CID CHECK' group by error_diag.id) and diagtmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("diagtype") & "|" & Reader("diagcode") & "|" & Reader("d_update") & "|" & Reader("clinic") & "|" & Reader("cid")
                objWriter_diag.WriteLine(Line)

            End While
            Reader.Close()
            objWriter_diag.Close()
        End If
        ProgressBar1.Value = 4
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม DRUG "
        Label4.Refresh()
        If TbDrug.ToUpper = "DRUG.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/drug.txt"
            ' drug.txt has 15 fields. Its header lists the drugtmp columns in the same order the
            ' row line reads them.
            objWriter_drug = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            objWriter_drug.WriteLine("pcucode|pid|seq|date_serv|did|amount|drugpric|drugcost|dname|didstd|unit|unit_packing|d_update|clinic|cid")
            Application.DoEvents()
            ' Drug rows are exported only when a service row in the same batch matches on all five
            ' of pcucode, pid, seq, date_serv and clinic. A drug with no matching service is
            ' dropped. If several service rows match, DISTINCT writes the drug line once. b.*
            ' keeps the output columns from drugtmp only.
            sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id not in (SELECT id FROM error_drug where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            ' The single @filename parameter is bound wherever it appears in the join query: in
            ' the error subquery, in a.filename and in b.filename.
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' Every value comes from the b side, drugtmp, by column name. Renaming or removing
                ' a drugtmp column makes this line fail at run time, not at compile time.
                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("did") & "|" & Reader("amount") & "|" & Reader("drugpric") & "|" & Reader("drugcost") & "|" & Reader("dname") & "|" & Reader("didstd") & "|" & Reader("unit") & "|" & Reader("unit_packing") & "|" & Reader("d_update") & "|" & Reader("clinic") & "|" & Reader("cid")
                objWriter_drug.WriteLine(Line)


            End While
            Reader.Close()
            ' The drug writer is closed only after its reader has been drained, so drug.txt holds
            ' the complete de-duplicated result.
            objWriter_drug.Close()
        End If
        ProgressBar1.Value = 5
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม PROCED "
        Label4.Refresh()
        If TbProced.ToUpper = "PROCED.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/proced.txt"
            objWriter_proced = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' proced.txt puts serv_per between clinic and cid. The row line must keep serv_per in
            ' that same position.
            objWriter_proced.WriteLine("pcucode|pid|seq|date_serv|proced|servpric|d_update|clinic|serv_per|cid")
            Application.DoEvents()
            ' This uses the same five-column join to servicetmp as the drug export. A procedure
            ' with no matching service in this batch is dropped, and extra matching service rows
            ' do not repeat the procedure line.
            sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id not in (SELECT id FROM error_proced where filename = @filename and err_code not like 'CID CHECK' group by id) and a.filename = @filename and b.filename = @filename "
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' The ten values are taken from procedtmp through b.*, in the same order as the
                ' header just above.
                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("proced") & "|" & Reader("servpric") & "|" & Reader("d_update") & "|" & Reader("clinic") & "|" & Reader("serv_per") & "|" & Reader("cid")
                objWriter_proced.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_proced.Close()
        End If
        ProgressBar1.Value = 6
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม EPI "
        Label4.Refresh()
        ' EPI is the first of several stages whose header and row columns are written in upper
        ' case. The header text goes into the file exactly as written here.
        If TbEpi.ToUpper = "EPI.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/epi.txt"
            objWriter_epi = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' epi.txt has eight fields and no clinic column, so it matches none of the five-column
            ' service key used by drug and proced.
            objWriter_epi.WriteLine("PCUCODE|PID|SEQ|DATE_SERV|VCCTYPE|VCCPLACE|D_UPDATE|CID")
            Application.DoEvents()
            ' This is the single-table filter again, checked against error_epi for this batch
            ' only. Errors recorded under another filename do not exclude a row.
            sql = "select * from epitmp where epitmp.id not in(select error_epi.id from error_epi where error_epi.filename = @filename and error_epi.err_code not like 'CID CHECK' group by error_epi.id) and epitmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("PCUCODE") & "|" & Reader("PID") & "|" & Reader("SEQ") & "|" & Reader("DATE_SERV") & "|" & Reader("VCCTYPE") & "|" & Reader("VCCPLACE") & "|" & Reader("D_UPDATE") & "|" & Reader("CID")
                objWriter_epi.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_epi.Close()
        End If
        ProgressBar1.Value = 7
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม FP "
        Label4.Refresh()
        ' A TbFp value that does not match skips only fp.txt. The progress bar still moves and the
        ' later stages still run.
        If TbFp.ToUpper = "FP.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/fp.txt"
            objWriter_fp = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' fp.txt has ten fields. DID and AMOUNT sit between FPTYPE and FPPLACE, and the row
            ' line reads them in that order.
            objWriter_fp.WriteLine("PCUCODE|PID|SEQ|DATE_SERV|FPTYPE|DID|AMOUNT|FPPLACE|D_UPDATE|CID")
            Application.DoEvents()
            sql = "select * from fptmp where fptmp.id not in(select error_fp.id from error_fp where error_fp.filename = @filename and error_fp.err_code not like 'CID CHECK' group by error_fp.id) and fptmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("PCUCODE") & "|" & Reader("PID") & "|" & Reader("SEQ") & "|" & Reader("DATE_SERV") & "|" & Reader("FPTYPE") & "|" & Reader("DID") & "|" & Reader("AMOUNT") & "|" & Reader("FPPLACE") & "|" & Reader("D_UPDATE") & "|" & Reader("CID")
                objWriter_fp.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_fp.Close()
        End If
        ProgressBar1.Value = 8
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม ANC "
        Label4.Refresh()
        ' The ANC stage is gated on TbAnc in the same case-insensitive way, and writes nothing
        ' when the name does not match.
        If TbAnc.ToUpper = "ANC.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/anc.txt"
            objWriter_anc = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' anc.txt has eleven fields, ending with D_UPDATE and then CID.
            objWriter_anc.WriteLine("PCUCODE|PID|SEQ|DATE_SERV|APLACE|GRAVIDA|ANCNO|GA|ANCRES|D_UPDATE|CID")
            Application.DoEvents()
            sql = "select * from anctmp where anctmp.id not in(select error_anc.id from error_anc where error_anc.filename = @filename and error_anc.err_code not like 'CID CHECK' group by error_anc.id) and anctmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' Columns are read with the same upper-case names as the header, one value per
                ' header name.
                Line = Reader("PCUCODE") & "|" & Reader("PID") & "|" & Reader("SEQ") & "|" & Reader("DATE_SERV") & "|" & Reader("APLACE") & "|" & Reader("GRAVIDA") & "|" & Reader("ANCNO") & "|" & Reader("GA") & "|" & Reader("ANCRES") & "|" & Reader("D_UPDATE") & "|" & Reader("CID")
                objWriter_anc.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_anc.Close()
        End If
        ProgressBar1.Value = 9
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม MCH "
        Label4.Refresh()
        If TbMch.ToUpper = "MCH.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/mch.txt"
            objWriter_mch = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' mch.txt has no SEQ or DATE_SERV column. Its 29 fields run from PCUCODE to CID, and
            ' the row line reads mchtmp columns one for one in that order.
            objWriter_mch.WriteLine("PCUCODE|PID|GRAVIDA|LMP|EDC|VDRL_RS|HB_RS|HIV_RS|DATEHCT|HCT_RS|THALASS|DENTAL|TCARIES|TARTAR|GUMINF|BDATE|BRESULT|BPLACE|BHOSP|BTYPE|BDOCTOR|LBORN|SBORN|PPCARE1|PPCARE2|PPCARE3|PPRES|D_UPDATE|CID")
            Application.DoEvents()
            sql = "select * from mchtmp where mchtmp.id not in(select error_mch.id from error_mch where error_mch.filename = @filename and error_mch.err_code not like 'CID CHECK' group by error_mch.id) and mchtmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' With 29 concatenated values this is the longest row. Any column added to the
                ' header must be added here in the same position.
                Line = Reader("PCUCODE") & "|" & Reader("PID") & "|" & Reader("GRAVIDA") & "|" & Reader("LMP") & "|" & Reader("EDC") & "|" & Reader("VDRL_RS") & "|" & Reader("HB_RS") & "|" & Reader("HIV_RS") & "|" & Reader("DATEHCT") & "|" & Reader("HCT_RS") & "|" & Reader("THALASS") & "|" & Reader("DENTAL") & "|" & Reader("TCARIES") & "|" & Reader("TARTAR") & "|" & Reader("GUMINF") & "|" & Reader("BDATE") & "|" & Reader("BRESULT") & "|" & Reader("BPLACE") & "|" & Reader("BHOSP") & "|" & Reader("BTYPE") & "|" & Reader("BDOCTOR") & "|" & Reader("LBORN") & "|" & Reader("SBORN") & "|" & Reader("PPCARE1") & "|" & Reader("PPCARE2") & "|" & Reader("PPCARE3") & "|" & Reader("PPRES") & "|" & Reader("D_UPDATE") & "|" & Reader("CID")
                objWriter_mch.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_mch.Close()
        End If
        ProgressBar1.Value = 10
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม PP "
        Label4.Refresh()
        If TbPp.ToUpper = "PP.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/pp.txt"
            objWriter_pp = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' pp.txt has 18 fields with MPID in third place, directly after PID. The row line
            ' reads MPID at the same position.
            objWriter_pp.WriteLine("PCUCODE|PID|MPID|GRAVIDA|BDATE|BPLACE|BHOSP|BTYPE|BDOCTOR|BWEIGHT|ASPHYXIA|VITK|BCARE1|BCARE2|BCARE3|BCRES|D_UPDATE|CID")
            Application.DoEvents()
            sql = "select * from pptmp where pptmp.id not in(select error_pp.id from error_pp where error_pp.filename = @filename and error_pp.err_code not like 'CID CHECK' group by error_pp.id) and pptmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("PCUCODE") & "|" & Reader("PID") & "|" & Reader("MPID") & "|" & Reader("GRAVIDA") & "|" & Reader("BDATE") & "|" & Reader("BPLACE") & "|" & Reader("BHOSP") & "|" & Reader("BTYPE") & "|" & Reader("BDOCTOR") & "|" & Reader("BWEIGHT") & "|" & Reader("ASPHYXIA") & "|" & Reader("VITK") & "|" & Reader("BCARE1") & "|" & Reader("BCARE2") & "|" & Reader("BCARE3") & "|" & Reader("BCRES") & "|" & Reader("D_UPDATE") & "|" & Reader("CID")
                objWriter_pp.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_pp.Close()
        End If
        ProgressBar1.Value = 11
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม CHRONIC "
        Label4.Refresh()
        ' The chronic stage is gated on TbChronic and writes nothing when the name does not match.
        If TbChronic.ToUpper = "CHRONIC.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/chronic.txt"
            objWriter_chronic = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' chronic.txt follows person.txt's layout of pcucode, cid, pid first. It has eight
            ' fields and no seq or date_serv.
            objWriter_chronic.WriteLine("pcucode|cid|pid|datedx|chronic|datedis|typedis|d_update")
            Application.DoEvents()
            sql = "select * from chronictmp where chronictmp.id not in(select error_chronic.id from error_chronic where error_chronic.filename = @filename and error_chronic.err_code not like 'CID CHECK' group by error_chronic.id) and chronictmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' cid is read second here, matching the header, rather than last as in the
                ' service-linked files.
                Line = Reader("pcucode") & "|" & Reader("cid") & "|" & Reader("pid") & "|" & Reader("datedx") & "|" & Reader("chronic") & "|" & Reader("datedis") & "|" & Reader("typedis") & "|" & Reader("d_update")
                objWriter_chronic.WriteLine(Line)

            End While
            Reader.Close()
            objWriter_chronic.Close()
        End If
        ProgressBar1.Value = 12
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม SURVEIL "
        Label4.Refresh()
        ' The surveil stage is gated on TbSurveil and is skipped entirely when the name does not
        ' match.
        If TbSurveil.ToUpper = "SURVEIL.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/surveil.txt"
            objWriter_surveil = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' surveil.txt has 18 fields, with cid second and d_update last. The ill-prefixed
            ' location columns keep the same order in the row line.
            objWriter_surveil.WriteLine("pcucode|cid|pid|seq|date_serv|diagcode|code506|illdate|illhouse|illvill|illtamb|illampu|illchan|ptstat|date_death|complica|organism|d_update")
            Application.DoEvents()
            sql = "select * from surveiltmp where surveiltmp.id not in(select error_surveil.id from error_surveil where error_surveil.filename = @filename and error_surveil.err_code not like 'CID CHECK' group by error_surveil.id) and surveiltmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' The values are read in the header's order, 18 in all, from surveiltmp.
                Line = Reader("pcucode") & "|" & Reader("cid") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("diagcode") & "|" & Reader("code506") & "|" & Reader("illdate") & "|" & Reader("illhouse") & "|" & Reader("illvill") & "|" & Reader("illtamb") & "|" & Reader("illampu") & "|" & Reader("illchan") & "|" & Reader("ptstat") & "|" & Reader("date_death") & "|" & Reader("complica") & "|" & Reader("organism") & "|" & Reader("d_update")
                objWriter_surveil.WriteLine(Line)

            End While
            Reader.Close()
            objWriter_surveil.Close()
        End If
        ProgressBar1.Value = 13
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม NUTRI "
        Label4.Refresh()
        If TbNutri.ToUpper = "NUTRI.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/nutri.txt"
            objWriter_nutri = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' nutri.txt has ten fields. The row line reads agemonth, weight, height and nlevel in
            ' that order, between date_serv and d_update.
            objWriter_nutri.WriteLine("pcucode|pid|seq|date_serv|agemonth|weight|height|nlevel|d_update|cid")
            Application.DoEvents()
            sql = "select * from nutritmp where nutritmp.id not in(select error_nutri.id from error_nutri where error_nutri.filename = @filename and error_nutri.err_code not like 'CID CHECK' group by error_nutri.id) and nutritmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("agemonth") & "|" & Reader("weight") & "|" & Reader("height") & "|" & Reader("nlevel") & "|" & Reader("d_update") & "|" & Reader("cid")
                ' Each nutri row becomes one line, and the loop ends when Read returns False.
                objWriter_nutri.WriteLine(Line)
            End While
            Reader.Close()
            objWriter_nutri.Close()
        End If
        ProgressBar1.Value = 14
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม DEATH "
        Label4.Refresh()
        If TbDeath.ToUpper = "DEATH.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/death.txt"
            objWriter_death = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' death.txt ends with PREGNANCY, not CID. CID is the second of its 13 fields.
            objWriter_death.WriteLine("PCUCODE|CID|PID|DDEATH|CDEATH_A|CDEATH_B|CDEATH_C|CDEATH_D|ODISEASE|CDEATH|PDEATH|D_UPDATE|PREGNANCY")
            Application.DoEvents()
            sql = "select * from deathtmp where deathtmp.id not in(select error_death.id from error_death where error_death.filename = @filename and error_death.err_code not like 'CID CHECK' group by error_death.id) and deathtmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' The four CDEATH_A to CDEATH_D values come before ODISEASE and CDEATH, exactly as
                ' the header lists them.
                Line = Reader("PCUCODE") & "|" & Reader("CID") & "|" & Reader("PID") & "|" & Reader("DDEATH") & "|" & Reader("CDEATH_A") & "|" & Reader("CDEATH_B") & "|" & Reader("CDEATH_C") & "|" & Reader("CDEATH_D") & "|" & Reader("ODISEASE") & "|" & Reader("CDEATH") & "|" & Reader("PDEATH") & "|" & Reader("D_UPDATE") & "|" & Reader("PREGNANCY")
                objWriter_death.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_death.Close()
        End If
        ProgressBar1.Value = 15
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม NCDSCREEN "
        Label4.Refresh()
        If TbNcdscreen.ToUpper = "NCDSCREEN.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/ncdscreen.txt"
            objWriter_ncdscreen = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' ncdscreen.txt uses DATE_EXAM where other files have DATE_SERV, and the row line
            ' reads DATE_EXAM from ncdscreentmp. It has 21 fields.
            objWriter_ncdscreen.WriteLine("PCUCODE|PID|SEQ|DATE_EXAM|SERVPLACE|SMOKE|ALCOHOL|DMFAMILY|HTFAMILY|WEIGHT|HEIGHT|WAIST_CM|BPH_1|BPL_1|BPH_2|BPL_2|BSLEVEL|BSTEST|SCRPLACE|D_UPDATE|CID")
            Application.DoEvents()
            sql = "select * from ncdscreentmp where ncdscreentmp.id not in(select error_ncdscreen.id from error_ncdscreen where error_ncdscreen.filename = @filename and error_ncdscreen.err_code not like 'CID CHECK' group by error_ncdscreen.id) and ncdscreentmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                ' The two blood-pressure pairs are written in the order BPH_1, BPL_1, BPH_2,
                ' BPL_2, matching the header.
                Line = Reader("PCUCODE") & "|" & Reader("PID") & "|" & Reader("SEQ") & "|" & Reader("DATE_EXAM") & "|" & Reader("SERVPLACE") & "|" & Reader("SMOKE") & "|" & Reader("ALCOHOL") & "|" & Reader("DMFAMILY") & "|" & Reader("HTFAMILY") & "|" & Reader("WEIGHT") & "|" & Reader("HEIGHT") & "|" & Reader("WAIST_CM") & "|" & Reader("BPH_1") & "|" & Reader("BPL_1") & "|" & Reader("BPH_2") & "|" & Reader("BPL_2") & "|" & Reader("BSLEVEL") & "|" & Reader("BSTEST") & "|" & Reader("SCRPLACE") & "|" & Reader("D_UPDATE") & "|" & Reader("CID")
                objWriter_ncdscreen.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_ncdscreen.Close()
        End If
        ProgressBar1.Value = 16
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม CHRONICFU "
        Label4.Refresh()
        If TbChronicfu.ToUpper = "CHRONICFU.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/chronicfu.txt"
            objWriter_chronicfu = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' The header mixes SEQ in upper case with lower-case names, and it is written to the
            ' file exactly as shown. The row line reads seq. There are 13 fields.
            objWriter_chronicfu.WriteLine("pcucode|pid|SEQ|date_serv|weight|height|waist_cm|sbp|dbp|foot|retina|d_update|cid")
            Application.DoEvents()
            sql = "select * from chronicfutmp where chronicfutmp.id not in(select error_chronicfu.id from error_chronicfu where error_chronicfu.filename = @filename and error_chronicfu.err_code not like 'CID CHECK' group by error_chronicfu.id) and chronicfutmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("weight") & "|" & Reader("height") & "|" & Reader("waist_cm") & "|" & Reader("sbp") & "|" & Reader("dbp") & "|" & Reader("foot") & "|" & Reader("retina") & "|" & Reader("d_update") & "|" & Reader("cid")
                objWriter_chronicfu.WriteLine(Line)


            End While
            Reader.Close()
            objWriter_chronicfu.Close()
        End If
        ' This is the last stage, so the bar reaches its Maximum here, before labfu.txt has been
        ' written.
        ProgressBar1.Value = 17
        Label4.Text = "กำลังส่งออกข้อมูล --> แฟ้ม LABFU "
        Label4.Refresh()
        If TbLabfu.ToUpper = "LABFU.TXT" Then

            Line = ""
            File = sPath & "/" & Mid(File_check, 1, 10) & DateProcess & "/" & Mid(File_check, 1, 10) & DateProcess & "/labfu.txt"
            objWriter_labfu = New System.IO.StreamWriter(File, first, System.Text.Encoding.GetEncoding(874))
            ' labfu.txt has eight fields: LABTEST and LABRESULT come between DATE_SERV and
            ' D_UPDATE.
            objWriter_labfu.WriteLine("pcucode|pid|SEQ|DATE_SERV|LABTEST|LABRESULT|D_UPDATE|cid")
            Application.DoEvents()
            sql = "select * from labfutmp where labfutmp.id not in(select error_labfu.id from error_labfu where error_labfu.filename = @filename and error_labfu.err_code not like 'CID CHECK' group by error_labfu.id) and labfutmp.filename = @filename"
            Command = New MySqlCommand(sql, conn)
            Command.Parameters.AddWithValue("@filename", File_check & ".zip")
            Command.CommandTimeout = 0
            Reader = Command.ExecuteReader
            Me.Cursor = Cursors.WaitCursor

            While Reader.Read

                Line = Reader("pcucode") & "|" & Reader("pid") & "|" & Reader("seq") & "|" & Reader("date_serv") & "|" & Reader("LABTEST") & "|" & Reader("LABRESULT") & "|" & Reader("D_UPDATE") & "|" & Reader("cid")
                objWriter_labfu.WriteLine(Line)


            End While
            Reader.Close()
            ' After this writer is closed, every file in the folder has been flushed, so zipping
            ' can begin.
            objWriter_labfu.Close()
        End If

        ' AddDirectory is given the outer folder, so the archive holds the inner folder of the
        ' same name with the text files in it. The zip is saved beside the outer folder, directly
        ' in the chosen path, as the folder name plus ".zip". Backslashes are used here and
        ' forward slashes above, and Windows accepts both.
        Dim zip1 As New ZipFile
        Try
            zip1.AddDirectory(sPath & "\" & Mid(File_check, 1, 10) & DateProcess)
            zip1.Save(sPath & "\" & Mid(File_check, 1, 10) & DateProcess & ".zip")
        Finally
            If (Not zip1 Is Nothing) Then
                ' Dispose runs in Finally, so the ZipFile is released even when AddDirectory or
                ' Save throws.
                zip1.Dispose()
            End If
        End Try
        ' The folder is deleted only after Save returns, and Directory.Delete with True removes it
        ' recursively with every text file in it, leaving the zip as the only output. If
        ' AddDirectory or Save throws, control leaves the handler before this point and the text
        ' files stay on disk.
        If System.IO.Directory.Exists(sPath & "\" & Mid(File_check, 1, 10) & DateProcess) = True Then
            Directory.Delete(sPath & "\" & Mid(File_check, 1, 10) & DateProcess, True)
        End If
        ' The message shows the full path of the saved zip, built from the same sPath, prefix and
        ' stamp used when the zip was saved.
        MsgBox(" ส่งออกข้อมูลเรียบร้อยแล้ว" & vbCrLf & " โดยไฟล์ zip ทั้งหมดถูกส่งออกไปไว้ที่ " & sPath & "\" & Mid(File_check, 1, 10) & DateProcess & ".zip", MsgBoxStyle.OkOnly, "Complete")
        Panel1.Visible = False
        ProgressBar1.Visible = False
        Label4.Visible = False
        ' The cursor goes back to the arrow only after the user has dismissed the message box.
        Me.Cursor = Cursors.Arrow
    End Sub
End Class
