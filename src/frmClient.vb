Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Threading
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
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
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents CdlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CdlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents 查看手册ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn

    Dim RY_IOSUM As Integer = 16
    Dim RY_ADDASUM As Integer = 8
    Dim RY_WT_HSUM As Integer = 4
    Dim RY_WT_CSSUM As Integer = 2
    Dim RY_TEMP_PTSUM As Integer = 2
    Dim RY_TEMP_TCSUM As Integer = 2
    Dim RY_TEMP_NTSUM As Integer = 4

    Dim 初始化完成 As Boolean = False
    Dim 参数文件路径 As String = ""
    Public 通讯波特率 As Long = 9600
    Public 设置通讯波特率 As Long = 115200
    Public 串口号 As Byte
    Dim 波特率切换中 As Boolean = False
    Dim 参数下载状态 As Boolean = False '通过下载将参数写入下位机成功后置TRUE


    Dim outdata As Byte()
    Dim Indata As String
    Dim db As String

    Public 软件正常启动 As Boolean = False
    Private cliSocket As Socket = Nothing
    Dim IsConnected As Boolean = False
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
    Dim 已发送数据个数 As Long '120909
    Dim 再接收一次完成 As Boolean '120918
    Dim 下载数据 As String '120918
    Dim 发送完成 As Boolean
    ''' <summary>
    ''' Same 0 to 255 range as the other Byte counters.
    ''' </summary>
    Dim 已发送次数 As Byte
    Dim 朝右L As Integer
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
            components.Dispose()
        End If
        ' This runs on both paths so the base form always releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
