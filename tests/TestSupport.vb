Imports MySql.Data.MySqlClient
Imports WindowsApplication1.My

''' <summary>
''' What the tests share: the program's default forms, a message pump, a dialog answerer that plays
''' the user at a modal box, the database, and 21-files zips made on the fly.
''' </summary>
Module TestSupport

    Public ReadOnly Property Forms As MyProject.MyForms
        Get
            Return MyProject.Forms
        End Get
    End Property

    ''' <summary>Pumps the message loop until cond holds or ms pass; returns cond.</summary>
    Public Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 5000) As Boolean
        Dim until = Now.AddMilliseconds(ms)
        Do Until cond() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return cond()
    End Function

    ''' <summary>
    ''' Answers every modal box that opens while it lives: clicks the button whose caption holds
    ''' answer (a message box's "Yes"/"OK", a file dialog's file name then "Open", a folder dialog's
    ''' Folder picked in its tree then "OK", or "Cancel" for an empty Folder), and keeps the boxes'
    ''' texts in Seen.
    ''' </summary>
    Public Class DialogAnswerer
        Implements IDisposable
        Public ReadOnly Seen As New List(Of String)
        Public Answer As String
        Public FileName As String
        Public Folder As String
        Private WithEvents Tick As New Timer With {.Interval = 100}

        Public Sub New(Optional answer As String = "OK", Optional fileName As String = Nothing, Optional folder As String = Nothing)
            Me.Answer = answer
            Me.FileName = fileName
            Me.Folder = folder
            Tick.Start()
        End Sub

        Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                Dim name = f.GetType().Name
                If Not f.Modal OrElse Not f.Visible Then Continue For
                If name = "MessageBoxForm" Then
                    Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    Seen.Add(If(field IsNot Nothing, CStr(field.GetValue(f)), f.Text))
                    Click(f, Answer)
                ElseIf FileName IsNot Nothing AndAlso name = "DialogForm" Then
                    Seen.Add(FileName)
                    All(f).OfType(Of ComboBox).First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso Not x.Text.Contains("*")).Text = FileName
                    Click(f, "Open")
                ElseIf Folder IsNot Nothing AndAlso name = "DialogForm" Then
                    Seen.Add(Folder)
                    If Folder = "" Then
                        Click(f, "Cancel")
                        Continue For
                    End If
                    Dim tree = All(f).OfType(Of TreeView).First()
                    tree.SelectedNode = FindFolder(tree.Nodes)
                    Click(f, "OK")
                End If
            Next
        End Sub

        ''' <summary>Opens the tree down to Folder as a user does (Desktop, My Computer, /, ...); its node.</summary>
        Private Function FindFolder(nodes As TreeNodeCollection) As TreeNode
            For Each n As TreeNode In nodes
                Dim tag = CStr(n.Tag)
                If tag = Folder Then Return n
                If tag.Contains("://") OrElse Folder.StartsWith(tag.TrimEnd("/"c) & "/") Then
                    n.Expand()
                    Dim hit = FindFolder(n.Nodes)
                    If hit IsNot Nothing Then Return hit
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function All(c As Control) As IEnumerable(Of Control)
            Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
        End Function

        Private Shared Sub Click(f As Form, caption As String)
            Dim b = All(f).OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "").Contains(caption))
            If b IsNot Nothing Then b.PerformClick() Else f.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Tick.Stop()
            Tick.Dispose()
        End Sub
    End Class

    ''' <summary>The first column of every row the query returns.</summary>
    Public Function Query(sqlText As String, ParamArray values() As Object) As List(Of String)
        Dim rows As New List(Of String)
        Using c = Db(), cmd = Command(c, sqlText, values)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    rows.Add(r(0).ToString())
                End While
            End Using
        End Using
        Return rows
    End Function

    Public Function Db() As MySqlConnection
        Dim f = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mysql_connect.txt"))(0).TrimStart(ChrW(&HFEFF)).Split("|"c)
        Dim c As New MySqlConnection("Data Source=" & f(0) & ";database=" & f(1) & ";user id=" & f(2) & ";password=" & f(3) & ";port=" & f(4) & ";charset=tis620")
        c.Open()
        Return c
    End Function

    ''' <summary>sqlText on c, with values as @p0, @p1, ...</summary>
    Private Function Command(c As MySqlConnection, sqlText As String, values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sqlText, c)
        For i = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Public Function Scalar(sqlText As String, ParamArray values() As Object) As Object
        Using c = Db(), cmd = Command(c, sqlText, values)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Makes F21_unit_stamp.zip in a new folder, holding a folder of that name with the files, written
    ''' in code page 874 (TIS-620) as the units write them.
    ''' </summary>
    Public Function MakeZip(unit As String, stamp As String, files As Dictionary(Of String, String)) As String
        Dim name = "F21_" & unit & "_" & stamp
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim zipPath = Path.Combine(dir, name & ".zip")
        Using zip As New Ionic.Zip.ZipFile()
            For Each kv In files
                zip.AddEntry(name & "/" & kv.Key, kv.Value, Text.Encoding.GetEncoding(874))
            Next
            zip.Save(zipPath)
        End Using
        Return zipPath
    End Function

End Module

''' <summary>
''' A test that runs the program's forms: every form it opened is closed at the end, and the zips
''' and settings it made are undone by the helpers below.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Public Const Unit As String = "10999"
    ''' <summary>The 17 record types, in the order the program loads them.</summary>
    Public Shared ReadOnly RecordTypes As String() = {"person", "service", "diag", "drug", "proced", "epi", "fp", "anc", "mch", "pp", "chronic", "surveil", "nutri", "death", "ncdscreen", "chronicfu", "labfu"}
    Public Const PersonHeader = "PCUCODE|CID|PID|HID|PRENAME|NAME|LNAME|HN|SEX|BIRTH|HOUSE|VILLAGE|TAMBON|AMPUR|CHANGWAT|MSTATUS|OCCUPA|RACE|NATION|RELIGION|EDUCATE|FSTATUS|FATHER|MOTHER|COUPLE|MOVEIN|DISCHAR|DDISCH|BGROUP|LABOR|VHID|TYPEAREA|D_UPDATE"
    Public Const ServiceHeader = "PCUCODE|PID|SEQ|DATE_SERV|LOCATE|PTTYPE|INTIME|PRICE|INSTYPE|INSID|MAIN|PAY|REFERIN|REFINHOS|REFEROUT|REFOUHOS|D_UPDATE|CLINIC|SERVICE_TYPE|COST|CID"
    Public Const DiagHeader = "PCUCODE|PID|SEQ|DATE_SERV|DIAGTYPE|DIAGCODE|D_UPDATE|CLINIC|CID"

    Public Const DrugHeader = "PCUCODE|PID|SEQ|DATE_SERV|DID|AMOUNT|DRUGPRIC|DRUGCOST|DNAME|DIDSTD|UNIT|UNIT_PACKING|D_UPDATE|CLINIC|CID"
    Public Const ProcedHeader = "PCUCODE|PID|SEQ|DATE_SERV|PROCED|SERVPRIC|D_UPDATE|CLINIC|SERV_PER|CID"
    Public Const AncHeader = "PCUCODE|PID|SEQ|DATE_SERV|APLACE|GRAVIDA|ANCNO|GA|ANCRES|D_UPDATE|CID"
    ''' <summary>A CID that passes ChkCID.</summary>
    Public Const GoodCid = "3100000000012"

    Public Shared Function Person(pid As String, cid As String, sex As String, birth As String, Optional unitCode As String = Unit, Optional nation As String = "T99") As String
        Return String.Join("|", {unitCode, cid, pid, "1", "001", "สมชาย", "ใจดี", pid, sex, birth, "1", "01", "01", "01", "10", "1", "T00", "099", nation, "T1", "T1", "1", "", "", "", "", "9", "", "1", "", "", "1", "20140101120000"})
    End Function

    Public Shared Function Service(pid As String, seq As String, dateServ As String, Optional clinic As String = "T0100", Optional referin As String = "0") As String
        Return String.Join("|", {Unit, pid, seq, dateServ, "1", "1", "1", "100", "UC", "", "10999", "1", referin, "99999", "0", "", "20140101120000", clinic, "1", "100", GoodCid})
    End Function

    Public Shared Function Diag(pid As String, seq As String, dateServ As String, code As String) As String
        Return String.Join("|", {Unit, pid, seq, dateServ, "1", code, "20140101120000", "T0100", GoodCid})
    End Function

    Public Shared Function Anc(pid As String, seq As String, dateServ As String) As String
        Return String.Join("|", {Unit, pid, seq, dateServ, Unit, "1", "1", "20", "1", "20140101120000", GoodCid})
    End Function

    ''' <summary>Each row of g as its cells joined by sep, or only its cell col.</summary>
    Protected Shared Function Grid(g As DataGridView, Optional col As Integer = -1, Optional sep As String = " ") As String()
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) If(col < 0, String.Join(sep, r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)), CStr(r.Cells(col).Value))).ToArray()
    End Function

    ''' <summary>Runs body with culture as the machine's culture.</summary>
    Public Shared Sub InCulture(culture As String, body As Action)
        Dim kept = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
        Try
            body()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = kept
        End Try
    End Sub

    ''' <summary>The reference rows the records above name, until disposed.</summary>
    Protected Function ReferenceRows() As IDisposable
        Dim rows = {"nation|nation_id|T99", "religion|religion_id|T1", "occupation|occupa_id|T00", "education|educate_id|T1", "clinic|clinic_id|T0100", "icd10|code|TJ00", "drug24|didstd|T100", "icd9|code|T9900"}
        For Each r In rows.Select(Function(x) x.Split("|"c))
            Scalar("insert ignore into " & r(0) & "(" & r(1) & ") values(@p0)", r(2))
        Next
        Return New Undo(Sub()
                            For Each r In rows.Select(Function(x) x.Split("|"c))
                                Scalar("delete from " & r(0) & " where " & r(1) & "=@p0", r(2))
                            Next
                        End Sub)
    End Function

    ''' <summary>Import > Browse on zip, then Check, as a user does; the analysis screen opens.</summary>
    Protected Sub ImportAndCheck(zip As String)
        If Not Forms.frmMain.Visible Then OpenMain()
        Forms.frmMain.นำขอมลเขาToolStripMenuItem.PerformClick()
        Using New DialogAnswerer(fileName:=zip)
            Forms.frmImport.btnBrowse.PerformClick()
        End Using
        Forms.frmImport.btCheck.PerformClick()
    End Sub

    ''' <summary>Shows the main window and accepts the warning, as a user does at start.</summary>
    Protected Sub OpenMain()
        Forms.frmMain.Show()
        Forms.frmWarning.Button1.PerformClick()
    End Sub

    ''' <summary>Puts unit in setup row 1 until disposed.</summary>
    Protected Function UnitInSetup(unitCode As String) As IDisposable
        Dim kept = Scalar("select hmain from setup where id=1")
        Scalar("update setup set hmain=@p0 where id=1", unitCode)
        Return New Undo(Sub() Scalar("update setup set hmain=@p0 where id=1", kept))
    End Function

    ''' <summary>
    ''' Runs body on the name of zip once it is imported and checked with the test unit in setup and
    ''' the reference rows in place; then removes the zip's rows.
    ''' </summary>
    Protected Sub Checked(zip As String, body As Action(Of String))
        Dim zipName = Path.GetFileName(zip)
        Using setup = UnitInSetup(Unit), refs = ReferenceRows()
            Try
                ImportAndCheck(zip)
                body(zipName)
            Finally
                DeleteImport(zipName)
            End Try
        End Using
    End Sub

    ''' <summary>Removes every staging, error and import row of a zip.</summary>
    Protected Shared Sub DeleteImport(zipName As String)
        For Each t In RecordTypes
            Scalar("delete from " & t & "tmp where filename=@p0; delete from error_" & t & " where filename=@p0; delete from all_" & t & " where filename=@p0", zipName)
        Next
        Scalar("delete from file_import where file_name=@p0; delete from file_rec where file_name=@p0", zipName)
    End Sub

    Private Class Undo
        Implements IDisposable
        Private ReadOnly action As Action
        Public Sub New(action As Action)
            Me.action = action
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            action()
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.MdiParent Is Nothing).ToList()
            f.Close()
        Next
        Application.DoEvents()
    End Sub
End Class
