' Owner-draws the tab headers so the selected tab stands out, and builds a one-page printed
' summary of two result grids. DrawItem passes each header to TabHeader, which fills a coloured
' box and centres the tab text. Clicking the report button opens a print preview, which raises
' PrintPage. PrintPage looks up a create date in the file_import table through the shared conn,
' Command and Reader, then draws the header text and the rows of DataGridView1 and DataGridView2.
' Both grid sections and the footer are positioned by one running vertical offset.
Imports MySql.Data.MySqlClient

Partial Public Class frmAnalysis
    Inherits System.Windows.Forms.Form

#Region "Tab Header"
    ''' <summary>
    ''' Paints one tab header with a fill colour that depends on whether that tab is selected, then
    ''' centres the tab's caption in black. The control needs owner-draw mode for DrawItem to reach
    ''' this method.
    ''' </summary>
    Public Sub TabHeader(ByVal sender As Object, ByVal e As DrawItemEventArgs, ByVal TabControl1 As TabControl)
        Dim g As Graphics = e.Graphics
        Dim Tab As TabPage = TabControl1.TabPages(e.Index)
        Dim br As Brush
        Dim sf As New StringFormat
        ' The text box starts 2 pixels lower than the tab bounds, and the fill box is shifted 4
        ' pixels right and made 1 pixel narrower. For bounds (10,0,80,20), the fill is
        ' (14,0,79,20) and the text box is (10,2,80,18).
        Dim r As RectangleF = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)
        Dim rt As Rectangle = e.Bounds
        sf.Alignment = StringAlignment.Center
        rt.Location = New Point(rt.X + 4, rt.Y)
        rt.Size = New Size(rt.Width - 1, rt.Height)
        Dim s As String = Tab.Text
        ' Only the selected tab gets the LawnGreen fill. Every other tab gets Honeydew.
        If TabControl1.SelectedIndex = e.Index Then
            br = Brushes.LawnGreen
            g.FillRectangle(br, rt)
            br = Brushes.Black
            g.DrawString(s, TabControl1.Font, br, r, sf)
        Else
            br = Brushes.Honeydew
            g.FillRectangle(br, rt)
            br = Brushes.Black
            g.DrawString(s, TabControl1.Font, br, r, sf)
        End If
    End Sub

    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        TabHeader(sender, e, TabControl1)
    End Sub
#End Region

    ''' <summary>
    ''' Draws a fixed layout in absolute page coordinates. The title and file line come first, then
    ''' the first grid's table, a second heading, the second grid's table, and the print time at the
    ''' bottom.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim fnt As New Font("CordiaUPC", 18, FontStyle.Bold)
        Dim fnt2 As New Font("CordiaUPC", 16, FontStyle.Bold)
        Dim sb As New SolidBrush(Color.Black)
        Dim sb2 As New SolidBrush(Color.Blue)
        Dim i As Integer
        Dim str As String
        Dim rowcount As Integer
        Dim c As String
        Dim sql As String = "select * from file_import where file_name like @fname"
        Command = New MySqlCommand(sql, conn)
        ' The trailing % makes the LIKE match any file_name that starts with FnamePrint.
        Command.Parameters.AddWithValue("@fname", FnamePrint & "%")
        Reader = Command.ExecuteReader
        ' Each row read overwrites c, so the date printed is the one from the last matching row.
        While Reader.Read
            c = Reader.Item("date_create")
        End While
        Reader.Close()

        str = "รายงานสรุปผลการตรวจสอบข้อมูล"
        e.Graphics.DrawString(str, fnt, sb, 300, 50)
        str = "ชื่อไฟล์ : " & FnamePrint & ".ZIP            วันที่ตรวจสอบ : " & c
        e.Graphics.DrawString(str, fnt, sb, 50, 100)
        Dim fnt3 As New Font("CordiaUPC", 14, FontStyle.Regular)
        str = "ผลการตรวจสอบข้อมูล (REP)"
        e.Graphics.DrawString(str, fnt2, sb, 50, 130)
        str = "_____________________________________________________________________________________"
        e.Graphics.DrawString(str, fnt2, sb, 50, 140)
        str = "    ชื่อแฟ้ม                    จำนวน                   ผ่าน                  ไม่ผ่าน               ผ่านร้อยละ   "
        e.Graphics.DrawString(str, fnt2, sb, 50, 165)
        str = "_____________________________________________________________________________________"
        e.Graphics.DrawString(str, fnt2, sb, 50, 170)
        i = 0
        ' Zero-based index of the last row. The loop below draws columns 0 to 4 of every row at
        ' fixed x positions that line up under the five header columns.
        rowcount = DataGridView1.RowCount - 1
        For j As Integer = 0 To rowcount
            str = "  " & DataGridView1.Item(0, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 50, 195 + i)
            str = DataGridView1.Item(1, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 240, 195 + i)
            str = DataGridView1.Item(2, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 365, 195 + i)
            str = DataGridView1.Item(3, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 510, 195 + i)
            str = DataGridView1.Item(4, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 648, 195 + i)

            ' Each row moves everything below it down 30 units. With two rows in the first grid, i
            ' is 60, so the second heading is drawn at y = 290 and the second grid's rows start at
            ' y = 355.
            i = i + 30
        Next

        str = "_____________________________________________________________________________________"
        e.Graphics.DrawString(str, fnt2, sb, 50, 175 + i)
        str = "ผลการตรวจสอบข้อมูล Add On (REP Add On)"
        e.Graphics.DrawString(str, fnt2, sb, 50, 230 + i)
        str = "_____________________________________________________________________________________"
        e.Graphics.DrawString(str, fnt2, sb, 50, 240 + i)
        str = "    ชื่อแฟ้ม                    จำนวน                   ผ่าน                  ไม่ผ่าน               ผ่านร้อยละ   "
        e.Graphics.DrawString(str, fnt2, sb, 50, 265 + i)
        str = "_____________________________________________________________________________________"
        e.Graphics.DrawString(str, fnt2, sb, 50, 275 + i)
        ' i is not reset here. The second grid's rows therefore continue below the first grid's,
        ' and the footer ends up below both.
        rowcount = DataGridView2.RowCount - 1
        For j As Integer = 0 To rowcount
            str = "  " & DataGridView2.Item(0, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 50, 295 + i)
            str = DataGridView2.Item(1, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 240, 295 + i)
            str = DataGridView2.Item(2, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 365, 295 + i)
            str = DataGridView2.Item(3, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 510, 295 + i)
            str = DataGridView2.Item(4, j).Value
            e.Graphics.DrawString(str, fnt3, sb, 648, 295 + i)
            i = i + 30
        Next
        str = "_____________________________________________________________________________________"
        e.Graphics.DrawString(str, fnt2, sb, 50, 275 + i)

        ' Stamps the print time as day/month/year with a 24-hour clock.
        str = "วันที่พิมพ์ : " & Format(Now(), "d/M/yyyy HH:mm:ss")
        e.Graphics.DrawString(str, fnt2, sb, 500, 315 + i)
        fnt.Dispose() : fnt2.Dispose() : fnt3.Dispose() : sb.Dispose() : sb2.Dispose()
    End Sub

    ''' <summary>
    ''' Sets a fixed preview window size. PrintDocument1 is attached before ShowDialog so that the
    ''' preview raises PrintPage.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReport.Click
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.Width = 850
        PrintPreviewDialog1.Height = 600
        PrintPreviewDialog1.ShowDialog()
    End Sub

End Class
