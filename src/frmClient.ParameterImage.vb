' Builds a parameter image for up to 16 expansion modules from the module list in TreeView1 and
' the per-module settings arrays, then turns it into a hex string in 下载数据. Each module node is
' classified by substrings of its text, and its 32-byte row in 拓展参数 is filled with a family code,
' running I/O offsets or address bytes, per-type size values, filter and dead-band bytes and a
' timeout. After the user confirms, a header is put in front of the rows, then a checksum and a
' byte count. The length is checked before 参数下载状态 is raised and 信息显示 is called. The digital
' offsets CH_add and yx_add depend on module order, so rows must be filled from index 0 upward.
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click handler for the parameter write menu item. Rows are filled only up to ComboBox3's
    ''' count, which must be numeric and at most 16, or indexing the 16-row table fails. The counter
    ''' resets and the table building happen before the confirmation prompt, whatever the user
    ''' answers there.
    ''' </summary>
    Private Sub 参数写入ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 参数写入ToolStripMenuItem.Click
        ' X is reused in turn as the space position, loop index, speed code, last byte index and
        ' length remainder, so its value only holds until the next step that sets it.
        Dim X, I As Integer
        Dim StrA, StrB As String
        ' Reused: first as the low nibble when packing TEMP-TC dead-band pairs, later as the
        ' running byte sum for the checksum.
        Dim tempLng As ULong
        ' Running offsets given to digital modules: the 08 types add 1 and the 16 types add 2,
        ' CH_add for the X part and yx_add for the Y part. Both are Byte.
        Dim CH_add, yx_add As Byte
        ' One row per module and 32 byte columns per row: column 1 family code, 2 to 5 offsets or
        ' address bytes, 6 timeout, 12 to 15 dead band, 16 and 17 per-type constants, 18 onward
        ' filters, 24 to 26 packed TEMP-TC pairs.
        Dim 拓展参数(,) As Byte

        tempLng = 0
        通讯超时次数 = 0 '清零通讯超时次数
        通讯测试次数 = 0 '清零通讯测试次 
        ' ReDim zero-fills all 16×32 bytes, so skipped nodes and columns this code never sets,
        ' such as 7 to 11 and 27 to 31, go out as zero.
        ReDim 拓展参数(15, 31)
        ' Offsets are given out in list order: each digital row first records the current CH_add
        ' and yx_add, then the counter advances, so the row holds its starting offset.
        CH_add = 0
        yx_add = 0

        'AD数据
        For I = 0 To ComboBox3.Text - 1
            ' Any text without 未设置 is processed. A text matching none of the families below still
            ' gets a timeout in column 6 but otherwise stays zero.
            If InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "未设置") = 0 Then

                ' This test comes first, so any node text containing X or Y lands in the digital
                ' branch, even if it also contains AD or TEMP. Column 1 = 0 marks this family.
                If (InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "X") <> 0) Or (InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "Y") <> 0) Then
                    拓展参数(I, 1) = 0
                    X = InStr(1, TreeView1.Nodes(1).Nodes(I).Text, " ")
                    ' Takes everything after the first space. With no space, InStr gives 0 and the
                    ' whole text is used, e.g. "3 E16X" gives "E16X" while "E16X" alone also gives
                    ' "E16X".
                    StrA = Mid(TreeView1.Nodes(1).Nodes(I).Text, X + 1, Len(TreeView1.Nodes(1).Nodes(I).Text) - X)
                    If StrA = "E08X" Then '0000-0000，8X
                        拓展参数(I, 2) = CH_add
                        拓展参数(I, 3) = yx_add
                        ' Example: E16X in slot 0 records 0 and moves CH_add to 2, then an E08X in
                        ' slot 1 records 2 and leaves CH_add at 3.
                        CH_add = CH_add + 1
                        拓展参数(I, 0) = 4
                        拓展参数(I, 16) = 1
                        拓展参数(I, 17) = 0
                        ' Two filter bytes, columns 18 and 19, with 10 used for a blank setting. A
                        ' non-blank string is converted to Byte implicitly, so it must be a number
                        ' from 0 to 255.
                        For X = 0 To 1
                            If 扩展参数_输入X滤波(I, X) <> "" Then
                                拓展参数(I, X + 18) = 扩展参数_输入X滤波(I, X)
                            Else
                                拓展参数(I, X + 18) = 10
                            End If
                        Next X
                    ElseIf StrA = "E16X" Then '0000-0000，16X
                        拓展参数(I, 2) = CH_add
                        拓展参数(I, 3) = yx_add
                        ' A 16-input module takes two offset steps, and four filter bytes in
                        ' columns 18 to 21.
                        CH_add = CH_add + 2
                        拓展参数(I, 0) = 6
                        拓展参数(I, 16) = 2
                        拓展参数(I, 17) = 0
                        For X = 0 To 3
                            If 扩展参数_输入X滤波(I, X) <> "" Then
                                拓展参数(I, X + 18) = 扩展参数_输入X滤波(I, X)
                            Else
                                拓展参数(I, X + 18) = 10
                            End If
                        Next X
                    ElseIf StrA = "E08Y" Then 'E08Y
                        拓展参数(I, 2) = CH_add
                        拓展参数(I, 3) = yx_add
                        ' Output-only types set column 17 and advance only yx_add. They carry no
                        ' filter bytes.
                        yx_add = yx_add + 1
                        拓展参数(I, 0) = 2
                        拓展参数(I, 16) = 0
                        拓展参数(I, 17) = 1
                    ElseIf StrA = "E16Y" Then 'E16Y
                        拓展参数(I, 2) = CH_add
                        拓展参数(I, 3) = yx_add
                        yx_add = yx_add + 2
                        拓展参数(I, 0) = 2
                        拓展参数(I, 16) = 0
                        拓展参数(I, 17) = 2
                    ElseIf StrA = "E08X08Y" Then '0000-0000，8X8Y
                        拓展参数(I, 2) = CH_add
                        拓展参数(I, 3) = yx_add
                        ' Mixed types advance both offsets: by one here and by two for E16X16Y.
                        CH_add = CH_add + 1
                        yx_add = yx_add + 1
                        拓展参数(I, 0) = 4
                        拓展参数(I, 16) = 1
                        拓展参数(I, 17) = 1
                        For X = 0 To 1
                            If 扩展参数_输入X滤波(I, X) <> "" Then
                                拓展参数(I, X + 18) = 扩展参数_输入X滤波(I, X)
                            Else
                                拓展参数(I, X + 18) = 10
                            End If
                        Next X
                    ElseIf StrA = "E16X16Y" Then '0000-0000，16X16Y
                        拓展参数(I, 2) = CH_add
                        拓展参数(I, 3) = yx_add
                        CH_add = CH_add + 2
                        yx_add = yx_add + 2
                        拓展参数(I, 0) = 6
                        拓展参数(I, 16) = 2
                        拓展参数(I, 17) = 2
                        For X = 0 To 3
                            If 扩展参数_输入X滤波(I, X) <> "" Then
                                拓展参数(I, X + 18) = 扩展参数_输入X滤波(I, X)
                            Else
                                拓展参数(I, X + 18) = 10
                            End If
                        Next X
                    End If
                ElseIf (InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "AD") <> 0) Or (InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "DA") <> 0) Then
                    拓展参数(I, 1) = 1
                    ' Analog family, column 1 = 1. Here columns 2 and 3 hold the module address
                    ' instead of a running offset, and CH_add and yx_add are not changed.
                    X = InStr(1, TreeView1.Nodes(1).Nodes(I).Text, " ")
                    StrA = Mid(TreeView1.Nodes(1).Nodes(I).Text, X + 1, Len(TreeView1.Nodes(1).Nodes(I).Text) - X)
                    ' A blank address gives 0000. Otherwise it is converted to hex and padded,
                    ' e.g. 300 → 12C → 012C, giving column 2 = &H01 and column 3 = &H2C.
                    If 扩展参数_模块地址D(I, 0) = "" Then StrB = "0000" Else StrB = Hex(扩展参数_模块地址D(I, 0)) '第i个模块的地址
                    If Len(StrB) = 1 Then StrB = "000" & StrB '第i个模块的地址不足4位的,向前补0
                    If Len(StrB) = 2 Then StrB = "00" & StrB '第i个模块的地址不足4位的,向前补0
                    If Len(StrB) = 3 Then StrB = "0" & StrB '第i个模块的地址不足4位的,向前补0
                    ' Example: 70000 → 11170 → 1170, so column 2 = &H11 and column 3 = &H70.
                    If Len(StrB) >= 4 Then StrB = Microsoft.VisualBasic.Strings.Right(StrB, 4) '第i个模块的地址大于4位的,只取4位
                    拓展参数(I, 2) = "&H" & Mid(StrB, 1, 2)
                    拓展参数(I, 3) = "&H" & Mid(StrB, 3, 2)

                    ' The three AD variants share one layout and differ only in column 17: 0, then
                    ' 4 for E4AD2DA, 8 for E4AD4DA. Dead band uses columns 12 and 13 (default 0),
                    ' filters use 18 and 19 (default 22).
                    If StrA = "E4AD" Or StrA = "E4AD2DA" Or StrA = "E4AD4DA" Then '0000-0000    4XAD
                        For X = 0 To 1
                            If 扩展参数_AD死区(I, X) <> "" Then
                                拓展参数(I, X + 12) = 扩展参数_AD死区(I, X)
                            Else
                                拓展参数(I, X + 12) = 0
                            End If
                        Next X
                        拓展参数(I, 0) = 4
                        拓展参数(I, 16) = 8
                        If StrA = "E4AD2DA" Then
                            拓展参数(I, 17) = 4
                        ElseIf StrA = "E4AD4DA" Then
                            拓展参数(I, 17) = 8
                        Else
                            拓展参数(I, 17) = 0
                        End If
                        For X = 0 To 1
                            If 扩展参数_AD滤波(I, X) <> "" Then
                                拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                            Else
                                拓展参数(I, X + 18) = 22
                            End If
                        Next X
                    ElseIf StrA = "E8AD" Then '0000-0000    8XAD
                        ' E8AD uses four dead-band columns (12 to 15) and four filter columns (18
                        ' to 21), with the same defaults as the 4-channel form.
                        For X = 0 To 3
                            If 扩展参数_AD死区(I, X) <> "" Then
                                拓展参数(I, X + 12) = 扩展参数_AD死区(I, X)
                            Else
                                拓展参数(I, X + 12) = 0
                            End If
                        Next X
                        拓展参数(I, 0) = 6
                        拓展参数(I, 16) = 16
                        拓展参数(I, 17) = 0
                        For X = 0 To 3
                            If 扩展参数_AD滤波(I, X) <> "" Then
                                拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                            Else
                                拓展参数(I, X + 18) = 22
                            End If
                        Next X
                    ElseIf StrA = "E2DA" Then '0000-0000    2XDA
                        拓展参数(I, 0) = 2
                        拓展参数(I, 16) = 0
                        拓展参数(I, 17) = 4
                    ElseIf StrA = "E4DA" Then '0000-0000    4XDA
                        拓展参数(I, 0) = 2
                        拓展参数(I, 16) = 0
                        拓展参数(I, 17) = 8
                    End If
                ElseIf InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "WT") <> 0 Then

                    ' WT family. The first address is split into columns 2 and 3 as in the AD
                    ' branch, but DATALEN is asked for four characters instead of the manual
                    ' padding.
                    X = InStr(1, TreeView1.Nodes(1).Nodes(I).Text, " ")
                    StrA = Mid(TreeView1.Nodes(1).Nodes(I).Text, X + 1, Len(TreeView1.Nodes(1).Nodes(I).Text) - X)
                    If 扩展参数_模块地址D(I, 0) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 0)), 4) '第i个模块的地址
                    拓展参数(I, 2) = "&H" & Mid(StrB, 1, 2)
                    拓展参数(I, 3) = "&H" & Mid(StrB, 3, 2)

                    ' The -H and -CS variants also take a second address, from column 1 of
                    ' 扩展参数_模块地址D, into columns 4 and 5. A WT name with neither suffix gets only
                    ' columns 2 and 3, and its family code stays 0.
                    If InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "-H") <> 0 Then
                        拓展参数(I, 1) = 3
                        If 扩展参数_模块地址D(I, 1) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 1)), 4) '第i个模块的地址 '第i个模块的地址
                        拓展参数(I, 4) = "&H" & Mid(StrB, 1, 2)
                        拓展参数(I, 5) = "&H" & Mid(StrB, 3, 2)
                        If StrA = "E2WT-H" Then '0000-0000    2XWT-H
                            拓展参数(I, 0) = 4
                            拓展参数(I, 16) = 8
                            ' The filter default is 12 for -H modules, against 0 for -CS.
                            For X = 0 To 1
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 12
                                End If
                            Next X
                        ElseIf StrA = "E4WT-H" Then '0000-0000    4XWT-H
                            拓展参数(I, 0) = 6
                            拓展参数(I, 16) = 16
                            For X = 0 To 3
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 12
                                End If
                            Next X
                        End If
                        拓展参数(I, 17) = 0
                    ElseIf InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "-CS") <> 0 Then
                        拓展参数(I, 1) = 11
                        If 扩展参数_模块地址D(I, 1) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 1)), 4) '第i个模块的地址 '第i个模块的地址
                        拓展参数(I, 4) = "&H" & Mid(StrB, 1, 2)
                        拓展参数(I, 5) = "&H" & Mid(StrB, 3, 2)
                        ' Same column layout as -H with family code 11. Only the filter default
                        ' differs.
                        If StrA = "E2WT-CS" Then '0000-0000    2XWT-CS
                            拓展参数(I, 0) = 4
                            拓展参数(I, 16) = 8
                            For X = 0 To 1
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        ElseIf StrA = "E4WT-CS" Then '0000-0000    4XWT-CS
                            拓展参数(I, 0) = 6
                            拓展参数(I, 16) = 16
                            For X = 0 To 3
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        End If
                        拓展参数(I, 17) = 0
                    End If
                ElseIf InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "TEMP") <> 0 Then

                    ' TEMP family. It sets the first address and column 17 = 0 before picking the
                    ' sub-type. If none of -PT, -TC or -NT matches, column 1 stays 0.
                    X = InStr(1, TreeView1.Nodes(1).Nodes(I).Text, " ")
                    StrA = Mid(TreeView1.Nodes(1).Nodes(I).Text, X + 1, Len(TreeView1.Nodes(1).Nodes(I).Text) - X)
                    If 扩展参数_模块地址D(I, 0) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 0)), 4) '第i个模块的地址
                    拓展参数(I, 2) = "&H" & Mid(StrB, 1, 2)
                    拓展参数(I, 3) = "&H" & Mid(StrB, 3, 2)
                    拓展参数(I, 17) = 0
                    If InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "TEMP-PT") <> 0 Then
                        拓展参数(I, 1) = 2
                        If 扩展参数_模块地址D(I, 1) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 1)), 4) '第i个模块的地址
                        拓展参数(I, 4) = "&H" & Mid(StrB, 1, 2)
                        拓展参数(I, 5) = "&H" & Mid(StrB, 3, 2)
                        ' PT column 16 is 4, 8 or 12 for the 2, 4 or 6-channel forms, with one
                        ' filter byte per channel from column 18, default 0.
                        If StrA = "E2TEMP-PT" Then '0000-0000    2XTEMP-PT
                            拓展参数(I, 0) = 4
                            拓展参数(I, 16) = 4
                            For X = 0 To 1
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        ElseIf StrA = "E4TEMP-PT" Then '0000-0000    4XTEMP-PT
                            拓展参数(I, 0) = 6
                            拓展参数(I, 16) = 8
                            For X = 0 To 3
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        ElseIf StrA = "E6TEMP-PT" Then '0000-0000    6XTEMP-PT
                            拓展参数(I, 0) = 8
                            拓展参数(I, 16) = 12
                            For X = 0 To 5
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        End If
                    ElseIf InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "TEMP-TC") <> 0 Then
                        拓展参数(I, 1) = 10
                        If 扩展参数_模块地址D(I, 1) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 1)), 4) '第i个模块的地址
                        拓展参数(I, 4) = "&H" & Mid(StrB, 1, 2)
                        拓展参数(I, 5) = "&H" & Mid(StrB, 3, 2)
                        ' TC variants use column-0 values 9, 10 and 11, not the 4, 6, 8 used
                        ' elsewhere, and add packed dead-band bytes after the filters.
                        If StrA = "E2TEMP-TC" Then '0000-0000    2XTEMP-TC
                            拓展参数(I, 0) = 9
                            拓展参数(I, 16) = 4
                            For X = 0 To 1
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                            ' Each pair of dead-band settings is packed into one byte from column
                            ' 24. The even entry is the low nibble and the odd one is shifted into
                            ' the high nibble, e.g. 3 and 5 give (5<<4)+3 = 83 = &H53. The sum
                            ' must stay within 0 to 255, or CByte raises an overflow.
                            For X = 0 To 0
                                If 扩展参数_AD死区(I, X * 2) <> "" Then
                                    tempLng = 扩展参数_AD死区(I, X * 2)
                                Else
                                    tempLng = 0
                                End If
                                If 扩展参数_AD死区(I, X * 2 + 1) <> "" Then
                                    拓展参数(I, X + 24) = CByte((扩展参数_AD死区(I, X * 2 + 1) << 4) + tempLng)
                                Else
                                    拓展参数(I, X + 24) = CByte(tempLng)
                                End If
                            Next X
                        ElseIf StrA = "E4TEMP-TC" Then '0000-0000    4XTEMP-TC
                            拓展参数(I, 0) = 10
                            拓展参数(I, 16) = 8
                            For X = 0 To 3
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                            ' Four channels give two packed bytes, in columns 24 and 25.
                            For X = 0 To 1
                                If 扩展参数_AD死区(I, X * 2) <> "" Then
                                    tempLng = 扩展参数_AD死区(I, X * 2)
                                Else
                                    tempLng = 0
                                End If
                                If 扩展参数_AD死区(I, X * 2 + 1) <> "" Then
                                    拓展参数(I, X + 24) = CByte((扩展参数_AD死区(I, X * 2 + 1) << 4) + tempLng)
                                Else
                                    拓展参数(I, X + 24) = CByte(tempLng)
                                End If
                            Next X
                        ElseIf StrA = "E6TEMP-TC" Then '0000-0000    6XTEMP-TC
                            拓展参数(I, 0) = 11
                            拓展参数(I, 16) = 12
                            For X = 0 To 5
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                            ' Six channels give three packed bytes, in columns 24 to 26, directly
                            ' after the filters in 18 to 23.
                            For X = 0 To 2
                                If 扩展参数_AD死区(I, X * 2) <> "" Then
                                    tempLng = 扩展参数_AD死区(I, X * 2)
                                Else
                                    tempLng = 0
                                End If
                                If 扩展参数_AD死区(I, X * 2 + 1) <> "" Then
                                    拓展参数(I, X + 24) = CByte((扩展参数_AD死区(I, X * 2 + 1) << 4) + tempLng)
                                Else
                                    拓展参数(I, X + 24) = CByte(tempLng)
                                End If
                            Next X
                        End If
                    ElseIf InStr(1, TreeView1.Nodes(1).Nodes(I).Text, "TEMP-NT") <> 0 Then
                        拓展参数(I, 1) = 18
                        If 扩展参数_模块地址D(I, 1) = "" Then StrB = "0000" Else StrB = DATALEN(Hex(扩展参数_模块地址D(I, 1)), 4) '第i个模块的地址
                        拓展参数(I, 4) = "&H" & Mid(StrB, 1, 2)
                        拓展参数(I, 5) = "&H" & Mid(StrB, 3, 2)
                        ' NT family code 18. The 8-channel form fills filter columns 18 to 25,
                        ' which are the columns TC uses for packing.
                        If StrA = "E4TEMP-NT" Then '0000-0000    4XTEMP-NT
                            拓展参数(I, 0) = 6
                            拓展参数(I, 16) = 8
                            For X = 0 To 3
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        ElseIf StrA = "E8TEMP-NT" Then '0000-0000    8XTEMP-NT
                            拓展参数(I, 0) = 8
                            拓展参数(I, 16) = 16
                            For X = 0 To 7
                                If 扩展参数_AD滤波(I, X) <> "" Then
                                    拓展参数(I, X + 18) = 扩展参数_AD滤波(I, X)
                                Else
                                    拓展参数(I, X + 18) = 0
                                End If
                            Next X
                        End If

                    End If

                End If
                ' Column 6 gets the configured timeout when it is at least 2. Otherwise it gets
                ' the value from 通讯超时时间生成, so 0 and 1 are always replaced.
                If 通讯超时时间(I) < 2 Then
                    拓展参数(I, 6) = 通讯超时时间生成()
                Else
                    拓展参数(I, 6) = 通讯超时时间(I)
                End If
            End If
        Next I

        ' Answering No discards the table just built and leaves 下载数据 unchanged. The prompt also
        ' shows the current communication mode from the status bar.
        If MsgBox("准备执行扩展参数下载，请确认已将主板准备好再确定执行操作！" & vbNewLine & "通讯方式：" & ToolStripStatusLabel3.Text, vbYesNo + vbInformation + vbDefaultButton2, "参数下载") = vbYes Then

            ' The speed code is the rate divided by ten, e.g. 250Kbs → 25, sent as "19".
            If ComboBox2.Text = "20Kbs" Then
                X = 2
            ElseIf ComboBox2.Text = "50Kbs" Then
                X = 5
            ElseIf ComboBox2.Text = "100Kbs" Then
                X = 10
            ElseIf ComboBox2.Text = "250Kbs" Then
                X = 25
            ElseIf ComboBox2.Text = "500Kbs" Then
                X = 50
            ElseIf ComboBox2.Text = "600Kbs" Then
                X = 60
            ElseIf ComboBox2.Text = "1000Kbs" Then
                X = 100
            End If
            ' The header holds the module count, speed code, and total input and output offsets,
            ' followed by 28 zero bytes, 32 bytes like each row. The count comes from ComboBox3, so
            ' skipped modules are still counted.
            StrA = DATALEN(Hex(ComboBox3.Text), 2) & DATALEN(Hex(X), 2) '模块数量
            ' By this point CH_add and yx_add hold the totals over all digital modules, not the
            ' offset of the last one.
            StrA = StrA & DATALEN(Hex(CH_add), 2) & DATALEN(Hex(yx_add), 2) '输入输出点数
            For I = 4 To 31
                StrA = StrA & "00"
            Next I
            ' Rows go out in index order, row 0 first, 32 bytes each, for all 16 rows whatever
            ' ComboBox3 says.
            For I = 0 To 15
                For X = 0 To 31
                    StrA = StrA & DATALEN(Hex(拓展参数(I, X)), 2)
                Next X
            Next I

            ' X is the index of the last byte. With a 32-byte header plus 16×32 rows, 544 bytes in
            ' all, X is 543.
            X = Len(StrA) / 2 - 1
            tempLng = 0
            For I = 0 To X
                ' Adds every byte as an unsigned value, e.g. bytes 01 and 2C add 1 + 44 = 45.
                ' Header bytes count too.
                tempLng = tempLng + CDbl("&h" & Mid(StrA, I * 2 + 1, 2))
            Next I
            ' The sum is XORed with 朝右L, and the result takes the first four hex characters of
            ' 下载数据. The byte count X + 1 follows (544 → 0220), then the data.
            tempLng = tempLng Xor 朝右L

            下载数据 = DATALEN(Hex(tempLng), 4) & DATALEN(Hex(X + 1), 4) & StrA

            ' Each 16-bit word is four hex characters, so the total must divide by 4. With 4 + 4 +
            ' 1088 characters the length is 1096, which passes.
            X = Len(下载数据) Mod 4
            ' 下载数据 has already been overwritten even on error. Only the success path sets 参数下载状态
            ' and calls 信息显示.
            If X <> 0 Then
                MsgBox("数据出错！", vbCritical, "出错")
            Else
                参数下载状态 = True
                信息显示()
            End If
        End If
    End Sub


End Class
