' Provides Shift_JIS byte counting, left and right substring helpers that return the whole string
' when it is too short, and two routines that draw a "{" glyph into a white 30x60 bitmap and
' stretch it onto a surface. Kakko draws onto g3 and Gkakko onto g, both with the form's font
' fntc.
Partial Class Form21
    Inherits System.Windows.Forms.Form


    '文字列の長さをバイト数で返す関数
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts encoded bytes, not characters, so full-width Japanese characters count as two:
        ' "aあ" gives 3.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '文字列を右から指定文字数分取り出す関数
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) _
       As String
        ' When iLength exceeds the string's length, the whole string is returned instead of
        ' letting Substring throw.
        If stTarget.Length < iLength Then
            SRight = stTarget
        Else
            'Substringメソッドを使用して取り出す
            SRight = stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    '文字列を左から指定文字数分取り出す関数
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) _
       As String
        If stTarget.Length < iLength Then
            SLeft = stTarget
        Else
            'Substringメソッドを使用して取り出す
            SLeft = stTarget.Substring(0, iLength)
        End If
    End Function



    Public Sub Kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim bmp As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)

        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g2.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' The glyph is placed 10 left of and 13 above (xx, yy), keeping width 30 while bai sets
        ' the stretched height.
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub

    Public Sub Gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim bmp As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)

        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g2.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub
End Class
