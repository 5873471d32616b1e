' Builds a two-part worksheet image: the problems on the upper half of a 1310 × 1940 bitmap and
' the same problems with their answers from y = 1040 down. The image is shown in PictureBox1 and
' can be printed or copied to the clipboard from there. Form46_Load copies the problem strings and
' layout codes from Form41, picks the font set, then calls gyou2 once per text line. gyou2 walks a
' markup string one character at a time, turning marker characters into superscripts, roots,
' brackets, arcs and stacked fractions, and wraps lines by a width budget. gyou23 and kakko draw
' the same kinds of marks onto the smaller img3, and gkakko onto img. All of them share the
' form-level Graphics objects and the fonttype fields, which Form46_Load must set before any of
' them runs.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Text

Public Class Form46


    Private memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the worksheet page. Form46_Load paints both halves onto it through g and then hands
    ''' it to PictureBox1, so printing and the clipboard copy both read this bitmap.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 (300 × 600) is the target of gyou23 and kakko through g3. gyou2 and gkakko each declare
    ''' a local g3 that hides this field inside them.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' Regular and bold pairs: fnt/fntb, fntt/fnttb, fntcc/fntccb and fntTaitol1/fntTaitol2.
    ''' Form46_Load copies one member of each pair into fonttype1–fonttype4, so the drawing code
    ''' follows the bold choice without testing it again.
    ''' </summary>
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws fraction bars, overlines, arcs and the name box. pen2b draws the 2 px work rules
    ''' of the type-3 answer layout.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New Random
    ''' <summary>
    ''' Indices 0–100 are filled from Form41 in Form46_Load. moniti(1) selects the layout (1, 3 or
    ''' 4, with 2 and 22 drawn as 1), and moniti(10) = 3 lengthens the type-4 bar by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer text per problem index. It is written after "=" in the type-3 answers and below the
    ''' stacked parts in the type-4 answers.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) is the heading line drawn above the six problems, and the dainum values pick the
    ''' problem entries. Only slots 0–100 of the 121 are copied in.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer lines per problem index. Type 1 reads offsets +0, +10 and +20 from a problem's index
    ''' and type 3 reads +40 to +80, so each sum must stay within 0–100.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer


    ''' <summary>
    ''' Counts the bytes of the text in Shift_JIS, where a half-width character takes 1 byte and a
    ''' full-width one takes 2. gyou2 and gyou23 compare this count with the string length to tell
    ''' narrow glyphs from wide ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it.
    ''' Example: sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength
    ''' passes the test and makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer than it.
    ''' Example: sLeft("abcde", 2) gives "ab". A negative iLength passes the test and makes
    ''' Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Printing needs both dialogs to return OK, the printer choice first and then the page setup.
    ''' Cancelling either one skips Print, and all three objects are disposed in both cases.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument
        ' プリントページイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' プリンタ選択ダイアログの表示
        Dim pdlg As New PrintDialog
        pdlg.Document = pd


        ' ページ設定ダイアログ
        Dim psdlg As New PageSetupDialog
        psdlg.Document = pd
        ' EnableMetric makes the page setup dialog show the margins in millimetres while
        ' PageSettings keeps them internally in hundredths of an inch.
        psdlg.EnableMetric = True

        ' 余白初期値設定
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        If pdlg.ShowDialog = DialogResult.OK Then
            If psdlg.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage, which pd_PrintPage handles by drawing the worksheet.
                pd.Print()
            End If
        End If
        psdlg.Dispose()
        pdlg.Dispose()
        pd.Dispose()
    End Sub
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rec As Rectangle = e.MarginBounds


        ' DrawImage with a rectangle stretches the whole PictureBox1 image to the margin bounds,
        ' so the 1310 × 1940 page is scaled to fit without keeping its aspect ratio. Setting
        ' HasMorePages to False makes the output exactly one page.
        e.Graphics.DrawImage(PictureBox1.Image, rec)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" in fntc into a 30 × 60 white tile and pastes the tile onto img3 at (xx − 10, yy
    ''' − 13), scaled to 30 × bai. bai therefore sets the brace height: 60 leaves it unscaled and
    ''' 120 doubles it. The white tile also blanks that rectangle of img3.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim pic3 As New Bitmap(30, 60)
        Dim gpic As Graphics = Graphics.FromImage(pic3)
        gpic.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gpic.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(pic3, xx - 10, yy - 13, 30, bai)
        gpic.Dispose()
        pic3.Dispose()

    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko, but pasted onto img through g. Here g3 is a local Graphics for
    ''' the tile, not the img3 field.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim pic3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(pic3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(pic3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        pic3.Dispose()

    End Sub
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim asi, lens, yyy2, cnt, cnt2, xxx, xxx2, xxx3, xxx4, xxx5, xxx6, lens2, lens5, indexx, index As Integer
        Dim sp As String
        Dim sp2 As String
        Dim ansp As String
        Dim pic3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(pic3)
        Dim flg1 As Boolean = False

        ' cnt is the line pitch added to yy on each wrap.
        cnt = 40

        ' After this shift, a fraction numerator drawn at yy − 12 lands on the y the caller
        ' passed.
        yy = yy + 12
        asi = 0
        lens = 0
        ' The loop runs the original st.Length times, and each pass reads the first character and
        ' ends by removing it. Tokens that consume several characters at once pad st with spaces,
        ' so st never runs empty before the loop ends, where st.Remove(0, 1) would throw.
        For i1 = 1 To st.Length
            ' Þ and Ý only switch flg1 and draw nothing. flg1 lowers plain denominator characters
            ' by 4 px in every later fraction of this call.
            If Strings.Left(st, 1) = "Þ" Then
                flg1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                flg1 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i1) < "{" Then
                ' Letters use the italic fonttype3, raised 4 px. m and w advance 22 px and other
                ' letters 15 px.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + asi, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    asi = asi + 22
                Else
                    asi = asi + 15
                End If
                lens += 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' A $…$ segment. After the opening $ is dropped, IndexOf finds the closing one,
                ' and removing the text before it leaves that $ first, to be removed at the end of
                ' the pass. Example: "$ab$c" gives sp = "ab", drawn in italic fnti with a 64 px
                ' advance. Without a closing $, IndexOf returns −1 and Strings.Left throws.
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("$")
                sp = Strings.Left(st, index)
                ansp = ""
                ' These sp.Length + 2 spaces, plus the 3 added above, make up for the characters
                ' this single pass consumed.
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp

                g.DrawString(sp, fnti, Brushes.Black, xx + asi + 3, yy)
                asi = asi + sp.Length * 32
                lens = lens + sp.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent. ~ and ¡ draw a small 3
                ' or 4 on the baseline. Each advances 12 px and counts one unit.
                g.DrawString("2", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Brackets: Í/Ì give parentheses and Ú/Ù give braces. The glyph is drawn into the
                ' tile's top 35 px, and the 50 × 100 tile is pasted at 50 × 200, which doubles its
                ' height. The white fill clears the previous glyph from the tile first.
                g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(pic3, xx + asi + 5, yy - 12, 50, 200)
                asi = asi + 11
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(pic3, xx + asi + 3, yy - 12, 50, 200)
                ' Closing brackets advance 14 − 5 + 3 = 12 px, while opening ones advance 11 px.
                asi = asi + 14 - 5 + 3
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(pic3, xx + asi + 5, yy - 12, 50, 200)
                asi = asi + 11
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(pic3, xx + asi + 3, yy - 12, 50, 200)
                asi = asi + 14 - 5 + 3
                lens += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' An &…& segment is a square root. A √ in fnt is drawn, then each enclosed
                ' character with its own advance, then an overline above them.
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("&")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp

                g.DrawString("√", fnt, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 19
                lens = lens + 1
                sp2 = sp

                ' Inside a root, letters advance 18 px, ^ draws a small 2 at 10 px, and characters
                ' from ' to 9 in code order advance 15 px. That range covers the digits and + - .
                ' /. Every other character advances 23 px.
                For i5 = 1 To sp.Length
                    If Strings.Left(sp2, 1) >= "a" And Strings.Left(sp2, i1) < "{" Then
                        g.DrawString(Strings.Left(sp2, 1), fonttype3, Brushes.Black, xx + asi, yy - 6 + 3)
                        If Strings.Left(sp2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            asi = asi + 18
                        Else
                            asi = asi + 18
                        End If
                        lens += 1
                    ElseIf Strings.Left(sp2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + asi, yy)
                        asi = asi + 10
                        lens += 1
                    ElseIf Strings.Left(sp2, 1) >= "'" And Strings.Left(sp2, 1) < ":" Then
                        g.DrawString(Strings.Left(sp2, 1), fonttype1, Brushes.Black, xx + asi, yy - 6 + 7)
                        asi = asi + 15
                        lens += 1
                    Else
                        g.DrawString(Strings.Left(sp2, 1), fonttype1, Brushes.Black, xx + asi, yy - 6 + 7)
                        asi = asi + 23
                        lens += 1
                    End If

                    ' sp2 shrinks from the front, so Strings.Left(sp2, 1) always reads the next
                    ' enclosed character.
                    sp2 = sp2.Remove(0, 1)
                Next i5
                ' The overline ends 5 px past the last character and starts sp.Length × 16 − 10 px
                ' before asi. Example: for "12" the characters advance 30 px, and the line runs
                ' from asi − 22 to asi + 5 relative to xx.
                g.DrawLine(pen1b, xx + asi - sp.Length * 16 + 10, yy + 1, xx + asi + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' An @…@ segment draws its text as one string in fonttype1 and advances 16 px per
                ' character.
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("@")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp
                g.DrawString(sp, fonttype1, Brushes.Black, xx + asi + 3, yy)
                asi = asi + sp.Length * 16
                lens = lens + sp.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' A ¢…¢ segment draws its text plus an arc from 185° sweeping 170°, which is the
                ' upper part of a 10 px tall ellipse near the top of the text. The ellipse is 24
                ' px wide for two characters and 36 px otherwise.
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("¢")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp
                g.DrawString(sp, fonttype1, Brushes.Black, xx + asi + 3, yy)
                If sp.Length = 2 Then
                    g.DrawArc(pen1b, xx + asi + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + asi + 8, yy - 2, 36, 10, 185, 170)
                End If
                asi = asi + sp.Length * 16
                lens = lens + sp.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over − 10 px apart to form a ± sign, advancing 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + asi + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + asi + 3, yy + 8)
                asi = asi + 17
                lens += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the baseline, whereas Ò raises it 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' A #num/den# fraction. sp takes the text before /, sp2 takes the text up to the
                ' closing #, and st is left starting with that # and padded so the loop cannot
                ' empty it. Both / and the closing # are required, because a missing one makes
                ' IndexOf return −1 and Strings.Left throw.
                st = st.Remove(0, 1) & "  "
                index = st.IndexOf("/")
                sp = Strings.Left(st, index)
                st = st.Remove(0, index + 1) & "                   　  "
                index = st.IndexOf("#")

                sp2 = Strings.Left(st, index)
                st = st.Remove(0, index) & "                    　 "

                ' Three layouts follow. A numerator of "0" draws just 0, and a denominator of "1"
                ' draws the numerator inline. Otherwise numerator and denominator are stacked
                ' around a bar, with the shorter one shifted 7 px per character of difference.
                asi = asi + 2
                If sp = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + asi, yy)
                    asi = asi + 15
                    lens += 1
                ElseIf sp2 = "1" Then
                    g.DrawString(sp, fonttype1, Brushes.Black, xx + asi, yy)
                    asi = asi + sp.Length * 15
                    lens += sp.ToString.Length
                ElseIf sp.ToString.Length < sp2.ToString.Length Then
                    lens2 = (sp2.ToString.Length - sp.ToString.Length) * 7
                    xxx = xx + asi + 5
                    cnt2 = 0 : xxx2 = 0 : xxx4 = 0 : yyy2 = 0 : xxx3 = 0
                    For i2 = 0 To sp.Length - 1
                        ' A √ in the numerator stores in xxx5 where its overline starts and in
                        ' lens5 how many characters from the root onward it spans. xxx advances 17
                        ' px past the root glyph.
                        If sp.Substring(i2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xxx + lens2, yy - 12)
                            xxx2 = xxx + 15 + 5
                            xxx = xxx + 15 + 2
                            cnt2 = 6
                            yyy2 = 2
                            xxx5 = xxx
                            lens5 = sp.Length - sp.IndexOf("√")
                        ElseIf sp.Substring(i2, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, xxx + lens2, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, xxx + lens2, yy - 4)
                            xxx = xxx + 14
                        ElseIf sp.Substring(i2, 1) = "^" Then
                            ' The exponent 2 is drawn 4 px right of the cursor and advances only
                            ' 10 px, so it sits close to the character before it.
                            g.DrawString("2", fonttype2, Brushes.Black, xxx + lens2 + 4, yy - 12)
                            xxx = xxx + 10
                        ElseIf sp.Substring(i2, 1) >= "a" And sp.Substring(i2, 1) <= "z" Then
                            g.DrawString(sp.Substring(i2, 1), fonttype3, Brushes.Black, xxx + lens2, yy - 12 - 5 + 2)
                            xxx = xxx + 14
                        Else
                            g.DrawString(sp.Substring(i2, 1), fonttype1, Brushes.Black, xxx + lens2, yy - 12)
                            xxx = xxx + 14
                        End If

                        If cnt2 = 6 Then
                            If sp.Substring(i2, 1) = "+" Or sp.Substring(i2, 1) = "-" Then
                                xxx3 = xxx + 5 - 14
                            End If
                        End If
                    Next i2

                    ' The overline is drawn whenever the numerator holds a √. It
                    ' starts at the root and spans 15 px for each character from √ onward, minus
                    ' 7.
                    If sp.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, xxx5 + lens2, yy - 11, xxx5 + lens2 + 15 * lens5 - 7, yy - 11)

                    End If

                    ' Denominator characters sit 23 px lower on a 15 px grid. ß and á draw a root
                    ' with a 10 or 25 px overline and set flg1, which lowers every later plain
                    ' character in this call's denominators by 4 px.
                    For i2 = 0 To sp2.Length - 1
                        If sp2.Substring(i2, 1) >= "a" And sp2.Substring(i2, 1) <= "z" Then
                            g.DrawString(sp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 12 - 5 + 2)
                        ElseIf sp2.Substring(i2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 12 + 2)
                        ElseIf sp2.Substring(i2, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 8)
                            flg1 = True
                            g.DrawLine(pen1b, xx + asi + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + asi + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                        ElseIf sp2.Substring(i2, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 8)
                            flg1 = True
                            g.DrawLine(pen1b, xx + asi + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + asi + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                        Else
                            If flg1 = False Then
                                g.DrawString(sp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 12)
                            Else
                                g.DrawString(sp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 8)
                            End If
                        End If
                    Next i2
                    ' The bar length follows the denominator here. asi then moves past the whole
                    ' fraction, and lens counts its characters plus one.
                    xxx6 = sp2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + asi + 5, 25 + yy - 12, xx + asi + xxx6 + 13, 25 + yy - 12)
                    asi = asi + xxx6 + 7 + 5
                    lens = lens + sp2.ToString.Length + 1
                Else
                    ' Numerator as long or longer: it starts unshifted, and the denominator moves
                    ' right by lens2, plus yyy2 = 2 px when the numerator holds a root. Example:
                    ' #12/3# gives lens2 = 7.
                    lens2 = (sp.ToString.Length - sp2.ToString.Length) * 7
                    xxx = xx + asi + 5
                    cnt2 = 0 : xxx2 = 0 : xxx4 = 0 : yyy2 = 0 : xxx3 = 0
                    For i2 = 0 To sp.Length - 1
                        If sp.Substring(i2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xxx, yy - 12)
                            xxx2 = xxx + 15 + 5
                            xxx = xxx + 15 + 2
                            ' cnt2 = 6 marks that a root was seen. It lengthens the bar by 6 px
                            ' and, through the + cnt2 − 5 term together with the extra 5, advances
                            ' asi by 6 px more.
                            cnt2 = 6
                            yyy2 = 2
                        ElseIf sp.Substring(i2, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, xxx, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, xxx, yy - 4)
                            xxx = xxx + 14
                        ElseIf sp.Substring(i2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xxx + 4, yy - 12)
                            xxx = xxx + 10
                        ElseIf sp.Substring(i2, 1) >= "a" And sp.Substring(i2, 1) <= "z" Then
                            g.DrawString(sp.Substring(i2, 1), fonttype3, Brushes.Black, xxx, yy - 12 - 5)
                            xxx = xxx + 14
                        Else
                            g.DrawString(sp.Substring(i2, 1), fonttype1, Brushes.Black, xxx, yy - 12)
                            xxx = xxx + 14
                        End If

                        ' Each + or − after the root overwrites xxx3 with that sign's left edge
                        ' plus 5 px, so the last sign wins.
                        If cnt2 = 6 Then
                            If sp.Substring(i2, 1) = "+" Or sp.Substring(i2, 1) = "-" Then
                                xxx3 = xxx + 5 - 14
                            End If
                        End If
                    Next i2
                    ' The root's overline runs from just past the √ (xxx2) to the last + or −
                    ' after it, or to 5 px past the numerator when there is none. Example: for
                    ' √3+1, xxx2 is start + 20 and xxx3 is start + 36, so only the 3 is covered.
                    If cnt2 = 6 Then
                        xxx4 = xxx + 5
                        If xxx4 > xxx3 And xxx3 > 0 Then
                            g.DrawLine(pen1b, xxx2, yy - 11, xxx3, yy - 11)

                        Else
                            g.DrawLine(pen1b, xxx2, yy - 11, xxx4, yy - 11)
                        End If
                    End If
                    For i2 = 0 To sp2.Length - 1
                        If sp2.Substring(i2, 1) >= "a" And sp2.Substring(i2, 1) <= "z" Then
                            g.DrawString(sp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 12 - 5 + 2)
                        ElseIf sp2.Substring(i2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 12 + 2)
                        ElseIf sp2.Substring(i2, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 8)
                            flg1 = True
                            g.DrawLine(pen1b, xx + asi + 15 + lens2 + yyy2 + 15 * (i2 + 1), 25 + yy - 9, xx + asi + 15 + lens2 + yyy2 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                        ElseIf sp2.Substring(i2, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 8)
                            flg1 = True
                            g.DrawLine(pen1b, xx + asi + 15 + lens2 + yyy2 + 15 * (i2 + 1), 25 + yy - 9, xx + asi + 15 + lens2 + yyy2 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                        Else
                            If flg1 = False Then
                                g.DrawString(sp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 12)
                            Else
                                g.DrawString(sp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 8)
                            End If
                        End If
                    Next i2
                    ' Here the bar length follows the numerator at 14 px per character plus 5.
                    xxx6 = sp.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + asi + 5, 25 + yy - 12, xx + asi + xxx6 + 7 + cnt2, 25 + yy - 12)
                    asi = asi + xxx6 + 7 + 5 + cnt2 - 5
                    lens = lens + sp.ToString.Length + 1

                End If
            Else
                ' Other characters draw in fonttype1, and LenB tells narrow from wide. Narrow ones
                ' advance 14 px and count 1, while wide ones advance 28 px (12 for °) and count 2.
                ' lens therefore measures the line in half-width units.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + asi, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    asi = asi + 14
                    lens += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        asi = asi + 12
                    Else
                        asi = asi + 28
                    End If
                    lens = lens + 2
                End If
            End If



            ' Wrap test. With su = 30, a line breaks once lens reaches 60 units (30 wide
            ' characters) or asi passes 810 px. The just-drawn character is still first in st, so
            ' Mid(st, 2, 1) is the next one. If that is 。 ， , or ｡, it is drawn at the end of this
            ' line and dropped so that no line begins with it.
            If lens >= su * 2 Or asi > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + asi, yy)
                    ' Appending a space before the extra removal keeps st long enough for the
                    ' remaining passes.
                    st &= " "
                    st = st.Remove(0, 1)   '現在の先頭を除去
                End If
                indexx = asi
                lens = 0
                yy = yy + cnt
                asi = 0

            End If
            st = st.Remove(0, 1)   '現在の先頭を除去
        Next i1
        ' Only the local tile is disposed. img and the field g stay open for the next call.
        g3.Dispose()
        pic3.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup as gyou2, but drawn onto g3 (img3, 300 × 600), so coordinates must fit that
    ''' bitmap. Fraction denominators here skip the root and flg1 handling.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim asi, lens, yyy2, cnt, cnt2, xxx, xxx2, xxx3, xxx4, xxx6, lens2, indexx, index As Integer
        Dim sp As String
        Dim sp2 As String
        Dim ansp As String
        Dim pic3 As New Bitmap(50, 100)
        Dim gpic As Graphics = Graphics.FromImage(pic3)
        ' Token handling, padding and wrapping match gyou2, but output goes to the img3 field
        ' through g3. The tile's own Graphics is gpic, so the field stays reachable.
        cnt = 40

        yy = yy + 12
        asi = 0
        lens = 0
        For i1 = 1 To st.Length
            ' The letter test here is a plain a–z range, and there are no Þ/Ý switches.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + asi, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    asi = asi + 22
                Else
                    asi = asi + 15
                End If
                lens += 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("$")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp

                g3.DrawString(sp, fnti, Brushes.Black, xx + asi + 3, yy)
                asi = asi + sp.Length * 32
                lens = lens + sp.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The whole 50 × 100 tile is cleared before each bracket glyph.
                gpic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gpic.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(pic3, xx + asi + 5, yy - 12, 50, 200)
                asi = asi + 11
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gpic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gpic.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(pic3, xx + asi + 3, yy - 12, 50, 200)
                asi = asi + 14 - 5 + 3
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gpic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gpic.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(pic3, xx + asi + 5, yy - 12, 50, 200)
                asi = asi + 11
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gpic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gpic.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(pic3, xx + asi + 3, yy - 12, 50, 200)
                asi = asi + 14 - 5 + 3
                lens += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("&")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp

                g3.DrawString("√", fnt, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 19
                lens = lens + 1
                sp2 = sp

                For i5 = 1 To sp.Length
                    If Strings.Left(sp2, 1) >= "a" And Strings.Left(sp2, i1) < "{" Then
                        ' Root contents here use fntcc for letters and fnt for other characters
                        ' rather than the fonttype set, so they do not follow the bold choice.
                        g3.DrawString(Strings.Left(sp2, 1), fntcc, Brushes.Black, xx + asi, yy - 6 + 3)
                        If Strings.Left(sp2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            asi = asi + 18
                        Else
                            asi = asi + 18
                        End If
                        lens += 1
                    ElseIf Strings.Left(sp2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + asi, yy)
                        asi = asi + 10
                        lens += 1
                    ElseIf Strings.Left(sp2, 1) >= "'" And Strings.Left(sp2, 1) < ":" Then
                        g3.DrawString(Strings.Left(sp2, 1), fnt, Brushes.Black, xx + asi, yy - 6 + 7)
                        asi = asi + 15
                        lens += 1
                    Else
                        g3.DrawString(Strings.Left(sp2, 1), fnt, Brushes.Black, xx + asi, yy - 6 + 7)
                        asi = asi + 23
                        lens += 1
                    End If

                    sp2 = sp2.Remove(0, 1)
                Next i5
                g3.DrawLine(pen1b, xx + asi - sp.Length * 16 + 10, yy + 1, xx + asi + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("@")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp
                g3.DrawString(sp, fonttype1, Brushes.Black, xx + asi + 3, yy)
                asi = asi + sp.Length * 16
                lens = lens + sp.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                index = st.IndexOf("¢")
                sp = Strings.Left(st, index)
                ansp = ""
                For i3 = 1 To sp.Length + 2
                    ansp &= " "
                Next i3
                st = st.Remove(0, index) & ansp
                g3.DrawString(sp, fonttype1, Brushes.Black, xx + asi + 3, yy)
                If sp.Length = 2 Then
                    g3.DrawArc(pen1b, xx + asi + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + asi + 8, yy - 2, 36, 10, 185, 170)
                End If
                asi = asi + sp.Length * 16
                lens = lens + sp.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + asi + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + asi + 3, yy + 8)
                asi = asi + 17
                lens += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + asi + 3, yy)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + asi + 3, yy - 12)
                asi = asi + 12
                lens += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                index = st.IndexOf("/")
                sp = Strings.Left(st, index)
                st = st.Remove(0, index + 1) & "                   　  "
                index = st.IndexOf("#")

                sp2 = Strings.Left(st, index)
                st = st.Remove(0, index) & "                    　 "

                asi = asi + 2
                If sp = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + asi, yy)
                    asi = asi + 15
                    lens += 1
                ElseIf sp2 = "1" Then
                    g3.DrawString(sp, fonttype1, Brushes.Black, xx + asi, yy)
                    asi = asi + sp.Length * 15
                    lens += sp.ToString.Length
                ElseIf sp.ToString.Length < sp2.ToString.Length Then
                    lens2 = (sp2.ToString.Length - sp.ToString.Length) * 7
                    xxx = xx + asi + 5
                    cnt2 = 0 : xxx2 = 0 : xxx4 = 0 : yyy2 = 0 : xxx3 = 0
                    For i2 = 0 To sp.Length - 1
                        If sp.Substring(i2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xxx + lens2, yy - 12)
                            xxx2 = xxx + 15 + 5
                            xxx = xxx + 15 + 2
                            ' The numerator root's overline is drawn as soon as the √ is met: 15
                            ' px per character from the root onward, minus 7.
                            g3.DrawLine(pen1b, xxx + lens2, yy - 11, xxx + lens2 + 15 * (sp.Length - i2) - 7, yy - 11)
                            cnt2 = 6
                            yyy2 = 2
                        ElseIf sp.Substring(i2, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, xxx + lens2, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, xxx + lens2, yy - 4)
                            xxx = xxx + 14
                        ElseIf sp.Substring(i2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, xxx + lens2 + 4, yy - 12)
                            xxx = xxx + 10
                        ElseIf sp.Substring(i2, 1) >= "a" And sp.Substring(i2, 1) <= "z" Then
                            g3.DrawString(sp.Substring(i2, 1), fonttype3, Brushes.Black, xxx + lens2, yy - 12 - 5 + 2)
                            xxx = xxx + 14
                        Else
                            g3.DrawString(sp.Substring(i2, 1), fonttype1, Brushes.Black, xxx + lens2, yy - 12)
                            xxx = xxx + 14
                        End If

                        If cnt2 = 6 Then
                            If sp.Substring(i2, 1) = "+" Or sp.Substring(i2, 1) = "-" Then
                                xxx3 = xxx + 5 - 14
                            End If
                        End If
                    Next i2
                    ' Denominators here take only letters and plain characters. ß, á and ^ are
                    ' drawn as ordinary text.
                    For i2 = 0 To sp2.Length - 1
                        If sp2.Substring(i2, 1) >= "a" And sp2.Substring(i2, 1) <= "z" Then
                            g3.DrawString(sp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(sp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + asi + 5 + 15 * (i2), 23 + yy - 12)
                        End If
                    Next i2
                    xxx6 = sp2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + asi + 5, 25 + yy - 12, xx + asi + xxx6 + 13, 25 + yy - 12)
                    asi = asi + xxx6 + 7 + 5
                    lens = lens + sp2.ToString.Length + 1
                Else
                    lens2 = (sp.ToString.Length - sp2.ToString.Length) * 7
                    xxx = xx + asi + 5
                    cnt2 = 0 : xxx2 = 0 : xxx4 = 0 : yyy2 = 0 : xxx3 = 0
                    For i2 = 0 To sp.Length - 1
                        If sp.Substring(i2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xxx, yy - 12)
                            xxx2 = xxx + 15 + 5
                            xxx = xxx + 15 + 2
                            cnt2 = 6
                            yyy2 = 2
                        ElseIf sp.Substring(i2, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, xxx, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, xxx, yy - 4)
                            xxx = xxx + 14
                        ElseIf sp.Substring(i2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, xxx + 4, yy - 12)
                            xxx = xxx + 10
                        ElseIf sp.Substring(i2, 1) >= "a" And sp.Substring(i2, 1) <= "z" Then
                            g3.DrawString(sp.Substring(i2, 1), fonttype3, Brushes.Black, xxx, yy - 12 - 5 + 2)
                            xxx = xxx + 14
                        Else
                            g3.DrawString(sp.Substring(i2, 1), fonttype1, Brushes.Black, xxx, yy - 12)
                            xxx = xxx + 14
                        End If

                        If cnt2 = 6 Then
                            If sp.Substring(i2, 1) = "+" Or sp.Substring(i2, 1) = "-" Then
                                xxx3 = xxx + 5 - 14
                            End If
                        End If
                    Next i2
                    If cnt2 = 6 Then
                        xxx4 = xxx + 5
                        If xxx4 > xxx3 And xxx3 > 0 Then
                            g3.DrawLine(pen1b, xxx2, yy - 11, xxx3, yy - 11)

                        Else
                            g3.DrawLine(pen1b, xxx2, yy - 11, xxx4, yy - 11)
                        End If
                    End If
                    For i2 = 0 To sp2.Length - 1
                        If sp2.Substring(i2, 1) >= "a" And sp2.Substring(i2, 1) <= "z" Then
                            g3.DrawString(sp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(sp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + asi + 5 + lens2 + yyy2 + 15 * (i2), 23 + yy - 12)
                        End If
                    Next i2
                    xxx6 = sp.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + asi + 5, 25 + yy - 12, xx + asi + xxx6 + 7 + cnt2, 25 + yy - 12)
                    asi = asi + xxx6 + 7 + 5 + cnt2 - 5
                    lens = lens + sp.ToString.Length + 1

                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + asi, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    asi = asi + 14
                    lens += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        asi = asi + 12
                    Else
                        asi = asi + 28
                    End If
                    lens = lens + 2
                End If
            End If



            ' Same wrap rule as gyou2: lens ≥ su × 2 or asi > 27 × su, with trailing punctuation
            ' pulled onto the current line.
            If lens >= su * 2 Or asi > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + asi, yy)
                    st &= " "
                    st = st.Remove(0, 1)   '現在の先頭を除去
                End If
                indexx = asi
                lens = 0
                yy = yy + cnt
                asi = 0

            End If
            st = st.Remove(0, 1)   '現在の先頭を除去
        Next i1
        gpic.Dispose()
        pic3.Dispose()
    End Sub
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Builds the whole worksheet once when the form opens and finishes by handing img to
    ''' PictureBox1. No later drawing happens in the shown code.
    ''' </summary>
    Private Sub Form46_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Picks bold or regular fonts from Form41.RadioButton1. This has to come before every
        ' gyou2 call below, since those read the fonttype fields.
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
        Dim dainum(6), cnt, index, cntk As Integer
        Dim stk1, stk2, stk3, stk4 As String
        Dim asik As Integer
        ' Copies indices 0–100 of Form41's four arrays, so mondai(101)–mondai(120) stay Nothing
        ' here.
        For i = 0 To 100 : mondai(i) = Form41.mondai(i) : moniti(i) = Form41.moniti(i) : monstkota(i) = Form41.monstkota(i) : monkotas(i) = Form41.monkotas(i) : Next i
        ' dainum(1)–dainum(6) are the entries for the six problem slots. CInt throws on text that
        ' is not a number. Each value indexes mondai, monkotas and monstkota, so with its layout's
        ' offsets added it must stay within 0–100.
        dainum(1) = CInt(Form41.TextBox3.Text)
        dainum(2) = CInt(Form41.TextBox4.Text)
        dainum(3) = CInt(Form41.TextBox5.Text)
        dainum(4) = CInt(Form41.TextBox6.Text)
        dainum(5) = CInt(Form41.TextBox7.Text)
        dainum(6) = CInt(Form41.TextBox8.Text)

        ' White background for the full bitmap, so both halves are drawn on top of it.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' Title: with RadioButton40 checked, a fixed prefix plus TextBox1 at x 190; otherwise
        ' TextBox2 at x 100.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If
        ' RadioButton3 adds the name line inside a 550 × 60 box at the top right.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If

        ' asik = 1040 is the y offset of the answer half. Each answer-half call adds it to the
        ' matching question-half y.
        asik = 1040

        ' cnt is reused as an x indent: 70 for type-1 answers, 300 for type-3 answers and 0 for
        ' type-4.
        cnt = 70

        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + asik)
        Else
            g.DrawString(Form41.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + asik)

        End If
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + asik)
            g.DrawRectangle(pen1b, 740, 30 + asik, 550, 60)

        End If
        ' Layout codes 2 and 22 are drawn with the type-1 layout.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1

        ' Six problems in two columns: odd i at x 0, y = 125i + 25, and even i at x 650, y = 125i
        ' − 100. So i = 1 and 2 share y 150, i = 3 and 4 share y 400, and i = 5 and 6 share y 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If (i Mod 2) = 0 Then
                    ' StrConv with Wide turns the number into full-width digits, so each label
                    ' counts as wide in gyou2's width measure.
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(dainum(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(dainum(i)), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            gyou2(0, 90 + asik, mondai(0), 20)
            For i = 1 To 6
                If (i Mod 2) = 0 Then
                    ' The answer half uses su = 35. Up to three answer lines follow each problem
                    ' at 50, 100 and 150 px down and 70 px in, each prefixed with "=". A line is
                    ' skipped when its entry is empty or Nothing, which VB compares equal to "".
                    gyou2(650, 125 * i + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(dainum(i)), 35)
                    If monstkota(dainum(i)) <> "" Then
                        gyou2(cnt + 650, 125 * i + asik - 100 + 50, "=" & monstkota(dainum(i)), 35)
                    End If
                    If monstkota(dainum(i) + 10) <> "" Then
                        gyou2(cnt + 650, 125 * i + asik + 50 - 100 + 50, "=" & monstkota(dainum(i) + 10), 35)
                    End If
                    If monstkota(dainum(i) + 20) <> "" Then
                        gyou2(cnt + 650, 125 * i + asik + 100 - 100 + 50, "=" & monstkota(dainum(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(dainum(i)), 35)
                    If monstkota(dainum(i)) <> "" Then
                        gyou2(cnt, 125 * i + 125 + asik - 100 + 50, "=" & monstkota(dainum(i)), 35)
                    End If
                    If monstkota(dainum(i) + 10) <> "" Then
                        gyou2(cnt, 125 * i + 125 + asik + 50 - 100 + 50, "=" & monstkota(dainum(i) + 10), 35)
                    End If
                    If monstkota(dainum(i) + 20) <> "" Then
                        gyou2(cnt, 125 * i + 125 + asik + 100 - 100 + 50, "=" & monstkota(dainum(i) + 20), 35)
                    End If

                End If
            Next
        End If
        ' The type-3 question half is laid out exactly as type 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If (i Mod 2) = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(dainum(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(dainum(i)), 30)
                End If
            Next
        End If
        ' Type-3 answer half. monkotas(n) sits 400 px right of the problem, and monstkota(n + 40)
        ' onward run below it in 30 px steps at rising indents. Three 2 px rules are drawn at +40,
        ' +100 and +160, and the answer is also written as "= …" 70 px in and 50 px down.
        If moniti(1) = 3 Then
            cnt = 300
            For i = 1 To 6
                If (i Mod 2) = 0 Then
                    gyou2(650, 125 * i + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & mondai(dainum(i)), 35)
                    gyou2(cnt + 650 + 100, 125 * i + asik - 100, monkotas(dainum(i)), 35)
                    gyou2(cnt + 650 + 43, 125 * i + asik - 100 + 30, monstkota(dainum(i) + 40), 35)
                    gyou2(cnt + 650 + 100, 125 * i + asik - 100 + 60, monstkota(dainum(i) + 50), 35)
                    gyou2(cnt + 650 + 150, 125 * i + asik - 100 + 90, monstkota(dainum(i) + 60), 35)
                    gyou2(cnt + 650 + 150, 125 * i + asik - 100 + 120, monstkota(dainum(i) + 70), 35)
                    gyou2(cnt + 650 + 210, 125 * i + asik - 100 + 150, monstkota(dainum(i) + 80), 35)
                    gyou2(cnt + 650 + 210, 125 * i + asik - 100 + 180, monstkota(dainum(i) + 80), 35)
                    g.DrawLine(pen2b, cnt + 650 + 100 - 9, 125 * i + asik - 100 + 40, cnt + 650 + 300, 125 * i + asik - 100 + 40)
                    g.DrawLine(pen2b, cnt + 650 + 100 - 7, 125 * i + asik - 100 + 100, cnt + 650 + 300, 125 * i + asik - 100 + 100)
                    g.DrawLine(pen2b, cnt + 650 + 100 + 50, 125 * i + asik - 100 + 160, cnt + 650 + 300, 125 * i + asik - 100 + 160)
                    gyou2(650 + 70, 125 * i + asik - 100 + 50, "=" & monkotas(dainum(i)), 35)
                Else
                    gyou2(0, 125 * i + 125 + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & mondai(dainum(i)), 35)
                    gyou2(cnt + 100, 125 * i + 125 + asik - 100, monkotas(dainum(i)), 35)
                    gyou2(cnt + 43, 125 * i + 125 + asik - 100 + 30, monstkota(dainum(i) + 40), 35)
                    gyou2(cnt + 100, 125 * i + 125 + asik - 100 + 60, monstkota(dainum(i) + 50), 35)
                    gyou2(cnt + 150, 125 * i + 125 + asik - 100 + 90, monstkota(dainum(i) + 60), 35)
                    gyou2(cnt + 150, 125 * i + 125 + asik - 100 + 120, monstkota(dainum(i) + 70), 35)
                    gyou2(cnt + 210, 125 * i + 125 + asik - 100 + 150, monstkota(dainum(i) + 80), 35)
                    gyou2(cnt + 210, 125 * i + 125 + asik - 100 + 180, monstkota(dainum(i) + 80), 35)
                    g.DrawLine(pen2b, cnt + 100 - 9, 125 * i + 125 + asik - 100 + 40, cnt + 300, 125 * i + 125 + asik - 100 + 40)
                    g.DrawLine(pen2b, cnt + 100 - 9, 125 * i + 125 + asik - 100 + 100, cnt + 300, 125 * i + 125 + asik - 100 + 100)
                    g.DrawLine(pen2b, cnt + 100 + 50, 125 * i + 125 + asik - 100 + 160, cnt + 300, 125 * i + 125 + asik - 100 + 160)
                    gyou2(70, 125 * i + 125 + asik - 100 + 50, "=" & monkotas(dainum(i)), 35)

                End If
            Next

        End If

        ' asik is 0 for the type-4 question half, so its y values are the plain question-half
        ' ones.
        asik = 0
        ' moniti(10) = 3 lengthens the type-4 bar from 180 to 210 px.
        If moniti(10) = 3 Then
            cntk = 30
        Else
            cntk = 0
        End If
        ' Type 4: each problem string holds three parts separated by two backslashes. stk2 is
        ' drawn at the left 30 px down, stk1 40 px right at the top, and stk3 below stk1, with a
        ' bar 72 px below the label. A string with fewer than two backslashes makes IndexOf return
        ' −1 and Substring throw.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                stk1 = "" : stk2 = "" : stk3 = ""
                stk4 = mondai(dainum(i))
                index = stk4.IndexOf("\")
                stk1 = stk4.Substring(0, index)
                stk4 = stk4.Substring(index + 1)
                index = stk4.IndexOf("\")
                stk2 = stk4.Substring(0, index)
                stk3 = stk4.Substring(index + 1)
                If (i Mod 2) = 0 Then
                    gyou2(650, 125 * i + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)

                    gyou2(750, 125 * i + asik - 100 + 30, stk2, 15)
                    gyou2(750 + 40, 125 * i + asik - 100, stk1, 15)
                    gyou2(750 + 40, 125 * i + asik - 100 + 30, stk3, 15)
                    g.DrawLine(pen1b, 750, 125 * i + asik - 100 + 72, 750 + 180 + cntk, 125 * i + asik - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + asik + 30, stk2, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + asik, stk1, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + asik + 30, stk3, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 100 + 180 + cntk, 125 * i + 125 - 100 + 72)
                End If
            Next
        End If

        ' cnt = 0 keeps the type-4 answer half at the question-half x positions.
        cnt = 0

        asik = 1040

        ' The answer half repeats the type-4 drawing 1040 px lower and adds monkotas(n) 60 px
        ' below the label, under stk3.
        If moniti(1) = 4 Then
            For i = 1 To 6
                stk1 = "" : stk2 = "" : stk3 = ""
                stk4 = mondai(dainum(i))
                index = stk4.IndexOf("\")
                stk1 = stk4.Substring(0, index)
                stk4 = stk4.Substring(index + 1)
                index = stk4.IndexOf("\")
                stk2 = stk4.Substring(0, index)
                stk3 = stk4.Substring(index + 1)
                If (i Mod 2) = 0 Then
                    gyou2(650 + cnt, 125 * i + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)

                    gyou2(650 + cnt + 100, 125 * i + asik - 100 + 30, stk2, 15)
                    gyou2(650 + cnt + 100 + 40, 125 * i + asik - 100, stk1, 15)
                    gyou2(650 + cnt + 100 + 40, 125 * i + asik - 100 + 30, stk3, 15)
                    g.DrawLine(pen1b, 650 + cnt + 100, 125 * i + asik - 100 + 72, 650 + cnt + 100 + 180 + cntk, 125 * i + asik - 100 + 72)

                    gyou2(650 + cnt + 100 + 40, 125 * i + asik - 100 + 60, monkotas(dainum(i)), 15)
                Else
                    gyou2(0 + cnt, 125 * i + 125 + asik - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + cnt, 125 * i + 125 - 100 + asik + 30, stk2, 15)
                    gyou2(100 + cnt + 40, 125 * i + 125 - 100 + asik, stk1, 15)
                    gyou2(100 + cnt + 40, 125 * i + 125 - 100 + asik + 30, stk3, 15)
                    g.DrawLine(pen1b, 100 + cnt, 125 * i + asik + 125 - 100 + 72, 100 + cnt + 180 + cntk, 125 * i + asik + 125 - 100 + 72)

                    gyou2(100 + cnt + 40, 125 * i + asik + 125 - 100 + 60, monkotas(dainum(i)), 15)
                End If
            Next
        End If

        ' img itself becomes the displayed image, so printing and the clipboard copy use exactly
        ' what was drawn on it.
        PictureBox1.Image = img

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Nothing is copied unless the user answers Yes.
        Dim select1 As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If select1 = DialogResult.Yes Then
            With PictureBox1
                ' Passing True to SetDataObject keeps the image on the clipboard after the program
                ' exits.
                If .Image IsNot Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
