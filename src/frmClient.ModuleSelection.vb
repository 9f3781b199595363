' Handles three selection lists on the client form: the number of slots, the module model of the
' current slot, and the bus speed. Choosing a model reads the slot number from Label1 and renames
' that slot's node under TreeView1.Nodes(1). It then rebuilds DataGridView1 with one labelled row
' per parameter of the model plus a timeout row. When the model differs from the previous one, it
' also blanks that slot's parameter array entries for the old model. The fields 上次模块型号 and 上次设置个数
' carry the previous model and its row count from one call to the next, so the clearing step must
' read them before they are overwritten at the end. Choosing a bus speed fills all 16 entries of
' 通讯超时时间 from 通讯超时时间生成 unless 文件提取中 is set.
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in four steps: update the slot label and 模块站号, rebuild the grid rows for the chosen
    ''' model, clear the old model's stored parameters if the model changed, then record the new
    ''' model and row count and call 参数显示.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim i As Byte
        ' n counts the model-specific rows, not including the timeout row. It stays 0 for a name
        ' no branch matches.
        Dim n As Byte = 0
        ' When 不取消 is True, the tree label, 模块站号 and 清除参数允许 are left as they were, but the grid is
        ' still rebuilt and the clearing step below still reads 清除参数允许.
        If 不取消 = False Then
            清除参数允许 = True
            ' A label starting with "模" names no slot, so no slot number is parsed from it.
            If Strings.Left(Label1.Text, 1) <> "模" Then
                ' A six-character label has a one-digit slot number at position 2. Any other
                ' length takes two characters from position 2, so slots 10 and up need the longer
                ' label. CByte throws if those characters are not numeric.
                If Len(Label1.Text) = 6 Then
                    ' For example, a six-character label whose second character is "3" gives i =
                    ' 3.
                    i = CByte(Mid(Label1.Text, 2, 1))
                Else
                    i = CByte(Mid(Label1.Text, 2, 2))
                End If
                If ComboBox1.Text = "" Then
                    ' The slot number is used directly as the child index under
                    ' TreeView1.Nodes(1), so that node must already exist. The ComboBox3 handler
                    ' creates these nodes.
                    TreeView1.Nodes.Item(1).Nodes.Item(i).Text = "#" & i & " 未设置模块"
                Else
                    TreeView1.Nodes.Item(1).Nodes.Item(i).Text = "#" & i & " " & ComboBox1.Text
                End If

                模块站号 = i
            End If

        End If

        ' Row 0 is removed RowCount times. The upper bound is read once when the loop starts, so
        ' the shrinking count does not cut the loop short.
        If DataGridView1.RowCount <> 0 Then
            For i = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows.RemoveAt(0)
            Next i
        End If

        ' The order of these tests decides the family. A name containing X or Y is treated as
        ' digital I/O even if it also contains AD, and a name matching no family gets no rows
        ' here.
        If InStr(1, ComboBox1.Text, "X") <> 0 Or InStr(1, ComboBox1.Text, "Y") <> 0 Then
            ' Each row holds the filter time shared by four inputs. Two rows cover eight inputs,
            ' and the output-only part of the model adds no rows.
            If ComboBox1.Text = "E08X08Y" Or ComboBox1.Text = "E08X" Then
                For i = 0 To 1
                    DataGridView1.Rows.Add()
                Next i
                DataGridView1.Rows(0).Cells(0).Value = "X0-X3滤波时间（ms)"
                DataGridView1.Rows(1).Cells(0).Value = "X4-X7滤波时间（ms)"

                n = 2
            ElseIf ComboBox1.Text = "E16X16Y" Or ComboBox1.Text = "E16X" Then
                For i = 0 To 3
                    DataGridView1.Rows.Add()
                Next i
                DataGridView1.Rows(0).Cells(0).Value = "X0-X3滤波时间（ms)"
                DataGridView1.Rows(1).Cells(0).Value = "X4-X7滤波时间（ms)"
                DataGridView1.Rows(2).Cells(0).Value = "X10-X13滤波时间（ms)"
                DataGridView1.Rows(3).Cells(0).Value = "X14-X17滤波时间（ms)"

                n = 4
            End If

        ElseIf InStr(1, ComboBox1.Text, "AD") <> 0 Or InStr(1, ComboBox1.Text, "DA") <> 0 Then
            ' These three models share one layout: two filter rows and two dead-zone rows, each
            ' covering a pair of channels, plus a D register row.
            If ComboBox1.Text = "E4AD" Or ComboBox1.Text = "E4AD2DA" Or ComboBox1.Text = "E4AD4DA" Then
                For i = 0 To 4
                    DataGridView1.Rows.Add()
                Next i
                DataGridView1.Rows(0).Cells(0).Value = "AD1-AD2滤波系数"
                DataGridView1.Rows(1).Cells(0).Value = "AD3-AD4滤波系数"
                DataGridView1.Rows(2).Cells(0).Value = "AD1-AD2死区范围"
                DataGridView1.Rows(3).Cells(0).Value = "AD3-AD4死区范围"
                DataGridView1.Rows(4).Cells(0).Value = "数据寄存器D"

                n = 5
            ElseIf ComboBox1.Text = "E8AD" Then
                For i = 0 To 8
                    DataGridView1.Rows.Add()
                Next i
                DataGridView1.Rows(0).Cells(0).Value = "AD1-AD2滤波系数"
                DataGridView1.Rows(1).Cells(0).Value = "AD3-AD4滤波系数"
                DataGridView1.Rows(2).Cells(0).Value = "AD5-AD6滤波系数"
                DataGridView1.Rows(3).Cells(0).Value = "AD7-AD8滤波系数"
                DataGridView1.Rows(4).Cells(0).Value = "AD1-AD2死区范围"
                DataGridView1.Rows(5).Cells(0).Value = "AD3-AD4死区范围"
                DataGridView1.Rows(6).Cells(0).Value = "AD5-AD6死区范围"
                DataGridView1.Rows(7).Cells(0).Value = "AD7-AD8死区范围"
                DataGridView1.Rows(8).Cells(0).Value = "数据寄存器D"

                n = 9
            Else
                ' Any other name containing AD or DA gets only the D register row, so n = 1.
                For i = 0 To 0
                    DataGridView1.Rows.Add()
                Next i
                DataGridView1.Rows(0).Cells(0).Value = "数据寄存器D"

                n = 1
            End If
        ElseIf InStr(1, ComboBox1.Text, "WT") <> 0 Then
            ' Weighing models split by suffix. "-H" and "-CS" variants build identical row
            ' layouts; only the exact names listed get rows.
            If InStr(1, ComboBox1.Text, "-H") <> 0 Then
                If ComboBox1.Text = "E2WT-H" Then
                    For i = 0 To 3
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "压力-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "压力-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(3).Cells(0).Value = "故障继电器M"

                    n = 4
                ElseIf ComboBox1.Text = "E4WT-H" Then
                    For i = 0 To 5
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "压力-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "压力-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "压力-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "压力-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(5).Cells(0).Value = "故障继电器M"

                    n = 6
                End If
            ElseIf InStr(1, ComboBox1.Text, "-CS") <> 0 Then
                If ComboBox1.Text = "E2WT-CS" Then
                    For i = 0 To 3
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "压力-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "压力-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(3).Cells(0).Value = "故障继电器M"

                    n = 4
                ElseIf ComboBox1.Text = "E4WT-CS" Then
                    For i = 0 To 5
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "压力-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "压力-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "压力-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "压力-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(5).Cells(0).Value = "故障继电器M"

                    n = 6
                End If
            End If
        ElseIf InStr(1, ComboBox1.Text, "TEMP") <> 0 Then
            ' The last two characters pick the sensor type. For example, "E4TEMP-NT" ends in "NT".
            If Strings.Right(ComboBox1.Text, 2) = "PT" Then
                If ComboBox1.Text = "E2TEMP-PT" Then
                    For i = 0 To 3
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "PT100-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "PT100-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(3).Cells(0).Value = "故障继电器M"

                    n = 4
                ElseIf ComboBox1.Text = "E4TEMP-PT" Then
                    For i = 0 To 5
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "PT100-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "PT100-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "PT100-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "PT100-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(5).Cells(0).Value = "故障继电器M"

                    n = 6
                ElseIf ComboBox1.Text = "E6TEMP-PT" Then
                    For i = 0 To 7
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "PT100-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "PT100-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "PT100-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "PT100-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "PT100-4滤波系数"
                    DataGridView1.Rows(5).Cells(0).Value = "PT100-5滤波系数"
                    DataGridView1.Rows(6).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(7).Cells(0).Value = "故障继电器M"

                    n = 8
                End If
            ElseIf Strings.Right(ComboBox1.Text, 2) = "TC" Then
                ' Thermocouple models add one type row per channel after the filter rows. Each
                ' type row takes 0, 1 or 2 for K, E or J, so E4TEMP-TC has 4 + 4 + 2 = 10 rows.
                If ComboBox1.Text = "E2TEMP-TC" Then
                    For i = 0 To 5
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "热电偶-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "热电偶-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "热电偶-0类型:0-K,1-E,2-J"
                    DataGridView1.Rows(3).Cells(0).Value = "热电偶-1类型:0-K,1-E,2-J"
                    DataGridView1.Rows(4).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(5).Cells(0).Value = "故障继电器M"

                    n = 6
                ElseIf ComboBox1.Text = "E4TEMP-TC" Then
                    For i = 0 To 9
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "热电偶-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "热电偶-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "热电偶-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "热电偶-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "热电偶-0类型:0-K,1-E,2-J"
                    DataGridView1.Rows(5).Cells(0).Value = "热电偶-1类型:0-K,1-E,2-J"
                    DataGridView1.Rows(6).Cells(0).Value = "热电偶-2类型:0-K,1-E,2-J"
                    DataGridView1.Rows(7).Cells(0).Value = "热电偶-3类型:0-K,1-E,2-J"
                    DataGridView1.Rows(8).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(9).Cells(0).Value = "故障继电器M"

                    n = 10
                ElseIf ComboBox1.Text = "E6TEMP-TC" Then
                    For i = 0 To 13
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "热电偶-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "热电偶-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "热电偶-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "热电偶-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "热电偶-4滤波系数"
                    DataGridView1.Rows(5).Cells(0).Value = "热电偶-5滤波系数"
                    DataGridView1.Rows(6).Cells(0).Value = "热电偶-0类型:0-K,1-E,2-J"
                    DataGridView1.Rows(7).Cells(0).Value = "热电偶-1类型:0-K,1-E,2-J"
                    DataGridView1.Rows(8).Cells(0).Value = "热电偶-2类型:0-K,1-E,2-J"
                    DataGridView1.Rows(9).Cells(0).Value = "热电偶-3类型:0-K,1-E,2-J"
                    DataGridView1.Rows(10).Cells(0).Value = "热电偶-4类型:0-K,1-E,2-J"
                    DataGridView1.Rows(11).Cells(0).Value = "热电偶-5类型:0-K,1-E,2-J"
                    DataGridView1.Rows(12).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(13).Cells(0).Value = "故障继电器M"

                    n = 14
                End If
            ElseIf Strings.Right(ComboBox1.Text, 2) = "NT" Then
                If ComboBox1.Text = "E4TEMP-NT" Then
                    For i = 0 To 5
                        DataGridView1.Rows.Add()
                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "NTC-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "NTC-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "NTC-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "NTC-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(5).Cells(0).Value = "故障继电器M"

                    n = 6
                ElseIf ComboBox1.Text = "E8TEMP-NT" Then
                    For i = 0 To 9
                        DataGridView1.Rows.Add()

                    Next i
                    DataGridView1.Rows(0).Cells(0).Value = "NTC-0滤波系数"
                    DataGridView1.Rows(1).Cells(0).Value = "NTC-1滤波系数"
                    DataGridView1.Rows(2).Cells(0).Value = "NTC-2滤波系数"
                    DataGridView1.Rows(3).Cells(0).Value = "NTC-3滤波系数"
                    DataGridView1.Rows(4).Cells(0).Value = "NTC-4滤波系数"
                    DataGridView1.Rows(5).Cells(0).Value = "NTC-5滤波系数"
                    DataGridView1.Rows(6).Cells(0).Value = "NTC-6滤波系数"
                    DataGridView1.Rows(7).Cells(0).Value = "NTC-7滤波系数"
                    DataGridView1.Rows(8).Cells(0).Value = "数据寄存器D"
                    DataGridView1.Rows(9).Cells(0).Value = "故障继电器M"

                    n = 10
                End If
            End If
        End If

        ' The timeout row is appended at index n, directly after the model rows. An unrecognised
        ' non-empty name leaves n = 0, so its timeout row is row 0. An empty selection leaves the
        ' grid with no rows.
        If ComboBox1.Text <> "" Then
            DataGridView1.Rows.Add()
            DataGridView1.Rows(n).Cells(0).Value = "通讯超时判断（ms)"
        End If


        ' Stored values are blanked only when the model really changed. The previous model's name
        ' and row count pick which arrays to clear and how many indexes.
        If 清除参数允许 = True Then
            If 上次模块型号 <> ComboBox1.Text Then
                If 上次设置个数 <> 0 Then
                    For i = 0 To 上次设置个数 - 1
                        ' For X/Y models each row index i maps directly to the same index of
                        ' 扩展参数_输入X滤波.
                        If InStr(1, 上次模块型号, "X") <> 0 Or InStr(1, 上次模块型号, "Y") <> 0 Then
                            扩展参数_输入X滤波(模块站号, i) = ""
                        ElseIf InStr(1, 上次模块型号, "AD") <> 0 Then
                            ' The "/" divides as a Double. For E8AD, 上次设置个数 = 9 gives a midpoint
                            ' of 4: i = 0–3 clear filter entries 0–3, and i = 4–8 clear dead-zone
                            ' entries 0–4. For a one-row AD model the midpoint is 0, so i = 0
                            ' clears dead-zone entry 0.
                            If i >= (上次设置个数 - 1) / 2 Then
                                扩展参数_AD死区(模块站号, i - (上次设置个数 - 1) / 2) = ""
                            Else
                                扩展参数_AD滤波(模块站号, i) = ""
                            End If
                        ElseIf InStr(1, 上次模块型号, "WT") <> 0 Then
                            扩展参数_AD滤波(模块站号, i) = ""
                        ElseIf InStr(1, 上次模块型号, "TEMP") <> 0 Then
                            扩展参数_AD滤波(模块站号, i) = ""
                        End If
                    Next i
                End If
                ' Only AD, DA, WT and TEMP models have a D register slot, always slot 0. X/Y models
                ' leave 扩展参数_模块地址D untouched.
                If InStr(1, 上次模块型号, "AD") <> 0 Or InStr(1, 上次模块型号, "DA") <> 0 Then
                    扩展参数_模块地址D(模块站号, 0) = ""
                ElseIf InStr(1, 上次模块型号, "WT") <> 0 Then
                    扩展参数_模块地址D(模块站号, 0) = ""
                ElseIf InStr(1, 上次模块型号, "TEMP") <> 0 Then
                    扩展参数_模块地址D(模块站号, 0) = ""
                End If
            End If
        End If

        上次模块型号 = ComboBox1.Text
        上次设置个数 = n
        参数显示()

    End Sub


    ''' <summary>
    ''' The module count sets how many slot nodes TreeView1.Nodes(1) holds: nodes past the count go,
    ''' missing ones are added as "#n 未设置模块".
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        Dim TMX As Byte
        ' The loop starts at the current node count, so existing nodes keep their names. If the
        ' count already reaches the target, the body runs zero times. For example, 3 nodes and
        ' Text "5" add "#3" and "#4".
        For TMX = TreeView1.Nodes(1).Nodes.Count To ComboBox3.Text - 1
            TreeView1.Nodes(1).Nodes.Add("#" & TMX & " 未设置模块")
        Next
        ' Nodes are removed from the end, so lower slots keep their labels. For example, going
        ' from 5 to "2" removes #4, then #3, then #2.
        Do While TreeView1.Nodes(1).Nodes.Count > ComboBox3.Text
            TreeView1.Nodes(1).Nodes.RemoveAt(TreeView1.Nodes(1).Nodes.Count - 1)
        Loop
    End Sub

    ''' <summary>
    ''' Starts False, so any speed change made outside a file read resets every slot's timeout.
    ''' </summary>
    Dim 文件提取中 As Boolean = False
    ''' <summary>
    ''' A bus speed picked by the user gives every slot the default timeout of that speed. While
    ''' 提取文件 reads a file 文件提取中 is set, so the timeouts of its C lines stay.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim TMX As Byte
        If 文件提取中 = False Then
            ' Covers slots 0 to 15. Every slot gets the same value, because the function depends
            ' only on ComboBox2.Text.
            For TMX = 0 To 15
                通讯超时时间(TMX) = 通讯超时时间生成()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns by assigning the function name. Slower speeds get longer timeouts: "250Kbs" gives
    ''' 10, and 500, 600 and 1000 Kbs all give 8. Any other text, including an empty one, matches no
    ''' branch and returns the Integer default 0.
    ''' </summary>
    Private Function 通讯超时时间生成() As Integer
        If ComboBox2.Text = "20Kbs" Then
            通讯超时时间生成 = 28
        ElseIf ComboBox2.Text = "50Kbs" Then
            通讯超时时间生成 = 23
        ElseIf ComboBox2.Text = "100Kbs" Then
            通讯超时时间生成 = 15
        ElseIf ComboBox2.Text = "250Kbs" Then
            通讯超时时间生成 = 10
        ElseIf ComboBox2.Text = "500Kbs" Then
            通讯超时时间生成 = 8
        ElseIf ComboBox2.Text = "600Kbs" Then
            通讯超时时间生成 = 8
        ElseIf ComboBox2.Text = "1000Kbs" Then
            通讯超时时间生成 = 8
        End If
    End Function
End Class
