' Renders a worksheet of ten numbered items onto one 1310 by 1940 bitmap, with a second copy drawn
' 1040 pixels lower that adds answer lines, and lets the user print that bitmap or copy it to the
' clipboard. Form12_Load copies item text and layout codes from Form11, picks a font set, and
' calls gyou2 for every piece of text. gyou2 reads a small inline markup one character at a time
' and draws through the shared Graphics g onto img. The fields fonttype1 to fonttype4 are set only
' in Form12_Load, so the drawing routines need it to have run first; the finished img goes into
' PictureBox1, which the print and clipboard handlers both read.
Imports System.Drawing.Printing
Public Class Form12

    Dim memoryImage As Bitmap
    ''' <summary>
    ''' canvas and gc are a second full-size drawing surface, the same size as img; being Public,
    ''' they can be reached from other forms.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main sheet bitmap, drawn through g. Form12_Load fills it white, draws both halves (items
    ''' from y 0, answers from y 1040), then hands it to PictureBox1, so any later drawing through g
    ''' also changes the displayed and printed image.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300 by 600 target that gyou23 and kakko draw on through g3; anything drawn past its
    ''' bounds is clipped away.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font objects, created once per form. Form12_Load copies either the regular or the bold
    ''' set into fonttype1 to fonttype4. Some routines use fnt, fnti, fntt, fntc and fntcc directly,
    ''' so those stay the same whichever set is chosen.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every rule, overline, fraction bar, frame and arc in this form.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Layout codes and text, copied from Form11 in Form12_Load for indexes 0 to 100. moniti(1)
    ''' picks the item layout (1, 2 or 4). moniti(10) moves the answer column and can lengthen the
    ''' layout 4 rule. mondai holds the header in slot 0 and item text in slots 1 to 10. monstkota
    ''' holds up to three answer strings per item, at k, k + 10 and k + 20. monkotas holds one extra
    ''' line per item for layout 4.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Chosen in Form12_Load: fonttype1 for body text, fonttype2 for small digits such as
    ''' exponents, fonttype3 for italic Latin letters and fonttype4 for the title. They are Nothing
    ''' until then, and DrawString with a Nothing font throws, so gyou2 and gyou23 must not run
    ''' before the load handler.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font


    ''' <summary>
    ''' Counts the bytes the text takes in Shift_JIS. gyou2 and gyou23 compare this with the
    ''' character count to tell a one-byte (half-width) character from a two-byte one. A single "A"
    ''' gives 1 and advances 14 pixels; a full-width kana gives 2 and advances 28.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it.
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative length makes
    ''' Substring throw, and a Nothing string throws on .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            sRight = stTarget
        Else
            sRight = stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, with the same clamp as sRight; sLeft("abcde", 2) gives
    ''' "ab" and sLeft("ab", 5) gives "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            sLeft = stTarget
        Else
            sLeft = stTarget.Substring(0, iLength)
        End If
    End Function


    ''' <summary>
    ''' Prints the sheet. One PrintDocument is bound to both a print dialog and a page setup dialog,
    ''' so the printer choice and the page settings land on the same document before Print runs. The
    ''' PrintPage handler is attached first because Print raises that event to get the page content.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' プリントドキュメントの作成
        Dim pd As New System.Drawing.Printing.PrintDocument
        ' PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage,
       New System.Drawing.Printing.PrintPageEventHandler(AddressOf Me.pd_PrintPage)

        'プリントダイアログの作成
        Dim dlg As New PrintDialog
        ' ドキュメントの指定
        dlg.Document = pd
        ' OKがクリックされた時
        ' ページ設定ダイアログの作成
        Dim psdlg As New PageSetupDialog
        ' Setting Document makes the dialog edit pd's default page settings, so the margins
        ' assigned below, and any edits the user makes, are the ones pd prints with.
        psdlg.Document = pd
        ' EnableMetric only changes how the dialog shows and converts margin values for the user.
        ' The numbers assigned below are still read in the Margins unit.
        psdlg.EnableMetric = True
        '( 15 * 2.54 = 38 )  ...1inch = 2.54cm だから 1cm = 15 ~ 15.5
        ' 上、下、左、右の余白を1cmに設定
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        ' The print dialog comes first and the page setup dialog second; anything is printed only
        ' when both return OK. Cancelling either one falls through to the Dispose calls, so the
        ' dialogs and the document are released on both the OK path and the cancel path.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' ページ設定ダイアログの作成
            If psdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Print raises PrintPage once for this document, because the handler sets
                ' HasMorePages to False.
                pd.Print()
            End If
        End If
        psdlg.Dispose()
        dlg.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the whole sheet as a single page. DrawImage with a rectangle stretches the 1310 by
    ''' 1940 bitmap to fill MarginBounds exactly, so width and height scale separately and the
    ''' proportions follow the page margins, not the bitmap. PictureBox1.Image must be set, which
    ''' Form12_Load does; with no image, DrawImage throws.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' ドキュメントにPictureBox1.Imageを印刷
        Dim mrect As Rectangle
        mrect = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, mrect)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" scaled to height bai onto g3 (img3). The brace is drawn at natural size into a
    ''' 30 by 60 white tile, and the tile is stretched to 30 by bai: bai = 120 doubles the height
    ''' and bai = 60 keeps it. The tile lands 10 pixels left of and 13 pixels above (xx, yy), and
    ''' its white background covers whatever lies under it.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace, tile and offsets as kakko, but drawn through g onto the main sheet img.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one marked-up string onto img, starting at (xx, yy) and wrapping to new 40-pixel
    ''' lines. Each pass reads the first character of st and draws it, or the construct it opens. It
    ''' then advances the pen xa in pixels and the width count ya in half-width units, and removes
    ''' the character. su is the line width in double-byte characters. Paired markers enclose runs:
    ''' $...$ italic, &amp;...&amp; square root, @...@ plain run, ¢...¢ arc above, #a/b# stacked
    ''' fraction. Single markers draw small digits, tall brackets or a plus-minus sign.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim xa, ya, d, ha, i, i2 As Integer
        Dim k, k1, k2, k3, k4, ya0, i3 As Integer
        Dim zz, mm As Integer
        Dim s1, s2, s0 As String
        ' Scratch tile for the tall brackets. A bracket is drawn into it at normal size, then the
        ' 50 by 100 tile is stretched into a 50 by 200 area on g, which doubles its height.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' Set by Þ and cleared by Ý in the main text, and also set by ß or á inside a fraction's
        ' denominator. Its only effect is to draw later plain denominator characters 4 pixels
        ' lower. It is local, so it starts False on every call.
        Dim underbar As Boolean = False
        ' Line height: each wrap moves yy down by this many pixels.
        ha = 40 'fontの大きさ

        ' Every glyph's y is measured from this shifted yy. Raised glyphs drawn at yy - 12, such
        ' as superscripts and fraction numerators, therefore land exactly at the y the caller
        ' passed.
        yy = 12 + yy

        xa = 0
        ya = 0
        ' The bound is read once, from the starting length, so the loop runs exactly that many
        ' passes however st changes. Markers that take a whole run in one pass pad st with spaces,
        ' so the Remove at the bottom always has a character. Trace "a$xy$b" (6 passes): pass 1
        ' draws a; pass 2 draws xy, leaving "$b" plus 7 spaces, then drops the closing $; pass 3
        ' draws b; passes 4 to 6 draw padding spaces, each advancing xa 14.
        For i = 1 To st.Length

            ' Þ and Ý draw nothing and add no width; they only switch underbar on or off.
            If Strings.Left(st, 1) = "Þ" Then
                underbar = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    underbar = False
                Else

                    ' Lowercase letters (from "a" up to just below "{") use the italic Latin font
                    ' fonttype3, raised 4 pixels by yy - 6 + 2. m and w get 22 pixels and other
                    ' letters 15; each counts as one half-width unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then  '小文字
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xa, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xa = xa + 22
                        Else
                            xa = xa + 15

                        End If
                        ya = ya + 1
                    Else
                        ' $...$ draws the enclosed run in the italic fnti at 32 pixels per
                        ' character, whichever font set was chosen. The closing $ must be present:
                        ' without it IndexOf returns -1 and Strings.Left throws.
                        If Strings.Left(st, 1) = "$" Then      '倍角の文字
                            ' For "$xy$b": removing the opening $ and appending 3 spaces gives
                            ' "xy$b   ", so d = 2 and s1 = "xy". The pad of s1.Length + 2 spaces
                            ' makes up for the run and its markers being consumed in a single
                            ' pass.
                            st = st.Remove(0, 1) + "   "

                            d = st.IndexOf("$")
                            s1 = Strings.Left(st, d)

                            s2 = ""
                            For i2 = 1 To s1.Length + 2
                                s2 = s2 & " "
                            Next
                            ' st now starts at the closing $, which the Remove at the bottom of
                            ' the loop discards.
                            st = st.Remove(0, d) + s2
                            g.DrawString(s1, fnti, Brushes.Black, xx + xa + 3, yy)
                            xa = xa + s1.Length * 32
                            ya = ya + s1.Length
                        Else
                            ' Ò and Ó draw a small 2 or 3 in fonttype2, raised 12 pixels as an
                            ' exponent. ~ and ¡ further down draw a small 3 or 4 on the text line
                            ' instead. Each of these takes 12 pixels and one unit.
                            If Strings.Left(st, 1) = "Ò" Then   '2
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                                xa = xa + 12
                                ya = ya + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then   '3
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                                    xa = xa + 12
                                    ya = ya + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then     '3
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yy)
                                        xa = xa + 12
                                        ya = ya + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then     '4
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + xa + 3, yy)
                                            xa = xa + 12
                                            ya = ya + 1
                                        Else
                                            ' Í and Ú draw a double-height "(" or "{", and Ì and Ù
                                            ' a ")" or "}". The glyph goes into the tile, shifted
                                            ' 7 or 4 pixels left, and the tile is stretched onto g
                                            ' from 12 pixels above yy. Here only the top 35 rows
                                            ' of the 50 by 100 tile are filled white first; gyou23
                                            ' fills all 100.
                                            If Strings.Left(st, 1) = "Í" Then     '左の（
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(img4, xx + xa + 5, yy - 12, 50, 200)
                                                xa = xa + 11
                                                ya = ya + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then     '右の）
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img4, xx + xa + 3, yy - 12, 50, 200)
                                                    ' A closing bracket advances 14 - 5 + 3 = 12 pixels,
                                                    ' one more than an opening one.
                                                    xa = xa + 14 - 5 + 3
                                                    ya = ya + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then   '{
                                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img4, xx + xa + 5, yy - 12, 50, 200)
                                                        xa = xa + 11
                                                        ya = ya + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then     '}
                                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img4, xx + xa + 3, yy - 12, 50, 200)
                                                            xa = xa + 14 - 5 + 3
                                                            ya = ya + 1
                                                        Else
                                                            ' &...& draws a square root: a √, then each enclosed
                                                            ' character with its own width, then an overline.
                                                            ' Widths are 18 for lowercase, 10 for ^ (drawn as a
                                                            ' small 2), 15 for characters from "'" up to "9" and
                                                            ' 23 for anything else. The closing & is required,
                                                            ' as with $.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) + "   "

                                                                d = st.IndexOf("&")
                                                                s1 = Strings.Left(st, d)

                                                                s2 = ""
                                                                For i2 = 1 To s1.Length + 2
                                                                    s2 = s2 & " "
                                                                Next
                                                                st = st.Remove(0, d) + s2
                                                                ' The √ uses fnt, the regular font, whichever set
                                                                ' Form11 chose; the enclosed characters start 19
                                                                ' pixels further on.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + xa + 3, yy)
                                                                xa = xa + 19
                                                                ya = ya + 1
                                                                s0 = s1
                                                                ' s0 is a working copy of s1 that loses its first
                                                                ' character each pass, so Strings.Left(s0, 1) steps
                                                                ' through the run while st stays untouched.
                                                                For i2 = 1 To s1.Length
                                                                    If Strings.Left(s0, 1) >= "a" And Strings.Left(s0, i) < "{" Then  '小文字
                                                                        g.DrawString(Strings.Left(s0, 1), fonttype3, Brushes.Black, xx + xa, yy - 6 + 3)
                                                                        If Strings.Left(s0, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            xa = xa + 18
                                                                        Else
                                                                            xa = xa + 18
                                                                        End If
                                                                        ya = ya + 1
                                                                    Else
                                                                        If Strings.Left(s0, 1) = "^" Then    '2乗
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + xa, yy)
                                                                            xa = xa + 10
                                                                            ya = ya + 1
                                                                        Else
                                                                            ' The range from "'" to just below ":" covers the
                                                                            ' digits 0 to 9 and the punctuation ' ( ) * + , - .
                                                                            ' /. These take 15 pixels and every other character
                                                                            ' 23.
                                                                            If Strings.Left(s0, 1) >= "'" And Strings.Left(s0, 1) < ":" Then
                                                                                g.DrawString(Strings.Left(s0, 1), fonttype1, Brushes.Black, xx + xa, yy - 6 + 7)
                                                                                xa = xa + 15
                                                                                ya = ya + 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(s0, 1), fonttype1, Brushes.Black, xx + xa, yy - 6 + 7)
                                                                                xa = xa + 23
                                                                                ya = ya + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    s0 = s0.Remove(0, 1)
                                                                Next
                                                                ' The overline runs from s1.Length * 16 - 10 pixels
                                                                ' left of the pen to 5 pixels past it, at yy + 1.
                                                                ' For &2x&, the √ moves the pen on 19, 2 adds 15 and
                                                                ' x adds 18, ending at +52. The line then runs from
                                                                ' +52 - 32 + 10 = +30 to +57, starting just after
                                                                ' the √.
                                                                g.DrawLine(pen1b, (xx + xa) - s1.Length * 16 + 10, yy + 1, xx + xa + 5, yy + 1)
                                                            Else
                                                                ' @...@ draws the enclosed run in fonttype1 as one
                                                                ' string and advances 16 pixels per character. No
                                                                ' markers are interpreted inside it.
                                                                If Strings.Left(st, 1) = "@" Then   '文字＿
                                                                    st = st.Remove(0, 1) + "   "

                                                                    d = st.IndexOf("@")
                                                                    s1 = Strings.Left(st, d)

                                                                    s2 = ""
                                                                    For i2 = 1 To s1.Length + 2
                                                                        s2 = s2 & " "
                                                                    Next
                                                                    st = st.Remove(0, d) + s2
                                                                    g.DrawString(s1, fonttype1, Brushes.Black, xx + xa + 3, yy)
                                                                    xa = xa + s1.Length * 16
                                                                    ya = ya + s1.Length
                                                                Else
                                                                    ' ¢...¢ draws the run with an arc over it. DrawArc
                                                                    ' sweeps 170 degrees clockwise from 185; with y
                                                                    ' pointing down, that traces the top half of a
                                                                    ' 10-pixel-high ellipse. A two-character run gets a
                                                                    ' 24-pixel-wide arc, and any other length gets 36.
                                                                    If Strings.Left(st, 1) = "¢" Then   '〇を文字に囲む
                                                                        st = st.Remove(0, 1) + "   "

                                                                        d = st.IndexOf("¢")
                                                                        s1 = Strings.Left(st, d)
                                                                        s2 = ""
                                                                        For i2 = 1 To s1.Length + 2
                                                                            s2 = s2 & " "
                                                                        Next
                                                                        st = st.Remove(0, d) + s2
                                                                        g.DrawString(s1, fonttype1, Brushes.Black, xx + xa + 3, yy)
                                                                        If s1.Length = 2 Then
                                                                            g.DrawArc(pen1b, (xx + xa) + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, (xx + xa) + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        xa = xa + s1.Length * 16
                                                                        ya = ya + s1.Length
                                                                    Else
                                                                        ' Æ stacks a + over a - to form a plus-minus sign 17
                                                                        ' pixels wide.
                                                                        If Strings.Left(st, 1) = "Æ" Then    '+-
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + xa + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + xa + 3, yy + 8)
                                                                            xa = xa + 17
                                                                            ya = ya + 1
                                                                        Else
                                                                            ' ^ draws a small 2 on the text line, not raised
                                                                            ' like Ò.
                                                                            If Strings.Left(st, 1) = "^" Then   '2乗
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yy)
                                                                                xa = xa + 12
                                                                                ya = ya + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then   '2
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                                                                                    xa = xa + 12
                                                                                    ya = ya + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then   '3
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                                                                                        xa = xa + 12
                                                                                        ya = ya + 1
                                                                                    Else
                                                                                        ' #a/b# draws a fraction with numerator a stacked
                                                                                        ' over denominator b. Removing the opening # leaves
                                                                                        ' "a/b#...", so d is the numerator length. After
                                                                                        ' "a/" is cut, d is the denominator length, and st
                                                                                        ' is left at the closing #, which is dropped at the
                                                                                        ' end of the pass. A "/" and a closing "#" must both
                                                                                        ' follow, or Strings.Left throws on -1.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            d = st.IndexOf("/")
                                                                                            s1 = Strings.Left(st, d)

                                                                                            ' The long space pads make up for the numerator,
                                                                                            ' slash, denominator and markers all being taken in
                                                                                            ' one pass.
                                                                                            st = st.Remove(0, d + 1) + "                   　  "
                                                                                            d = st.IndexOf("#")
                                                                                            s2 = Strings.Left(st, d)
                                                                                            st = st.Remove(0, d) + "                    　 "
                                                                                            ' The pen moves 2 pixels right before any fraction
                                                                                            ' form is drawn.
                                                                                            xa = xa + 2
                                                                                            ' A numerator of exactly "0" is drawn as a single 0,
                                                                                            ' with no bar and no denominator.
                                                                                            If s1 = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + xa, yy)
                                                                                                xa = xa + 15
                                                                                                ya = ya + 1
                                                                                            Else
                                                                                                ' A denominator of "1" drops the fraction form and
                                                                                                ' draws the numerator inline at 15 pixels per
                                                                                                ' character.
                                                                                                If s2 = "1" Then
                                                                                                    g.DrawString(s1, fonttype1, Brushes.Black, xx + xa, yy)
                                                                                                    xa = xa + s1.Length * 15
                                                                                                    ya = ya + s1.ToString.Length
                                                                                                Else
                                                                                                    ' A shorter numerator is centred over the
                                                                                                    ' denominator: d is half of 14 pixels for each
                                                                                                    ' missing character. For #1/12#, d = 7, so the 1
                                                                                                    ' starts 7 pixels right of the denominator.
                                                                                                    ' Numerator glyphs sit at yy - 12, and each plain
                                                                                                    ' one takes 14 pixels.
                                                                                                    If s1.ToString.Length < s2.ToString.Length Then
                                                                                                        d = (s2.ToString.Length - s1.ToString.Length) * 7
                                                                                                        i2 = xx + xa + 5
                                                                                                        k = 0
                                                                                                        k1 = 0
                                                                                                        k2 = 0
                                                                                                        k4 = 0
                                                                                                        k3 = 0
                                                                                                        For i3 = 0 To s1.Length - 1
                                                                                                            ' A √ in the numerator records where its overline
                                                                                                            ' starts. zz is the pen just after the √, and mm
                                                                                                            ' counts the √ and everything after it. k and k4
                                                                                                            ' flag that a root was seen.
                                                                                                            If s1.Substring(i3, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, i2 + d, yy - 12)
                                                                                                                k1 = i2 + 15 + 5
                                                                                                                i2 = i2 + 15 + 2
                                                                                                                k = 6
                                                                                                                k4 = 2
                                                                                                                zz = i2
                                                                                                                mm = s1.Length - s1.IndexOf("√")
                                                                                                            Else
                                                                                                                If s1.Substring(i3, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, i2 + d, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, i2 + d, yy - 4)
                                                                                                                    i2 = i2 + 14
                                                                                                                Else
                                                                                                                    If s1.Substring(i3, 1) = "^" Then   '2乗
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, i2 + d + 4, yy - 12)
                                                                                                                        i2 = i2 + 10
                                                                                                                    Else
                                                                                                                        If s1.Substring(i3, 1) >= "a" And s1.Substring(i3, 1) <= "z" Then
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fonttype3, Brushes.Black, i2 + d, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fonttype1, Brushes.Black, i2 + d, yy - 12)
                                                                                                                        End If
                                                                                                                        i2 = i2 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a root, each later + or - stores in k3 a
                                                                                                            ' point 5 pixels into that sign, so k3 ends at the
                                                                                                            ' last such sign. This branch draws its overline
                                                                                                            ' from zz and mm instead.
                                                                                                            If k = 6 Then
                                                                                                                If s1.Substring(i3, 1) = "+" Or s1.Substring(i3, 1) = "-" Then
                                                                                                                    k3 = i2 + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The overline length comes from mm at 15 pixels per
                                                                                                        ' character, shifted by the same d as the numerator.
                                                                                                        ' For numerator "√3" over "abc": d = 7 and mm = 2,
                                                                                                        ' so the line runs from zz + 7 to zz + 30.
                                                                                                        If s1.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, (zz) + (d), (yy - 11), (zz + 15 * mm - 7 + d), (yy - 11))
                                                                                                        End If

                                                                                                        ' Denominator characters sit 11 pixels below the
                                                                                                        ' shifted yy (23 + yy - 12) at a fixed 15-pixel
                                                                                                        ' pitch. Letters use fonttype3 a little higher, and
                                                                                                        ' ^ becomes a small 2.
                                                                                                        For i3 = 0 To s2.Length - 1
                                                                                                            If s2.Substring(i3, 1) >= "a" And s2.Substring(i3, 1) <= "z" Then
                                                                                                                g.DrawString(s2.Substring(i3, 1), fonttype3, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If s2.Substring(i3, 1) = "^" Then   '2乗
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á draw a √ with a short overline one pitch
                                                                                                                    ' further on, 10 or 25 pixels long, and set
                                                                                                                    ' underbar. The rest of this denominator, and the
                                                                                                                    ' denominators of later fractions in the same call,
                                                                                                                    ' then drop 4 pixels until a Ý clears it.
                                                                                                                    If s2.Substring(i3, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 8)
                                                                                                                        underbar = True
                                                                                                                        g.DrawLine(pen1b, xx + xa + 15 + 15 * (i3 + 1), 25 + yy - 9, (xx + xa + 15 + 15 * (i3 + 1)) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If s2.Substring(i3, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 8)
                                                                                                                            underbar = True
                                                                                                                            g.DrawLine(pen1b, xx + xa + 15 + 15 * (i3 + 1), 25 + yy - 9, (xx + xa + 15 + 15 * (i3 + 1)) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If underbar = False Then

                                                                                                                                g.DrawString(s2.Substring(i3, 1), fonttype1, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(s2.Substring(i3, 1), fonttype1, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The bar spans the denominator. For #1/12#, ya0 = 2
                                                                                                        ' * 13 + 5 = 31, so the line goes from 5 to 44
                                                                                                        ' pixels past the pen at yy + 13. The pen then moves
                                                                                                        ' a further 31 + 12 = 43, and ya grows by the
                                                                                                        ' denominator length plus one.
                                                                                                        ya0 = s2.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, (xx + xa) + 5, 25 + yy - 12, (xx + xa) + (ya0) + 13, 25 + yy - 12)
                                                                                                        xa = xa + ya0 + 7 + 5
                                                                                                        ya = ya + s2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Here the numerator is at least as long as the
                                                                                                        ' denominator. The numerator starts unshifted, and d
                                                                                                        ' (7 pixels per extra character) moves the
                                                                                                        ' denominator right instead, plus k4 = 2 more after
                                                                                                        ' a root.
                                                                                                        d = (s1.ToString.Length - s2.ToString.Length) * 7
                                                                                                        i2 = xx + xa + 5
                                                                                                        k = 0
                                                                                                        k1 = 0
                                                                                                        k2 = 0
                                                                                                        k4 = 0
                                                                                                        k3 = 0
                                                                                                        For i3 = 0 To s1.Length - 1
                                                                                                            If s1.Substring(i3, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, i2, yy - 12)
                                                                                                                k1 = i2 + 15 + 5
                                                                                                                i2 = i2 + 15 + 2
                                                                                                                k = 6
                                                                                                                k4 = 2
                                                                                                            Else
                                                                                                                If s1.Substring(i3, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, i2, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, i2, yy - 4)
                                                                                                                    i2 = i2 + 14

                                                                                                                Else
                                                                                                                    If s1.Substring(i3, 1) = "^" Then   '2乗
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, i2 + 4, yy - 12)
                                                                                                                        i2 = i2 + 10
                                                                                                                    Else
                                                                                                                        If s1.Substring(i3, 1) >= "a" And s1.Substring(i3, 1) <= "z" Then
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fonttype3, Brushes.Black, i2, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fonttype1, Brushes.Black, i2, yy - 12)
                                                                                                                        End If
                                                                                                                        i2 = i2 + 14
                                                                                                                    End If

                                                                                                                End If
                                                                                                            End If
                                                                                                            If k = 6 Then
                                                                                                                If s1.Substring(i3, 1) = "+" Or s1.Substring(i3, 1) = "-" Then
                                                                                                                    k3 = i2 + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' With a root in the numerator, the overline runs
                                                                                                        ' from 5 pixels past the √ (k1). It ends at the last
                                                                                                        ' + or - after the √ (k3), or, with none, 5 pixels
                                                                                                        ' past the numerator (k2). For "√3+1": k1 is pen +
                                                                                                        ' 25 and the + sits at pen + 36, so k3 = pen + 41
                                                                                                        ' and the line covers only the 3.
                                                                                                        If k = 6 Then
                                                                                                            k2 = i2 + 5
                                                                                                            If k2 > k3 And k3 > 0 Then
                                                                                                                g.DrawLine(pen1b, k1, (yy - 11), k3, (yy - 11))
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, k1, (yy - 11), k2, (yy - 11))
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Denominator characters use the same 15-pixel pitch
                                                                                                        ' and glyph rules as in the branch above, shifted
                                                                                                        ' right by d + k4.
                                                                                                        For i3 = 0 To s2.Length - 1
                                                                                                            If s2.Substring(i3, 1) >= "a" And s2.Substring(i3, 1) <= "z" Then
                                                                                                                g.DrawString(s2.Substring(i3, 1), fonttype3, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If s2.Substring(i3, 1) = "^" Then   '2乗
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If s2.Substring(i3, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 8)
                                                                                                                        underbar = True
                                                                                                                        g.DrawLine(pen1b, xx + xa + 15 + d + k4 + 15 * (i3 + 1), 25 + yy - 9, (xx + xa + 15 + d + k4 + 15 * (i3 + 1)) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If s2.Substring(i3, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 8)
                                                                                                                            underbar = True
                                                                                                                            g.DrawLine(pen1b, xx + xa + 15 + d + k4 + 15 * (i3 + 1), 25 + yy - 9, (xx + xa + 15 + d + k4 + 15 * (i3 + 1)) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If underbar = False Then
                                                                                                                                g.DrawString(s2.Substring(i3, 1), fonttype1, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(s2.Substring(i3, 1), fonttype1, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The bar width follows the numerator: ya0 is 14 per
                                                                                                        ' character plus 5, and the line and advance add 6
                                                                                                        ' (k) after a root. For #12/5#, ya0 = 33, the line
                                                                                                        ' runs from 5 to 40 pixels past the pen, and the pen
                                                                                                        ' moves 40 further.
                                                                                                        ya0 = s1.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b, (xx + xa) + 5, 25 + yy - 12, (xx + xa) + (ya0) + 7 + k, 25 + yy - 12)
                                                                                                        xa = xa + ya0 + 7 + 5 + k - 5
                                                                                                        ya = ya + s1.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Any other character is drawn in fonttype1 on the
                                                                                            ' text line, including the spaces added as padding.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xa, yy)
                                                                                            ' A character that takes one Shift_JIS byte counts
                                                                                            ' as half-width: 14 pixels and one unit. Two-byte
                                                                                            ' characters take 28 pixels and two units, except °
                                                                                            ' which advances only 12 but still counts as two
                                                                                            ' units.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                xa = xa + 14
                                                                                                ya = ya + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    xa = xa + 12
                                                                                                Else
                                                                                                    xa = xa + 28
                                                                                                End If
                                                                                                ya = ya + 2
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Checked after every pass. With su = 30, a run of two-byte characters reaches xa = 29
            ' * 28 = 812 > 810 one character before ya would reach 60, so such lines hold 29
            ' characters. Half-width text breaks after 58 characters (812 pixels).
            If ya >= su * 2 Or xa > 27 * su Then
                ' Mid(st, 2, 1) is the character after the current one. A full-width, ASCII or
                ' half-width comma or full stop there is drawn at the end of this line instead of
                ' starting the next. Dropping the current character here lets the Remove below
                ' take the punctuation, and the appended space keeps the pass count covered.
                If (Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡") Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xa, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = xa
                ya = 0
                ' The next line starts 40 pixels lower, and xa and ya restart from the left edge
                ' xx.
                yy = yy + ha + (0)
                xa = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the scratch tile is released; g and img belong to the form and stay usable for
        ' later calls.
        g4.Dispose()
        img4.Dispose()

    End Sub
    ''' <summary>
    ''' Uses the same markup and wrapping as gyou2 for most marks, drawing through g3 onto
    ''' img3 (300 x 600), so anything past that size is clipped. Þ, Ý, ß and á are plain characters
    ''' here.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim xa, ya, d, ha, i, i2 As Integer
        Dim k, k1, k2, k3, k4, ya0, i3 As Integer
        Dim s1, s2, s0 As String
        ' Scratch tile for the stretched brackets, as in gyou2; it is released at the end of the
        ' call.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ha = 40 'fontの大きさ
        yy = 12 + yy

        xa = 0
        ya = 0
        For i = 1 To st.Length
            ' The lowercase test here is a plain range check on the first character, from "a" to
            ' "z".
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then  '小文字
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xa = xa + 22
                Else
                    xa = xa + 15

                End If
                ya = ya + 1
            Else
                If Strings.Left(st, 1) = "$" Then      '倍角の文字
                    st = st.Remove(0, 1) + "   "

                    d = st.IndexOf("$")
                    s1 = Strings.Left(st, d)

                    s2 = ""
                    For i2 = 1 To s1.Length + 2
                        s2 = s2 & " "
                    Next
                    st = st.Remove(0, d) + s2
                    g3.DrawString(s1, fnti, Brushes.Black, xx + xa + 3, yy)
                    xa = xa + s1.Length * 32
                    ya = ya + s1.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then   '2
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                        xa = xa + 12
                        ya = ya + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then   '3
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                            xa = xa + 12
                            ya = ya + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then     '3
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yy)
                                xa = xa + 12
                                ya = ya + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then     '4
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + xa + 3, yy)
                                    xa = xa + 12
                                    ya = ya + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then     '左の（
                                        ' The whole 50 by 100 tile is filled white before each
                                        ' bracket glyph is drawn. The stretched 50 by 200 area
                                        ' pasted onto g3 is therefore opaque white apart from the
                                        ' glyph.
                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img4, xx + xa + 5, yy - 12, 50, 200)
                                        xa = xa + 11
                                        ya = ya + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then     '右の）
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img4, xx + xa + 3, yy - 12, 50, 200)
                                            xa = xa + 14 - 5 + 3
                                            ya = ya + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then   '{
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img4, xx + xa + 5, yy - 12, 50, 200)
                                                xa = xa + 11
                                                ya = ya + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then     '}
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img4, xx + xa + 3, yy - 12, 50, 200)
                                                    xa = xa + 14 - 5 + 3
                                                    ya = ya + 1
                                                Else
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) + "   "

                                                        d = st.IndexOf("&")
                                                        s1 = Strings.Left(st, d)

                                                        s2 = ""
                                                        For i2 = 1 To s1.Length + 2
                                                            s2 = s2 & " "
                                                        Next
                                                        st = st.Remove(0, d) + s2
                                                        ' Inside a square root, this version uses fixed
                                                        ' fonts, fntcc for letters and fnt for the rest, so
                                                        ' the bold choice from Form11 has no effect there.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + xa + 3, yy)
                                                        xa = xa + 19
                                                        ya = ya + 1
                                                        s0 = s1
                                                        For i2 = 1 To s1.Length
                                                            If Strings.Left(s0, 1) >= "a" And Strings.Left(s0, i) < "{" Then  '小文字
                                                                g3.DrawString(Strings.Left(s0, 1), fntcc, Brushes.Black, xx + xa, yy - 6 + 3)
                                                                If Strings.Left(s0, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    xa = xa + 18
                                                                Else
                                                                    xa = xa + 18
                                                                End If
                                                                ya = ya + 1
                                                            Else
                                                                If Strings.Left(s0, 1) = "^" Then    '2乗
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + xa, yy)
                                                                    xa = xa + 10
                                                                    ya = ya + 1
                                                                Else
                                                                    If Strings.Left(s0, 1) >= "'" And Strings.Left(s0, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(s0, 1), fnt, Brushes.Black, xx + xa, yy - 6 + 7)
                                                                        xa = xa + 15
                                                                        ya = ya + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(s0, 1), fnt, Brushes.Black, xx + xa, yy - 6 + 7)
                                                                        xa = xa + 23
                                                                        ya = ya + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            s0 = s0.Remove(0, 1)
                                                        Next
                                                        g3.DrawLine(pen1b, (xx + xa) - s1.Length * 16 + 10, yy + 1, xx + xa + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then   '文字＿
                                                            st = st.Remove(0, 1) + "   "

                                                            d = st.IndexOf("@")
                                                            s1 = Strings.Left(st, d)

                                                            s2 = ""
                                                            For i2 = 1 To s1.Length + 2
                                                                s2 = s2 & " "
                                                            Next
                                                            st = st.Remove(0, d) + s2
                                                            g3.DrawString(s1, fonttype1, Brushes.Black, xx + xa + 3, yy)
                                                            xa = xa + s1.Length * 16
                                                            ya = ya + s1.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then   '〇を文字に囲む
                                                                st = st.Remove(0, 1) + "   "

                                                                d = st.IndexOf("¢")
                                                                s1 = Strings.Left(st, d)
                                                                s2 = ""
                                                                For i2 = 1 To s1.Length + 2
                                                                    s2 = s2 & " "
                                                                Next
                                                                st = st.Remove(0, d) + s2
                                                                g3.DrawString(s1, fonttype1, Brushes.Black, xx + xa + 3, yy)
                                                                If s1.Length = 2 Then
                                                                    g3.DrawArc(pen1b, (xx + xa) + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, (xx + xa) + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                xa = xa + s1.Length * 16
                                                                ya = ya + s1.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then    '+-
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + xa + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + xa + 3, yy + 8)
                                                                    xa = xa + 17
                                                                    ya = ya + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then   '2乗
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yy)
                                                                        xa = xa + 12
                                                                        ya = ya + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then   '2
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                                                                            xa = xa + 12
                                                                            ya = ya + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then   '3
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yy - 12)
                                                                                xa = xa + 12
                                                                                ya = ya + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    d = st.IndexOf("/")
                                                                                    s1 = Strings.Left(st, d)

                                                                                    ' Same fraction parsing and padding as gyou2:
                                                                                    ' numerator up to "/", denominator up to the closing
                                                                                    ' "#", which the Remove at the bottom of the loop
                                                                                    ' takes.
                                                                                    st = st.Remove(0, d + 1) + "                   　  "
                                                                                    d = st.IndexOf("#")
                                                                                    s2 = Strings.Left(st, d)
                                                                                    st = st.Remove(0, d) + "                    　 "
                                                                                    xa = xa + 2
                                                                                    If s1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + xa, yy)
                                                                                        xa = xa + 15
                                                                                        ya = ya + 1
                                                                                    Else
                                                                                        If s2 = "1" Then
                                                                                            g3.DrawString(s1, fonttype1, Brushes.Black, xx + xa, yy)
                                                                                            xa = xa + s1.Length * 15
                                                                                            ya = ya + s1.ToString.Length
                                                                                        Else
                                                                                            If s1.ToString.Length < s2.ToString.Length Then
                                                                                                d = (s2.ToString.Length - s1.ToString.Length) * 7
                                                                                                i2 = xx + xa + 5
                                                                                                k = 0
                                                                                                k1 = 0
                                                                                                k2 = 0
                                                                                                k4 = 0
                                                                                                k3 = 0
                                                                                                For i3 = 0 To s1.Length - 1
                                                                                                    If s1.Substring(i3, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, i2 + d, yy - 12)
                                                                                                        k1 = i2 + 15 + 5
                                                                                                        i2 = i2 + 15 + 2
                                                                                                        k = 6
                                                                                                        k4 = 2
                                                                                                    Else
                                                                                                        If s1.Substring(i3, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, i2 + d, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, i2 + d, yy - 4)
                                                                                                            i2 = i2 + 14
                                                                                                        Else
                                                                                                            If s1.Substring(i3, 1) = "^" Then   '2乗
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, i2 + d + 4, yy - 12)
                                                                                                                i2 = i2 + 10
                                                                                                            Else
                                                                                                                If s1.Substring(i3, 1) >= "a" And s1.Substring(i3, 1) <= "z" Then
                                                                                                                    g3.DrawString(s1.Substring(i3, 1), fonttype3, Brushes.Black, i2 + d, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(s1.Substring(i3, 1), fonttype1, Brushes.Black, i2 + d, yy - 12)
                                                                                                                End If
                                                                                                                i2 = i2 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If k = 6 Then
                                                                                                        If s1.Substring(i3, 1) = "+" Or s1.Substring(i3, 1) = "-" Then
                                                                                                            k3 = i2 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' In this branch the root overline is shifted by d
                                                                                                ' along with the centred numerator. It runs from k1
                                                                                                ' + d to the last sign after the root (k3 + d), or
                                                                                                ' to the numerator end (k2 + d).
                                                                                                If k = 6 Then
                                                                                                    k2 = i2 + 5
                                                                                                    If k2 > k3 And k3 > 0 Then
                                                                                                        g3.DrawLine(pen1b, k1 + d, (yy - 11), k3 + d, (yy - 11))
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, k1 + d, (yy - 11), k2 + d, (yy - 11))
                                                                                                    End If
                                                                                                End If

                                                                                                ' Denominator characters are either lowercase
                                                                                                ' letters in fonttype3 or drawn as they are in
                                                                                                ' fonttype1; ^, ß and á get no special treatment
                                                                                                ' here.
                                                                                                For i3 = 0 To s2.Length - 1
                                                                                                    If s2.Substring(i3, 1) >= "a" And s2.Substring(i3, 1) <= "z" Then
                                                                                                        g3.DrawString(s2.Substring(i3, 1), fonttype3, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(s2.Substring(i3, 1), fonttype1, Brushes.Black, xx + xa + 5 + 15 * i3, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ya0 = s2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, (xx + xa) + 5, 25 + yy - 12, (xx + xa) + (ya0) + 13, 25 + yy - 12)
                                                                                                xa = xa + ya0 + 7 + 5
                                                                                                ya = ya + s2.ToString.Length + 1
                                                                                            Else
                                                                                                d = (s1.ToString.Length - s2.ToString.Length) * 7
                                                                                                i2 = xx + xa + 5
                                                                                                k = 0
                                                                                                k1 = 0
                                                                                                k2 = 0
                                                                                                k4 = 0
                                                                                                k3 = 0
                                                                                                For i3 = 0 To s1.Length - 1
                                                                                                    If s1.Substring(i3, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, i2, yy - 12)
                                                                                                        k1 = i2 + 15 + 5
                                                                                                        i2 = i2 + 15 + 2
                                                                                                        k = 6
                                                                                                        k4 = 2
                                                                                                    Else
                                                                                                        If s1.Substring(i3, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, i2, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, i2, yy - 4)
                                                                                                            i2 = i2 + 14

                                                                                                        Else
                                                                                                            If s1.Substring(i3, 1) = "^" Then   '2乗
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, i2 + 4, yy - 12)
                                                                                                                i2 = i2 + 10
                                                                                                            Else
                                                                                                                If s1.Substring(i3, 1) >= "a" And s1.Substring(i3, 1) <= "z" Then
                                                                                                                    g3.DrawString(s1.Substring(i3, 1), fonttype3, Brushes.Black, i2, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(s1.Substring(i3, 1), fonttype1, Brushes.Black, i2, yy - 12)
                                                                                                                End If
                                                                                                                i2 = i2 + 14
                                                                                                            End If

                                                                                                        End If
                                                                                                    End If

                                                                                                    If k = 6 Then
                                                                                                        If s1.Substring(i3, 1) = "+" Or s1.Substring(i3, 1) = "-" Then
                                                                                                            k3 = i2 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                If k = 6 Then
                                                                                                    k2 = i2 + 5
                                                                                                    If k2 > k3 And k3 > 0 Then
                                                                                                        g3.DrawLine(pen1b, k1, (yy - 11), k3, (yy - 11))
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, k1, (yy - 11), k2, (yy - 11))
                                                                                                    End If
                                                                                                End If
                                                                                                For i3 = 0 To s2.Length - 1
                                                                                                    If s2.Substring(i3, 1) >= "a" And s2.Substring(i3, 1) <= "z" Then
                                                                                                        g3.DrawString(s2.Substring(i3, 1), fonttype3, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(s2.Substring(i3, 1), fonttype1, Brushes.Black, xx + xa + 5 + d + k4 + 15 * i3, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ya0 = s1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + xa + 5, 25 + yy - 12, (xx + xa) + (ya0) + 7 + k, 25 + yy - 12)
                                                                                                xa = xa + ya0 + 7 + 5 + k - 5
                                                                                                ya = ya + s1.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xa, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        xa = xa + 14
                                                                                        ya = ya + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            xa = xa + 12
                                                                                        Else
                                                                                            xa = xa + 28
                                                                                        End If
                                                                                        ya = ya + 2
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If
            ' Same wrap and punctuation rule as gyou2, but drawing onto g3. img3 is only 300
            ' pixels wide, so for su of 12 or more (27 * 12 = 324) a line can reach the right edge
            ' and be clipped before the width check breaks it.
            If ya >= su * 2 Or xa > 27 * su Then
                If (Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡") Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xa, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = xa
                ya = 0
                yy = yy + ha + (0)
                xa = 0
            End If

            st = st.Remove(0, 1)
        Next
        ' Only the scratch tile is released; g3 and img3 stay with the form.
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet when the form loads. It fixes the font set, copies Form11's data,
    ''' clears img, and draws the title and optional name box twice, at y 0 and y 1040. It then lays
    ''' out items 1 to 10 for the chosen moniti(1) layout in both halves, adding answers in the
    ''' lower half, and shows img in PictureBox1. Layout codes other than 1, 2 and 4 leave only the
    ''' titles and name boxes.
    ''' </summary>
    Private Sub Form12_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim i, j, k, d, k1 As Integer
        Dim s1, s2, s3, st As String

        ' RadioButton1 on Form11 selects the bold fonts for body text, small digits, Latin letters
        ' and title; otherwise the regular fonts are used.
        If Form11.RadioButton1.Checked Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1

        End If
        ' Only indexes 0 to 100 are copied, so mondai(101) to mondai(120) stay Nothing. Form11's
        ' arrays need at least 101 elements, or this loop throws.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next
        ' Fills the whole bitmap with white, so the sheet shows and prints on white and not on the
        ' new bitmap's initial transparent pixels.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' With RadioButton40, the title is a fixed prefix plus TextBox1 at x 190; otherwise it is
        ' TextBox2 alone at x 100. Both use fonttype4.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' Optional name box: the fixed label at (800, 50) inside a 550 by 60 frame at (740, 30).
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' j is the vertical offset of the answer half. i is the answer column for odd items in
        ' layout 1, with even items at i + 650. It is 350 by default, 400 when moniti(10) is 2 and
        ' 300 when it is 3.
        j = 1040
        i = 350
        If moniti(10) = 2 Then i = 400

        If moniti(10) = 3 Then i = 300
        ' The answer-half title repeats the same text with a suffix appended, 1040 pixels lower.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + j)
        Else
            g.DrawString(Form11.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + j)
        End If
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + j)
            g.DrawRectangle(pen1b, 740, 30 + j, 550, 60)
        End If

        ' Layout 1, upper half: the header mondai(0) at (0, 90), wrapping at 20 double-byte
        ' characters, then the items in two columns wrapping at 30.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            ' Odd items go on the left at y = 75k + 75 and even items on the right (x 650) at y =
            ' 75k. Items 1 and 2 share y 150, 3 and 4 share y 300, and so on up to 9 and 10 at
            ' 750: five rows 150 pixels apart.
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        ' StrConv turns the labels 1 to 9 into full-width digits; 10 is written
                        ' literally in half-width digits.
                        gyou2(650, 75 * k, "(10)  " + mondai(10), 30)

                    Else
                        gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 30)
                    End If
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 30)

                End If
            Next

        End If


        ' Layout 1, lower half: the same items, wrapping at 35. Each item can have up to three "="
        ' answer lines from monstkota(k), (k + 10) and (k + 20), at the answer column 0, 50 and
        ' 100 pixels below the item's y, inside its 150-pixel row. Empty or Nothing entries are
        ' skipped, because VB compares Nothing as equal to "".
        If moniti(1) = 1 Then
            gyou2(0, 90 + j, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        gyou2(650, 75 * k + j, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * k + j, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 35)


                    End If
                    If monstkota(k) <> "" Then
                        gyou2(i + 650, 75 * k + j, "=" + monstkota(k), 35)
                    End If
                    If monstkota(k + 10) <> "" Then
                        gyou2(i + 650, 75 * k + j + 50, "=" + monstkota(k + 10), 35)
                    End If
                    If monstkota(k + 20) <> "" Then
                        gyou2(i + 650, 75 * k + j + 100, "=" + monstkota(k + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * k + 75 + j, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then
                        gyou2(i, 75 * k + 75 + j, "=" + monstkota(k), 35)
                    End If
                    If monstkota(k + 10) <> "" Then
                        gyou2(i, 75 * k + 75 + j + 50, "=" + monstkota(k + 10), 35)
                    End If
                    If monstkota(k + 20) <> "" Then
                        gyou2(i, 75 * k + 75 + j + 100, "=" + monstkota(k + 20), 35)
                    End If
                End If
            Next

        End If
        ' Layout 2's upper half is drawn the same way as layout 1's.
        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        gyou2(650, 75 * k, "(10)  " + mondai(10), 30)
                    Else
                        gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 30)
                    End If
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 30)
                End If
            Next
        End If
        If moniti(1) = 2 Then
            ' Layout 2 puts answers at a fixed x of 70, or 720 in the right column, starting 50
            ' pixels below the item, with at most two answers per item.
            i = 70
            gyou2(0, 90 + j, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        gyou2(650, 75 * k + j, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * k + j, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 35)
                    End If
                    If monstkota(k) <> "" Then
                        gyou2(i + 650, 75 * k + j + 50, "=" + monstkota(k), 35)
                    End If

                    If monstkota(k + 10) <> "" Then
                        gyou2(i + 650, 75 * k + j + 100, "=" + monstkota(k + 10), 35)
                    End If
                Else
                    gyou2(0, 75 * k + 75 + j, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then
                        gyou2(i, 75 * k + 75 + j + 50, "=" + monstkota(k), 35)
                    End If
                    If monstkota(k + 10) <> "" Then
                        gyou2(i, 75 * k + 75 + j + 100, "=" + monstkota(k + 10), 35)
                    End If
                End If
            Next

        End If
        ' k1 makes layout 4's rule 30 pixels longer when moniti(10) is 3.
        If moniti(10) = 3 Then k1 = 30 Else k1 = 0

        ' Layout 4 splits each item into three parts at its first two backslashes: "a\b\c" gives
        ' s1 "a", s2 "b" and s3 "c". s1 goes 140 right of the label on the label's line; s2 (at
        ' +100) and s3 (at +140) go 30 lower. A 180-pixel rule (210 with k1) is drawn 72 below the
        ' item top.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                s1 = ""
                s2 = ""
                s3 = ""
                st = mondai(k)
                ' mondai(1) to mondai(10) must each contain at least two backslashes. A missing
                ' one makes IndexOf return -1 and Substring throw, which ends the load before
                ' PictureBox1 is set. Any text after the second backslash, including further
                ' backslashes, stays in s3.
                d = st.IndexOf("\")
                s1 = st.Substring(0, d)
                st = st.Substring(d + 1)
                d = st.IndexOf("\")
                s2 = st.Substring(0, d)
                s3 = st.Substring(d + 1)
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        gyou2(650, 75 * k, "(" + k.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")", 30)
                    End If
                    gyou2(650 + 100, 75 * k + 30, s2, 15)
                    gyou2(650 + 140, 75 * k, s1, 15)
                    gyou2(650 + 140, 75 * k + 30, s3, 15)
                    ' The rule's y matches each column's top: 75k + 72 for even items and 75k + 75
                    ' + 72 for odd ones.
                    g.DrawLine(pen1b, 650 + 100, (75 * k) + 72, (650 + 100 + 180 + k1), (75 * k) + 72)

                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")", 30)
                    gyou2(0 + 100, 75 * k + 75 + 30, s2, 15)
                    gyou2(0 + 140, 75 * k + 75, s1, 15)
                    gyou2(0 + 140, 75 * k + 75 + 30, s3, 15)
                    g.DrawLine(pen1b, 0 + 100, (75 * k) + 75 + 72, (0 + 100 + 180 + k1), (75 * k) + 75 + 72)
                End If


            Next

        End If
        ' i is reset to 0 and added to every x in the layout 4 answer half, so that half lines up
        ' with the upper one.
        i = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + j, mondai(0), 20)
            For k = 1 To 10
                s1 = ""
                s2 = ""
                s3 = ""
                st = mondai(k)
                d = st.IndexOf("\")
                s1 = st.Substring(0, d)
                st = st.Substring(d + 1)
                d = st.IndexOf("\")
                s2 = st.Substring(0, d)
                s3 = st.Substring(d + 1)
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        gyou2(650, 75 * k + j, "(" + k.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * k + j, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")", 30)
                    End If
                    gyou2(650 + 100 + i, 75 * k + 30 + j, s2, 15)
                    gyou2(650 + 100 + i + 40, 75 * k + j, s1, 15)
                    gyou2(650 + 100 + i + 40, 75 * k + 30 + j, s3, 15)
                    g.DrawLine(pen1b, 650 + i + 100, (75 * k) + 72 + j, (650 + i + 100 + 180 + k1), (75 * k) + 72 + j)
                    ' Only the answer half draws monkotas(k), in the s1 column 60 pixels below the
                    ' item's top.
                    gyou2(650 + 100 + i + 40, 75 * k + 60 + j, monkotas(k), 15)
                Else
                    gyou2(0 + i, 75 * k + 75 + j, "(" + StrConv(k.ToString, VbStrConv.Wide, 0) + ")", 30)
                    gyou2(100 + i, 75 * k + 75 + 30 + j, s2, 15)
                    gyou2(100 + i + 40, 75 * k + 75 + j, s1, 15)
                    gyou2(100 + i + 40, 75 * k + 75 + 30 + j, s3, 15)
                    g.DrawLine(pen1b, 100 + i, (75 * k) + 75 + 72 + j, (100 + 180 + i + k1), (75 * k) + 75 + 72 + j)
                    gyou2(140 + i, 75 * k + 75 + 60 + j, monkotas(k), 15)
                End If
            Next
        End If
        ' PictureBox1 shows img itself, not a copy, so the print and clipboard handlers read this
        ' same bitmap.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then puts the displayed sheet image on the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim ret As DialogResult
        ret = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If (ret = DialogResult.Yes) Then

            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
