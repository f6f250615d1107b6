Imports MySql.Data.MySqlClient

Module ModuleImport

    ''' <summary>
    ''' Loads every file that passed the structure check into its staging table, one record type
    ''' after another in the same order as frmAnalysis. Each file first replaces the archive's
    ''' earlier staging and error rows.
    ''' </summary>
    Public Sub RunProgress()
        Dim tables() As String = {"person", "service", "diag", "drug", "proced", "epi", "fp", "anc", "mch", "pp", "chronic", "surveil", "nutri", "death", "ncdscreen", "chronicfu", "labfu"}
        Dim files() As String = {TbPerson, TbService, TbDiag, TbDrug, TbProced, TbEpi, TbFp, TbAnc, TbMch, TbPp, TbChronic, TbSurveil, TbNutri, TbDeath, TbNcdscreen, TbChronicfu, TbLabfu}
        Dim t As Integer
        For t = 0 To tables.Length - 1
            If files(t) <> "" Then
                LoadFile(tables(t), files(t))
            End If
        Next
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
