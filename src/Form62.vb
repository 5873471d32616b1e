''' <summary>
''' Builds a printable worksheet as one 1310x1950 bitmap, shows it in PictureBox1, and lets the user
''' print it or copy it to the clipboard. On load it copies the problem arrays and option states
''' from Form61 and picks a bold or a regular font set. It then lays out ten numbered items in two
''' columns twice: the questions at the top, and the same questions with their answers starting 1040
''' pixels lower. Each piece of text goes through gyou2, a marker-driven typesetter. gyou2 walks a
''' string one leading character at a time, draws plain characters and expands delimited spans into
''' fractions, square roots, italic runs, arcs and superscripts, moving a horizontal cursor and
''' wrapping lines. gyou23 and kakko apply the same drawing to the smaller img3 through g3, and
''' printing scales whatever image PictureBox1 holds into the page margins.
''' </summary>
Public Class Form62
    ' ダブルバッファリング
    Dim memoryImage As Bitmap               ' 一時表示用
    Public canvas As New Bitmap(1310, 1950)     ' 描画用
    Public gc As Graphics = Graphics.FromImage(canvas) ' 描画用Graphicsオブジェクト
    ''' <summary>
    ''' The sheet that Form62_Load and gyou2 draw on through g. Its 1950-pixel height holds the
    ''' question half at the top and the answer half, which starts at y 1040 (zz in Form62_Load).
    ''' The same Bitmap object is later handed to PictureBox1, so printing and the clipboard read it
    ''' directly.
    ''' </summary>
    Dim img As New Bitmap(1310, 1950)     ' 描画用
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2 and pic are allocated with their Graphics objects, but no shown method draws on them.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)     ' 描画用
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of g3, which is written by kakko and gyou23. It is narrower than img, so long lines
    ''' drawn there are clipped at 300 pixels.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)     ' 描画用
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)     ' 描画用
    Dim pg As Graphics = Graphics.FromImage(pic) ' グラフ描画用Graphicsオブジェクト

    ''' <summary>
    ''' Fixed fonts. Form62_Load copies one bold or one regular subset of them into fonttype1 to
    ''' fonttype4. fntc is used for the braces in kakko, fnti for "$" spans, fnt for the root sign,
    ''' and fntcc and fntt inside gyou23 roots.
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
    ''' pen1b draws fraction bars, root overbars and arcs. pen2b draws the thicker working-line
    ''' rules of layout mode 3.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random

    ''' <summary>
    ''' Layout options copied from Form61. moniti(1) picks the sheet layout (1, 2, 22, 3 or 4).
    ''' moniti(10) changes the answer column offset zz2 and widens the mode-4 rule through j.
    ''' </summary>
    Public moniti(100) As Integer ' 問題形式表示
    ''' <summary>
    ''' One answer string per item, index 1 to 10. Modes 3 and 4 draw it as the final answer.
    ''' </summary>
    Public monkotas(100) As String ' 進数答え
    ''' <summary>
    ''' Index 0 is the heading line and 1 to 10 are the item texts. Only 0 to 100 are filled from
    ''' Form61; slots 101 to 120 stay Nothing.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer lines for item k are stored at k, k+10 and k+20 in modes 1, 2 and 22. Mode 3 uses
    ''' k+40 through k+70 for the four lines of working.
    ''' </summary>
    Public monstkota(100) As String ' 仮答え
    Public monnum As Integer ' 問題数
    ''' <summary>
    ''' These stay Nothing until Form62_Load assigns them. gyou2 and gyou23 pass them straight to
    ''' DrawString, so both must only run after that assignment.
    ''' </summary>
    Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font
    ''' <summary>
    ''' Counts Shift_JIS bytes. ASCII and half-width katakana take one byte and full-width
    ''' characters take two. gyou2 compares this with Length to tell narrow characters from wide
    ''' ones: "A" gives 1 = 1, while "あ" has Length 1 but LenB 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than that. For
    ''' example, sRight("12345", 2) is "45" and sRight("ab", 5) is "ab".
    ''' </summary>
    Public Shared Function sRight(stTarget As String, _
                                   iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function


    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. For example,
    ''' sLeft("12345", 2) is "12" and sLeft("ab", 5) is "ab".
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, _
                                 iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Printing asks twice: the print dialog first, then the page setup dialog. Printing happens
    ''' only when both return OK, and cancelling either one skips it. PrintPage then draws the
    ''' single sheet.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' 印刷ドキュメント変数(印刷設定を保持)
        Dim pd As New Printing.PrintDocument
        ' 印刷のときに呼ばれる
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        ' プリントダイアログ(印刷時の設定など)
        Dim printDlg As New PrintDialog
        ' printDlgに印刷設定をセット(印刷ドキュメント設定)
        printDlg.Document = pd
        ' ページ設定
        Dim dlg As New PageSetupDialog ' ページ設定ダイアログ
        ' Linking the dialog to pd makes dlg.PageSettings point at pd's default page settings, so
        ' the margins set next reach the PrintPage event as MarginBounds.
        dlg.Document = pd ' ページ設定ダイアログをpdの設定にセット
        dlg.EnableMetric = True
        ' Margins are held in hundredths of an inch, so 150 is 1.5 inches on every side.
        ' EnableMetric only changes the units the dialog shows, not the stored values.
        dlg.PageSettings.Margins.Top = 150 ' 上余白
        dlg.PageSettings.Margins.Bottom = 150 ' 下余白
        dlg.PageSettings.Margins.Right = 150 ' 右余白
        dlg.PageSettings.Margins.Left = 150 ' 左余白

        ' 印刷ダイアログを表示
        If printDlg.ShowDialog() = DialogResult.OK Then
            ' OKボタンが押されたらページ設定ダイアログを要求
            If dlg.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage synchronously and returns only after the page is
                ' produced. Because of that, the Dispose calls below run after printing has
                ' finished.
                pd.Print()
            End If
        End If
        dlg.Dispose()
        printDlg.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Stretches PictureBox1's image into the margin rectangle. Width and height are scaled
    ''' independently, so the 1310x1950 sheet fills the printable area whatever the paper's
    ''' proportions.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' マージンを含めた表示範囲
        Dim rect As Rectangle = e.MarginBounds

        ' 描画
        e.Graphics.DrawImage(PictureBox1.Image, rect)  ' 一枚印刷で印刷終了


        ' Only one page exists, so this ends the print job after the first PrintPage call.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" glyph on a white 30x60 tile, then stretches the tile on g3 to 30 wide by bai
    ''' tall, starting 10 pixels left of and 13 pixels above (xx, yy). A bai of 120 doubles the
    ''' glyph's height. The tile's white background covers whatever lies under that area.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        '{
        Dim img_t As New Bitmap(30, 60)
        Dim gtable As Graphics = Graphics.FromImage(img_t)
        gtable.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gtable.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The offsets (-10, -13) line the brace's tip up with text drawn at (xx, yy). The stretch
        ' keeps the width at 30, so only the height changes.
        g3.DrawImage(img_t, xx - 10, yy - 13, 30, bai)


        ' The temporary tile and its Graphics are released on every call.
        gtable.Dispose()
        img_t.Dispose()
    End Sub


    ''' <summary>
    ''' Same brace drawing as kakko, but onto the main sheet through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        '{
        Dim img_t As New Bitmap(30, 60)
        Dim gtable As Graphics = Graphics.FromImage(img_t)
        gtable.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gtable.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img_t, xx - 10, yy - 13, 30, bai)
        gtable.Dispose()
        img_t.Dispose()
    End Sub
    ''' <summary>
    ''' Typesets st starting at (xx, yy) on g. d is the x cursor in pixels, and e counts
    ''' narrow-character units for wrapping. su sets the wrap width. Each pass handles the first
    ''' character of st and then removes it. The For bound is read only once at the start. Because
    ''' of that, every marker that swallows a span pads st with spaces, so st never runs out before
    ''' the loop ends. The padding is drawn as blanks at the end of the line.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer) ' #分数 &平方根 @括弧
        ' su 改行用
        Dim f, f2, g0, c, d, e, h, i, j, k, l, m, n, root_s, gyou_d As Integer
        Dim c1, c2, c3, c4, c5 As String
        Dim img_t As New Bitmap(50, 100)
        Dim gtable As Graphics = Graphics.FromImage(img_t)
        ' keisan_f starts False for each call. Once set by Þ, ß or á, it stays set until a Ý.
        ' While set, denominator characters sit 4 pixels lower (yy-8 instead of yy-12).
        Dim keisan_f As Boolean = False
        Dim root_x, root_kosuu As Integer


        ' Line pitch: each wrap moves yy down by 40 pixels.
        c = 40


        ' Text is lowered 12 pixels, so superscripts and numerators drawn at yy-12 still start at
        ' the caller's y.
        yy = 12 + yy
        d = 0
        e = 0
        For f = 1 To st.Length
            ' Þ and Ý are switches only. They are not drawn and do not move d or e.
            If Strings.Left(st, 1) = "Þ" Then
                keisan_f = True
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ý" Then
                keisan_f = False
                GoTo step101
            End If
            ' Lowercase letters a to z are drawn in the italic letter font, 4 pixels higher. "m"
            ' and "w" advance 22 pixels and every other letter 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, f) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + d, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d = d + 22
                Else
                    d = d + 15
                End If

                e = e + 1
                GoTo step101

            End If
            ' "$text$" draws text as one italic run. For "$ab$X": st becomes "ab$X   ", i is 2,
            ' and c1 is "ab". Removing the span leaves "$X   " plus 4 spaces. The closing "$" is
            ' removed at the end of this pass, so X is drawn next. Each span character advances 32
            ' pixels.
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("$")
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g.DrawString(c1, fnti, Brushes.Black, xx + d + 3, yy)
                d = d + c1.Length * 32
                e = e + c1.Length
                GoTo step101
            End If
            ' Ò and Ó draw a raised 2 or 3, lifted 12 pixels, in the small font. "~" and "¡" draw
            ' 3 and 4 at text height. All four advance 12 pixels.
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + d + 3, yy)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            ' Brackets are drawn on the 50x100 tile and scaled onto the sheet at 50x200, which
            ' doubles their height. Only the top 35 tile rows are cleared to white, so a 50x70
            ' white patch blanks the sheet just right of the cursor. Characters drawn later paint
            ' over it.
            If Strings.Left(st, 1) = "Í" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gtable.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img_t, xx + d + 5, yy - 12, 50, 200)
                ' Opening marks advance 11 pixels. Closing marks advance 12 (14 - 5 + 3) and sit 2
                ' pixels further left, so they hug the text before them.
                d = d + 11
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ì" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gtable.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img_t, xx + d + 3, yy - 12, 50, 200)
                d = d + 14 - 5 + 3
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ú" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gtable.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img_t, xx + d + 5, yy - 12, 50, 200)
                d = d + 11
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ù" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gtable.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img_t, xx + d + 3, yy - 12, 50, 200)
                d = d + 14 - 5 + 3
                e = e + 1
                GoTo step101
            End If
            ' "&radicand&" draws √ and then the radicand character by character. Letters advance
            ' 18 pixels, "^" becomes a small 2 (10 pixels), and the range "'" to "9" (digits and
            ' most ASCII punctuation) takes 15. Anything else takes 23.
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   " ' 平方根
                i = st.IndexOf("&") ' 次の開業位置さがす
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                ' As in the "$" branch, the span is cut out and padded with c1.Length + 2 spaces.
                ' The closing "&" is left first in st for the removal at the end of this pass.
                st = st.Remove(0, i) + c2
                g.DrawString("√", fnt, Brushes.Black, xx + d + 3, yy)
                d = d + 19
                e = e + 1

                c3 = c1
                For k = 1 To c1.Length

                    If Strings.Left(c3, 1) >= "a" And Strings.Left(c3, f) < "{" Then
                        g.DrawString(Strings.Left(c3, 1), fonttype3, Brushes.Black, xx + d, yy - 6 + 3)
                        If Strings.Left(c3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            d = d + 18
                        Else
                            d = d + 18
                        End If
                        e = e + 1
                        GoTo step100
                    End If
                    If Strings.Left(c3, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + d, yy)
                        d = d + 10
                        e = e + 1
                        GoTo step100
                    End If
                    If Strings.Left(c3, 1) >= "'" And Strings.Left(c3, 1) < ":" Then
                        g.DrawString(Strings.Left(c3, 1), fonttype1, Brushes.Black, xx + d, yy - 6 + 7)
                        d = d + 15
                        e = e + 1
                        GoTo step100
                    End If
                    g.DrawString(Strings.Left(c3, 1), fonttype1, Brushes.Black, xx + d, yy - 6 + 7)
                    d = d + 23
                    e = e + 1
step100:
                    c3 = c3.Remove(0, 1)


                Next k
                ' The overbar's left end is estimated at 16 pixels per radicand character rather
                ' than from the real advances. For c1 = "x2", the advances total 33, so the bar
                ' starts 11 pixels after the cursor position that followed √, and it ends 5 pixels
                ' past the radicand.
                g.DrawLine(pen1b, xx + d - c1.Length * 16 + 10, yy + 1, xx + d + 5, yy + 1)
                GoTo step101
            End If
            ' "@text@" draws the span as one string in the main font and advances 16 pixels per
            ' character.
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   " '括弧
                i = st.IndexOf("@")
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g.DrawString(c1, fonttype1, Brushes.Black, xx + d + 3, yy)
                d = d + c1.Length * 16
                e = e + c1.Length
                GoTo step101

            End If
            ' "¢text¢" draws the span with an arc above it. The arc runs from 185 degrees through
            ' 170 degrees clockwise, which is the top of an ellipse 10 pixels high. It is 24
            ' pixels wide for exactly 2 characters and 36 for any other length.
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   " '補正記号
                i = st.IndexOf("¢")
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g.DrawString(c1, fonttype1, Brushes.Black, xx + d + 3, yy)

                If c1.Length = 2 Then
                    g.DrawArc(pen1b, xx + d + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + d + 8, yy - 2, 36, 10, 185, 170)
                End If

                d = d + c1.Length * 16
                e = e + c1.Length
                GoTo step101


            End If
            ' Æ stacks "+" 2 pixels above and "-" 8 pixels below the baseline to form a plus-minus
            ' sign, advancing 17 pixels.
            If Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + d + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + d + 3, yy + 8)
                d = d + 17
                e = e + 1
                GoTo step101
            End If
            ' "^" draws a small 2 at text height, without the 12-pixel lift that Ò uses.
            If Strings.Left(st, 1) = "^" Then

                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If

            ' "#num/den#" draws a stacked fraction. For "#1/2#x", c4 becomes "1" and c5 becomes
            ' "2". st is left starting with the closing "#" followed by "x", and the long space
            ' padding keeps st longer than the remaining passes. The numerator is drawn at yy-12,
            ' the denominator at yy+11, and the bar at yy+13.
            If Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                i = st.IndexOf("/")
                c4 = Strings.Left(st, i)
                st = st.Remove(0, i + 1) + "                   　  "
                i = st.IndexOf("#")
                c5 = Strings.Left(st, i)
                st = st.Remove(0, i) + "                    　 "
                d = d + 2

                ' A numerator of "0" is drawn as a plain 0 with no bar or denominator.
                If c4 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + d, yy)
                    d = d + 15
                    e = e + 1
                    GoTo step101

                End If


                ' A denominator of "1" prints only the numerator, as a whole number at 15 pixels
                ' per character.
                If c5 = "1" Then
                    g.DrawString(c4, fonttype1, Brushes.Black, xx + d, yy)
                    d = d + c4.Length * 15
                    e = e + c4.ToString.Length
                    GoTo step101
                End If

                ' Denominator longer than numerator: the numerator moves right by 7 pixels per
                ' extra denominator character to centre it. For c4 = "1" and c5 = "12", h is 7.
                ' The bar is g0 = 2*13+5 = 31, so it runs from xx+d+5 to xx+d+44, and d then
                ' advances 43.
                If c4.ToString.Length < c5.ToString.Length Then
                    h = (c5.ToString.Length - c4.ToString.Length) * 7
                    j = xx + d + 5
                    k = 0
                    root_s = 0
                    l = 0
                    n = 0
                    m = 0
                    For f2 = 0 To c4.Length - 1
                        ' A √ inside the numerator records root_x, where its overbar starts.
                        ' root_kosuu counts the characters from √ to the end of the numerator, √
                        ' included. For "√3" it is 2, giving a 23-pixel overbar (15*2 - 7).
                        If c4.Substring(f2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, j + h, yy - 12)
                            root_s = j + 15 + 5
                            j = j + 15 + 2
                            k = 6
                            n = 2

                            root_x = j

                            root_kosuu = c4.Length - c4.IndexOf("√")
                        Else
                            If c4.Substring(f2, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, j + h, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, j + h, yy - 4)
                                j = j + 14
                            Else
                                If c4.Substring(f2, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, j + h + 4, yy - 12)
                                    j = j + 10
                                Else

                                    If c4.Substring(f2, 1) >= "a" And c4.Substring(f2, 1) <= "z" Then
                                        g.DrawString(c4.Substring(f2, 1), fonttype3, Brushes.Black, j + h, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(c4.Substring(f2, 1), fonttype1, Brushes.Black, j + h, yy - 12)

                                    End If

                                    j = j + 14
                                End If

                            End If
                        End If


                        ' After a root has been seen (k = 6), each later "+" or "-" stores in m
                        ' the x position just before itself, 5 - 14 = -9 from the new cursor. The
                        ' else branch below uses m to end the overbar before that sign.
                        If k = 6 Then
                            If c4.Substring(f2, 1) = "+" Or c4.Substring(f2, 1) = "-" Then m = j + 5 - 14
                        End If


                    Next f2

                    If c4.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, root_x + h, yy - 11, root_x + h + 15 * root_kosuu - 7, yy - 11)
                    End If

                    ' Denominator characters sit on a fixed 15-pixel grid. ß and á draw a √ with a
                    ' 10- or 25-pixel overbar and set keisan_f. That lowers every later plain
                    ' denominator character in this call by 4 pixels.
                    For f2 = 0 To c5.Length - 1
                        If c5.Substring(f2, 1) >= "a" And c5.Substring(f2, 1) <= "z" Then
                            g.DrawString(c5.Substring(f2, 1), fonttype3, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 12 - 5 + 2)
                        Else
                            If c5.Substring(f2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 12 + 2)
                            Else


                                If c5.Substring(f2, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 8)
                                    keisan_f = True
                                    g.DrawLine(pen1b, xx + d + 15 + 15 * (f2 + 1), 25 + yy - 9, xx + d + 15 + 15 * (f2 + 1) + 10, 25 + yy - 9)
                                Else
                                    If c5.Substring(f2, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 8)
                                        keisan_f = True

                                        g.DrawLine(pen1b, xx + d + 15 + 15 * (f2 + 1), 25 + yy - 9, xx + d + 15 + 15 * (f2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If keisan_f = False Then
                                            g.DrawString(c5.Substring(f2, 1), fonttype1, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 12)
                                        Else
                                            g.DrawString(c5.Substring(f2, 1), fonttype1, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Next f2
                    ' The bar spans 13 pixels per denominator character plus 13. e grows by the
                    ' denominator length plus one for the bar's extra width.
                    g0 = c5.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + g0 + 13, 25 + yy - 12)
                    d = d + g0 + 7 + 5
                    e = e + c5.ToString.Length + 1


                Else
                    ' Numerator at least as long as the denominator: the denominator moves right
                    ' by 7 pixels per extra numerator character, plus n (2) when the numerator
                    ' contains a root.
                    h = (c4.ToString.Length - c5.ToString.Length) * 7
                    j = xx + d + 5

                    k = 0
                    root_s = 0
                    l = 0
                    n = 0
                    m = 0
                    For f2 = 0 To c4.Length - 1
                        If c4.Substring(f2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, j, yy - 12)
                            root_s = j + 15 + 5
                            j = j + 15 + 2
                            k = 6
                            n = 2
                        Else
                            If c4.Substring(f2, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, j, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, j, yy - 4)
                                j = j + 14
                            Else
                                If c4.Substring(f2, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, j + 4, yy - 12)
                                    j = j + 10
                                Else

                                    If c4.Substring(f2, 1) >= "a" And c4.Substring(f2, 1) <= "z" Then
                                        g.DrawString(c4.Substring(f2, 1), fonttype3, Brushes.Black, j, yy - 12 - 5)
                                    Else
                                        g.DrawString(c4.Substring(f2, 1), fonttype1, Brushes.Black, j, yy - 12)
                                    End If
                                    j = j + 14
                                End If
                            End If
                        End If

                        If k = 6 Then
                            If c4.Substring(f2, 1) = "+" Or c4.Substring(f2, 1) = "-" Then m = j + 5 - 14
                        End If


                    Next f2
                    ' The root overbar ends at the last "+" or "-" after the √ when one was found,
                    ' otherwise at the numerator's end. For "√2+1", m lands 9 pixels before the
                    ' "1", so the bar covers only the "2".
                    If k = 6 Then

                        l = j + 5
                        If l > m And m > 0 Then
                            g.DrawLine(pen1b, root_s, yy - 11, m, yy - 11)
                        Else
                            g.DrawLine(pen1b, root_s, yy - 11, l, yy - 11)
                        End If


                    End If

                    For f2 = 0 To c5.Length - 1
                        If c5.Substring(f2, 1) >= "a" And c5.Substring(f2, 1) <= "z" Then
                            g.DrawString(c5.Substring(f2, 1), fonttype3, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 12 - 5 + 2)
                        Else

                            If c5.Substring(f2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 12 + 2)
                            Else


                                If c5.Substring(f2, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 8)
                                    keisan_f = True
                                    g.DrawLine(pen1b, xx + d + 15 + h + n + 15 * (f2 + 1), 25 + yy - 9, xx + d + 15 + h + n + 15 * (f2 + 1) + 10, 25 + yy - 9)
                                Else
                                    If c5.Substring(f2, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 8)
                                        keisan_f = True
                                        g.DrawLine(pen1b, xx + d + 15 + h + n + 15 * (f2 + 1), 25 + yy - 9, xx + d + 15 + h + n + 15 * (f2 + 1) + 25, 25 + yy - 9)
                                    Else


                                        If keisan_f = False Then
                                            g.DrawString(c5.Substring(f2, 1), fonttype1, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 12)
                                        Else
                                            g.DrawString(c5.Substring(f2, 1), fonttype1, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next f2
                    ' The bar is 14 pixels per numerator character plus 5, lengthened by 6 when a
                    ' root set k. For c4 = "12" and c5 = "3" with no root, g0 is 33, the bar runs
                    ' from xx+d+5 to xx+d+40, and d advances 40.
                    g0 = c4.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + g0 + 7 + k, 25 + yy - 12)
                    d = d + g0 + 7 + 5 + k - 5
                    e = e + c4.ToString.Length + 1
                End If

            Else

                ' Any other character is drawn as is. One Shift_JIS byte means a narrow character:
                ' it advances 14 pixels and adds 1 to e. A double-byte character advances 28
                ' pixels and adds 2 to e, except "°", which advances only 12 pixels while still
                ' counting 2.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + d, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    d = d + 14
                    e = e + 1
                Else
                    If Strings.Left(st, 1) = "°" Then  ' 半角
                        d = d + 12
                    Else
                        d = d + 28
                    End If

                    e = e + 2
                End If
            End If

step101:
            ' The line wraps when e reaches twice su or d passes 27*su. With su = 30, that is 60
            ' units or 810 pixels. Mid(st, 2, 1) is the next character, because the current one is
            ' still first in st. A following full stop or comma is drawn on this line and
            ' consumed, so a line never starts with that punctuation.
            If e >= su * 2 Or d > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + d, yy)
                    ' Appending one space before removing the current character keeps st's length
                    ' unchanged. The punctuation then moves to the front and is removed by the
                    ' step below.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                gyou_d = d
                e = 0
                yy = yy + c
                d = 0
            End If


            ' Consumes the character handled in this pass. Every path, including the span markers,
            ' reaches this point exactly once per pass.
            st = st.Remove(0, 1)
        Next f
        ' The tile used for brackets is created per call and released here.
        gtable.Dispose()
        img_t.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same marker scheme as gyou2, without the Þ/Ý toggles and the "ß"/"á" denominator
    ''' roots. Output goes to g3, the 300x600 img3, and radicand letters and digits use fntcc
    ''' and fnt instead of the selected font types.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer) ' 関数
        ' su 改行用
        Dim f, f2, g0, c, d, e, h, i, j, k, l, m, n, root_s, gyou_d As Integer
        Dim c1, c2, c3, c4, c5 As String
        Dim img_t As New Bitmap(50, 100)
        Dim gtable As Graphics = Graphics.FromImage(img_t)


        ' Same 40-pixel line pitch and 12-pixel lowering as gyou2.
        c = 40


        yy = 12 + yy
        d = 0
        e = 0
        For f = 1 To st.Length


            ' Letters a to z are tested with both bounds on the first character only.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + d, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d = d + 22
                Else
                    d = d + 15
                End If


                e = e + 1
                GoTo step101

            End If
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("$")
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g3.DrawString(c1, fnti, Brushes.Black, xx + d + 3, yy)
                d = d + c1.Length * 32
                e = e + c1.Length
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + d + 3, yy)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Í" Then
                ' The whole 50x100 tile is cleared here, so the stretched 50x200 patch on g3 is
                ' fully white behind each bracket.
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gtable.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img_t, xx + d + 5, yy - 12, 50, 200)
                d = d + 11
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ì" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gtable.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img_t, xx + d + 3, yy - 12, 50, 200)
                d = d + 14 - 5 + 3
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ú" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gtable.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img_t, xx + d + 5, yy - 12, 50, 200)
                d = d + 11
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ù" Then
                gtable.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gtable.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img_t, xx + d + 3, yy - 12, 50, 200)
                d = d + 14 - 5 + 3
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   " ' 平方根
                i = st.IndexOf("&") ' 次の開業位置さがす
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g3.DrawString("√", fnt, Brushes.Black, xx + d + 3, yy)
                d = d + 19
                e = e + 1

                c3 = c1
                ' Inside the root, letters use fntcc and digits and other characters use fnt, so
                ' these sizes do not follow the bold option.
                For k = 1 To c1.Length

                    If Strings.Left(c3, 1) >= "a" And Strings.Left(c3, f) < "{" Then
                        g3.DrawString(Strings.Left(c3, 1), fntcc, Brushes.Black, xx + d, yy - 6 + 3)

                        If Strings.Left(c3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            d = d + 18
                        Else
                            d = d + 18
                        End If
                        e = e + 1
                        GoTo step100
                    End If
                    If Strings.Left(c3, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + d, yy)
                        d = d + 10
                        e = e + 1
                        GoTo step100
                    End If
                    If Strings.Left(c3, 1) >= "'" And Strings.Left(c3, 1) < ":" Then
                        g3.DrawString(Strings.Left(c3, 1), fnt, Brushes.Black, xx + d, yy - 6 + 7)
                        d = d + 15
                        e = e + 1
                        GoTo step100
                    End If
                    g3.DrawString(Strings.Left(c3, 1), fnt, Brushes.Black, xx + d, yy - 6 + 7)
                    d = d + 23
                    e = e + 1
step100:
                    c3 = c3.Remove(0, 1)


                Next k
                g3.DrawLine(pen1b, xx + d - c1.Length * 16 + 10, yy + 1, xx + d + 5, yy + 1)
                GoTo step101
            End If
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   " '括弧
                i = st.IndexOf("@")
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g3.DrawString(c1, fonttype1, Brushes.Black, xx + d + 3, yy)
                d = d + c1.Length * 16
                e = e + c1.Length
                GoTo step101

            End If
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   " '補正記号
                i = st.IndexOf("¢")
                c1 = Strings.Left(st, i)
                c2 = ""

                For j = 1 To c1.Length + 2

                    c2 = c2 + " "
                Next j

                st = st.Remove(0, i) + c2
                g3.DrawString(c1, fonttype1, Brushes.Black, xx + d + 3, yy)

                If c1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + d + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + d + 8, yy - 2, 36, 10, 185, 170)
                End If

                d = d + c1.Length * 16
                e = e + c1.Length
                GoTo step101


            End If
            If Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + d + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + d + 3, yy + 8)
                d = d + 17
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d = d + 12
                e = e + 1
                GoTo step101
            End If
            If Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                i = st.IndexOf("/")
                c4 = Strings.Left(st, i)
                st = st.Remove(0, i + 1) + "                   　  "
                i = st.IndexOf("#")
                c5 = Strings.Left(st, i)
                st = st.Remove(0, i) + "                    　 "
                d = d + 2

                If c4 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + d, yy)
                    d = d + 15
                    e = e + 1
                    GoTo step101

                End If


                If c5 = "1" Then
                    g3.DrawString(c4, fonttype1, Brushes.Black, xx + d, yy)
                    d = d + c4.Length * 15
                    e = e + c4.ToString.Length
                    GoTo step101
                End If

                If c4.ToString.Length < c5.ToString.Length Then
                    h = (c5.ToString.Length - c4.ToString.Length) * 7
                    j = xx + d + 5

                    k = 0
                    root_s = 0
                    l = 0
                    n = 0
                    m = 0
                    For f2 = 0 To c4.Length - 1
                        If c4.Substring(f2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, j + h, yy - 12)
                            root_s = j + 15 + 5
                            j = j + 15 + 2
                            ' The overbar is drawn as soon as the √ is met. Its length is 15
                            ' pixels per character from the √ to the numerator's end, minus 7,
                            ' matching root_kosuu in gyou2.
                            g3.DrawLine(pen1b, j + h, yy - 11, j + h + 15 * (c4.Length - f2) - 7, yy - 11)
                            k = 6
                            n = 2
                        Else
                            If c4.Substring(f2, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, j + h, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, j + h, yy - 4)
                                j = j + 14
                            Else
                                If c4.Substring(f2, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, j + h + 4, yy - 12)
                                    j = j + 10
                                Else

                                    If c4.Substring(f2, 1) >= "a" And c4.Substring(f2, 1) <= "z" Then
                                        g3.DrawString(c4.Substring(f2, 1), fonttype3, Brushes.Black, j + h, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(c4.Substring(f2, 1), fonttype1, Brushes.Black, j + h, yy - 12)

                                    End If

                                    j = j + 14
                                End If

                            End If
                        End If


                        If k = 6 Then
                            If c4.Substring(f2, 1) = "+" Or c4.Substring(f2, 1) = "-" Then m = j + 5 - 14
                        End If


                    Next f2

                    ' Denominator characters are drawn plainly at 15-pixel steps, with letters in
                    ' the italic letter font.
                    For f2 = 0 To c5.Length - 1
                        If c5.Substring(f2, 1) >= "a" And c5.Substring(f2, 1) <= "z" Then
                            g3.DrawString(c5.Substring(f2, 1), fonttype3, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(c5.Substring(f2, 1), fonttype1, Brushes.Black, xx + d + 5 + 15 * f2, 23 + yy - 12)
                        End If
                    Next f2
                    g0 = c5.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + g0 + 13, 25 + yy - 12)
                    d = d + g0 + 7 + 5
                    e = e + c5.ToString.Length + 1


                Else
                    h = (c4.ToString.Length - c5.ToString.Length) * 7
                    j = xx + d + 5

                    k = 0
                    root_s = 0
                    l = 0
                    n = 0
                    m = 0
                    For f2 = 0 To c4.Length - 1
                        If c4.Substring(f2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, j, yy - 12)
                            root_s = j + 15 + 5
                            j = j + 15 + 2
                            k = 6
                            n = 2
                        Else
                            If c4.Substring(f2, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, j, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, j, yy - 4)
                                j = j + 14
                            Else
                                If c4.Substring(f2, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, j + 4, yy - 12)
                                    j = j + 10
                                Else

                                    If c4.Substring(f2, 1) >= "a" And c4.Substring(f2, 1) <= "z" Then
                                        g3.DrawString(c4.Substring(f2, 1), fonttype3, Brushes.Black, j, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(c4.Substring(f2, 1), fonttype1, Brushes.Black, j, yy - 12)
                                    End If
                                    j = j + 14
                                End If

                            End If
                        End If


                        If k = 6 Then
                            If c4.Substring(f2, 1) = "+" Or c4.Substring(f2, 1) = "-" Then m = j + 5 - 14
                        End If


                    Next f2
                    ' Same overbar rule as gyou2: it stops at the last sign after the root, or at
                    ' the numerator's end.
                    If k = 6 Then

                        l = j + 5
                        If l > m And m > 0 Then
                            g3.DrawLine(pen1b, root_s, yy - 11, m, yy - 11)
                        Else
                            g3.DrawLine(pen1b, root_s, yy - 11, l, yy - 11)
                        End If

                    End If

                    For f2 = 0 To c5.Length - 1
                        If c5.Substring(f2, 1) >= "a" And c5.Substring(f2, 1) <= "z" Then
                            g3.DrawString(c5.Substring(f2, 1), fonttype3, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(c5.Substring(f2, 1), fonttype1, Brushes.Black, xx + d + 5 + h + n + 15 * f2, 23 + yy - 12)
                        End If
                    Next f2
                    ' The bar and cursor advance use the same numbers as gyou2's numerator-longer
                    ' branch.
                    g0 = c4.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + g0 + 7 + k, 25 + yy - 12)
                    d = d + g0 + 7 + 5 + k - 5
                    e = e + c4.ToString.Length + 1
                End If

            Else

                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + d, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    d = d + 14
                    e = e + 1
                Else
                    If Strings.Left(st, 1) = "°" Then  ' 半角
                        d = d + 12
                    Else
                        d = d + 28
                    End If

                    e = e + 2
                End If
            End If

step101:
            ' Same wrap test and punctuation pull-up as gyou2.
            If e >= su * 2 Or d > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + d, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                gyou_d = d
                e = 0
                yy = yy + c
                d = 0
            End If


            st = st.Remove(0, 1)
        Next f
        gtable.Dispose()
        img_t.Dispose()
    End Sub

    Private Sub Form62_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i, j, k As Integer
        Dim c, d, f, h As String
        Dim x2, l1, zz, zz2 As Integer
        ' Bold mode fills fonttype1 to fonttype4 with the bold main, small, letter and title
        ' fonts. Otherwise the regular versions are used.
        If Form61.RadioButton1.Checked = True Then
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
        ' Copies indices 0 to 100 from Form61's arrays. Everything drawn later reads only these
        ' local copies.
        For i = 0 To 100
            mondai(i) = Form61.mondai(i)
            moniti(i) = Form61.moniti(i)
            monstkota(i) = Form61.monstkota(i)
            monkotas(i) = Form61.monkotas(i)
        Next
        ' A new Bitmap starts transparent. Filling it white gives the sheet a solid background
        ' before the text and white bracket tiles are drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' タイトル

        If Form61.RadioButton40.Checked = True Then
            ' The title is either a fixed prefix plus TextBox1 or TextBox2 on its own, and the two
            ' have different x positions.
            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If

        ' The optional name box is a 550x60 frame on the right with the label inside it.
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' zz moves every answer-half element 1040 pixels down. zz2 is the x offset of the answer
        ' column: 350 by default, 400 when moniti(10) is 2, and 300 when it is 3.
        zz = 1040 ' 2個目
        zz2 = 350
        If moniti(10) = 2 Then zz2 = 400
        If moniti(10) = 3 Then zz2 = 300
        ' タイトル
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + zz)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + zz)

        End If

        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + zz)
            g.DrawRectangle(pen1b, 740, 30 + zz, 550, 60)
        End If

        ' Question half: mondai(0) wraps at 20 at y 90. Odd items go in the left column at y
        ' 75k+75 and even items in the right column at x 650, y 75k, so the items pair up on rows.
        ' For example, items 1 and 2 both land at y 150, and items 3 and 4 at y 300.
        If moniti(1) = 1 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    ' Item numbers 1 to 9 are converted to full-width digits, while item 10 keeps
                    ' the half-width "(10)".
                    If k = 10 Then gyou2(650, 75 * k, "(10)  " + mondai(10), 30) Else gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                End If

            Next k

        End If


        ' Answer half for mode 1: each question is redrawn at wrap 35. Up to three non-empty
        ' answers (k, k+10, k+20) follow at x offset zz2 on the question's row, each 50 pixels
        ' below the previous one.
        If moniti(1) = 1 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            l1 = 90 + zz
            gyou2(0, l1, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k + zz, "(10)  " + mondai(10), 35) Else gyou2(650, 75 * k + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then gyou2(zz2 + 650, 75 * k + zz, "=" + monstkota(k), 35)
                    If monstkota(k + 10) <> "" Then gyou2(zz2 + 650, 75 * k + zz + 50, "=" + monstkota(k + 10), 35)
                    If monstkota(k + 20) <> "" Then gyou2(zz2 + 650, 75 * k + zz + 100, "=" + monstkota(k + 20), 35)

                Else
                    gyou2(0, 75 * k + 75 + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then gyou2(zz2, 75 * k + 75 + zz, "=" + monstkota(k), 35)
                    If monstkota(k + 10) <> "" Then gyou2(zz2, 75 * k + 75 + zz + 50, "=" + monstkota(k + 10), 35)
                    If monstkota(k + 20) <> "" Then gyou2(zz2, 75 * k + 75 + zz + 100, "=" + monstkota(k + 20), 35)
                End If

            Next k
        End If

        ' Mode 2 draws the same question half as mode 1.
        If moniti(1) = 2 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k, "(10)  " + mondai(10), 30) Else gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                End If

            Next k

        End If
        ' In the mode-2 answer half, zz2 is reset to 70. The two answer lines (k and k+10) start
        ' 50 and 100 pixels below each question instead of beside it.
        If moniti(1) = 2 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            zz2 = 70
            l1 = 90 + zz
            gyou2(0, l1, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k + zz, "(10)  " + mondai(10), 35) Else gyou2(650, 75 * k + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then gyou2(zz2 + 650, 75 * k + zz + 50, "=" + monstkota(k), 35)
                    If monstkota(k + 10) <> "" Then gyou2(zz2 + 650, 75 * k + zz + 100, "=" + monstkota(k + 10), 35)

                Else
                    gyou2(0, 75 * k + 75 + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then gyou2(zz2, 75 * k + 75 + zz + 50, "=" + monstkota(k), 35)
                    If monstkota(k + 10) <> "" Then gyou2(zz2, 75 * k + 75 + zz + 100, "=" + monstkota(k + 10), 35)
                End If

            Next k
        End If
        ' Mode 22 uses the same question half as modes 1 and 2.
        If moniti(1) = 22 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k, "(10)  " + mondai(10), 30) Else gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                End If

            Next k

        End If


        ' Like mode 2, except that the second answer line shows monstkota(k+20) when it is filled
        ' and falls back to k+10 only when it is empty.
        If moniti(1) = 22 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            zz2 = 70
            l1 = 90 + zz
            gyou2(0, l1, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then
                        gyou2(650, 75 * k + zz, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * k + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 35)
                    End If


                    If monstkota(k) <> "" Then gyou2(zz2 + 650, 75 * k + zz + 50, "=" + monstkota(k), 35)
                    If monstkota(k + 20) <> "" Then
                        gyou2(zz2 + 650, 75 * k + zz + 100, "=" + monstkota(k + 20), 35)
                    Else
                        If monstkota(k + 10) <> "" Then gyou2(zz2 + 650, 75 * k + zz + 100, "=" + monstkota(k + 10), 35)
                    End If

                Else
                    gyou2(0, 75 * k + 75 + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 35)
                    If monstkota(k) <> "" Then gyou2(zz2, 75 * k + 75 + zz + 50, "=" + monstkota(k), 35)
                    If monstkota(k + 20) <> "" Then
                        gyou2(zz2, 75 * k + 75 + zz + 100, "=" + monstkota(k + 20), 35)
                    Else
                        If monstkota(k + 10) <> "" Then gyou2(zz2, 75 * k + 75 + zz + 100, "=" + monstkota(k + 10), 35)
                    End If

                End If

            Next k
        End If

        ' Mode 3 uses the same question half as the other modes.
        If moniti(1) = 3 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k, "(10)  " + mondai(10), 30) Else gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")  " + mondai(k), 30)
                End If

            Next k

        End If
        ' 計算　3
        If moniti(1) = 3 Then '1 = 問題編　 2 = 解答してください　　 3 = 計算展開図　　　4 = きくこちゃん
            x2 = 300
            For k = 1 To 10
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k + zz, "(10)" + mondai(10), 35) Else gyou2(650, 75 * k + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")" + mondai(k), 35)
                    gyou2(x2 + 650 + 100, 75 * k + zz, monkotas(k), 35)
                    gyou2(x2 + 650 + 43, 75 * k + zz + 30, monstkota(k + 40), 35)
                    gyou2(x2 + 650 + 100, 75 * k + zz + 60, monstkota(k + 50), 35)
                    gyou2(x2 + 650 + 150, 75 * k + zz + 90, monstkota(k + 60), 35)
                    gyou2(x2 + 650 + 150, 75 * k + zz + 120, monstkota(k + 70), 35)
                    g.DrawLine(pen2b, x2 + 650 + 100 - 9, 75 * k + zz + 40, x2 + 650 + 300, 75 * k + zz + 40)
                    g.DrawLine(pen2b, x2 + 650 + 100 - 7, 75 * k + zz + 100, x2 + 650 + 300, 75 * k + zz + 100)
                    gyou2(720, 75 * k + zz + 50, "=" + monkotas(k), 35)
                Else
                    gyou2(0, 75 * k + 75 + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")" + mondai(k), 35)
                    gyou2(x2 + 100, 75 * k + 75 + zz, monkotas(k), 35)
                    gyou2(x2 + 43, 75 * k + 75 + zz + 30, monstkota(k + 40), 35)
                    gyou2(x2 + 100, 75 * k + 75 + zz + 60, monstkota(k + 50), 35)
                    gyou2(x2 + 150, 75 * k + 75 + zz + 90, monstkota(k + 60), 35)
                    gyou2(x2 + 150, 75 * k + 75 + zz + 120, monstkota(k + 70), 35)

                    g.DrawLine(pen2b, x2 + 100 - 9, 75 * k + 75 + zz + 40, x2 + 300, 75 * k + 75 + zz + 40)
                    g.DrawLine(pen2b, x2 + 100 - 9, 75 * k + 75 + zz + 100, x2 + 300, 75 * k + 75 + zz + 100)
                    gyou2(70, 75 * k + 75 + zz + 50, "=" + monkotas(k), 35)
                End If

            Next k

        End If

        ' Item width j adds 30 pixels to the fraction rule in mode 4 when moniti(10) is 3.
        If moniti(10) = 3 Then j = 30 Else j = 0
        ' Mode 4 needs each mondai(k) to hold two backslashes, as in "A\B\C". The text before the
        ' first becomes c, the text between becomes f, and the rest becomes d. With fewer than two
        ' backslashes, IndexOf returns -1 and Substring throws.
        If moniti(1) = 4 Then   ' きく
            gyou2(0, 90, mondai(0), 20)
            For k = 1 To 10
                c = ""
                f = ""
                d = ""
                h = mondai(k)
                i = h.IndexOf("\")
                c = h.Substring(0, i)
                h = h.Substring(i + 1)
                i = h.IndexOf("\")
                f = h.Substring(0, i)
                d = h.Substring(i + 1)
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k, "(" + k.ToString + ")", 30) Else gyou2(650, 75 * k, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")", 30)
                    ' f is drawn on the lower line at the left. c and d are stacked 40 pixels to
                    ' its right, and the rule is drawn 72 pixels below the row's top.
                    gyou2(750, 75 * k + 30, f, 15)
                    gyou2(750 + 40, 75 * k, c, 15)
                    gyou2(750 + 40, 75 * k + 30, d, 15)

                    g.DrawLine(pen1b, 750, 75 * k + 72, 930 + j, 75 * k + 72)
                Else
                    gyou2(0, 75 * k + 75, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")", 30)
                    gyou2(100, 75 * k + 75 + 30, f, 15)
                    gyou2(100 + 40, 75 * k + 75, c, 15)
                    gyou2(100 + 40, 75 * k + 75 + 30, d, 15)
                    g.DrawLine(pen1b, 100, 75 * k + 75 + 72, 280 + j, 75 * k + 75 + 72)
                End If

            Next k

        End If
        ' きく
        zz2 = 0
        ' The mode-4 answer half repeats the same split and layout 1040 pixels lower and adds
        ' monkotas(k) 60 pixels below the row. zz2 is 0 here, so the columns line up with the
        ' question half.
        If moniti(1) = 4 Then   ' きく2
            gyou2(0, 90 + zz, mondai(0), 20)
            For k = 1 To 10
                c = ""
                f = ""
                d = ""
                h = mondai(k)
                i = h.IndexOf("\")
                c = h.Substring(0, i)
                h = h.Substring(i + 1)
                i = h.IndexOf("\")
                f = h.Substring(0, i)
                d = h.Substring(i + 1)
                If k Mod 2 = 0 Then
                    If k = 10 Then gyou2(650, 75 * k + zz, "(" + k.ToString + ")", 30) Else gyou2(650, 75 * k + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")", 30)
                    gyou2(750 + zz2, 75 * k + 30 + zz, f, 15)
                    gyou2(750 + zz2 + 40, 75 * k + zz, c, 15)
                    gyou2(750 + zz2 + 40, 75 * k + 30 + zz, d, 15)

                    g.DrawLine(pen1b, 650 + zz2 + 100, 75 * k + 72 + zz, 650 + zz2 + 100 + 180 + j, 75 * k + 72 + zz)
                    gyou2(750 + zz2 + 40, 75 * k + 60 + zz, monkotas(k), 15)
                Else
                    gyou2(0 + zz2, 75 * k + 75 + zz, "(" + StrConv(k.ToString, VbStrConv.Wide) + ")", 30)
                    gyou2(100 + zz2, 75 * k + 75 + 30 + zz, f, 15)
                    gyou2(100 + zz2 + 40, 75 * k + 75 + zz, c, 15)
                    gyou2(100 + zz2 + 40, 75 * k + 75 + 30 + zz, d, 15)
                    g.DrawLine(pen1b, 100 + zz2, 75 * k + 75 + 72 + zz, 280 + zz2 + j, 75 * k + 75 + 72 + zz)
                    gyou2(140 + zz2, 75 * k + 75 + 60 + zz, monkotas(k), 15)
                End If

            Next k

        End If

        ' The finished bitmap becomes the displayed image. pd_PrintPage and the clipboard handler
        ' both read it from PictureBox1.
        PictureBox1.Image = img


    End Sub
    ''' <summary>
    ''' Asks for confirmation before copying. Passing True to SetDataObject keeps the image on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As System.Windows.Forms.DialogResult =
        MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            ' OKボタンがクリックされたときの処理
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' 図の場合
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
