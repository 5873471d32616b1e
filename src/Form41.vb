' Form41 hosts its designer-declared controls and a set of helpers: Shift_JIS byte counting,
' clamped left and right substrings, and off-screen drawing of a curly brace. Kakko and Gkakko
' share the same approach. Each renders "{" in fntc onto a small white bitmap, then stretches it
' onto a shared surface: g3 for Kakko and g, backed by img, for Gkakko. The brace height is set by
' the caller's bai value.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Button12 As Button
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents RadioButton39 As RadioButton
    Friend WithEvents RadioButton40 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 文字列の長さを調べ、バイト数を返す関数
    ''' </summary>
    ''' <param name="stTarget">調べる文字列</param>
    ''' <returns>文字列のバイト数</returns>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Shift_JIS counts each full-width Japanese character as two bytes and each ASCII
        ' character as one, so "aあ" gives 3.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function


    ''' <summary>
    ''' 文字列の右側から指定された長さの文字列を返す関数
    ''' </summary>
    ''' <param name="stTarget">切り出される文字列</param>
    ''' <param name="iLength">切り出す長さ</param>
    ''' <returns>切り出された文字列</returns>
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        Dim stReturn As String

        ' The requested length is clamped to the string, so SRight("abc", 5) returns "abc", while
        ' SRight("abcde", 2) starts at index 3 and returns "de".
        If iLength <= stTarget.Length Then
            stReturn = stTarget.Substring(stTarget.Length - iLength)
        Else
            stReturn = stTarget
        End If
        Return stReturn

    End Function

    ''' <summary>
    ''' 文字列の左側から指定された長さの文字列を返す関数
    ''' </summary>
    ''' <param name="stTarget">切り出される文字列</param>
    ''' <param name="iLength">切り出す長さ</param>
    ''' <returns>切り出された文字列</returns>
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        Dim stReturn As String

        ' Same clamping as SRight, so SLeft("abcde", 2) returns "ab" and SLeft("ab", 5) returns
        ' "ab".
        If iLength <= stTarget.Length Then
            stReturn = stTarget.Substring(0, iLength)
        Else
            stReturn = stTarget
        End If
        Return stReturn

    End Function


    ''' <summary>
    ''' img is the 1300x610 canvas behind g, which Gkakko draws onto.
    ''' </summary>
    Private img As New Bitmap(1300, 610)
    Private g As Graphics = Graphics.FromImage(img)

    ''' <summary>
    ''' g3 draws onto a 1090x140 bitmap that is referenced only through g3 itself.
    ''' </summary>
    Private g3 As Graphics = Graphics.FromImage(New Bitmap(1090, 140))

    Private fntc As New Font("Times New Roman", 26)


    Sub Kakko(xx As Integer, yy As Integer, bai As Integer)
        '左大括弧
        Dim map As New Bitmap(30, 60)
        Dim g7 As Graphics
        g7 = Graphics.FromImage(map)
        ' The white fill makes the stretched brace cover whatever lies beneath it on g3.
        g7.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g7.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The 30x60 source is scaled to 30 wide by bai high, so bai 120 doubles the brace height;
        ' its top-left lands 10 pixels left of and 13 above (xx, yy).
        g3.DrawImage(map, xx - 10, yy - 13, 30, bai)
        g7.Dispose()
        map.Dispose()
    End Sub


    Sub Gkakko(xx As Integer, yy As Integer, bai As Integer)
        '大括弧
        Dim map As New Bitmap(30, 60)
        Dim g7 As Graphics
        g7 = Graphics.FromImage(map)
        g7.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g7.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Same rendering as Kakko, but drawn onto g instead of g3.
        g.DrawImage(map, xx - 10, yy - 13, 30, bai)
        g7.Dispose()
        map.Dispose()
    End Sub

End Class
