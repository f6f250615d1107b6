Imports System.Text
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.IO.StreamWriter
Imports Ionic.Zip
Imports System.Data.SqlClient
Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handler for btnXML. It exports every record from the submission named by File_check that has
    ''' at least one validation error other than 'CID CHECK'. It writes eighteen data files (OP,
    ''' REFER, DIAG, DRUG, PROCED, PERSON, EPI, FP, ANC, MCH, PP, CHRONIC, SURVEIL, NUTRI, DEATH,
    ''' NCDSCREEN, CHRONICFU, LABFU), each with its own XSL stylesheet, then zips the folder and
    ''' deletes the unzipped copy. Everything runs on the UI thread with no Try block. An exception
    ''' from any query or write stops the handler where it is and leaves the wait cursor, the
    ''' progress panel and the partly written folder in place.
    ''' </summary>
    Private Sub btnXML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnXML.Click
        ' NUMROW counter. It is set back to 0 before each data file, so numbering restarts at 1 in
        ' every file and counts written rows, not record ids.
        Dim fnumber As Long
        ' dt is a String, not a DataTable. It holds the markup of the single ROW element being
        ' built. Each loop assigns "<ROW>" to it before appending fields, so nothing from the
        ' previous record survives into the next line written.
        Dim dt As String
        ' One writer variable serves every stylesheet and data file in turn. Each new StreamWriter
        ' is assigned only after Close on the previous one. Assigning first would leave the
        ' earlier file open with its last buffered text unwritten.
        Dim sw As System.IO.StreamWriter
        ' Set once and never changed, so every file in the export is opened the same way.
        Dim chk1 As Boolean
        ' Receives the folder chosen in the dialog and is copied into path. Only path is read
        ' after this.
        Dim path_ As String
        ' fn always names the file currently open in sw. The template path and then the data path
        ' are assigned to it in turn, which is why each ReplaceString call, made after the data
        ' file closes, receives the data file and never the stylesheet. treatCode collects one
        ' record's error codes.
        Dim treatCode, path, fn As String
        ' sql1 is the per-record error-code query and sql3 the drug-name query; both run on conn1.
        ' drugName is filled only in the DRUG loop.
        Dim drugName, sql1, sql3 As String
        ' The picked folder is only the parent. The export makes its own rep_f21_ subfolder inside
        ' it and puts nothing else there but the final zip.
        Dim ds As New FolderBrowserDialog()
        ' ShowDialog is modal, so nothing below runs until the dialog has been closed.
        ds.ShowDialog()
        ' Read once; the dialog is not consulted again.
        path_ = ds.SelectedPath
        ' path is the base of every name built below: the working folder, the zip and the path
        ' shown in the closing message.
        path = path_
        ' chk1 is the append flag for every StreamWriter in this handler. The folder has just been
        ' created, so each file normally starts empty. If a file of the same name already existed,
        ' the new text would follow the old and the file would end up with two XML declarations.
        chk1 = True
        Dim Founderror1, idpatient As String
        Dim Founderror2, Founderror3, Founderror4, Founderror5, Founderror6, Founderror7 As String
        Dim Founderror8, Founderror9, Founderror10, Founderror11, Founderror12, Founderror13, Founderror14, Founderror15, Founderror16 As String
        idpatient = "no"
        Founderror1 = "no"
        Founderror2 = "no"
        Founderror3 = "no"
        Founderror4 = "no"
        Founderror5 = "no"
        Founderror6 = "no"
        Founderror7 = "no"
        Founderror8 = "no"
        Founderror9 = "no"
        Founderror10 = "no"
        Founderror11 = "no"
        Founderror12 = "no"
        Founderror13 = "no"
        Founderror14 = "no"
        Founderror15 = "no"
        Founderror16 = "no"
        ' A new FolderBrowserDialog starts with an empty SelectedPath, and Cancel leaves it empty.
        ' This test is therefore what stops a cancelled pick; the DialogResult from ShowDialog is
        ' never read. It runs before any control, the cursor or the disk is touched, so returning
        ' here leaves nothing to undo.
        If path = "" Then
            ' The handler's only early exit. Past this point the run either reaches the message
            ' box at the end or stops on an exception.
            Exit Sub
        End If
        ' Panel1, ProgressBar1 and Label4 stay visible for the whole export. They are hidden again
        ' only after the closing message box has been dismissed.
        Panel1.Visible = True
        ProgressBar1.Visible = True
        Label4.Visible = True
        ' ProgressBar1.Value runs from 1 to 19 over the export. ProgressBar1's Minimum and Maximum
        ' must cover that range, because setting Value outside it throws
        ' ArgumentOutOfRangeException.
        ProgressBar1.Value = 1
        ' Each category sets this label to the same progress text followed by its own file name,
        ' before its stylesheet is written. OP comes first.
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม OP "
        ' The handler runs on the UI thread and never yields to the message loop. The label shows
        ' its new text only because of Refresh; without it, the text would not change until the
        ' handler ends.
        Label4.Refresh()

        ' The arrow cursor is restored only at the very end. Nothing resets it if an exception
        ' stops the handler earlier.
        Me.Cursor = Cursors.WaitCursor

        ' The result is fourteen digits: four-digit year, then two digits each for month, day,
        ' hour, minute and second. "HH" is the 24-hour hour, so 3:07:09 in the afternoon gives the
        ' digits 150709. The same string names both the working folder and the final zip.
        Dim filenumber As String = Format(Now, "yyyyMMddHHmmss")

        ' StreamWriter does not create missing folders, so both the working folder and its
        ' template subfolder must exist before the first writer opens.
        My.Computer.FileSystem.CreateDirectory(path & "/rep_f21_" & filenumber)
        ' My.Computer.FileSystem.CreateDirectory does not fail when the folder already exists. Two
        ' exports started within the same second get the same filenumber and therefore share one
        ' folder.
        My.Computer.FileSystem.CreateDirectory(path & "/rep_f21_" & filenumber & "/template")


        '-------------template------------------------------op.xml
        fn = path & "/rep_f21_" & filenumber & "/template/optemplate.xsl"
        ' All thirty-six writers in this handler use this same constructor: append mode from chk1
        ' and code page 874. Changing the encoding or the write mode means changing every one of
        ' them.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' The declared windows-874 and the writer's code page 874 describe the same bytes. A
        ' browser decodes the file by this declaration, so changing one without the other garbles
        ' the Thai text.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' The stylesheet matches the ROWSET root and emits one HTML table row per ROW child. Each
        ' xsl:value-of below names an element the data loop writes. A name that matches nothing
        ' gives an empty cell, not an error, so a misspelt tag on either side shows up only as a
        ' blank column.
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        ' The single template matches the ROWSET root that every data file opens with. XML names
        ' are case-sensitive, so a root spelt any other way produces no page.
        sw.WriteLine("<xsl:template match='ROWSET'>")
        ' The output is HTML, so a browser opening op.xml shows a table instead of raw elements.
        sw.WriteLine("<html>")
        ' The title carries the category name. All eighteen stylesheets are written with these
        ' same lines and differ only in this title and their column lists.
        sw.WriteLine("<title>OP</title>")
        ' All styling is inline. No separate CSS file is written, so the look travels with the
        ' .xsl file inside the zip.
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        ' The table draws only its left and top edges, and each cell draws its own right and
        ' bottom edges. With cellspacing 0 these meet as a single-line grid.
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        ' This heading row is written once, outside the for-each, so it appears a single time
        ' above all data rows.
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        ' Heading cells are literal text. Their order must match the value-of cells in the
        ' for-each cell for cell, or headings stand over the wrong values.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        ' SERV_TYPE holds a fixed label per file, here OP. The loop writes it as a literal; it is
        ' not read from the database.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        ' CheckFile compares PCUCODE with ses_hmain. A mismatch is what SE01 in the CODE_ID column
        ' reports.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CLINIC</td>")
        ' PRICE through SERVICE_TYPE are servicetmp columns, written exactly as the loop reads
        ' them with no formatting.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PRICE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PAY</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFERIN</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFINHOS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFEROUT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFOUHOS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERVICE_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        ' CODE_ID shows every error code of the record as one comma-ended list, for example
        ' "SE01,RF01,".
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Closes the heading row. The sixteen headings above match the sixteen value cells below.
        sw.WriteLine("</tr>")
        ' for-each visits ROW elements in document order, which is NUMROW order.
        sw.WriteLine("<xsl:for-each select='ROW'>")
        ' Each ROW element produces one HTML row.
        sw.WriteLine("<tr>")
        ' select='NUMROW' is resolved against the ROW currently being visited, not against the
        ' document root.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CLINIC' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PRICE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PAY' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFERIN' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFINHOS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFEROUT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFOUHOS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERVICE_TYPE' /></td>")
        ' CID is the value CheckFile passed to ChkCID. A failure there is the 'CID CHECK' code
        ' that can appear in CODE_ID next to it.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        ' Closes the per-row loop. Everything written after this line appears once, after the last
        ' row.
        sw.WriteLine("</xsl:for-each>")
        ' The closing tags below mirror the opening ones in reverse. The .xsl must itself be
        ' well-formed XML, so one dropped or misordered tag stops the browser from applying it at
        ' all.
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        ' Last line of the stylesheet; Close follows directly.
        sw.WriteLine("</xsl:stylesheet>")
        ' Close flushes the buffered text. Without it the stylesheet could be cut short, because
        ' sw is reassigned to the data file on the next lines.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/op.xml"
        ' Opened only after optemplate.xsl has been closed. fn now names op.xml, and it keeps that
        ' value until ReplaceString has used it.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Values read from the database pass through the same 874 encoder, so any character that
        ' code page cannot represent is not stored as itself.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' The href is resolved relative to op.xml, so optemplate.xsl must stay in a template
        ' subfolder next to it. Both the working folder and the zip keep that layout.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/optemplate.xsl""?>")
        ' ROWSET is closed only after the loop. If a query or read throws partway through, the
        ' file is left without its closing tag.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------op
        fnumber = 0
        ' The subquery keeps the id of every record with at least one error row other than 'CID
        ' CHECK'. With no wildcard, NOT LIKE compares the whole code, the same as inequality under
        ' the column's collation. GROUP BY id turns three error rows for one record into a single
        ' id, so the join returns each failing service row once. A record whose only error is 'CID
        ' CHECK' is not written to op.xml. Both the error rows and the service rows are limited to
        ' the same filename, so rows loaded under another file name never join in.
        sql = "select a.* from servicetmp a inner join (select id from error_service where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' The outer query for each category goes on conn and holds it until Reader.Close. Per-row
        ' lookups go on conn1. Moving a lookup onto conn, or the outer query onto conn1, breaks
        ' the loop at its first row.
        Command = New MySqlCommand(sql, conn)
        ' The filename column holds File_check with ".zip" appended. The same expression is
        ' repeated in every outer query and every lookup, and they must all agree for rows to
        ' match.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        ' 0 turns off the command timeout, so a slow query on a large submission holds the form
        ' for as long as it runs.
        Command.CommandTimeout = 0
        ' Reader holds conn until Reader.Close below. No other command may execute on conn in
        ' between.
        Reader = Command.ExecuteReader()


        ' There is no ORDER BY, so the row order, and with it NUMROW, follows whatever order the
        ' server returns.
        While Reader.Read

            ' Reset for each row. Without this, codes from earlier records would carry into later
            ' CODE_ID cells.
            treatCode = ""
            ' This lookup has no 'CID CHECK' filter. A record that qualified through another code
            ' still lists 'CID CHECK' in CODE_ID if it has that error as well.
            sql1 = "select err_code from error_service where id = @id and filename = @filename"
            ' A new command for each row, so its parameter collection starts empty and the two
            ' AddWithValue calls below never accumulate across rows.
            command1 = New MySqlCommand(sql1, conn1)
            ' This is servicetmp's id, the same value CheckFile copies into error_service.id for
            ' each fault it records.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            ' Without this condition, error rows stored under the same id for another submission
            ' would join the list.
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            ' This lookup runs on conn1 because Reader is still open on conn. MySQL Connector/NET
            ' allows only one open data reader per connection, so running it on conn here would
            ' throw. Every category loop below keeps the same split: the outer query on conn, the
            ' per-row lookups on conn1.
            reader2 = command1.ExecuteReader()
            ' For a record whose error rows are SE01 and RF02, this loop runs twice and treatCode
            ' becomes "SE01,RF02,".
            While reader2.Read
                ' Each code is followed by a comma, so codes X and Y give "X,Y," and a single code
                ' gives "X,". The outer query only returns ids that have at least one error row
                ' for this filename. This lookup reads the same table with the same id and
                ' filename, so the list is never empty. There is no ORDER BY, so the codes come in
                ' whatever order the server returns them.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' This must close before the next ExecuteReader on conn1, which comes with the next
            ' outer row.
            reader2.Close()
            ' Incremented just before the row is built, so the first row is 1 and the last equals
            ' the number of rows in the file.
            fnumber += 1
            ' Assigning rather than appending discards the previous record's markup.
            dt = "<ROW>"
            ' Field values are written into the markup unescaped, so the file is well-formed only
            ' while no value contains <, > or &. The apostrophe after <PCUCODE> and the one before
            ' </CID> are part of the element text at this point. COST is written into each row,
            ' but optemplate.xsl has no COST column, so it appears in the raw XML and not in the
            ' browser table.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>OP</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><CLINIC>" & Reader.Item("clinic") & "</CLINIC>" & _
            "<PRICE>" & Reader.Item("price") & "</PRICE><PAY>" & Reader.Item("pay") & "</PAY><REFERIN>" & Reader.Item("referin") & "</REFERIN><REFINHOS>" & Reader.Item("refinhos") & "</REFINHOS>" & _
            "<REFEROUT>" & Reader.Item("referout") & "</REFEROUT><REFOUHOS>" & Reader.Item("refouhos") & "</REFOUHOS><SERVICE_TYPE>" & Reader.Item("service_type") & "</SERVICE_TYPE><COST>" & Reader.Item("cost") & "</COST>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            ' The ROW opened above is closed here, before the line is written.
            dt = dt & "</ROW>"
            ' One ROW per line, so the data file holds one line per exported record between the
            ' ROWSET tags.
            sw.WriteLine(dt)
        End While
        ' Releases conn so the next category's query can run on it.
        Reader.Close()
        ' Written only after the loop. With no qualifying records, op.xml still gets an empty
        ' ROWSET, and the browser shows just the heading row.
        sw.WriteLine("</ROWSET>")

        ' Closing first puts the whole file, including the closing ROWSET tag, on disk before its
        ' path is handed to ReplaceString.
        sw.Close()
        ' Only data files are passed to ReplaceString, with an apostrophe and an empty string. The
        ' .xsl files are left as written.
        ReplaceString(fn, "'", "")

        ' The label names the category about to be written, not the one just finished.
        ProgressBar1.Value = 2
        ' REFER is the second of the eighteen files. This text stays up while refertemplate.xsl
        ' and refer.xml are written.
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม REFER "
        ' The loop below never yields, so this repaint is the last label change until DIAG starts.
        Label4.Refresh()


        'ส่งออก refer.xml
        '-------------------------------------------------
        '-------------template------------------------------refer.xml
        fn = path & "/rep_f21_" & filenumber & "/template/refertemplate.xsl"
        ' refertemplate.xsl has the same columns as optemplate.xsl, because both files are built
        ' from servicetmp rows. Only the title differs.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the OP sheet; it must keep matching the writer's code page.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' Apart from this title, the REFER sheet is line for line the same as optemplate.xsl.
        sw.WriteLine("<title>REFER</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        ' NUMROW in refer.xml starts again at 1. It does not continue from op.xml's count.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CLINIC</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PRICE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PAY</td>")
        ' REFERIN and REFINHOS are the pair behind RF01. CheckFile flags a row whose REFERIN is
        ' '1' and whose REFINHOS is not an hmain in the hospital table.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFERIN</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFINHOS</td>")
        ' REFEROUT and REFOUHOS are the pair behind RF02, tested the same way against hospital.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFEROUT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>REFOUHOS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERVICE_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Sixteen headings, the same set and order as OP.
        sw.WriteLine("</tr>")
        ' Same per-row template as the OP stylesheet.
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CLINIC' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PRICE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PAY' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFERIN' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFINHOS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFEROUT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='REFOUHOS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERVICE_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes refertemplate.xsl before fn is pointed at refer.xml.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/refer.xml"
        ' Opens refer.xml in the same working folder as op.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' The href is relative to refer.xml and points at the stylesheet written just above.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/refertemplate.xsl""?>")
        ' The root element the stylesheet's match='ROWSET' expects.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------refer
        fnumber = 0
        ' This reads the same servicetmp rows as op.xml, but the error filter also drops codes
        ' beginning with SE, OP or DX. A service record whose codes all match those prefixes, or
        ' equal 'CID CHECK', appears in op.xml only. A record with any other code is written to
        ' both files, with a NUMROW in each that is counted independently.
        sql = "select a.* from servicetmp a inner join (select id from error_service where err_code not like 'CID CHECK' and err_code not like 'SE%' and err_code not like 'OP%' and err_code not like 'DX%' and filename = @filename group by id) b on a.id = b.id  where a.filename = @filename"
        ' conn is free again because op.xml's Reader was closed before this point.
        Command = New MySqlCommand(sql, conn)
        ' Same filename key as the op.xml query, so both files cover the same submission.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        ' No timeout, as for every outer query in this handler.
        Command.CommandTimeout = 0
        ' Reader is reassigned here. The previous one is already closed, so conn can open a new
        ' one.
        Reader = Command.ExecuteReader()
        ' A service row whose error rows are SE01 and RF01 is returned here, because RF01 passes
        ' every NOT LIKE. A row whose only codes are SE01 and CID CHECK is not returned.
        While Reader.Read

            ' Cleared per record, as in the OP loop.
            treatCode = ""
            ' This code list is not filtered the way the outer query is. CODE_ID here still shows
            ' any SE, OP, DX and 'CID CHECK' codes the record has, not just the codes that put it
            ' in refer.xml.
            sql1 = "select err_code from error_service where id = @id and filename = @filename"
            ' Again on conn1, because Reader still holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' servicetmp's id, the key error_service rows carry.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            ' Same filename key as the outer query.
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            ' Opened only after the previous record's reader2 was closed at the end of the last
            ' pass.
            reader2 = command1.ExecuteReader()
            ' Lists every code the record has. In the example above that is "SE01,RF01,",
            ' including the SE code the outer filter ignored.
            While reader2.Read
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next outer row opens another reader on conn1.
            reader2.Close()
            ' refer.xml's own count: its first row is 1 whatever op.xml reached.
            fnumber += 1
            ' Starts a fresh ROW string for this record.
            dt = "<ROW>"
            ' Apart from the SERV_TYPE text REFER, each row carries the same elements as in
            ' op.xml, including COST, which the stylesheet does not show.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>REFER</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><CLINIC>" & Reader.Item("clinic") & "</CLINIC>" & _
            "<PRICE>" & Reader.Item("price") & "</PRICE><PAY>" & Reader.Item("pay") & "</PAY><REFERIN>" & Reader.Item("referin") & "</REFERIN><REFINHOS>" & Reader.Item("refinhos") & "</REFINHOS>" & _
            "<REFEROUT>" & Reader.Item("referout") & "</REFEROUT><REFOUHOS>" & Reader.Item("refouhos") & "</REFOUHOS><SERVICE_TYPE>" & Reader.Item("service_type") & "</SERVICE_TYPE><COST>" & Reader.Item("cost") & "</COST>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            ' Closes the ROW element.
            dt = dt & "</ROW>"
            ' One line per record.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the DIAG query.
        Reader.Close()
        ' Closes the root. An empty result still gives a valid file with no rows.
        sw.WriteLine("</ROWSET>")

        ' Flushes and closes refer.xml before its path is handed on.
        sw.Close()
        ' Same call as for op.xml, now with refer.xml's path in fn.
        ReplaceString(fn, "'", "")

        ' Step 3 of 19.
        ProgressBar1.Value = 3
        ' Third category: the diagnosis rows.
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม DIAG "
        ' Repaints before diagtemplate.xsl is written.
        Label4.Refresh()

        'ส่งออก diag.xml
        '-------------------------------------------------
        '-------------template------------------------------diag.xml
        fn = path & "/rep_f21_" & filenumber & "/template/diagtemplate.xsl"
        ' fn was set to diagtemplate.xsl just above, so this writer creates the stylesheet, not
        ' the data file.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The DIAG title. The column list is the only other difference from the service sheets.
        sw.WriteLine("<title>DIAG</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' Here CLINIC comes from diagtmp itself. The diag query does not join servicetmp.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CLINIC</td>")
        ' DIAGCODE and DIAGTYPE take the place of the price and referral columns used in the
        ' service files.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DIAGCODE</td>")
        ' CheckFile's reference test for DIAG, DX04, looks only at DIAGCODE and checks it against
        ' the icd10 code list.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DIAGTYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        ' For a diagnosis row, CODE_ID lists its DX codes and possibly CID CHECK, for example
        ' "DX04,".
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Eleven headings, NUMROW through CODE_ID, matching the eleven value cells below.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CLINIC' /></td>")
        ' Must name the same element the loop writes, DIAGCODE. A mismatch leaves the column
        ' blank.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DIAGCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DIAGTYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes diagtemplate.xsl before diag.xml is opened.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/diag.xml"
        ' Opens diag.xml next to op.xml and refer.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at diagtemplate.xsl in the template subfolder.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/diagtemplate.xsl""?>")
        ' The root the DIAG stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------diag
        fnumber = 0
        ' Same pattern as op.xml, applied to diagtmp and error_diag. A diagnosis row is written
        ' once however many error rows it has, and only if at least one of them is not 'CID
        ' CHECK'.
        sql = "select a.* from diagtmp a inner join (select id from error_diag where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, which the REFER loop released.
        Command = New MySqlCommand(sql, conn)
        ' The same submission key as in every other query.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the Reader.Close after the loop.
        Reader = Command.ExecuteReader()
        ' A diagnosis row with several qualifying errors is read once, because the subquery groups
        ' the error rows by id.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' The code lookup must read error_diag, the same table the outer query filters on. An
            ' id from diagtmp matched against another category's error table would give an
            ' unrelated code list.
            sql1 = "select err_code from error_diag where id = @id and filename = @filename"
            ' On conn1, since Reader still holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' diagtmp's id, which CheckFile stores in error_diag.id.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            ' A diagnosis flagged twice, for example DX04 and DX05, gives a two-entry list such as
            ' "DX04,DX05,".
            While reader2.Read
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed so the next record's lookup can open a reader on conn1.
            reader2.Close()
            ' Counts rows written to diag.xml only.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The DIAG row writes DIAGCODE and DIAGTYPE after CLINIC and keeps the same leading
            ' apostrophe on PCUCODE and trailing one on CID as the service rows.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>DIAG</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><CLINIC>" & Reader.Item("clinic") & "</CLINIC>" & _
            "<DIAGCODE>" & Reader.Item("diagcode") & "</DIAGCODE><DIAGTYPE>" & Reader.Item("diagtype") & "</DIAGTYPE>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            ' Closes this diagnosis's ROW.
            dt = dt & "</ROW>"
            ' One line per diagnosis row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the DRUG query.
        Reader.Close()
        ' Closes the root of diag.xml.
        sw.WriteLine("</ROWSET>")

        ' Flushes diag.xml to disk before ReplaceString reads it.
        sw.Close()
        ' diag.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Fourth step: drug rows.
        ProgressBar1.Value = 4
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม DRUG "
        ' Repaints before the drug files are written.
        Label4.Refresh()


        'ส่งออก drug.xml
        '-------------------------------------------------
        '-------------template------------------------------drug.xml
        fn = path & "/rep_f21_" & filenumber & "/template/drugtemplate.xsl"
        ' drugtemplate.xsl adds DRUGNAME, a column not read from drugtmp but filled by the drug24
        ' lookup in the loop below.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same encoding declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The DRUG title.
        sw.WriteLine("<title>DRUG</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CLINIC</td>")
        ' DRUGPRIC and DRUGCOST are read from drugtmp unchanged.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DRUGPRIC</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DRUGCOST</td>")
        ' DIDSTD is both the key of the drug24 name lookup and the column CheckFile tests for
        ' RX04.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DIDSTD</td>")
        ' The only heading whose value is not a drugtmp column. Its cell shows drugName from the
        ' lookup.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DRUGNAME</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>AMOUNT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Fourteen headings, matching the fourteen value cells below.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CLINIC' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DRUGPRIC' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DRUGCOST' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DIDSTD' /></td>")
        ' Reads the DRUGNAME element the loop fills from drug24.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DRUGNAME' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='AMOUNT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes drugtemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/drug.xml"
        ' Opens drug.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at drugtemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/drugtemplate.xsl""?>")
        ' The root the DRUG stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------drug
        fnumber = 0
        ' Rows come from drugtmp, since only b.* is selected. servicetmp is used only to require a
        ' visit in the same filename that matches on all five of pcucode, pid, seq, date_serv and
        ' clinic. A drug row with no such visit is skipped. A drug row that matches two servicetmp
        ' rows is written once, by DISTINCT. A NULL in any of the five columns never matches
        ' under =.
        sql = "select distinct b.* from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id in (SELECT id FROM error_drug where err_code not like 'CID CHECK' and filename = @filename group by id) and a.filename = @filename and b.filename = @filename "
        ' Outer query on conn, now free.
        Command = New MySqlCommand(sql, conn)
        ' The one @filename parameter fills all three places the query uses it: the error
        ' subquery, servicetmp and drugtmp.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        ' No timeout, so the join with servicetmp runs to the end however long it takes.
        Command.CommandTimeout = 0
        ' Holds conn until after the loop.
        Reader = Command.ExecuteReader()
        ' A drug row with RX04 and a matching visit is returned. A drug row with RX04 but no
        ' servicetmp visit sharing all five keys is not, so it is missing from drug.xml even
        ' though it has an error.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reset for each row. Without it, a didstd with no drug24 row would show the previous
            ' row's drug name.
            drugName = ""
            ' error_drug holds the RX-prefixed codes CheckFile writes, plus CID CHECK.
            sql1 = "select err_code from error_drug where id = @id and filename = @filename"
            ' On conn1, because Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' drugtmp's id, since only b.* was selected.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            ' Same submission key.
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            ' The first of two readers this record opens on conn1, one after the other.
            reader2 = command1.ExecuteReader()
            ' Collects the drug row's codes.
            While reader2.Read
                ' A drug flagged RX04 and RX05 gives "RX04,RX05,".
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Must close here, because the name lookup below opens another reader on conn1.
            reader2.Close()

            ' The name lookup has no filename condition; it is keyed only by didstd. It runs after
            ' reader2 from the code lookup has been closed, since both use conn1.
            sql3 = "select drugname from drug24 where didstd = @didstd"
            ' command1 is reassigned. The code-lookup command is no longer needed once its reader
            ' has closed.
            command1 = New MySqlCommand(sql3, conn1)
            ' A row flagged RX04 has a didstd that drug24 lacks, so this lookup returns nothing
            ' and DRUGNAME stays empty for it.
            command1.Parameters.AddWithValue("@didstd", Reader.Item("didstd"))
            ' The second reader on conn1 for this record, opened after the first was closed.
            reader2 = command1.ExecuteReader()
            ' If several drug24 rows share this didstd, the last one read wins. If there are none,
            ' drugName stays empty.
            While reader2.Read
                ' ToString turns a NULL drugname into an empty string, because DBNull.ToString
                ' returns "".
                drugName = reader2.Item("drugname").ToString
            End While
            ' Closed before the next record's code lookup on conn1.
            reader2.Close()

            ' Counts rows written to drug.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' pcucode, pid, seq, date_serv, clinic and cid are read from the drugtmp row, because
            ' only b.* is selected. The servicetmp columns were used only for matching.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>DRUG</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><CLINIC>" & Reader.Item("clinic") & "</CLINIC>" & _
            "<DRUGPRIC>" & Reader.Item("drugpric") & "</DRUGPRIC><DRUGCOST>" & Reader.Item("drugcost") & "</DRUGCOST><DIDSTD>" & Reader.Item("didstd") & "</DIDSTD>" & _
            "<DRUGNAME>" & drugName & "</DRUGNAME><AMOUNT>" & Reader.Item("amount") & "</AMOUNT>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            ' Closes this drug's ROW.
            dt = dt & "</ROW>"
            ' One line per drug row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the PROCED query.
        Reader.Close()
        ' Closes the root of drug.xml.
        sw.WriteLine("</ROWSET>")

        ' Flushes drug.xml before its path is passed on.
        sw.Close()
        ' drug.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Step 5 of 19.
        ProgressBar1.Value = 5
        ' Fifth step: procedure rows.
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม PROCED "
        ' Repaints before the procedure files are written.
        Label4.Refresh()

        'ส่งออก proced.xml
        '-------------------------------------------------
        '-------------template------------------------------proced.xml
        fn = path & "/rep_f21_" & filenumber & "/template/procedtemplate.xsl"
        ' fn names procedtemplate.xsl at this point.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The PROCED title.
        sw.WriteLine("<title>PROCED</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' CLINIC is one of the five keys the procedure query matches against servicetmp, and it is
        ' shown as stored in procedtmp.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CLINIC</td>")
        ' The only category-specific column is PROCED. The rest match the visit keys used by the
        ' other service-linked files.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PROCED</td>")
        ' CID and CODE_ID close the row, as in the other visit-linked files.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Ten headings, matching the ten value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CLINIC' /></td>")
        ' CheckFile's PX04 flags a PROCED code found in neither icd9 nor dental_diag.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PROCED' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes procedtemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/proced.xml"
        ' Opens proced.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at procedtemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/procedtemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------proced
        fnumber = 0
        ' Same shape as the drug query, applied to procedtmp and error_proced. A procedure row
        ' needs a servicetmp row in the same filename with matching pcucode, pid, seq, date_serv
        ' and clinic, and it is written once however many rows match.
        sql = "select distinct b.* from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where b.id in (SELECT id FROM error_proced where err_code not like 'CID CHECK' and filename = @filename group by id) and a.filename = @filename and b.filename = @filename "
        ' Outer query on conn, freed after drug.xml.
        Command = New MySqlCommand(sql, conn)
        ' The single parameter covers the error subquery and both staged tables.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        ' No timeout.
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' If a procedure's clinic differs from its visit's clinic, the row is left out even when
        ' it has errors, because all five keys must match a servicetmp row.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_proced to match the outer query. Since only b.* is selected, the id is
            ' procedtmp's.
            sql1 = "select err_code from error_proced where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' procedtmp's id, the key error_proced uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            ' Same submission key.
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            ' Opened after the previous record's reader2 was closed.
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "PX04," for a procedure whose code is in neither code list.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()

            ' Counts rows written to proced.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The PROCED row keeps the apostrophe before the PCUCODE value and after the CID
            ' value, like the service and diag rows.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>PROCED</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><CLINIC>" & Reader.Item("clinic") & "</CLINIC>" & _
            "<PROCED>" & Reader.Item("proced") & "</PROCED>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            ' Closes this procedure's ROW.
            dt = dt & "</ROW>"
            ' One line per procedure row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the PERSON query.
        Reader.Close()
        ' Closes the root of proced.xml.
        sw.WriteLine("</ROWSET>")

        ' Flushes proced.xml before ReplaceString reads it.
        sw.Close()
        ' proced.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Sixth step: person rows.
        ProgressBar1.Value = 6
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม PERSON "
        ' Repaints before the person files are written.
        Label4.Refresh()


        'ส่งออก person.xml
        '-------------------------------------------------
        '-------------template------------------------------person.xml
        fn = path & "/rep_f21_" & filenumber & "/template/persontemplate.xsl"
        ' fn names persontemplate.xsl here.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The PERSON title.
        sw.WriteLine("<title>PERSON</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        ' PCUCODE is the column CheckFile compares with ses_hmain for PE01.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        ' In the PERSON table, CID comes before PID. This order must match the element order the
        ' loop writes and the value cells below.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        ' PID is the key the other types are checked against, through persontmp, for their 03, 06
        ' and 07 codes.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        ' CheckFile reads SEX for the 06 test on FP, ANC and MCH rows, flagging any value other
        ' than '2'.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEX</td>")
        ' For PERSON, BIRTH is the date CheckFile tests. PE02 means it is not a yyyyMMdd date; no
        ' range applies to it.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BIRTH</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>MSTATUS</td>")
        ' OCCUPA, NATION, RELIGION and EDUCATE are the four columns behind PE04, each tested
        ' against its own code table.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>OCCUPA</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NATION</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>RELIGION</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>EDUCATE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DISCHAR</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>TYPEAREA</td>")
        ' For a person, CODE_ID lists PE codes and possibly CID CHECK, for example "PE01,PE04,".
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Fifteen headings, matching the value cells below.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        ' The CID value cell sits second after PCUCODE, as the heading does.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEX' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BIRTH' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='MSTATUS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='OCCUPA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NATION' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='RELIGION' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='EDUCATE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DISCHAR' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='TYPEAREA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes persontemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/person.xml"
        ' Opens person.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at persontemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/persontemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------person
        fnumber = 0
        ' PERSON rows have no seq or date_serv; the record is identified by the persontmp id
        ' alone. A person with only a 'CID CHECK' error is not listed.
        sql = "select a.* from persontmp a inner join (select id from error_person where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after proced.xml.
        Command = New MySqlCommand(sql, conn)
        ' Same submission key.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        ' No timeout.
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' CheckFile never writes PE03, PE06 or PE07, because those tests apply only to types other
        ' than PERSON. A person row is exported here for PE01, PE02, PE04 or PE05.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_person, the table the outer query filtered on.
            sql1 = "select err_code from error_person where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' persontmp's id, the key error_person uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            ' Same submission key.
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            ' Opened after the previous record's reader2 was closed.
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' PE05 means the same pcucode and pid are already stored from another archive;
                ' only those two columns are compared for PERSON.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to person.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The person row writes CID directly after PCUCODE. No apostrophe follows the CID
            ' value in this file; the leading apostrophe on PCUCODE is still written.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>PERSON</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><CID>" & Reader.Item("cid") & "</CID>" & _
            "<PID>" & Reader.Item("pid") & "</PID><SEX>" & Reader.Item("SEX") & "</SEX><BIRTH>" & Reader.Item("BIRTH") & "</BIRTH><MSTATUS>" & Reader.Item("MSTATUS") & "</MSTATUS><OCCUPA>" & Reader.Item("OCCUPA") & "</OCCUPA>" & _
            "<NATION>" & Reader.Item("NATION") & "</NATION><RELIGION>" & Reader.Item("RELIGION") & "</RELIGION><EDUCATE>" & Reader.Item("EDUCATE") & "</EDUCATE><DISCHAR>" & Reader.Item("DISCHAR") & "</DISCHAR><TYPEAREA>" & Reader.Item("TYPEAREA") & "</TYPEAREA><CODE_ID>" & treatCode & "</CODE_ID>"


            ' No NAME element is written. The name LoadFile stores as fname stays out of
            ' person.xml.
            dt = dt & "</ROW>"

            ' One line per person.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the EPI query.
        Reader.Close()
        ' Closes the root of person.xml.
        sw.WriteLine("</ROWSET>")

        ' Flushes person.xml before its path is handed on.
        sw.Close()

        ' person.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Step 7 of 19.
        ProgressBar1.Value = 7
        ' Seventh step: vaccination rows.
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม EPI "
        ' Repaints before the EPI files are written.
        Label4.Refresh()


        'ส่งออก epi.xml
        '-------------------------------------------------
        '-------------template------------------------------epi.xml
        fn = path & "/rep_f21_" & filenumber & "/template/epitemplate.xsl"
        ' epitemplate.xsl shows VCCTYPE and VCCPLACE after the usual visit columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as every other sheet.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The EPI title.
        sw.WriteLine("<title>EPI</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' VCCTYPE is the column CheckFile tests against the vaccine table for EP04.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>VCCTYPE</td>")
        ' VCCPLACE is shown as stored; CheckFile runs no test on it.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>VCCPLACE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Ten headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        ' Reads the VCCTYPE element the loop writes.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='VCCTYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='VCCPLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes epitemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/epi.xml"
        ' Opens epi.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at epitemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/epitemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------epi
        fnumber = 0
        ' Reads epitmp and error_epi for the same filename. An EPI row appears once, whatever the
        ' number of its error rows.
        sql = "select a.* from epitmp a inner join (select id from error_epi where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after person.xml.
        Command = New MySqlCommand(sql, conn)
        ' Same submission key.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        ' No timeout.
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' EP05 means a row with the same pcucode, pid, seq, date_serv and vcctype is already
        ' stored from another archive.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_epi, the same table as the outer filter.
            sql1 = "select err_code from error_epi where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' epitmp's id, the key error_epi uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            ' Same submission key.
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "EP02,EP04," when the service date is outside CheckFile's window and
                ' the vaccine code is unknown.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to epi.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' VCCTYPE and VCCPLACE are read in upper case, which is how the stylesheet names them.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>EPI</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><VCCTYPE>" & Reader.Item("VCCTYPE") & "</VCCTYPE><VCCPLACE>" & Reader.Item("VCCPLACE") & "</VCCPLACE>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            ' Closes this vaccination's ROW.
            dt = dt & "</ROW>"
            ' One line per vaccination row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the FP query.
        Reader.Close()
        ' Closes the root of epi.xml.
        sw.WriteLine("</ROWSET>")

        ' Flushes epi.xml.
        sw.Close()
        ' epi.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Eighth step: family-planning rows.
        ProgressBar1.Value = 8
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม FP "
        ' Repaints before the FP files are written.
        Label4.Refresh()


        'ส่งออก fp.xml
        '-------------------------------------------------
        '-------------template------------------------------fp.xml
        fn = path & "/rep_f21_" & filenumber & "/template/fptemplate.xsl"
        ' fptemplate.xsl shows FPTYPE and FPPLACE after the visit columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The FP title.
        sw.WriteLine("<title>FP</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' FPTYPE is shown as stored. CheckFile has no reference table for FP, so no FP04 code
        ' exists.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>FPTYPE</td>")
        ' FPPLACE is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>FPPLACE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Ten headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        ' Reads the FPTYPE element the loop writes.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='FPTYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='FPPLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes fptemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/fp.xml"
        ' Opens fp.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at fptemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/fptemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------fp
        fnumber = 0
        ' Reads fptmp and error_fp for the same filename. A family-planning row with only a 'CID
        ' CHECK' error is not listed.
        sql = "select a.* from fptmp a inner join (select id from error_fp where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after epi.xml.
        Command = New MySqlCommand(sql, conn)
        ' Same submission key.
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' A family-planning row whose pid has a PERSON sex other than '2' carries FP06 and is
        ' exported. That test runs only when the archive included PERSON.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_fp, the same table as the outer filter.
            sql1 = "select err_code from error_fp where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' fptmp's id, the key error_fp uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "FP06," for the case above.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to fp.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The FP row follows the visit layout and adds FPTYPE and FPPLACE. CID keeps its
            ' trailing apostrophe.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>FP</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><FPTYPE>" & Reader.Item("FPTYPE") & "</FPTYPE><FPPLACE>" & Reader.Item("FPPLACE") & "</FPPLACE>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"
            ' One line per family-planning row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the ANC query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes fp.xml before ReplaceString reads it.
        sw.Close()
        ' fp.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Ninth step: antenatal rows.
        ProgressBar1.Value = 9
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม ANC "
        ' Repaints before the ANC files are written.
        Label4.Refresh()


        'ส่งออก anc.xml
        '-------------------------------------------------
        '-------------template------------------------------anc.xml
        fn = path & "/rep_f21_" & filenumber & "/template/anctemplate.xsl"
        ' anctemplate.xsl has APLACE, ANCNO and GA columns but no ANCRES column.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The ANC title.
        sw.WriteLine("<title>ANC</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' APLACE is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>APLACE</td>")
        ' ANCNO and GA are shown as stored; CheckFile has no reference test for ANC.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ANCNO</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>GA</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        ' For an ANC row, CODE_ID can hold ANC06 when the PERSON sex for that pid is not '2'.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Eleven headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='APLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ANCNO' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='GA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes anctemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/anc.xml"
        ' Opens anc.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at anctemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/anctemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------anc
        fnumber = 0
        ' Reads anctmp and error_anc for the same filename.
        sql = "select a.* from anctmp a inner join (select id from error_anc where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after fp.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' ANC05 compares pcucode, pid, seq and date_serv with rows stored from other archives.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_anc, the same table as the outer filter.
            sql1 = "select err_code from error_anc where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' anctmp's id, the key error_anc uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "ANC03,ANC06,": a pid with no PERSON row cannot match the sex
                ' subquery, so in practice the two codes come from different rows.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to anc.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' ANCRES is written into each row, but the stylesheet has no ANCRES column, so it is
            ' visible only in the raw XML.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>ANC</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("seq") & "</SEQ><DATE_SERV>" & Reader.Item("date_serv") & "</DATE_SERV><APLACE>" & Reader.Item("APLACE") & "</APLACE><ANCNO>" & Reader.Item("ANCNO") & "</ANCNO>" & _
            "<GA>" & Reader.Item("GA") & "</GA><ANCRES>" & Reader.Item("ANCRES") & "</ANCRES>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"
            ' One line per antenatal row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the MCH query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes anc.xml.
        sw.Close()
        ' anc.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Step 10 of 19.
        ProgressBar1.Value = 10
        ' Tenth step: maternal rows.
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม MCH "
        ' Repaints before the MCH files are written.
        Label4.Refresh()


        'ส่งออก mch.xml
        '-------------------------------------------------
        '-------------template------------------------------mch.xml
        fn = path & "/rep_f21_" & filenumber & "/template/mchtemplate.xsl"
        ' fn names mchtemplate.xsl here.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The MCH title.
        sw.WriteLine("<title>MCH</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        ' The MCH table has no SEQ or DATE_SERV columns. It goes straight from PID to the
        ' pregnancy and delivery fields.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>GRAVIDA</td>")
        ' CheckFile tests no date for MCH, so LMP, EDC and BDATE are never the cause of an MCH02
        ' code.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>LMP</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>EDC</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>VDRL_RS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>HB_RS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>THALASS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DENTAL</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>TCARIES</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>TARTAR</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>GUMINF</td>")
        ' BDATE is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BDATE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BPLACE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BTYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BDOCTOR</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>LBORN</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SBORN</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PPCARE1</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PPCARE2</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PPCARE3</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PPRES</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Twenty-six headings: the four leading columns, twenty MCH fields, CID and CODE_ID.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='GRAVIDA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='LMP' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='EDC' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='VDRL_RS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='HB_RS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='THALASS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DENTAL' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='TCARIES' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='TARTAR' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='GUMINF' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BDATE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BPLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BTYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BDOCTOR' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='LBORN' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SBORN' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PPCARE1' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PPCARE2' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PPCARE3' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PPRES' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes mchtemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/mch.xml"
        ' Opens mch.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at mchtemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/mchtemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------mch
        fnumber = 0
        ' Reads mchtmp and error_mch for the same filename. Each MCH row appears once, whatever
        ' the number of its error rows.
        sql = "select a.* from mchtmp a inner join (select id from error_mch where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after anc.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' MCH rows can carry only MCH01, MCH03, MCH05, MCH06 or CID CHECK. With no date column
        ' there is no 02, and no birth comparison gives 07.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_mch, the same table as the outer filter.
            sql1 = "select err_code from error_mch where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' mchtmp's id, the key error_mch uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "MCH01,MCH06,".
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to mch.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' Twenty field elements follow PID in the same order as the stylesheet columns. No SEQ
            ' or DATE_SERV is written.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>MCH</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<GRAVIDA>" & Reader.Item("GRAVIDA") & "</GRAVIDA><LMP>" & Reader.Item("LMP") & "</LMP><EDC>" & Reader.Item("EDC") & "</EDC><VDRL_RS>" & Reader.Item("VDRL_RS") & "</VDRL_RS><HB_RS>" & Reader.Item("HB_RS") & "</HB_RS>" & _
            "<THALASS>" & Reader.Item("THALASS") & "</THALASS><DENTAL>" & Reader.Item("DENTAL") & "</DENTAL><TCARIES>" & Reader.Item("TCARIES") & "</TCARIES><TARTAR>" & Reader.Item("TARTAR") & "</TARTAR><GUMINF>" & Reader.Item("GUMINF") & "</GUMINF>" & _
            "<BDATE>" & Reader.Item("BDATE") & "</BDATE><BPLACE>" & Reader.Item("BPLACE") & "</BPLACE><BTYPE>" & Reader.Item("BTYPE") & "</BTYPE><BDOCTOR>" & Reader.Item("BDOCTOR") & "</BDOCTOR><LBORN>" & Reader.Item("LBORN") & "</LBORN>" & _
            "<SBORN>" & Reader.Item("SBORN") & "</SBORN><PPCARE1>" & Reader.Item("PPCARE1") & "</PPCARE1><PPCARE2>" & Reader.Item("PPCARE2") & "</PPCARE2><PPCARE3>" & Reader.Item("PPCARE3") & "</PPCARE3><PPRES>" & Reader.Item("PPRES") & "</PPRES>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            dt = dt & "</ROW>"

            ' One line per maternal row.
            sw.WriteLine(dt)

        End While

        ' Frees conn for the PP query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes mch.xml.
        sw.Close()

        ' mch.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Eleventh step: newborn rows.
        ProgressBar1.Value = 11
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม PP "
        ' Repaints before the PP files are written.
        Label4.Refresh()


        'ส่งออก pp.xml
        '-------------------------------------------------
        '-------------template------------------------------pp.xml
        fn = path & "/rep_f21_" & filenumber & "/template/pptemplate.xsl"
        ' pptemplate.xsl, like the MCH sheet, has no SEQ or DATE_SERV column.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The PP title.
        sw.WriteLine("<title>PP</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        ' BDATE is shown as stored. CheckFile runs no date test for PP.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BDATE</td>")
        ' BWEIGHT is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BWEIGHT</td>")
        ' PP05 compares pcucode, pid and GRAVIDA with rows stored from other archives.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>GRAVIDA</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BPLACE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BTYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BDOCTOR</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ASPHYXIA</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>VITK</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BCARE1</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BCARE2</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BCARE3</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BCRES</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Eighteen headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BDATE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BWEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='GRAVIDA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BPLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BTYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BDOCTOR' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ASPHYXIA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='VITK' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BCARE1' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BCARE2' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BCARE3' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BCRES' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes pptemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/pp.xml"
        ' Opens pp.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at pptemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/pptemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------pp
        fnumber = 0
        ' Reads pptmp and error_pp for the same filename.
        sql = "select a.* from pptmp a inner join (select id from error_pp where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after mch.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' PP rows can carry only PP01, PP03, PP05 or CID CHECK. PP has no date, reference or sex
        ' test.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_pp, the same table as the outer filter.
            sql1 = "select err_code from error_pp where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' pptmp's id, the key error_pp uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "PP03," for a pid missing from this archive's PERSON rows.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to pp.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The PP row writes BDATE through BCRES in stylesheet order, then CID with its
            ' trailing apostrophe.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>PP</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<BDATE>" & Reader.Item("BDATE") & "</BDATE><BWEIGHT>" & Reader.Item("BWEIGHT") & "</BWEIGHT><GRAVIDA>" & Reader.Item("GRAVIDA") & "</GRAVIDA><BPLACE>" & Reader.Item("BPLACE") & "</BPLACE><BTYPE>" & Reader.Item("BTYPE") & "</BTYPE>" & _
            "<BDOCTOR>" & Reader.Item("BDOCTOR") & "</BDOCTOR><ASPHYXIA>" & Reader.Item("ASPHYXIA") & "</ASPHYXIA><VITK>" & Reader.Item("VITK") & "</VITK><BCARE1>" & Reader.Item("BCARE1") & "</BCARE1><BCARE2>" & Reader.Item("BCARE2") & "</BCARE2>" & _
            "<BCARE3>" & Reader.Item("BCARE3") & "</BCARE3><BCRES>" & Reader.Item("BCRES") & "</BCRES>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"

            ' One line per newborn row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the CHRONIC query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes pp.xml.
        sw.Close()
        ' pp.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Twelfth step: chronic-disease rows.
        ProgressBar1.Value = 12
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม CHRONIC "
        ' Repaints before the CHRONIC files are written.
        Label4.Refresh()


        'ส่งออก chronic.xml
        '-------------------------------------------------
        '-------------template------------------------------chronic.xml
        fn = path & "/rep_f21_" & filenumber & "/template/chronictemplate.xsl"
        ' chronictemplate.xsl shows DATEDX, CHRONIC and TYPEDIS. It has no SEQ or DATE_SERV
        ' columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The CHRONIC title.
        sw.WriteLine("<title>CHRONIC</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        ' DATEDX is the date CheckFile tests for CHRONIC. It is not treated as a service date, so
        ' only an unreadable DATEDX is flagged, whatever its year.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATEDX</td>")
        ' CHRONIC is tested against chronic_diag for CHRONIC04. It is also the extra key in the
        ' CHRONIC05 duplicate test.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CHRONIC</td>")
        ' TYPEDIS is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>TYPEDIS</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Nine headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATEDX' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CHRONIC' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='TYPEDIS' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes chronictemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/chronic.xml"
        ' Opens chronic.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at chronictemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/chronictemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------chronic
        fnumber = 0
        ' Reads chronictmp and error_chronic for the same filename.
        sql = "select a.* from chronictmp a inner join (select id from error_chronic where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after pp.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' CHRONIC never gets a 07 code, because the birth comparison runs only for service dates.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_chronic, the same table as the outer filter.
            sql1 = "select err_code from error_chronic where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' chronictmp's id, the key error_chronic uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "CHRONIC02,CHRONIC04," for a row with an unreadable DATEDX and an
                ' unknown code.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to chronic.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The CHRONIC row has no visit columns. DATEDX, CHRONIC and TYPEDIS come straight
            ' after PID.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>CHRONIC</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<DATEDX>" & Reader.Item("DATEDX") & "</DATEDX><CHRONIC>" & Reader.Item("CHRONIC") & "</CHRONIC><TYPEDIS>" & Reader.Item("TYPEDIS") & "</TYPEDIS>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"

            dt = dt & "</ROW>"

            ' One line per chronic-disease row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the SURVEIL query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes chronic.xml.
        sw.Close()

        ' chronic.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Thirteenth step: surveillance rows.
        ProgressBar1.Value = 13
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม SURVEIL "
        ' Repaints before the SURVEIL files are written.
        Label4.Refresh()


        'ส่งออก surveil.xml
        '-------------------------------------------------
        '-------------template------------------------------surveil.xml
        fn = path & "/rep_f21_" & filenumber & "/template/surveiltemplate.xsl"
        ' surveiltemplate.xsl shows the visit columns followed by the illness fields.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The SURVEIL title.
        sw.WriteLine("<title>SURVEIL</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' DIAGCODE is shown as stored. The SURVEIL reference test looks at CODE506, not at this
        ' column.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DIAGCODE</td>")
        ' CODE506 is tested against surveil_diag for SURVEIL04.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE506</td>")
        ' ILLDATE is shown as stored. Only DATE_SERV is the date CheckFile tests for SURVEIL.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ILLDATE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ILLTAMB</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ILLAMPU</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ILLCHAN</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PTSTAT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Fifteen headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DIAGCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE506' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ILLDATE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ILLTAMB' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ILLAMPU' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ILLCHAN' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PTSTAT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes surveiltemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/surveil.xml"
        ' Opens surveil.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at surveiltemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/surveiltemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------surveil
        fnumber = 0
        ' Reads surveiltmp and error_surveil for the same filename.
        sql = "select a.* from surveiltmp a inner join (select id from error_surveil where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after chronic.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' SURVEIL07 appears when DATE_SERV falls before the pid's earliest PERSON birth date in
        ' this archive.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_surveil, the same table as the outer filter.
            sql1 = "select err_code from error_surveil where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' surveiltmp's id, the key error_surveil uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "SURVEIL04," for an unknown CODE506.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to surveil.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' In this file no apostrophe follows the CID value. PCUCODE still gets the leading
            ' one.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>SURVEIL</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("SEQ") & "</SEQ><DATE_SERV>" & Reader.Item("DATE_SERV") & "</DATE_SERV><DIAGCODE>" & Reader.Item("DIAGCODE") & "</DIAGCODE><CODE506>" & Reader.Item("CODE506") & "</CODE506>" & _
            "<ILLDATE>" & Reader.Item("ILLDATE") & "</ILLDATE><ILLTAMB>" & Reader.Item("ILLTAMB") & "</ILLTAMB><ILLAMPU>" & Reader.Item("ILLAMPU") & "</ILLAMPU><ILLCHAN>" & Reader.Item("ILLCHAN") & "</ILLCHAN><PTSTAT>" & Reader.Item("PTSTAT") & "</PTSTAT>" & _
            "<CID>" & Reader.Item("cid") & "</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"

            ' One line per surveillance row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the NUTRI query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes surveil.xml.
        sw.Close()

        ' surveil.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Fourteenth step: nutrition rows.
        ProgressBar1.Value = 14
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม NUTRI "
        ' Repaints before the NUTRI files are written.
        Label4.Refresh()


        'ส่งออก nutri.xml
        '-------------------------------------------------
        '-------------template------------------------------nutri.xml
        fn = path & "/rep_f21_" & filenumber & "/template/nutritemplate.xsl"
        ' nutritemplate.xsl shows AGEMONTH, WEIGHT and HEIGHT after the visit columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The NUTRI title.
        sw.WriteLine("<title>NUTRI</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' AGEMONTH is shown as stored. CheckFile does not compare it with the birth date.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>AGEMONTH</td>")
        ' WEIGHT and HEIGHT are shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>WEIGHT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>HEIGHT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Eleven headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='AGEMONTH' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='WEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='HEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes nutritemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/nutri.xml"
        ' Opens nutri.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at nutritemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/nutritemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------nutri
        fnumber = 0
        ' Reads nutritmp and error_nutri for the same filename.
        sql = "select a.* from nutritmp a inner join (select id from error_nutri where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after surveil.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' NUTRI has no reference table, so its codes come only from the 01, 02, 03, 05 and 07
        ' tests and CID CHECK.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_nutri, the same table as the outer filter.
            sql1 = "select err_code from error_nutri where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' nutritmp's id, the key error_nutri uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "NUTRI02,NUTRI05,".
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to nutri.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The NUTRI row writes AGEMONTH, WEIGHT and HEIGHT in stylesheet order. CID keeps its
            ' trailing apostrophe.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>NUTRI</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("SEQ") & "</SEQ><DATE_SERV>" & Reader.Item("DATE_SERV") & "</DATE_SERV><AGEMONTH>" & Reader.Item("AGEMONTH") & "</AGEMONTH><WEIGHT>" & Reader.Item("WEIGHT") & "</WEIGHT><HEIGHT>" & Reader.Item("HEIGHT") & "</HEIGHT>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"
            ' One line per nutrition row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the DEATH query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes nutri.xml.
        sw.Close()

        ' nutri.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Fifteenth step: death rows.
        ProgressBar1.Value = 15
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม DEATH "
        ' Repaints before the DEATH files are written.
        Label4.Refresh()


        'ส่งออก death.xml
        '-------------------------------------------------
        '-------------template------------------------------death.xml
        fn = path & "/rep_f21_" & filenumber & "/template/deathtemplate.xsl"
        ' deathtemplate.xsl shows DDEATH, CDEATH_A, CDEATH and PDEATH, with no visit columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The DEATH title.
        sw.WriteLine("<title>DEATH</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        ' DDEATH is the date CheckFile tests for DEATH. It is not a service date, so only an
        ' unreadable value gives DEATH02.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DDEATH</td>")
        ' CDEATH_A is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CDEATH_A</td>")
        ' CDEATH is tested against icd10 for DEATH04.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CDEATH</td>")
        ' PDEATH is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PDEATH</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Ten headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DDEATH' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CDEATH_A' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CDEATH' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PDEATH' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes deathtemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/death.xml"
        ' Opens death.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at deathtemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/deathtemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------death
        fnumber = 0
        ' Reads deathtmp and error_death for the same filename.
        sql = "select a.* from deathtmp a inner join (select id from error_death where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after nutri.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' DEATH05 compares only pcucode and pid. A pid already stored with a death row from
        ' another archive flags every death row for that pid here.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_death, the same table as the outer filter.
            sql1 = "select err_code from error_death where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' deathtmp's id, the key error_death uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "DEATH04," for an unknown CDEATH.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to death.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' As in surveil.xml, no apostrophe follows the CID value here.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>DEATH</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<DDEATH>" & Reader.Item("DDEATH") & "</DDEATH><CDEATH_A>" & Reader.Item("CDEATH_A") & "</CDEATH_A><CDEATH>" & Reader.Item("CDEATH") & "</CDEATH><PDEATH>" & Reader.Item("PDEATH") & "</PDEATH>" & _
            "<CID>" & Reader.Item("cid") & "</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"
            ' One line per death row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the NCDSCREEN query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes death.xml.
        sw.Close()

        ' death.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Sixteenth step: screening rows.
        ProgressBar1.Value = 16
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม NCDSCREEN "
        ' Repaints before the NCDSCREEN files are written.
        Label4.Refresh()


        'ส่งออก ncdscreen.xml
        '-------------------------------------------------
        '-------------template------------------------------ncdscreen.xml
        fn = path & "/rep_f21_" & filenumber & "/template/ncdscreentemplate.xsl"
        ' Same declaration as the other sheets.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The NCDSCREEN title.
        sw.WriteLine("<title>NCDSCREEN</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        ' NCDSCREEN uses DATE_EXAM where the other visit files use DATE_SERV. The element the loop
        ' writes carries the same name.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_EXAM</td>")
        ' SERVPLACE is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERVPLACE</td>")
        ' SMOKE, ALCOHOL, DMFAMILY and HTFAMILY are shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SMOKE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>ALCOHOL</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DMFAMILY</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>HTFAMILY</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>WEIGHT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>HEIGHT</td>")
        ' WAIST_CM follows WEIGHT and HEIGHT, as in the CHRONICFU sheet.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>WAIST_CM</td>")
        ' The two pairs of blood-pressure readings come in the order BPH_1, BPL_1, BPH_2, BPL_2,
        ' the same order the loop writes them.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BPH_1</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BPL_1</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BPH_2</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>BPL_2</td>")
        ' SCRPLACE is the last field before CID.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SCRPLACE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Twenty-one headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        ' Must read DATE_EXAM. A DATE_SERV here would match no element and leave the column blank.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_EXAM' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERVPLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SMOKE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='ALCOHOL' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DMFAMILY' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='HTFAMILY' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='WEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='HEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='WAIST_CM' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BPH_1' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BPL_1' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BPH_2' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='BPL_2' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SCRPLACE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes ncdscreentemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/ncdscreen.xml"
        ' Opens ncdscreen.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at ncdscreentemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/ncdscreentemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------ncdscreen
        fnumber = 0
        ' Reads ncdscreentmp and error_ncdscreen for the same filename.
        sql = "select a.* from ncdscreentmp a inner join (select id from error_ncdscreen where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after death.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' CheckFile treats DATE_EXAM as a service date, so NCDSCREEN02 covers both unreadable and
        ' out-of-window exam dates, and NCDSCREEN07 covers an exam before birth.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_ncdscreen, the same table as the outer filter.
            sql1 = "select err_code from error_ncdscreen where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' ncdscreentmp's id, the key error_ncdscreen uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "NCDSCREEN05,": the same pcucode, pid, seq and date_exam are already
                ' stored from another archive.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to ncdscreen.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' Fifteen field elements follow PID in stylesheet order, from SEQ through SCRPLACE,
            ' then CID with its trailing apostrophe.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>NCDSCREEN</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("SEQ") & "</SEQ><DATE_EXAM>" & Reader.Item("DATE_EXAM") & "</DATE_EXAM><SERVPLACE>" & Reader.Item("SERVPLACE") & "</SERVPLACE><SMOKE>" & Reader.Item("SMOKE") & "</SMOKE><ALCOHOL>" & Reader.Item("ALCOHOL") & "</ALCOHOL>" & _
            "<DMFAMILY>" & Reader.Item("DMFAMILY") & "</DMFAMILY><HTFAMILY>" & Reader.Item("HTFAMILY") & "</HTFAMILY><WEIGHT>" & Reader.Item("WEIGHT") & "</WEIGHT><HEIGHT>" & Reader.Item("HEIGHT") & "</HEIGHT><WAIST_CM>" & Reader.Item("WAIST_CM") & "</WAIST_CM>" & _
            "<BPH_1>" & Reader.Item("BPH_1") & "</BPH_1><BPL_1>" & Reader.Item("BPL_1") & "</BPL_1><BPH_2>" & Reader.Item("BPH_2") & "</BPH_2><BPL_2>" & Reader.Item("BPL_2") & "</BPL_2><SCRPLACE>" & Reader.Item("SCRPLACE") & "</SCRPLACE>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"

            ' One line per screening row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the CHRONICFU query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes ncdscreen.xml.
        sw.Close()
        ' ncdscreen.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Seventeenth step: chronic follow-up rows.
        ProgressBar1.Value = 17
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม CHRONICFU "
        ' Repaints before the CHRONICFU files are written.
        Label4.Refresh()


        'ส่งออก chronicfu.xml
        '-------------------------------------------------
        '-------------template------------------------------chronicfu.xml
        fn = path & "/rep_f21_" & filenumber & "/template/chronicfutemplate.xsl"
        ' chronicfutemplate.xsl shows the follow-up measurements after the visit columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The CHRONICFU title.
        sw.WriteLine("<title>CHRONICFU</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' WEIGHT, HEIGHT and WAIST_CM are shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>WEIGHT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>HEIGHT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>WAIST_CM</td>")
        ' SBP and DBP are shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SBP</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DBP</td>")
        ' FOOT and RETINA are shown as stored; CheckFile has no reference test for CHRONICFU.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>FOOT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>RETINA</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Fifteen headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='WEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='HEIGHT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='WAIST_CM' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SBP' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DBP' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='FOOT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='RETINA' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes chronicfutemplate.xsl.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/chronicfu.xml"
        ' Opens chronicfu.xml.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at chronicfutemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/chronicfutemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------chronicfu
        fnumber = 0
        ' Reads chronicfutmp and error_chronicfu for the same filename.
        sql = "select a.* from chronicfutmp a inner join (select id from error_chronicfu where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after ncdscreen.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' CHRONICFU05 compares pcucode, pid, seq and date_serv with rows stored from other
        ' archives.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_chronicfu, the same table as the outer filter.
            sql1 = "select err_code from error_chronicfu where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' chronicfutmp's id, the key error_chronicfu uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "CHRONICFU03," for a pid missing from this archive's PERSON rows.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to chronicfu.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The CHRONICFU row writes WEIGHT through RETINA in stylesheet order.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>CHRONICFU</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("SEQ") & "</SEQ><DATE_SERV>" & Reader.Item("DATE_SERV") & "</DATE_SERV><WEIGHT>" & Reader.Item("WEIGHT") & "</WEIGHT><HEIGHT>" & Reader.Item("HEIGHT") & "</HEIGHT><WAIST_CM>" & Reader.Item("WAIST_CM") & "</WAIST_CM>" & _
            "<SBP>" & Reader.Item("SBP") & "</SBP><DBP>" & Reader.Item("DBP") & "</DBP><FOOT>" & Reader.Item("FOOT") & "</FOOT><RETINA>" & Reader.Item("RETINA") & "</RETINA>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"

            ' One line per follow-up row.
            sw.WriteLine(dt)
        End While
        ' Frees conn for the LABFU query.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes chronicfu.xml.
        sw.Close()

        ' chronicfu.xml is complete and closed before this call.
        ReplaceString(fn, "'", "")

        ' Eighteenth and last data step: lab rows.
        ProgressBar1.Value = 18
        Label4.Text = "กำลังส่งออกข้อมูลไม่ผ่าน (Error) --> แฟ้ม LABFU "
        ' Repaints before the LABFU files are written.
        Label4.Refresh()


        'ส่งออก labfu.xml
        '-------------------------------------------------
        '-------------template------------------------------labfu.xml
        fn = path & "/rep_f21_" & filenumber & "/template/labfutemplate.xsl"
        ' labfutemplate.xsl shows LABTEST and LABRESULT after the visit columns.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        ' Same declaration as the other sheets.
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        sw.WriteLine("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>")
        sw.WriteLine("<xsl:template match='ROWSET'>")
        sw.WriteLine("<html>")
        ' The LABFU title.
        sw.WriteLine("<title>LABFU</title>")
        sw.WriteLine("<body style='font-size:80%; font-family: ""sans-serif"",""tahoma"",""Arial"", ""Verdana""; color:#381f00;'>")
        sw.WriteLine("<table style=""border-left: 1px solid #84BE08; border-top: 1px solid #84BE08"" border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" >")
        sw.WriteLine("<tr style='background-color: #DAFB69; color:#000;'>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>NUMROW</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SERV_TYPE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PCUCODE</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>PID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>SEQ</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>DATE_SERV</td>")
        ' LABTEST is the extra key in the LABFU05 duplicate test, after seq and date_serv.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>LABTEST</td>")
        ' LABRESULT is shown as stored.
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>LABRESULT</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CID</td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'>CODE_ID</td>")
        ' Ten headings, matching the value cells.
        sw.WriteLine("</tr>")
        sw.WriteLine("<xsl:for-each select='ROW'>")
        sw.WriteLine("<tr>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='NUMROW' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SERV_TYPE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PCUCODE' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='PID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='SEQ' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='DATE_SERV' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='LABTEST' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='LABRESULT' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CID' /></td>")
        sw.WriteLine("<td class='text' style='border-right: 1px solid #84BE08; border-bottom: 1px solid #84BE08; padding: 3px;'><xsl:value-of select='CODE_ID' /></td>")
        sw.WriteLine("</tr>")
        sw.WriteLine("</xsl:for-each>")
        sw.WriteLine("</table>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.WriteLine("</xsl:template>")
        sw.WriteLine("</xsl:stylesheet>")
        ' Closes labfutemplate.xsl, the last stylesheet.
        sw.Close()
        '-----------------------------------------tem template------------------------------------
        fn = path & "/rep_f21_" & filenumber & "/labfu.xml"
        ' Opens labfu.xml, the last data file.
        sw = New System.IO.StreamWriter(fn, chk1, System.Text.Encoding.GetEncoding(874))
        sw.WriteLine("<?xml version=""1.0"" encoding=""windows-874""?>")
        ' Points at labfutemplate.xsl.
        sw.WriteLine("<?xml-stylesheet type=""text/xsl"" href=""template/labfutemplate.xsl""?>")
        ' The root the stylesheet matches.
        sw.WriteLine("<ROWSET>")
        '-------------------------------------------------------------------------------------labfu
        fnumber = 0
        ' Reads labfutmp and error_labfu for the same filename. This is the last category written
        ' before the zip step.
        sql = "select a.* from labfutmp a inner join (select id from error_labfu where err_code not like 'CID CHECK' and filename = @filename group by id) b on a.id = b.id where a.filename = @filename "
        ' Outer query on conn, freed after chronicfu.xml.
        Command = New MySqlCommand(sql, conn)
        Command.Parameters.AddWithValue("@filename", File_check + ".zip")
        Command.CommandTimeout = 0
        ' Holds conn until the loop ends.
        Reader = Command.ExecuteReader()
        ' A lab row is exported once, whatever its number of qualifying error rows.
        While Reader.Read

            ' Cleared per record.
            treatCode = ""
            ' Reads error_labfu, the same table as the outer filter.
            sql1 = "select err_code from error_labfu where id = @id and filename = @filename"
            ' On conn1 while Reader holds conn.
            command1 = New MySqlCommand(sql1, conn1)
            ' labfutmp's id, the key error_labfu uses.
            command1.Parameters.AddWithValue("@id", Reader.Item("id"))
            command1.Parameters.AddWithValue("@filename", File_check + ".zip")
            reader2 = command1.ExecuteReader()
            While reader2.Read
                ' For example "LABFU05," for a test already stored from another archive.
                treatCode &= reader2.Item("err_code") & ","
            End While
            ' Closed before the next record's lookup.
            reader2.Close()
            ' Counts rows written to labfu.xml.
            fnumber += 1
            ' Fresh ROW string.
            dt = "<ROW>"
            ' The LABFU row writes LABTEST and LABRESULT. CID keeps its trailing apostrophe.
            dt = dt & "<NUMROW>" & fnumber & "</NUMROW><SERV_TYPE>LABFU</SERV_TYPE><PCUCODE>'" & Reader.Item("pcucode") & "</PCUCODE><PID>" & Reader.Item("pid") & "</PID>" & _
            "<SEQ>" & Reader.Item("SEQ") & "</SEQ><DATE_SERV>" & Reader.Item("DATE_SERV") & "</DATE_SERV><LABTEST>" & Reader.Item("LABTEST") & "</LABTEST><LABRESULT>" & Reader.Item("LABRESULT") & "</LABRESULT>" & _
            "<CID>" & Reader.Item("cid") & "'</CID><CODE_ID>" & treatCode & "</CODE_ID>"


            dt = dt & "</ROW>"
            ' One line per lab row.
            sw.WriteLine(dt)
        End While
        ' The last outer reader; conn is free once it closes.
        Reader.Close()
        sw.WriteLine("</ROWSET>")

        ' Flushes labfu.xml, so every file in the working folder is closed before zipping.
        sw.Close()
        ' labfu.xml is the last data file. After this call every file in the working folder is
        ' closed and ready to zip.
        ReplaceString(fn, "'", "")
        '------------------------------------------------------------------------------------------------------------------

        ProgressBar1.Value = 19
        ' The archive is saved beside the working folder, not inside it, so AddDirectory does not
        ' pick up the zip while it is being written. AddDirectory stores the folder's contents
        ' with their relative paths, which keeps template/ next to the XML files so the relative
        ' stylesheet links still resolve after extraction. Progress is set to 19 just before this
        ' block, with no label text for the step. Using disposes the ZipFile after Save.
        Using zip As ZipFile = New ZipFile
            ' The path is joined with "\" while the folder was created with "/". Windows treats
            ' both as the same separator.
            zip.AddDirectory(path & "\rep_f21_" & filenumber)
            ' Save writes the whole archive in one call. Every file it reads was closed earlier,
            ' after it was written.
            zip.Save(path & "\rep_f21_" & filenumber & ".zip")
        End Using
        ' This runs only after Save has returned, so if Save throws, the unzipped folder is left
        ' as the only output. The recursive flag is needed because the folder still contains the
        ' template subfolder. These paths join with "\" where the folder was created with "/";
        ' Windows accepts both, so they name the same folder.
        If IO.Directory.Exists(path & "\rep_f21_" & filenumber) Then
            ' The Exists test keeps the call from failing if the folder is already gone.
            IO.Directory.Delete(path & "\rep_f21_" & filenumber, True)
        End If
        ' Reached only if every step above succeeded, which is the only place the cursor is
        ' restored.
        Me.Cursor = Cursors.Arrow
        ' The message reports the zip path built from the same path and filenumber as the archive
        ' itself. The unzipped folder no longer exists at this point.
        MsgBox(" ส่งออกข้อมูลไม่ผ่าน (Error) เรียบร้อยแล้ว" + vbNewLine + " โดยไฟล์ XML ทั้งหมดถูกส่งออกไปไว้ที่ " & path & "\rep_f21_" & filenumber & ".zip", MsgBoxStyle.OkOnly, "Complete")
        ' Hides the panel, bar and label that were shown when the export started.
        Panel1.Visible = False
        ' MsgBox is modal, so this line and the next run only after the user dismisses the
        ' message.
        ProgressBar1.Visible = False
        ' Label4's text stays at the LABFU message while hidden, until the next export sets it
        ' again.
        Label4.Visible = False
    End Sub

End Class
