Imports WindowsApplication1.My

''' <summary>Settings, related tables, stored imports, About, the web link and Exit, run as the menu runs them.</summary>
<Collection("program")>
Public Class MenuTests
    Inherits ProgramTest

    ''' <summary>Runs act once, from a timer, on the first visible modal T while a handler waits in ShowDialog.</summary>
    Private Shared Sub OnModal(Of T As Form)(act As Action(Of T))
        ' ShowDialog blocks the code that opened the form, so a polling timer is the only way to
        ' reach the modal form. Disposing the timer inside its own tick stops further ticks, so
        ' act runs once.
        Dim tick As New Timer With {.Interval = 100}
        AddHandler tick.Tick, Sub()
                                  Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                  If f Is Nothing Then Return
                                  tick.Dispose()
                                  act(f)
                              End Sub
        tick.Start()
    End Sub

    <Fact>
    Public Sub ServiceUnit_ShowsHospitalAndProvince_SaveWritesSetup_UnknownRefused_ImportAsksFirst_AboutShowsIt()
        ' Saves the five setup fields so they can be restored in Finally; concat_ws joins them
        ' with '|'.
        Dim kept = Query("select concat_ws('|',hmain,hname,province_id,province_name,nhso_zone) from setup where id=1")(0).Split("|"c)
        ' T0001 belongs to province T1, which carries zone T9. T0003 names province T8, which has
        ' no province row.
        Scalar("insert into province values('T1','จังหวัดทดสอบ','T9'); insert into hospital values('T0001','หน่วยทดสอบ','T1'),('T0003','ไม่มีจังหวัด','T8')")
        Try
            ' 999999999 has no hospital row. With that unit set, the import menu opens frmSetup
            ' modally instead of frmImport.
            Scalar("update setup set hmain='999999999' where id=1")
            OpenMain()
            Dim modalSetup = False
            OnModal(Of frmSetup)(Sub(f)
                                     modalSetup = True
                                     f.btnCancel.PerformClick()
                                 End Sub)
            Forms.frmMain.นำขอมลเขาToolStripMenuItem.PerformClick()
            Assert.True(modalSetup)
            Assert.False(Application.OpenForms.OfType(Of frmImport).Any())

            Forms.frmMain.หนวยบรการToolStripMenuItem1.PerformClick()
            Dim setup = Forms.frmSetup
            Assert.Same(Forms.frmMain, setup.MdiParent)
            ' Cleared so the assertion after saving shows that Save itself sets ses_hmain.
            Module1.ses_hmain = Nothing
            Using answer As New DialogAnswerer()
                ' Setting the text runs the hospital lookup at once. T0002 is not found, so Save
                ' is refused and setup keeps 999999999.
                setup.txtHmain.Text = "T0002"
                Assert.Equal("ไม่พบข้อมูล", setup.txtHname.Text)
                setup.btnSave.PerformClick()
                Assert.Equal("999999999", Scalar("select hmain from setup where id=1"))
                ' T0003's province has no row, so the name is found but the province box stays
                ' empty.
                setup.txtHmain.Text = "T0003"
                Assert.Equal({"ไม่มีจังหวัด", ""}, {setup.txtHname.Text, setup.txtProv.Text})
                setup.txtHmain.Text = "T0001"
                Assert.Equal({"หน่วยทดสอบ", "จังหวัดทดสอบ"}, {setup.txtHname.Text, setup.txtProv.Text})
                setup.btnSave.PerformClick()
                ' Seen lists both boxes in order: first the refusal for T0002, then the success
                ' for T0001.
                Assert.Equal({"กรุณาระบุ รหัสหน่วยบริการให้ถูกต้อง", "บันทึก ตั้งค่าหน่วยบริการเรียบร้อยแล้ว"}, answer.Seen)
            End Using
            ' Save writes the hospital's name and province, plus the nhso_zone taken from the
            ' province row (T9).
            Assert.Equal("T0001|หน่วยทดสอบ|T1|จังหวัดทดสอบ|T9", Query("select concat_ws('|',hmain,hname,province_id,province_name,nhso_zone) from setup where id=1")(0))
            Assert.Equal("T0001", Module1.ses_hmain)
            ' A successful save closes and disposes the setup form.
            Assert.True(setup.IsDisposed)

            ' The About form shows the unit just saved.
            Forms.frmMain.เกยวกบโปรแกรมToolStripMenuItem.PerformClick()
            Assert.Equal({"T0001", "หน่วยทดสอบ"}, {Forms.frmAbout.lblHmain.Text, Forms.frmAbout.lblHname.Text})
        Finally
            Scalar("update setup set hmain=@p0,hname=@p1,province_id=@p2,province_name=@p3,nhso_zone=@p4 where id=1", kept)
            Scalar("delete from hospital where hmain in ('T0001','T0003'); delete from province where province_id='T1'")
        End Try
    End Sub

    <Fact>
    Public Sub RelatedTables_EachItemListsItsTable_SearchFindsByCodeAndName()
        ' menu item, table, code column, name column; error codes, ICD10 and ICD9 are searched by code only.
        Dim items = {
            "หนวยบรการ|hospital|hmain|hname", "ยา|drug24|didstd|drugname", "ErrorCode|error_code|err_code|err_detail*",
            "Clinic|clinic|clinic_id|clinic_detail", "ICD10|icd10|code|desc_r*", "ICD9|icd9|code|desc_r*",
            "วคซน|vaccine|vcctype|vccname_th", "แผนกทรบบรการ|education|educate_id|educate_name", "สญชาต|nation|nation_id|nation_name",
            "ศาสนา|religion|religion_id|religion_name", "อาชพ|occupation|occupa_id|occupa_name", "โรคเรอรง|chronic_diag|code|desc_r",
            "โรคเฝาระวงทางระบาดวทยา|surveil_diag|code|name_eng", "หตถการทางทนตกรรม|dental_diag|code|desc_dent"}.Select(Function(x) x.Split("|"c)).ToArray()
        ' Each entry is split into the menu-item prefix, the table, the code column and the name
        ' column. A trailing * on the name marks a table that is searched by code only.
        OpenMain()
        Try
            For Each it In items
                Dim nameCol = it(3).TrimEnd("*"c)
                ' Adds two known rows to each table. The trailing * is trimmed first so the real
                ' column name is used.
                Scalar("insert into " & it(1) & "(" & it(2) & "," & nameCol & ") values('T9A1','ทดสอบหนึ่ง'),('T9A2','ทดสอบสอง')")
                ' The dropdown item is looked up by its Name, which is the prefix plus
                ' "ToolStripMenuItem".
                Dim item = DirectCast(Forms.frmMain.ตารางทเกยวของToolStripMenuItem.DropDownItems(it(0) & "ToolStripMenuItem"), ToolStripMenuItem)
                item.PerformClick()
                Dim f = Forms.frmImportLookup
                ' Only the first two columns, code and name, are compared.
                Dim listed = Grid(f.DataGridView1, sep:="|").Select(Function(r) String.Join("|", r.Split("|"c).Take(2))).ToArray()
                ' The lookup lists every row of its table, not a page of them.
                Assert.Equal(Scalar("select count(*) from " & it(1)), CLng(listed.Length))
                Assert.Contains("T9A2|ทดสอบสอง", listed)
                ' btnFind comes first, then the search text is typed, then btnSearch. The result
                ' is the code column of the filtered grid.
                Dim search = Function(text As String)
                                 f.btnFind.PerformClick()
                                 f.txtSearch.Text = text
                                 f.btnSearch.PerformClick()
                                 Return Grid(f.DataGridView1, sep:="|").Select(Function(r) r.Split("|"c)(0)).ToArray()
                             End Function
                Assert.Equal({"T9A1"}, search("T9A1"))
                ' Searching by name finds T9A2, except on tables marked *, where it finds nothing.
                Assert.Equal(If(it(3).EndsWith("*"), New String() {}, {"T9A2"}), search("ทดสอบสอง"))
                f.Close()
                ' Rows are removed after each item. Finally repeats the delete in case an
                ' iteration fails partway.
                Scalar("delete from " & it(1) & " where " & it(2) & " in ('T9A1','T9A2')")
            Next
        Finally
            For Each it In items
                Scalar("delete from " & it(1) & " where " & it(2) & " in ('T9A1','T9A2')")
            Next
        End Try
    End Sub

    ''' <summary>Related tables > item, เลือกไฟล์นำเข้า on a new TIS-620 file of lines, then นำข้อมูลเข้า; what the boxes said.</summary>
    Private Shared Function ImportLookup(item As String, ParamArray lines() As String) As List(Of String)
        ' A new GUID name keeps each call's file separate.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllLines(file, lines, Text.Encoding.GetEncoding(874))
        DirectCast(Forms.frmMain.ตารางทเกยวของToolStripMenuItem.DropDownItems(item & "ToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        ' The answerer answers the open-file dialog with this file. Button1 then loads it, and
        ' Seen returns every box shown.
        Using answer As New DialogAnswerer(fileName:=file)
            Forms.frmImportLookup.btnBrowse.PerformClick()
            Forms.frmImportLookup.Button1.PerformClick()
            Return answer.Seen
        End Using
    End Function

    <Fact>
    Public Sub RelatedTables_ImportLoadsTheFileIntoTableAndGrid_AKeyAlreadyThereIsReplaced()
        OpenMain()
        ' An existing T9B1 with old text, to show that the import replaces the row instead of
        ' adding a duplicate.
        Scalar("insert into icd9 values('T9B1','เก่า','0')")
        Try
            ' The first line names the columns; the next two are data lines.
            ImportLookup("ICD9", "code|desc_r|validcode", "T9B1|ใหม่|1", "T9B2|สอง|0")
            Dim f = Forms.frmImportLookup
            Assert.Equal({"T9B1|ใหม่|1", "T9B2|สอง|0"}, Query("select concat_ws('|',code,desc_r,validcode) from icd9 where code like 'T9B%' order by code"))
            Assert.Equal({"T9B1|ใหม่|1", "T9B2|สอง|0"}, Grid(f.DataGridView1, sep:="|").Where(Function(r) r.StartsWith("T9B")))
            ' Label1 shows the table's total count in the ###,###,##0 format.
            Assert.Equal("จำนวนข้อมูล " & Format(Scalar("select count(*) from icd9"), "###,###,##0") & " รายการ", f.Label1.Text)
        Finally
            Scalar("delete from icd9 where code like 'T9B%'")
        End Try
    End Sub

    <Fact>
    Public Sub RelatedTables_ImportOfALineWithAnotherFieldCount_ShowsTheMessage_LoadsNothing()
        OpenMain()
        Dim before = Scalar("select count(*) from hospital")
        ' The second data line has two fields where the header has three. The last box shows the
        ' message, and the hospital count stays the same.
        Assert.Equal("กรุณาเลือกข้อมูลให้ถูกต้อง", ImportLookup("หนวยบรการ", "hmain|hname|province_id", "T9B1|หน่วยหนึ่ง|50", "T9B2|หน่วยสอง").Last().Trim())
        Assert.Equal(before, Scalar("select count(*) from hospital"))
    End Sub

    <Fact>
    Public Sub ManageImported_ListsFileRec_DetailCountsPerType_DeleteEmptiesEveryAllTable()
        ' Sorted, because the detail grid lists the types in alphabetical order.
        Dim types = RecordTypes.OrderBy(Function(t) t).ToArray()
        Dim zipName = "F21_" & Unit & "_20140303120000.zip", other = "F21_" & Unit & "_20140303130000.zip"
        Try
            ' Both zips get a file_rec row and an all_person row. The loop then adds one more row
            ' per type for zipName, so its person count is 2.
            Scalar("insert into file_rec values(@p0,'03/03/2014'),(@p1,'04/03/2014'); insert into all_person(filename) values(@p0),(@p1)", zipName, other)
            For Each t In types
                Scalar("insert into all_" & t & "(filename) values(@p0)", zipName)
            Next
            OpenMain()
            Dim listed As String() = Nothing, detail As String() = Nothing, after As String() = Nothing
            ' frmListImport opens modally from the menu, and its btnCheck opens frmListDetail
            ' modally too. So the inner OnModal is armed before that click, and the outer handler
            ' resumes once the detail closes.
            OnModal(Of frmListImport)(Sub(f)
                                          listed = Grid(f.DataGridView1, sep:="|")
                                          f.DataGridView1.CurrentCell = f.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(1).Value = zipName).Cells(1)
                                          OnModal(Of frmListDetail)(Sub(d)
                                                                        detail = Grid(d.DataGridView1, sep:="|")
                                                                        d.Close()
                                                                    End Sub)
                                          f.btnCheck.PerformClick()
                                          Using New DialogAnswerer("Yes")
                                              f.btnDel.PerformClick()
                                          End Using
                                          after = Grid(f.DataGridView1, sep:="|")
                                          f.Close()
                                      End Sub)
            Forms.frmMain.จดการขอมลนำเขาToolStripMenuItem.PerformClick()
            Assert.Contains(listed, Function(r) r.EndsWith("|" & zipName & "|03/03/2014"))
            Assert.Contains(listed, Function(r) r.EndsWith("|" & other & "|04/03/2014"))
            ' Each detail row is its number, the type in upper case and its row count: 2 for
            ' person, 1 for the others.
            Assert.Equal(types.Select(Function(t, i) (i + 1) & "|" & t.ToUpper() & "|" & If(t = "person", 2, 1)), detail)
            ' The delete clears zipName from the list and from every all_ table, but leaves the
            ' other zip's rows.
            Assert.DoesNotContain(after, Function(r) r.Contains(zipName))
            Assert.Contains(after, Function(r) r.Contains(other))
            Assert.Equal(0L, Scalar("select count(*) from file_rec where file_name=@p0", zipName))
            Assert.All(types, Sub(t) Assert.Equal(0L, Scalar("select count(*) from all_" & t & " where filename=@p0", zipName)))
            Assert.Equal(1L, Scalar("select count(*) from all_person where filename=@p0", other))
        Finally
            DeleteImport(zipName)
            DeleteImport(other)
        End Try
    End Sub

    <Fact>
    Public Sub WebLink_NoOpensNothing_YesOpensBrowserChild_ExitClosesMain()
        OpenMain()
        Dim main = Forms.frmMain
        ' Answering No to the prompt, which mentions the Internet, opens nothing.
        Using answer As New DialogAnswerer("No")
            main.ToolStripMenuItem1.PerformClick()
            Assert.Contains("Internet", answer.Seen.Single())
        End Using
        Assert.False(Application.OpenForms.OfType(Of frmBrowser).Any())
        ' Answering Yes opens frmBrowser as a child of the main form.
        Using New DialogAnswerer("Yes")
            main.ToolStripMenuItem1.PerformClick()
        End Using
        Dim browser = Application.OpenForms.OfType(Of frmBrowser).Single()
        Assert.True(browser.Visible)
        Assert.Same(main, browser.MdiParent)
        ' Mono's WebBrowser has no engine here (Mono.NullBrowser), and its Url reads the loaded page, so it stays Nothing.

        main.ออกจากโปรแกรมToolStripMenuItem.PerformClick()
        ' Exit disposes the main form along with its MDI child.
        Assert.True(main.IsDisposed AndAlso browser.IsDisposed)
    End Sub
End Class
