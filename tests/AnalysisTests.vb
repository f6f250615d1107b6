Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>The analysis screen reopened from Results, Results' delete, and the summary report.</summary>
<Collection("program")>
Public Class AnalysisTests
    Inherits ProgramTest

    ''' <summary>
    ''' Builds the zip both tests check. Of its three persons, 1 is clean, 2 carries only CID CHECK
    ''' (which still counts as passing), and 3 fails on nation XXX. Of its visit rows, the second
    ''' service (dated 2012), the third service (with a referral) and the QQQ diagnosis are the
    ''' failing ones. The analysis grids asserted below follow from that mix.
    ''' </summary>
    Private Shared Function CheckedZip(stamp As String) As String
        Return MakeZip(Unit, stamp, New Dictionary(Of String, String) From {
            {"PERSON.TXT", String.Join(vbCrLf, {PersonHeader,
                Person("1", GoodCid, "2", "19800101"),
                Person("2", "3100000000013", "1", "19800101"),
                Person("3", GoodCid, "2", "19800101", nation:="XXX")})},
            {"SERVICE.TXT", String.Join(vbCrLf, {ServiceHeader,
                Service("1", "1", "20140105"), Service("1", "2", "20120101"), Service("1", "3", "20140105", referin:="1")})},
            {"DIAG.TXT", String.Join(vbCrLf, {DiagHeader, Diag("1", "1", "20140105", "TJ00"), Diag("1", "3", "20140105", "QQQ")})}})
    End Function

    <Fact>
    Public Sub Results_ReopenAnalysis_FiltersAndErrors_ThenDelete()
        ' Each test passes its own stamp, so the two zips get different names.
        Dim zip = CheckedZip("20140303120001")
        ' Checked hands the body the zip's file name. The body closes the analysis form left open
        ' by the check, then reaches the same form again through the Results list.
        Checked(zip, Sub(zipName)
                         Forms.frmAnalysis.Close()
                         Forms.frmMain.ตรวจสอบขอมลOPToolStripMenuItem.PerformClick()
                         Dim results = Forms.frmShowImport
                         ' Grid joins a row's cells with spaces. Cutting everything up to the
                         ' first space drops the leading column, so each row reads "file_name
                         ' date_create", in the same order as file_import.
                         Assert.Equal(Query("select concat(file_name, ' ', date_create) from file_import"), Grid(results.DataGridView1).Select(Function(x) x.Substring(x.IndexOf(" ") + 1)))
                         ' This is a lambda, not a row, because it reads results each time it
                         ' runs. After results is reassigned to the reopened list, it finds the
                         ' row in that new grid.
                         Dim row = Function() results.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = zipName)
                         results.DataGridView1.CurrentCell = row().Cells(1)
                         results.btnCheck.PerformClick()

                         Dim a = Forms.frmAnalysis
                         Assert.True(a.Visible)
                         ' Each row reads file, total, passed, failed and pass percentage. PERSON
                         ' has 2 of 3 passing, which is 66.67; OP has 1 of 3, which is 33.33.
                         Assert.Equal({"PERSON.TXT 3 2 1 66.67", "OP    3 1 2 33.33"}, Grid(a.DataGridView1))
                         Assert.Equal({"REFER 1 0 1 0.00", "DIAG.TXT 2 1 1 50.00"}, Grid(a.DataGridView2))
                         Dim pids = Function(rb As RadioButton) As String
                                        rb.PerformClick()
                                        Return String.Join(",", Grid(a.DataGridView4, 3))
                                    End Function
                         ' Each radio button refilters DataGridView4, whose column 3 holds the
                         ' pid. rbnFalse leaves the failing person 3, rbnTrue leaves the passing 1
                         ' and 2, rbnCID leaves 2 (the CID-only one), and rbnAll shows all three.
                         Assert.Equal({"3", "1,2", "2", "1,2,3"}, {pids(a.rbnFalse), pids(a.rbnTrue), pids(a.rbnCID), pids(a.rbnAll)})
                         Assert.Equal({"สมชาย", "ใจดี"}, Grid(a.DataGridView4, 5).Concat(Grid(a.DataGridView4, 6)).Distinct())
                         ' Before any person row is clicked, the error detail grid is empty.
                         Assert.Equal(0, a.DataGridView3.Rows.Count)
                         Dim click = Sub(i As Integer)
                                         a.DataGridView4.CurrentCell = a.DataGridView4(1, i)
                                         ' OnCellClick is protected, so reflection raises the
                                         ' CellClick event the form handles. Setting CurrentCell
                                         ' alone does not raise it.
                                         GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a.DataGridView4, {New DataGridViewCellEventArgs(1, i)})
                                     End Sub
                         ' With rbnAll selected, row 1 is pid 2 and row 2 is pid 3. Each click
                         ' should list that person's single code, followed by its err_detail text
                         ' from error_code.
                         For Each c In {New With {.Row = 1, .Code = "CID CHECK"}, New With {.Row = 2, .Code = "PE04"}}
                             click(c.Row)
                             Assert.Equal({c.Code & " " & CStr(Scalar("select err_detail from error_code where err_code=@p0", c.Code))}, Grid(a.DataGridView3))
                         Next
                         a.Close()

                         ' Counts what the zip left behind: its staging (tmp) and error_ rows for
                         ' every record type, plus its file_import row. The delete must bring this
                         ' to zero.
                         Dim left = Function() RecordTypes.Sum(Function(t) CLng(Scalar("select (select count(*) from " & t & "tmp where filename=@p0) + (select count(*) from error_" & t & " where filename=@p0)", zipName))) + CLng(Scalar("select count(*) from file_import where file_name=@p0", zipName))
                         ' The 8 is the 3 + 3 + 2 loaded lines. The 5 matches one error row for
                         ' each failing person, service and diagnosis counted above.
                         Assert.Equal(8L + 5 + 1, left()) ' staging, error and file_import rows
                         Forms.frmMain.ตรวจสอบขอมลOPToolStripMenuItem.PerformClick()
                         results = Forms.frmShowImport
                         results.DataGridView1.CurrentCell = row().Cells(1)
                         ' Answering Yes confirms the delete. Seen(0) is the confirmation that
                         ' names the zip; Seen(1) is the completion message.
                         Using answer As New DialogAnswerer("Yes")
                             results.btnDel.PerformClick()
                             Assert.Contains(zipName, answer.Seen(0))
                             Assert.Equal("ลบข้อมูลเรียบร้อยแล้ว", answer.Seen(1))
                         End Using
                         ' The delete removes every staging, error and file_import row of the zip,
                         ' not just the listed entry.
                         Assert.Equal(0L, left())
                         Assert.DoesNotContain(zipName, Grid(results.DataGridView1, 1))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Report_OpensThePreview_PageDrawsEachFileRowOfTheCheckedZip()
        Dim zip = CheckedZip("20140303120002")
        Checked(zip, Sub(zipName)
                         Dim a = Forms.frmAnalysis
                         ' preview holds the first visible preview dialog once the timer finds it.
                         ' ticks counts the timer ticks after that.
                         Dim preview As PrintPreviewDialog = Nothing, ticks = 0
                         ' No printer here: Mono's preview says so in a box, which the answerer closes.
                         Using t As New Timer With {.Interval = 100}, answer As New DialogAnswerer()
                             ' PerformClick blocks while the preview is shown, so only this timer
                             ' can act. Once preview is found it is kept, and after six more ticks
                             ' (about 0.6 s at 100 ms) the dialog is closed so the click returns.
                             AddHandler t.Tick, Sub()
                                                    preview = If(preview, Application.OpenForms.OfType(Of PrintPreviewDialog).FirstOrDefault(Function(f) f.Visible))
                                                    If preview IsNot Nothing Then ticks += 1
                                                    If ticks > 5 Then preview.Close()
                                                End Sub
                             t.Start()
                             a.btnReport.PerformClick()
                         End Using
                         ' The preview must be showing the analysis form's own PrintDocument1, not
                         ' a copy.
                         Assert.Same(a.PrintDocument1, preview.Document)

                         ' The page the preview asks for, drawn onto a bitmap as PrintDocument raises it.
                         Dim page As New Bitmap(850, 1100)
                         Using g = Graphics.FromImage(page)
                             g.Clear(Color.White)
                             ' The margin bounds are 650 by 900 inside an 850 by 1100 page, which
                             ' is a letter page at 100 pixels per inch with one-inch margins.
                             Dim e As New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), New PageSettings())
                             ' OnPrintPage is protected. Invoking it raises the form's PrintPage
                             ' handler with this event, so the page is drawn onto the bitmap.
                             GetType(PrintDocument).GetMethod("OnPrintPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a.PrintDocument1, {e})
                             ' Both tables fit on one page.
                             Assert.False(e.HasMorePages)
                         End Using
                         ' Rows are drawn 30 px apart with cells at these x; the Add On table starts 100 px below the first one's rows.
                         Dim ink = Function(x As Integer, top As Integer) Enumerable.Range(x, 40).Any(Function(px) Enumerable.Range(top + 16, 9).Any(Function(py) page.GetPixel(px, py).R < 128))
                         ' 195 and 225 are the two rows of the first table; DataGridView1 has two
                         ' rows. A third row would fall at 255, so the second table starts 100 px
                         ' lower, at 355, with its rows at 355 and 385.
                         For Each top In {195, 225, 355, 385}
                             Assert.All({50, 240, 365, 510, 648}, Sub(x) Assert.True(ink(x, top), x & "," & top))
                         Next
                         ' Neither table has a third row, so there is no text at 255 or at 415.
                         Assert.False(ink(240, 255))
                         Assert.False(ink(240, 415))
                     End Sub)
    End Sub

End Class
