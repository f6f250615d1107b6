' Shared helpers and global state for the rest of the program: connection objects, an Access
' database connection string, table-name slots and small validation and date utilities. The three
' MySQL routines all read the same first line of mysql_connect.txt, build a connection string from
' it and open one of the two module-wide connections, conn or conn1. TestConnectMysql only opens
' and closes conn to report success or failure, while ConnectMysql and ConnectMysql1 leave their
' connection open and switched to a fixed database for later commands. Every routine here reports
' failures through message boxes and a False return, never by throwing.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Ionic.Zip

Module Module1

    ''' <summary>
    ''' Module-level fields are shared by every form and routine, so a connection or reader left
    ''' open by one caller is what the next caller sees.
    ''' </summary>
    Public connection As OleDbConnection
    Public connection1 As OleDbConnection
    Public command As MySqlCommand
    Public command1 As MySqlCommand

    Public dataSt As DataSet
    Public adapter As OleDbDataAdapter
    Public bindingSrc As BindingSource

    Public mdirectory As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Module fields initialise in declaration order, so mdirectory must stay above this line or
    ''' the path would be built from an empty value.
    ''' </summary>
    Public conStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;OLE DB Services=-4;" + "Data Source=" + mdirectory + "/database/procdb56.mdb;Jet OLEDB:Database Password=;"

    Public reader As MySqlDataReader
    Public reader2 As MySqlDataReader
    ''' <summary>
    ''' Created once at startup and reused; the connect routines only swap its ConnectionString,
    ''' closing it first if it is already open.
    ''' </summary>
    Public conn As New MySqlConnection
    Public conn1 As New MySqlConnection 'pp
    Public FileNameImport As String
    Public sql As String
    Public sql2 As String
    Public ses_hmain As String
    Public mpath_import As String
    Public FnamePrint As String
    Public File_check As String
    Public conStr2 As String
    Public TableLookup As String
    ''' <summary>
    ''' Table-name slots that this module never assigns; callers fill them before building SQL.
    ''' </summary>
    Public TbPerson As String
    Public TbDeath As String
    Public TbChronic As String
    Public TbService As String
    Public TbDiag As String
    Public TbSurveil As String
    Public TbDrug As String
    Public TbProced As String
    Public TbFp As String
    Public TbEpi As String
    Public TbNutri As String
    Public TbAnc As String
    Public TbPp As String
    Public TbMch As String
    Public TbNcdscreen As String
    Public TbChronicfu As String
    Public TbLabfu As String
    Public TbRefer As String
    Public TbOP As String


    ''' <summary>
    ''' Declared without a return type, so it returns Object; it always returns True, and any
    ''' argument other than "hide" or "show" changes nothing.
    ''' </summary>
    Function ShowHideMenu(ByVal statObj As String)
        Dim i As Integer
        If statObj = "hide" Then
            ' Touches indexes 0 to 5 only, so MenuStrip1 on frmMain needs at least six items or
            ' Item(i) throws.
            For i = 0 To 5
                frmMain.MenuStrip1.Items.Item(i).Enabled = False
            Next

        ElseIf statObj = "show" Then
            For i = 0 To 5
                frmMain.MenuStrip1.Items.Item(i).Enabled = True
            Next

        End If

        Return True
    End Function
    Public Function CheckInt(ByVal schar As String) As Boolean
        Dim o As Boolean = True
        Dim i As Integer
        ' An empty string returns True without any character being examined. At most the first
        ' fourteen characters are examined.
        If Len(schar) = 0 Then
        Else
            ' Math.Min caps the last index at 13, so "12345678901234567" is accepted on its first
            ' fourteen digits alone.
            For i = 0 To Math.Min(13, Len(schar) - 1)
                If schar(i) = "0" Or schar(i) = "1" Or schar(i) = "2" Or schar(i) = "3" Or schar(i) = "4" _
                Or schar(i) = "5" Or schar(i) = "6" Or schar(i) = "7" Or schar(i) = "8" Or schar(i) = "9" Then
                Else
                    o = False
                    Exit For
                End If
            Next
        End If
        Return (o)
    End Function
    Public Function CheckIntNum(ByVal schar As String, ByVal nums As Integer) As Boolean
        Dim o As Boolean = True
        Dim i As Integer
        If Len(schar) = 0 Then
        Else
            ' Checks exactly the first nums characters regardless of the string's length; an empty
            ' string returns True without any check.
            For i = 0 To nums - 1
                If schar(i) = "0" Or schar(i) = "1" Or schar(i) = "2" Or schar(i) = "3" Or schar(i) = "4" _
                Or schar(i) = "5" Or schar(i) = "6" Or schar(i) = "7" Or schar(i) = "8" Or schar(i) = "9" Then
                Else
                    o = False
                    Exit For
                End If
            Next
        End If
        Return (o)
    End Function
    ''' <summary>
    ''' Rewrites the whole file in place via the Scripting.FileSystemObject COM object: read all
    ''' text, replace every occurrence, then recreate the file with overwrite enabled.
    ''' </summary>
    Public Function ReplaceString(ByVal fPart As String, _
                            ByVal sSearch As String, ByVal _
                    sReplace As String) As Boolean
        Dim fs As Object, f As Object, r As Object, s As String
        fs = CreateObject("Scripting.FileSystemObject")
        ' Open the file and get the contents.
        f = fs.OpenTextFile(fPart, 1)
        ' The entire file is held in memory, so the replacement sees matches that span line
        ' breaks.
        s = f.ReadAll()
        ' Replace the search string with the replace string.
        s = s.Replace(sSearch, sReplace)
        ' Create file to save new text to.
        r = fs.CreateTextFile(fPart, True)
        ' Write new text And close.
        r.Write(s)
        r.close()
        f.close()
        Return (True)

    End Function
    ''' <summary>
    ''' Validates a 13-digit check number; only the first 13 characters are used, and shorter input
    ''' returns False.
    ''' </summary>
    Public Function ChkCID(ByVal mCID As String) As Boolean

        Dim Sum As Integer = 0
        Dim i, result As Integer


        If Len(mCID) >= 13 Then   'ไม่ต้อง เป็น &&
            For i = 0 To 11 ' 0-11
                ' Weights run from 13 down to 2; Val of a non-digit character gives 0. For
                ' "1234567890121" the weighted sum is 352.
                Sum += Val(mCID(i)) * (13 - i) ' 1-12
            Next
            ' Continuing the example, 352 Mod 11 = 0, 11 - 0 = 11, 11 Mod 10 = 1, which matches
            ' the last digit 1, so the value passes.
            result = ((11 - (Sum Mod 11)) Mod 10) 'ค่าที่ต้องการ
            If Val(mCID(12)) = result Then
                Return (True)
            Else
                Return (False)
            End If
        Else
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Both dates must be "dd/MM/yyyy"; any other format makes ParseExact throw, and nothing here
    ''' catches it.
    ''' </summary>
    Public Function CalAge(ByVal mBirth As String, ByVal mServ As String) As Integer

        Dim mybday As Date = Date.ParseExact(mBirth, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        Dim todayDate As Date = Date.ParseExact(mServ, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        ' DateDiff by year only counts calendar-year boundaries, so birth 15/08/2000 and service
        ' 10/03/2010 give 10 here.
        Dim ageYear As Integer = DateDiff(DateInterval.Year, mybday, todayDate)
        Dim cnt As Date = DateAdd(DateInterval.Year, ageYear, mybday)
        ' Adding the raw year count to the birth date gives 15/08/2010, which is after 10/03/2010,
        ' so the age drops to 9 because the birthday has not yet come.
        If cnt > todayDate Then
            cnt = DateAdd(DateInterval.Year, -1, cnt)
            ageYear = ageYear - 1
        End If
        Return ageYear
    End Function
    ''' <summary>
    ''' Manual connection check: opens conn, shows the outcome, then closes it again so nothing
    ''' stays open.
    ''' </summary>
    Public Function TestConnectMysql() As Boolean
        Try

            Dim constring = ""
            Dim arrtmp() As String
            Dim ip, dbname, user, pass, port As String
            Dim readText As String = ""
            Dim mpath As String
            mpath = My.Application.Info.DirectoryPath & "\mysql_connect.txt"
            If (System.IO.File.Exists(mpath) = True) Then
                Dim objReader As New System.IO.StreamReader(mpath, System.Text.Encoding.Default)
                ' The loop exits after the first line, so only line one of the file is used; an
                ' empty file leaves arrtmp unset and the indexing below fails into the Catch.
                Do While objReader.Peek() <> -1
                    readText = objReader.ReadLine()
                    arrtmp = readText.Split("|")
                    Exit Do
                Loop
                objReader.Close()
                objReader = Nothing
                ' Expected layout is ip|dbname|user|pass|port; fewer than five fields raises an
                ' index error, handled by the Catch as a failed connection.
                ip = arrtmp(0)
                dbname = arrtmp(1)
                user = arrtmp(2)
                pass = arrtmp(3)
                port = arrtmp(4)
                ' The tis620 charset is fixed here, so text sent and read over this connection
                ' uses that encoding.
                constring = "Data Source=" + ip + ";user id=" + user + ";password=" + pass + ";port=" + port + ";charset=tis620;"
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.ConnectionString = constring
                conn.Open()

                If conn.State = ConnectionState.Open Then
                    MessageBox.Show("สามารถเชื่อมต่อฐานข้อมูล MySQL ได้", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    conn.Close()
                    Return (True)
                Else
                    MessageBox.Show("ไม่สามารถเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & "กรุณาตรวจสอบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL ว่าถูกต้องหรือไม่", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)
                End If
            Else
                MessageBox.Show("ไม่พบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL" & vbCrLf & "กรุณาตั้งต่าการเชื่อมต่อฐานข้อมูล MySQL ", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return (False)
            End If


        Catch ex As Exception
            ' Any exception, from file reading, parsing or Open, ends here with the same message
            ' and False.
            MessageBox.Show("ไม่สามารถเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & "กรุณาตรวจสอบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL ว่าถูกต้องหรือไม่", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)

        End Try
    End Function
    ''' <summary>
    ''' Like TestConnectMysql, but on success conn is left open for the caller's commands and
    ''' readers.
    ''' </summary>
    Public Function ConnectMysql() As Boolean
        Try
            Dim constring = ""
            Dim arrtmp() As String
            Dim ip, dbname, user, pass, port As String
            Dim readText As String = ""
            Dim mpath As String
            mpath = My.Application.Info.DirectoryPath & "\mysql_connect.txt"
            If (System.IO.File.Exists(mpath) = True) Then
                Dim objReader As New System.IO.StreamReader(mpath, System.Text.Encoding.Default)
                Do While objReader.Peek() <> -1
                    readText = objReader.ReadLine()
                    arrtmp = readText.Split("|")
                    Exit Do
                Loop
                objReader.Close()
                objReader = Nothing
                ip = arrtmp(0)
                dbname = arrtmp(1)
                user = arrtmp(2)
                pass = arrtmp(3)
                port = arrtmp(4)
                constring = "Data Source=" + ip + ";user id=" + user + ";password=" + pass + ";port=" + port + ";charset=tis620;"
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.ConnectionString = constring
                conn.Open()
                ' Issues USE on the open connection so that later unqualified table names resolve
                ' in that fixed database; if it fails the Catch reports failure even though conn
                ' is already open.
                Dim dbs As MySqlCommand = New MySqlCommand("Use oppp_db57", conn)
                dbs.ExecuteNonQuery()
                If conn.State = ConnectionState.Open Then
                    Return (True)
                Else
                    MessageBox.Show("ไม่สามารถเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & "กรุณาตรวจสอบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL ว่าถูกต้องหรือไม่", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)
                End If
            Else
                MessageBox.Show("ไม่พบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL" & vbCrLf & "กรุณาตั้งต่าการเชื่อมต่อฐานข้อมูล MySQL ", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return (False)
            End If


        Catch ex As Exception
            MessageBox.Show("ไม่สามารถเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & "กรุณาตรวจสอบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL ว่าถูกต้องหรือไม่", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)

        End Try
    End Function

    ''' <summary>
    ''' Same steps as ConnectMysql but on conn1, giving a second connection that can be open at the
    ''' same time as conn.
    ''' </summary>
    Public Function ConnectMysql1() As Boolean '2557 pp
        Try
            Dim constring = ""
            Dim arrtmp() As String
            Dim ip, dbname, user, pass, port As String
            Dim readText As String = ""
            Dim mpath As String
            mpath = My.Application.Info.DirectoryPath & "\mysql_connect.txt"
            If (System.IO.File.Exists(mpath) = True) Then
                Dim objReader As New System.IO.StreamReader(mpath, System.Text.Encoding.Default)
                Do While objReader.Peek() <> -1
                    readText = objReader.ReadLine()
                    arrtmp = readText.Split("|")
                    Exit Do
                Loop
                objReader.Close()
                objReader = Nothing
                ip = arrtmp(0)
                dbname = arrtmp(1)
                user = arrtmp(2)
                pass = arrtmp(3)
                port = arrtmp(4)
                constring = "Data Source=" + ip + ";user id=" + user + ";password=" + pass + ";port=" + port + ";charset=tis620;"
                If conn1.State = ConnectionState.Open Then
                    conn1.Close()
                End If
                conn1.ConnectionString = constring
                conn1.Open()
                ' Selects the same fixed database on conn1 so queries on either connection address
                ' the same tables.
                Dim dbs As MySqlCommand = New MySqlCommand("Use oppp_db57", conn1)
                dbs.ExecuteNonQuery()
                If conn1.State = ConnectionState.Open Then
                    Return (True)
                Else
                    MessageBox.Show("ไม่สามารถเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & "กรุณาตรวจสอบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL ว่าถูกต้องหรือไม่", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)
                End If
            Else
                MessageBox.Show("ไม่พบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL" & vbCrLf & "กรุณาตั้งต่าการเชื่อมต่อฐานข้อมูล MySQL ", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return (False)
            End If


        Catch ex As Exception
            MessageBox.Show("ไม่สามารถเชื่อมต่อฐานข้อมูล MySQL ได้" & vbCrLf & "กรุณาตรวจสอบข้อมูลการเชื่อมต่อฐานข้อมูล MySQL ว่าถูกต้องหรือไม่", "ทดสอบการเชื่อมต่อ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)

        End Try
    End Function

End Module
