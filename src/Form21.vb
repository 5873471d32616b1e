' Partial Windows Forms class that declares the form's buttons, radio buttons, group boxes, text
' boxes, labels and picture box, along with drawing resources shared by its other code. The
' drawing resources are bitmaps, each paired with a Graphics object bound to it, plus fonts, pens
' and a random number generator. It also holds public string and integer arrays that other code
' can read and fill. The constructor runs field initializers first and then builds the controls.
' Dispose releases the components container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets handlers elsewhere in the class attach to their events
    ''' through Handles clauses.
    ''' </summary>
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

    'PictureBox1に表示する図のBitmapオブジェクト作成
    Public canvas As New Bitmap(1300, 1935)
    'PictureBox1のGraphicsオブジェクトを作成する
    Public gc As Graphics = Graphics.FromImage(canvas)
    '写真の為のBitmapオブジェクト
    Public pic As New Bitmap(600, 610)
    'Picの為のGraphicsオブジェクト
    Private pg As Graphics = Graphics.FromImage(pic)
    'メニューバーの為のBitmapオブジェクト
    Private img As New Bitmap(1300, 610)
    'メニューバーのGraphicsオブジェクト
    Private g As Graphics = Graphics.FromImage(img)
    'ほか
    Private img2 As New Bitmap(600, 610)
    ''' <summary>
    ''' Each Graphics is made from the bitmap declared just before it, so drawing through g2 changes
    ''' img2. Field initializers run in declaration order, so every bitmap already exists when its
    ''' Graphics is created.
    ''' </summary>
    Private g2 As Graphics = Graphics.FromImage(img2)
    Private img22 As New Bitmap(600, 610)
    Private g22 As Graphics = Graphics.FromImage(img22)
    Private img3 As New Bitmap(1090, 140)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Private g4 As Graphics = Graphics.FromImage(img4)
    '漢字用
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    'メニューバー用
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    'ペンオブジェクトの作成
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' A single Random instance is kept per form, so successive calls continue one sequence instead
    ''' of reseeding each time.
    ''' </summary>
    Private rnd As New System.Random()
    'モニターチェック用配列
    Public moniti(100) As Integer
    '問題文用
    Public monkotas(100), mondai(100), monstkota(100) As String
    'モニターチェック設問数
    Public monnum As Integer
    'モニター用
    Public mkota(20), monst(20) As String
    'ステルス用
    Public stkota(100) As String
    ''' <summary>
    ''' In Visual Basic an array bound is the top index, so itist(20) has 21 elements, 0 to 20.
    ''' </summary>
    Public itist(20), miti(20) As Integer

    ''' <summary>
    ''' Field initializers run before this body, so the bitmaps, fonts and pens already exist when
    ''' InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not during
            ' finalization, and only when the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base form release its resources even if disposing the
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
