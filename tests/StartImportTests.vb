Imports WindowsApplication1.My

''' <summary>Start, the MySQL settings, and Import > Browse then Check, run as the menu runs them.</summary>
<Collection("program")>
Public Class StartImportTests
    Inherits ProgramTest

    <Fact>
    Public Sub Start_SplashShowsMainWithWarning_MenuWaitsForAcceptance()
        ' The splash opens the main form by itself. WaitFor polls until the main form is visible
        ' and the splash is gone.
        Forms.frmSplash.Show()
        Assert.True(WaitFor(Function() Application.OpenForms.OfType(Of frmMain).Any(Function(f) f.Visible)))
        Assert.True(WaitFor(Function() Forms.frmSplash.IsDisposed OrElse Not Forms.frmSplash.Visible))
        Dim main = Forms.frmMain
        Assert.Same(main, Forms.frmWarning.MdiParent)
        Assert.True(Forms.frmWarning.Visible)
        ' The first six menu items stay disabled until the warning's button is clicked.
        Assert.All(Enumerable.Range(0, 6), Sub(i) Assert.False(main.MenuStrip1.Items(i).Enabled))
        Forms.frmWarning.Button1.PerformClick()
        Assert.All(Enumerable.Range(0, 6), Sub(i) Assert.True(main.MenuStrip1.Items(i).Enabled))
    End Sub

    <Fact>
    Public Sub MySqlSettings_SaveWritesTheLineThatConnectMysqlOpens_TestReportsIt()
        ' The connection settings file sits next to the program. It is deleted so the settings
        ' form opens empty, and rewritten in Finally.
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mysql_connect.txt")
        Dim kept = IO.File.ReadAllText(file)
        IO.File.Delete(file)
        Try
            OpenMain()
            Forms.frmMain.MySQLToolStripMenuItem.PerformClick()
            Dim f = Forms.frmMySQLSetup
            Assert.Equal("", f.txtIP.Text)
            ' Only the first line is used, with any leading byte-order mark removed.
            Dim line = kept.Split({vbCr, vbLf}, StringSplitOptions.None)(0).TrimStart(ChrW(&HFEFF))
            Dim v = line.Split("|"c)
            ' The line holds address, database, user, password and port, separated by '|'.
            f.txtIP.Text = v(0) : f.txtDbname.Text = v(1) : f.txtUser.Text = v(2) : f.txtPass.Text = v(3) : f.txtPort.Text = v(4)
            Using answer As New DialogAnswerer()
                f.btnSave.PerformClick()
                ' Save writes the same line back, which ConnectMysql then reads.
                Assert.Equal(line, IO.File.ReadAllLines(file)(0).TrimStart(ChrW(&HFEFF)))
                Assert.True(Module1.ConnectMysql())
                Assert.Equal("oppp_db57", New MySql.Data.MySqlClient.MySqlCommand("select database()", Module1.conn).ExecuteScalar())
                ' Seen(0) is the save box. Port 1 makes the first test fail (Seen(1)), and the
                ' real port makes the second succeed (Seen(2)).
                f.txtPort.Text = "1"
                f.btnTest.PerformClick()
                f.txtPort.Text = v(4)
                f.btnTest.PerformClick()
                Assert.StartsWith("ไม่สามารถเชื่อมต่อ", answer.Seen(1))
                Assert.StartsWith("สามารถเชื่อมต่อ", answer.Seen(2))
            End Using
            f.Close()
            Assert.True(Forms.frmMain.MenuStrip1.Items(0).Enabled)
        Finally
            IO.File.WriteAllText(file, kept)
        End Try
    End Sub

    <Fact>
    Public Sub ImportBrowseThenCheck_LoadsTheZipIntoStagingAndOpensTheAnalysis_InAMonthFirstCultureToo()
        ' Two persons, one visit and one diagnosis, each line ending in CRLF.
        Dim zip = MakeZip(Unit, "20140101120000", New Dictionary(Of String, String) From {
            {"PERSON.TXT", PersonHeader & vbCrLf & Person("1", "3100000000010", "1", "19800101") & vbCrLf & Person("2", "3100000000011", "2", "19900101") & vbCrLf},
            {"SERVICE.TXT", ServiceHeader & vbCrLf & Service("1", "1", "20140105") & vbCrLf},
            {"DIAG.TXT", DiagHeader & vbCrLf & Diag("1", "1", "20140105", "J00") & vbCrLf}})
        Dim zipName = Path.GetFileName(zip)
        Using UnitInSetup(Unit)
            Try
                OpenMain()
                Forms.frmMain.นำขอมลเขาToolStripMenuItem.PerformClick()
                Dim import = Forms.frmImport
                Assert.True(import.Visible)
                ' The answerer answers the open-file dialog with the zip's path.
                Using New DialogAnswerer(fileName:=zip)
                    import.btnBrowse.PerformClick()
                End Using
                Assert.Equal(zip, import.txtFilename.Text)
                ' Browse lists one row for each of the three files in the zip.
                Assert.Equal(3, import.DataGridView1.Rows.Count)
                ' The check runs under en-US, where dates are month first. date_create is then
                ' read as en-US and must fall within the last two minutes.
                InCulture("en-US", Sub() import.btCheck.PerformClick())
                Assert.InRange(Date.Parse(CStr(Scalar("select date_create from file_import where file_name=@p0", zipName)), New Globalization.CultureInfo("en-US")), Now.AddMinutes(-2), Now)
                Assert.Equal(2L, Scalar("select count(*) from persontmp where filename=@p0", zipName))
                Assert.Equal("3100000000011", Scalar("select cid from persontmp where filename=@p0 and pid='2'", zipName))
                Assert.Equal(1L, Scalar("select count(*) from servicetmp where filename=@p0 and date_serv='20140105'", zipName))
                Assert.Equal("J00", Scalar("select diagcode from diagtmp where filename=@p0", zipName))
                Assert.Equal(1L, Scalar("select count(*) from file_import where file_name=@p0", zipName))
                Assert.True(Forms.frmAnalysis.Visible)
                Assert.Equal("PERSON.TXT", Forms.frmAnalysis.DataGridView1.Rows(0).Cells(0).Value)
                Assert.Equal("2", Forms.frmAnalysis.DataGridView1.Rows(0).Cells(1).Value)
            Finally
                DeleteImport(zipName)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Browse_RefusesAShortName_WritesNothingOutsideTheNamedFolder_ReportsAnEmptyFile()
        ' An entry at the zip's root, outside the folder the zip's files belong in.
        Dim outside = Guid.NewGuid().ToString("N") & ".txt"
        Dim rootZip = MakeZip(Unit, "20140101120001", New Dictionary(Of String, String))
        Using z = Ionic.Zip.ZipFile.Read(rootZip)
            z.AddEntry(outside, "x")
            z.Save()
        End Using
        Dim browse = Function(zip As String) As String
                         Using answer As New DialogAnswerer(fileName:=zip)
                             Forms.frmImport.btnBrowse.PerformClick()
                             ' Seen(0) is the file dialog's answer. The result is the first
                             ' message box, or Nothing if none was shown.
                             Return answer.Seen.Skip(1).FirstOrDefault()
                         End Using
                     End Function
        Using UnitInSetup(Unit)
            OpenMain()
            Forms.frmMain.นำขอมลเขาToolStripMenuItem.PerformClick()
            ' A zip named with the stamp "2014" has the wrong name format and is refused.
            Assert.StartsWith("รูปแบบไฟล์นำเข้าไม่ถูกต้อง", browse(MakeZip(Unit, "2014", New Dictionary(Of String, String) From {{"PERSON.TXT", PersonHeader}})))
            ' The root entry is refused, and it is not written next to the program either.
            Assert.StartsWith(" ตำแหน่งที่เก็บไฟล์ไม่ถูกต้อง", browse(rootZip))
            Assert.False(File.Exists(Path.Combine(MyProject.Application.Info.DirectoryPath, outside)))
            ' An empty PERSON.TXT shows no box. The fault appears in the file's grid row instead.
            Assert.Null(browse(MakeZip(Unit, "20140101120002", New Dictionary(Of String, String) From {{"PERSON.TXT", ""}})))
            Dim row = Forms.frmImport.DataGridView1.Rows(0)
            Assert.Equal({"PERSON.TXT", "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม PERSON"}, {row.Cells(1).Value, row.Cells(2).Value})
        End Using
    End Sub
End Class
