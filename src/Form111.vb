' Holds the form's controls plus two off-screen canvases, a 1300×610 bitmap drawn through g and a
' 1090×140 bitmap drawn through g3. Shared helpers measure a string's byte length under Shift_JIS
' and cut a given number of characters from either end. Kakko and Gkakko paint the same stretched
' brace glyph, Kakko onto the smaller canvas and Gkakko onto the larger one, so callers pick the
' target by which routine they call.
Imports System
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton39 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton40 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    ''' <summary>
    ''' The canvases are created with the form and live as long as it does, so drawing builds up on
    ''' them across calls.
    ''' </summary>
    Dim img As New Bitmap(1300, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img3 As New Bitmap(1090, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Font used only for the brace glyph; its 26-point size sets how big the brace is inside the
    ''' 30×60 tile before stretching.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Counts Shift_JIS bytes rather than characters, so "ab" gives 2 while full-width characters
    ''' count two bytes each.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Dim enUnicode As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim iCnt As Integer = enUnicode.GetByteCount(stTarget)
        Return iCnt
    End Function
    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length, e.g. ("abcde", 9) gives "abcde",
    ''' while ("abcde", 2) gives "de".
    ''' </summary>
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        Dim iTarget As Integer = stTarget.Length
        If iLength <= iTarget Then
            stTarget = stTarget.Substring(iTarget - iLength, iLength)
        End If
        Return stTarget
    End Function
    ''' <summary>
    ''' Same length rule as SRight but keeps the start: ("abcde", 2) gives "ab".
    ''' </summary>
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        Dim iTarget As Integer = stTarget.Length
        If iLength <= iTarget Then
            stTarget = stTarget.Substring(0, iLength)
        End If
        Return stTarget
    End Function
    ''' <summary>
    ''' bai is the drawn height, so the 60-pixel tile is stretched vertically. For xx=100, yy=50,
    ''' bai=120 it lands at (90, 37), 30 wide and 120 tall, twice its natural height.
    ''' </summary>
    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim b As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(b)
        ' The white fill makes the tile opaque, so it covers whatever was already drawn beneath
        ' that rectangle.
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0.0F, 0.0F)
        g3.DrawImage(b, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        b.Dispose()
    End Sub
    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim b As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(b)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0.0F, 0.0F)
        g.DrawImage(b, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        b.Dispose()
    End Sub
End Class
