' Builds a summary tree of the controller and expansion-module settings in TreeView2 and checks
' them on the way. 信息显示 reads each expansion slot's text from the second top-level node of
' TreeView1 twice. The first pass counts modules by family and gives each X/Y module its base
' offsets. The second pass lists each module's type, address ranges, D registers, M fault relays
' and timeout. Clashing registers are found through running strings of the D and M addresses
' already claimed, and any problem lands in an error list shown as the last node. When there are
' no errors and 参数下载状态 is set, the flag is cleared and 参数下载 runs.
Imports System.Windows
Imports System.IO.Ports
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    '*********************************************************************
    '作用：参数在主框中的显示
    '*********************************************************************
    Private Sub 信息显示()
        Dim jj As Integer                           'IO扩展模块个数，之后用作地址
        Dim jj1 As Integer = 0                      '扩展输入X总点数
        Dim kk As Integer = 0                       '扩展输出Y总点数
        ' Counts 8-point groups, not points: an 08 module adds 1 and a 16 module adds 2, so each
        ' module's base group is the total before it.
        Dim jj2 As Byte                             'X基地址累计
        Dim kk2 As Byte                             'Y基地址累计
        Dim dd1 As Byte                             '0没有冲突，1，模块寄存器冲突
        Dim 错误个数 As Byte                            '检测错误个数
        Dim X() As String                           '检测错误信息
        Dim QQ() As Byte                            '扩展模块占用空间中,X基地址
        Dim WW() As Byte                            '扩展模块占用空间中,Y基地址
        Dim NN() As Byte                            '每个模块X占用数量
        Dim MM() As Byte                            '每个模块Y占用数量
        Dim SS0 As String                           '模块类型
        ' Slot index for both passes; it also indexes QQ, WW, NN, MM and the per-module tree
        ' children.
        Dim ii As Byte                              '
        ' Holds the position of the first space in a slot's text, then serves as the register
        ' offset in the clash loops.
        Dim ii1 As Byte                             '
        ' These five counters tally weighing and temperature modules per family in the first pass
        ' and are compared with the RY_ maximums at the end.
        Dim WT_HWCNT As Integer
        Dim WT_CSWCNT As Integer
        Dim TEMP_PTWCNT As Integer
        Dim TEMP_TCWCNT As Integer
        Dim TEMP_NTWCNT As Integer
        Dim CC01 As String                          '已占用的数据寄存器D
        Dim CC02 As String                          '模块类型
        Dim TT01 As String                          '已占用的继电器M
        Dim YY02 As Integer                         '模拟量扩展个数
        ' Number of slots found configured in the first pass; it also bounds the second pass.
        Dim YY03 As Byte                            '设置的模块个数
        Dim YY04 As Integer                         'IO扩展个数
        Dim YY05 As Integer                         '临时变量
        ' Child index, under the 扩展参数 node, of the node that per-module entries hang from.
        Dim YY07 As Byte
        ' Index of the current second-level node: 0 for 主机参数, then 1 for 扩展参数 once incremented.
        Dim TR0 As Integer = 0

        ' Sixteen entries, so slot indices 0 to 15 can hold base offsets and sizes.
        ReDim QQ(15)                                '扩展模块占用空间中,X基地址
        ReDim WW(15)                                '扩展模块占用空间中,Y基地址
        ReDim NN(15)                                '每个模块X占用数量
        ReDim MM(15)                                '每个模块Y占用数量
        ' Running lists of claimed D and M addresses, each entry followed by a space; they start
        ' empty on every call so clashes are only found within one summary.
        CC01 = ""
        TT01 = ""
        错误个数 = 0
        dd1 = 0         '0没有冲突，1，模块数据寄存器冲突
        ' Room for 32 error lines. 错误个数 indexes it.
        ReDim X(31)
        YY07 = 0

        ' The tree is cleared before BeginUpdate, so the rebuild starts from nothing and is
        ' painted once at EndUpdate.
        TreeView2.Nodes.Clear()                     '清树
        TreeView2.BeginUpdate()
        TreeView2.ImageIndex = 21
        TreeView2.Nodes.Add("标准配置（参数文件名-" & 设置文件名 & "）")
        TreeView2.SelectedImageIndex = 21
        TreeView2.Nodes.Item(0).Nodes.Add("主机参数")
        ' TR0 is still 0 here and points at 主机参数; after the increment it points at the 扩展参数 node
        ' added next.
        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("扩展通讯波特率：" & ComboBox2.Text)
        TR0 += 1
        TreeView2.Nodes.Item(0).Nodes.Add("扩展参数")

        YY03 = 0
        jj = 0
        YY04 = 0
        YY02 = 0
        WT_CSWCNT = 0

        ' The combo text is taken as the slot count, so slots 0 to count-1 under TreeView1's
        ' second top-level node are read.
        For ii = 0 To ComboBox3.Text - 1
            If InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "未设置") = 0 Then
                YY03 += 1
                ' The X/Y test runs before the analog and other tests, so any text containing X or
                ' Y counts as an I/O module. A text that contains X or Y but matches none of the
                ' six names below is still counted and its points added, but gets no base offset.
                If InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "X") <> 0 Or InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "Y") <> 0 Then
                    jj += 1
                    If InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "X") <> 0 Then
                        ' Takes the two characters just before the first X as the point count,
                        ' e.g. "E08X08Y" gives "08", which adds 8 to jj1.
                        jj1 += Mid(TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "X") - 2, 2)
                    End If
                    If InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "Y") <> 0 Then
                        kk += Mid(TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "Y") - 2, 2)
                    End If
                    ' When the text has no space, InStr gives 0 and Mid from position 1 takes the
                    ' whole text as the type.
                    ii1 = InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, " ")
                    SS0 = Mid(TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, ii1 + 1, Len(TreeView1.Nodes.Item(1).Nodes.Item(ii).Text) - ii1)

                    If SS0 = "E08X" Then
                        ' Each branch stores the running X and Y bases first and then advances
                        ' them by the module's size. For example, slots E16X, E08X08Y, E08Y get QQ
                        ' 0, 2, 3 and WW 0, 0, 1.
                        QQ(ii) = jj2
                        WW(ii) = kk2
                        jj2 += 1
                        kk2 += 0
                        NN(ii) = 1
                        MM(ii) = 0
                    ElseIf SS0 = "E16X" Then
                        QQ(ii) = jj2
                        WW(ii) = kk2
                        jj2 += 2
                        kk2 += 0
                        NN(ii) = 2
                        MM(ii) = 0
                    ElseIf SS0 = "E08Y" Then
                        QQ(ii) = jj2
                        WW(ii) = kk2
                        jj2 += 0
                        kk2 += 1
                        NN(ii) = 0
                        MM(ii) = 1
                    ElseIf SS0 = "E16Y" Then
                        QQ(ii) = jj2
                        WW(ii) = kk2
                        jj2 += 0
                        kk2 += 2
                        NN(ii) = 0
                        MM(ii) = 2
                    ElseIf SS0 = "E08X08Y" Then
                        QQ(ii) = jj2
                        WW(ii) = kk2
                        jj2 += 1
                        kk2 += 1
                        NN(ii) = 1
                        MM(ii) = 1
                    ElseIf SS0 = "E16X16Y" Then
                        QQ(ii) = jj2
                        WW(ii) = kk2
                        jj2 += 2
                        kk2 += 2

                        NN(ii) = 2
                        MM(ii) = 2
                    End If
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "AD") <> 0 Or InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "DA") <> 0 Then
                    YY02 += 1
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "WT-H") <> 0 Then
                    WT_HWCNT += 1
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "WT-CS") <> 0 Then
                    WT_CSWCNT += 1
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "TEMP-PT") <> 0 Then
                    TEMP_PTWCNT += 1
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "TEMP-TC") <> 0 Then
                    TEMP_TCWCNT += 1
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "TEMP-NT") <> 0 Then
                    TEMP_NTWCNT += 1
                End If
            Else
                ' At this point the tree holds only the root, 主机参数 with the baud rate, and an
                ' empty 扩展参数 node.
                MsgBox("请配置好各模块参数再查看", MsgBoxStyle.Critical + MsgBoxStyle.Question + vbDefaultButton2, "参数出错")
                ' This jumps past every check and the download. 错误个数 is still 0 here, so the
                ' final error box is not shown on top of this one, but the partial tree is still
                ' expanded.
                GoTo 200
            End If
        Next ii
        ' jj is saved into YY04 here because it is reused right after as an address.
        If jj <> 0 Then
            YY04 = jj
            '总扩展后X
            TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("IO扩展个数：" & YY04 & "个，最大配置：" & RY_IOSUM & "个")
            ' The last X address is 100 plus DEC_to_OCT of the point total minus one. It is
            ' compared with 377 (337 + 40), the top address named in the message.
            jj = 100 + DEC_to_OCT(jj1 - 1)
            If jj > 337 + 40 Then
                X(错误个数) = "、扩展X的范围超出了X377：X" & jj
                错误个数 += 1
            End If
            ' The range is nested under child 0 of 扩展参数, the IO count node added just above.
            TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(0).Nodes.Add("扩展输入X：" & jj1 & "点,X100-X" & jj)
            '总扩展后Y
            jj = 100 + DEC_to_OCT(kk - 1)
            If jj > 337 + 40 Then
                X(错误个数) = "、扩展Y的范围超出了Y377：Y" & jj
                错误个数 += 1
            End If
            TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(0).Nodes.Add("扩展输入Y：" & kk & "点,Y100-Y" & jj)
        Else
            ' Either branch adds exactly one node at child index 0, so the seven count nodes
            ' always sit at indices 0 to 6.
            TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("IO扩展个数：0个，最大配置：" & RY_IOSUM & "个")
        End If

        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("模拟量扩展个数：" & YY02 & "个，最大配置：" & RY_ADDASUM & "个")
        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("称重WT-H扩展个数：" & WT_HWCNT & "个，最大配置：" & RY_WT_HSUM & "个")
        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("称重WT-CS扩展个数：" & WT_CSWCNT & "个，最大配置：" & RY_WT_CSSUM & "个")


        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("温度TEMP-PT扩展个数：" & TEMP_PTWCNT & "个，最大配置：" & RY_TEMP_PTSUM & "个")
        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("温度TEMP-TC扩展个数：" & TEMP_TCWCNT & "个，最大配置：" & RY_TEMP_TCSUM & "个")
        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("温度TEMP-NT扩展个数：" & TEMP_NTWCNT & "个，最大配置：" & RY_TEMP_NTSUM & "个")


        ' This is child 7 of 扩展参数 (IO, analog, WT-H, WT-CS, three TEMP families, then this one).
        ' YY07 = 7 below relies on that.
        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("扩展个数：" & ComboBox3.Text & "个（已配置参数:" & YY03 & "个)")
        YY07 = 7 '申明一个扩展标号
        For ii = 0 To YY03 - 1

            If InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "未设置") = 0 Then
                ' Takes the text from the first "E" to the end, e.g. "... E4AD" gives "E4AD". This
                ' differs from the first pass, which cut after the first space.
                CC02 = Mid(TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "E"), Len(TreeView1.Nodes.Item(1).Nodes.Item(ii).Text) - (InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "E") - 1))
                If InStr(1, CC02, "X") <> 0 Or InStr(1, CC02, "Y") <> 0 Then
                    ' Each slot adds exactly one type node, in slot order, so the later
                    ' Nodes.Item(ii) finds this slot's node by its slot index.
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Add("扩展" & ii & "号类型：" & CC02)

                    If InStr(1, CC02, "X") <> 0 Then
                        ' Start and end come from the base group times 8 and from (base + groups)
                        ' × 8 − 1. E.g. QQ = 2 and NN = 1 give DEC_to_OCT(16) and DEC_to_OCT(23),
                        ' each plus 100.
                        jj = 100 + DEC_to_OCT(QQ(ii) * 8)
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("地址范围：X" & jj & "-X" & 100 + DEC_to_OCT((QQ(ii) + NN(ii)) * 8 - 1))
                    End If
                    If InStr(1, CC02, "Y") <> 0 Then
                        jj = 100 + DEC_to_OCT(WW(ii) * 8)
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("地址范围：Y" & jj & "-Y" & 100 + DEC_to_OCT((WW(ii) + MM(ii)) * 8 - 1))
                    End If

                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "AD") <> 0 Or InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "DA") <> 0 Then
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Add("扩展" & ii & "号类型：" & CC02)

                    ' Column 0 of 扩展参数_模块地址D is the start D address as text. An empty string means
                    ' 0; any other text is converted to Integer implicitly.
                    If 扩展参数_模块地址D(ii, 0) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 0)
                    If CC02 = "E4AD" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("AD数据寄存器：D" & jj & "-D" & jj + 3)
                        ' YY05 is the last offset, so the clash loop covers jj to jj+YY05, the
                        ' same range shown in the node.
                        YY05 = 3
                    ElseIf CC02 = "E4AD2DA" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("AD数据寄存器：D" & jj & "-D" & jj + 3)
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("DA数据寄存器：D" & jj + 4 & "-D" & jj + 5)
                        YY05 = 5
                    ElseIf CC02 = "E4AD4DA" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("AD数据寄存器：D" & jj & "-D" & jj + 3)
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("DA数据寄存器：D" & jj + 4 & "-D" & jj + 7)
                        YY05 = 7
                    ElseIf CC02 = "E8AD" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("AD数据寄存器：D" & jj & "-D" & jj + 7)
                        YY05 = 7
                    ElseIf CC02 = "E2DA" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("DA数据寄存器：D" & jj & "-D" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4DA" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("DA数据寄存器：D" & jj & "-D" & jj + 3)
                        YY05 = 3
                    End If
                    dd1 = 0
                    ' Each register is checked against CC01 and then appended to it. For example,
                    ' slot 0 E4AD at D100 claims D100 to D103, so slot 1 E2DA at D102 finds D102
                    ' and is flagged. CC01 is shared by analog, weighing and temperature modules,
                    ' so clashes across families are caught too.
                    For ii1 = 0 To YY05
                        If InStr(1, CC01, "D" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        CC01 = CC01 & "D" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        ' The error names the later slot, the one whose registers were already
                        ' claimed.
                        X(错误个数) = "、" & ii & "号模块数据寄存器D与其它模块重复；"
                        错误个数 += 1
                    End If
                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "WT-H") <> 0 Then
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Add("扩展" & ii & "号类型：" & CC02)

                    '扩展点设置  名称1  打印   
                    If 扩展参数_模块地址D(ii, 0) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 0)
                    ' Weighing modules use two address columns: column 0 for D data registers,
                    ' four per channel, and column 1 for M fault relays, one per channel.
                    If CC02 = "E2WT-H" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E4WT-H" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 7)
                        YY05 = 7
                    End If
                    dd1 = 0
                    For ii1 = 0 To YY05
                        If InStr(1, CC01, "D" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        CC01 = CC01 & "D" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        X(错误个数) = "、" & ii & "号模块数据寄存器D与其它模块重复；"
                        错误个数 += 1
                    End If

                    '扩展点设置   名称2  打印

                    If 扩展参数_模块地址D(ii, 1) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 1)
                    ' Column 1 holds the start M address; fault relays go into TT01, a separate
                    ' list from CC01, so equal D and M numbers never clash.
                    If CC02 = "E2WT-H" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4WT-H" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 3)
                        YY05 = 3
                    End If
                    dd1 = 0
                    For ii1 = 0 To YY05
                        ' Same substring check as for D, but against the M list kept across all
                        ' weighing and temperature modules.
                        If InStr(1, TT01, "M" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        TT01 = TT01 & "M" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        X(错误个数) = "、" & ii & "号模块故障继电器与其它模块重复；"
                        错误个数 += 1
                    End If

                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "WT-CS") <> 0 Then
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Add("扩展" & ii & "号类型：" & CC02)


                    '扩展点设置  名称1  打印
                    If 扩展参数_模块地址D(ii, 0) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 0)
                    ' WT-CS uses the same layout as WT-H: four D per channel from column 0 and one
                    ' M per channel from column 1.
                    If CC02 = "E2WT-CS" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E4WT-CS" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 7)
                        YY05 = 7
                    End If
                    dd1 = 0
                    For ii1 = 0 To YY05
                        If InStr(1, CC01, "D" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        CC01 = CC01 & "D" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        X(错误个数) = "、" & ii & "号模块数据寄存器D与其它模块重复；"
                        错误个数 += 1
                    End If


                    '扩展点设置   名称2  打印
                    If 扩展参数_模块地址D(ii, 1) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 1)
                    If CC02 = "E2WT-CS" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4WT-CS" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 3)
                        YY05 = 3
                    End If
                    dd1 = 0
                    For ii1 = 0 To YY05
                        If InStr(1, TT01, "M" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        TT01 = TT01 & "M" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        X(错误个数) = "、" & ii & "号模块故障继电器与其它模块重复；"
                        错误个数 += 1
                    End If

                ElseIf InStr(1, TreeView1.Nodes.Item(1).Nodes.Item(ii).Text, "TEMP") <> 0 Then
                    ' This branch matches any text containing TEMP, so all three temperature
                    ' families share it. The digit after E sets the channels: 2, 4, 6 or 8 D
                    ' registers and as many M relays.
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Add("扩展" & ii & "号类型：" & CC02)

                    '扩展点设置  名称1  打印
                    If 扩展参数_模块地址D(ii, 0) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 0)
                    If CC02 = "E2TEMP-PT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4TEMP-PT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E6TEMP-PT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 5)
                        YY05 = 5
                    ElseIf CC02 = "E2TEMP-TC" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4TEMP-TC" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E6TEMP-TC" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 5)
                        YY05 = 5
                    ElseIf CC02 = "E4TEMP-NT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E8TEMP-NT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("数据寄存器：D" & jj & "-D" & jj + 7)
                        YY05 = 7
                    End If
                    dd1 = 0
                    For ii1 = 0 To YY05
                        If InStr(1, CC01, "D" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        CC01 = CC01 & "D" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        X(错误个数) = "、" & ii & "号模块数据寄存器D与其它模块重复；"
                        错误个数 += 1
                    End If


                    '扩展点设置   名称2  打印
                    If 扩展参数_模块地址D(ii, 1) = "" Then jj = 0 Else jj = 扩展参数_模块地址D(ii, 1)
                    ' The M ranges mirror the D sizes above, one fault relay per channel.
                    If CC02 = "E2TEMP-PT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4TEMP-PT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E6TEMP-PT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 5)
                        YY05 = 5
                    ElseIf CC02 = "E2TEMP-TC" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 1)
                        YY05 = 1
                    ElseIf CC02 = "E4TEMP-TC" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E6TEMP-TC" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 5)
                        YY05 = 5
                    ElseIf CC02 = "E4TEMP-NT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 3)
                        YY05 = 3
                    ElseIf CC02 = "E8TEMP-NT" Then
                        TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("故障：M" & jj & "-M" & jj + 7)
                        YY05 = 7
                    End If
                    dd1 = 0
                    For ii1 = 0 To YY05
                        If InStr(1, TT01, "M" & DATALEN((jj + ii1), 4)) <> 0 Then dd1 = 1
                        TT01 = TT01 & "M" & DATALEN((jj + ii1), 4) & " "
                    Next ii1
                    If dd1 = 1 Then
                        X(错误个数) = "、" & ii & "号模块故障继电器与其它模块重复；"
                        错误个数 += 1
                    End If
                End If
                '通讯超时
                If 通讯超时时间(ii) < 2 Then
                    ' A stored timeout below 2 is shown as 10 ms; any other value is shown as
                    ' stored. This node always comes after the slot's type-specific nodes.
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("通讯超时（ms）：10")  '扩展点设置
                Else
                    TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Item(ii).Nodes.Add("通讯超时（ms）：" & 通讯超时时间(ii))  '扩展点设置
                End If
            End If
        Next ii
        ' This compares against the combo text as a number. Any unset slot already left the method
        ' through the GoTo 200 above.
        If YY03 <> ComboBox3.Text Then
            X(错误个数) = "、扩展模块功能没有设置完成；"
            错误个数 += 1
        End If

        ' Each family total from the first pass is compared with its RY_ maximum; reaching the
        ' maximum exactly is allowed.
        If YY04 > RY_IOSUM Then
            X(错误个数) = "、超出已开启的IO扩展总数：最大" & RY_IOSUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        If YY02 > RY_ADDASUM Then
            X(错误个数) = "、超出已开启的模拟量扩展总数：最大" & RY_ADDASUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        If WT_HWCNT > RY_WT_HSUM Then
            X(错误个数) = "、超出已开启的称重WT-H总数：最大" & RY_WT_HSUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        If WT_CSWCNT > RY_WT_CSSUM Then
            X(错误个数) = "、超出已开启的称重WT-CS总数：最大" & RY_WT_CSSUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        If TEMP_PTWCNT > RY_TEMP_PTSUM Then
            X(错误个数) = "、超出已开启的温度TEMP-PT总数：最大" & RY_TEMP_PTSUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        If TEMP_TCWCNT > RY_TEMP_TCSUM Then
            X(错误个数) = "、超出已开启的温度TEMP-TC总数：最大" & RY_TEMP_TCSUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        If TEMP_NTWCNT > RY_TEMP_NTSUM Then
            X(错误个数) = "、超出已开启的温度TEMP-NT总数：最大" & RY_TEMP_NTSUM & "个；"
            错误个数 = 错误个数 + 1
        End If
        ' On errors the info group box and TreeView2 are shown, the other two group boxes are
        ' hidden, and TreeView1's selection moves to its first top-level node.
        If 错误个数 <> 0 Then
            GroupBox3.Text = "信息"
            GroupBox3.Visible = True
            GroupBox2.Visible = False
            GroupBox4.Visible = False
            TreeView2.Visible = True
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
            ' 7 becomes 8, the index of the error node about to be added as the ninth child of
            ' 扩展参数.
            YY07 = YY07 + 1
            TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("检测错误：" & 错误个数 & "个")
            For ii = 0 To 错误个数 - 1
                ' Each stored message starts with "、", so the lines read "1、…", "2、…" and so on.
                TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Item(YY07).Nodes.Add(ii + 1 & X(ii))
            Next ii
        Else
            ' The download runs only when no error was found; clearing the flag first means a
            ' later refresh does not start it again unless the flag is set anew.
            TreeView2.Nodes.Item(0).Nodes.Item(TR0).Nodes.Add("检测错误：0")
            If 参数下载状态 = True Then
                参数下载状态 = False
                参数下载()
            End If

        End If
200:
        ' The normal path and the GoTo 200 path both arrive here, so BeginUpdate is always matched
        ' by EndUpdate and the tree repaints.
        TreeView2.EndUpdate()
        '展开所有子节点',提高用户使用体验
        For i As Integer = 0 To TreeView2.Nodes.Count - 1         '遍历每个树节点
            ' TreeView2 has a single top-level node here, so ExpandAll opens the whole summary.
            TreeView2.Nodes(i).ExpandAll()
        Next

        If 错误个数 <> 0 Then
            ' The box appears only after the tree is repainted and expanded, so the error list is
            ' already visible behind it.
            MsgBox("有出错的参数项，请改正！", MsgBoxStyle.Critical + MsgBoxStyle.Question + vbDefaultButton2, "参数出错")
        End If
    End Sub




End Class
