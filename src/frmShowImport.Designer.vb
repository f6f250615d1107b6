<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowImport
    Inherits System.Windows.Forms.Form

    'Form ไม่ได้รายละเอียด: Dispose ถูกแทนที่เพื่อทำความสะอาดรายการคอมโพเนนต์
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'จำเป็นต้องใช้โดยตัวออกแบบฟอร์ม Windows Form
    Private components As System.ComponentModel.IContainer

    'หมายเหตุ: ไม่จำเป็นต้องใช้ขั้นตอนต่อไปนี้
    'สามารถแก้ไขได้โดยใช้ตัวออกแบบฟอร์ม Windows Form  
    'ห้ามแก้ไขโดยใช้ตัวแก้ไขโค้ด
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.btnDel = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(12, 12)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(539, 425)
        Me.DataGridView1.TabIndex = 0
        '
        'btnCheck
        '
        Me.btnCheck.ForeColor = System.Drawing.Color.Black
        Me.btnCheck.Location = New System.Drawing.Point(425, 443)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(116, 30)
        Me.btnCheck.TabIndex = 1
        Me.btnCheck.Text = "ตรวจสอบข้อมูล"
        Me.btnCheck.UseVisualStyleBackColor = True
        '
        'btnDel
        '
        Me.btnDel.ForeColor = System.Drawing.Color.Black
        Me.btnDel.Location = New System.Drawing.Point(302, 443)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(117, 30)
        Me.btnDel.TabIndex = 2
        Me.btnDel.Text = "ลบรายการที่เลือก"
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'frmShowImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 478)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnCheck)
        Me.Controls.Add(Me.DataGridView1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShowImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "รายการไฟล์นำเข้า"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
End Class
