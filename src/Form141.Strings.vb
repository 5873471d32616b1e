' Measures strings in Shift_JIS bytes, takes a given number of characters from either end without
' throwing on oversized lengths, and draws a vertically stretchable "{" by painting it on a
' temporary bitmap and copying that onto g.
Partial Public Class Form141
    Inherits System.Windows.Forms.Form

#Region "関数"
    '■半角用

    '全角/半角毎文字数カウント関数(Shift-JIS)
    Public Shared Function LenB(stTarget As String) As Integer
        'System.Text.Encoding.GetByteCountメソッドでカウント
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    'RIGHT関数 iLength...指定する長さ
    Public Shared Function SRight(stTarget As String, iLength As Integer) As String
        '指定する値が文字数をオーバーしていないか確認
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    'LEFT関数 iLength...指定する長さ
    Public Shared Function SLeft(stTarget As String, iLength As Integer) As String
        '指定する値が文字数をオーバーしていないか確認
        If iLength <= stTarget.Length Then
            ' SLeft("abcde", 3) gives "abc", and a length of 0 gives an empty string.
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

#End Region

#Region "カッコ"

    Public Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim bmp3 As New Bitmap(30, 60)
        Dim gb3 As Graphics = Graphics.FromImage(bmp3)
        gb3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gb3.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Stretches the 30x60 brace to height bai on g, 10 left of and 13 above (xx, yy).
        g.DrawImage(bmp3, xx - 10, yy - 13, 30, bai)
        gb3.Dispose()
        ' The bitmap is released only after DrawImage has finished with it, and the Graphics built
        ' on it is disposed first.
        bmp3.Dispose()
    End Sub

#End Region

End Class
