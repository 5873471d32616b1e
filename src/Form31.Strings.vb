' Provides string-length helpers and two routines that draw a brace. LenB, SLeft and SRight
' measure or cut text, and SLeft and SRight clamp to the string's length. Kakko and Gkakko both
' render "{" onto a white 30x60 bitmap and stretch it to height bai; they differ only in the
' graphics object that receives the image.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Dim eEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ' Counts bytes as Shift_JIS encodes them, so "aあ" gives 3 (1 for ASCII, 2 for full-width).
        Return eEncoding.GetByteCount(stTarget)
    End Function

    Public Shared Function SRight(stTarget As String, iLength As Integer) As String
        ' A length past the end returns the whole string, so SRight("abc", 5) gives "abc" and
        ' SRight("abc", 2) gives "bc".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    Public Shared Function SLeft(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim canvas As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(canvas)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Offset (-10, -13) positions the brace relative to the point, and the 30x60 bitmap is
        ' stretched to height bai.
        g3.DrawImage(canvas, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        canvas.Dispose()
    End Sub

    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim canvas As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(canvas)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(canvas, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        canvas.Dispose()
    End Sub
End Class
