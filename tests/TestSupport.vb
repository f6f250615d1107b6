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
    ''' answer (a message box's "Yes"/"OK", a file dialog's file name then "Open"), and keeps the
    ''' boxes' texts in Seen.
    ''' </summary>
    Public Class DialogAnswerer
        Implements IDisposable
        Public ReadOnly Seen As New List(Of String)
        Public Answer As String
        Public FileName As String
        Private WithEvents Tick As New Timer With {.Interval = 100}

        Public Sub New(Optional answer As String = "OK", Optional fileName As String = Nothing)
            Me.Answer = answer
            Me.FileName = fileName
            Tick.Start()
        End Sub

        Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If Not f.Modal OrElse Not f.Visible Then Continue For
                Dim name = f.GetType().Name
                If name = "MessageBoxForm" Then
                    Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    Seen.Add(If(field IsNot Nothing, CStr(field.GetValue(f)), f.Text))
                    Click(f, Answer)
                ElseIf FileName IsNot Nothing AndAlso All(f).OfType(Of ComboBox).Any() Then
                    Seen.Add(FileName)
                    All(f).OfType(Of ComboBox).Last().Text = FileName
                    Click(f, "Open")
                End If
            Next
        End Sub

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

    Public Function Db() As MySqlConnection
        Dim c As New MySqlConnection("Data Source=127.0.0.1;user id=oppp;password=oppp;port=3306;charset=tis620;database=oppp_db57")
        c.Open()
        Return c
    End Function

    Public Function Scalar(sqlText As String, ParamArray values() As Object) As Object
        Using c = Db(), cmd As New MySqlCommand(sqlText, c)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Makes F21_unit_stamp.zip in a new folder, holding a folder of that name with the files.</summary>
    Public Function MakeZip(unit As String, stamp As String, files As Dictionary(Of String, String)) As String
        Dim name = "F21_" & unit & "_" & stamp
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim zipPath = Path.Combine(dir, name & ".zip")
        Using zip As New Ionic.Zip.ZipFile()
            For Each kv In files
                zip.AddEntry(name & "/" & kv.Key, kv.Value, Text.Encoding.UTF8)
            Next
            zip.Save(zipPath)
        End Using
        Return zipPath
    End Function

End Module
