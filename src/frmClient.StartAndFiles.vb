' Loads, resets and saves the form's settings, and holds string helpers for checksums. On load it
' fills the selection lists and computes two check values: one from the program's own executable
' and one from TextBox1 via Decipher. It then reads SETUP.ini and either loads the parameter file
' named there or falls back to 参数恢复默认, and configures SerialPort1. 软件参数保存 rewrites SETUP.ini
' whenever 通讯参数写入 or 保存参数 changes the port, baud rate or file path. It leaves the file ReadOnly,
' Hidden and System, so each later read or write must allow for those attributes.
Imports System.Runtime.InteropServices
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each character, XORs its code into t twice, shifted left by shift1 and by shift2. With
    ''' one character both shifts are 0, so "A" (65) gives 0 Xor 65 Xor 65 = 0. An empty string
    ''' skips the loop and returns 0.
    ''' </summary>
    Private Function NumericPassword(ByVal password As String) As Integer '将密码数值化
        Dim t, p As Integer
        Dim shift1, shift2 As Integer
        Dim i As Short
        Dim ascCode As Integer
        shift1 = 0
        shift2 = 0
        For i = 1 To Len(password)
            ascCode = Asc(Mid(password, i, 1))
            '编码过程
            t = ((t Xor (((ascCode * (2 ^ shift1))))))
            t = ((t Xor (((ascCode * (2 ^ shift2))))))
            ' The shifts cycle independently: shift1 runs 0, 7, 14, 2, 9, … below 19, and shift2
            ' runs 0, 13, 3, 16, … below 23. Equal shifts cancel each other, and distinct shifts
            ' spread the bits.
            shift1 = (shift1 + 7) Mod 19
            shift2 = (shift2 + 13) Mod 23
        Next
        Return t
    End Function

    ''' <summary>
    ''' Takes a string of hex digit pairs, one pair per byte, and returns the Modbus CRC-16 as four
    ''' hex digits, low byte first. An empty string skips the loop and returns "FFFF". A non-hex
    ''' pair makes CDbl throw.
    ''' </summary>
    Public Function CRC_MODBUS(ByVal data As String) As String '求CRC的函数
        Dim Crch As Byte
        Dim Crcl As Byte
        Dim Crc As String
        Dim Crc1 As String
        Dim POLYNOMIAL_CODEH As Byte
        Dim POLYNOMIAL_CODEL As Byte
        Dim PTR As Integer
        Dim CYCLCNT As Integer
        Dim i As Integer
        Dim Carry As Boolean
        Dim cnt_1 As Integer
        Dim temp1h, temp1l As Byte

        Crch = &HFF
        Crcl = &HFF
        POLYNOMIAL_CODEL = &H1
        POLYNOMIAL_CODEH = &HA0
        PTR = Len(data)
        ' PTR / 2 is a Double that is rounded into an Integer, so an odd length such as 5 gives
        ' CYCLCNT 2. The last pass then reads a single digit.
        CYCLCNT = PTR / 2 - 1

        i = 0
        Do While i <= CYCLCNT
            ' Crch holds the low byte of the 16-bit register (Crcl:Crch), so each data byte is
            ' XORed into it.
            Crch = Crch Xor CDbl("&H" & Mid(data, 1 + i * 2, 2))
            cnt_1 = 0
            Do
                temp1h = Crcl
                temp1l = Crch
                ' These steps shift the register right by one bit: Crcl's lowest bit carries into
                ' bit 7 of Crch. When the bit shifted out of Crch was 1, the register is XORed
                ' with A0/01, the polynomial A001.
                Crcl = Crcl \ 2
                Crch = Crch \ 2

                Carry = ((temp1h And &H1) = &H1)
                If Carry Then
                    Crch = Crch Or &H80
                End If
                Carry = ((temp1l And &H1) = &H1)
                If Carry Then
                    Crcl = Crcl Xor POLYNOMIAL_CODEH
                    Crch = Crch Xor POLYNOMIAL_CODEL
                End If
                cnt_1 = cnt_1 + 1
            Loop Until cnt_1 > 7
            i = i + 1
        Loop
        Crc1 = Hex(Crcl)
        Crc = Hex(Crch)
        If Len(Crc1) = 1 Then
            Crc1 = "0" & Crc1
        End If
        If Len(Crc1) >= 2 Then
            Crc1 = Microsoft.VisualBasic.Right(Crc1, 2)
        End If
        If Len(Crc) = 1 Then
            Crc = "0" & Crc
        End If
        If Len(Crc) >= 2 Then
            Crc = Microsoft.VisualBasic.Right(Crc, 2)
        End If

        ' The low byte comes first, which is the order Modbus sends the CRC in.
        CRC_MODBUS = Crc & Crc1
    End Function
    ''' <summary>
    ''' Reads the whole executable and passes the bytes with the length less 8 to CRC32.GetCRC32. It
    ''' turns the 8-digit hex result through Decipher into eight characters and compares their codes
    ''' with the file's last eight bytes. It returns 99142 only when all eight match, otherwise
    ''' 5690.
    ''' </summary>
    Public Function GetCRC32PASWW() As Integer  '获取CRC32校验注册码，并检查合法性
        Dim CrcF, CrcL As Integer
        Dim NetF() As Byte, NetFileSize As ULong
        Dim Tpas, Tkey As String
        Dim jTmp As Byte
        FileOpen(2, My.Application.Info.DirectoryPath & "\" & My.Application.Info.ProductName & ".EXE", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        NetFileSize = LOF(2) - 1
        ' The upper bound is LOF - 1, so the array holds every byte of the file, and
        ' NetF(NetFileSize) is the last one.
        ReDim NetF(NetFileSize)
        FileGet(2, NetF)
        FileClose(2)
        CrcL = CRC32.GetCRC32(NetF, CType(NetFileSize - 8, UInt64))
        CrcL = CrcL And &HFFFFFFFF
        Tkey = DATALEN(Hex(CrcL), 8)
        Tpas = ""
        Decipher("PASSWOR", Tkey, Tpas)
        Tkey = ""
        For jTmp = 0 To 7
            ' Builds 16 hex digits from the first eight characters of Tpas. If Tpas is shorter
            ' than eight characters, Asc of an empty string throws.
            Tkey = Tkey & DATALEN(Microsoft.VisualBasic.Right(Hex(Asc(Mid(Tpas, jTmp + 1, 1))), 2), 2)
        Next jTmp
        If ((NetF(NetFileSize - 7) = CDbl("&H" & Mid(Tkey, 1, 2))) And _
              (NetF(NetFileSize - 6) = CDbl("&H" & Mid(Tkey, 3, 2))) And _
              (NetF(NetFileSize - 5) = CDbl("&H" & Mid(Tkey, 5, 2))) And _
              (NetF(NetFileSize - 4) = CDbl("&H" & Mid(Tkey, 7, 2))) And _
              (NetF(NetFileSize - 3) = CDbl("&H" & Mid(Tkey, 9, 2))) And _
              (NetF(NetFileSize - 2) = CDbl("&H" & Mid(Tkey, 11, 2))) And _
              (NetF(NetFileSize - 1) = CDbl("&H" & Mid(Tkey, 13, 2))) And _
              (NetF(NetFileSize - 0) = CDbl("&H" & Mid(Tkey, 15, 2)))) Then
            Return 99142
        Else
            Return 5690
        End If
    End Function

    Private Sub frmClient_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' DefaultButton2 makes "No" the default. Answering No sets e.Cancel and keeps the form
        ' open.
        If MsgBox("确定关闭本软件吗？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "关闭") = MsgBoxResult.Yes Then
            Dispose()
            Application.Exit()
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub frmClient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim smC As Integer
        Dim tmpidx As Integer
        Dim TMN As String
        Dim TMXY As Byte
        Dim TMS As String
        Dim TTM As String

        软件名 = "TelnoTec Plc主机扩展参数配置"

        ETYNQK = TextBox1.Text
        ' The integrity result is computed once at startup and kept in TKYCWHNT.
        TKYCWHNT = GetCRC32PASWW()

        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("E08X")
        ComboBox1.Items.Add("E08Y")
        ComboBox1.Items.Add("E08X08Y")
        ComboBox1.Items.Add("E16X")
        ComboBox1.Items.Add("E16Y")
        ComboBox1.Items.Add("E16X16Y")
        ComboBox1.Items.Add("E4AD")
        ComboBox1.Items.Add("E4AD2DA")
        ComboBox1.Items.Add("E4AD4DA")
        ComboBox1.Items.Add("E8AD")

        ComboBox1.Items.Add("E2DA")
        ComboBox1.Items.Add("E4DA")


        ComboBox1.Items.Add("E2WT-H")
        ComboBox1.Items.Add("E4WT-H")


        ComboBox1.Items.Add("E2WT-CS")
        ComboBox1.Items.Add("E4WT-CS")

        ComboBox1.Items.Add("E2TEMP-PT")
        ComboBox1.Items.Add("E4TEMP-PT")
        ComboBox1.Items.Add("E6TEMP-PT")


        ComboBox1.Items.Add("E2TEMP-TC")
        ComboBox1.Items.Add("E4TEMP-TC")
        ComboBox1.Items.Add("E6TEMP-TC")

        ComboBox1.Items.Add("E4TEMP-NT")
        ComboBox1.Items.Add("E8TEMP-NT")

        ComboBox1.Text = ""
        ComboBox2.Items.Add("20Kbs")
        ComboBox2.Items.Add("50Kbs")
        ComboBox2.Items.Add("100Kbs")
        ComboBox2.Items.Add("250Kbs")
        ComboBox2.Items.Add("500Kbs")
        ComboBox2.Items.Add("600Kbs")
        ComboBox2.Items.Add("1000Kbs")
        ComboBox2.Text = "250Kbs"
        For TMXY = 1 To 16
            ComboBox3.Items.Add(TMXY)
        Next
        ' ComboBox3 holds the module count, 1 to 16. 参数恢复默认 and 保存参数 loop up to ComboBox3.Text - 1
        ' over the children of TreeView1.Nodes(1).
        ComboBox3.Text = 16

        For tmpidx = 0 To TreeView1.Nodes.Count - 1
            TreeView1.Nodes(tmpidx).ExpandAll()
        Next

        '需要灰掉的列设置
        DataGridView1.Columns(0).ReadOnly = True

        plain_text = "" '注册密码初始化


        ' Adds the first eight hex byte pairs of plain_text, then XORs in the next eight pairs.
        ' For example, pairs 01 to 08 sum to 36, and eight "00" pairs leave it at 36. plain_text
        ' needs at least 32 hex digits, or CDbl of "&h" alone throws.
        smC = 0 '求效验值
        Decipher("FX3UF4", ETYNQK, plain_text) '获取密码
        For TMXY = 0 To 7
            smC = smC + CDbl("&h" & Mid(plain_text, 1 + TMXY * 2, 2))
        Next
        For TMXY = 8 To 15
            smC = smC Xor (CDbl("&h" & Mid(plain_text, 1 + TMXY * 2, 2)) - 0)
        Next
        朝右L = smC

        ' These defaults apply unless SETUP.ini has matching lines. 软件参数保存 writes only the 路径, COM
        ' and Baud lines, so TTM and TMS change only if those lines are added to the file by other
        ' means.
        TMS = "192.168.003.002"
        TTM = "RS232"
        设置通讯波特率 = 115200&
        通讯波特率 = 设置通讯波特率
        串口号 = 1
        TMN = ""
        ' The attribute flags let Dir find the file even though 软件参数保存 leaves it Hidden and
        ' System.
        If Dir(My.Application.Info.DirectoryPath & "\SETUP.ini", FileAttribute.ReadOnly Or FileAttribute.Hidden Or _
         FileAttribute.System) <> "" Then
            FileOpen(1, My.Application.Info.DirectoryPath & "\SETUP.ini", OpenMode.Input) '打开设置文件
            While Not EOF(1) '对文件进行读入数组处理
                TMN = LineInput(1)
                ' Each key is followed by one separator character that is skipped. 软件参数保存 writes
                ' that separator as "：", as in "路径：" & path and "Baud：" & rate.
                If Microsoft.VisualBasic.Left(TMN, 2) = "路径" Then
                    参数文件路径 = Microsoft.VisualBasic.Right(TMN, Len(TMN) - 3)
                ElseIf Microsoft.VisualBasic.Left(TMN, 3) = "COM" Then
                    串口号 = Microsoft.VisualBasic.Right(TMN, Len(TMN) - 4)
                ElseIf Microsoft.VisualBasic.Left(TMN, 4) = "Baud" Then
                    设置通讯波特率 = Mid(TMN, 6, Len(TMN) - 5)
                    通讯波特率 = 设置通讯波特率
                ElseIf Microsoft.VisualBasic.Left(TMN, 8) = "Com Type" Then
                    TTM = Microsoft.VisualBasic.Right(TMN, Len(TMN) - 9)
                ElseIf Microsoft.VisualBasic.Left(TMN, 7) = "Enet IP" Then
                    TMS = Microsoft.VisualBasic.Right(TMN, Len(TMN) - 8)
                End If
            End While
            FileClose(1)
        End If

        ToolStripStatusLabel3.Text = TTM
        ToolStripStatusLabel7.Text = 设置通讯波特率
        ToolStripStatusLabel5.Text = "COM" & 串口号


        参数恢复默认()

        ' When no path is stored, or the stored file is gone, defaults are used. The path is also
        ' cleared, so the next 软件参数保存 records no missing file.
        If 参数文件路径 = "" Then
            参数恢复默认()
        Else
            If Dir(参数文件路径, FileAttribute.ReadOnly Or FileAttribute.Hidden Or _
              FileAttribute.System) <> "" Then
                提取文件(False, 参数文件路径)
            Else
                参数恢复默认()
                参数文件路径 = ""
            End If
        End If
        ' PortName is fixed to COM1 here. 串口号 feeds only the status label in this method.
        SerialPort1.BaudRate = 设置通讯波特率
        SerialPort1.PortName = "COM1"
        SerialPort1.DataBits = 7
        SerialPort1.StopBits = IO.Ports.StopBits.One
        SerialPort1.Parity = IO.Ports.Parity.Even

        通讯波特率 = 设置通讯波特率

        初始化完成 = True
        ' The timer starts last, after every setting above and 初始化完成 are in place.
        Timer1.Enabled = True
    End Sub

    Private Sub 通讯配置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 通讯配置ToolStripMenuItem.Click
        ' Blocks the dialog while 正在通讯中 is set, so settings cannot change in the middle of a
        ' transfer.
        If Not 正在通讯中 Then
            通讯配置.ShowDialog()
        Else
            MsgBox("正在通讯中，请稍候再执行", MsgBoxStyle.Exclamation, "通讯中")
        End If
    End Sub

    Public Sub 通讯参数写入(ByVal 通讯方式 As String, ByVal 通讯口 As String, ByVal 通讯波特率Q As UInt32, ByVal 通讯IP As String)
        ToolStripStatusLabel3.Text = 通讯方式
        设置通讯波特率 = 通讯波特率Q
        ToolStripStatusLabel7.Text = 通讯波特率Q
        串口号 = 通讯口
        ToolStripStatusLabel5.Text = "COM" & 通讯口
        软件参数保存()
    End Sub

    ''' <summary>
    ''' Both branches write the same three lines (路径, COM, Baud). PrintLine adds a further line
    ''' break after the final vbCrLf, and the loader ignores the resulting blank line.
    ''' </summary>
    Public Sub 软件参数保存() '保存设置文件
        Dim tmppaths As String
        tmppaths = 参数文件路径

        If Dir(My.Application.Info.DirectoryPath & "\SETUP.ini", FileAttribute.ReadOnly Or FileAttribute.Hidden Or _
           FileAttribute.System) <> "" Then
            SetAttr(My.Application.Info.DirectoryPath & "\SETUP.ini", FileAttribute.Normal)
            FileOpen(1, My.Application.Info.DirectoryPath & "\SETUP.ini", OpenMode.Output)  '保存设置文件
            tmppaths = "路径：" & tmppaths & vbCrLf & "COM：" & 串口号 & vbCrLf & "Baud：" & 设置通讯波特率 & vbCrLf
            PrintLine(1, tmppaths)
            FileClose(1)
        Else

            FileOpen(1, My.Application.Info.DirectoryPath & "\SETUP.ini", OpenMode.Output)  '无设置文件，重新新建
            tmppaths = "路径：" & tmppaths & vbCrLf & "COM：" & 串口号 & vbCrLf & "Baud：" & 设置通讯波特率 & vbCrLf
            PrintLine(1, tmppaths)
            FileClose(1)
        End If
        SetAttr(My.Application.Info.DirectoryPath & "\SETUP.ini", FileAttribute.ReadOnly Or FileAttribute.Hidden Or _
         FileAttribute.System)
    End Sub
    ''' <summary>
    ''' Pumps the message queue count + 1 times. The length of the wait depends on the pending
    ''' messages, not on a clock.
    ''' </summary>
    Public Sub Delay(ByVal count As Integer)
        Dim t As Integer
        For t = 0 To count
            Application.DoEvents()
        Next
    End Sub
    Private Sub 参数复位ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 参数复位ToolStripMenuItem.Click
        If MsgBox("确定将所有参数设置恢复默认吗？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "参数恢复") = MsgBoxResult.Yes Then
            参数恢复默认()
            参数恢复默认()
        End If
    End Sub

    ''' <summary>
    ''' Sets ComboBox3 back to 16 before its loop, so labels #0 to #15 are rewritten. This needs 16
    ''' children under TreeView1.Nodes(1).
    ''' </summary>
    Private Sub 参数恢复默认()
        Dim TMX As Byte
        Dim TMY As Byte


        ComboBox1.Text = ""
        ComboBox3.Text = 16

        For TMX = 0 To ComboBox3.Text - 1
            TreeView1.Nodes(1).Nodes(TMX).Text = "#" & TMX & " 未设置模块"
        Next

        ' Clears all 16 × 32 entries of each parameter array. 保存参数 later writes empty values for
        ' them.
        For TMX = 0 To 15
            For TMY = 0 To 31
                扩展参数_输入X滤波(TMX, TMY) = ""
                扩展参数_AD死区(TMX, TMY) = ""
                扩展参数_AD滤波(TMX, TMY) = ""
                扩展参数_模块地址D(TMX, TMY) = ""
            Next
        Next

        ' Each of the 16 timeouts takes a fresh value from 通讯超时时间生成.
        For TMX = 0 To 15
            通讯超时时间(TMX) = 通讯超时时间生成()
        Next

        GroupBox3.Text = "参数"
        GroupBox3.Visible = True
        GroupBox2.Visible = False
        GroupBox4.Visible = True
        TreeView2.Visible = False
        TreeView1.SelectedNode = TreeView1.Nodes(0)
    End Sub

    Private Sub 退出ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 退出ToolStripMenuItem.Click
        If MsgBox("确定关闭本软件吗？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "关闭") = MsgBoxResult.Yes Then
            Dispose()
            Application.Exit()
        End If
    End Sub

    Private Sub 打开_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        打开文件("11")
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
        ' The dialog starts at the current parameter file. 保存参数 runs only when the user confirms.
        CdlgSave.FileName = 参数文件路径
        CdlgSave.Filter = "Ex files (*.Mexprj )|*.Mexprj"
        CdlgSave.FilterIndex = 2
        CdlgSave.Title = "保存参数文件"
        CdlgSave.RestoreDirectory = True

        If CdlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            保存参数(CdlgSave.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Builds the whole file in memory as "key:value" lines, one section letter per array, then
    ''' writes it in one call. Output mode replaces any existing file.
    ''' </summary>
    Private Sub 保存参数(ByVal 文件路径 As String) '保存参数
        Dim TMSTK As String
        Dim TMS As String
        Dim TMN As String
        Dim TMX As Byte
        Dim TMY As Byte
        Dim TMXX As Byte
        TMSTK = ""
        TMS = ""
        For TMX = 0 To ComboBox3.Text - 1
            ' Keeps the node label after its first space, so "#3 E16X" gives "E16X". If there is
            ' no space, InStr returns 0 and the whole label is kept.
            TMXX = InStr(1, TreeView1.Nodes(1).Nodes(TMX).Text, " ")
            TMS = Mid(TreeView1.Nodes(1).Nodes(TMX).Text, TMXX + 1, Len(TreeView1.Nodes(1).Nodes(TMX).Text) - TMXX)
            TMSTK = TMSTK & "A00" & DATALEN(TMX, 2) & ":" & TMS & vbCrLf
        Next

        For TMX = 0 To 15
            For TMY = 0 To 31
                TMSTK = TMSTK & "B" & DATALEN(TMX, 2) & DATALEN(TMY, 2) & ":" & 扩展参数_输入X滤波(TMX, TMY) & vbCrLf
            Next
        Next

        For TMX = 0 To 15 '通讯超时时间
            TMSTK = TMSTK & "C00" & DATALEN(TMX, 2) & ":" & 通讯超时时间(TMX) & vbCrLf
        Next
        ' D0000 stores the module count and D0001 stores the bus-rate text from ComboBox2.
        TMSTK = TMSTK & "D0000" & ":" & ComboBox3.Text & vbCrLf
        TMSTK = TMSTK & "D0001" & ":" & ComboBox2.Text & vbCrLf

        For TMX = 0 To 15
            For TMY = 0 To 31
                TMSTK = TMSTK & "E" & DATALEN(TMX, 2) & DATALEN(TMY, 2) & ":" & 扩展参数_AD滤波(TMX, TMY) & vbCrLf
            Next
        Next

        For TMX = 0 To 15
            For TMY = 0 To 31
                TMSTK = TMSTK & "F" & DATALEN(TMX, 2) & DATALEN(TMY, 2) & ":" & 扩展参数_AD死区(TMX, TMY) & vbCrLf
            Next
        Next

        ' Only columns 0 and 1 of 扩展参数_模块地址D are written. The other three arrays write all 32
        ' columns.
        For TMX = 0 To 15
            For TMY = 0 To 1
                TMSTK = TMSTK & "G" & DATALEN(TMX, 2) & DATALEN(TMY, 2) & ":" & 扩展参数_模块地址D(TMX, TMY) & vbCrLf
            Next
        Next

        FileOpen(1, 文件路径, OpenMode.Output)  '保存设置文件

        PrintLine(1, TMSTK)

        FileClose(1)

        ' InStrRev returns 0 when the path has no backslash, so the whole path becomes the file
        ' name.
        TMN = InStrRev(文件路径, "\", Len(文件路径))
        设置文件名 = Mid(文件路径, TMN + 1, Len(文件路径) - TMN)
        Me.Text = 软件名 & " File Name:" & 设置文件名
        ' After the message, the new path is stored and 软件参数保存 records it in SETUP.ini. The next
        ' load then reopens this file.
        MsgBox("设置参数文件已保存，谢谢使用！" & vbCrLf & "保存文件名：" & 设置文件名, MsgBoxStyle.Information, "保存设置")
        参数文件路径 = 文件路径
        软件参数保存()
    End Sub

    Private Sub 关于ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于ToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

End Class
