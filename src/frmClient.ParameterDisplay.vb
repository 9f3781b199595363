' Fills the client form's parameter grid with the stored extension-module settings for the station
' in 模块站号, choosing the layout from the model text in ComboBox1. The single routine 参数显示 reads
' values through the 扩展参数_ lookups and writes each one into column 1 of a row that must already
' exist. It writes the allowed range as text into column 2, and puts a fixed default in column 1
' when a lookup returns an empty string. Per-channel rows come first where a model has them,
' followed by one or two address rows, and when the grid has rows its final row receives the
' communication timeout. Button3 is shown for every recognised model and hidden when no model is
' selected.
Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

#Region "自定义函数"
    ''' <summary>
    ''' Refreshes columns 1 and 2 of a grid that is already built and adds no rows, so each branch
    ''' assumes the grid was laid out for the same model; indexing a row past the end throws. A
    ''' non-empty model text that matches no branch writes nothing model-specific and leaves Button3
    ''' as it was, but the timeout row is still filled.
    ''' </summary>
    Private Sub 参数显示()
        ' Byte covers the largest loop bound used here, 11. Two branches reuse its value after a
        ' loop ends to reach the row that follows the channel rows.
        Dim ii As Byte
        ' Holds each lookup result; an empty string means nothing was stored and selects that
        ' branch's default text.
        Dim 存储值 As String = ""
        ' Models whose rows all come from 扩展参数_输入X滤波: two rows (indices 0–1) for the 08 variants
        ' and four rows (indices 0–3) for the 16 variants, each defaulting to 10 with range 1~255.
        If ComboBox1.Text = "E08X08Y" Or ComboBox1.Text = "E08X" Then
            For ii = 0 To 1
                存储值 = 扩展参数_输入X滤波(模块站号, ii)
                ' An empty result shows 10 instead of a blank cell, which keeps the displayed
                ' value inside the 1~255 range written beside it.
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "10"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "1~255"
            Next
            ' Every recognised model sets Button3 visible; only an empty model text hides it.
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E16X16Y" Or ComboBox1.Text = "E16X" Then
            For ii = 0 To 3
                存储值 = 扩展参数_输入X滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "10"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "1~255"
            Next
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E4AD" Or ComboBox1.Text = "E4AD2DA" Or ComboBox1.Text = "E4AD4DA" Then
            存储值 = ""
            ' E4AD and its DA variants share one layout: rows 0–1 hold 扩展参数_AD滤波 values for
            ' indices 0–1, and rows 2–3 hold 扩展参数_AD死区 values read with index ii-2, so row 2 maps
            ' to index 0 and row 3 to index 1.
            For ii = 0 To 3
                If ii > 1 Then
                    存储值 = 扩展参数_AD死区(模块站号, ii - 2)
                    If 存储值 = "" Then
                        DataGridView1.Rows(ii).Cells(1).Value = "0"
                    Else
                        DataGridView1.Rows(ii).Cells(1).Value = 存储值
                    End If
                    DataGridView1.Rows(ii).Cells(2).Value = "0~30"
                Else
                    存储值 = 扩展参数_AD滤波(模块站号, ii)
                    If 存储值 = "" Then
                        ' The empty default for 扩展参数_AD滤波 is 22 here, with range 0~128. The WT-H
                        ' branches use 12 and the WT-CS and TEMP branches use 0 for the same
                        ' lookup.
                        DataGridView1.Rows(ii).Cells(1).Value = "22"
                    Else
                        DataGridView1.Rows(ii).Cells(1).Value = 存储值
                    End If
                    DataGridView1.Rows(ii).Cells(2).Value = "0~128"
                End If
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            ' The address row follows the four channel rows, so it is row 4.
            If 存储值 = "" Then
                DataGridView1.Rows(4).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(4).Cells(1).Value = 存储值
            End If
            ' After For ii = 0 To 3 finishes, ii is 4, so Rows(ii) is the same row 4 written just
            ' above and the range 0~7992 lands beside the address value.
            DataGridView1.Rows(ii).Cells(2).Value = "0~7992"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E8AD" Then
            存储值 = ""
            ' E8AD doubles the E4AD layout: rows 0–3 hold filter values for indices 0–3, and rows
            ' 4–7 read 扩展参数_AD死区 with ii-4, so row 5 reads index 1. Row 8 then holds the address.
            For ii = 0 To 7
                If ii > 3 Then
                    存储值 = 扩展参数_AD死区(模块站号, ii - 4)
                    If 存储值 = "" Then
                        DataGridView1.Rows(ii).Cells(1).Value = "0"
                    Else
                        DataGridView1.Rows(ii).Cells(1).Value = 存储值
                    End If
                    DataGridView1.Rows(ii).Cells(2).Value = "0~30"
                Else
                    存储值 = 扩展参数_AD滤波(模块站号, ii)
                    If 存储值 = "" Then
                        DataGridView1.Rows(ii).Cells(1).Value = "22"
                    Else
                        DataGridView1.Rows(ii).Cells(1).Value = 存储值
                    End If
                    DataGridView1.Rows(ii).Cells(2).Value = "0~128"
                End If
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(8).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(8).Cells(1).Value = 存储值
            End If
            ' ii is 8 once the loop ends, which is the same row as the address written above.
            DataGridView1.Rows(ii).Cells(2).Value = "0~7992"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E2DA" Or ComboBox1.Text = "E4DA" Then
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            ' E2DA and E4DA have no channel rows in this layout; the single address row is row 0,
            ' and the timeout then goes to whatever row is last.
            If 存储值 = "" Then
                DataGridView1.Rows(0).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(0).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(0).Cells(2).Value = "0~7996"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E2WT-H" Then
            ' WT-H models: each filter row defaults to 12 with range 3~32, followed by two address
            ' rows read from 扩展参数_模块地址D indices 0 and 1.
            For ii = 0 To 1
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "12"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "3~32"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(2).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(2).Cells(1).Value = 存储值
            End If
            ' Indices 0 and 1 of 扩展参数_模块地址D get different ranges here, 0~7996 and 0~1530. The TEMP
            ' branches use 0~7990 and 0~1520 for the same two indices.
            DataGridView1.Rows(2).Cells(2).Value = "0~7996"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(3).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(3).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(3).Cells(2).Value = "0~1530"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E4WT-H" Then
            ' With four channels the two address rows move down to rows 4 and 5, directly after
            ' the last filter row.
            For ii = 0 To 3
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "12"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "3~32"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(4).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(4).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(4).Cells(2).Value = "0~7996"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(5).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(5).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(5).Cells(2).Value = "0~1530"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E2WT-CS" Then
            ' WT-CS models keep the WT-H row layout, but an empty filter value shows 0 and the
            ' range is 0~128.
            For ii = 0 To 1
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(2).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(2).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(2).Cells(2).Value = "0~7996"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(3).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(3).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(3).Cells(2).Value = "0~1530"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E4WT-CS" Then
            For ii = 0 To 3
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(4).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(4).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(4).Cells(2).Value = "0~7996"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(5).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(5).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(5).Cells(2).Value = "0~1530"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E2TEMP-PT" Then
            ' The TEMP-PT branches (2, 4 or 6 channels) all use default 0 and range 0~128 for
            ' filters, and place the two address rows right after the last channel row, for
            ' example rows 6 and 7 for E6TEMP-PT.
            For ii = 0 To 1
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(2).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(2).Cells(1).Value = 存储值
            End If
            ' The address ranges here are 0~7990 and 0~1520, slightly narrower than the 0~7996 and
            ' 0~1530 used by the WT branches.
            DataGridView1.Rows(2).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(3).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(3).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(3).Cells(2).Value = "0~1520"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E4TEMP-PT" Then
            For ii = 0 To 3
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(4).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(4).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(4).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(5).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(5).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(5).Cells(2).Value = "0~1520"
            Button3.Visible = True

        ElseIf ComboBox1.Text = "E6TEMP-PT" Then
            For ii = 0 To 5
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(6).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(6).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(6).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(7).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(7).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(7).Cells(2).Value = "0~1520"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E2TEMP-TC" Then
            For ii = 0 To 1
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            ' The index passed to 扩展参数_AD死区 is the row number itself, so row 2 reads index 2 and
            ' row 3 reads index 3; the displayed range is 0~2.
            For ii = 2 To 3
                存储值 = 扩展参数_AD死区(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~2"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(4).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(4).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(4).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(5).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(5).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(5).Cells(2).Value = "0~1520"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E4TEMP-TC" Then
            For ii = 0 To 3
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            ' Same pattern with four channels: rows 4–7 read 扩展参数_AD死区 indices 4–7, and the
            ' address rows move to 8 and 9.
            For ii = 4 To 7
                存储值 = 扩展参数_AD死区(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~2"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(8).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(8).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(8).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(9).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(9).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(9).Cells(2).Value = "0~1520"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E6TEMP-TC" Then
            For ii = 0 To 5
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            ' With six channels, 扩展参数_AD死区 indices 6–11 fill rows 6–11 and the address rows become
            ' 12 and 13. ii tops out at 11, well within Byte.
            For ii = 6 To 11
                存储值 = 扩展参数_AD死区(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~2"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(12).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(12).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(12).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(13).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(13).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(13).Cells(2).Value = "0~1520"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "E4TEMP-NT" Then
            ' NT models have filter rows only and no 扩展参数_AD死区 rows, so with four channels the
            ' address rows are 4 and 5.
            For ii = 0 To 3
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(4).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(4).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(4).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(5).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(5).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(5).Cells(2).Value = "0~1520"
            Button3.Visible = True

        ElseIf ComboBox1.Text = "E8TEMP-NT" Then
            ' The eight-channel NT layout puts its address rows at 8 and 9, the same positions
            ' E4TEMP-TC reaches with four filter rows plus four 扩展参数_AD死区 rows.
            For ii = 0 To 7
                存储值 = 扩展参数_AD滤波(模块站号, ii)
                If 存储值 = "" Then
                    DataGridView1.Rows(ii).Cells(1).Value = "0"
                Else
                    DataGridView1.Rows(ii).Cells(1).Value = 存储值
                End If
                DataGridView1.Rows(ii).Cells(2).Value = "0~128"
            Next
            存储值 = 扩展参数_模块地址D(模块站号, 0)
            If 存储值 = "" Then
                DataGridView1.Rows(8).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(8).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(8).Cells(2).Value = "0~7990"
            存储值 = 扩展参数_模块地址D(模块站号, 1)
            If 存储值 = "" Then
                DataGridView1.Rows(9).Cells(1).Value = "0"
            Else
                DataGridView1.Rows(9).Cells(1).Value = 存储值
            End If
            DataGridView1.Rows(9).Cells(2).Value = "0~1520"
            Button3.Visible = True
        ElseIf ComboBox1.Text = "" Then
            ' With no model chosen, nothing model-specific is written and Button3 is hidden; the
            ' timeout row below is still written if the grid has any rows.
            Button3.Visible = False
        End If
        ' The timeout always goes to the final row, whatever its index, so every model's grid must
        ' end with that row. The RowCount check keeps an empty grid from indexing row -1.
        If DataGridView1.RowCount <> 0 Then
            存储值 = 通讯超时时间(模块站号)
            ' The allowed range is 2~255, so a stored 0 or 1 (0 being the Byte default when
            ' nothing was set) is replaced by 通讯超时时间生成(). The comparison uses the Byte, not its
            ' string copy in 存储值.
            If 通讯超时时间(模块站号) < 2 Then
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = 通讯超时时间生成()
            Else
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = 存储值
            End If
            ' This range text matches the check above: stored values 0 and 1 are never shown,
            ' because the generated value replaces them.
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = "2~255"
        End If
    End Sub


#End Region

End Class
