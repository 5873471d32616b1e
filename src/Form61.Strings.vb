' Counts Shift_JIS bytes of a string and draws a "{" from fntc, stretched to a given height, onto
' the form's Graphics g.
Partial Class Form61
    Inherits System.Windows.Forms.Form


    '文字列の長さをバイト数で返す関数
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' fntc and g must be assigned before this is called.
    ''' </summary>
    Public Sub Gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim bmp As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)

        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g2.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' Height bai stretches the 60-pixel bitmap; a bai of 30 halves it.
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub
End Class
