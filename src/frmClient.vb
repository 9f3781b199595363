Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Threading
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    'Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("参数配置")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("信息显示")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("主机参数", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#0 未设置模块")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#1 未设置模块")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#2 未设置模块")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#3 未设置模块")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#4 未设置模块")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#5 未设置模块")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#6 未设置模块")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#7 未设置模块")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#8 未设置模块")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#9 未设置模块")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#10 未设置模块")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#11 未设置模块")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#12 未设置模块")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#13 未设置模块")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#14 未设置模块")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("#15 未设置模块")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("扩展参数配置", New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode5, TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18, TreeNode19})
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.文件FToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.退出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.工具TToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.通讯配置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.参数写入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.参数复位ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.帮助HToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.查看手册ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.CdlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CdlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.TreeView2 = New System.Windows.Forms.TreeView()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.文件FToolStripMenuItem, Me.工具TToolStripMenuItem, Me.帮助HToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 25)
        Me.MenuStrip1.TabIndex = 0
        '
        '文件FToolStripMenuItem
        '
        Me.文件FToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.打开ToolStripMenuItem, Me.保存ToolStripMenuItem, Me.退出ToolStripMenuItem})
        Me.文件FToolStripMenuItem.Name = "文件FToolStripMenuItem"
        Me.文件FToolStripMenuItem.Text = "文件(&F)"
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Text = "打开"
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Text = "保存"
        Me.退出ToolStripMenuItem.Name = "退出ToolStripMenuItem"
        Me.退出ToolStripMenuItem.Text = "退出"
        '
        '工具TToolStripMenuItem
        '
        Me.工具TToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.通讯配置ToolStripMenuItem, Me.参数写入ToolStripMenuItem, Me.参数复位ToolStripMenuItem})
        Me.工具TToolStripMenuItem.Name = "工具TToolStripMenuItem"
        Me.工具TToolStripMenuItem.Text = "工具(&T)"
        Me.通讯配置ToolStripMenuItem.Name = "通讯配置ToolStripMenuItem"
        Me.通讯配置ToolStripMenuItem.Text = "通讯配置"
        Me.参数写入ToolStripMenuItem.Name = "参数写入ToolStripMenuItem"
        Me.参数写入ToolStripMenuItem.Text = "参数写入"
        Me.参数复位ToolStripMenuItem.Name = "参数复位ToolStripMenuItem"
        Me.参数复位ToolStripMenuItem.Text = "参数复位"
        '
        '帮助HToolStripMenuItem
        '
        Me.帮助HToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.查看手册ToolStripMenuItem, Me.关于ToolStripMenuItem})
        Me.帮助HToolStripMenuItem.Name = "帮助HToolStripMenuItem"
        Me.帮助HToolStripMenuItem.Text = "帮助(&H)"
        Me.查看手册ToolStripMenuItem.Name = "查看手册ToolStripMenuItem"
        Me.查看手册ToolStripMenuItem.Text = "查看手册"
        Me.关于ToolStripMenuItem.Name = "关于ToolStripMenuItem"
        Me.关于ToolStripMenuItem.Text = "关于"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5, Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel7, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 539)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Text = "通讯方式："
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Text = "RS232"
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Text = "|"
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Text = "串口："
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Text = "COM1"
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Text = "波特率："
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Text = "115200"
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
        '
        'CdlgOpen, CdlgSave
        '
        Me.CdlgOpen.Title = "打开参数文件"
        Me.CdlgSave.DefaultExt = "Mexprj"
        '
        'Timer1 开机显示关于; Timer2 通讯结束关闭串口; Timer3 应答超时; Timer5 监控重发; Timer6 清除保存提示
        '
        Me.Timer1.Interval = 200
        Me.Timer2.Interval = 100
        Me.Timer3.Interval = 1000
        Me.Timer5.Interval = 500
        Me.Timer6.Interval = 2000
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 510)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Text = "`)(B|7f5-cj,]p[+@{wU7j#c^9bZKT"":"
        Me.TextBox1.Visible = False
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(12, 510)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(12, 33)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "参数配置"
        TreeNode2.Name = "信息显示"
        TreeNode3.Name = "主机参数"
        TreeNode20.Name = "扩展参数配置"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode20})
        Me.TreeView1.Size = New System.Drawing.Size(200, 500)
        Me.TreeView1.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ComboBox1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.DataGridView1)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Location = New System.Drawing.Point(220, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(552, 505)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "模块参数"
        Me.GroupBox2.Visible = False
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "模块选择"
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(110, 24)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(160, 20)
        Me.ComboBox1.TabIndex = 0
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(280, 28)
        Me.Label3.Name = "Label3"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.DataGridView1.Location = New System.Drawing.Point(16, 56)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(520, 380)
        Me.DataGridView1.TabIndex = 1
        Me.Column1.HeaderText = "参数名称"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 240
        Me.Column2.HeaderText = "设定值"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 130
        Me.Column3.HeaderText = "范围"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 130
        Me.Button3.Location = New System.Drawing.Point(16, 448)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(90, 28)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "保存参数"
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(116, 456)
        Me.Label2.Name = "Label2"
        Me.Button1.Location = New System.Drawing.Point(266, 448)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 28)
        Me.Button1.Text = "Button1"
        Me.Button2.Location = New System.Drawing.Point(358, 448)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(84, 28)
        Me.Button2.Text = "Button2"
        Me.Button4.Location = New System.Drawing.Point(450, 448)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(84, 28)
        Me.Button4.Text = "Button4"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.TreeView2)
        Me.GroupBox3.Location = New System.Drawing.Point(220, 28)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(552, 505)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "参数"
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.ComboBox2)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.ComboBox3)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 24)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(520, 100)
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "主机参数"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "CAN通讯速率"
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(130, 26)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(120, 20)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "扩展模块个数"
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Location = New System.Drawing.Point(130, 60)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(120, 20)
        Me.TreeView2.Location = New System.Drawing.Point(16, 24)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.Size = New System.Drawing.Size(520, 465)
        Me.TreeView2.Visible = False
        '
        'frmClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmClient"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TelnoTec Plc主机扩展参数配置"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Because these fields are WithEvents, assigning one in InitializeComponent attaches any
    ''' Handles-clause handlers for it. Reassigning it later moves those handlers from the old
    ''' object to the new one.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' The "&amp;" in the menu captions makes F, T and H the Alt access keys for the three
    ''' top-level menus.
    ''' </summary>
    Friend WithEvents 文件FToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 工具TToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 帮助HToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 通讯配置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 参数写入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 参数复位ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 退出ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' StatusStrip1 lists the labels in the order 1, 3, 2, 4, 5, 6, 7, so "RS232" from label 3 sits
    ''' right after label 1, before the "|" in label 2. Their texts are fixed strings and do not
    ''' follow SerialPort1's settings unless code updates them.
    ''' </summary>
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    ''' <summary>
    ''' SerialPort1 gets no settings in InitializeComponent, so it keeps the class defaults until
    ''' code sets port name and baud rate, and it must be opened before use.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents CdlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CdlgSave As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' InitializeComponent never sets Enabled on any of the five timers, so none ticks until code
    ''' starts it. Forms timers raise Tick on the UI thread, so their handlers may touch controls
    ''' directly.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents 查看手册ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    ''' <summary>
    ''' TextBox12 is hidden and placed at the same point as TextBox1, so neither shows unless code
    ''' makes it visible.
    ''' </summary>
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' GroupBox2 and GroupBox3 share location and size, so each covers the other. GroupBox2 starts
    ''' hidden and GroupBox3 shown, so switching panels means toggling Visible on both.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' TreeView1's 扩展参数配置 node has 16 children, #0 to #15, whose Index values 0 to 15 line up with
    ''' the first dimension of the 扩展参数 tables and of 通讯超时时间.
    ''' </summary>
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    ''' <summary>
    ''' Only Column2 can be edited, since Column1 and Column3 are read-only, and rows can be added
    ''' or removed only by code because user add and delete are turned off.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TreeView2 starts hidden and sits at the same point as GroupBox4 inside GroupBox3, so showing
    ''' it covers that box.
    ''' </summary>
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ComboBox1, ComboBox2 and ComboBox3 are drop-down lists with no items added here, so
    ''' SelectedIndex stays -1 until code fills and selects them, and the user can pick only listed
    ''' items.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' These counts are instance fields, not constants, and are set when the form is built, before
    ''' InitializeComponent runs.
    ''' </summary>
    Dim RY_IOSUM As Integer = 16
    Dim RY_ADDASUM As Integer = 8
    Dim RY_WT_HSUM As Integer = 4
    Dim RY_WT_CSSUM As Integer = 2
    Dim RY_TEMP_PTSUM As Integer = 2
    Dim RY_TEMP_TCSUM As Integer = 2
    Dim RY_TEMP_NTSUM As Integer = 4

    Dim 初始化完成 As Boolean = False
    Dim 参数文件路径 As String = ""
    ''' <summary>
    ''' Two separate rates are kept: 通讯波特率 starts at 9600 and 设置通讯波特率 at 115200, the rate also shown
    ''' in ToolStripStatusLabel7.
    ''' </summary>
    Public 通讯波特率 As Long = 9600
    Public 设置通讯波特率 As Long = 115200
    ''' <summary>
    ''' 串口号 is a Byte, so it holds 0 to 255 and starts at 0 until set.
    ''' </summary>
    Public 串口号 As Byte
    Dim 波特率切换中 As Boolean = False
    Dim 参数下载状态 As Boolean = False '通过下载将参数写入下位机成功后置TRUE


    ''' <summary>
    ''' Without initializers, outdata and the strings start as Nothing. In Visual Basic, comparing
    ''' Nothing with "" by = gives True, but calling a method on Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Dim outdata As Byte()
    Dim Indata As String
    Dim db As String

    Public 软件正常启动 As Boolean = False
    Private cliSocket As Socket = Nothing
    Dim IsConnected As Boolean = False
    ''' <summary>
    ''' Controls belong to the UI thread that created them, so code running on myThread must reach
    ''' them through Invoke or BeginInvoke.
    ''' </summary>
    Private myThread As System.Threading.Thread
    ''' <summary>
    ''' Byte counters hold only 0 to 255, and with Visual Basic's default overflow checking,
    ''' counting past 255 throws OverflowException instead of wrapping to 0.
    ''' </summary>
    Dim 通讯测试次数 As Byte
    Dim 通讯测试 As Boolean
    ''' <summary>
    ''' Same 0 to 255 range as the counter above.
    ''' </summary>
    Dim 通讯超时次数 As Byte
    Dim 接收类型 As String
    ''' <summary>
    ''' This is a Byte, 0 to 255, like the counters above.
    ''' </summary>
    Dim 上一次发送个数 As Byte

    Dim 正在通讯中 As Boolean = False
    Dim SUMM1 As String
    Dim SUMM2 As String
    Dim 监控接收状态 As Boolean = False
    Dim 详细故障 As String
    Dim 故障建议 As String
    Dim 监控中写入 As String
    Dim 接收允许 As Boolean = False
    Dim plain_text As String
    Dim ETYNQK As String
    Dim 不取消 As Boolean = False
    ''' <summary>
    ''' Array bounds here are upper indices, so each of these four tables holds 16 by 32 strings,
    ''' indexed 0 to 15 and 0 to 31; an index of 16 or 32 throws IndexOutOfRangeException.
    ''' </summary>
    Dim 扩展参数_输入X滤波(15, 31) As String
    Dim 扩展参数_AD滤波(15, 31) As String
    Dim 扩展参数_AD死区(15, 31) As String
    Dim 扩展参数_模块地址D(15, 31) As String
    ''' <summary>
    ''' Sixteen entries, indices 0 to 15, the same as the first dimension of the parameter tables
    ''' above.
    ''' </summary>
    Dim 通讯超时时间(15) As Byte
    Dim 模块站号 As Byte
    Dim 上次模块型号 As String
    Dim 上次设置个数 As Byte
    Dim 清除参数允许 As Boolean = False
    ''' <summary>
    ''' This is a Long, unlike the Byte counters, so it does not overflow at 255.
    ''' </summary>
    Dim 已发送数据个数 As Long '120909
    Dim 再接收一次完成 As Boolean '120918
    Dim 下载数据 As String '120918
    Dim 发送完成 As Boolean
    ''' <summary>
    ''' Same 0 to 255 range as the other Byte counters.
    ''' </summary>
    Dim 已发送次数 As Byte
    Dim 朝右L As Integer
    ''' <summary>
    ''' EditCell stays Nothing until code assigns it.
    ''' </summary>
    Public EditCell As DataGridViewTextBoxEditingControl

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field stays Nothing
    ''' until it creates them, and their event handlers are wired as each field is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' This runs only on an explicit Dispose call. When called from the finalizer, disposing is
        ' False and other managed objects may already be gone, so they must not be touched.
        ' components is Nothing when the designer added no container-owned components.
        If disposing AndAlso components IsNot Nothing Then
            ' This disposes every component created with Me.components: ImageList1, SerialPort1,
            ' the five timers and ToolTip1. Disposing SerialPort1 also closes it if it is open,
            ' and disposed timers stop.
            components.Dispose()
        End If
        ' This runs on both paths so the base form always releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
