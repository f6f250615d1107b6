<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.นำขอมลเขาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ตรวจสอบขอมลOPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ตารางทเกยวของToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.หนวยบรการToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ยาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClinicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ICD10ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ICD9ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.วคซนToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.แผนกทรบบรการToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.สญชาตToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ศาสนาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.อาชพToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.โรคเรอรงToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.หตถการทางทนตกรรมToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ตงคาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.หนวยบรการToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MySQLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.นำเขาฐานขอมลToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.จดการขอมลนำเขาToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.เกยวกบโปรแกรมToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ออกจากโปรแกรมToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'นำขอมลเขาToolStripMenuItem
        '
        Me.นำขอมลเขาToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.นำขอมลเขาToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.นำขอมลเขาToolStripMenuItem.Image = CType(resources.GetObject("นำขอมลเขาToolStripMenuItem.Image"), System.Drawing.Image)
        Me.นำขอมลเขาToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.นำขอมลเขาToolStripMenuItem.Name = "นำขอมลเขาToolStripMenuItem"
        Me.นำขอมลเขาToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.นำขอมลเขาToolStripMenuItem.Size = New System.Drawing.Size(95, 54)
        Me.นำขอมลเขาToolStripMenuItem.Text = "นำเข้า"
        '
        'ตรวจสอบขอมลOPToolStripMenuItem
        '
        Me.ตรวจสอบขอมลOPToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ตรวจสอบขอมลOPToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.ตรวจสอบขอมลOPToolStripMenuItem.Image = CType(resources.GetObject("ตรวจสอบขอมลOPToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ตรวจสอบขอมลOPToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ตรวจสอบขอมลOPToolStripMenuItem.Name = "ตรวจสอบขอมลOPToolStripMenuItem"
        Me.ตรวจสอบขอมลOPToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.ตรวจสอบขอมลOPToolStripMenuItem.Size = New System.Drawing.Size(152, 54)
        Me.ตรวจสอบขอมลOPToolStripMenuItem.Text = "ผลการตรวจสอบ"
        '
        'ตารางทเกยวของToolStripMenuItem
        '
        Me.ตารางทเกยวของToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.หนวยบรการToolStripMenuItem, Me.ยาToolStripMenuItem, Me.ErrorCodeToolStripMenuItem, Me.ClinicToolStripMenuItem, Me.ICD10ToolStripMenuItem, Me.ICD9ToolStripMenuItem, Me.วคซนToolStripMenuItem, Me.แผนกทรบบรการToolStripMenuItem, Me.สญชาตToolStripMenuItem, Me.ศาสนาToolStripMenuItem, Me.อาชพToolStripMenuItem, Me.โรคเรอรงToolStripMenuItem, Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem, Me.หตถการทางทนตกรรมToolStripMenuItem})
        Me.ตารางทเกยวของToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ตารางทเกยวของToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.ตารางทเกยวของToolStripMenuItem.Image = CType(resources.GetObject("ตารางทเกยวของToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ตารางทเกยวของToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ตารางทเกยวของToolStripMenuItem.Name = "ตารางทเกยวของToolStripMenuItem"
        Me.ตารางทเกยวของToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.ตารางทเกยวของToolStripMenuItem.Size = New System.Drawing.Size(153, 54)
        Me.ตารางทเกยวของToolStripMenuItem.Text = "ตารางที่เกี่ยวข้อง"
        '
        'หนวยบรการToolStripMenuItem
        '
        Me.หนวยบรการToolStripMenuItem.Image = CType(resources.GetObject("หนวยบรการToolStripMenuItem.Image"), System.Drawing.Image)
        Me.หนวยบรการToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.หนวยบรการToolStripMenuItem.Name = "หนวยบรการToolStripMenuItem"
        Me.หนวยบรการToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.หนวยบรการToolStripMenuItem.Text = "หน่วยบริการ"
        '
        'ยาToolStripMenuItem
        '
        Me.ยาToolStripMenuItem.Image = CType(resources.GetObject("ยาToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ยาToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ยาToolStripMenuItem.Name = "ยาToolStripMenuItem"
        Me.ยาToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.ยาToolStripMenuItem.Text = "ยา"
        '
        'ErrorCodeToolStripMenuItem
        '
        Me.ErrorCodeToolStripMenuItem.Image = CType(resources.GetObject("ErrorCodeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ErrorCodeToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ErrorCodeToolStripMenuItem.Name = "ErrorCodeToolStripMenuItem"
        Me.ErrorCodeToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.ErrorCodeToolStripMenuItem.Text = "Error Code"
        '
        'ClinicToolStripMenuItem
        '
        Me.ClinicToolStripMenuItem.Image = CType(resources.GetObject("ClinicToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClinicToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClinicToolStripMenuItem.Name = "ClinicToolStripMenuItem"
        Me.ClinicToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.ClinicToolStripMenuItem.Text = "แผนกที่รับบริการ"
        '
        'ICD10ToolStripMenuItem
        '
        Me.ICD10ToolStripMenuItem.Image = CType(resources.GetObject("ICD10ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ICD10ToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ICD10ToolStripMenuItem.Name = "ICD10ToolStripMenuItem"
        Me.ICD10ToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.ICD10ToolStripMenuItem.Text = "ICD10"
        '
        'ICD9ToolStripMenuItem
        '
        Me.ICD9ToolStripMenuItem.Image = CType(resources.GetObject("ICD9ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ICD9ToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ICD9ToolStripMenuItem.Name = "ICD9ToolStripMenuItem"
        Me.ICD9ToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.ICD9ToolStripMenuItem.Text = "ICD9"
        '
        'วคซนToolStripMenuItem
        '
        Me.วคซนToolStripMenuItem.Image = CType(resources.GetObject("วคซนToolStripMenuItem.Image"), System.Drawing.Image)
        Me.วคซนToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.วคซนToolStripMenuItem.Name = "วคซนToolStripMenuItem"
        Me.วคซนToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.วคซนToolStripMenuItem.Text = "วัคซีน"
        '
        'แผนกทรบบรการToolStripMenuItem
        '
        Me.แผนกทรบบรการToolStripMenuItem.Image = CType(resources.GetObject("แผนกทรบบรการToolStripMenuItem.Image"), System.Drawing.Image)
        Me.แผนกทรบบรการToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.แผนกทรบบรการToolStripMenuItem.Name = "แผนกทรบบรการToolStripMenuItem"
        Me.แผนกทรบบรการToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.แผนกทรบบรการToolStripMenuItem.Text = "การศึกษา"
        '
        'สญชาตToolStripMenuItem
        '
        Me.สญชาตToolStripMenuItem.Image = CType(resources.GetObject("สญชาตToolStripMenuItem.Image"), System.Drawing.Image)
        Me.สญชาตToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.สญชาตToolStripMenuItem.Name = "สญชาตToolStripMenuItem"
        Me.สญชาตToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.สญชาตToolStripMenuItem.Text = "สัญชาติ"
        '
        'ศาสนาToolStripMenuItem
        '
        Me.ศาสนาToolStripMenuItem.Image = CType(resources.GetObject("ศาสนาToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ศาสนาToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ศาสนาToolStripMenuItem.Name = "ศาสนาToolStripMenuItem"
        Me.ศาสนาToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.ศาสนาToolStripMenuItem.Text = "ศาสนา"
        '
        'อาชพToolStripMenuItem
        '
        Me.อาชพToolStripMenuItem.Image = CType(resources.GetObject("อาชพToolStripMenuItem.Image"), System.Drawing.Image)
        Me.อาชพToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.อาชพToolStripMenuItem.Name = "อาชพToolStripMenuItem"
        Me.อาชพToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.อาชพToolStripMenuItem.Text = "อาชีพ"
        '
        'โรคเรอรงToolStripMenuItem
        '
        Me.โรคเรอรงToolStripMenuItem.Image = CType(resources.GetObject("โรคเรอรงToolStripMenuItem.Image"), System.Drawing.Image)
        Me.โรคเรอรงToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.โรคเรอรงToolStripMenuItem.Name = "โรคเรอรงToolStripMenuItem"
        Me.โรคเรอรงToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.โรคเรอรงToolStripMenuItem.Text = "โรคเรื้อรัง"
        '
        'โรคเฝาระวงทางระบาดวทยาToolStripMenuItem
        '
        Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.Image = CType(resources.GetObject("โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.Image"), System.Drawing.Image)
        Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.Name = "โรคเฝาระวงทางระบาดวทยาToolStripMenuItem"
        Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.โรคเฝาระวงทางระบาดวทยาToolStripMenuItem.Text = "โรคเฝ้าระวังทางระบาดวิทยา"
        '
        'หตถการทางทนตกรรมToolStripMenuItem
        '
        Me.หตถการทางทนตกรรมToolStripMenuItem.Image = CType(resources.GetObject("หตถการทางทนตกรรมToolStripMenuItem.Image"), System.Drawing.Image)
        Me.หตถการทางทนตกรรมToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.หตถการทางทนตกรรมToolStripMenuItem.Name = "หตถการทางทนตกรรมToolStripMenuItem"
        Me.หตถการทางทนตกรรมToolStripMenuItem.Size = New System.Drawing.Size(246, 38)
        Me.หตถการทางทนตกรรมToolStripMenuItem.Text = "หัตถการทางทันตกรรม"
        '
        'ตงคาToolStripMenuItem
        '
        Me.ตงคาToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.หนวยบรการToolStripMenuItem1, Me.MySQLToolStripMenuItem, Me.นำเขาฐานขอมลToolStripMenuItem, Me.จดการขอมลนำเขาToolStripMenuItem})
        Me.ตงคาToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ตงคาToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.ตงคาToolStripMenuItem.Image = CType(resources.GetObject("ตงคาToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ตงคาToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ตงคาToolStripMenuItem.Name = "ตงคาToolStripMenuItem"
        Me.ตงคาToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.ตงคาToolStripMenuItem.Size = New System.Drawing.Size(90, 54)
        Me.ตงคาToolStripMenuItem.Text = "ตั้งค่า"
        '
        'หนวยบรการToolStripMenuItem1
        '
        Me.หนวยบรการToolStripMenuItem1.Image = CType(resources.GetObject("หนวยบรการToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.หนวยบรการToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.หนวยบรการToolStripMenuItem1.Name = "หนวยบรการToolStripMenuItem1"
        Me.หนวยบรการToolStripMenuItem1.Size = New System.Drawing.Size(193, 38)
        Me.หนวยบรการToolStripMenuItem1.Text = "หน่วยบริการ"
        '
        'MySQLToolStripMenuItem
        '
        Me.MySQLToolStripMenuItem.Image = CType(resources.GetObject("MySQLToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MySQLToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MySQLToolStripMenuItem.Name = "MySQLToolStripMenuItem"
        Me.MySQLToolStripMenuItem.Size = New System.Drawing.Size(193, 38)
        Me.MySQLToolStripMenuItem.Text = "MySQL"
        '
        'นำเขาฐานขอมลToolStripMenuItem
        '
        Me.นำเขาฐานขอมลToolStripMenuItem.Enabled = False
        Me.นำเขาฐานขอมลToolStripMenuItem.Image = CType(resources.GetObject("นำเขาฐานขอมลToolStripMenuItem.Image"), System.Drawing.Image)
        Me.นำเขาฐานขอมลToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.นำเขาฐานขอมลToolStripMenuItem.Name = "นำเขาฐานขอมลToolStripMenuItem"
        Me.นำเขาฐานขอมลToolStripMenuItem.Size = New System.Drawing.Size(193, 38)
        Me.นำเขาฐานขอมลToolStripMenuItem.Text = "นำเข้าฐานข้อมูล"
        '
        'จดการขอมลนำเขาToolStripMenuItem
        '
        Me.จดการขอมลนำเขาToolStripMenuItem.Image = CType(resources.GetObject("จดการขอมลนำเขาToolStripMenuItem.Image"), System.Drawing.Image)
        Me.จดการขอมลนำเขาToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.จดการขอมลนำเขาToolStripMenuItem.Name = "จดการขอมลนำเขาToolStripMenuItem"
        Me.จดการขอมลนำเขาToolStripMenuItem.Size = New System.Drawing.Size(193, 38)
        Me.จดการขอมลนำเขาToolStripMenuItem.Text = "จัดการข้อมูลนำเข้า"
        '
        'เกยวกบโปรแกรมToolStripMenuItem
        '
        Me.เกยวกบโปรแกรมToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.เกยวกบโปรแกรมToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.เกยวกบโปรแกรมToolStripMenuItem.Image = CType(resources.GetObject("เกยวกบโปรแกรมToolStripMenuItem.Image"), System.Drawing.Image)
        Me.เกยวกบโปรแกรมToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.เกยวกบโปรแกรมToolStripMenuItem.Name = "เกยวกบโปรแกรมToolStripMenuItem"
        Me.เกยวกบโปรแกรมToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.เกยวกบโปรแกรมToolStripMenuItem.Size = New System.Drawing.Size(161, 54)
        Me.เกยวกบโปรแกรมToolStripMenuItem.Text = "เกี่ยวกับโปรแกรม"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ToolStripMenuItem1.ForeColor = System.Drawing.Color.Red
        Me.ToolStripMenuItem1.Image = CType(resources.GetObject("ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(208, 54)
        Me.ToolStripMenuItem1.Text = "Link เข้าสู่เว็บไซต์ OP/PP"
        '
        'ออกจากโปรแกรมToolStripMenuItem
        '
        Me.ออกจากโปรแกรมToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ออกจากโปรแกรมToolStripMenuItem.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ออกจากโปรแกรมToolStripMenuItem.Image = CType(resources.GetObject("ออกจากโปรแกรมToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ออกจากโปรแกรมToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ออกจากโปรแกรมToolStripMenuItem.Name = "ออกจากโปรแกรมToolStripMenuItem"
        Me.ออกจากโปรแกรมToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.ออกจากโปรแกรมToolStripMenuItem.Size = New System.Drawing.Size(141, 54)
        Me.ออกจากโปรแกรมToolStripMenuItem.Text = "ออกโปรแกรม"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.นำขอมลเขาToolStripMenuItem, Me.ตรวจสอบขอมลOPToolStripMenuItem, Me.ตารางทเกยวของToolStripMenuItem, Me.ตงคาToolStripMenuItem, Me.เกยวกบโปรแกรมToolStripMenuItem, Me.ToolStripMenuItem1, Me.ออกจากโปรแกรมToolStripMenuItem})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 58)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1008, 674)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "โปรแกรมตรวจสอบข้อมูล OP/PP เบื้องต้น  ( OP/PP LORNETRO Version 1.4 Beta ) "
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents นำขอมลเขาToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ตรวจสอบขอมลOPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ตารางทเกยวของToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents หนวยบรการToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ยาToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClinicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ICD10ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ICD9ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents วคซนToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents แผนกทรบบรการToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents สญชาตToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ศาสนาToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents อาชพToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents โรคเรอรงToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents โรคเฝาระวงทางระบาดวทยาToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents หตถการทางทนตกรรมToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ตงคาToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents หนวยบรการToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents เกยวกบโปรแกรมToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ออกจากโปรแกรมToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MySQLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents นำเขาฐานขอมลToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents จดการขอมลนำเขาToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
