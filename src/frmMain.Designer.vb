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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.OneSecondTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.title = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.linksize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sd_all = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sd_8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sd_4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.upkbps = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.downkbps = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.username = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.password = New System.Windows.Forms.TextBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Redundancy = New System.Windows.Forms.CheckBox()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.ms50Timer = New System.Windows.Forms.Timer(Me.components)
        Me.btnForceStop = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblUpkbps = New System.Windows.Forms.Label()
        Me.lblCandidatesCount = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblMaxUp = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblValidTill = New System.Windows.Forms.Label()
        Me.chkboxRememberMe = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OneSecondTimer
        '
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.title, Me.linksize, Me.sd_all, Me.sd_8, Me.sd_4, Me.upkbps, Me.downkbps})
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(291, 194)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(711, 409)
        Me.DataGridView1.TabIndex = 0
        '
        'title
        '
        Me.title.HeaderText = "Name"
        Me.title.Name = "title"
        Me.title.ReadOnly = True
        Me.title.ToolTipText = "Interface name"
        '
        'linksize
        '
        Me.linksize.HeaderText = "Size"
        Me.linksize.Name = "linksize"
        Me.linksize.ReadOnly = True
        Me.linksize.ToolTipText = "Number of slots allocated to this link"
        '
        'sd_all
        '
        Me.sd_all.HeaderText = "Q1"
        Me.sd_all.Name = "sd_all"
        Me.sd_all.ReadOnly = True
        Me.sd_all.ToolTipText = "mean rtt - 4 seconds"
        '
        'sd_8
        '
        Me.sd_8.HeaderText = "Q2"
        Me.sd_8.Name = "sd_8"
        Me.sd_8.ReadOnly = True
        Me.sd_8.ToolTipText = "Standard deviation from mean of rtt - 4 seconds"
        '
        'sd_4
        '
        Me.sd_4.HeaderText = "Q3"
        Me.sd_4.Name = "sd_4"
        Me.sd_4.ReadOnly = True
        Me.sd_4.ToolTipText = "Standard deviation from mean of rtt - 8 seconds"
        '
        'upkbps
        '
        Me.upkbps.HeaderText = "Up kbps"
        Me.upkbps.Name = "upkbps"
        Me.upkbps.ReadOnly = True
        Me.upkbps.ToolTipText = "Upload bandwidth in kbps"
        '
        'downkbps
        '
        Me.downkbps.HeaderText = "Down"
        Me.downkbps.Name = "downkbps"
        Me.downkbps.ReadOnly = True
        Me.downkbps.ToolTipText = "Download bandwidth in kbps"
        '
        'username
        '
        Me.username.Location = New System.Drawing.Point(40, 53)
        Me.username.Name = "username"
        Me.username.Size = New System.Drawing.Size(150, 24)
        Me.username.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(40, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "User Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(40, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Password"
        '
        'password
        '
        Me.password.Location = New System.Drawing.Point(40, 106)
        Me.password.Name = "password"
        Me.password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.password.Size = New System.Drawing.Size(150, 24)
        Me.password.TabIndex = 5
        '
        'btnStart
        '
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Tai Le", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Location = New System.Drawing.Point(155, 203)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(80, 35)
        Me.btnStart.TabIndex = 9
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 631)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1039, 26)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "This is status strip"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Segoe UI Symbol", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(175, 21)
        Me.ToolStripStatusLabel1.Text = "BridaDex - Windows"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(29, 280)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(206, 227)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 11
        Me.PictureBox2.TabStop = False
        '
        'Redundancy
        '
        Me.Redundancy.AutoSize = True
        Me.Redundancy.Location = New System.Drawing.Point(40, 142)
        Me.Redundancy.Name = "Redundancy"
        Me.Redundancy.Size = New System.Drawing.Size(98, 20)
        Me.Redundancy.TabIndex = 18
        Me.Redundancy.Text = "Redundancy"
        Me.Redundancy.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Font = New System.Drawing.Font("Microsoft Tai Le", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStop.Location = New System.Drawing.Point(29, 203)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(80, 35)
        Me.btnStop.TabIndex = 19
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'ms50Timer
        '
        Me.ms50Timer.Enabled = True
        Me.ms50Timer.Interval = 50
        '
        'btnForceStop
        '
        Me.btnForceStop.Font = New System.Drawing.Font("Microsoft Tai Le", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnForceStop.Location = New System.Drawing.Point(29, 244)
        Me.btnForceStop.Name = "btnForceStop"
        Me.btnForceStop.Size = New System.Drawing.Size(75, 23)
        Me.btnForceStop.TabIndex = 20
        Me.btnForceStop.Text = "Force Stop"
        Me.btnForceStop.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Font = New System.Drawing.Font("Microsoft Tai Le", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRestore.Location = New System.Drawing.Point(155, 244)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(75, 23)
        Me.btnRestore.TabIndex = 21
        Me.btnRestore.Text = "Restore"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.SystemColors.Control
        Me.Chart1.BorderlineWidth = 0
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(291, 34)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
        Series1.IsValueShownAsLabel = True
        Series1.LabelBorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.NotSet
        Series1.Legend = "Legend1"
        Series1.Name = "Up"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(523, 137)
        Me.Chart1.TabIndex = 24
        Me.Chart1.Text = "Chart1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblUpkbps)
        Me.GroupBox1.Location = New System.Drawing.Point(851, 122)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 49)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Up"
        '
        'lblUpkbps
        '
        Me.lblUpkbps.AutoSize = True
        Me.lblUpkbps.Font = New System.Drawing.Font("Microsoft Tai Le", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpkbps.Location = New System.Drawing.Point(24, 12)
        Me.lblUpkbps.Name = "lblUpkbps"
        Me.lblUpkbps.Size = New System.Drawing.Size(27, 34)
        Me.lblUpkbps.TabIndex = 26
        Me.lblUpkbps.Text = ".."
        Me.lblUpkbps.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCandidatesCount
        '
        Me.lblCandidatesCount.AutoSize = True
        Me.lblCandidatesCount.Font = New System.Drawing.Font("Microsoft Tai Le", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCandidatesCount.Location = New System.Drawing.Point(24, 12)
        Me.lblCandidatesCount.Name = "lblCandidatesCount"
        Me.lblCandidatesCount.Size = New System.Drawing.Size(27, 34)
        Me.lblCandidatesCount.TabIndex = 26
        Me.lblCandidatesCount.Text = ".."
        Me.lblCandidatesCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblCandidatesCount)
        Me.GroupBox3.Location = New System.Drawing.Point(851, 34)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(120, 49)
        Me.GroupBox3.TabIndex = 31
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Links"
        '
        'Label5
        '
        Me.Label5.AccessibleRole = System.Windows.Forms.AccessibleRole.ScrollBar
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(703, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 16)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Max"
        '
        'lblMaxUp
        '
        Me.lblMaxUp.AccessibleRole = System.Windows.Forms.AccessibleRole.ScrollBar
        Me.lblMaxUp.AutoSize = True
        Me.lblMaxUp.Location = New System.Drawing.Point(755, 20)
        Me.lblMaxUp.Name = "lblMaxUp"
        Me.lblMaxUp.Size = New System.Drawing.Size(14, 16)
        Me.lblMaxUp.TabIndex = 33
        Me.lblMaxUp.Text = ".."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Tai Le", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(28, 510)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(202, 19)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "4K Live Video from anywhere"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(317, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 16)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Uplink bandwidth graph "
        '
        'lblValidTill
        '
        Me.lblValidTill.AutoSize = True
        Me.lblValidTill.Location = New System.Drawing.Point(288, 607)
        Me.lblValidTill.Name = "lblValidTill"
        Me.lblValidTill.Size = New System.Drawing.Size(14, 16)
        Me.lblValidTill.TabIndex = 36
        Me.lblValidTill.Text = ".."
        Me.lblValidTill.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'chkboxRememberMe
        '
        Me.chkboxRememberMe.AutoSize = True
        Me.chkboxRememberMe.Location = New System.Drawing.Point(40, 168)
        Me.chkboxRememberMe.Name = "chkboxRememberMe"
        Me.chkboxRememberMe.Size = New System.Drawing.Size(113, 20)
        Me.chkboxRememberMe.TabIndex = 38
        Me.chkboxRememberMe.Text = "Remember me"
        Me.chkboxRememberMe.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(29, 532)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(206, 52)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(40, 608)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(178, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Call 5550100100/5550100200"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(47, 587)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 16)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "support@uplink-service.example "
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1039, 657)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.chkboxRememberMe)
        Me.Controls.Add(Me.lblValidTill)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblMaxUp)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnForceStop)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.Redundancy)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.password)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.username)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Microsoft Tai Le", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1055, 696)
        Me.MinimumSize = New System.Drawing.Size(1055, 696)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BridaDex - Windows V1.0"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OneSecondTimer As Timer
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents username As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents password As TextBox
    Friend WithEvents btnStart As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Redundancy As CheckBox
    Friend WithEvents btnStop As Button
    Friend WithEvents ms50Timer As Timer
    Friend WithEvents btnForceStop As Button
    Friend WithEvents btnRestore As Button
    Friend WithEvents Chart1 As DataVisualization.Charting.Chart
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblUpkbps As Label
    Friend WithEvents lblCandidatesCount As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lblMaxUp As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents lblValidTill As Label
    Friend WithEvents chkboxRememberMe As CheckBox
    Friend WithEvents title As DataGridViewTextBoxColumn
    Friend WithEvents linksize As DataGridViewTextBoxColumn
    Friend WithEvents sd_all As DataGridViewTextBoxColumn
    Friend WithEvents sd_8 As DataGridViewTextBoxColumn
    Friend WithEvents sd_4 As DataGridViewTextBoxColumn
    Friend WithEvents upkbps As DataGridViewTextBoxColumn
    Friend WithEvents downkbps As DataGridViewTextBoxColumn
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
End Class
