Imports Ionic.Zip
Imports System.Xml.Linq

''' <summary>Analysis > store, export (zip) and XML export of a checked zip, run as the buttons run them.</summary>
<Collection("program")>
Public Class StoreExportTests
    Inherits ProgramTest

    ''' <summary>
    ''' PERSON 1-10 pass, 11 has only CID CHECK, 12 fails (PE04); the ANC of 1 passes. Pass rates
    ''' 91.67 and 100 average above 90, so store and export are enabled.
    ''' </summary>
    Private Shared ReadOnly Persons As String() = Enumerable.Range(1, 12).Select(Function(i) Person(CStr(i), If(i = 11, "3100000000013", GoodCid), "2", "19800101", nation:=If(i = 12, "XXX", "T99"))).ToArray()

    ''' <summary>
    ''' With visits, a visit of PERSON 1 is listed twice in SERVICE, with no referral, and has a
    ''' diagnosis, a drug and a procedure; every one passes.
    ''' </summary>
    Private Shared Function PassingZip(stamp As String, Optional visits As Boolean = False) As String
        ' PERSON and ANC are always present; the visit files are added only on request.
        Dim files As New Dictionary(Of String, String) From {
            {"PERSON.TXT", String.Join(vbCrLf, {PersonHeader}.Concat(Persons))},
            {"ANC.TXT", AncHeader & vbCrLf & Anc("1", "1", "20140105")}}
        If visits Then
            ' The same visit appears twice, so storing keeps both SERVICE lines.
            files.Add("SERVICE.TXT", String.Join(vbCrLf, {ServiceHeader, Service("1", "1", "20140105"), Service("1", "1", "20140105")}))
            files.Add("DIAG.TXT", DiagHeader & vbCrLf & Diag("1", "1", "20140105", "TJ00"))
            files.Add("DRUG.TXT", DrugHeader & vbCrLf & Drug("T100"))
            ' PROCED is built from its raw fields: unit, pid 1, seq 1, the visit date, the
            ' procedure code and the rest.
            files.Add("PROCED.TXT", ProcedHeader & vbCrLf & String.Join("|", {Unit, "1", "1", "20140105", "T9900", "100", "20140101120000", "T0100", "1", GoodCid}))
        End If
        Return MakeZip(Unit, stamp, files)
    End Function

    ''' <summary>
    ''' Builds a DRUG line for pid 1, seq 1 on the visit date; only didstd varies. T100 passes, and
    ''' T404 is reported as RX04.
    ''' </summary>
    Private Shared Function Drug(didstd As String) As String
        Return String.Join("|", {Unit, "1", "1", "20140105", "D1", "1", "10", "5", "ยาทดสอบ", didstd, "1", "1", "20140101120000", "T0100", GoodCid})
    End Function

    ''' <summary>Clicks an analysis button that asks for a folder, answering with a new one; its entries.</summary>
    Private Shared Function ExportTo(button As Button, folder As String) As String()
        ' The folder is created first, so that the dialog's answer names a folder that exists.
        Directory.CreateDirectory(folder)
        Using answer As New DialogAnswerer(folder:=folder)
            button.PerformClick()
            ' Two entries are seen: the folder answer and the completion box.
            Assert.Equal(2, answer.Seen.Count)
        End Using
        Return Directory.GetFileSystemEntries(folder)
    End Function

    ''' <summary>Every file in the zip by its name, read in code page 874.</summary>
    Private Shared Function Entries(zip As String) As Dictionary(Of String, String)
        Using z = ZipFile.Read(zip)
            ' Directory entries are skipped. Each key is the entry's path inside the zip,
            ' including its folder.
            Return z.Entries.Where(Function(e) Not e.IsDirectory).ToDictionary(Function(e) e.FileName,
                Function(e) New StreamReader(e.OpenReader(), Text.Encoding.GetEncoding(874)).ReadToEnd())
        End Using
    End Function

    <Fact>
    Public Sub Store_CopiesPassedAndCidOnlyRecordsToAllTables_EachDrugAndProcedureOnce_RecordsTheZipInFileRec()
        Dim zip = PassingZip("20140303120000", visits:=True)
        Checked(zip, Sub(zipName)
                         Dim analysis = Forms.frmAnalysis
                         ' No SERVICE line has a referral, so REFER counts 0 and shows 100.00.
                         ' Each other visit file passes in full.
                         Assert.Equal({"REFER 0 0 0 100.00", "DIAG.TXT 1 1 0 100.00", "DRUG.TXT 1 1 0 100.00", "PROCED.TXT 1 1 0 100.00"}, Grid(analysis.DataGridView2))
                         Assert.True(analysis.btnStore.Enabled)
                         Dim enabledWhileStoring As New List(Of Boolean)
                         ' Label4 changes as storing progresses. Each change records whether
                         ' btnStore was enabled at that moment.
                         AddHandler analysis.Label4.TextChanged, Sub() enabledWhileStoring.Add(analysis.btnStore.Enabled)
                         InCulture("en-US", Sub() analysis.btnStore.PerformClick())
                         Assert.DoesNotContain(True, enabledWhileStoring)
                         ' Persons 1 to 11 are stored and 12, which failed, is not. pid+0 sorts
                         ' the pids as numbers.
                         Assert.Equal(Enumerable.Range(1, 11).Select(Function(i) CStr(i)), Query("select pid from all_person where filename=@p0 order by pid+0", zipName))
                         Assert.Equal({"1"}, Query("select pid from all_anc where filename=@p0", zipName))
                         Assert.Equal({"สมชาย ใจดี"}, Query("select distinct concat(fname,' ',lname) from all_person where filename=@p0", zipName))
                         ' Both SERVICE lines are kept, while DRUG and PROCED are stored once
                         ' each.
                         Assert.Equal({2L, 1L, 1L}, {"service", "drug", "proced"}.Select(Function(t) Scalar("select count(*) from all_" & t & " where filename=@p0", zipName)))
                         Assert.InRange(Date.Parse(CStr(Scalar("select date_create from file_rec where file_name=@p0", zipName)), New Globalization.CultureInfo("en-US")), Now.AddMinutes(-2), Now)
                         ' After a store, btnStore stays disabled so the zip cannot be stored
                         ' twice.
                         Assert.False(analysis.btnStore.Enabled)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Store_AFailurePartwayStoresNothing_FreesTheConnection_AndTheRetryStoresEachRecordOnce()
        Dim zip = PassingZip("20140303120003")
        Checked(zip, Sub(zipName)
                         Dim analysis = Forms.frmAnalysis
                         Dim persons = Function() Scalar("select count(*) from all_person where filename=@p0", zipName)
                         ' Without all_anc, storing fails after persons have already been written.
                         Scalar("rename table all_anc to all_anc_away")
                         Try
                             Assert.ThrowsAny(Of Exception)(Sub() analysis.btnStore.PerformClick())
                         Finally
                             Scalar("rename table all_anc_away to all_anc")
                         End Try
                         ' The failure undoes the person rows written before it.
                         Assert.Equal(0L, persons())
                         ' The shared connection can still run commands after the failure.
                         Assert.Equal(1L, New MySql.Data.MySqlClient.MySqlCommand("select 1", Module1.conn).ExecuteScalar())
                         ' The progress panel is hidden and btnStore is enabled again, so a retry
                         ' is possible.
                         Assert.False(analysis.Panel1.Visible)
                         Assert.True(analysis.btnStore.Enabled)
                         analysis.btnStore.PerformClick()
                         ' The retry stores each of the 11 persons once.
                         Assert.Equal(11L, persons())
                     End Sub)
    End Sub

    <Fact>
    Public Sub Export_ZipsOneTxtPerTypeWithItsHeaderAndOnlyThePassedRecords_NothingWhenCancelled()
        Dim zip = PassingZip("20140303120001", visits:=True)
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Checked(zip, Sub(zipName)
                         Try
                             ' An empty folder answer cancels the export. The answer is the only
                             ' entry seen, and no file is made.
                             Using cancel As New DialogAnswerer(folder:="")
                                 Forms.frmAnalysis.btnExportZip.PerformClick()
                                 Assert.Equal({""}, cancel.Seen)
                             End Using
                             Dim made = ExportTo(Forms.frmAnalysis.btnExportZip, folder).Single()
                             Dim name = Path.GetFileNameWithoutExtension(made)
                             Assert.Matches("^F21_10999_\d{14}\.zip$", Path.GetFileName(made))
                             Dim files = Entries(made)
                             ' Each type becomes a lower-case .txt inside a folder named after the
                             ' zip.
                             Assert.Equal({"anc", "diag", "drug", "person", "proced", "service"}.Select(Function(t) name & "/" & t & ".txt"), files.Keys.OrderBy(Function(k) k))
                             ' Splitting on CR and LF with empties removed yields one entry per
                             ' line.
                             Dim lines = Function(file As String) files(name & "/" & file).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                             ' The header matches apart from letter case.
                             Assert.Equal(PersonHeader, lines("person.txt")(0), ignoreCase:=True)
                             ' Only the 11 passing persons are exported; person 12 is left out.
                             Assert.Equal(Persons.Take(11), lines("person.txt").Skip(1))
                             Assert.Equal(AncHeader, lines("anc.txt")(0), ignoreCase:=True)
                             Assert.Equal({Anc("1", "1", "20140105")}, lines("anc.txt").Skip(1))
                             Assert.Equal({Drug("T100")}, lines("drug.txt").Skip(1))
                         Finally
                             If Directory.Exists(folder) Then Directory.Delete(folder, True)
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub XmlExport_ZipsTheFailedRecordsWithTheirCodes_WithoutApostrophes_OpXmlShowsThemThroughItsStylesheet()
        ' Persons 1 and 11 pass, and 12 fails with PE04. The second service has an old date, and
        ' the third has a clinic containing an apostrophe.
        Dim zip = MakeZip(Unit, "20140303120002", New Dictionary(Of String, String) From {
            {"PERSON.TXT", String.Join(vbCrLf, {PersonHeader, Persons(0), Persons(10), Persons(11)})},
            {"SERVICE.TXT", String.Join(vbCrLf, {ServiceHeader,
                Service("1", "1", "20140105"), Service("1", "1", "20140105"), Service("1", "2", "20120101"), Service("1", "3", "20140105", clinic:="Z'ก")})},
            {"DIAG.TXT", DiagHeader & vbCrLf & Diag("1", "1", "20140105", "TJ00")},
            {"DRUG.TXT", DrugHeader & vbCrLf & Drug("T404")}})
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Checked(zip, Sub(zipName)
                         Try
                             Dim made = ExportTo(Forms.frmAnalysis.btnXML, folder).Single()
                             Assert.Matches("^rep_f21_\d{14}\.zip$", Path.GetFileName(made))
                             Dim files = Entries(made)
                             Assert.Contains("template/optemplate.xsl", files.Keys)
                             ' Each file is read as a browser reads it, in the encoding its declaration names.
                             Dim rows = Function(file As String, cols As String()) XDocument.Load(New MemoryStream(Text.Encoding.GetEncoding(874).GetBytes(files(file)))).Root.Elements("ROW").
                                 Select(Function(r) String.Join(" ", cols.Select(Function(c) r.Element(c).Value))).OrderBy(Function(x) x)
                             ' CODE_ID ends in a comma. The apostrophe is removed from the clinic,
                             ' which leaves "Zก".
                             Assert.Equal({"1 2 T0100 SE02,", "1 3 Zก SE04,"}, rows("op.xml", {"PID", "SEQ", "CLINIC", "CODE_ID"}))
                             Assert.Equal({"12 10999 PE04,"}, rows("person.xml", {"PID", "PCUCODE", "CODE_ID"}))
                             Assert.Equal({"1 T404 RX04,"}, rows("drug.xml", {"PID", "DIDSTD", "CODE_ID"}))
                             Assert.DoesNotContain("'", files("op.xml") & files("person.xml"))
                             Dim op = XDocument.Parse(files("op.xml"))
                             ' The stylesheet's path is taken from the href of op.xml's
                             ' xml-stylesheet instruction.
                             Dim href = Text.RegularExpressions.Regex.Match(op.Nodes.OfType(Of XProcessingInstruction).Single(Function(p) p.Target = "xml-stylesheet").Data, "href=""([^""]+)""").Groups(1).Value
                             Dim xsl As New Xml.Xsl.XslCompiledTransform()
                             ' The stylesheet is loaded from the zip's own entry at that path.
                             xsl.Load(XDocument.Parse(files(href)).CreateReader())
                             Dim html As New StringWriter()
                             xsl.Transform(op.CreateReader(), Nothing, html)
                             ' The rendered HTML holds a cell with SE04.
                             Assert.Matches("<td[^>]*>\s*SE04,\s*</td>", html.ToString())
                         Finally
                             If Directory.Exists(folder) Then Directory.Delete(folder, True)
                         End Try
                     End Sub)
    End Sub

End Class
