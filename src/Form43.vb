' Builds a printable worksheet image and lets the user print it or copy it. When the form loads,
' it reads options, titles and question data from Form41 and chooses fonts. It then paints a
' 1310×1940 bitmap white, draws the title and an optional name box, and lays out six questions in
' two columns in the upper half, with the same questions and their answers from y = 1040 down, all
' through gyou2; the bitmap then goes into PictureBox1. gyou2 walks a marked-up string one
' character at a time, turning marker characters into exponents, roots, stacked fractions, tall
' brackets and arcs while wrapping lines by a unit and pixel budget; gyou23 and kakko draw the
' same way onto the separate img3 surface, and gkakko onto the page. Button1 prints the shown
' image on one page after a print dialog and a page-setup dialog, and clicking the image copies it
' to the clipboard. fonttype1 to fonttype4 are assigned only in Form43_Load, so the renderers
' depend on it having run first.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class Form43

    Dim memoryImage As Bitmap
    'キャンバスになるImageオブジェクトを作成する
    Public canvas As New Bitmap(1310, 1940)
    'ImageオブジェクトのGraphicsオブジェクトを作成する
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Page bitmap that every gyou2 and gkakko call draws on through g. Form43_Load paints it
    ''' white, fills it and assigns it to PictureBox1, so it stays alive for display, printing and
    ''' copying. Questions occupy the upper part and the answer copy starts 1040 pixels down.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300×600 surface that gyou23 and kakko draw on through g3, separate from img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' gyou2, gyou23, kakko and gkakko declare their own local pic and pg, which hide these fields
    ''' inside those methods.
    ''' </summary>
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23, FontStyle.Regular)

    ''' <summary>
    ''' Fixed fonts. Form43_Load copies one set of them into fonttype1 to fonttype4, while fnti,
    ''' fnt, fntt and fntcc are used directly by the root and multi-digit markers whatever that
    ''' choice is.
    ''' </summary>
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16, FontStyle.Regular)
    Dim fnt As New Font("ＭＳ 明朝", 20, FontStyle.Regular)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40, FontStyle.Regular)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26, FontStyle.Regular)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16, FontStyle.Regular)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20, FontStyle.Regular)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Regular)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)

    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws fraction bars, root overlines, arcs, rules under layout 4 and the name box;
    ''' pen2b draws the rules of layout 3's answer column.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Filled from Form41 in Form43_Load. moniti(1) chooses the layout and moniti(10) lengthens
    ''' layout 4's rules. mondai(0) is the header text and mondai(1) to mondai(6) are the six
    ''' questions. monkotas(i) is the answer for question i, and monstkota holds extra answer rows
    ''' at i, i + 10 and i + 20 for layout 1 and at i + 40 to i + 80 for layout 3.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Chosen in Form43_Load: fonttype1 for body text and digits, fonttype2 for the small exponent
    ''' digits, fonttype3 for italic letters and fonttype4 for the title. The renderers pass them
    ''' straight to DrawString, so they must be set before any drawing.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the Shift_JIS bytes of the text. The renderers call it on a single character and
    ''' compare the result with the character count. One byte per character means a half-width glyph
    ''' (advance 14 px, one unit); otherwise the glyph is full-width (two units).
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' ("abcde", 2) gives "de" and ("ab", 5) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
       ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then

            Return stTarget.Substring(stTarget.Length - iLength)

        Else

            Return stTarget

        End If

    End Function

    ''' <summary>
    ''' Takes characters from the start instead of the end: ("abcde", 2) gives "ab". An iLength past
    ''' the end returns the string unchanged, and a negative one makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
       ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then

            Return stTarget.Substring(0, iLength)

        Else

            Return stTarget

        End If

    End Function

    ''' <summary>
    ''' Prints the page image. The PrintDialog comes first, and only if it returns OK does the
    ''' PageSetupDialog follow; cancelling either skips Print. pd_PrintPage then stretches
    ''' PictureBox1.Image into the margin rectangle, so the bitmap's 1310×1940 proportions are kept
    ''' only if the margins happen to match, and it always reports a single page. PictureBox1.Image
    ''' must already be set, which Form43_Load does.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '印刷可能オブジェクトの作成
        Dim pd As New PrintDocument()

        '印刷ボタンを押したとき
        '印刷するときに呼び出されるイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログをつくる
        Dim dlg As New PrintDialog()
        '印刷ドキュメント指定
        dlg.Document = pd

        'ページ設定ダイアログをつくる
        Dim setup_dlg As New PageSetupDialog()
        'ページ設定印刷ドキュメント設定
        setup_dlg.Document = pd
        ' EnableMetric lets the dialog show millimetres, while Margins stay in hundredths of an
        ' inch. So 150 here is 1.5 inches on every side, and these become the starting margins of
        ' the document the dialogs edit.
        setup_dlg.EnableMetric = True
        '余白設定
        setup_dlg.PageSettings.Margins.Top = 150
        setup_dlg.PageSettings.Margins.Bottom = 150
        setup_dlg.PageSettings.Margins.Right = 150
        setup_dlg.PageSettings.Margins.Left = 150

        'ダイアログを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            'ページ設定
            If setup_dlg.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If
        ' Reached on every path, including when either dialog is cancelled, so all three objects
        ' are released.
        setup_dlg.Dispose()
        dlg.Dispose()
        pd.Dispose()
    End Sub

    '印刷するときに呼び出される
    Private Sub pd_PrintPage(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '印刷するRectangleオブジェクト作成（余白を設定）
        Dim rect As Rectangle = e.MarginBounds
        '画像の描画
        e.Graphics.DrawImage(Me.PictureBox1.Image, rect)

        '次ページがないことを知らせる
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" into a 30×60 white scratch bitmap and stretches it onto g3 at 30 pixels wide and
    ''' bai pixels tall, giving a brace of any height. The target rectangle sits 10 px left of and
    ''' 13 px above (xx, yy). The white background is opaque, so whatever g3 held under that
    ''' rectangle is covered.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim pic As New Bitmap(30, 60)
        Dim pg As Graphics = Graphics.FromImage(pic)

        pg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        pg.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(pic, xx - 10, yy - 13, 30, bai)
        pg.Dispose()
        pic.Dispose()

    End Sub

    ''' <summary>
    ''' Same stretched brace as kakko, drawn onto the page bitmap through g instead of g3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim pic As New Bitmap(30, 60)
        Dim pg As Graphics = Graphics.FromImage(pic)

        pg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        pg.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(pic, xx - 10, yy - 13, 30, bai)
        pg.Dispose()
        pic.Dispose()

    End Sub
    ''' <summary>
    ''' Renders marked-up text on g from (xx, yy) with line wrapping. It reads st from the front one
    ''' character at a time: ordinary characters are drawn and advance the pen offset nx, while
    ''' marker characters draw exponents, roots, fractions, tall brackets or arcs. su is the line
    ''' budget: a line breaks once j, the width in half-width units, reaches su × 2 or nx exceeds 27
    ''' × su pixels, and the next line starts 40 px lower at xx. Paired markers need their closing
    ''' partner in st; otherwise IndexOf yields −1 and Strings.Left throws.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim pic As New Bitmap(50, 100)
        Dim pg As Graphics = Graphics.FromImage(pic)


        Dim i As Integer
        ' Set by "Þ" and cleared by "Ý", and also set by a root in a denominator. It only moves
        ' later denominator characters 4 px lower, and it lasts for the rest of the call.
        Dim yokomojiFlag As Boolean = False
        i = 40
        ' Shifts the baseline 12 px down so that raised parts drawn at yy − 12 (exponents,
        ' numerators, brackets) start at the caller's yy.
        yy = 12 + yy
        Dim nx As Integer
        nx = 0
        Dim j As Integer
        j = 0
        Dim jd As Integer
        Dim seisuu As String
        Dim bunsu As String
        Dim t As String
        Dim bb As String

        ' The pass count is fixed at the starting length, and each pass removes one character at
        ' its end. Markers that swallow several characters in one pass append spaces to st to make
        ' up for what they remove. Those spaces later go through the plain-character branch,
        ' drawing blanks and advancing nx by 14 each (28 for the full-width one), which also
        ' counts toward the wrap test.
        For a As Integer = 1 To st.Length

            ' "Þ" and "Ý" only toggle yokomojiFlag; they draw nothing and add nothing to nx or j.
            If Strings.Left(st, 1) = "Þ" Then
                yokomojiFlag = True

            ElseIf Strings.Left(st, 1) = "Ý" Then
                yokomojiFlag = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, a) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + nx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    nx = nx + 22
                Else
                    nx = nx + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                '多項定数
                st = st.Remove(0, 1)
                ' $content$ marker. After the opening "$" is removed, jd is the index of the
                ' closing "$". The content is then removed but the closing "$" stays at the front,
                ' so the loop's own removal consumes it. The appended spaces (3 here and content
                ' length + 2 below) make up for the characters taken in this pass.
                st = st & "   "
                jd = st.IndexOf("$")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                ' The whole content is drawn as one fnti string, and nx advances 32 px per
                ' character; "$12$" moves nx by 64 and j by 2.
                g.DrawString(seisuu, fnti, Brushes.Black, xx + nx + 3, yy)
                nx = nx + seisuu.Length * 32
                j = j + seisuu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" draw a small 2 or 3 raised 12 px; "~" and "¡" draw 3 and 4 in the
                ' same small font on the baseline. Each advances 12 px and one unit.
                g.DrawString("2", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 12
                j = j + 1


            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Brackets are drawn into the 50×100 scratch bitmap, with only its top 35 rows
                ' painted white, and then stretched to 50×200, so the glyph comes out twice as
                ' tall. A new Bitmap starts transparent, so only the stretched 70 px white band
                ' covers what is already on g.
                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(pic, xx + nx + 5, yy - 12, 50, 200)
                nx = nx + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(pic, xx + nx + 3, yy - 12, 50, 200)

                ' A closing bracket advances 12 px (14 − 5 + 3); an opening one advances 11.
                nx = nx + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(pic, xx + nx + 5, yy - 12, 50, 200)
                nx = nx + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(pic, xx + nx + 3, yy - 12, 50, 200)
                nx = nx + 14 - 5 + 3
                j = j + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' &content& marker, a square root, with the same extraction and padding as "$".
                ' The radical is drawn in fnt, then each content character is placed one by one so
                ' the overline can span them.
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("&")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g.DrawString("√", fnt, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 19
                j = j + 1
                bb = seisuu
                ' Letters advance 18 px and a "^" draws a small 2 and advances 10. Characters from
                ' "'" through "9" in code order (digits and the punctuation between them) advance
                ' 15, and anything else advances 23; each counts one unit.
                For c As Integer = 1 To seisuu.Length

                    If Strings.Left(bb, 1) >= "a" And Strings.Left(bb, a) < "{" Then
                        g.DrawString(Strings.Left(bb, 1), fonttype3, Brushes.Black, xx + nx, yy - 6 + 3)
                        If Strings.Left(bb, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            nx = nx + 18
                        Else
                            nx = nx + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(bb, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + nx, yy)
                        nx = nx + 10
                        j = j + 1
                    ElseIf Strings.Left(bb, 1) >= "'" And Strings.Left(bb, 1) < ":" Then
                        g.DrawString(Strings.Left(bb, 1), fonttype1, Brushes.Black, xx + nx, yy - 6 + 7)
                        nx = nx + 15
                        j = j + 1
                    Else
                        g.DrawString(Strings.Left(bb, 1), fonttype1, Brushes.Black, xx + nx, yy - 6 + 7)
                        nx = nx + 23
                        j = j + 1
                    End If
                    bb = bb.Remove(0, 1)
                Next
                ' The overline at yy + 1 ends 5 px past the last character and starts len × 16 −
                ' 10 px before the end. For "&12&": the radical takes 19, then 15 + 15, so nx ends
                ' 49 past its start and the line runs from 27 to 54 px past that start.
                g.DrawLine(pen1b, xx + nx - seisuu.Length * 16 + 10, yy + 1, xx + nx + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                ' @content@ marker: the content is drawn as a single fonttype1 string at 16 px and
                ' one unit per character, and the wrap test runs only after the whole group.
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("@")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g.DrawString(seisuu, fonttype1, Brushes.Black, xx + nx + 3, yy)
                nx = nx + seisuu.Length * 16
                j = j + seisuu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢content¢ marker: drawn like "@" with an arc over it. DrawArc starts at 185° and
                ' sweeps 170° clockwise, which traces the top of the ellipse. Two characters get a
                ' 24 px wide arc, and any other length gets 36 px.
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("¢")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g.DrawString(seisuu, fonttype1, Brushes.Black, xx + nx + 3, yy)
                If seisuu.Length = 2 Then
                    g.DrawArc(pen1b, xx + nx + 8, yy - 2, 24, 10, 185, 170) '（始点X座標, 始点Y座標, Width, Height, 開始角度, 掃引角度）
                Else
                    g.DrawArc(pen1b, xx + nx + 8, yy - 2, 36, 10, 185, 170) '（始点X座標, 始点Y座標, Width, Height, 開始角度, 掃引角度）
                End If
                nx = nx + seisuu.Length * 16
                j = j + seisuu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then

                ' "Æ" stacks "+" over "-" 10 px apart and advances 17.
                g.DrawString("+", fonttype1, Brushes.Black, xx + nx + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + nx + 3, yy + 8)
                nx = nx + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' "^" draws a small 2 on the baseline, not raised like "Ò".
                g.DrawString("2", fonttype2, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' #numerator/denominator# marker. The numerator runs up to the first "/" and the
                ' denominator from there to the next "#"; that "#" is left at the front for the
                ' loop's removal. Spaces (two here, then 22 characters after each part) are
                ' appended to make up for the removed text. If the "/" or the closing "#" is
                ' missing, Strings.Left gets −1 and throws.
                st = st.Remove(0, 1)
                st = st & "  "
                jd = st.IndexOf("/")
                bunsu = Strings.Left(st, jd)
                st = st.Remove(0, jd + 1)
                st = st & "                   " & "　  "
                jd = st.IndexOf("#")
                bb = Strings.Left(st, jd)
                st = st.Remove(0, jd)
                st = st & "                    " & "　 "


                ' Every fraction starts 2 px after the previous item.
                nx = nx + 2
                ' A numerator of exactly "0" prints a single 0 and ignores the denominator. A
                ' denominator of exactly "1" prints the numerator inline, so "#5/1#" draws 5 and
                ' advances 15 px.
                If bunsu = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + nx, yy)
                    nx = nx + 15
                    j = j + 1
                ElseIf bb = "1" Then
                    g.DrawString(bunsu, fonttype1, Brushes.Black, xx + nx, yy)
                    nx = nx + bunsu.Length * 15

                    j = j + bunsu.ToString.Length
                Else

                    Dim bunsukai As Integer
                    ' Stacked fraction whose denominator is longer: bunsukai shifts the numerator
                    ' right by 7 px per character of length difference. For "#1/12#", bunsukai is
                    ' 7, the 1 is drawn at nx + 12, and the denominator digits are drawn at nx + 5
                    ' and nx + 20.
                    If bunsu.ToString.Length < bb.ToString.Length Then
                        bunsukai = (bb.ToString.Length - bunsu.ToString.Length) * 7
                        Dim pluskai As Integer
                        Dim rutnx As Integer
                        Dim ccs As Integer
                        Dim cce As Integer
                        Dim xxx As Integer
                        Dim xxxx As Integer
                        Dim xxxxx As Integer
                        Dim rutsu As Integer
                        pluskai = xx + nx + 5
                        rutnx = 0
                        ccs = 0
                        xxxx = 0
                        cce = 0
                        xxxxx = 0
                        For k As Integer = 0 To bunsu.Length - 1
                            ' A "√" in the numerator draws a radical and records in xxx where the
                            ' overline starts. rutsu counts the characters from the first √ to the
                            ' end of the numerator, √ included, and sets the overline length (15
                            ' px each, less 7).
                            If bunsu.Substring(k, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pluskai + bunsukai, yy - 12)

                                ccs = pluskai + 15 + 5
                                pluskai = pluskai + 15 + 2
                                rutnx = 6
                                xxxx = 2
                                xxx = pluskai
                                rutsu = bunsu.Length - bunsu.IndexOf("√")
                            ElseIf bunsu.Substring(k, 1) = "Æ" Then

                                g.DrawString("+", fonttype1, Brushes.Black, pluskai + bunsukai, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, pluskai + bunsukai, yy - 4)


                                pluskai = pluskai + 14
                            ElseIf bunsu.Substring(k, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, pluskai + bunsukai + 4, yy - 12)
                                pluskai = pluskai + 10

                            ElseIf bunsu.Substring(k, 1) >= "a" And bunsu.Substring(k, 1) <= "z" Then
                                g.DrawString(bunsu.Substring(k, 1), fonttype3, Brushes.Black, pluskai + bunsukai, yy - 12 - 5 + 2)
                                pluskai = pluskai + 14
                            Else
                                g.DrawString(bunsu.Substring(k, 1), fonttype1, Brushes.Black, pluskai + bunsukai, yy - 12)
                                pluskai = pluskai + 14

                            End If

                            If rutnx = 6 Then
                                If bunsu.Substring(k, 1) = "+" Or bunsu.Substring(k, 1) = "-" Then
                                    xxxxx = pluskai + 5 - 14
                                End If
                            End If
                        Next

                        ' Numerator root overline at yy − 11. For a numerator of "√3", rutsu is 2,
                        ' so the line starts 17 px after the radical's x and runs 23 px.
                        If bunsu.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, xxx + bunsukai, yy - 11, xxx + bunsukai + 15 * rutsu - 7, yy - 11)
                        End If
                        pluskai = xx + nx + 5 + 0
                        ' Denominator characters sit 23 px below the numerator, 15 px apart,
                        ' starting at nx + 5 with no centring offset in this branch.
                        For k As Integer = 0 To bb.Length - 1
                            If bb.Substring(k, 1) >= "a" And bb.Substring(k, 1) <= "z" Then
                                g.DrawString(bb.Substring(k, 1), fonttype3, Brushes.Black, pluskai + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf bb.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, pluskai + 15 * k, 23 + yy - 12 + 2)
                            ElseIf bb.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 8)
                                yokomojiFlag = True
                                g.DrawLine(pen1b, xx + nx + 15 + 15 * (k + 1), 25 + yy - 9, xx + nx + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf bb.Substring(k, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 8)
                                yokomojiFlag = True
                                g.DrawLine(pen1b, xx + nx + 15 + 15 * (k + 1), 25 + yy - 9, xx + nx + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If yokomojiFlag = False Then
                                    g.DrawString(bb.Substring(k, 1), fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(bb.Substring(k, 1), fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length comes from the denominator: rutnx = len × 13 + 5, and the bar
                        ' runs from nx + 5 to nx + rutnx + 13. For "#1/12#", rutnx is 31, the bar
                        ' runs from nx + 5 to nx + 44, nx advances 43 and j advances 3.
                        rutnx = bb.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + nx + 5, 25 + yy - 12, xx + nx + rutnx + 13, 25 + yy - 12)

                        nx = nx + rutnx + 7 + 5
                        j = j + bb.ToString.Length + 1
                    Else
                        ' Numerator at least as long as the denominator: here the denominator is
                        ' shifted right by bunsukai instead, plus 2 px more (xxxx) when the
                        ' numerator holds a root.
                        bunsukai = (bunsu.ToString.Length - bb.ToString.Length) * 7
                        Dim pluskai As Integer
                        Dim rutnx As Integer
                        Dim ccs As Integer
                        Dim cce As Integer
                        Dim xxxx As Integer
                        Dim xxxxx As Integer
                        Dim sennx As Integer
                        pluskai = xx + nx + 5

                        rutnx = 0
                        ccs = 0
                        cce = 0
                        xxxx = 0
                        xxxxx = 0
                        For k As Integer = 0 To bunsu.Length - 1
                            If bunsu.Substring(k, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pluskai, yy - 12)

                                ccs = pluskai + 15 + 5

                                pluskai = pluskai + 15 + 2
                                rutnx = 6
                                xxxx = 2

                            ElseIf bunsu.Substring(k, 1) = "Æ" Then

                                g.DrawString("+", fonttype1, Brushes.Black, pluskai, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, pluskai, yy - 4)
                                pluskai = pluskai + 14
                            ElseIf bunsu.Substring(k, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, pluskai + 4, yy - 12)
                                pluskai = pluskai + 10

                            ElseIf bunsu.Substring(k, 1) >= "a" And bunsu.Substring(k, 1) <= "z" Then
                                g.DrawString(bunsu.Substring(k, 1), fonttype3, Brushes.Black, pluskai, yy - 12 - 5)
                                pluskai = pluskai + 14
                            Else
                                g.DrawString(bunsu.Substring(k, 1), fonttype1, Brushes.Black, pluskai, yy - 12)
                                pluskai = pluskai + 14
                            End If

                            ' After a root, each "+" or "-" stores in xxxxx that sign's x plus 5;
                            ' a later sign overwrites an earlier one.
                            If rutnx = 6 Then
                                If bunsu.Substring(k, 1) = "+" Or bunsu.Substring(k, 1) = "-" Then
                                    xxxxx = pluskai + 5 - 14
                                End If
                            End If
                        Next
                        ' The root overline runs from just after the radical (ccs) to 5 px past
                        ' the numerator's end, or only to the last sign after the root when one
                        ' was found. For "√2+1", the line stops at the "+", so the 1 stays
                        ' outside.
                        If rutnx = 6 Then
                            cce = pluskai + 5
                            If cce > xxxxx And xxxxx > 0 Then
                                g.DrawLine(pen1b, ccs, yy - 11, xxxxx, yy - 11)
                            Else
                                g.DrawLine(pen1b, ccs, yy - 11, cce, yy - 11)
                            End If

                        End If
                        pluskai = xx + nx + 5 + bunsukai + xxxx

                        For k As Integer = 0 To bb.Length - 1
                            If bb.Substring(k, 1) >= "a" And bb.Substring(k, 1) <= "z" Then
                                g.DrawString(bb.Substring(k, 1), fonttype3, Brushes.Black, pluskai + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf bb.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, pluskai + 15 * k, 23 + yy - 12 + 2)
                            ElseIf bb.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 8)
                                yokomojiFlag = True
                                g.DrawLine(pen1b, xx + nx + 15 + bunsukai + xxxx + 15 * (k + 1), 25 + yy - 9, xx + nx + 15 + bunsukai + xxxx + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf bb.Substring(k, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 8)
                                yokomojiFlag = True

                                g.DrawLine(pen1b, xx + nx + 15 + bunsukai + xxxx + 15 * (k + 1), 25 + yy - 9, xx + nx + 15 + bunsukai + xxxx + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If yokomojiFlag = False Then
                                    g.DrawString(bb.Substring(k, 1), fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(bb.Substring(k, 1), fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next

                        ' The bar width comes from the numerator: sennx = len × 14 + 5, plus rutnx
                        ' (6 with a root). For "#3/4#", sennx is 19, the bar runs from nx + 5 to
                        ' nx + 26, nx advances 26 and j advances 2.
                        sennx = bunsu.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + nx + 5, 25 + yy - 12, xx + nx + sennx + 7 + rutnx, 25 + yy - 12)
                        nx = nx + sennx + 7 + 5 + rutnx - 5
                        j = j + bunsu.ToString.Length + 1

                    End If
                End If
            Else
                ' Any other character, including the padding spaces, is drawn in fonttype1 on the
                ' baseline.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + nx, yy)
                ' LenB tells half-width (one Shift_JIS byte: 14 px, one unit) from full-width (two
                ' units and 28 px, except "°" at 12 px).
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    nx = nx + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        nx = nx + 12
                    Else
                        nx = nx + 28
                    End If

                    j = j + 2
                End If
            End If
            ' Wrap test after each drawn item: with su = 30, a line ends at 60 units (30
            ' full-width characters) or once nx passes 810 px. An item drawn in one pass, such as
            ' a fraction, can overshoot the limit before the test runs.
            If j >= su * 2 Or nx > 27 * su Then

                ' If the next character is one of the four listed full stops or commas, it is
                ' drawn at the end of this line instead of opening the next one. The current
                ' character is dropped here, the loop's removal then drops the punctuation, and
                ' one space is appended to keep the count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + nx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                jd = nx
                j = 0
                ' The next line starts 40 px lower at the left edge xx, with nx and j reset.
                yy = yy + i
                nx = 0
            End If
            ' Consumes the character just handled; multi-character markers rely on this step to
            ' drop their closing marker.
            st = st.Remove(0, 1)
        Next
        pg.Dispose()
        pic.Dispose()

    End Sub
    ''' <summary>
    ''' The same markup and wrapping as gyou2, drawn onto g3. Its fractions have no "ß"/"á"
    ''' root or "^" handling in the denominator, and there is no yokomojiFlag.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim pic As New Bitmap(50, 100)
        Dim pg As Graphics = Graphics.FromImage(pic)


        Dim i As Integer
        i = 40
        yy = 12 + yy
        Dim nx As Integer
        nx = 0
        Dim j As Integer
        j = 0
        Dim jd As Integer
        Dim seisuu As String
        Dim bunsu As String
        Dim t As String
        Dim bb As String

        For a As Integer = 1 To st.Length

            ' Here letters are tested as "a" through "z" on the first character.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + nx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    nx = nx + 22
                Else
                    nx = nx + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                '多項定数
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("$")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g3.DrawString(seisuu, fnti, Brushes.Black, xx + nx + 3, yy)
                nx = nx + seisuu.Length * 32
                j = j + seisuu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then


                g3.DrawString("2", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 12
                j = j + 1


            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Here the whole 50×100 scratch bitmap is painted white each time, so the
                ' stretched 50×200 rectangle fully covers what lies under it on g3.
                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(pic, xx + nx + 5, yy - 12, 50, 200)
                nx = nx + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(pic, xx + nx + 3, yy - 12, 50, 200)

                nx = nx + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(pic, xx + nx + 5, yy - 12, 50, 200)
                nx = nx + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(pic, xx + nx + 3, yy - 12, 50, 200)
                nx = nx + 14 - 5 + 3
                j = j + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("&")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g3.DrawString("√", fnt, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 19
                j = j + 1
                bb = seisuu
                For c As Integer = 1 To seisuu.Length

                    If Strings.Left(bb, 1) >= "a" And Strings.Left(bb, a) < "{" Then
                        ' Root content in this routine uses fntcc for letters and fnt for other
                        ' characters, rather than fonttype3 and fonttype1, so it does not follow
                        ' the bold setting.
                        g3.DrawString(Strings.Left(bb, 1), fntcc, Brushes.Black, xx + nx, yy - 6 + 3)
                        If Strings.Left(bb, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            nx = nx + 18
                        Else
                            nx = nx + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(bb, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + nx, yy)
                        nx = nx + 10
                        j = j + 1
                    ElseIf Strings.Left(bb, 1) >= "'" And Strings.Left(bb, 1) < ":" Then
                        g3.DrawString(Strings.Left(bb, 1), fnt, Brushes.Black, xx + nx, yy - 6 + 7)
                        nx = nx + 15
                        j = j + 1
                    Else
                        g3.DrawString(Strings.Left(bb, 1), fnt, Brushes.Black, xx + nx, yy - 6 + 7)
                        nx = nx + 23
                        j = j + 1
                    End If
                    bb = bb.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + nx - seisuu.Length * 16 + 10, yy + 1, xx + nx + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("@")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g3.DrawString(seisuu, fonttype1, Brushes.Black, xx + nx + 3, yy)
                nx = nx + seisuu.Length * 16
                j = j + seisuu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   "
                jd = st.IndexOf("¢")
                seisuu = Strings.Left(st, jd)
                t = ""
                For b As Integer = 1 To seisuu.Length + 2
                    t = t & " "
                Next
                st = st.Remove(0, jd)
                st = st & t

                g3.DrawString(seisuu, fonttype1, Brushes.Black, xx + nx + 3, yy)
                If seisuu.Length = 2 Then
                    g3.DrawArc(pen1b, xx + nx + 8, yy - 2, 24, 10, 185, 170) '（始点X座標, 始点Y座標, Width, Height, 開始角度, 掃引角度）
                Else
                    g3.DrawArc(pen1b, xx + nx + 8, yy - 2, 36, 10, 185, 170) '（始点X座標, 始点Y座標, Width, Height, 開始角度, 掃引角度）
                End If
                nx = nx + seisuu.Length * 16
                j = j + seisuu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then

                g3.DrawString("+", fonttype1, Brushes.Black, xx + nx + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + nx + 3, yy + 8)
                nx = nx + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + nx + 3, yy)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + nx + 3, yy - 12)
                nx = nx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1)
                st = st & "  "
                jd = st.IndexOf("/")
                bunsu = Strings.Left(st, jd)
                st = st.Remove(0, jd + 1)
                st = st & "                   " & "　  "
                jd = st.IndexOf("#")
                bb = Strings.Left(st, jd)
                st = st.Remove(0, jd)
                st = st & "                    " & "　 "


                nx = nx + 2
                If bunsu = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + nx, yy)
                    nx = nx + 15
                    j = j + 1
                ElseIf bb = "1" Then
                    g3.DrawString(bunsu, fonttype1, Brushes.Black, xx + nx, yy)
                    nx = nx + bunsu.Length * 15

                    j = j + bunsu.ToString.Length
                Else

                    Dim bunsukai As Integer
                    If bunsu.ToString.Length < bb.ToString.Length Then
                        bunsukai = (bb.ToString.Length - bunsu.ToString.Length) * 7
                        Dim pluskai As Integer
                        Dim rutnx As Integer
                        Dim ccs As Integer
                        Dim cce As Integer
                        Dim xxxx As Integer
                        Dim xxxxx As Integer
                        pluskai = xx + nx + 5
                        rutnx = 0
                        ccs = 0
                        xxxx = 0
                        cce = 0
                        xxxxx = 0
                        For k As Integer = 0 To bunsu.Length - 1
                            If bunsu.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, pluskai + bunsukai, yy - 12)

                                ccs = pluskai + 15 + 5

                                pluskai = pluskai + 15 + 2
                                ' The overline is drawn as soon as the root is met, starting right
                                ' after the radical and covering 15 px per character from the √ to
                                ' the end, less 7.
                                g3.DrawLine(pen1b, pluskai + bunsukai, yy - 11, pluskai + bunsukai + 15 * (bunsu.Length - k) - 7, yy - 11)
                                rutnx = 6
                                xxxx = 2

                            ElseIf bunsu.Substring(k, 1) = "Æ" Then

                                g3.DrawString("+", fonttype1, Brushes.Black, pluskai + bunsukai, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, pluskai + bunsukai, yy - 4)
                                pluskai = pluskai + 14
                            ElseIf bunsu.Substring(k, 1) = "^" Then

                                g3.DrawString("2", fonttype2, Brushes.Black, pluskai + bunsukai + 4, yy - 12)
                                pluskai = pluskai + 10

                            ElseIf bunsu.Substring(k, 1) >= "a" And bunsu.Substring(k, 1) <= "z" Then
                                g3.DrawString(bunsu.Substring(k, 1), fonttype3, Brushes.Black, pluskai + bunsukai, yy - 12 - 5 + 2)
                                pluskai = pluskai + 14
                            Else
                                g3.DrawString(bunsu.Substring(k, 1), fonttype1, Brushes.Black, pluskai + bunsukai, yy - 12)
                                pluskai = pluskai + 14

                            End If

                            If rutnx = 6 Then
                                If bunsu.Substring(k, 1) = "+" Or bunsu.Substring(k, 1) = "-" Then
                                    xxxxx = pluskai + 5 - 14
                                End If
                            End If
                        Next

                        pluskai = xx + nx + 5 + 0
                        For k As Integer = 0 To bb.Length - 1
                            If bb.Substring(k, 1) >= "a" And bb.Substring(k, 1) <= "z" Then
                                g3.DrawString(bb.Substring(k, 1), fonttype3, Brushes.Black, pluskai + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bb.Substring(k, 1), fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        rutnx = bb.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + nx + 5, 25 + yy - 12, xx + nx + rutnx + 13, 25 + yy - 12)

                        nx = nx + rutnx + 7 + 5
                        j = j + bb.ToString.Length + 1
                    Else
                        bunsukai = (bunsu.ToString.Length - bb.ToString.Length) * 7
                        Dim pluskai As Integer
                        Dim rutnx As Integer
                        Dim ccs As Integer
                        Dim cce As Integer
                        Dim xxxx As Integer
                        Dim xxxxx As Integer
                        Dim sennx As Integer
                        pluskai = xx + nx + 5

                        rutnx = 0
                        ccs = 0
                        cce = 0
                        xxxx = 0
                        xxxxx = 0
                        For k As Integer = 0 To bunsu.Length - 1
                            If bunsu.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, pluskai, yy - 12)

                                ccs = pluskai + 15 + 5

                                pluskai = pluskai + 15 + 2
                                rutnx = 6
                                xxxx = 2

                            ElseIf bunsu.Substring(k, 1) = "Æ" Then

                                g3.DrawString("+", fonttype1, Brushes.Black, pluskai, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, pluskai, yy - 4)
                                pluskai = pluskai + 14
                            ElseIf bunsu.Substring(k, 1) = "^" Then

                                g3.DrawString("2", fonttype2, Brushes.Black, pluskai + 4, yy - 12)
                                pluskai = pluskai + 10

                            ElseIf bunsu.Substring(k, 1) >= "a" And bunsu.Substring(k, 1) <= "z" Then
                                g3.DrawString(bunsu.Substring(k, 1), fonttype3, Brushes.Black, pluskai, yy - 12 - 5 + 2)
                                pluskai = pluskai + 14
                            Else
                                g3.DrawString(bunsu.Substring(k, 1), fonttype1, Brushes.Black, pluskai, yy - 12)
                                pluskai = pluskai + 14
                            End If

                            If rutnx = 6 Then
                                If bunsu.Substring(k, 1) = "+" Or bunsu.Substring(k, 1) = "-" Then
                                    xxxxx = pluskai + 5 - 14
                                End If
                            End If
                        Next
                        If rutnx = 6 Then
                            cce = pluskai + 5
                            If cce > xxxxx And xxxxx > 0 Then
                                g3.DrawLine(pen1b, ccs, yy - 11, xxxxx, yy - 11)
                            Else
                                g3.DrawLine(pen1b, ccs, yy - 11, cce, yy - 11)
                            End If

                        End If
                        pluskai = xx + nx + 5 + bunsukai + xxxx

                        For k As Integer = 0 To bb.Length - 1
                            If bb.Substring(k, 1) >= "a" And bb.Substring(k, 1) <= "z" Then
                                g3.DrawString(bb.Substring(k, 1), fonttype3, Brushes.Black, pluskai + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bb.Substring(k, 1), fonttype1, Brushes.Black, pluskai + 15 * k, 23 + yy - 12)
                            End If
                        Next

                        sennx = bunsu.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + nx + 5, 25 + yy - 12, xx + nx + sennx + 7 + rutnx, 25 + yy - 12)
                        nx = nx + sennx + 7 + 5 + rutnx - 5
                        j = j + bunsu.ToString.Length + 1


                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + nx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    nx = nx + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        nx = nx + 12
                    Else
                        nx = nx + 28
                    End If

                    j = j + 2
                End If
            End If
            ' Same wrap rule as gyou2: su × 2 units or 27 × su pixels, with a 40 px line pitch.
            If j >= su * 2 Or nx > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + nx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                jd = nx
                j = 0
                yy = yy + i
                nx = 0
            End If
            st = st.Remove(0, 1)
        Next
        pg.Dispose()
        pic.Dispose()

    End Sub
    ''' <summary>
    ''' Composes the page once when the form loads. It chooses fonts, copies data and paints the
    ''' white background, then draws headers for the question half and the answer half and the
    ''' layout chosen by moniti(1); finally the bitmap goes to PictureBox1. Layouts 1 (also reached
    ''' from 2 and 22), 3 and 4 are drawn; any other value leaves only the headers.
    ''' </summary>
    Private Sub Form43_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' RadioButton1 on Form41 selects the bold set (bold body, bold small digits, bold italic
        ' letters, bold title); otherwise the regular set is used.
        If Form41.RadioButton1.Checked = True Then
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

        ' Copies indices 0 to 100 of each array from Form41, replacing this form's values.
        For l As Integer = 0 To 100
            Me.mondai(l) = Form41.mondai(l)

            moniti(l) = Form41.moniti(l)
            monstkota(l) = Form41.monstkota(l)
            monkotas(l) = Form41.monkotas(l)
        Next


        ' The bitmap starts transparent, so it is painted white before anything else; the printout
        ' and the clipboard copy then have a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' Title: with RadioButton40, a fixed prefix plus TextBox1 at x 190; otherwise TextBox2 at
        ' x 100.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If
        ' Optional name-field text inside a 550×60 frame at the top right.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        Dim ax As Integer
        Dim ay As Integer

        ' ax is the vertical offset of the answer half (1040 px down the 1940 px page); ay is the
        ' indent of answer lines under a question in layout 1.
        ax = 1040 'bunkatukai
        ay = 70

        ' The answer half repeats the title with a suffix and, when chosen, the name box, both
        ' shifted down by ax.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form41.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + ax)

        Else
            g.DrawString(Form41.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + ax)

        End If

        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + ax)
            g.DrawRectangle(pen1b, 740, 30 + ax, 550, 60)
        End If

        ' 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If


        '1-3-1
        If moniti(1) = 1 Then
            ' Layout 1 question half: the header at y 90 with a budget of 20, then six questions
            ' labelled with full-width numbers from StrConv. Odd questions go in the left column
            ' at x 0 and even ones at x 650, pairing into rows: y 150 for 1 and 2, 400 for 3 and
            ' 4, and 650 for 5 and 6.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                End If
            Next
        End If

        '1-14-1
        If moniti(1) = 1 Then
            ' Answer half of layout 1: the same questions shifted down by ax, with a wider budget
            ' of 35.
            gyou2(0, 90 + ax, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)

                    ' Up to three answer lines per question, each prefixed "=", come from
                    ' monstkota(i), (i + 10) and (i + 20). They are indented by ay and placed 50,
                    ' 100 and 150 px below the question; empty entries are skipped and leave their
                    ' slot blank. For question 2 they land at x 720 and y 1240, 1290 and 1340.
                    If Not monstkota(i) = "" Then
                        gyou2(ay + 650, 125 * i + ax - 100 + 50, "=" & monstkota(i), 35)
                    End If
                    If Not monstkota(i + 10) = "" Then
                        gyou2(ay + 650, 125 * i + ax + 50 - 100 + 50, "=" & monstkota(i + 10), 35)
                    End If
                    If Not monstkota(i + 20) = "" Then
                        gyou2(ay + 650, 125 * i + ax + 100 - 100 + 50, "=" & monstkota(i + 20), 35)
                    End If

                Else
                    gyou2(0, 125 * i + 125 + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    If Not monstkota(i) = "" Then
                        gyou2(ay, 125 * i + 125 + ax - 100 + 50, "=" & monstkota(i), 35)
                    End If
                    If Not monstkota(i + 10) = "" Then
                        gyou2(ay, 125 * i + 125 + ax + 50 - 100 + 50, "=" & monstkota(i + 10), 35)
                    End If
                    If Not monstkota(i + 20) = "" Then
                        gyou2(ay, 125 * i + 125 + ax + 100 - 100 + 50, "=" & monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If

        '1-4-1
        If moniti(1) = 3 Then
            ' The layout 3 question half matches layout 1's.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                End If
            Next
        End If

        Dim lnx As Integer

        '1-4-2
        If moniti(1) = 3 Then
            ' Layout 3 answer half: lnx = 300 places a worked column right of each question.
            ' monkotas(i) heads it, monstkota(i + 40) to (i + 70) follow 30 px apart while
            ' stepping right, and (i + 80) fills the last two rows. Three 2 px rules sit 40, 100
            ' and 160 px below the question, and "=" with monkotas(i) goes 50 px under the
            ' question. For question 1 (y 1190), the column starts at x 400 and the rules reach x
            ' 600.
            lnx = 300
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "" & mondai(i), 35)
                    gyou2(50 + lnx + 650 + 50, 125 * i + ax - 100, monkotas(i), 35)
                    gyou2(50 + lnx + 650 - 7, 125 * i + ax - 100 + 30, monstkota(i + 40), 35)
                    gyou2(50 + lnx + 650 + 50, 125 * i + ax - 100 + 60, monstkota(i + 50), 35)
                    gyou2(50 + lnx + 650 + 100, 125 * i + ax - 100 + 90, monstkota(i + 60), 35)
                    gyou2(50 + lnx + 650 + 100, 125 * i + ax - 100 + 120, monstkota(i + 70), 35)
                    gyou2(50 + lnx + 650 + 160, 125 * i + ax - 100 + 150, monstkota(i + 80), 35)
                    gyou2(50 + lnx + 650 + 160, 125 * i + ax - 100 + 180, monstkota(i + 80), 35)
                    g.DrawLine(pen2b, lnx + 650 + 50 + 50 - 9, 125 * i + ax - 100 + 40, lnx + 650 + 250 + 50, 125 * i + ax - 100 + 40)
                    g.DrawLine(pen2b, lnx + 650 + 50 + 50 - 7, 125 * i + ax - 100 + 50 * 2, lnx + 650 + 250 + 50, 125 * i + ax - 100 + 50 * 2)

                    g.DrawLine(pen2b, lnx + 650 + 50 + 50 + 50, 125 * i + ax - 100 + 50 * 3 + 10, lnx + 650 + 200 + 100, 125 * i + ax - 100 + 50 * 3 + 10)

                    gyou2(720, 125 * i + ax - 100 + 50, "=" & monkotas(i), 35)
                Else
                    gyou2(0, 125 * i + 125 + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "" & mondai(i), 35)
                    gyou2(lnx + 50 + 50, 125 * i + 125 + ax - 100, monkotas(i), 35)
                    gyou2(lnx + 50 - 7, 125 * i + 125 + ax - 100 + 30, monstkota(i + 40), 35)
                    gyou2(lnx + 50 + 50, 125 * i + 125 + ax - 100 + 60, monstkota(i + 50), 35)
                    gyou2(lnx + 50 + 100, 125 * i + 125 + ax - 100 + 90, monstkota(i + 60), 35)
                    gyou2(lnx + 50 + 100, 125 * i + 125 + ax - 100 + 120, monstkota(i + 70), 35)
                    gyou2(lnx + 50 + 160, 125 * i + 125 + ax - 100 + 150, monstkota(i + 80), 35)
                    gyou2(lnx + 50 + 160, 125 * i + 125 + ax - 100 + 180, monstkota(i + 80), 35)
                    g.DrawLine(pen2b, lnx + 100 - 9, 125 * i + 125 + ax - 100 + 40, lnx + 300, 125 * i + 125 + ax - 100 + 40)
                    g.DrawLine(pen2b, lnx + 100 - 9, 125 * i + 125 + ax - 100 + 100, lnx + 300, 125 * i + 125 + ax - 100 + 100)
                    g.DrawLine(pen2b, lnx + 100 + 50, 125 * i + 125 + ax - 100 + 160, lnx + 300, 125 * i + 125 + ax - 100 + 160)

                    gyou2(70, 125 * i + 125 + ax - 100 + 50, "=" & monkotas(i), 35)
                End If
            Next
        End If

        ' ax is reset so layout 4's question half is drawn at the top of the page.
        ax = 0
        Dim moza As Integer
        ' moza lengthens layout 4's rules by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            moza = 30
        Else
            moza = 0
        End If
        '1-16-1
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                Dim kado As String
                kado = ""
                Dim v As String
                v = ""
                Dim w As String
                w = ""
                Dim tt As String
                tt = mondai(i)
                Dim kakoi As Integer
                ' Each layout 4 question has three parts split by backslashes: kado before the
                ' first, v between the two, and w after the second (any further backslashes stay
                ' in w). "a\b\c" gives kado a, v b and w c. With fewer than two backslashes,
                ' IndexOf yields −1 and Substring throws.
                kakoi = tt.IndexOf("\")
                kado = tt.Substring(0, kakoi)
                tt = tt.Substring(kakoi + 1)
                kakoi = tt.IndexOf("\")
                v = tt.Substring(0, kakoi)
                w = tt.Substring(kakoi + 1)

                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(720 + 30, 125 * i + ax - 100 + 30, v, 15)
                    gyou2(720 + 70, 125 * i + ax - 100, kado, 15)
                    gyou2(720 + 70, 125 * i + ax - 100 + 30, w, 15)

                    g.DrawLine(pen1b, 720 + 30, 125 * i + ax - 100 + 72, 930 + moza, 125 * i + ax - 100 + 72)

                Else
                    gyou2(0, 125 * i + 125 + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + ax + 30, v, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + ax, kado, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + ax + 30, w, 15)

                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + moza, 125 * i + 125 - 100 + 72)

                End If
            Next
        End If

        '1-16-2
        Dim cx As Integer
        cx = 0
        ' Answer half of layout 4: the same arrangement shifted down by ax, with monkotas(i) a
        ' further 30 px below w. cx moves the block sideways and is 0 here.
        ax = 1040 'bunkatukai
        If moniti(1) = 4 Then
            For i = 1 To 6
                Dim kado As String
                kado = ""
                Dim v As String
                v = ""
                Dim w As String
                w = ""
                Dim tt As String
                tt = mondai(i)
                Dim kakoi As Integer
                kakoi = tt.IndexOf("\")
                kado = tt.Substring(0, kakoi)
                tt = tt.Substring(kakoi + 1)
                kakoi = tt.IndexOf("\")
                v = tt.Substring(0, kakoi)
                w = tt.Substring(kakoi + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + cx, 125 * i + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + cx + 100, 125 * i + ax - 100 + 30, v, 15)
                    gyou2(650 + cx + 100 + 40, 125 * i + ax - 100, kado, 15)
                    gyou2(650 + cx + 100 + 40, 125 * i + ax - 100 + 30, w, 15)
                    g.DrawLine(pen1b, 650 + cx + 100, 125 * i + ax - 100 + 72, 650 + cx + 100 + 180 + moza, 125 * i + ax - 100 + 72)
                    gyou2(650 + cx + 100 + 40, 125 * i + ax - 100 + 30 * 2, monkotas(i), 15)
                Else
                    gyou2(0 + cx, 125 * i + 125 + ax - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + cx, 125 * i + 125 - 100 + ax + 30, v, 15)
                    gyou2(100 + cx + 40, 125 * i + 125 - 100 + ax, kado, 15)
                    gyou2(100 + cx + 40, 125 * i + 125 - 100 + ax + 30, w, 15)

                    g.DrawLine(pen1b, 100 + cx, 125 * i + ax + 125 - 100 + 72, 100 + cx + 180 + moza, 125 * i + ax + 125 - 100 + 72)

                    gyou2(100 + cx + 40, 125 * i + ax + 125 - 100 + 30 * 2, monkotas(i), 15)
                End If
            Next
        End If


        ' The picture box now holds img itself, which is what is shown, printed by Button1 and
        ' copied by a click.
        PictureBox1.Image = img


    End Sub

    ''' <summary>
    ''' Asks for confirmation and copies the displayed image to the clipboard. Passing True to
    ''' SetDataObject keeps the data there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Click
        ' MessageBoxボタン　結果判定用変数宣言　
        Dim Ret As DialogResult

        Ret = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If Ret = DialogResult.Yes Then
            ' クリップボードへ送る
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")

        End If

    End Sub
End Class
