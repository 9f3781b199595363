' Copies per-module expansion parameters from a two-column grid into shared arrays, and starts a
' parameter download over a serial port. Button3 reads column 1 of the grid row by row into the
' filter, dead-band, address D and timeout arrays for the current 模块站号, choosing the row layout
' from the model text in ComboBox1, then shows a saved note that Timer6 clears on its next tick.
' Button1, Button2 and Button4 edit the grid directly. 参数下载 opens the port, sets the shared
' transfer state and progress bar, prepares the first 120-character frame in 发送数据 and writes the
' single byte 0x05 from outdata.
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Needs at least one row; with an empty grid Rows(0) throws.
        DataGridView1.Rows(0).Cells(0).Value = "第一列"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The guard matters because with zero rows the loop bound 0 - 1 could not be a Byte. The
        ' bound is fixed when the loop starts, and each pass removes whatever is row 0 at that
        ' moment, so three rows take three passes and leave the grid empty.
        If DataGridView1.RowCount > 0 Then
            For kk As Byte = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows.RemoveAt(0)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Replaces the column 1 cell of rows 0 and 1 with new text box cells, dropping the old cells
    ''' and their values; the grid must have at least two rows.
    ''' </summary>
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        For k As Byte = 0 To 1
            DataGridView1.Rows(k).Cells(1) = New DataGridViewTextBoxCell
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The note stays until Timer6 next ticks, which clears it and stops the timer.
        Label2.Text = "已保存该参数"
        Timer6.Enabled = True
        ' Each model branch reads column 1 in a fixed row order: filter values first, then
        ' dead-band values where the model has them, then address D values. For E4AD, rows 0-1 go
        ' to AD滤波 slots 0-1, rows 2-3 to AD死区 slots 0-1 and row 4 to 模块地址D slot 0. The grid must
        ' hold at least as many rows as the branch reads, or Rows(n) throws. A model text that
        ' matches no branch stores nothing here.
        If ComboBox1.Text = "E08X" Or ComboBox1.Text = "E08X08Y" Then
            扩展参数_输入X滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_输入X滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
        ElseIf ComboBox1.Text = "E16X16Y" Or ComboBox1.Text = "E16X" Then
            扩展参数_输入X滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_输入X滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_输入X滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_输入X滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
        ElseIf ComboBox1.Text = "E4AD" Or ComboBox1.Text = "E4AD2DA" Or ComboBox1.Text = "E4AD4DA" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD死区(模块站号, 0) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD死区(模块站号, 1) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
        ElseIf ComboBox1.Text = "E8AD" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_AD死区(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_AD死区(模块站号, 1) = DataGridView1.Rows(5).Cells(1).Value
            扩展参数_AD死区(模块站号, 2) = DataGridView1.Rows(6).Cells(1).Value
            扩展参数_AD死区(模块站号, 3) = DataGridView1.Rows(7).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(8).Cells(1).Value
        ElseIf ComboBox1.Text = "E2DA" Or ComboBox1.Text = "E4DA" Then
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
        ElseIf ComboBox1.Text = "E2WT-H" Or ComboBox1.Text = "E2WT-CS" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(3).Cells(1).Value
        ElseIf ComboBox1.Text = "E4WT-H" Or ComboBox1.Text = "E4WT-CS" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(5).Cells(1).Value
        ElseIf ComboBox1.Text = "E2TEMP-PT" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(3).Cells(1).Value
        ElseIf ComboBox1.Text = "E4TEMP-PT" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(5).Cells(1).Value
        ElseIf ComboBox1.Text = "E6TEMP-PT" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_AD滤波(模块站号, 4) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_AD滤波(模块站号, 5) = DataGridView1.Rows(5).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(6).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(7).Cells(1).Value
        ElseIf ComboBox1.Text = "E2TEMP-TC" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD死区(模块站号, 0) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD死区(模块站号, 1) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(5).Cells(1).Value
        ElseIf ComboBox1.Text = "E4TEMP-TC" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_AD死区(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_AD死区(模块站号, 1) = DataGridView1.Rows(5).Cells(1).Value
            扩展参数_AD死区(模块站号, 2) = DataGridView1.Rows(6).Cells(1).Value
            扩展参数_AD死区(模块站号, 3) = DataGridView1.Rows(7).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(8).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(9).Cells(1).Value
        ElseIf ComboBox1.Text = "E6TEMP-TC" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_AD滤波(模块站号, 4) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_AD滤波(模块站号, 5) = DataGridView1.Rows(5).Cells(1).Value
            扩展参数_AD死区(模块站号, 0) = DataGridView1.Rows(6).Cells(1).Value
            扩展参数_AD死区(模块站号, 1) = DataGridView1.Rows(7).Cells(1).Value
            扩展参数_AD死区(模块站号, 2) = DataGridView1.Rows(8).Cells(1).Value
            扩展参数_AD死区(模块站号, 3) = DataGridView1.Rows(9).Cells(1).Value
            扩展参数_AD死区(模块站号, 4) = DataGridView1.Rows(10).Cells(1).Value
            扩展参数_AD死区(模块站号, 5) = DataGridView1.Rows(11).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(12).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(13).Cells(1).Value
        ElseIf ComboBox1.Text = "E4TEMP-NT" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(5).Cells(1).Value
        ElseIf ComboBox1.Text = "E8TEMP-NT" Then
            扩展参数_AD滤波(模块站号, 0) = DataGridView1.Rows(0).Cells(1).Value
            扩展参数_AD滤波(模块站号, 1) = DataGridView1.Rows(1).Cells(1).Value
            扩展参数_AD滤波(模块站号, 2) = DataGridView1.Rows(2).Cells(1).Value
            扩展参数_AD滤波(模块站号, 3) = DataGridView1.Rows(3).Cells(1).Value
            扩展参数_AD滤波(模块站号, 4) = DataGridView1.Rows(4).Cells(1).Value
            扩展参数_AD滤波(模块站号, 5) = DataGridView1.Rows(5).Cells(1).Value
            扩展参数_AD滤波(模块站号, 6) = DataGridView1.Rows(6).Cells(1).Value
            扩展参数_AD滤波(模块站号, 7) = DataGridView1.Rows(7).Cells(1).Value
            扩展参数_模块地址D(模块站号, 0) = DataGridView1.Rows(8).Cells(1).Value
            扩展参数_模块地址D(模块站号, 1) = DataGridView1.Rows(9).Cells(1).Value
        End If

        ' The last row is always taken as the timeout, whatever the model and even for an
        ' unmatched one. With the E4AD layout and six rows, row 5 supplies 通讯超时时间.
        If DataGridView1.RowCount <> 0 Then
            通讯超时时间(模块站号) = DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value
        End If
    End Sub

    ''' <summary>
    ''' Disabling the timer here makes the note clear only once; no further ticks come until Button3
    ''' enables it again.
    ''' </summary>
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        Label2.Text = ""
        Timer6.Enabled = False
    End Sub

    Private Sub 参数下载()
        ' Received text starts empty for this download.
        Indata = ""
        ' Only the RS232 link is handled; for any other status text the method does nothing
        ' further.
        If ToolStripStatusLabel3.Text = "RS232" Then
            If SerialPort1.IsOpen = False Then
                SerialPort1.PortName = "COM" & 串口号
                ' A threshold of 1 raises DataReceived for every byte that arrives.
                SerialPort1.ReceivedBytesThreshold = 1
            Else
                ' An open port is closed before PortName is set, since SerialPort does not allow
                ' the name to change while open; it is reopened below.
                SerialPort1.Close()
                SerialPort1.PortName = "COM" & 串口号
                SerialPort1.ReceivedBytesThreshold = 1
            End If
            ToolStripProgressBar1.Value = 0
            ' This maximum is replaced below once the port is open and the download length is
            ' known.
            ToolStripProgressBar1.Maximum = 2
            通讯波特率 = 设置通讯波特率
            SerialPort1.BaudRate = 设置通讯波特率
            Try
                If SerialPort1.IsOpen = False Then
                    SerialPort1.Open()
                End If
                Randomize()
                If SerialPort1.IsOpen Then
                    ' ReDim gives a fresh 513-byte buffer (indices 0 to 512), but only byte 0 is
                    ' set and sent here.
                    ReDim outdata(512)
                    outdata(0) = &H5

                    Try
                        通讯测试 = True
                        波特率切换中 = False
                        通讯测试次数 = 0
                        ' All transfer state is set before the byte is written, so it is already
                        ' in place for Timer3 and for any reply.
                        Timer3.Enabled = True
                        上一次发送个数 = 1
                        接收类型 = "参数下载"
                        正在通讯中 = True
                        ' The first frame is the fixed header followed by the first 120
                        ' characters of the download string. Mid returns the whole string when it
                        ' is shorter, and an empty download string leaves only the header.
                        发送数据 = "FFE00003C" & Mid(下载数据, 1, 120)
                        ' Len / 120 is a Double, rounded to Integer when assigned. Len 250 gives
                        ' 250 Mod 120 = 10, so 2.08 + 3 = 5.08 and Maximum 5; Len 240 divides
                        ' evenly, giving 2 + 2 = 4; an empty download string gives 0 + 2 = 2.
                        If (Len(下载数据) Mod 120) <> 0 Then
                            ToolStripProgressBar1.Maximum = (Len(下载数据) / 120) + 3
                        Else
                            ToolStripProgressBar1.Maximum = (Len(下载数据) / 120) + 2
                        End If
                        已发送数据个数 = 120
                        再接收一次完成 = False
                        发送完成 = False
                        已发送次数 = 0
                        ' Reset and then advanced by one, so the first frame counts as the first
                        ' step.
                        ToolStripProgressBar1.Value = 0
                        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
                        ' Only the single byte 0x05 is written now; 发送数据 is not written here.
                        SerialPort1.Write(outdata, 0, 1)
                    Catch ex As Exception
                        ' An exception during setup or the write is shown, leaving the port open.
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            Catch ex As Exception
                ' If opening or setup fails, the progress bar returns to zero and the exception
                ' text is shown.
                ToolStripProgressBar1.Value = 0
                MessageBox.Show(ex.Message)
            End Try
        End If

    End Sub
End Class
