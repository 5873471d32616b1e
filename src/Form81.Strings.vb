' Measures text in Shift_JIS bytes, clips strings from either end, and draws a "{" glyph stretched
' to a given height onto g3 or g. The two drawing routines share the font fntc and differ only in
' their target.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts bytes, not characters, so "aア" gives 3.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' An overlong iLength returns the whole string: SRight("abc", 5) gives "abc", and
        ' SRight("abc", 2) gives "bc".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    Public Sub Kakko(xx As Integer, yy As Integer, bai As Integer)
        ' The glyph goes onto a white 30x60 scratch bitmap, so an opaque white box surrounds it on
        ' the target.
        Dim bmp As New System.Drawing.Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The 60-pixel glyph is stretched to height bai and shifted 10 left and 13 up from (xx,
        ' yy).
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub
    Public Sub Gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim bmp As New System.Drawing.Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub
End Class
