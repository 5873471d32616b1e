' Builds a printable worksheet image: questions in the upper half of a 1310×1940 bitmap and the
' same questions with answers in the lower half, 1040 pixels further down, with the text layout
' paired to match. Form16_Load copies the selected question strings and layout codes from Form11,
' picks the font set, and draws headings, name boxes and six numbered items through gyou2. gyou2
' lays out one string on the shared surface `g`, reading single marker characters as commands for
' fractions, roots, superscripts, tall brackets and wrapping. gyou2 reads the fonttype fields, so
' Load must assign them before its first gyou2 call. The finished bitmap goes into PictureBox1,
' which the print and clipboard handlers read.
Imports System.Drawing.Printing
Imports System.Drawing
Public Class Form16
    Inherits System.Windows.Forms.Form

    Private memoryImage As Bitmap
    ''' <summary>
    ''' Public surface with the same size as img; the two separate bitmaps do not share pixels.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main page bitmap that Form16_Load, gyou2 and gkakko draw on through `g`; Load finally
    ''' assigns it to PictureBox1, so printing and clipboard copying use these pixels.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Narrow bitmap that kakko and gyou23 draw on through g3; nothing in this form displays or
    ''' prints it.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font set; Form16_Load copies some of these into the fonttype slots, and the `$` and
    ''' `&amp;` markup paths use fnti and fnt directly.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23) '規定のフォント
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16) '規定のフォント
    Dim fnt As New Font("ＭＳ 明朝", 20) '規定のフォント
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold) '規定のフォント
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40) '規定のフォント
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold) '規定のフォント
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic) '規定のフォント
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic) '規定のフォント
    Dim fntc As New Font("Times New Roman", 26) '規定のフォント
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic) '規定のフォント
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16) '規定のフォント
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic) '規定のフォント
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic) '規定のフォント
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20) '規定のフォント
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12) '規定のフォント
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold) '規定のフォント
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic) '規定のフォント
    ''' <summary>
    ''' Black pens of width 1 to 4 and a red pen; the layout code in this form strokes fraction
    ''' bars, root overlines and arcs with pen1b.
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
    ''' Arrays declared with upper bound 100 hold 101 elements (0..100) and mondai holds 121;
    ''' Form16_Load copies only indices 0..100 of each from Form11.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Active font slots: 1 for body text, 2 for small superscript digits, 3 for lowercase letters,
    ''' 4 for the title. Form16_Load fills them from the bold or the regular set; gyou2 and gyou23
    ''' read them, and drawing with an unassigned slot raises an exception.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in Shift_JIS, where single-byte characters count 1 and full-width characters
    ''' count 2, so "a" gives 1 and a full-width kana gives 2; gyou2 compares this with the
    ''' character count to choose a narrow or wide advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter:
    ''' sRight("abcdef", 2) is "ef" and sRight("ab", 5) is "ab". A negative iLength makes the start
    ''' index exceed the length, and Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
                                  ByVal iLength As Integer) As String
        ' 文字列の右側（後ろ）からの文字抽出。

        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter:
    ''' sLeft("abcdef", 2) is "ab". A negative iLength reaches Substring as a negative length, which
    ''' throws.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String,
                                 ByVal iLength As Integer) As String
        ' 文字列の左側（先頭）からの文字抽出。

        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function

    ''' <summary>
    ''' Prints only when both dialogs return OK: first the printer choice, then page setup. Both
    ''' dialogs are bound to the same PrintDocument, so the chosen printer and margins reach
    ''' pd.Print.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
        Dim pdi As New PrintDialog()
        'PrintDocumentオブジェクトと関連付ける
        pdi.Document = pd

        Dim pdi2 As New PageSetupDialog()
        'PrintDocumentオブジェクトと関連付ける
        pdi2.Document = pd
        ' Margins are set on pd's page settings before the page-setup dialog opens, so it starts
        ' with these values. PageSettings margins are in hundredths of an inch, so 150 is 1.5
        ' inches per side; EnableMetric only affects how the dialog displays units.
        pdi2.EnableMetric = True
        pdi2.PageSettings.Margins.Top = 150
        pdi2.PageSettings.Margins.Bottom = 150
        pdi2.PageSettings.Margins.Right = 150
        pdi2.PageSettings.Margins.Left = 150

        'ダイアログを表示して、結果がOKか調べる
        Dim ResDia As DialogResult = pdi.ShowDialog()
        'ダイアログの「OK」ボタンがクリックされたか調べる
        If ResDia = DialogResult.OK Then
            ' The page-setup dialog appears only after the printer dialog is accepted; cancelling
            ' either one skips printing.
            Dim ResDia2 As DialogResult = pdi2.ShowDialog()
            If ResDia2 = DialogResult.OK Then
                pd.Print()
            End If
        End If
        ' All three objects are disposed on every path, including cancel, because they are created
        ' fresh on each click.
        pdi2.Dispose()
        pdi.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Renders one page: the PictureBox image is stretched into the margin rectangle, and
    ''' HasMorePages stays False, so the whole worksheet is always a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim rect As Rectangle = e.MarginBounds


        ' DrawImage with a destination rectangle scales width and height independently, so the
        ' 1310×1940 bitmap is squeezed to the margin box's proportions rather than letterboxed. A
        ' PictureBox without an image makes DrawImage throw.
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a stretchable "{" onto g3: the glyph is rendered into a white 30×60 tile, then scaled
    ''' to 30 wide and bai tall at (xx−10, yy−13). With bai = 120 the brace is twice its natural
    ''' height.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim gc As Graphics = Graphics.FromImage(img)
        gc.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gc.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The −10/−13 offsets shift the tile so that the brace glyph, not the tile corner, lines
        ' up with the caller's point.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        gc.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace stretch as kakko, drawn on the main page surface `g` instead of g3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim gc As Graphics = Graphics.FromImage(img)
        gc.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gc.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        gc.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one string at (xx, yy) on the page, wrapping after su full-width columns. Each pass
    ''' handles the first character of st and then removes it. Multi-character tokens remove their
    ''' body and pad st with spaces, so the pass count fixed at loop start still lines up and st
    ''' never empties; the surplus passes render blanks.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '文字表示
        Dim ln As Integer '--// 行数
        Dim ln0 As Integer '--// 行数
        Dim yd As Integer '--// 行送り
        Dim xi As Integer '--// 開始位置（指定）
        Dim xd As Integer '--// 開始位置（行頭）
        Dim i As Integer
        Dim xx1 As Integer 'xポジション
        Dim st2 As String
        Dim sur As String
        Dim st3 As String
        Dim xt2 As Integer
        Dim x13 As Integer
        Dim x14 As Integer
        ' Scratch tile for tall brackets; it is cleared and reused for each bracket and disposed
        ' at the end of the call.
        Dim bimg As New Bitmap(50, 100)
        Dim gc3 As Graphics = Graphics.FromImage(bimg)

        ' Flag that lowers the following denominator characters by 4 pixels after a root in the
        ' denominator. Þ sets it, Ý clears it and ß or á inside a fraction set it; it then stays
        ' set for the rest of the call.
        Dim ruu As Boolean
        ruu = False
        ' Line pitch in pixels: each wrap moves yy down by 40.
        yd = 40
        ' All drawing below measures from yy+12, leaving room for superscripts and numerators
        ' drawn 12 pixels above the baseline.
        yy = yy + 12 '

        xx1 = 0 'xポジション
        ln = 0 '--// 行数

        '--// 左マージン
        For i = 1 To st.Length
            ' Each branch draws the first character, or the token it opens, then advances xx1, the
            ' pen offset in pixels, and ln, the used width in half-width columns. Þ and Ý only
            ' change ruu, drawing nothing and advancing nothing.
            If Strings.Left(st, 1) = "Þ" Then
                ruu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ruu = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xx1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then

                    xx1 = xx1 + 22 '
                Else
                    xx1 = xx1 + 15 '
                End If
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' $…$ draws its body in the fixed italic font at 32 pixels per character. For
                ' "$ab$c", the body is "ab", st becomes "$c" plus blanks, and the closing $ is
                ' removed at the end of the pass. The closing marker must be present: IndexOf
                ' returns −1 otherwise, and Strings.Left rejects a negative length.
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("$")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g.DrawString(st2, fnti, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + (st2.Length * 32) '

                ln = ln + st2.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small raised 2 or 3 twelve pixels above the baseline; ~ and ¡
                ' draw a small 3 or 4 on the baseline; each advances 12 pixels.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Í, Ì, Ú and Ù draw ( ) { } through the scratch tile: the glyph is rendered at
                ' the top of the tile, then the 50×100 tile is drawn at 50×200, doubling its
                ' height so the bracket spans a stacked fraction. Only the top 35 rows are cleared
                ' here, so any rows below can keep pixels from an earlier bracket.
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gc3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bimg, xx + xx1 + 5, yy - 12, 50, 200)
                xx1 = xx1 + 11 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gc3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bimg, xx + xx1 + 3, yy - 12, 50, 200)
                ' Closing brackets start 2 pixels further left and advance 12 pixels (14−5+3)
                ' instead of 11.
                xx1 = xx1 + 14 - 5 + 3 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gc3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bimg, xx + xx1 + 5, yy - 12, 50, 200)
                xx1 = xx1 + 11 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gc3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bimg, xx + xx1 + 3, yy - 12, 50, 200)
                xx1 = xx1 + 14 - 5 + 3 '
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' &…& draws a square root: the √ glyph advances 19 pixels, then each body
                ' character is set with its own width, followed by an overline.
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("&")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g.DrawString("√", fnt, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 19 - 0 '
                ln = ln + 1
                st3 = st2
                ' Body widths: letters 18 pixels, ^ a small 2 at 10 pixels, characters from the
                ' apostrophe through 9 (punctuation and digits) 15 pixels, and everything else 23
                ' pixels.
                For j = 1 To st2.Length
                    If Strings.Left(st3, 1) >= "a" And Strings.Left(st3, i) < "{" Then
                        g.DrawString(Strings.Left(st3, 1), fonttype3, Brushes.Black, xx + xx1, yy - 6 + 3)
                        If Strings.Left(st3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xx1 = xx1 + 18 'm,w
                        Else
                            xx1 = xx1 + 18 'm,w以外
                        End If
                        ln = ln + 1

                    ElseIf Strings.Left(st3, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + xx1, yy)
                        xx1 = xx1 + 10 '
                        ln = ln + 1
                    ElseIf Strings.Left(st3, 1) >= "'" And Strings.Left(st3, 1) < ":" Then
                        g.DrawString(Strings.Left(st3, 1), fonttype1, Brushes.Black, xx + xx1, yy - 6 + 7)
                        xx1 = xx1 + 15 - 0 '
                        ln = ln + 1
                    Else
                        g.DrawString(Strings.Left(st3, 1), fonttype1, Brushes.Black, xx + xx1, yy - 6 + 7)
                        xx1 = xx1 + 23 - 0 '
                        ln = ln + 1
                    End If
                    st3 = st3.Remove(0, 1)
                Next

                ' The overline starts at a position estimated from the body length (16 pixels per
                ' character back from the pen, plus 10) and ends 5 pixels past the pen, just above
                ' the baseline.
                g.DrawLine(pen1b, xx + xx1 - st2.Length * 16 + 10, yy + 1, xx + xx1 + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                ' @…@ draws its body as one run in the body font and advances 16 pixels per
                ' character.
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("@")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g.DrawString(st2, fonttype1, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + (st2.Length * 16)
                ln = ln + st2.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢…¢ draws its body like @…@ and adds an arc above it.
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("¢")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g.DrawString(st2, fonttype1, Brushes.Black, xx + xx1 + 3, yy)
                ' The arc is 24 pixels wide for a two-character body and 36 for any other length.
                ' Its sweep of 170° starting at 185° draws only the upper half of the ellipse.
                If st2.Length = 2 Then
                    g.DrawArc(pen1b, xx + xx1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xx1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                xx1 = xx1 + (st2.Length * 16)
                ln = ln + st2.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over − as a ± sign and advances 17 pixels.
                g.DrawString("+", fonttype1, Brushes.Black, xx + xx1 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xx1 + 3, yy + 8)
                xx1 = xx1 + 17 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the baseline and advances 12 pixels.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' #num/den# sets a stacked fraction. st2 takes the text before "/" and st3 the
                ' text before the closing "#". For "#1/12#", st2 = "1" and st3 = "12". Both the
                ' "/" and the closing "#" must be present, or Strings.Left receives −1 and throws.
                st = st.Remove(0, 1) + "  "
                ln0 = st.IndexOf("/")
                st2 = Strings.Left(st, ln0)

                st = st.Remove(0, ln0 + 1) + "                   　  "
                ln0 = st.IndexOf("#")
                st3 = Strings.Left(st, ln0)
                st = st.Remove(0, ln0) + "                    　 "



                ' Each fraction starts 2 pixels after the preceding text.
                xx1 = xx1 + 2

                ' A numerator of exactly "0" draws a single 0 and ignores the denominator; a
                ' denominator of exactly "1" draws the numerator inline.
                If st2 = "0" Then

                    g.DrawString("0", fonttype1, Brushes.Black, xx + xx1, yy)
                    xx1 = xx1 + 15 '
                    ln = ln + 1
                Else
                    If st3 = "1" Then
                        g.DrawString(st2, fonttype1, Brushes.Black, xx + xx1, yy)
                        xx1 = xx1 + st2.Length * 15
                        ln = ln + st2.ToString.Length
                    ElseIf st2.ToString.Length < st3.ToString.Length Then
                        Dim xx12 As Integer

                        ' Numerator shorter than denominator: the numerator moves right 7 pixels
                        ' per missing character to centre it. For "#1/12#", xx12 = 7; the
                        ' numerator is drawn 12 pixels above the baseline and the denominator 11
                        ' below it.
                        xx12 = (st3.ToString.Length - st2.ToString.Length) * 7
                        xi = xx + xx1 + 5
                        xt2 = 0
                        Dim xd1 As Integer
                        Dim xi1 As Integer
                        Dim xt1 As Integer



                        xi1 = 0
                        xt1 = 0
                        xd1 = 0
                        For k = 0 To st2.Length - 1

                            ' A √ in the numerator draws the root glyph and moves the pen 17
                            ' pixels. x13 records where the radicand starts, and x14 counts the
                            ' characters from the √ to the end of the numerator.
                            If st2.Substring(k, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xi + xx12, yy - 12)
                                xi1 = xi + 15 + 5
                                xi = xi + 15 + 2
                                xt1 = 6
                                xd1 = 2

                                x13 = xi
                                ' x14 becomes the overline length below, at 15 pixels per
                                ' character minus 7.
                                x14 = (st2.Length - st2.IndexOf("√"))
                            ElseIf st2.Substring(k, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xi + xx12, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xi + xx12, yy - 4)
                                xi = xi + 14 '
                            ElseIf st2.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xi + xx12 + 4, yy - 12)
                                xi = xi + 10
                            Else
                                If st2.Substring(k, 1) >= "a" And st2.Substring(k, 1) <= "z" Then
                                    g.DrawString(st2.Substring(k, 1), fonttype3, Brushes.Black, xi + xx12, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(st2.Substring(k, 1), fonttype1, Brushes.Black, xi + xx12, yy - 12)
                                End If
                                xi = xi + 14 '
                            End If

                            ' After a root (xt1 = 6), each + or − records xt2 just before itself.
                            ' This branch records xt2 but sizes its overline from x13 and x14
                            ' instead.
                            If xt1 = 6 Then
                                If st2.Substring(k, 1) = "+" Or st2.Substring(k, 1) = "-" Then
                                    xt2 = xi + 5 - 14
                                End If
                            End If

                        Next

                        ' The overline runs 11 pixels above the baseline, shifted by the same
                        ' centring offset as the numerator.
                        If st2.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, x13 + xx12, yy - 11, x13 + xx12 + 15 * x14 - 7, yy - 11)
                        End If


                        ' Denominator characters sit 15 pixels apart starting 5 pixels after the
                        ' fraction origin. ß and á draw a root with a 10- or 25-pixel overline and
                        ' set ruu, so later denominator characters drop 4 pixels.
                        For k = 0 To st3.Length - 1
                            If st3.Substring(k, 1) >= "a" And st3.Substring(k, 1) <= "z" Then
                                g.DrawString(st3.Substring(k, 1), fonttype3, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf st3.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 12 + 2)
                            ElseIf st3.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 8)
                                ruu = True
                                g.DrawLine(pen1b, xx + xx1 + 15 + 15 * (k + 1), 25 + yy - 9, xx + xx1 + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf st3.Substring(k, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 8)
                                ruu = True
                                g.DrawLine(pen1b, xx + xx1 + 15 + 15 * (k + 1), 25 + yy - 9, xx + xx1 + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If ruu = False Then
                                    g.DrawString(st3.Substring(k, 1), fonttype1, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(st3.Substring(k, 1), fonttype1, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next

                        Dim s1 As Integer
                        ' The bar is 13 pixels per denominator character plus 5, and runs from
                        ' origin+5 to origin+s1+13, 13 pixels below the baseline. For a
                        ' two-character denominator s1 = 31, and the pen advances 43 pixels. ln
                        ' grows by the denominator length plus one.
                        s1 = st3.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + s1 + 13, 25 + yy - 12)
                        xx1 = xx1 + s1 + 7 + 5
                        ln = ln + st3.ToString.Length + 1

                    Else
                        Dim xx12 As Integer
                        Dim xd1 As Integer
                        Dim xi1 As Integer
                        Dim xt1 As Integer
                        Dim xi3 As Integer


                        ' Numerator at least as long as denominator: now the denominator is
                        ' centred, shifted 7 pixels per missing character. A root in the numerator
                        ' adds xd1 = 2 more to that shift and xt1 = 6 to the bar.
                        xx12 = (st2.ToString.Length - st3.ToString.Length) * 7
                        xi = xx + xx1 + 5
                        xt2 = 0
                        xi1 = 0
                        xt1 = 0
                        xd1 = 0
                        For k = 0 To st2.Length - 1
                            If st2.Substring(k, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xi, yy - 12)
                                xi1 = xi + 15 + 5
                                xi = xi + 15 + 2
                                ' xi1 marks where the overline starts, 3 pixels past where the pen
                                ' lands after the √.
                                xt1 = 6
                                xd1 = 2


                            ElseIf st2.Substring(k, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xi, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xi, yy - 4)
                                xi = xi + 14 '
                            ElseIf st2.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xi + 4, yy - 12)
                                xi = xi + 10 '
                            Else
                                If st2.Substring(k, 1) >= "a" And st2.Substring(k, 1) <= "z" Then
                                    g.DrawString(st2.Substring(k, 1), fonttype3, Brushes.Black, xi, yy - 12 - 5)
                                Else
                                    g.DrawString(st2.Substring(k, 1), fonttype1, Brushes.Black, xi, yy - 12)
                                End If
                                xi = xi + 14 '
                            End If

                            ' Each + or − after the root overwrites xt2, so the overline stops
                            ' just before the last such sign. For "√3+1", the root at xi gives xi1
                            ' = xi+20; the 3 moves the pen to xi+31; the + moves it to xi+45, so
                            ' xt2 = xi+36. The overline then covers only the 3.
                            If xt1 = 6 Then
                                If st2.Substring(k, 1) = "+" Or st2.Substring(k, 1) = "-" Then
                                    xt2 = xi + 5 - 14
                                End If

                            End If

                        Next

                        ' With no sign after the root (xt2 still 0), the overline runs to 5 pixels
                        ' past the end of the numerator.
                        If xt1 = 6 Then
                            xi3 = xi + 5
                            If xi3 > xt2 And xt2 > 0 Then
                                g.DrawLine(pen1b, xi1, yy - 11, xt2, yy - 11)
                            Else
                                g.DrawLine(pen1b, xi1, yy - 11, xi3, yy - 11)
                            End If
                        End If

                        ' The denominator uses the same character rules as the shorter-numerator
                        ' branch, offset by the centring shift plus xd1.
                        For k = 0 To st3.Length - 1
                            If st3.Substring(k, 1) >= "a" And st3.Substring(k, 1) <= "z" Then
                                g.DrawString(st3.Substring(k, 1), fonttype3, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf st3.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 12 + 2)
                            ElseIf st3.Substring(k, 1) = "ß" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 8)
                                ruu = True
                                g.DrawLine(pen1b, xx + xx1 + 15 + xx12 + xd1 + 15 * (k + 1), 25 + yy - 9, xx + xx1 + 15 + xx12 + xd1 + 15 * (k + 1) + 10, 25 + yy - 9)

                            ElseIf st3.Substring(k, 1) = "á" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 8)
                                ruu = True
                                g.DrawLine(pen1b, xx + xx1 + 15 + xx12 + xd1 + 15 * (k + 1), 25 + yy - 9, xx + xx1 + 15 + xx12 + xd1 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If ruu = False Then
                                    g.DrawString(st3.Substring(k, 1), fonttype1, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(st3.Substring(k, 1), fonttype1, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 8)
                                End If
                            End If

                        Next
                        Dim s1 As Integer
                        ' The bar length follows the numerator: 14 pixels per character plus 5,
                        ' extended by 6 when a root was drawn. The pen advances by the same amount
                        ' plus 7, and ln grows by the numerator length plus one.
                        s1 = st2.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + s1 + 7 + xt1, 25 + yy - 12)
                        xx1 = xx1 + s1 + 7 + 5 + xt1 - 5
                        ln = ln + st2.ToString.Length + 1

                    End If
                End If
            Else

                ' Any other character is drawn as is, and its Shift_JIS width decides the advance.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xx1, yy)

                ' A single-byte character (byte count equals character count) advances 14 pixels
                ' and one column. A double-byte character advances 28 pixels and two columns,
                ' except ° at 12 pixels.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xx1 = xx1 + 14 '
                    ln = ln + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xx1 = xx1 + 12
                    Else
                        xx1 = xx1 + 28 '
                    End If
                    ln = ln + 2
                End If
            End If

            ' A line wraps when ln reaches twice su (ln counts half-width columns) or the pen
            ' passes 27 pixels per column. With su = 30 this happens at 60 columns or beyond 810
            ' pixels.
            If ln >= su * 2 Or xx1 > 27 * su Then

                ' Mid(st, 2, 1) is the next character, because the current one is removed only at
                ' the end of the pass. A following 。，,｡ is drawn at the end of this line so that
                ' it never starts the next one. Appending one space before the extra Remove keeps
                ' the string length aligned with the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xx1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If


                ' A wrap resets the column count and pen to the line start given by xx and moves
                ' down 40 pixels; xd is assigned but not read afterwards.
                xd = xx1
                ln = 0
                yy = yy + yd

                xx1 = 0 'xポジション
            End If
            ' Removing the handled character here moves the next one to the front for the
            ' following pass.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch tile and its Graphics are disposed; the page surface `g` is shared and
        ' stays open.
        gc3.Dispose()
        bimg.Dispose()

    End Sub
    ''' <summary>
    ''' Same markup layout as gyou2, drawn onto g3. It lacks the Þ/Ý toggles and the root and
    ''' x13/x14 handling in the fraction code, uses fixed fonts inside &amp;…&amp;, and clears the
    ''' whole bracket tile. The shorter-numerator branch here sizes the root overline with xt2, as
    ''' the other branch does.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '文字表示
        Dim ln As Integer '--// 行数
        Dim ln0 As Integer '--// 行数
        Dim yd As Integer '--// 行送り
        Dim xi As Integer '--// 開始位置（指定）
        Dim xd As Integer '--// 開始位置（行頭）
        Dim i As Integer
        Dim xx1 As Integer 'xポジション
        Dim st2 As String
        Dim sur As String
        Dim st3 As String
        Dim xt2 As Integer
        Dim bimg As New Bitmap(50, 100)
        Dim gc3 As Graphics = Graphics.FromImage(bimg)

        yd = 40
        yy = yy + 12 '

        xx1 = 0 'xポジション
        ln = 0 '--// 行数

        '--// 左マージン
        For i = 1 To st.Length
            ' Unlike gyou2, the letter test here is a plain a–z range on the first character.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xx1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xx1 = xx1 + 22 '
                Else
                    xx1 = xx1 + 15 '
                End If
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("$")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g3.DrawString(st2, fnti, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + (st2.Length * 32) '
                ln = ln + st2.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clearing all 50×100 pixels means no part of an earlier bracket remains when the
                ' tile is stretched.
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(bimg, xx + xx1 + 5, yy - 12, 50, 200)
                xx1 = xx1 + 11 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(bimg, xx + xx1 + 3, yy - 12, 50, 200)
                xx1 = xx1 + 14 - 5 + 3 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(bimg, xx + xx1 + 5, yy - 12, 50, 200)
                xx1 = xx1 + 11 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gc3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(bimg, xx + xx1 + 3, yy - 12, 50, 200)
                xx1 = xx1 + 14 - 5 + 3 '
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("&")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                ' Inside &…& this version uses fixed fonts (fnt, fntcc, fntt), so the bold/regular
                ' choice in Form16_Load does not affect root bodies here.
                g3.DrawString("√", fnt, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 19 - 0 '
                ln = ln + 1
                st3 = st2
                For j = 1 To st2.Length
                    If Strings.Left(st3, 1) >= "a" And Strings.Left(st3, i) < "{" Then
                        g3.DrawString(Strings.Left(st3, 1), fntcc, Brushes.Black, xx + xx1, yy - 6 + 3)
                        If Strings.Left(st3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xx1 = xx1 + 18 'm,w
                        Else
                            xx1 = xx1 + 18 'm,w以外
                        End If
                        ln = ln + 1
                    ElseIf Strings.Left(st3, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + xx1, yy)
                        xx1 = xx1 + 10 '
                        ln = ln + 1
                    ElseIf Strings.Left(st3, 1) >= "'" And Strings.Left(st3, 1) < ":" Then
                        g3.DrawString(Strings.Left(st3, 1), fnt, Brushes.Black, xx + xx1, yy - 6 + 7)
                        xx1 = xx1 + 15 - 0 '
                        ln = ln + 1
                    Else
                        g3.DrawString(Strings.Left(st3, 1), fnt, Brushes.Black, xx + xx1, yy - 6 + 7)
                        xx1 = xx1 + 23 - 0 '
                        ln = ln + 1
                    End If
                    st3 = st3.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + xx1 - st2.Length * 16 + 10, yy + 1, xx + xx1 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("@")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g3.DrawString(st2, fonttype1, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + (st2.Length * 16)
                ln = ln + st2.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ln0 = st.IndexOf("¢")
                st2 = Strings.Left(st, ln0)
                sur = ""
                For j = 1 To st2.Length + 2
                    sur = sur + " "
                Next
                st = st.Remove(0, ln0) + sur
                g3.DrawString(st2, fonttype1, Brushes.Black, xx + xx1 + 3, yy)
                If st2.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xx1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xx1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                xx1 = xx1 + (st2.Length * 16)
                ln = ln + st2.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xx1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xx1 + 3, yy + 8)
                xx1 = xx1 + 17 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 3, yy)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xx1 + 3, yy - 12)
                xx1 = xx1 + 12 '
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                ln0 = st.IndexOf("/")
                st2 = Strings.Left(st, ln0)

                st = st.Remove(0, ln0 + 1) + "                   　  "
                ln0 = st.IndexOf("#")
                st3 = Strings.Left(st, ln0)
                st = st.Remove(0, ln0) + "                    　 "



                xx1 = xx1 + 2

                If st2 = "0" Then

                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xx1, yy)
                    xx1 = xx1 + 15 '
                    ln = ln + 1
                Else
                    If st3 = "1" Then
                        g3.DrawString(st2, fonttype1, Brushes.Black, xx + xx1, yy)
                        xx1 = xx1 + st2.Length * 15
                        ln = ln + st2.ToString.Length
                    ElseIf st2.ToString.Length < st3.ToString.Length Then
                        Dim xx12 As Integer


                        ' Centring shift for a numerator shorter than its denominator, 7 pixels
                        ' per missing character, as in gyou2.
                        xx12 = (st3.ToString.Length - st2.ToString.Length) * 7 '

                        xi = xx + xx1 + 5
                        xt2 = 0
                        Dim xd1 As Integer
                        Dim xi1 As Integer
                        Dim xt1 As Integer


                        xi1 = 0
                        xt1 = 0
                        xd1 = 0
                        For k = 0 To st2.Length - 1

                            If st2.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xi + xx12, yy - 12)
                                xi1 = xi + 15 + 5
                                xi = xi + 15 + 2
                                xt1 = 6
                                xd1 = 2

                            ElseIf st2.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xi + xx12, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xi + xx12, yy - 4)
                                xi = xi + 14 '
                            ElseIf st2.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, xi + xx12 + 4, yy - 12)
                                xi = xi + 10
                            Else
                                If st2.Substring(k, 1) >= "a" And st2.Substring(k, 1) <= "z" Then
                                    g3.DrawString(st2.Substring(k, 1), fonttype3, Brushes.Black, xi + xx12, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(st2.Substring(k, 1), fonttype1, Brushes.Black, xi + xx12, yy - 12)
                                End If
                                xi = xi + 14 '
                            End If

                            If xt1 = 6 Then
                                If st2.Substring(k, 1) = "+" Or st2.Substring(k, 1) = "-" Then
                                    xt2 = xi + 5 - 14
                                End If
                            End If
                        Next

                        ' The overline end follows the xt2 rule from the longer-numerator branch,
                        ' shifted by xx12 so it stays over the centred numerator.
                        If xt1 = 6 Then
                            If xi + 5 > xt2 And xt2 > 0 Then
                                g3.DrawLine(pen1b, xi1 + xx12, yy - 11, xt2 + xx12, yy - 11)
                            Else
                                g3.DrawLine(pen1b, xi1 + xx12, yy - 11, xi + 5 + xx12, yy - 11)
                            End If
                        End If

                        ' Denominators here handle only letters and other characters; ß, á and ^
                        ' get no special treatment and ruu has no effect.
                        For k = 0 To st3.Length - 1
                            If st3.Substring(k, 1) >= "a" And st3.Substring(k, 1) <= "z" Then
                                g3.DrawString(st3.Substring(k, 1), fonttype3, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st3.Substring(k, 1), fonttype1, Brushes.Black, xx + xx1 + 5 + 15 * k, 23 + yy - 12)
                            End If
                        Next

                        Dim s1 As Integer
                        s1 = st3.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + s1 + 13, 25 + yy - 12)
                        xx1 = xx1 + s1 + 7 + 5
                        ln = ln + st3.ToString.Length + 1

                    Else
                        Dim xx12 As Integer
                        Dim xd1 As Integer
                        Dim xi1 As Integer
                        Dim xt1 As Integer
                        Dim xi3 As Integer

                        xx12 = (st2.ToString.Length - st3.ToString.Length) * 7
                        xi = xx + xx1 + 5
                        xt2 = 0
                        xi1 = 0
                        xt1 = 0
                        xd1 = 0
                        For k = 0 To st2.Length - 1
                            If st2.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xi, yy - 12)
                                xi1 = xi + 15 + 5
                                xi = xi + 15 + 2
                                xt1 = 6
                                xd1 = 2
                            ElseIf st2.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xi, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xi, yy - 4)
                                xi = xi + 14 '
                            ElseIf st2.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, xi + 4, yy - 12)
                                xi = xi + 10 '
                            Else
                                If st2.Substring(k, 1) >= "a" And st2.Substring(k, 1) <= "z" Then
                                    g3.DrawString(st2.Substring(k, 1), fonttype3, Brushes.Black, xi, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(st2.Substring(k, 1), fonttype1, Brushes.Black, xi, yy - 12)
                                End If
                                xi = xi + 14 '
                            End If

                            If xt1 = 6 Then
                                If st2.Substring(k, 1) = "+" Or st2.Substring(k, 1) = "-" Then
                                    xt2 = xi + 5 - 14
                                End If

                            End If

                        Next

                        If xt1 = 6 Then
                            xi3 = xi + 5
                            If xi3 > xt2 And xt2 > 0 Then
                                g3.DrawLine(pen1b, xi1, yy - 11, xt2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, xi1, yy - 11, xi3, yy - 11)
                            End If
                        End If
                        For k = 0 To st3.Length - 1
                            If st3.Substring(k, 1) >= "a" And st3.Substring(k, 1) <= "z" Then
                                g3.DrawString(st3.Substring(k, 1), fonttype3, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st3.Substring(k, 1), fonttype1, Brushes.Black, xx + xx1 + 5 + xx12 + xd1 + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        Dim s1 As Integer
                        s1 = st2.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + s1 + 7 + xt1, 25 + yy - 12)
                        xx1 = xx1 + s1 + 7 + 5 + xt1 - 5
                        ln = ln + st2.ToString.Length + 1

                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xx1, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xx1 = xx1 + 14 '
                    ln = ln + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xx1 = xx1 + 12
                    Else
                        xx1 = xx1 + 28 '
                    End If

                    ln = ln + 2
                End If
            End If

            ' Same wrap and trailing-punctuation rule as gyou2: 2×su columns or 27×su pixels, with
            ' a following 。，,｡ kept on the current line.
            If ln >= su * 2 Or xx1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xx1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If


                xd = xx1
                ln = 0
                yy = yy + yd

                xx1 = 0 'xポジション
            End If
            ' Consumes the handled character so the next pass sees the following one.
            st = st.Remove(0, 1)
        Next
        gc3.Dispose()
        bimg.Dispose()
    End Sub


    ''' <summary>
    ''' Builds the worksheet when the form opens. Settings and question data come from Form11; the
    ''' question half is drawn at y offset 0 and the answer half at a = 1040; the finished bitmap is
    ''' shown in PictureBox1. Only layout codes 1 (after normalising 2) and 4 in moniti(1) draw
    ''' items; any other value leaves just the headings.
    ''' </summary>
    Private Sub Form16_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim n As Integer
        Dim fnb As String '一行目頭付備考問題
        Dim mon1, mon2 As String
        Dim moni(6) As Integer
        Dim a, b, hh As Integer

        ' Chooses the bold or the regular font set; this must run before any gyou2 call because
        ' gyou2 reads these slots.
        If Form11.RadioButton1.Checked = True Then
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
        ' Copies indices 0..100 from Form11; question text and answers are then looked up by the
        ' indices the user typed.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next
        ' The six item numbers come from TextBox3..TextBox8. CInt throws on non-numeric text, and
        ' a value outside 0..100 (0..80 for layout 1, which also reads index +20) leads to an
        ' out-of-range index further down.
        moni(1) = CInt(Form11.TextBox3.Text)
        moni(2) = CInt(Form11.TextBox4.Text)
        moni(3) = CInt(Form11.TextBox5.Text)
        moni(4) = CInt(Form11.TextBox6.Text)
        moni(5) = CInt(Form11.TextBox7.Text)
        moni(6) = CInt(Form11.TextBox8.Text)
        ' Clears the whole page to white so items drawn later do not show over earlier content.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 selects a heading built from the fixed quiz label plus TextBox1, at x 190;
        ' otherwise the free title from TextBox2 is drawn at x 100.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a class/number/name line inside a 550×60 box at the top right.
        If Form11.RadioButton3.Checked = True Then '名前欄
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 700 + 40, 30, 550, 60)
        End If
        ' a = 1040 is the vertical offset of the answer half; b = 70 indents the answer lines
        ' under each item.
        a = 1040
        b = 70
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form11.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form11.RadioButton3.Checked = True Then '名前欄
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 700 + 40, 30 + a, 550, 60)
        End If
        ' Code 2 is treated as code 1, so both draw the same layout.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 1 Then
            ' Layout 1, question half: the title string mondai(0) wraps at 20 columns. The six
            ' items sit in two columns, odd items at x 0 and y = 125·i + 25, even items at x 650
            ' and y = 125·i − 100. Items 1 and 2 share y 150, 3 and 4 y 400, 5 and 6 y 650.
            gyou2(0, 90, mondai(0), 20) '問題タイトル
            For i = 1 To 6 '
                If i Mod 2 = 0 Then
                    ' Labels are "(" + the item number converted to full width + ")", followed by
                    ' the question text; question items wrap at 30 columns.
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(moni(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(moni(i)), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            ' Answer half: the same positions plus a, wrapping at 35 columns.
            gyou2(0, 90 + a, mondai(0), 20) '問題タイトル
            For i = 1 To 6 '
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + a - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(moni(i)), 35)
                    ' Each item can show up to three answer lines, taken from monstkota at
                    ' moni(i), moni(i)+10 and moni(i)+20. Each is prefixed with "=" and placed 50
                    ' pixels below the previous one. Empty entries are skipped, and a Nothing
                    ' entry also counts as equal to "" in VB string comparison.
                    If monstkota(moni(i)) <> "" Then
                        gyou2(b + 650, 125 * i + a - 100 + 50, "=" & monstkota(moni(i)), 35)
                    End If
                    If monstkota(moni(i) + 10) <> "" Then
                        gyou2(b + 650, 125 * i + a + 50 - 100 + 50, "=" & monstkota(moni(i) + 10), 35)
                    End If
                    If monstkota(moni(i) + 20) <> "" Then
                        gyou2(b + 650, 125 * i + a + 100 - 100 + 50, "=" & monstkota(moni(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + a - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(moni(i)), 35)
                    If monstkota(moni(i)) <> "" Then
                        gyou2(b, 125 * i + 125 + a - 100 + 50, "=" & monstkota(moni(i)), 35)
                    End If
                    If monstkota(moni(i) + 10) <> "" Then
                        gyou2(b, 125 * i + 125 + a + 50 - 100 + 50, "=" & monstkota(moni(i) + 10), 35)
                    End If
                    If monstkota(moni(i) + 20) <> "" Then
                        gyou2(b, 125 * i + 125 + a + 100 - 100 + 50, "=" & monstkota(moni(i) + 20), 35)
                    End If
                End If
            Next
        End If

        ' hh lengthens every layout 4 answer rule by 30 pixels when moniti(10) is 3.
        a = 0
        If moniti(10) = 3 Then
            hh = 30
        Else
            hh = 0
        End If
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20) '問題タイトル
            For i = 1 To 6 '
                mon1 = ""
                mon2 = ""
                fnb = ""
                mon1 = mondai(moni(i))
                ' Layout 4 splits each question at its first two backslashes: "AB\C\DE" gives mon2
                ' = "AB", fnb = "C" and mon1 = "DE". Text with fewer than two backslashes makes
                ' IndexOf return −1, and Substring then throws.
                n = mon1.IndexOf("\")
                mon2 = mon1.Substring(0, n)
                mon1 = mon1.Substring(n + 1, mon1.Length - n - 1)
                n = mon1.IndexOf("\")
                fnb = mon1.Substring(0, n)
                mon1 = mon1.Substring(n + 1, mon1.Length - n - 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + a - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    ' fnb sits on the lower line at the left; mon2 sits on the upper line and mon1
                    ' on the lower line, 40 pixels further right. All three wrap at 15 columns.
                    gyou2(750, 125 * i + a - 100 + 30, fnb, 15)
                    gyou2(750 + 40, 125 * i + a - 100, mon2, 15)
                    gyou2(750 + 40, 125 * i + a - 100 + 30, mon1, 15)
                    ' A rule 72 pixels below the item top, 180 pixels long plus hh, marks the
                    ' answer space.
                    g.DrawLine(pen1b, 750, 125 * i + a - 100 + 72, 930 + hh, 125 * i + a - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + a - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + a + 30, fnb, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + a, mon2, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + a + 30, mon1, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + hh, 125 * i + 125 - 100 + 72)
                End If

            Next
        End If


        b = 0
        ' Answer half of layout 4: the same arrangement shifted down by a = 1040, with b = 0.
        a = 1040
        If moniti(1) = 4 Then
            For i = 1 To 6 '
                mon1 = ""
                mon2 = ""
                fnb = ""
                mon1 = mondai(moni(i))
                n = mon1.IndexOf("\")
                mon2 = mon1.Substring(0, n)
                mon1 = mon1.Substring(n + 1, mon1.Length - n - 1)
                n = mon1.IndexOf("\")
                fnb = mon1.Substring(0, n)
                mon1 = mon1.Substring(n + 1, mon1.Length - n - 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + b, 125 * i + a - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + b + 100, 125 * i + a - 100 + 30, fnb, 15)
                    gyou2(650 + b + 100 + 40, 125 * i + a - 100, mon2, 15)
                    gyou2(650 + b + 100 + 40, 125 * i + a - 100 + 30, mon1, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 125 * i + a - 100 + 72, 650 + b + 100 + 180 + hh, 125 * i + a - 100 + 72)
                    ' The answer text from monkotas is written 60 pixels below the item top, just
                    ' under the rule.
                    gyou2(650 + b + 100 + 40, 125 * i + a - 100 + 60, monkotas(moni(i)), 15)
                Else
                    gyou2(0 + b, 125 * i + 125 + a - 100, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + b, 125 * i + 125 - 100 + a + 30, fnb, 15)
                    gyou2(100 + b + 40, 125 * i + 125 - 100 + a, mon2, 15)
                    gyou2(100 + b + 40, 125 * i + 125 - 100 + a + 30, mon1, 15)
                    g.DrawLine(pen1b, 100 + b, 125 * i + a + 125 - 100 + 72, 100 + b + 180 + hh, 125 * i + a + 125 - 100 + 72)
                    gyou2(100 + b + 40, 125 * i + a + 125 - 100 + 60, monkotas(moni(i)), 15)
                End If
            Next
        End If
        ' The PictureBox displays img itself, so later drawing on `g` also changes what is printed
        ' and copied.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' After a Yes/No confirmation, puts the displayed worksheet on the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        Dim ans As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
            MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If (ans = System.Windows.Forms.DialogResult.Yes) Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True for copy keeps the image on the clipboard after the application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If

                'コピー完了のメッセージ
                MessageBox.Show("クリックボードにコピーしました。")
            End With
        End If
    End Sub


End Class
