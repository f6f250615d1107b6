Imports MySql.Data.MySqlClient

Module ModuleImport

    ''' <summary>
    ''' Loads every file that passed the structure check into its staging table, one record type
    ''' after another in the same order as frmAnalysis, and checks it right away. Each file first
    ''' replaces the archive's earlier staging and error rows. PERSON comes first, so the other
    ''' types are checked against it.
    ''' </summary>
    Public Sub RunProgress()
        Dim tables() As String = {"person", "service", "diag", "drug", "proced", "epi", "fp", "anc", "mch", "pp", "chronic", "surveil", "nutri", "death", "ncdscreen", "chronicfu", "labfu"}
        Dim files() As String = {TbPerson, TbService, TbDiag, TbDrug, TbProced, TbEpi, TbFp, TbAnc, TbMch, TbPp, TbChronic, TbSurveil, TbNutri, TbDeath, TbNcdscreen, TbChronicfu, TbLabfu}
        ' Per type, in the order of tables: the word its error codes start with (the one
        ' frmAnalysis shows it by), the date code 02 checks ("" for none), the fields beyond
        ' PCUCODE and PID that make a record a duplicate of a stored one (05), and the condition on
        ' staged row a that marks a code missing from its reference table (04, "" for none).
        Dim words() As String = {"PE", "SE", "DX", "RX", "PX", "EP", "FP", "ANC", "MCH", "PP", "CHRONIC", "SURVEIL", "NUTRI", "DEATH", "NCDSCREEN", "CHRONICFU", "LABFU"}
        Dim dates() As String = {"birth", "date_serv", "date_serv", "date_serv", "date_serv", "date_serv", "date_serv", "date_serv", "", "", "datedx", "date_serv", "date_serv", "ddeath", "date_exam", "date_serv", "date_serv"}
        Dim keys() As String = {"", ", seq, date_serv", ", seq, date_serv, diagcode", ", seq, date_serv, didstd", ", seq, date_serv, proced", ", seq, date_serv, vcctype", ", seq, date_serv", ", seq, date_serv", ", gravida", ", gravida", ", chronic", ", seq, date_serv", ", seq, date_serv", "", ", seq, date_exam", ", seq, date_serv", ", seq, date_serv, labtest"}
        Dim refs() As String = {"a.nation not in (select nation_id from nation) or a.religion not in (select religion_id from religion) or a.occupa not in (select occupa_id from occupation) or a.educate not in (select educate_id from education)", _
            "a.clinic not in (select clinic_id from clinic)", "a.diagcode not in (select code from icd10)", "a.didstd not in (select didstd from drug24)", _
            "a.proced not in (select code from icd9) and a.proced not in (select code from dental_diag)", "a.vcctype not in (select vcctype from vaccine)", "", "", "", "", _
            "a.chronic not in (select code from chronic_diag)", "a.code506 not in (select code from surveil_diag)", "", "a.cdeath not in (select code from icd10)", "", "", ""}
        Dim t As Integer
        For t = 0 To tables.Length - 1
            If files(t) <> "" Then
                LoadFile(tables(t), files(t))
                CheckFile(tables(t), words(t), dates(t), keys(t), refs(t))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes one error_&lt;tb&gt; row per fault of each staged row of the archive, coded w and nn:
    ''' 01 PCUCODE is not ses_hmain, 02 bad date, 03 PID not in the archive's PERSON, 04 code not
    ''' in its reference table, 05 already stored from another archive, 06 not female, 07 served
    ''' before birth; also CID CHECK for a CID that fails ChkCID, and RF01/RF02 for a refer from or
    ''' to an unknown hospital. 03, 06 and 07 need PERSON in the archive.
    ''' </summary>
    Private Sub CheckFile(ByVal tb As String, ByVal w As String, ByVal dcol As String, ByVal keys As String, ByVal ref As String)
        frmImport.lblStatus.Text = "กำลังตรวจสอบข้อมูล --> แฟ้ม " & tb.ToUpper
        frmImport.lblStatus.Refresh()
        Dim person As Boolean = TbPerson <> "" And tb <> "person"
        AddError(tb, w & "01", "a.pcucode <> @hmain")
        If person Then AddError(tb, w & "03", "a.pid not in (select pid from persontmp where filename = @filename)")
        If ref <> "" Then AddError(tb, w & "04", ref)
        ' A row IN subquery, not EXISTS, so MariaDB materializes all_<tb> once inside insert ... select.
        AddError(tb, w & "05", "(a.pcucode, a.pid" & keys.Replace(", ", ", a.") & ") in (select pcucode, pid" & keys & " from all_" & tb & " where filename <> @filename)")
        If person And (tb = "fp" Or tb = "anc" Or tb = "mch") Then AddError(tb, w & "06", "a.pid in (select pid from persontmp where filename = @filename and sex <> '2')")
        If tb = "service" Then
            AddError(tb, "RF01", "a.referin = '1' and a.refinhos not in (select hmain from hospital)")
            AddError(tb, "RF02", "a.referout = '1' and a.refouhos not in (select hmain from hospital)")
        End If

        ' CID CHECK, 02 and 07 are judged row by row. Only DATE_SERV and DATE_EXAM are service
        ' dates: they must fall in 1 July 2013 - 30 June 2014 and not before the PERSON birth date.
        Dim serv As Boolean = dcol = "date_serv" Or dcol = "date_exam"
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim dt As New DataTable
        Dim da As New MySqlDataAdapter("select a.id, a.cid, " & If(dcol = "", "''", "a." & dcol) & " as d, " & _
            If(serv And person, "ifnull(p.birth, '') as birth from " & tb & "tmp a left join (select pid, min(birth) as birth from persontmp where filename = @filename group by pid) p on p.pid = a.pid", "'' as birth from " & tb & "tmp a") & _
            " where a.filename = @filename", conn)
        da.SelectCommand.CommandTimeout = 0
        da.SelectCommand.Parameters.AddWithValue("@filename", File_check & ".zip")
        da.Fill(dt)
        Using tr As MySqlTransaction = conn.BeginTransaction()
            Dim cmd As New MySqlCommand("insert into error_" & tb & "(filename, id, err_code) values(@filename, @id, @code)", conn, tr)
            cmd.Parameters.AddWithValue("@filename", File_check & ".zip")
            cmd.Parameters.AddWithValue("@id", 0)
            cmd.Parameters.AddWithValue("@code", "")
            For Each row As DataRow In dt.Rows
                Dim d, b As Date
                Dim real As Boolean = Date.TryParseExact(row("d"), "yyyyMMdd", inv, Globalization.DateTimeStyles.None, d)
                Dim codes As New List(Of String)
                If Not ChkCID(row("cid")) Then codes.Add("CID CHECK")
                If dcol <> "" AndAlso (Not real OrElse (serv AndAlso (d < #7/1/2013# Or d > #6/30/2014#))) Then codes.Add(w & "02")
                If real AndAlso Date.TryParseExact(row("birth"), "yyyyMMdd", inv, Globalization.DateTimeStyles.None, b) AndAlso CalAge(b.ToString("dd/MM/yyyy", inv), d.ToString("dd/MM/yyyy", inv)) < 0 Then codes.Add(w & "07")
                For Each code As String In codes
                    cmd.Parameters("@id").Value = row("id")
                    cmd.Parameters("@code").Value = code
                    cmd.ExecuteNonQuery()
                Next
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes code for every staged row a of the archive that meets cond, in one insert. cond may
    ''' use @filename (the archive) and @hmain (the unit in use).
    ''' </summary>
    Private Sub AddError(ByVal tb As String, ByVal code As String, ByVal cond As String)
        Dim cmd As New MySqlCommand("insert into error_" & tb & "(filename, id, err_code) select a.filename, a.id, @code from " & tb & "tmp a where a.filename = @filename and (" & cond & ")", conn)
        cmd.CommandTimeout = 0
        cmd.Parameters.AddWithValue("@filename", File_check & ".zip")
        cmd.Parameters.AddWithValue("@hmain", ses_hmain)
        cmd.Parameters.AddWithValue("@code", code)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Copies one pipe-delimited file into table &lt;tb&gt;tmp inside one transaction. Columns come
    ''' from the header line, lowercased, with PERSON's NAME stored as fname. A missing trailing
    ''' field is stored as "" and fields past the header count are ignored.
    ''' </summary>
    Private Sub LoadFile(ByVal tb As String, ByVal fname As String)
        Dim lines() As String = System.IO.File.ReadAllLines(mpath_import & "\" & fname, System.Text.Encoding.Default)
        Dim header() As String = lines(0).Split("|")
        Dim cols As String = ""
        Dim vals As String = ""
        Dim i, r As Integer
        For i = 0 To header.Length - 1
            Dim col As String = Trim(header(i)).ToLower
            If tb = "person" And col = "name" Then col = "fname"
            cols = cols & col & ","
            vals = vals & "@p" & i & ","
        Next

        frmImport.lblStatus.Text = "กำลังนำเข้าข้อมูล --> แฟ้ม " & tb.ToUpper
        frmImport.lblStatus.Refresh()
        frmImport.ProgressBar1.Maximum = lines.Length
        frmImport.ProgressBar1.Value = 0

        Using tr As MySqlTransaction = conn.BeginTransaction()
            Dim cmd As New MySqlCommand("delete from " & tb & "tmp where filename = @filename; delete from error_" & tb & " where filename = @filename", conn, tr)
            cmd.CommandTimeout = 0
            cmd.Parameters.AddWithValue("@filename", File_check & ".zip")
            cmd.ExecuteNonQuery()

            cmd = New MySqlCommand("insert into " & tb & "tmp(" & cols & "filename) values(" & vals & "@filename)", conn, tr)
            For i = 0 To header.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, "")
            Next
            cmd.Parameters.AddWithValue("@filename", File_check & ".zip")
            For r = 1 To lines.Length - 1
                If Trim(lines(r)) <> "" Then
                    Dim fields() As String = lines(r).Split("|")
                    For i = 0 To header.Length - 1
                        cmd.Parameters(i).Value = If(i < fields.Length, fields(i), "")
                    Next
                    cmd.ExecuteNonQuery()
                End If
                frmImport.ProgressBar1.Value = r
                If r Mod 200 = 0 Then Application.DoEvents()
            Next
            tr.Commit()
        End Using
    End Sub

End Module
