' Loads a saved .Mexprj parameter file into the module tree and parameter arrays, and drives a
' framed serial protocol that tests the link, changes its baud rate and downloads parameters in
' chunks. COM数据发送 frames outgoing text as STX, ASCII payload, ETX and a two-character hex
' checksum. Sp_DataReceived turns each incoming byte into two hex digits in Indata, then
' Sp_Receiving handles the reply on the UI thread. outdata, Indata and 上一次发送个数 are shared, so
' every send records its byte count and Timer3 or Timer5 can resend the same buffer. Timer3 is the
' reply timeout and Timer2 ends a session.
Imports System.IO.Ports

Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    Dim TKYCWHNT$
    ''' <summary>
    ''' A one-shot timer: it disables itself before showing the modal about box, so the box appears
    ''' once and further ticks cannot reopen it while it is up.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        AboutBox1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Holds only the file-name part of the loaded path, shown in the window title.
    ''' </summary>
    Private 设置文件名$
    Private Sub 打开ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开ToolStripMenuItem.Click
        打开文件("11")
    End Sub
    ''' <summary>
    ''' Shows a single-file open dialog limited to *.Mexprj files. On OK it stores the path,
    ''' restores defaults and then loads the file with the confirmation message enabled, so values
    ''' missing from the file keep their defaults.
    ''' </summary>
    Private Sub 打开文件(ByVal MAME$)
        CdlgOpen.FileName = ""
        CdlgOpen.Filter = "Ex files (*.Mexprj )|*.Mexprj"
        CdlgOpen.CheckFileExists = True '检查文件是否存在
        CdlgOpen.CheckPathExists = True '检查路径是否存在
        CdlgOpen.ShowReadOnly = True
        CdlgOpen.ReadOnlyChecked = True
        CdlgOpen.InitialDirectory = ""
        CdlgOpen.Multiselect = False
        CdlgOpen.RestoreDirectory = True '是否重置路径
        If CdlgOpen.ShowDialog() = DialogResult.OK Then
            参数文件路径 = CdlgOpen.FileName
            参数恢复默认()
            参数恢复默认()
            '------提取参数文件-------
            提取文件(True, CdlgOpen.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Reads the file one line at a time. A line's first character picks the target. Its characters
    ''' 2–3 give CC2, the text from character 4 up to the first colon gives CC1, and everything
    ''' after the colon is the value. Example: "B0512:100" stores "100" into 扩展参数_输入X滤波(5, 12). If
    ''' the file is missing or MD is empty, defaults are restored instead.
    ''' </summary>
    Private Sub 提取文件(ByVal MB As Boolean, ByVal MD$)
        Dim DATA1$
        Dim DATA2$
        Dim DATA3$
        Dim LL%
        Dim CC1%
        Dim CC2%
        Dim DATA$
        Dim SS%()
        ' Dir is given the read-only, system and hidden attributes, so files with those attributes
        ' still count as existing.
        Dim ff As Boolean = Dir(MD, vbReadOnly + vbSystem + vbHidden) <> "" And MD <> ""
        If ff Then
            FileOpen(1, MD, OpenMode.Input)
            文件提取中 = True
            Do While Not EOF(1)
                DATA = LineInput(1)
                If DATA <> "" Then
                    ' The value is taken from after the first colon only, so later colons stay
                    ' part of the value.
                    DATA2 = Mid(DATA, InStr(1, DATA, ":") + 1, Len(DATA) - InStr(1, DATA, ":"))
                    DATA1 = Strings.Left(DATA, 1)
                    CC2 = Mid(DATA, 2, 2)
                    DATA3 = Mid(DATA, 1, InStr(1, DATA, ":") - 1)
                    ' Drops the letter and the two CC2 characters, so "B0512" yields CC1 = 12.
                    CC1 = Strings.Right(DATA3, Len(DATA3) - 3)
                    If DATA1 = "A" Then
                        ' Writes the node text as "#<station> <name>". TreeView1_AfterSelect later
                        ' parses this form back to get the station number and the module name.
                        TreeView1.Nodes(1).Nodes(CC1).Text = "#" & CC1 & " " & DATA2
                    ElseIf DATA1 = "B" Then
                        扩展参数_输入X滤波(CC2, CC1) = DATA2
                    ElseIf DATA1 = "C" Then
                        通讯超时时间(CC1) = DATA2
                    ElseIf DATA1 = "D" Then
                        ' For D lines, CC1 selects the combo box: 0 fills ComboBox3 and 1 fills
                        ' ComboBox2. Other indices are ignored.
                        If CC1 = 0 Then
                            ComboBox3.Text = DATA2
                        ElseIf CC1 = 1 Then
                            ComboBox2.Text = DATA2
                        End If
                    ElseIf DATA1 = "E" Then
                        扩展参数_AD滤波(CC2, CC1) = DATA2
                    ElseIf DATA1 = "F" Then
                        扩展参数_AD死区(CC2, CC1) = DATA2
                    ElseIf DATA1 = "G" Then
                        扩展参数_模块地址D(CC2, CC1) = DATA2
                    End If
                End If
            Loop
            文件提取中 = False
            ReDim SS(0)
            SS(0) = 1
            ' FileClose takes a list of file numbers, and the one-element array {1} closes the
            ' file opened as number 1 above.
            FileClose(SS)
            ' Keeps the text after the last backslash. For "C:\a\b.Mexprj", LL = 5 and the result
            ' is "b.Mexprj".
            LL = InStrRev(MD, "\", Len(MD))
            设置文件名 = Mid(MD, LL + 1, Len(MD) - LL)
            Me.Text = 软件名 + " File Name:" + 设置文件名
            ' The message names the dialog's last selection rather than MD, which matches when the
            ' call comes from 打开文件.
            If MB Then MsgBox("已提取设置参数文件：" + CdlgOpen.SafeFileNames(0), vbInformation, "提取设置")
            软件参数保存()
        Else
            参数恢复默认()
        End If
    End Sub
    ''' <summary>
    ''' Builds the frame in outdata: index 0 holds STX (0x02), indices 1..n hold the ASCII codes of
    ''' 发送数据, index n+1 holds ETX (0x03), and two checksum characters follow. Because i is a Byte,
    ''' the payload must stay under 255 characters.
    ''' </summary>
    Private Sub COM数据发送()
        Dim SUMM$
        Dim DATALENS%
        Dim i As Byte
        DATALENS = Len(发送数据)
        For i = 1 To DATALENS
            outdata(i) = Asc(Mid(发送数据, i, 1))
        Next
        outdata(i) = &H3
        ' Stale input is dropped and Indata is cleared before writing, so the reply handler
        ' compares only against the answer to this frame.
        SerialPort1.DiscardInBuffer()
        ' The checksum covers indices 1..i, so it includes ETX but not STX. For a 9-character
        ' 发送数据, i = 10, the checksum goes at 11 and 12, and 13 bytes are written.
        SUMM = fcscheck(outdata, i)
        outdata(i + 1) = Asc(Mid(SUMM, 1, 1))
        outdata(i + 2) = Asc(Mid(SUMM, 2, 1))
        outdata(0) = &H2
        Indata = ""
        Try
            Timer3.Enabled = True
            上一次发送个数 = i + 3
            SerialPort1.Write(outdata, 0, i + 3)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds bytes 1..dd, takes the sum's hexadecimal text and keeps its last two digits. For
    ''' example, a sum of 0x1A3 gives "A3". 校验和 is a String, but VB's + between a string and a
    ''' number adds numerically.
    ''' </summary>
    Public Function fcscheck(ByVal outdata() As Byte, ByVal dd As Byte) As String
        Dim i As Byte
        Dim 校验和$
        校验和 = 0
        For i = 1 To dd
            校验和 = 校验和 + outdata(i)
        Next
        Return Strings.Right(Hex(校验和), 2)
    End Function
    Dim 软件名$
    Dim 发送数据$
    ''' <summary>
    ''' Runs on the serial port's thread. Each byte becomes two uppercase hex digits, so a single
    ''' ACK byte 0x06 leaves Indata = "06". Invoke then runs Sp_Receiving on the UI thread, where
    ''' the controls and timers are touched.
    ''' </summary>
    Public Sub Sp_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Dim n As Byte
        Dim DATA$
        If SerialPort1.BytesToRead > 0 Then
            For n = 1 To SerialPort1.BytesToRead
                DATA = Hex(SerialPort1.ReadByte())
                If Len(DATA) = 1 Then DATA = "0" & DATA
                If Len(DATA) >= 2 Then DATA = Strings.Right(DATA, 2)
                Indata = Indata + DATA
            Next
            Me.Invoke(New System.EventHandler(AddressOf Sp_Receiving))
        End If
    End Sub
    Private Sub Sp_Receiving(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim 字节数, REML As String
        ' Turning the timer off and on restarts its interval, so any received data postpones the
        ' timeout.
        Timer3.Enabled = False
        Timer3.Enabled = True
        If 通讯测试 Then
            ' Only a reply that is exactly one ACK byte counts as success. Any other content,
            ' including a partial reply, goes to the retry branch.
            If Indata = "06" Then
                Indata = ""
                ' The current rate is updated before the switch request is sent. Timer3's next
                ' tick then reopens the port at 通讯波特率 while 波特率切换中 is set.
                If 设置通讯波特率 <> 通讯波特率 Then
                    通讯波特率 = 设置通讯波特率
                    If 设置通讯波特率 = 19200 Then
                        波特率切换中 = True
                        Indata = ""
                        ' A fixed six-byte frame is written directly instead of through COM数据发送.
                        ' The four rate variants differ only in bytes 2 and 5.
                        outdata(0) = &H2
                        outdata(1) = &H41
                        outdata(2) = &H31
                        outdata(3) = &H3
                        outdata(4) = &H37
                        outdata(5) = &H35
                        上一次发送个数 = 6
                        SerialPort1.Write(outdata, 0, 6)
                    ElseIf 设置通讯波特率 = 38400 Then
                        波特率切换中 = True
                        Indata = ""
                        outdata(0) = &H2
                        outdata(1) = &H41
                        outdata(2) = &H32
                        outdata(3) = &H3
                        outdata(4) = &H37
                        outdata(5) = &H36
                        上一次发送个数 = 6
                        SerialPort1.Write(outdata, 0, 6)
                    ElseIf 设置通讯波特率 = 57600 Then
                        波特率切换中 = True
                        Indata = ""
                        outdata(0) = &H2
                        outdata(1) = &H41
                        outdata(2) = &H33
                        outdata(3) = &H3
                        outdata(4) = &H37
                        outdata(5) = &H37
                        上一次发送个数 = 6
                        SerialPort1.Write(outdata, 0, 6)
                    ElseIf 设置通讯波特率 = 115200 Then
                        波特率切换中 = True
                        Indata = ""
                        outdata(0) = &H2
                        outdata(1) = &H41
                        outdata(2) = &H35
                        outdata(3) = &H3
                        outdata(4) = &H37
                        outdata(5) = &H39
                        上一次发送个数 = 6
                        SerialPort1.Write(outdata, 0, 6)
                    End If
                Else
                    ' Once the link is already at the wanted rate, the test ends and the pending
                    ' 发送数据 is sent as a normal frame.
                    If Not 波特率切换中 Then
                        Timer3.Enabled = False
                        通讯测试 = False
                        COM数据发送()
                    End If
                End If
            Else
                Timer3.Enabled = False
                通讯测试次数 += 1
                ' Up to nine more single-byte 0x05 enquiries are sent. On the tenth failure at
                ' 9600 baud the test ends silently; at any other rate the timeout message is shown
                ' and Timer2 closes the session.
                If 通讯测试次数 < 10 Then
                    Indata = ""
                    Timer3.Enabled = True
                    outdata(0) = &H5
                    上一次发送个数 = 1
                    SerialPort1.Write(outdata, 0, 1)
                Else
                    If 通讯波特率 = 9600 Then
                        通讯测试 = False
                        Exit Sub
                    End If
                    ToolStripProgressBar1.Value = 0
                    MsgBox("数据通讯超时！", vbExclamation, "出错")
                    Timer2.Enabled = True
                    Exit Sub
                End If
            End If
        Else
            ' During a download, each ACK advances the progress bar and sends the next chunk. A
            ' non-ACK reply exits, leaving Timer3 running so its tick resends the last frame.
            If 接收类型 = "参数下载" Then
                If Indata = "06" Then
                    Timer3.Enabled = False
                    ToolStripProgressBar1.Value += 1
                    If 发送完成 = True Then
                        Timer3.Enabled = False
                        MsgBox("扩展参数已下载完成！" + vbCrLf + "新的参数需要断电送电才正式生效！", vbInformation, "参数下载")
                        Timer2.Enabled = True
                    Else
                        If 再接收一次完成 = False Then
                            ' A chunk holds up to 120 hex characters (60 bytes). In the first
                            ' chunk, 已发送次数 becomes 1 and 字节数 = Hex(60) = "3C". That gives the
                            ' payload "FFE00" + "01" + "3C" + 120 characters, which COM数据发送 sends
                            ' as 133 bytes.
                            If (Len(下载数据) - 已发送数据个数) > 120 Then
                                REML = 120
                            Else
                                REML = Len(下载数据) - 已发送数据个数
                                If TKYCWHNT = 99142 Then
                                    再接收一次完成 = True
                                End If
                            End If
                            字节数 = Hex(REML / 2)
                            已发送次数 += 1
                            发送数据 = "FFE00" + DATALEN(Hex(已发送次数), 2) + DATALEN(字节数, 2) + Mid(下载数据, 已发送数据个数 + 1, REML)
                            已发送数据个数 = 已发送数据个数 + 120
                            COM数据发送()
                        Else
                            发送完成 = True
                            发送数据 = "FFE00FEEF"
                            ' Sends the end frame and sets 发送完成, so the following ACK reports
                            ' completion.
                            COM数据发送()
                        End If
                    End If
                Else
                    Exit Sub
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes a checksum from Indata's hex text. It skips the first byte and the last three,
    ''' adds each remaining byte within 16 bits, then adds 3 for ETX, mirroring fcscheck. Indata
    ''' must hold at least 8 characters, or the Mid length becomes negative.
    ''' </summary>
    Private Sub SUMM()
        Dim DDD As UInt64
        Dim i As Byte
        Dim DDD2$
        Dim LENDATA As Byte
        DDD = 0
        DDD2 = Mid(Indata, 3, Len(Indata) - 8)
        LENDATA = Len(DDD2) / 2
        For i = 1 To LENDATA
            DDD = DDD + ("&h" & Mid(DDD2, i * 2 - 1, 2))
            DDD = DDD And &HFFFF
        Next
        DDD = DDD + 3
        DDD2 = Strings.Right(Hex(DDD), 2)
        If Len(DDD2) = 1 Then
            DDD2 = "0" & DDD2
        End If
        ' Stores the checksum as Indata would show its two ASCII characters. For example, "7F"
        ' becomes SUMM1 = "37" and SUMM2 = "46".
        SUMM1 = Hex(Asc(Mid(DDD2, 1, 1)))
        SUMM2 = Hex(Asc(Mid(DDD2, 2, 1)))
    End Sub
    ''' <summary>
    ''' Left-pads with zeros to L characters, then keeps the rightmost L characters. So ("A", 2)
    ''' gives "0A" and ("1A3", 2) gives "A3".
    ''' </summary>
    Public Function DATALEN(ByVal DATA$, ByVal L As Byte) As String
        Dim DD$
        Dim i As Byte
        DD = DATA
        If L > Len(DATA) Then
            For i = 0 To L - Len(DATA) - 1
                DD = "0" + DD
            Next
            DATALEN = DD
        Else
            DATALEN = DATA
        End If
        DATALEN = Strings.Right(DATALEN, L)
    End Function
    ''' <summary>
    ''' Pads to eight hex digits and reverses the byte order, so "12345678" becomes "78563412".
    ''' </summary>
    Public Function PCTOPLC32$(ByVal DATA$)
        Dim i As Byte
        DATA = DATALEN(DATA, 8)
        PCTOPLC32 = ""
        For i = 0 To 3
            PCTOPLC32 = PCTOPLC32 + Mid(DATA, 7 - i * 2, 2)
        Next
    End Function
    ''' <summary>
    ''' Pads to four hex digits and swaps the two bytes, so "1F" becomes "001F" and then "1F00".
    ''' </summary>
    Public Function PCTOPLC16$(ByVal DATA$)
        Dim i As Byte
        DATA = DATALEN(DATA, 4)
        PCTOPLC16 = ""
        For i = 0 To 1
            PCTOPLC16 = PCTOPLC16 + Mid(DATA, 3 - i * 2, 2)
        Next
    End Function
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        If 通讯测试 Then
            ' This tick completes a rate switch. It reopens the port at the new rate and restarts
            ' the enquiry count from zero. The timer keeps running, so later ticks retry.
            If 波特率切换中 = True Then
                通讯测试次数 = 0
                SerialPort1.Close()
                SerialPort1.BaudRate = 通讯波特率
                SerialPort1.Open()
                波特率切换中 = False
                Indata = ""
                outdata(0) = &H5
                SerialPort1.Write(outdata, 0, 1)
            Else
                通讯测试次数 += 1
                If 通讯测试次数 < 10 Then
                    Indata = ""
                    outdata(0) = &H5
                    SerialPort1.Write(outdata, 0, 1)
                Else
                    ' After ten failed enquiries at another rate, the port falls back to 9600 with
                    ' the count reset, and the still-running timer keeps probing there.
                    If 通讯波特率 = 9600 Then
                        通讯测试 = False
                        Exit Sub
                    End If
                    通讯测试次数 = 0
                    通讯波特率 = 9600
                    SerialPort1.Close()
                    SerialPort1.BaudRate = 9600
                    SerialPort1.Open()
                    Exit Sub
                End If
            End If
        Else
            Timer3.Enabled = False
            Timer3.Enabled = True
            通讯超时次数 += 1
            ' Once the counter passes 3, the transfer is abandoned and the port is closed through
            ' Timer2. Below that, the last frame is resent unchanged.
            If 通讯超时次数 > 3 Then
                接收类型 = ""
                Timer3.Enabled = False
                ToolStripProgressBar1.Value = 0
                MsgBox("数据通讯超时！", vbExclamation, "出错")
                Timer2.Enabled = True
                Exit Sub
            End If
            Indata = ""
            If ToolStripStatusLabel3.Text = "RS232" Then
                If SerialPort1.IsOpen Then
                    SerialPort1.Write(outdata, 0, 上一次发送个数)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A one-shot closing step, started by the timeout, completion and monitoring paths, that
    ''' resets the progress bar and closes the RS232 port.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        ToolStripProgressBar1.Value = 0
        正在通讯中 = False
        If ToolStripStatusLabel3.Text = "RS232" Then
            SerialPort1.Close()
        End If
    End Sub
    ''' <summary>
    ''' A one-shot: it either ends receive monitoring and schedules the close, or resends the last
    ''' frame. Any write error is ignored.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        Timer5.Enabled = False
        Indata = ""
        If 监控接收状态 Then
            Timer2.Enabled = True
            监控接收状态 = False
        Else
            Try
                If ToolStripStatusLabel3.Text = "RS232" Then
                    If SerialPort1.IsOpen Then
                        SerialPort1.Write(outdata, 0, 上一次发送个数)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub 查看手册ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 查看手册ToolStripMenuItem.Click
        ' Any failure while starting the manual, such as a missing file, jumps to the message
        ' below.
        On Error GoTo err
        Dim p As New Process
        p.StartInfo.FileName = My.Application.Info.DirectoryPath & "\CAN主机扩展参数配置软件手册.pdf"
        p.Start()
        Exit Sub
err:
        MsgBox("没有找到使用说明！", vbCritical, "出错")
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        TreeView1.Nodes(1).Nodes(0).Text = " 0"
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim 站号 As Byte
        不取消 = True
        清除参数允许 = False
        ' The three fixed titles only switch the visible group boxes. Every other node except
        ' "扩展参数配置" is a module node in the "#N name" form written by 提取文件.
        If TreeView1.SelectedNode.Text = "主机参数" Then
            GroupBox3.Visible = True
            GroupBox2.Visible = False
        ElseIf TreeView1.SelectedNode.Text = "信息显示" Then
            GroupBox3.Text = "信息"
            GroupBox3.Visible = True
            GroupBox2.Visible = False
            GroupBox4.Visible = False
            TreeView2.Visible = True
            信息显示()
        ElseIf TreeView1.SelectedNode.Text = "参数配置" Then
            GroupBox3.Text = "参数"
            GroupBox3.Visible = True
            GroupBox2.Visible = False
            GroupBox4.Visible = True
            TreeView2.Visible = False
        Else
            If TreeView1.SelectedNode.Text <> "扩展参数配置" Then
                ' A space at position 3 means a one-digit station. Example: "#5 abc" gives station
                ' 5 and module "abc", while "#12 abc" takes two digits and the name from position
                ' 5. A name that starts with "未" clears the selection.
                If Mid(TreeView1.SelectedNode.Text, 3, 1) = " " Then
                    Label1.Text = Strings.Left(TreeView1.SelectedNode.Text, 2) & "模块选择"
                    If Mid(TreeView1.SelectedNode.Text, 4, 1) = "未" Then
                        ComboBox1.Text = ""
                    Else
                        ComboBox1.Text = Strings.Right(TreeView1.SelectedNode.Text, Len(TreeView1.SelectedNode.Text) - 3)
                    End If
                    站号 = Mid(TreeView1.SelectedNode.Text, 2, 1)
                Else
                    Label1.Text = Strings.Left(TreeView1.SelectedNode.Text, 3) & "模块选择"
                    If Mid(TreeView1.SelectedNode.Text, 5, 1) = "未" Then
                        ComboBox1.Text = ""
                    Else
                        ComboBox1.Text = Strings.Right(TreeView1.SelectedNode.Text, Len(TreeView1.SelectedNode.Text) - 4)
                    End If
                    站号 = Mid(TreeView1.SelectedNode.Text, 2, 2)
                End If
                模块站号 = 站号

                ' For a "设置模块" node at station k > 0, the module choice is locked when node k−1 is
                ' also a "设置模块". Station 0 is never locked.
                If InStr(1, TreeView1.SelectedNode.Text, "设置模块") <> 0 Then
                    If 站号 Then
                        If InStr(1, TreeView1.Nodes(1).Nodes(站号 - 1).Text, "设置模块") <> 0 Then
                            ComboBox1.Enabled = False
                            Label3.Text = "禁止"
                        Else
                            Label3.Text = ""
                            ComboBox1.Enabled = True
                        End If
                    Else
                        Label3.Text = ""
                        ComboBox1.Enabled = True
                    End If
                Else
                    Label3.Text = ""
                    ComboBox1.Enabled = True
                End If
            End If
            不取消 = False
            参数显示()
            GroupBox3.Visible = False
            GroupBox2.Visible = True
        End If
    End Sub
End Class
