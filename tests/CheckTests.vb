Imports WindowsApplication1.My

''' <summary>Import > Check finds each family of faults, and the analysis screen counts them.</summary>
<Collection("program")>
Public Class CheckTests
    Inherits ProgramTest

    <Fact>
    Public Sub Check_FindsEachFaultFamily_CleanRecordsStayClean_AnalysisCountsMatch()
        ' Each record sets off one family. Person 2's cid gives CID CHECK, person 3's month 13 and
        ' other unit code give PE01 and PE02, and person 4's nation gives PE04. Services 2 to 7
        ' each carry one fault, and the diagnosis and ANC files add their own.
        Dim zip = MakeZip(Unit, "20140202120000", New Dictionary(Of String, String) From {
            {"PERSON.TXT", String.Join(vbCrLf, {PersonHeader,
                Person("1", GoodCid, "2", "19800101"),
                Person("2", "3100000000013", "1", "20140301"),
                Person("3", GoodCid, "2", "20131340", unitCode:="10888"),
                Person("4", GoodCid, "2", "19800101", nation:="XXX")})},
            {"SERVICE.TXT", String.Join(vbCrLf, {ServiceHeader,
                Service("1", "1", "20140105"),
                Service("1", "2", "20120101"),
                Service("9", "3", "20140105"),
                Service("1", "4", "20140105", clinic:="ZZZZZ"),
                Service("2", "5", "20140105"),
                Service("1", "6", "20140105", referin:="1"),
                Service("1", "7", "20140105")})},
            {"DIAG.TXT", String.Join(vbCrLf, {DiagHeader, Diag("1", "1", "20140105", "TJ00"), Diag("1", "2", "20140105", "QQQ")})},
            {"ANC.TXT", String.Join(vbCrLf, {AncHeader, Anc("1", "1", "20140105"), Anc("2", "5", "20140105")})}})
        Dim zipName = Path.GetFileName(zip)
        ' Both are disposables whose lifetime covers the import. UnitInSetup puts Unit into setup,
        ' and ReferenceRows adds the reference rows the checks look up.
        Using setup = UnitInSetup(Unit), refs = ReferenceRows()
            Try
                ' Puts a stored visit for pid 1, seq 7 under another zip's name, so that this
                ' zip's seq 7 is reported as SE05.
                Scalar("insert into all_service(pcucode,pid,seq,date_serv,filename) values(@p0,'1','7','20140105','F21_10999_20130101000000.zip')", Unit)
                ImportAndCheck(zip)
                ' Returns the sorted, comma-joined error codes of the staging row for pid (and
                ' seq, when one is given), or "" for a clean row.
                Dim codes = Function(t As String, pid As String, seq As String) String.Join(",",
                    Query("select e.err_code from error_" & t & " e join " & t & "tmp a on a.id=e.id where e.filename=@p0 and a.pid=@p1" & If(seq = "", "", " and a.seq=@p2") & " order by e.err_code", zipName, pid, seq))
                Assert.Equal("", codes("person", "1", ""))
                Assert.Equal("CID CHECK", codes("person", "2", ""))
                Assert.Equal("PE01,PE02", codes("person", "3", ""))
                Assert.Equal("PE04", codes("person", "4", ""))
                ' Seq 3 belongs to pid 9, who has no PERSON row, and seq 5 to pid 2. Every other
                ' seq belongs to pid 1. Each entry is the expected code list for that seq, in
                ' order.
                Assert.Equal({"", "SE02", "SE03", "SE04", "SE07", "RF01", "SE05"},
                             Enumerable.Range(1, 7).Select(Function(i) codes("service", If(i = 3, "9", If(i = 5, "2", "1")), CStr(i))))
                Assert.Equal({"", "DX04"}, {codes("diag", "1", "1"), codes("diag", "1", "2")})
                Assert.Equal({"", "ANC06,ANC07"}, {codes("anc", "1", "1"), codes("anc", "2", "5")})
                ' Every code written to error_service must have a matching row in error_code.
                Assert.Equal(0L, Scalar("select count(*) from error_service e where e.filename=@p0 and e.err_code not in (select err_code from error_code)", zipName))

                ' PERSON has 2 of 4 passing (1, and 2 with CID CHECK only), which is 50.00. OP has
                ' 1 of 7, which is 14.29. ANC has 1 of 2.
                Assert.Equal({"PERSON.TXT 4 2 2 50.00", "OP    7 1 6 14.29", "ANC.TXT 2 1 1 50.00"}, Grid(Forms.frmAnalysis.DataGridView1))
                Assert.Equal({"REFER 1 0 1 0.00", "DIAG.TXT 2 1 1 50.00"}, Grid(Forms.frmAnalysis.DataGridView2))
            Finally
                ' Both the checked zip and the zip named by the seeded all_service row are
                ' cleared, even when an assertion fails.
                DeleteImport(zipName)
                DeleteImport("F21_10999_20130101000000.zip")
            End Try
        End Using
    End Sub
End Class
