' Checks that an imported .zip passed its structure checks and contains an acceptable set of
' tables, then records the import in the file_import table and opens frmAnalysis. The Err* flags,
' strNonTable, TbService, TbDiag, TbDrug, TbProced, File_check and conn are used here but never
' set here, so they must be filled before the check button is pressed. The check runs in a fixed
' order: structure errors stop it, then the table-pairing rules stop it, then unknown files only
' raise a warning, and only then is the database written.
Imports MySql.Data.MySqlClient
Partial Public Class frmImport
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' Each flag counts as an error only when it equals the literal "yes"; any other value, Nothing
    ''' included, means that table's structure passed.
    ''' </summary>
    Dim ErrPerson, ErrDeath, ErrChronic, ErrService, ErrDiag, ErrSurveil, ErrDrug As String
    Dim ErrProced, ErrFp, ErrEpi, ErrNutri, ErrAnc, ErrPp, ErrMch, ErrNcdscreen As String
    Dim ErrChronicfu, ErrLabfu As String
    ''' <summary>
    ''' A non-empty value holds the names of files that are not recognised tables; it raises a
    ''' warning but never stops the check.
    ''' </summary>
    Dim strNonTable As String

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' Cancel restores the menu and closes without touching the database.
        ShowHideMenu("show")
        Me.Close()
    End Sub

    Private Sub btCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCheck.Click
        Dim Name_Err As String = ""
        ' An empty filename stops the check before any flag or table variable is read.
        If txtFilename.Text = "" Then
            MsgBox("กรุณาเลือกไฟล์ .zip ที่จะนำเข้าก่อนที่จะทำการตรวจสอบข้อมูล", MsgBoxStyle.OkOnly, "Error")

        Else

            ' If any flag is set, nothing is written; the flagged table names are gathered in this
            ' fixed order for one message.
            If ErrPerson = "yes" OrElse ErrDeath = "yes" OrElse ErrChronic = "yes" OrElse _
           ErrService = "yes" OrElse ErrDiag = "yes" OrElse ErrSurveil = "yes" OrElse _
           ErrDrug = "yes" OrElse ErrProced = "yes" OrElse ErrFp = "yes" OrElse ErrEpi = "yes" OrElse _
           ErrNutri = "yes" OrElse ErrAnc = "yes" OrElse ErrPp = "yes" OrElse ErrMch = "yes" OrElse _
           ErrNcdscreen = "yes" OrElse ErrChronicfu = "yes" OrElse ErrLabfu = "yes" Then
                If ErrPerson = "yes" Then
                    Name_Err = " PERSON,"
                End If
                ' Each name is appended with a leading space and trailing comma, so DEATH and DRUG
                ' flagged together give " DEATH, DRUG,".
                If ErrDeath = "yes" Then
                    Name_Err = Name_Err & " DEATH,"
                End If
                If ErrChronic = "yes" Then
                    Name_Err = Name_Err & " CHRONIC,"
                End If
                If ErrService = "yes" Then
                    Name_Err = Name_Err & " SERVICE,"
                End If
                If ErrDiag = "yes" Then
                    Name_Err = Name_Err & " DIAG,"
                End If
                If ErrSurveil = "yes" Then
                    Name_Err = Name_Err & " SURVEIL,"
                End If
                If ErrDrug = "yes" Then
                    Name_Err = Name_Err & " DRUG,"
                End If
                If ErrProced = "yes" Then
                    Name_Err = Name_Err & " PROCED,"
                End If
                If ErrFp = "yes" Then
                    Name_Err = Name_Err & " FP,"
                End If
                If ErrEpi = "yes" Then
                    Name_Err = Name_Err & " EPI,"
                End If
                If ErrNutri = "yes" Then
                    Name_Err = Name_Err & " NUTRI,"
                End If
                If ErrAnc = "yes" Then
                    Name_Err = Name_Err & " ANC,"
                End If
                If ErrPp = "yes" Then
                    Name_Err = Name_Err & " PP,"
                End If
                If ErrMch = "yes" Then
                    Name_Err = Name_Err & " MCH,"
                End If
                If ErrNcdscreen = "yes" Then
                    Name_Err = Name_Err & " NCDSCREEN,"
                End If
                If ErrChronicfu = "yes" Then
                    Name_Err = Name_Err & " CHRONICFU,"
                End If
                If ErrLabfu = "yes" Then
                    Name_Err = Name_Err & " LABFU"

                End If
                MsgBox("กรุณาแก้ไขโครงสร้างแฟ้ม " & Name_Err & " ให้ถูกต้องก่อนทำการตรวจสอบข้อมูล", MsgBoxStyle.OkOnly, "Error")

            Else
                ' A table counts as loaded when its variable is non-empty; SERVICE and DIAG must
                ' both be loaded or both be absent.
                If (TbService <> "" And TbDiag = "") OrElse (TbService = "" And TbDiag <> "") Then
                    MsgBox("แฟ้ม SERVICE และ DIAG จะต้องนำเข้าพร้อมกันเสมอจึงจะสามารถตรวจสอบข้อมูลได้", MsgBoxStyle.OkOnly, "Error")
                Else
                    ' When neither SERVICE nor DIAG is loaded, a loaded DRUG or PROCED is
                    ' rejected; when both are loaded, DRUG and PROCED are optional.
                    If TbService = "" And TbDiag = "" And (TbDrug <> "" OrElse TbProced <> "") Then
                        MsgBox("แฟ้ม DRUG หรือ PROCED หากต้องการตรวจสอบจะต้องนำเข้าแฟ้ม SERVICE และ DIAG พร้อมกันด้วยเสมอจึงจะสามารถตรวจสอบข้อมูลได้", MsgBoxStyle.OkOnly, "Error")
                    Else
                        ' After the user dismisses this warning, execution falls through to the
                        ' import record below.
                        If strNonTable <> "" Then
                            MsgBox("1. ไฟล์ " & File_check & ".zip ที่ท่านกำลังตรวจสอบอยู่ขณนี้ ไม่มีมาตราฐานตามที่ สนย.กระทรวงสาธารณสุขกำหนด เนื่องจากตรวจพบ ไฟล์ " & strNonTable & " ซึ่งไม่มีในมาตราฐานข้อมูล 21 แฟ้ม" & vbCrLf & "2. โปรแกรมตรวจสอบเบื้องต้นจะตรวจสอบไฟล์ " & File_check & ".zip นี้ต่อไปจนแล้วเสร็จ โดยไม่ตรวจสอบ " & strNonTable _
                                & vbCrLf & "3. ทั้งนี้ท่านต้องแก้ไขไฟล์ " & File_check & ".zip ให้ถูกต้องตามมาตราฐาน 21 แฟ้ม ของ สนย.กระทรวงสาธารณสุข ก่อนจึงจะสามารถนำไปส่งให้สปสช.ที่เว็บไซต์ OP/PP Individual ได้ " & vbCrLf & "4. เว็บไซต์ OP/PP Individual จะไม่รับข้อมูลที่มีชื่อแฟ้มที่ไม่ตรงตามมาตราฐาน 21 แฟ้ม ตามที่สนย.กระทรวงสาธารณสุขกำหนด", MsgBoxStyle.OkOnly, "คำเตือน")
                        End If
                        Panel1.Visible = True
                        ProgressBar1.Visible = True
                        lblStatus.Visible = True
                        RunProgress()
                        Dim DateCreate As Date
                        Dim cmd As MySqlCommand
                        Dim rs As MySqlDataReader
                        Dim b As Integer = 0
                        Dim strSelect, strUpdate, strInsert As String
                        ' Now is formatted as a string and converted back to Date, which drops
                        ' fractions of a second; the value is stored later through ToString, so
                        ' its text follows the current culture.
                        DateCreate = Format(Now, "yyyy-MM-dd HH:mm:ss")

                        'update file_import
                        strSelect = "SELECT count(*) as numf FROM file_import where file_name = @file_name"
                        cmd = New MySqlCommand(strSelect, conn)
                        cmd.Parameters.AddWithValue("@file_name", File_check & ".zip")
                        ' The count query returns a single row, so b ends up holding that count;
                        ' the reader must be closed before the next command runs on the same
                        ' connection.
                        rs = cmd.ExecuteReader
                        Do While rs.Read
                            b = CType(rs("numf"), Integer)
                        Loop
                        rs.Close()
                        ' This acts as an upsert: a known file name gets its date refreshed, and a
                        ' new one gets a row. If b is 2, every row with that name is updated.
                        If b >= 1 Then
                            strUpdate = "update file_import set date_create = @date_create where file_name = @file_name"
                            cmd = New MySqlCommand(strUpdate, conn)
                        Else
                            strInsert = "insert into file_import(file_name,date_create) values(@file_name,@date_create)"
                            cmd = New MySqlCommand(strInsert, conn)
                        End If
                        ' The parameters are added after the statement is chosen, because both
                        ' statements use the same parameter names.
                        cmd.Parameters.AddWithValue("@file_name", File_check & ".zip")
                        cmd.Parameters.AddWithValue("@date_create", DateCreate.ToString)
                        cmd.ExecuteNonQuery()
                        ' The import form closes before frmAnalysis opens as an MDI child of
                        ' frmMain.
                        Me.Close()
                        frmAnalysis.MdiParent = frmMain
                        frmAnalysis.Show()
                    End If

                End If
            End If
        End If
    End Sub
End Class
