Imports System.IO.Ports

Partial Public Class frmClient
    Inherits System.Windows.Forms.Form

#Region "十进制数值转化为八进制数输出"
    ''' <summary>
    ''' Builds the octal digits by prepending each remainder of division by 8, so 10 gives 2 then 1,
    ''' producing "12".
    ''' </summary>
    Public Shared Function DEC_to_OCT(ByVal Dec As Long) As String
        Dim Oct As String
        Oct = ""
        Do While (Dec > 0)
            Oct = Dec Mod 8 & Oct
            Dec = Dec \ 8
        Loop
        ' Zero or negative input skips the loop and returns "0".
        If Oct = "" Then Oct = "0"
        DEC_to_OCT = Oct
    End Function
#End Region

#Region "---------简单加密函数--------"
    Private Sub Decipher(ByVal password As String, ByVal from_text As String, ByRef to_text As String)
        Dim I As Short
        Dim ch As Short
        Dim offset As Integer
        offset = NumericPassword(password)
        ' Rnd(-1) then Randomize with the password number reseeds the generator, so the same
        ' password replays the same offset sequence.
        Rnd(-1)
        Randomize(offset)

        For I = 1 To Len(from_text)
            ch = Asc(Mid$(from_text, I, 1))
            ' Only printable ASCII characters are kept, and others are dropped.
            If (ch >= 32) And (ch <= 126) Then
                ch = ch - 32
                offset = Int(96 * Rnd())
                ' The offset is subtracted mod 95, and negatives wrap into 0 to 94.
                ch = (ch - offset) Mod 95
                If ch < 0 Then ch = ch + 95
                ch = ch + 32
                ' Appends to whatever to_text already holds.
                to_text = to_text & Chr(ch)
            End If
        Next I
    End Sub

#End Region
End Class
