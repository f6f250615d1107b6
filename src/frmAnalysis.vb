' Checks the data of an uploaded package and shows, for each expected data file, how many records
' passed or failed. On load, the form hides the main menu and builds two grids with the same
' columns. It then calls ShowAnalysis once for each file whose global name matches the expected
' file name. ShowAnalysis runs a total-count query and an error-count query against the MySQL
' temporary and error tables for File_check & ".zip", then writes one row and adds its pass rate
' to the shared totals numDiv and all_per. After every file has been analysed, Load averages those
' rates to decide whether the export and store buttons are enabled, and opens the detail view for
' the first file placed in the first grid.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form

    Friend WithEvents rbnFalse As System.Windows.Forms.RadioButton
    Friend WithEvents rbnTrue As System.Windows.Forms.RadioButton
    Friend WithEvents rbnAll As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents btnExportZip As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' TabPage1's grid takes one row per main file. TabPage2's grid takes the DIAG, DRUG, PROCED
    ''' and REFER rows, which ShowAnalysis routes there.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents rbnCID As System.Windows.Forms.RadioButton
    Friend WithEvents btnXML As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnReport As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label4 As System.Windows.Forms.Label

    ''' <summary>
    ''' Restores the menu that Load hid, so the two calls stay paired.
    ''' </summary>
    Private Sub frmAnalysis_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ShowHideMenu("show")
    End Sub

    Private Sub frmAnalysis_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        numDiv = 0
        all_per = 0
        Call ShowHideMenu("hide")
        ' Columns.Add takes a name and a header, so the numbers only become column names. Cells
        ' are addressed by index 0–4: file, total, passed, failed, pass percent.
        DataGridView1.Columns.Add(1, "แฟ้ม")
        DataGridView1.Columns.Add(2, "จำนวน")
        DataGridView1.Columns.Add(3, "ผ่าน")
        DataGridView1.Columns.Add(4, "ไม่ผ่าน")
        DataGridView1.Columns.Add(5, "ผ่านร้อยละ")
        DataGridView1.Columns(0).Width = 150
        DataGridView1.Columns(1).Width = 80
        DataGridView1.Columns(2).Width = 80
        DataGridView1.Columns(3).Width = 80
        DataGridView1.Columns(4).Width = 90
        DataGridView1.ForeColor = Color.Black
        DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Same layout as the first grid, so ShowAnalysis can fill either one with the same cell
        ' indexes.
        DataGridView2.Columns.Add(1, "แฟ้ม")
        DataGridView2.Columns.Add(2, "จำนวน")
        DataGridView2.Columns.Add(3, "ผ่าน")
        DataGridView2.Columns.Add(4, "ไม่ผ่าน")
        DataGridView2.Columns.Add(5, "ผ่านร้อยละ")
        DataGridView2.Columns(0).Width = 150
        DataGridView2.Columns(1).Width = 80
        DataGridView2.Columns(2).Width = 80
        DataGridView2.Columns(3).Width = 80
        DataGridView2.Columns(4).Width = 90
        DataGridView2.ForeColor = Color.Black
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight



        ' c and d hold the next row index of DataGridView1 and DataGridView2. Each is passed as
        ' mloop and raised after every call, so it always equals the row count of its grid.
        Dim c As Integer = 0
        Dim d As Integer = 0

        ' A file is analysed only when its stored name, upper-cased, matches the expected name.
        ' The order of these blocks fixes the row order and which file becomes FirstTable.
        If TbPerson.ToUpper = "PERSON.TXT" Then
            ' Only the first file to reach grid 1 sets FirstTable. After that c is above zero.
            If c = 0 Then
                FirstTable = "person"
            End If
            Call ShowAnalysis("person", "PE", c)
            c = c + 1
        End If
        If TbService.ToUpper = "SERVICE.TXT" Then
            If c = 0 Then
                ' The trailing spaces in "op   " must match the tests in ShowAnalysis exactly.
                ' Otherwise the service file would fall into the generic query and use a table
                ' named "op   tmp".
                FirstTable = "op   "
            End If
            Call ShowAnalysis("op   ", "SE", c)
            c = c + 1
        End If


        ' REFER, DIAG, DRUG and PROCED go to grid 2 through d and never set FirstTable. TbRefer is
        ' compared with "REFER" without ".TXT".
        If TbRefer.ToUpper = "REFER" Then
            Call ShowAnalysis("refer", "RF", d)
            d = d + 1
        End If
        If TbDiag.ToUpper = "DIAG.TXT" Then
            Call ShowAnalysis("diag", "DX", d)
            d = d + 1
        End If
        If TbDrug.ToUpper = "DRUG.TXT" Then
            Call ShowAnalysis("drug", "RX", d)
            d = d + 1
        End If
        If TbProced.ToUpper = "PROCED.TXT" Then
            Call ShowAnalysis("proced", "PX", d)
            d = d + 1
        End If

        If TbEpi.ToUpper = "EPI.TXT" Then
            If c = 0 Then
                FirstTable = "epi"
            End If
            Call ShowAnalysis("epi", "EP", c)
            c = c + 1
        End If

        If TbFp.ToUpper() = "FP.TXT" Then
            If c = 0 Then
                FirstTable = "fp"
            End If
            Call ShowAnalysis("fp", "FP", c)
            c = c + 1
        End If
        If TbAnc.ToUpper() = "ANC.TXT" Then
            If c = 0 Then
                FirstTable = "anc"
            End If
            Call ShowAnalysis("anc", "ANC", c)
            c = c + 1
        End If
        If TbMch.ToUpper() = "MCH.TXT" Then
            If c = 0 Then
                FirstTable = "mch"
            End If
            Call ShowAnalysis("mch", "MCH", c)
            c = c + 1
        End If
        If TbPp.ToUpper() = "PP.TXT" Then
            If c = 0 Then
                FirstTable = "pp"
            End If
            Call ShowAnalysis("pp", "PP", c)
            c = c + 1
        End If

        If TbChronic.ToUpper() = "CHRONIC.TXT" Then
            If c = 0 Then
                FirstTable = "chronic"
            End If
            Call ShowAnalysis("chronic", "CHRONIC", c)
            c = c + 1
        End If

        If TbSurveil.ToUpper() = "SURVEIL.TXT" Then
            If c = 0 Then
                FirstTable = "surveil"
            End If
            Call ShowAnalysis("surveil", "SURVEIL", c)
            c = c + 1
        End If
        If TbNutri.ToUpper() = "NUTRI.TXT" Then
            If c = 0 Then
                FirstTable = "nutri"
            End If
            Call ShowAnalysis("nutri", "NUTRI", c)
            c = c + 1
        End If
        If TbDeath.ToUpper() = "DEATH.TXT" Then
            If c = 0 Then
                FirstTable = "death"
            End If
            Call ShowAnalysis("death", "DEATH", c)
            c = c + 1
        End If

        If TbNcdscreen.ToUpper() = "NCDSCREEN.TXT" Then
            If c = 0 Then
                FirstTable = "ncdscreen"
            End If
            Call ShowAnalysis("ncdscreen", "NCDSCREEN", c)
            c = c + 1
        End If
        If TbChronicfu.ToUpper() = "CHRONICFU.TXT" Then
            If c = 0 Then
                FirstTable = "chronicfu"
            End If
            Call ShowAnalysis("chronicfu", "CHRONICFU", c)
            c = c + 1
        End If
        If TbLabfu.ToUpper() = "LABFU.TXT" Then
            If c = 0 Then
                FirstTable = "labfu"
            End If
            Call ShowAnalysis("labfu", "LABFU", c)
            c = c + 1
        End If

        ' Names FirstTable in the detail heading, so it matches the table passed to
        ' ShowDataGridTable below.
        GroupBox4.Text = "รายละเอียดผลการตรวจสอบข้อมูลแฟ้ม " & FirstTable

        ' The average covers every analysed file in both grids. For example, rates of 95 and 85
        ' give 180 / 2 = 90, which is not above 90, so this block does not enable the buttons.
        If all_per / numDiv > 90 Then
            btnExportZip.Enabled = True
            btnStore.Enabled = True
        End If
        ShowDataGridTable(FirstTable)
    End Sub

    ''' <summary>
    ''' Needs an open conn and File_check set. mloop must equal the current row count of the target
    ''' grid, because the new row is addressed by that index.
    ''' </summary>
    Function ShowAnalysis(ByVal mtable As String, ByVal mword As String, ByVal mloop As Integer)
        Dim all As Integer = 0
        Dim r As Integer = 0

        If mtable = "refer" Then
            ' For refer, the total is only the service rows flagged referin or referout '1', not
            ' every service row.
            sql = "SELECT count(*) as numrows FROM servicetmp where filename = @file and (referin='1' or referout='1') "
        ElseIf mtable = "op   " Then
            sql = "SELECT count(*) as numrows FROM servicetmp where filename = @file  "

        ElseIf mtable = "drug" Then
            ' Counts distinct drug ids that join to a service row of the same package on all five
            ' keys. Drug lines with no matching visit are left out.
            sql = "select count(distinct b.id) as numrows from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where a.filename=@file and b.filename=@file "
        ElseIf mtable = "proced" Then
            sql = "select count(distinct b.id) as numrows from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where a.filename=@file and b.filename=@file "
        Else
            ' The generic case builds the table name from mtable, e.g. "epi" becomes epitmp.
            sql = "SELECT count(*) as numrows FROM " & mtable & "tmp where filename=@file "
        End If
        Command = New MySqlCommand(sql, conn)
        Command.CommandTimeout = 0
        ' Packages are stored under their file name with ".zip" appended.
        Command.Parameters.AddWithValue("@file", File_check & ".zip")
        Reader = Command.ExecuteReader
        ' The count query returns one row, so only the first row is read.
        While Reader.Read
            all = Reader("numrows")
            Exit While
        End While
        Reader.Close()

        If mtable = "refer" Then
            ' Refer failures are service errors whose err_code starts with mword ("RF"). Grouping
            ' by id counts a record with several errors once.
            sql = "select count(*) as numrows from (SELECT id FROM error_service where filename = @file and err_code like CONCAT(@word, '%') group by id) z "
        ElseIf mtable = "op   " Then
            ' Service failures are every errored service id except those whose only code is 'CID
            ' CHECK'.
            sql = "select count(*) as numrows from (SELECT id FROM error_service where filename = @file and err_code not like 'CID CHECK' group by id) z "

        ElseIf mtable = "drug" Then
            ' The failed ids are limited to the same joined set as the total, so r never exceeds
            ' all and the pass count stays non-negative.
            sql = "select count(*) as numrows from (select distinct b.id from servicetmp a inner join drugtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where a.filename=@file and b.filename=@file and b.id in (SELECT id FROM error_drug where filename = @file and err_code not like 'CID CHECK' group by id)) z "
        ElseIf mtable = "proced" Then

            sql = "select count(*) as numrows from (select distinct b.id from servicetmp a inner join procedtmp b on a.pcucode=b.pcucode and a.pid=b.pid and a.seq=b.seq and a.date_serv=b.date_serv and a.clinic=b.clinic where a.filename=@file and b.filename=@file and b.id in (SELECT id FROM error_proced where filename = @file and err_code not like 'CID CHECK' group by id)) z "
        Else
            ' Generic failures come from error_<mtable>, e.g. error_epi, again excluding 'CID
            ' CHECK'.
            sql = "select count(*) as numrows from (SELECT id FROM error_" + mtable + " where filename = @file and err_code not like 'CID CHECK' group by id) z "
        End If
        Command = New MySqlCommand(sql, conn)
        Command.CommandTimeout = 0
        Command.Parameters.AddWithValue("@file", File_check & ".zip")
        ' @word is added to every command, but only the refer query references it.
        Command.Parameters.AddWithValue("@word", mword)

        Reader = Command.ExecuteReader
        While Reader.Read
            r = Reader("numrows")
            Exit While
        End While
        Reader.Close()
        ' A type with no rows, such as REFER for a package with no referral, has nothing that
        ' failed, so it passes at 100 rather than dividing by zero.
        Dim rate As Double = If(all = 0, 100, ((all - r) * 100) / all)

        ' The routing is decided by the table name alone, independent of which grid counter the
        ' caller passed.
        If mtable.ToUpper = "DRUG" Or mtable.ToUpper = "DIAG" Or mtable.ToUpper = "PROCED" Or mtable.ToUpper = "REFER" Then
            ' Rows.Add appends, so Rows(mloop) is the new row only while the caller keeps mloop
            ' equal to the prior row count.
            DataGridView2.Rows.Add()
            If mtable.ToUpper = "REFER" Then
                DataGridView2.Rows(mloop).Cells(0).Value = mtable.ToUpper

            Else
                ' Non-refer names get ".TXT" added, e.g. diag is shown as DIAG.TXT.
                DataGridView2.Rows(mloop).Cells(0).Value = mtable.ToUpper + ".TXT"
            End If
            ' With all = 200 and r = 10, the row shows 200, 190, 10 and 95.00. The format puts
            ' group separators in large counts, e.g. 1234 as 1,234, and still shows a single 0.
            DataGridView2.Rows(mloop).Cells(1).Value = Format(all, "###,###,##0")
            DataGridView2.Rows(mloop).Cells(2).Value = Format(all - r, "###,###,##0")
            DataGridView2.Rows(mloop).Cells(3).Value = Format(r, "###,###,##0")
            DataGridView2.Rows(mloop).Cells(4).Value = Format(rate, "##0.00")
            ' numDiv and all_per are shared with Load, which resets them before the first call.
            ' Each call adds exactly one rate, whichever grid it fills.
            numDiv = numDiv + 1
            all_per = all_per + rate

        Else
            DataGridView1.Rows.Add()
            If mtable.ToUpper = "OP   " Then
                ' The service row is labelled with "OP   " itself, not a ".TXT" name.
                DataGridView1.Rows(mloop).Cells(0).Value = mtable.ToUpper

            Else
                DataGridView1.Rows(mloop).Cells(0).Value = mtable.ToUpper + ".TXT"
            End If
            DataGridView1.Rows(mloop).Cells(1).Value = Format(all, "###,###,##0")
            DataGridView1.Rows(mloop).Cells(2).Value = Format(all - r, "###,###,##0")
            DataGridView1.Rows(mloop).Cells(3).Value = Format(r, "###,###,##0")
            DataGridView1.Rows(mloop).Cells(4).Value = Format(rate, "##0.00")
            numDiv = numDiv + 1
            all_per = all_per + rate
        End If

        ' The result is always True and does not depend on the counts.
        Return True
    End Function


End Class
