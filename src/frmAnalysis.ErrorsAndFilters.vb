' Shows the validation errors recorded against one record of a chosen data table, and sends clicks
' on the table lists, the record grid and the option buttons to the display routines. A table name
' is read from the current row of DataGridView1 or DataGridView2 and is usually stripped of its
' last four characters before ShowDataGridTable gets it. A click in DataGridView4 reads the record
' id from a column that depends on the table and passes it to ShowDataGridError, which queries
' MySQL over conn and fills DataGridView3.
Imports MySql.Data.MySqlClient

Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ShowDataGridError overwrites these three fields on every call, so they hold only the latest
    ''' query, command and reader.
    ''' </summary>
    Dim sql As String
    Dim Command As MySqlCommand
    Dim Reader As MySqlDataReader
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Rebuilds DataGridView3 from scratch on every call, then lists the code and detail of each
    ''' error joined from error_code for the given record id. It always returns True.
    ''' </summary>
    Public Function ShowDataGridError(ByVal mtable As String, ByVal field_id As String)
        DataGridView3.Rows.Clear()
        DataGridView3.Columns.Clear()
        DataGridView3.Columns.Add(1, "Code")
        DataGridView3.Columns.Add(2, "คำอธิบาย")
        DataGridView3.Columns(0).Width = 100
        DataGridView3.Columns(1).Width = 843
        DataGridView3.ForeColor = Color.Black
        Dim i As Integer = 0
        ' Picks the error table. REFER reads error_service and keeps only codes starting with RF.
        ' "OP   " reads error_service with no code filter. Any other name maps to error_ plus its
        ' lowercase form, so "DRUG" reads error_drug.
        If mtable.ToUpper = "REFER" Then
            sql = "SELECT b.err_code,b.err_detail,b.err_solve " & _
                            "FROM error_service a inner join " & _
                                "error_code b on a.err_code = b.err_code where a.filename = @filename and a.id = @id and a.err_code like 'RF%' "
        ElseIf mtable.ToUpper = "OP   " Then
            sql = "SELECT b.err_code,b.err_detail,b.err_solve " & _
                            "FROM error_service a inner join " & _
                                "error_code b on a.err_code = b.err_code where a.filename = @filename and a.id = @id"
        Else
            sql = "SELECT b.err_code,b.err_detail,b.err_solve " & _
                            "FROM error_" & mtable.ToLower & " a inner join " & _
                                "error_code b on a.err_code = b.err_code where a.filename = @filename and a.id = @id"
        End If
        Command = New MySqlCommand(sql, conn)
        ' The filename parameter is File_check with ".zip" added, so only errors logged for that
        ' archive match.
        Command.Parameters.AddWithValue("@filename", File_check & ".zip")
        Command.Parameters.AddWithValue("@id", field_id)
        ' A CommandTimeout of 0 tells MySqlCommand to wait with no time limit.
        Command.CommandTimeout = 0
        Reader = Command.ExecuteReader()
        Do While Reader.Read
            ' Rows are added one at a time, and i tracks the index of the new row so its two cells
            ' can be filled.
            DataGridView3.Rows.Add()
            DataGridView3.Rows(i).Cells(0).Value = Reader.Item("ERR_CODE")
            DataGridView3.Rows(i).Cells(1).Value = Reader.Item("ERR_DETAIL")
            i += 1
        Loop
        ' The reader is closed before returning because MySQL Connector allows only one open
        ' reader per connection, and later commands on conn would fail otherwise.
        Reader.Close()
        Return True
    End Function

    ''' <summary>
    ''' Keeps the form inside its parent's client area. The right and bottom checks run last, so
    ''' they win when the form is larger than the parent. For example, with a parent width of 800, a
    ''' form width of 300 and Left at 600, Left becomes 500.
    ''' </summary>
    Private Sub frmAnalysis_Move(sender As Object, e As System.EventArgs) Handles Me.Move
        If Me.Left < 0 Then Me.Left = 0
        If Me.Top < 0 Then Me.Top = 0
        If Me.Left > (Parent.ClientSize.Width - Me.Width) Then Me.Left = Parent.ClientSize.Width - Me.Width
        If Me.Top > (Parent.ClientSize.Height - Me.Height) Then Me.Top = Parent.ClientSize.Height - Me.Height
    End Sub

    Private Sub rbnFalse_Click(sender As System.Object, e As System.EventArgs) Handles rbnFalse.Click
        Dim table As String
        ' TabPage.Focus moves input focus to the second tab and returns whether that worked. If it
        ' worked, the table name comes from DataGridView2; otherwise it comes from DataGridView1.
        If TabControl1.TabPages(1).Focus Then
            table = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        Else
            table = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        End If
        If table.ToUpper = "REFER" Then
            ShowDataGridTable(table)
        ElseIf table.ToUpper = "OP   " Then
            ShowDataGridTable(table)
        Else
            ' Mid drops the last four characters, so a name of length 8 keeps its first 4. A name
            ' shorter than four characters makes Mid raise an ArgumentException.
            ShowDataGridTable(Mid(table, 1, Len(table) - 4))
        End If
    End Sub

    Private Sub DataGridView4_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        Dim num_row As Integer = 0
        Dim mTable As String
        If TabControl1.TabPages(1).Focus Then
            mTable = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        Else
            mTable = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        End If
        ' num_row is the DataGridView4 column that holds the record id for this table type. For
        ' example, PERSON uses column 16 and DIAG uses column 9. A name that matches none of the
        ' cases leaves num_row at 0.
        If Mid(mTable, 1, Len(mTable) - 4).ToUpper = "PERSON" Then
            num_row = 16
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "SERVICE" Then
            num_row = 15
        ElseIf mTable.ToUpper = "REFER" Then
            num_row = 15
        ElseIf mTable.ToUpper = "OP   " Then
            num_row = 15
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "DIAG" Then
            num_row = 9
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "DRUG" Then
            num_row = 11
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "PROCED" Then
            num_row = 8
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "EPI" Then
            num_row = 8
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "FP" Then
            num_row = 8
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "ANC" Then
            num_row = 10
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "MCH" Then
            num_row = 24
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "PP" Then
            num_row = 16
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "CHRONIC" Then
            num_row = 7
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "SURVEIL" Then
            num_row = 13
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "NUTRI" Then
            num_row = 9
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "DEATH" Then
            num_row = 8
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "NCDSCREEN" Then
            num_row = 19
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "CHRONICFU" Then
            num_row = 13
        ElseIf Mid(mTable, 1, Len(mTable) - 4).ToUpper = "LABFU" Then
            num_row = 8
        End If
        ' REFER and "OP   " are passed whole because ShowDataGridError matches them by their full
        ' names. Every other name is passed without its four-character suffix.
        If mTable.ToUpper = "REFER" Then
            ShowDataGridError(mTable, DataGridView4(num_row, DataGridView4.CurrentRow.Index).Value)
        ElseIf mTable.ToUpper = "OP   " Then
            ShowDataGridError(mTable, DataGridView4(num_row, DataGridView4.CurrentRow.Index).Value)
        Else
            ShowDataGridError(Mid(mTable, 1, Len(mTable) - 4), DataGridView4(num_row, DataGridView4.CurrentRow.Index).Value)
        End If
    End Sub

    ''' <summary>
    ''' Does the same work as rbnFalse_Click. The option chosen is not read here, so any difference
    ''' in the result comes from ShowDataGridTable.
    ''' </summary>
    Private Sub rbnTrue_Click(sender As System.Object, e As System.EventArgs) Handles rbnTrue.Click
        Dim table As String
        If TabControl1.TabPages(1).Focus Then
            table = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        Else
            table = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        End If
        If table.ToUpper = "REFER" Then
            ShowDataGridTable(table)
        ElseIf table.ToUpper = "OP   " Then
            ShowDataGridTable(table)
        Else
            ShowDataGridTable(Mid(table, 1, Len(table) - 4))
        End If
    End Sub

    Private Sub rbnAll_Click(sender As System.Object, e As System.EventArgs) Handles rbnAll.Click
        Dim table As String
        If TabControl1.TabPages(1).Focus Then
            table = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        Else
            table = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        End If
        If table.ToUpper = "REFER" Then
            ShowDataGridTable(table)
        ElseIf table.ToUpper = "OP   " Then
            ShowDataGridTable(table)
        Else
            ShowDataGridTable(Mid(table, 1, Len(table) - 4))
        End If
    End Sub

    Private Sub rbnCID_Click(sender As System.Object, e As System.EventArgs) Handles rbnCID.Click
        Dim table As String
        If TabControl1.TabPages(1).Focus Then
            table = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        Else
            table = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        End If
        If table.ToUpper = "REFER" Then
            ShowDataGridTable(table)
        ElseIf table.ToUpper = "OP   " Then
            ShowDataGridTable(table)
        Else
            ShowDataGridTable(Mid(table, 1, Len(table) - 4))
        End If
    End Sub

    ''' <summary>
    ''' Sets the group box caption and the table shown from the clicked row. In this grid only "OP
    ''' " is kept whole; every other name loses its last four characters.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Dim table As String = DataGridView1(0, DataGridView1.CurrentRow.Index).Value
        If table.ToUpper = "OP   " Then
            GroupBox4.Text = "รายละเอียดผลการตรวจสอบข้อมูลแฟ้ม " & table
            ShowDataGridTable(table)
        Else
            GroupBox4.Text = "รายละเอียดผลการตรวจสอบข้อมูลแฟ้ม " & Mid(table, 1, Len(table) - 4)
            ShowDataGridTable(Mid(table, 1, Len(table) - 4))
        End If
    End Sub

    ''' <summary>
    ''' Works like DataGridView1_CellClick, except that REFER is the name kept whole here.
    ''' </summary>
    Private Sub DataGridView2_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        Dim table As String = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        If table.ToUpper = "REFER" Then
            GroupBox4.Text = "รายละเอียดผลการตรวจสอบข้อมูลแฟ้ม " & table
            ShowDataGridTable(table)
        Else
            GroupBox4.Text = "รายละเอียดผลการตรวจสอบข้อมูลแฟ้ม " & Mid(table, 1, Len(table) - 4)
            ShowDataGridTable(Mid(table, 1, Len(table) - 4))
        End If
    End Sub

End Class
