' Acts as the MDI main window: each menu handler checks the MySQL connection where it needs one,
' then opens a child form or a modal dialog. The data-import item reads hmain from the setup table
' and uses it to choose between opening frmSetup as a dialog and setting the shared ses_hmain
' before opening frmImport. The lookup-table items all use frmImportLookup and differ only in the
' table name placed in the shared TableLookup before the form is shown, so that assignment must
' come first. ConnectMysql guards most items, while the import and import-review items also
' require ConnectMysql1.
Imports MySql.Data.MySqlClient

Public Class frmMain

    ''' <summary>
    ''' Holds the hmain value read by the import handler. As a form-level field it keeps its value
    ''' between clicks, so if setup returns no rows the previous value is tested again. On the first
    ''' click it is still Nothing, which matches neither branch of the test.
    ''' </summary>
    Dim mhmain As String
    ''' <summary>
    ''' On startup the menu is hidden and frmWarning is opened as the first MDI child.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowHideMenu("hide")
        frmWarning.MdiParent = Me
        frmWarning.Show()

    End Sub

    Private Sub ออกจากโปรแกรมToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ออกจากโปรแกรมToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub นำขอมลเขาToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles นำขอมลเขาToolStripMenuItem.Click
        Dim sqlstr As String


        ' Both connection checks must pass before the setup query runs. A False from the first
        ' skips the second, and either one ends the handler with no form shown.
        If Not ConnectMysql() Then
            Exit Sub
        End If

        If Not ConnectMysql1() Then
            Exit Sub
        End If

        sqlstr = "SELECT hmain FROM setup "
        ' The query runs on conn, so it is placed after both connection checks have succeeded.
        Dim cmdcheck As New MySqlCommand(sqlstr, conn)

        Dim dr As MySqlDataReader


        dr = cmdcheck.ExecuteReader
        ' Every row read overwrites mhmain, so with several setup rows only the last row decides
        ' which branch runs.
        Do While dr.Read


            mhmain = dr.Item("hmain")

        Loop

        ' The reader is closed before any form opens, which frees conn for other commands, since a
        ' MySqlConnection allows only one open reader at a time.
        dr.Close()

        ' Only the exact string 999999999 opens frmSetup modally. Otherwise a value is accepted
        ' only if it is exactly five characters after trimming. For example, " 12345 " becomes
        ' "12345" and is stored in ses_hmain, while "1234" or any other length opens nothing.
        If mhmain = "999999999" Then
            frmSetup.ShowDialog()
        ElseIf Len(Trim(mhmain)) = 5 Then
            ses_hmain = Trim(mhmain)
            ShowHideMenu("hide")
            ' frmImport is opened only after ses_hmain has been set, so the form can use the
            ' trimmed code.
            frmImport.MdiParent = Me
            frmImport.Show()

        End If

    End Sub

    Private Sub ตรวจสอบขอมลOPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ตรวจสอบขอมลOPToolStripMenuItem.Click

        ' Unlike the other handlers, ShowHideMenu runs here before the connection checks, so it
        ' runs even when a check fails and frmShowImport is never shown.
        ShowHideMenu("hide")
        If Not ConnectMysql() Then
            Exit Sub
        End If

        If Not ConnectMysql1() Then
            Exit Sub
        End If

        frmShowImport.MdiParent = Me
        frmShowImport.Show()


    End Sub

    Private Sub หนวยบรการToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles หนวยบรการToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        ' TableLookup is set before frmImportLookup is shown, and every lookup item below follows
        ' the same order with its own table name. Reversing the order would show the form while
        ' TableLookup still holds the previous value.
        TableLookup = "hospital"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub เกยวกบโปรแกรมToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles เกยวกบโปรแกรมToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        ShowHideMenu("hide")
        frmAbout.MdiParent = Me
        frmAbout.Show()
    End Sub

    Private Sub หนวยบรการToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles หนวยบรการToolStripMenuItem1.Click

        ' Here frmSetup opens as a non-modal MDI child, while the import handler opens it with
        ' ShowDialog when hmain is 999999999.
        If Not ConnectMysql() Then
            Exit Sub
        End If

        ShowHideMenu("hide")
        frmSetup.MdiParent = Me
        frmSetup.Show()

    End Sub

    Private Sub ยาToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ยาToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If


        ' The same pattern as the hospital item, with drug as the table name.
        TableLookup = "drug"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub ErrorCodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ErrorCodeToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "errorcode"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub ClinicToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClinicToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "clinic"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub ICD10ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ICD10ToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "icd10"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub ICD9ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ICD9ToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "icd9"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub วคซนToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles วคซนToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "vaccine"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub แผนกทรบบรการToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles แผนกทรบบรการToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "educate"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub สญชาตToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles สญชาตToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "nation"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub ศาสนาToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ศาสนาToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "religion"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub อาชพToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles อาชพToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "occupation"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub โรคเรอรงToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles โรคเรอรงToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "chronic"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub โรคเฝาระวงทางระบาดวทยาToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "surveil"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub หตถการทางทนตกรรมToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles หตถการทางทนตกรรมToolStripMenuItem.Click
        If Not ConnectMysql() Then
            Exit Sub
        End If

        TableLookup = "dental"
        ShowHideMenu("hide")
        frmImportLookup.MdiParent = Me
        frmImportLookup.Show()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click

        ' A Yes/No prompt asks the user to confirm that an Internet connection is available.
        ' frmBrowser is opened only on Yes, and No leaves the menu and forms unchanged.
        If MsgBox("สำหรับเมนูนี้ ก่อนใช้จะต้องทำการเชื่อมต่อเครือข่าย Internet ด้วยทุกครั้ง" & vbCrLf & _
                  vbCrLf & _
                  "         คุณได้ทำการเชื่อมต่อเครือข่าย Internet แล้วใช่หรือไม่ ", MsgBoxStyle.YesNo, "เตือน") = vbYes Then

            ShowHideMenu("hide")
            frmBrowser.MdiParent = Me
            frmBrowser.Show()
        End If


    End Sub

    Private Sub ตารางทเกยวของToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ตารางทเกยวของToolStripMenuItem.Click

    End Sub

    Private Sub MySQLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MySQLToolStripMenuItem.Click

        ' No database check is made here, so frmMySQLSetup opens even when ConnectMysql would
        ' fail.
        ShowHideMenu("hide")
        frmMySQLSetup.MdiParent = Me
        frmMySQLSetup.Show()

    End Sub

    Private Sub นำเขาฐานขอมลToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles นำเขาฐานขอมลToolStripMenuItem.Click
        ' frmImportDB opens modally with no connection check in this handler.
        frmImportDB.ShowDialog()
    End Sub

    Private Sub จดการขอมลนำเขาToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles จดการขอมลนำเขาToolStripMenuItem.Click
        ' Only ConnectMysql is required here, not ConnectMysql1. frmListImport then opens modally,
        ' blocking the main window until it closes.
        If Not ConnectMysql() Then
            Exit Sub
        End If

        frmListImport.ShowDialog()
    End Sub
End Class
