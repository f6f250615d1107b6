' Lets the user pick a zip archive whose name follows a fixed pattern, extracts it into the
' application folder, and checks the header line of each top-level .txt file against the field
' list for that file's name. btnBrowse_Click runs the whole flow in one pass: it resets shared
' results, validates the name, extracts only the entries IsInsideFolder accepts, scans the folder
' and writes one grid row per .txt file. For 17 of the 21 recognised names the outcome is also
' kept in shared variables. An Err flag becomes "yes" when the field count or field names are
' wrong. A Tb variable gets the file name when the file passes and has data lines, and strNonTable
' lists unrecognised names. Err and Tb values are cleared at the start of every browse, so after a
' cancel they hold nothing; strNonTable is reset only once extraction succeeds.
Imports WindowsApplication1.ModuleImport
Imports WindowsApplication1.Module1
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Ionic.Zip
Partial Public Class frmImport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks one archive from start to finish: reset, pick, name check, extract, folder check,
    ''' then classify each file by name and report it in the grid. The cancel exit, the three error
    ''' exits and the normal end all leave the grid empty except the normal end, because rows are
    ''' added only inside the scan loop. The early exits also blank txtFilename, so the box shows a
    ''' path only when the scan ran.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        
        ' Every Tb variable is cleared before the dialog opens, so even a cancelled browse wipes
        ' the previous archive's results. A Tb variable gets a value again only when its file
        ' passes the count, the names and the line check.
        TbPerson = "" : TbDeath = "" : TbChronic = "" : TbService = "" : TbDiag = "" : TbSurveil = "" : TbDrug = "" : TbProced = ""
        TbFp = "" : TbEpi = "" : TbNutri = "" : TbAnc = "" : TbPp = "" : TbMch = "" : TbNcdscreen = "" : TbChronicfu = "" : TbLabfu = "" : TbRefer = "" : TbOP = ""

        ' Err flags are only ever set to "yes" in this method. Empty therefore means no structure
        ' failure was found for that file in the current archive, which includes the case where
        ' the file is absent.
        ErrPerson = "" : ErrDeath = "" : ErrChronic = "" : ErrService = "" : ErrDiag = "" : ErrSurveil = "" : ErrDrug = "" : ErrProced = ""
        ErrFp = "" : ErrEpi = "" : ErrNutri = "" : ErrAnc = "" : ErrPp = "" : ErrMch = "" : ErrNcdscreen = "" : ErrChronicfu = "" : ErrLabfu = ""
        ' The grid must start empty because every branch below fills the row it just added by
        ' addressing it as Rows(mcount), counting from 0.
        DataGridView1.Rows.Clear()
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()
        ' FileName is cleared before the dialog, so an empty FileName is the only sign this method
        ' reads that nothing was chosen; the ShowDialog result is not checked.
        If OpenFileDialog1.FileName = "" Then
            Exit Sub
        End If

        Dim strPathname As String = OpenFileDialog1.FileName
        ' Only the bare file name is validated below; the folder it was picked from plays no part.
        Dim strFilename As String = IO.Path.GetFileName(strPathname)
        ' Drops the last four characters, the ".zip" the next check requires; a 28-character name
        ' leaves 24 in FnamePrint. It is assigned before the check, so it keeps this value even
        ' when the name is then rejected.
        FnamePrint = Mid(strFilename, 1, Len(strFilename) - 4)
        ' Mid$ positions are 1-based. Characters 1-3 must be F21 in any case, 5-9 must equal
        ' ses_hmain, 11-24 go to CheckInt, and 25-28 must be .ZIP in any case; characters 4 and 10
        ' are not tested. The shortest name that can pass is 3+1+5+1+14+4 = 28 characters. Or
        ' evaluates every part, and Mid$ returns a shorter or empty string for a short name
        ' instead of raising an error.
        If Mid$(strFilename.ToUpper(), 1, 3) <> "F21" Or Mid$(strFilename, 5, 5) <> ses_hmain Or CheckInt(Mid$(strFilename, 11, 14)) = False Or Mid$(strFilename.ToUpper(), 25, 4) <> ".ZIP" Then
            ' Nothing has been extracted yet at this point, so the user can simply browse again.
            MsgBox("รูปแบบไฟล์นำเข้าไม่ถูกต้อง กรุณาตรวจสอบ ชื่อไฟล์ และชนิดของไฟล์ว่าถูกต้องหรือไม่ " & vbCrLf & _
            "กรุณาเลือกไฟล์ใหม่เพื่อตรวจสอบ หรือยกเลิกการตรวจสอบ", MsgBoxStyle.OkOnly, "Error")
            txtFilename.Text = ""
            Exit Sub
        End If

        ' The full path is shown once the name passes; the folder check and the empty-folder check
        ' below blank it again on failure.
        txtFilename.Text = strPathname

        ' Pattern for the Like test below, where it is applied to names already turned to lower
        ' case.
        Dim bins As String = "*.txt"
        ' mpath_upzip, mpath_import and the folder built from File_check all point at the same
        ' place: the application folder plus the zip name without ".zip". The zip is expected to
        ' contain a folder of that name.
        Dim mpath_upzip = My.Application.Info.DirectoryPath & "\" & Mid$(strFilename, 1, Len(strFilename) - 4)
        Dim zipToUnpack As String = OpenFileDialog1.FileName
        Dim UnzipPath As String = My.Application.Info.DirectoryPath
        ' File_check and mpath_import are set before extraction and keep their values even when
        ' the folder check below fails.
        File_check = Mid$(strFilename, 1, Len(strFilename) - 4)
        mpath_import = My.Application.Info.DirectoryPath & "\" & Mid$(strFilename, 1, Len(strFilename) - 4)
        ' Deletes a folder of the same name left by an earlier run, recursively, so files that are
        ' not in the new zip cannot show up in the scan.
        If Directory.Exists(mpath_upzip) = True Then Directory.Delete(mpath_upzip, True)
        ' DotNetZip reads the archive, and the Using block releases it before the folder is
        ' tested.
        Using zip1 As ZipFile = ZipFile.Read(zipToUnpack)
            Dim entry As ZipEntry
            For Each entry In zip1
                ' Only entries that resolve inside the folder named after the zip are extracted;
                ' any others are skipped without a message, so none replaces a file of the
                ' application folder. Only the named folder is scanned below.
                If IsInsideFolder(Path.Combine(UnzipPath, File_check), Path.Combine(UnzipPath, entry.FileName)) Then
                    ' Extract writes under UnzipPath using the entry's own relative path, so an
                    ' entry named <zip name>/PERSON.txt lands in the folder scanned below. Files
                    ' already there are overwritten without a prompt.
                    entry.Extract(UnzipPath, ExtractExistingFileAction.OverwriteSilently)
                End If
            Next
        End Using
        ' The folder exists only if at least one accepted entry lay under it, such as a directory
        ' entry or a file inside it. A zip whose text files sit at its root extracts nothing and
        ' ends here.
        If Directory.Exists(mpath_upzip) = False Then
            MsgBox(" ตำแหน่งที่เก็บไฟล์ไม่ถูกต้อง" & vbCrLf & " กรุณาตรวจสอบไฟล์ zip ว่าได้สร้างโฟลเดอร์สำหรับเก็บไฟล์ข้อมูล และตั้งชื่อเป็นชื่อเดียวกันกับ ชื่อไฟล์ zip หรือไม่ ", MsgBoxStyle.OkOnly, "Error")
            txtFilename.Text = ""
            Exit Sub
        End If

        Dim di As New IO.DirectoryInfo(mpath_upzip)
        ' GetFiles scans only the top level of the folder. The pattern is matched on the lower-cased
        ' name, so PERSON.TXT is found on a case-sensitive file system as on Windows. The grid
        ' follows the order GetFiles returns.
        Dim aryFi() As IO.FileInfo = di.GetFiles().Where(Function(f) LCase(f.Name) Like bins).ToArray()
        Dim fi As IO.FileInfo
        ' mcount is both the index of the next grid row and the base of the running number in
        ' column 0, which shows mcount + 1. rowcount counts every scanned file, whether recognised
        ' or not.
        Dim mcount = 0
        Dim rowcount = 0
        ' strNonTable collects the names of unrecognised files, each followed by a comma; two such
        ' files give a.txt,b.txt, with a trailing comma.
        strNonTable = ""

        '-----------selelect file *.txt-------------
        For Each fi In aryFi
            ' The initializer runs on every pass. Without it a VB local declared in a loop would
            ' keep the previous file's header, and an empty file would be judged by that header.
            Dim strarray() As String = {}
            Dim ln As String
            Dim strArr() As String
            ' txt holds the grid message for the current file, and each branch assigns it on every
            ' path before the row is written.
            Dim i, totnum As Integer
            Dim txt As String
            ' The reader opened next uses Encoding.Default, the system's ANSI code page, to read
            ' the header. The path is rebuilt from the application folder and the zip name and is
            ' the same file fi refers to.
            Dim PrId As StreamReader
            '-----open file zip import -----------
            PrId = New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\" & Mid$(strFilename, 1, Len(strFilename) - 4) & "\" & fi.Name, System.Text.Encoding.Default)

            ' Only the first line, the header, is read, because Exit While leaves after one pass.
            ' For a file with no lines the body never runs and strarray stays empty, so the
            ' file fails its field count.
            While PrId.Peek() <> -1
                ln = PrId.ReadLine
                ' CType turns "|" into a one-character array, so Split cuts at each pipe. A header
                ' ending in a pipe gives one extra empty field: A|B| yields 3 fields, so such a
                ' header fails the count check.
                strarray = ln.Split(CType("|", Char()))
                Exit While
            End While

            ' The reader is closed and released before ReadAllLines opens the same file a second
            ' time.
            PrId.Close()
            PrId = Nothing

            ' Only strArr.Length is used: 1 means header only, and 2 or more means data follows.
            ' ReadAllLines picks its own encoding, which does not affect a line count.
            strArr = System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\" & Mid$(strFilename, 1, Len(strFilename) - 4) & "\" & fi.Name)
            ' ToUpper makes the match case-insensitive, so person.txt and Person.TXT both take
            ' this branch. Any other name falls through to the final Else.
            If fi.Name.ToUpper = "PERSON.TXT" Then
                ' ListBox1 shows the header fields of the file being checked, and its Items.Count
                ' serves as the field count. After the loop it holds the header of the last
                ' recognised file.
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' PERSON needs exactly 33 fields. Testing the count first is what lets the name
                ' test read strarray(0) through strarray(32) without going out of range; a header
                ' with 32 fields is stopped here.
                If ListBox1.Items.Count <> 33 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม PERSON"
                    ' A count mismatch sets the flag and skips both the name test and the line
                    ' check.
                    ErrPerson = "yes"
                Else
                    'PCUCODE,CID,PID,HID,PRENAME,NAME,LNAME,HN,SEX,BIRTH,HOUSE,VILLAGE,TAMBON,AMPUR,CHANGWAT,MSTATUS,OCCUPA,RACE,NATION,RELIGION,EDUCATE,FSTATUS,FATHER,MOTHER,COUPLE,MOVEIN,DISCHAR,DDISCH,BGROUP,LABOR,VHID,TYPEAREA,D_UPDATE
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "CID" OrElse Trim$(strarray(2).ToUpper) <> "PID" OrElse Trim$(strarray(3).ToUpper) <> "HID" OrElse Trim$(strarray(4).ToUpper) <> "PRENAME" _
                    OrElse Trim$(strarray(5).ToUpper) <> "NAME" OrElse Trim$(strarray(6).ToUpper) <> "LNAME" OrElse Trim$(strarray(7).ToUpper) <> "HN" OrElse Trim$(strarray(8).ToUpper) <> "SEX" OrElse Trim$(strarray(9).ToUpper) <> "BIRTH" _
                    OrElse Trim$(strarray(10).ToUpper) <> "HOUSE" OrElse Trim$(strarray(11).ToUpper) <> "VILLAGE" OrElse Trim$(strarray(12).ToUpper) <> "TAMBON" OrElse Trim$(strarray(13).ToUpper) <> "AMPUR" OrElse Trim$(strarray(14).ToUpper) <> "CHANGWAT" _
                    OrElse Trim$(strarray(15).ToUpper) <> "MSTATUS" OrElse Trim$(strarray(16).ToUpper) <> "OCCUPA" OrElse Trim$(strarray(17).ToUpper) <> "RACE" OrElse Trim$(strarray(18).ToUpper) <> "NATION" OrElse Trim$(strarray(19).ToUpper) <> "RELIGION" _
                    OrElse Trim$(strarray(20).ToUpper) <> "EDUCATE" OrElse Trim$(strarray(21).ToUpper) <> "FSTATUS" OrElse Trim$(strarray(22).ToUpper) <> "FATHER" OrElse Trim$(strarray(23).ToUpper) <> "MOTHER" OrElse Trim$(strarray(24).ToUpper) <> "COUPLE" _
                    OrElse Trim$(strarray(25).ToUpper) <> "MOVEIN" OrElse Trim$(strarray(26).ToUpper) <> "DISCHAR" OrElse Trim$(strarray(27).ToUpper) <> "DDISCH" OrElse Trim$(strarray(28).ToUpper) <> "BGROUP" OrElse Trim$(strarray(29).ToUpper) <> "LABOR" _
                    OrElse Trim$(strarray(30).ToUpper) <> "VHID" OrElse Trim$(strarray(31).ToUpper) <> "TYPEAREA" OrElse Trim$(strarray(32).ToUpper) <> "D_UPDATE" Then

                        ' Reached when any one of the 33 trimmed, upper-cased names differs from
                        ' the expected name at its position. A complete set of names in a
                        ' different order fails as well.
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม PERSON"
                        ErrPerson = "yes"
                    Else
                        ' A file whose header passes but has no other line gets the empty-file
                        ' message and sets neither ErrPerson nor TbPerson. A header followed by
                        ' one blank line gives 2 lines and counts as having data.
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"
                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbPerson receives the file name as found on disk, in its original
                            ' case.
                            TbPerson = fi.Name
                        End If

                    End If
                End If

                ' Every branch adds exactly one row and fills it at index mcount, with the running
                ' number, the file name and the message in columns 0 to 2.
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                ' mcount advances only after the row is filled, so the next file's Rows.Add and
                ' Rows(mcount) refer to the same new row.
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "DEATH.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' DEATH expects 13 fields, indices 0 to 12, with PREGNANCY after D_UPDATE in the
                ' last place.
                If ListBox1.Items.Count <> 13 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม DEATH"
                    ErrDeath = "yes"
                Else
                    ' PCUCODE,CID,PID,DDEATH,CDEATH_A,CDEATH_B,CDEATH_C,CDEATH_D,ODISEASE,CDEATH,PDEATH,D_UPDATE,PREGNANCY
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "CID" OrElse Trim$(strarray(2).ToUpper) <> "PID" OrElse Trim$(strarray(3).ToUpper) <> "DDEATH" OrElse Trim$(strarray(4).ToUpper) <> "CDEATH_A" _
                    OrElse Trim$(strarray(5).ToUpper) <> "CDEATH_B" OrElse Trim$(strarray(6).ToUpper) <> "CDEATH_C" OrElse Trim$(strarray(7).ToUpper) <> "CDEATH_D" OrElse Trim$(strarray(8).ToUpper) <> "ODISEASE" _
                    OrElse Trim$(strarray(9).ToUpper) <> "CDEATH" OrElse Trim$(strarray(10).ToUpper) <> "PDEATH" OrElse Trim$(strarray(11).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(12).ToUpper) <> "PREGNANCY" Then

                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ไม่ถูกต้องตามโครงสร้างแฟ้ม DEATH"
                        ErrDeath = "yes"
                    Else
                        ' Same rule as PERSON: with fewer than 2 lines, TbDeath stays empty and
                        ' ErrDeath stays unset.
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"
                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            TbDeath = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "CHRONIC.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' CHRONIC expects 8 fields, which is also LABFU's count; only the file name
                ' decides which name list is applied.
                If ListBox1.Items.Count <> 8 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม CHRONIC"
                    ErrChronic = "yes"
                Else
                    'PCUCODE,CID,PID,DATEDX,CHRONIC,DATEDIS,TYPEDIS,D_UPDATE
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "CID" OrElse Trim$(strarray(2).ToUpper) <> "PID" OrElse Trim$(strarray(3).ToUpper) <> "DATEDX" _
                    OrElse Trim$(strarray(4).ToUpper) <> "CHRONIC" OrElse Trim$(strarray(5).ToUpper) <> "DATEDIS" OrElse Trim$(strarray(6).ToUpper) <> "TYPEDIS" OrElse Trim$(strarray(7).ToUpper) <> "D_UPDATE" Then

                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ไม่ถูกต้องตามโครงสร้างแฟ้ม CHRONIC"
                        ErrChronic = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"
                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' Set only on the full pass, so an empty or broken CHRONIC file leaves
                            ' TbChronic as cleared at the start.
                            TbChronic = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "CARD.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' CARD expects 10 fields. On every path this branch records its result only in the
                ' grid; no Err or Tb variable is touched.
                If ListBox1.Items.Count <> 10 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม CARD"
                Else
                    'PCUCODE,CID,PID,INSTYPE,INSID,START,EXPIR,MAIN,SUB,D_UPDATE
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "CID" OrElse Trim$(strarray(2).ToUpper) <> "PID" OrElse Trim$(strarray(3).ToUpper) <> "INSTYPE" _
                    OrElse Trim$(strarray(4).ToUpper) <> "INSID" OrElse Trim$(strarray(5).ToUpper) <> "START" OrElse Trim$(strarray(6).ToUpper) <> "EXPIR" OrElse Trim$(strarray(7).ToUpper) <> "MAIN" OrElse Trim$(strarray(8).ToUpper) <> "SUB" OrElse Trim$(strarray(9).ToUpper) <> "D_UPDATE" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ไม่ถูกต้องตามโครงสร้างแฟ้ม CARD"

                    Else
                        ' An empty CARD file is reported in the grid exactly like the other types,
                        ' but nothing else records it.
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"

                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "SERVICE.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' SERVICE expects 21 fields, the same count as NCDSCREEN. Here PID is second and
                ' CID is last, at index 20.
                If ListBox1.Items.Count <> 21 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม SERVICE"
                    ErrService = "yes"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,LOCATE,PTTYPE,INTIME,PRICE,INSTYPE,INSID,MAIN,PAY,REFERIN,REFINHOS,REFEROUT,REFOUHOS,D_UPDATE,CLINIC,SERVICE_TYPE,COST,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "LOCATE" OrElse Trim$(strarray(5).ToUpper) <> "PTTYPE" OrElse Trim$(strarray(6).ToUpper) <> "INTIME" OrElse Trim$(strarray(7).ToUpper) <> "PRICE" OrElse Trim$(strarray(8).ToUpper) <> "INSTYPE" _
                    OrElse Trim$(strarray(9).ToUpper) <> "INSID" OrElse Trim$(strarray(10).ToUpper) <> "MAIN" OrElse Trim$(strarray(11).ToUpper) <> "PAY" OrElse Trim$(strarray(12).ToUpper) <> "REFERIN" OrElse Trim$(strarray(13).ToUpper) <> "REFINHOS" _
                    OrElse Trim$(strarray(14).ToUpper) <> "REFEROUT" OrElse Trim$(strarray(15).ToUpper) <> "REFOUHOS" OrElse Trim$(strarray(16).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(17).ToUpper) <> "CLINIC" OrElse Trim$(strarray(18).ToUpper) <> "SERVICE_TYPE" _
                    OrElse Trim$(strarray(19).ToUpper) <> "COST" OrElse Trim$(strarray(20).ToUpper) <> "CID" Then

                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม SERVICE"
                        ErrService = "yes"
                    Else
                        If strArr.Length < 2 Then
                            ' With fewer than 2 lines, TbService, TbRefer and TbOP all stay empty.
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            TbService = fi.Name
                            ' On success two more variables get fixed text rather than a file
                            ' name: TbRefer becomes REFER and TbOP becomes OP. No other branch
                            ' sets them, and the only other place that assigns them is the reset
                            ' at the top.
                            TbRefer = "REFER"
                            TbOP = "OP"
                        End If
                    End If

                End If
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "DIAG.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' DIAG expects 9 fields ending with CLINIC and CID, the same count as APPOINT but
                ' with DIAGTYPE and DIAGCODE in positions 4 and 5.
                If ListBox1.Items.Count <> 9 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม DIAG"
                    ErrDiag = "yes"
                Else

                    'PCUCODE,PID,SEQ,DATE_SERV,DIAGTYPE,DIAGCODE,D_UPDATE,CLINIC,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "DIAGTYPE" OrElse Trim$(strarray(5).ToUpper) <> "DIAGCODE" OrElse Trim$(strarray(6).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(7).ToUpper) <> "CLINIC" OrElse Trim$(strarray(8).ToUpper) <> "CID" Then

                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ไม่ถูกต้องตามโครงสร้างแฟ้ม DIAG"
                        ErrDiag = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbDiag is set only here, after the count, the names and the line
                            ' check all pass.
                            TbDiag = fi.Name
                        End If
                    End If

                End If
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
                

            ElseIf fi.Name.ToUpper = "APPOINT.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' APPOINT expects 9 fields. Like CARD, its result goes only to the grid on every
                ' path.
                If ListBox1.Items.Count <> 9 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม APPOINT"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,APDATE,APTYPE,APDIAG,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "APDATE" OrElse Trim$(strarray(5).ToUpper) <> "APTYPE" OrElse Trim$(strarray(6).ToUpper) <> "APDIAG" OrElse Trim$(strarray(7).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(8).ToUpper) <> "CID" Then

                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ไม่ถูกต้องตามโครงสร้างแฟ้ม APPOINT"
                    Else
                        ' A header-only APPOINT file gets the empty-file message, but no variable
                        ' records it.
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"
                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"

                        End If
                    End If
                End If
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1

            ElseIf fi.Name.ToUpper = "SURVEIL.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' SURVEIL expects 18 fields, as PP does. CID is second, as in PERSON, and SEQ
                ' moves to index 3.
                If ListBox1.Items.Count <> 18 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม SURVEIL"
                    ErrSurveil = "yes"
                Else
                    'PCUCODE,CID,PID,SEQ,DATE_SERV,DIAGCODE,CODE506,ILLDATE,ILLHOUSE,ILLVILL,ILLTAMB,ILLAMPU,ILLCHAN,PTSTAT,DATE_DEATH,COMPLICA,ORGANISM,D_UPDATE
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "CID" OrElse Trim$(strarray(2).ToUpper) <> "PID" OrElse Trim$(strarray(3).ToUpper) <> "SEQ" OrElse Trim$(strarray(4).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(5).ToUpper) <> "DIAGCODE" OrElse Trim$(strarray(6).ToUpper) <> "CODE506" OrElse Trim$(strarray(7).ToUpper) <> "ILLDATE" OrElse Trim$(strarray(8).ToUpper) <> "ILLHOUSE" OrElse Trim$(strarray(9).ToUpper) <> "ILLVILL" _
                    OrElse Trim$(strarray(10).ToUpper) <> "ILLTAMB" OrElse Trim$(strarray(11).ToUpper) <> "ILLAMPU" OrElse Trim$(strarray(12).ToUpper) <> "ILLCHAN" OrElse Trim$(strarray(13).ToUpper) <> "PTSTAT" OrElse Trim$(strarray(14).ToUpper) <> "DATE_DEATH" _
                    OrElse Trim$(strarray(15).ToUpper) <> "COMPLICA" OrElse Trim$(strarray(16).ToUpper) <> "ORGANISM" OrElse Trim$(strarray(17).ToUpper) <> "D_UPDATE" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม SURVEIL"
                        ErrSurveil = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"
                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' Set only on the full pass; a count or name failure sets ErrSurveil
                            ' instead, and a header-only file sets neither.
                            TbSurveil = fi.Name
                        End If
                    End If
                End If
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "DRUG.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' DRUG expects 15 fields, with UNIT_PACKING at index 11 and CID last at 14.
                If ListBox1.Items.Count <> 15 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม DRUG"
                    ErrDrug = "yes"
                Else
                    'PCUCODE,PID,SEQ,DATE_SERV,DID,AMOUNT,DRUGPRIC,DRUGCOST,DNAME,DIDSTD,UNIT,UNIT_PACKING,D_UPDATE,CLINIC,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "DID" OrElse Trim$(strarray(5).ToUpper) <> "AMOUNT" OrElse Trim$(strarray(6).ToUpper) <> "DRUGPRIC" OrElse Trim$(strarray(7).ToUpper) <> "DRUGCOST" OrElse Trim$(strarray(8).ToUpper) <> "DNAME" _
                    OrElse Trim$(strarray(9).ToUpper) <> "DIDSTD" OrElse Trim$(strarray(10).ToUpper) <> "UNIT" OrElse Trim$(strarray(11).ToUpper) <> "UNIT_PACKING" OrElse Trim$(strarray(12).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(13).ToUpper) <> "CLINIC" _
                    OrElse Trim$(strarray(14).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม DRUG"
                        ErrDrug = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"
                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbDrug holds the file name only when data lines follow a correct
                            ' header.
                            TbDrug = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "PROCED.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' PROCED expects 10 fields, as CARD, FP and NUTRI do. The file name, not the
                ' count, chooses which of those name lists applies.
                If ListBox1.Items.Count <> 10 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม PROCED"
                    ErrProced = "yes"
                Else
                    'PCUCODE,PID,SEQ,DATE_SERV,PROCED,SERVPRIC,D_UPDATE,CLINIC,SERV_PER,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "PROCED" OrElse Trim$(strarray(5).ToUpper) <> "SERVPRIC" OrElse Trim$(strarray(6).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(7).ToUpper) <> "CLINIC" OrElse Trim$(strarray(8).ToUpper) <> "SERV_PER" OrElse Trim$(strarray(9).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม PROCED"
                        ErrProced = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbProced is set only on the full pass.
                            TbProced = fi.Name
                        End If

                    End If
                End If


                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "WOMEN.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' WOMEN expects 7 fields, the smallest count here. Like CARD and APPOINT, this
                ' branch writes only the grid row on every path.
                If ListBox1.Items.Count <> 7 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม WOMEN"

                Else
                    ' PCUCODE,PID,FPTYPE,NOFP,NUMSON,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "FPTYPE" OrElse Trim$(strarray(3).ToUpper) <> "NOFP" OrElse Trim$(strarray(4).ToUpper) <> "NUMSON" _
                    OrElse Trim$(strarray(5).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(6).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม WOMEN"

                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"

                        End If
                    End If
                End If


                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "FP.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' FP expects 10 fields, with FPTYPE, DID, AMOUNT and FPPLACE between DATE_SERV and
                ' D_UPDATE.
                If ListBox1.Items.Count <> 10 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม FP"
                    ErrFp = "yes"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,FPTYPE,DID,AMOUNT,FPPLACE,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "FPTYPE" OrElse Trim$(strarray(5).ToUpper) <> "DID" OrElse Trim$(strarray(6).ToUpper) <> "AMOUNT" OrElse Trim$(strarray(7).ToUpper) <> "FPPLACE" OrElse Trim$(strarray(8).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(9).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม FP"
                        ErrFp = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbFp is set only on the full pass.
                            TbFp = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "EPI.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' EPI expects 8 fields, with VCCTYPE and VCCPLACE at indices 4 and 5.
                If ListBox1.Items.Count <> 8 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม EPI"
                    ErrEpi = "yes"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,VCCTYPE,VCCPLACE,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "VCCTYPE" OrElse Trim$(strarray(5).ToUpper) <> "VCCPLACE" OrElse Trim$(strarray(6).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(7).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม EPI"


                        ErrEpi = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbEpi is set only on the full pass.
                            TbEpi = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "NUTRI.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' NUTRI expects 10 fields, with AGEMONTH, WEIGHT, HEIGHT and NLEVEL at indices 4
                ' to 7.
                If ListBox1.Items.Count <> 10 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม NUTRI"
                    ErrNutri = "yes"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,AGEMONTH,WEIGHT,HEIGHT,NLEVEL,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "AGEMONTH" OrElse Trim$(strarray(5).ToUpper) <> "WEIGHT" OrElse Trim$(strarray(6).ToUpper) <> "HEIGHT" OrElse Trim$(strarray(7).ToUpper) <> "NLEVEL" OrElse Trim$(strarray(8).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(9).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม NUTRI"


                        ErrNutri = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbNutri is set only on the full pass.
                            TbNutri = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "ANC.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' ANC expects 11 fields, with GA at index 7 and ANCRES at index 8.
                If ListBox1.Items.Count <> 11 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม ANC"
                    ErrAnc = "yes"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,APLACE,GRAVIDA,ANCNO,GA,ANCRES,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" _
                    OrElse Trim$(strarray(4).ToUpper) <> "APLACE" OrElse Trim$(strarray(5).ToUpper) <> "GRAVIDA" OrElse Trim$(strarray(6).ToUpper) <> "ANCNO" OrElse Trim$(strarray(7).ToUpper) <> "GA" OrElse Trim$(strarray(8).ToUpper) <> "ANCRES" OrElse Trim$(strarray(9).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(10).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม ANC"


                        ErrAnc = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbAnc is set only on the full pass.
                            TbAnc = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "PP.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' PP expects 18 fields. PID at index 1 is followed by MPID at index 2, and CID is
                ' last at index 17.
                If ListBox1.Items.Count <> 18 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม PP"
                    ErrPp = "yes"
                Else
                    'PCUCODE,PID,MPID,GRAVIDA,BDATE,BPLACE,BHOSP,BTYPE,BDOCTOR,BWEIGHT,ASPHYXIA,VITK,BCARE1,BCARE2,BCARE3,BCRES,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "MPID" OrElse Trim$(strarray(3).ToUpper) <> "GRAVIDA" OrElse Trim$(strarray(4).ToUpper) <> "BDATE" _
                    OrElse Trim$(strarray(5).ToUpper) <> "BPLACE" OrElse Trim$(strarray(6).ToUpper) <> "BHOSP" OrElse Trim$(strarray(7).ToUpper) <> "BTYPE" OrElse Trim$(strarray(8).ToUpper) <> "BDOCTOR" OrElse Trim$(strarray(9).ToUpper) <> "BWEIGHT" OrElse Trim$(strarray(10).ToUpper) <> "ASPHYXIA" OrElse Trim$(strarray(11).ToUpper) <> "VITK" _
                    OrElse Trim$(strarray(12).ToUpper) <> "BCARE1" OrElse Trim$(strarray(13).ToUpper) <> "BCARE2" OrElse Trim$(strarray(14).ToUpper) <> "BCARE3" OrElse Trim$(strarray(15).ToUpper) <> "BCRES" OrElse Trim$(strarray(16).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(17).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม PP"

                        ErrPp = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbPp is set only on the full pass.
                            TbPp = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "MCH.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' MCH expects 29 fields, indices 0 to 28, the largest count after PERSON's 33.
                If ListBox1.Items.Count <> 29 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม MCH"
                    ErrMch = "yes"
                Else
                    ' PCUCODE,PID,GRAVIDA,LMP,EDC,VDRL_RS,HB_RS,HIV_RS,DATEHCT,HCT_RS,THALASS,DENTAL,TCARIES,TARTAR,GUMINF,BDATE,BRESULT,BPLACE,BHOSP,BTYPE,BDOCTOR,LBORN,SBORN,PPCARE1,PPCARE2,PPCARE3,PPRES,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "GRAVIDA" OrElse Trim$(strarray(3).ToUpper) <> "LMP" OrElse Trim$(strarray(4).ToUpper) <> "EDC" _
                    OrElse Trim$(strarray(5).ToUpper) <> "VDRL_RS" OrElse Trim$(strarray(6).ToUpper) <> "HB_RS" OrElse Trim$(strarray(7).ToUpper) <> "HIV_RS" OrElse Trim$(strarray(8).ToUpper) <> "DATEHCT" OrElse Trim$(strarray(9).ToUpper) <> "HCT_RS" OrElse Trim$(strarray(10).ToUpper) <> "THALASS" OrElse Trim$(strarray(11).ToUpper) <> "DENTAL" _
                    OrElse Trim$(strarray(12).ToUpper) <> "TCARIES" OrElse Trim$(strarray(13).ToUpper) <> "TARTAR" OrElse Trim$(strarray(14).ToUpper) <> "GUMINF" OrElse Trim$(strarray(15).ToUpper) <> "BDATE" OrElse Trim$(strarray(16).ToUpper) <> "BRESULT" _
                    OrElse Trim$(strarray(17).ToUpper) <> "BPLACE" OrElse Trim$(strarray(18).ToUpper) <> "BHOSP" OrElse Trim$(strarray(19).ToUpper) <> "BTYPE" OrElse Trim$(strarray(20).ToUpper) <> "BDOCTOR" OrElse Trim$(strarray(21).ToUpper) <> "LBORN" _
                    OrElse Trim$(strarray(22).ToUpper) <> "SBORN" OrElse Trim$(strarray(23).ToUpper) <> "PPCARE1" OrElse Trim$(strarray(24).ToUpper) <> "PPCARE2" OrElse Trim$(strarray(25).ToUpper) <> "PPCARE3" OrElse Trim$(strarray(26).ToUpper) <> "PPRES" OrElse Trim$(strarray(27).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(28).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม MCH"
                        ErrMch = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbMch is set only on the full pass.
                            TbMch = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "HOME.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' HOME expects 28 fields keyed by HID and HOUSE_ID instead of PID, with D_UPDATE
                ' last at index 27. Like CARD, it reports only to the grid.
                If ListBox1.Items.Count <> 28 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม HOME"

                Else
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "HID" OrElse Trim$(strarray(2).ToUpper) <> "HOUSE_ID" OrElse Trim$(strarray(3).ToUpper) <> "HOUSE" OrElse Trim$(strarray(4).ToUpper) <> "VILLAGE" _
                    OrElse Trim$(strarray(5).ToUpper) <> "ROAD" OrElse Trim$(strarray(6).ToUpper) <> "TAMBON" OrElse Trim$(strarray(7).ToUpper) <> "AMPUR" OrElse Trim$(strarray(8).ToUpper) <> "CHANGWAT" OrElse Trim$(strarray(9).ToUpper) <> "NFAMILY" OrElse Trim$(strarray(10).ToUpper) <> "LOCATYPE" OrElse Trim$(strarray(11).ToUpper) <> "VHVID" _
                    OrElse Trim$(strarray(12).ToUpper) <> "HEADID" OrElse Trim$(strarray(13).ToUpper) <> "TOILET" OrElse Trim$(strarray(14).ToUpper) <> "WATER" OrElse Trim$(strarray(15).ToUpper) <> "WATTYPE" OrElse Trim$(strarray(16).ToUpper) <> "GARBAGE" OrElse Trim$(strarray(17).ToUpper) <> "HCARE" OrElse Trim$(strarray(18).ToUpper) <> "DURABLE" _
                    OrElse Trim$(strarray(19).ToUpper) <> "CLEAN" OrElse Trim$(strarray(20).ToUpper) <> "VENTILA" OrElse Trim$(strarray(21).ToUpper) <> "LIGHT" OrElse Trim$(strarray(22).ToUpper) <> "WATERTM" OrElse Trim$(strarray(23).ToUpper) <> "MFOOD" OrElse Trim$(strarray(24).ToUpper) <> "BCTRL" OrElse Trim$(strarray(25).ToUpper) <> "ACTRL" OrElse Trim$(strarray(26).ToUpper) <> "VHID" OrElse Trim$(strarray(27).ToUpper) <> "D_UPDATE" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม HOME"

                    Else
                        ' A header-only HOME file shows the empty-file message and sets nothing
                        ' else.
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"

                        End If
                    End If
                End If


                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "NCDSCREEN.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' NCDSCREEN expects 21 fields and uses DATE_EXAM at index 3 where most service
                ' files use DATE_SERV.
                If ListBox1.Items.Count <> 21 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม NCDSCREEN"
                    ErrNcdscreen = "yes"
                Else
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_EXAM" OrElse Trim$(strarray(4).ToUpper) <> "SERVPLACE" _
                    OrElse Trim$(strarray(5).ToUpper) <> "SMOKE" OrElse Trim$(strarray(6).ToUpper) <> "ALCOHOL" OrElse Trim$(strarray(7).ToUpper) <> "DMFAMILY" OrElse Trim$(strarray(8).ToUpper) <> "HTFAMILY" OrElse Trim$(strarray(9).ToUpper) <> "WEIGHT" OrElse Trim$(strarray(10).ToUpper) <> "HEIGHT" OrElse Trim$(strarray(11).ToUpper) <> "WAIST_CM" OrElse Trim$(strarray(12).ToUpper) <> "BPH_1" _
                    OrElse Trim$(strarray(13).ToUpper) <> "BPL_1" OrElse Trim$(strarray(14).ToUpper) <> "BPH_2" OrElse Trim$(strarray(15).ToUpper) <> "BPL_2" OrElse Trim$(strarray(16).ToUpper) <> "BSLEVEL" OrElse Trim$(strarray(17).ToUpper) <> "BSTEST" OrElse Trim$(strarray(18).ToUpper) <> "SCRPLACE" OrElse Trim$(strarray(19).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(20).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม NCDSCREEN"
                        ErrNcdscreen = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbNcdscreen is set only on the full pass.
                            TbNcdscreen = fi.Name
                        End If
                    End If
                End If
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "CHRONICFU.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' CHRONICFU expects 13 fields, the same count as DEATH, with SBP, DBP, FOOT and
                ' RETINA at indices 7 to 10.
                If ListBox1.Items.Count <> 13 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม CHRONICFU"
                    ErrChronicfu = "yes"
                Else
                    ' PCUCODE,PID,SEQ,DATE_SERV,WEIGHT,HEIGHT,WAIST_CM,SBP,DBP,FOOT,RETINA,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" OrElse Trim$(strarray(4).ToUpper) <> "WEIGHT" _
                    OrElse Trim$(strarray(5).ToUpper) <> "HEIGHT" OrElse Trim$(strarray(6).ToUpper) <> "WAIST_CM" OrElse Trim$(strarray(7).ToUpper) <> "SBP" OrElse Trim$(strarray(8).ToUpper) <> "DBP" OrElse Trim$(strarray(9).ToUpper) <> "FOOT" OrElse Trim$(strarray(10).ToUpper) <> "RETINA" OrElse Trim$(strarray(11).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(12).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม CHRONICFU"
                        ErrChronicfu = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbChronicfu is set only on the full pass.
                            TbChronicfu = fi.Name
                        End If
                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            ElseIf fi.Name.ToUpper = "LABFU.TXT" Then
                ListBox1.Items.Clear()
                For i = 0 To strarray.Length - 1
                    ListBox1.Items.Add(strarray(i))
                Next
                ' LABFU expects 8 fields, with LABTEST and LABRESULT at indices 4 and 5.
                If ListBox1.Items.Count <> 8 Then
                    txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> จำนวนฟิลด์ไม่ครบตามโครงสร้างแฟ้ม LABFU"
                    ErrLabfu = "yes"
                Else
                    'PCUCODE,PID,SEQ,DATE_SERV,LABTEST,LABRESULT,D_UPDATE,CID
                    If Trim(strarray(0).ToUpper) <> "PCUCODE" OrElse Trim$(strarray(1).ToUpper) <> "PID" OrElse Trim$(strarray(2).ToUpper) <> "SEQ" OrElse Trim$(strarray(3).ToUpper) <> "DATE_SERV" OrElse Trim$(strarray(4).ToUpper) <> "LABTEST" _
                    OrElse Trim$(strarray(5).ToUpper) <> "LABRESULT" OrElse Trim$(strarray(6).ToUpper) <> "D_UPDATE" OrElse Trim$(strarray(7).ToUpper) <> "CID" Then
                        txt = "โครงสร้างแฟ้มไม่ถูกต้อง --> ชื่อฟิลด์ไม่ถูกต้อง หรือไม่มี Header มาในแฟ้ม หรือเรียงลำดับฟิลด์ ไม่ถูกต้องตามโครงสร้างแฟ้ม LABFU"
                        ErrLabfu = "yes"
                    Else
                        If strArr.Length < 2 Then
                            txt = "แฟ้มว่าง ไม่มีข้อมูล"

                        Else
                            txt = "โครงสร้างแฟ้มถูกต้อง"
                            ' TbLabfu is set only on the full pass.
                            TbLabfu = fi.Name
                        End If

                    End If
                End If

                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
            Else
                ' The branches above recognise 21 names. Any other .txt file lands here and still
                ' gets a grid row, but its header is never examined.
                txt = "ไม่ใช่ไฟล์ที่อยู่ในรายการ 21 แฟ้ม หรือชื่อไฟล์ไม่ถูกต้อง"
                DataGridView1.Rows.Add()
                DataGridView1.Rows(mcount).Cells(0).Value = (mcount + 1)
                DataGridView1.Rows(mcount).Cells(1).Value = fi.Name
                DataGridView1.Rows(mcount).Cells(2).Value = txt
                mcount = mcount + 1
                ' The name is appended with a trailing comma, so after two unknown files
                ' strNonTable ends with a comma after the second name.
                strNonTable = strNonTable & fi.Name & ","
            End If
            ' Runs for every file, so after the loop rowcount equals the number of .txt files
            ' found.
            rowcount = rowcount + 1
        Next

        ' rowcount is 0 only when the folder held no .txt file at its top level. In that case the
        ' grid is empty and the extracted folder is left in place.
        If rowcount = 0 Then
            MsgBox("ไม่พบไฟล์ข้อมูล *.txt ในโฟลเดอร์ ", MsgBoxStyle.OkOnly, "Error")
            txtFilename.Text = ""
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Returns True when entryName, after normalising, points at baseFolder itself with a trailing
    ''' separator or at anything below it. For a folder C:\app\pkg, the entry pkg/a.txt resolves to
    ''' C:\app\pkg\a.txt and passes. The entry pkg/../../x.dll resolves to C:\x.dll and fails.
    ''' </summary>
    Private Shared Function IsInsideFolder(baseFolder As String, entryName As String) As Boolean
        ' GetFullPath resolves . and .. segments, so the prefix test compares the real locations
        ' rather than the raw text.
        Dim root As String = Path.GetFullPath(baseFolder)
        ' The trailing separator keeps a sibling folder that shares the prefix from matching. With
        ' it, C:\app\pkgX\a.txt fails against C:\app\pkg\. A bare entry pkg with no slash resolves
        ' to C:\app\pkg and also fails.
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
        ' Zip names use forward slashes, so they are turned into the platform separator first.
        ' When entryName is already rooted, as the caller passes it, Path.Combine returns it
        ' unchanged and root plays no part in the combination.
        Dim target As String = Path.GetFullPath(Path.Combine(root, entryName.Replace("/"c, Path.DirectorySeparatorChar)))
        Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function


End Class
