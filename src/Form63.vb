''' <summary>
''' Builds a printable worksheet image from the problem data held by Form61. On load it copies that
''' form's problem arrays and options, picks a bold or regular font set, and paints a problem sheet
''' at the top of one 1310×1940 bitmap and the matching answer sheet starting 1040 px lower. Each
''' problem and answer string is a small markup language that gyou2 lays out glyph by glyph, drawing
''' exponents, roots, fractions, stretched brackets, ± and italic letters, and wrapping lines;
''' gyou23 and kakko draw the same way onto the smaller img3 bitmap. The finished bitmap is shown in
''' PictureBox1, where Button1 prints it scaled to the page margins and a click copies it to the
''' clipboard. The fonttype fields must be assigned before any drawing routine runs, and the load
''' handler does that first.
''' </summary>
Public Class Form63
    Dim memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Surface for everything the load handler draws: the problem sheet uses y 0–1039 and the
    ''' answer sheet starts at y 1040. PictureBox1 displays this bitmap, so printing and the
    ''' clipboard copy both take the whole of it.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    ''' <summary>
    ''' Graphics for img; gyou2 and gkakko draw through it, so their coordinates are img pixels.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' 300×600 target that gyou23 and kakko draw on through g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt and fntb are the regular and bold 20-point faces the load handler assigns to fonttype1,
    ''' the body font for most glyphs; fnt is also used directly for the √ sign in roots.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' fntTaitol1 and fntTaitol2 become fonttype4, used only for the sheet titles.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Italic face used for the text inside $…$ spans.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb are the italic Times New Roman faces that become fonttype3, used for
    ''' lowercase letters so variables appear italic.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt and fnttb, 12 point, become fonttype2; drawing these small digits at the same top as
    ''' 20-point text makes them read as exponents.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws fraction bars, root overlines, arcs and the name box; pen2b draws the ruled
    ''' lines of layout 3 answers.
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
    ''' Copied from Form61 on load. Element 1 picks the layout (1, 2 and 22 share one layout, 3 the
    ''' stepped working layout, 4 the three-part layout), and element 10 equal to 3 lengthens the
    ''' layout-4 rules by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' One answer per problem index 1–6, shown after "=" in layouts 3 and 4 and at the top of the
    ''' working block in layout 3.
    ''' </summary>
    Public monkotas(100) As String '問題解答
    ''' <summary>
    ''' Index 0 holds the heading line and 1–6 the problems; only slots 0–100 are filled from
    ''' Form61.
    ''' </summary>
    Public mondai(120) As String  '問題
    ''' <summary>
    ''' Extra answer lines addressed by problem index plus an offset: +0, +10 and +20 in layout 1,
    ''' and +40 to +80 in layout 3.
    ''' </summary>
    Public monstkota(100) As String   '問題解答
    Public monnum As Integer


    'フォントタイプ
    Dim fonttype1 As System.Drawing.Font
    ''' <summary>
    ''' Assigned in the load handler: fonttype1 body text, fonttype2 small digits, fonttype3 italic
    ''' letters, fonttype4 titles. They are Nothing until then, so gyou2 and gyou23 must not run
    ''' earlier.
    ''' </summary>
    Dim fonttype2 As System.Drawing.Font
    Dim fonttype3 As System.Drawing.Font
    Dim fonttype4 As System.Drawing.Font

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. gyou2 and gyou23 compare this with the
    ''' character count to tell a one-byte character from a two-byte one; for example "A" gives 1
    ''' and "漢" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab". A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. For example,
    ''' sLeft("abcde", 2) is "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Both dialogs share one PrintDocument, so the printer chosen in the print dialog and the
    ''' margins chosen in page setup apply to the same job. Printing happens only when both dialogs
    ''' are confirmed with OK, in that order.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷
        'Printイベント発生時にpd_PrintPage()が呼び出されるよう設定
        Dim pd As New Printing.PrintDocument()
        ' pd.Print raises PrintPage for each page; the handler below ends the job after the first
        ' one.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        '印刷の設定を行う。
        Dim dlgPrint As New PrintDialog()
        dlgPrint.Document = pd
        Dim dlgPageSetup As New PageSetupDialog()
        dlgPageSetup.Document = pd
        ' The margins are held in hundredths of an inch; EnableMetric makes the dialog show them
        ' in millimetres and convert back.
        dlgPageSetup.EnableMetric = True
        ' 150 hundredths gives 1.5 inches on every side, as the starting value the page setup
        ' dialog offers.
        dlgPageSetup.PageSettings.Margins.Top = 150
        dlgPageSetup.PageSettings.Margins.Bottom = 150
        dlgPageSetup.PageSettings.Margins.Right = 150
        dlgPageSetup.PageSettings.Margins.Left = 150
        If dlgPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If dlgPageSetup.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'PrintPageイベントハンドラを呼び出す
                pd.Print()
            End If
        End If
        ' Reached on every path, whether or not printing ran, so the dialogs and the document are
        ' always released.
        dlgPageSetup.Dispose()
        dlgPrint.Dispose()
        pd.Dispose()
    End Sub
    Private Sub pd_PrintPage(
    ByVal sender As Object,
    ByVal e As Printing.PrintPageEventArgs)
        ' MarginBounds is the page area inside the chosen margins. DrawImage with a rectangle
        ' scales the whole 1310×1940 image to fill it, so both sheets land on one page and the
        ' aspect follows the rectangle rather than the image.
        Dim mb As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(
        PictureBox1.Image, mb)
        ' The problem and answer sheets share one bitmap, so a single page is always the whole
        ' job.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a tall opening brace onto img3. The brace is rendered at normal size into a 30×60
    ''' scratch bitmap, then stretched to 30 px wide and bai px tall, with its corner 10 px left of
    ''' and 13 px above (xx, yy). For example, bai = 120 doubles the 60-px scratch height.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' A new bitmap starts transparent; filling it white makes the stretched brace cover
        ' whatever lies beneath it.
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60) '前の画像の消去
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto img, the worksheet bitmap, through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60) '前の画像の消去
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)

        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one markup string on img starting at (xx, yy). After each glyph it advances r2, the
    ''' pixel offset along the line, and r3, the line length in half-width units, and wraps when
    ''' either passes the limit set by su. Plain characters use fonttype1 and lowercase letters the
    ''' italic fonttype3. Marker characters select exponents, roots, fractions, brackets, ± and
    ''' delimited spans; a delimited span is consumed in a single iteration.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' r2 and r3 are the pen offset and unit count; the remaining integers are scratch values
        ' for fraction and root placement.
        Dim r2, r3, Space, hh, kaikaku, xt, haba, hx, A, B, oo, hn, hindex As Integer
        Dim ot, pt, tama, tama1 As String
        ' Set by Þ, cleared by Ý, and also set by a root inside a denominator. While it is set,
        ' later denominator characters are drawn 4 px lower, and it carries over to later
        ' fractions in the same call.
        Dim sw As Boolean = False
        ' Line pitch in pixels when the text wraps.
        Space = 40
        ' Moves the line top 12 px down, so numerators and raised exponents drawn at yy - 12 land
        ' on the caller's y.
        yy = 12 + yy
        r2 = 0
        r3 = 0
        ' The loop count is fixed from the starting length. Each pass removes the leading
        ' character at re, and the delimited markers remove their whole span but append at least
        ' as many spaces. As a result, st never runs out before the loop ends, and the padding is
        ' laid out as blank advance.
        For I As Integer = 1 To st.Length
            ' Þ and Ý draw nothing; they only toggle sw and use up their pass.
            If Strings.Left(st, 1) = "Þ" Then
                sw = True
                GoTo re
            End If
            If Strings.Left(st, 1) = "Ý" Then
                sw = False
                GoTo re
            End If
            ' Lowercase letters a–z are drawn in the italic fonttype3, 4 px higher than body text.
            ' m and w advance 22 px and other letters 15, with one unit each.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, I) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + r2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    r2 = r2 + 22
                Else
                    r2 = r2 + 15
                End If
                r3 = r3 + 1
                GoTo re
            End If
            ' $text$ draws the enclosed text as one string in the italic 20-point face, advancing
            ' 32 px and one unit per character. For example, "$ab$" removes 4 characters, appends
            ' 7 spaces and moves r2 by 64.
            If Strings.Left(st, 1) = "$" Then '1 英語傾き空き
                st = st.Remove(0, 1) + "   "
                ' A missing closing marker makes IndexOf return -1, and Strings.Left then throws
                ' for the negative length, so every $ must be paired; the same holds for &, @, ¢
                ' and the # of fractions.
                xt = st.IndexOf("$")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                ' Leaves the closing $ at the front so the shared removal at re consumes it.
                st = st.Remove(0, xt) + tama1
                g.DrawString(ot, fnti, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + (ot.Length * 32)
                r3 = r3 + ot.Length
                GoTo re
            End If

            ' Ò and Ó draw a small 2 or 3 raised 12 px above the line top. ~ and ¡ draw a small 3
            ' or 4 at the line top. Each takes 12 px and one unit.
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If

            ' Í, Ì, Ú and Ù draw (, ), { and }. The glyph goes into the 50×100 scratch bitmap,
            ' which is then stretched to 50×200, doubling its height so it can reach past
            ' two-level content such as a fraction.
            If Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35) '前の画像の消去
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + r2 + 5, yy - 12, 50, 200)
                r2 = r2 + 11
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35) '前の画像の消去
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + r2 + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives a 12-px advance for a closing bracket, one more than the 11 px
                ' of an opening one.
                r2 = r2 + 14 - 5 + 3
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35) '前の画像の消去
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + r2 + 5, yy - 12, 50, 200)
                r2 = r2 + 11
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35) '前の画像の消去
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + r2 + 3, yy - 12, 50, 200)
                r2 = r2 + 14 - 5 + 3
                r3 = r3 + 1
                GoTo re
            End If
            ' &text& draws a root: a √ in the fixed 20-point face, then each enclosed character
            ' with its own width, then an overline. Letters take 18 px, ^ is a small 2 taking 10,
            ' characters from ' to 9 take 15, and anything else takes 23.
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("&")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g.DrawString("√", fnt, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 19
                r3 = r3 + 1
                tama = ot
                ' tama loses one character per pass; re2 is the common point where that removal
                ' happens, so each branch jumps there after drawing.
                For j As Integer = 1 To ot.Length
                    If Strings.Left(tama, 1) >= "a" And Strings.Left(tama, I) < "{" Then
                        g.DrawString(Strings.Left(tama, 1), fonttype3, Brushes.Black, xx + r2, yy - 6 + 3)
                        If Strings.Left(tama, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            r2 = r2 + 18
                        Else
                            r2 = r2 + 18
                        End If
                        r3 = r3 + 1
                        GoTo re2
                    End If
                    If Strings.Left(tama, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + r2, yy)
                        r2 = r2 + 10
                        r3 = r3 + 1
                        GoTo re2
                    End If

                    ' The range ' through 9 in code order covers digits and ASCII signs such as (
                    ' ) + - . /, which are narrower than the other characters.
                    If Strings.Left(tama, 1) >= "'" And Strings.Left(tama, 1) < ":" Then
                        g.DrawString(Strings.Left(tama, 1), fonttype1, Brushes.Black, xx + r2, yy - 6 + 7)
                        r2 = r2 + 15
                        r3 = r3 + 1
                    Else
                        g.DrawString(Strings.Left(tama, 1), fonttype1, Brushes.Black, xx + r2, yy - 6 + 7)
                        r2 = r2 + 23
                        r3 = r3 + 1
                    End If
re2:
                    tama = tama.Remove(0, 1)
                Next j
                ' The overline starts ot.Length × 16 - 10 px left of the pen and ends 5 px past
                ' it. For "&3&" at r2 = 0, the √ takes 19 px and the 3 takes 15, so the line runs
                ' from xx + 28 to xx + 39.
                g.DrawLine(pen1b, xx + r2 - (ot.Length * 16) + 10, yy + 1, xx + r2 + 5, yy + 1)
                GoTo re
            End If
            ' @text@ draws the enclosed text in the body font as one string, counting 16 px and
            ' one unit per character; wrapping is only tested after the whole span.
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("@")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g.DrawString(ot, fonttype1, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + (ot.Length * 16)
                r3 = r3 + ot.Length
                GoTo re
            End If
            ' ¢text¢ draws the text with an arc over it. DrawArc sweeps 170° from 185°, which is
            ' the upper half of a 10-px-tall ellipse, 24 px wide for two characters and 36 px
            ' otherwise.
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("¢")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g.DrawString(ot, fonttype1, Brushes.Black, xx + r2 + 3, yy)
                If ot.Length = 2 Then
                    g.DrawArc(pen1b, xx + r2 + 8, yy - 2, 24, 10, 185, 170) ' 楕円
                Else
                    g.DrawArc(pen1b, xx + r2 + 8, yy - 2, 36, 10, 185, 170) ' 楕円
                End If
                r2 = r2 + (ot.Length * 16)
                r3 = r3 + ot.Length
                GoTo re
            End If
            ' ± is built from a + and a - drawn 10 px apart vertically, taking 17 px in total.
            If Strings.Left(st, 1) = "Æ" Then ' ±
                g.DrawString("+", fonttype1, Brushes.Black, xx + r2 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + r2 + 3, yy + 8)
                r2 = r2 + 17
                r3 = r3 + 1
                GoTo re
            End If
            ' ^ draws a small 2 at the line top, which reads as a square.
            If Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If

            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
                GoTo re
            End If
            ' #num/den# draws a fraction: the numerator 12 px above the line top, the denominator
            ' 11 px below it, and the bar 13 px below it. The padding differs from the other
            ' markers, but it again leaves the closing # at the front for re.
            If Strings.Left(st, 1) = "#" Then '分数書き
                st = st.Remove(0, 1) + "  "
                ' Needs a / before the closing #; without one, IndexOf gives -1 and Strings.Left
                ' throws.
                xt = st.IndexOf("/")  '文字列の検索
                ot = Strings.Left(st, xt)
                st = st.Remove(0, xt + 1) + "                   　  "
                xt = st.IndexOf("#")  '文字列の検索
                pt = Strings.Left(st, xt)
                st = st.Remove(0, xt) + "                    　 "
                r2 = r2 + 2
                ' A numerator of 0 prints just 0, and a denominator of 1 prints just the
                ' numerator, so "#5/1#" shows 5 with a 15-px advance and no bar.
                If ot = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + r2, yy)
                    r2 = r2 + 15
                    r3 = r3 + 1
                    GoTo re
                End If
                If pt = "1" Then
                    g.DrawString(ot, fonttype1, Brushes.Black, xx + r2, yy)
                    r2 = r2 + (ot.Length * 15)
                    r3 = r3 + ot.ToString.Length
                    GoTo re
                End If
                ' When the numerator is shorter, it is shifted right by oo = 7 px per character of
                ' difference to centre it, and the bar width follows the denominator. For example,
                ' with "#1/12#", oo = 7 and haba = 31, so the bar spans xx + r2 + 5 to xx + r2 +
                ' 44 and r2 grows by 43.
                If ot.ToString.Length < pt.ToString.Length Then
                    oo = (pt.ToString.Length - ot.ToString.Length) * 7
                    xt = xx + r2 + 5
                    kaikaku = 0
                    hh = 0
                    B = 0
                    hindex = 0
                    A = 0
                    For i2 As Integer = 0 To ot.Length - 1
                        ' A √ in the numerator records in hx where the radicand starts, and in hn
                        ' how many characters from the √ to the end the overline has to span.
                        If ot.Substring(i2, 1) = "√" Then '√
                            g.DrawString("√", fonttype1, Brushes.Black, xt + oo, yy - 12)
                            hh = xt + 15 + 5
                            xt = xt + 15 + 2
                            kaikaku = 6
                            hindex = 2
                            hx = xt
                            hn = ot.Length - ot.IndexOf("√")
                        Else
                            If ot.Substring(i2, 1) = "Æ" Then '±
                                g.DrawString("+", fonttype1, Brushes.Black, xt + oo, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xt + oo, yy - 4)
                                xt = xt + 14
                            Else
                                If ot.Substring(i2, 1) = "^" Then '2
                                    g.DrawString("2", fonttype2, Brushes.Black, xt + oo + 4, yy - 12)
                                    xt = xt + 10
                                Else
                                    If ot.Substring(i2, 1) >= "a" And ot.Substring(i2, 1) <= "z" Then
                                        g.DrawString(ot.Substring(i2, 1), fonttype3, Brushes.Black, xt + oo, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(ot.Substring(i2, 1), fonttype1, Brushes.Black, xt + oo, yy - 12)
                                    End If
                                    xt = xt + 14
                                End If
                            End If
                            If kaikaku = 6 Then
                                If ot.Substring(i2, 1) = "+" Or ot.Substring(i2, 1) = "-" Then
                                    A = xt + 5 - 14
                                End If
                            End If
                        End If
                    Next
                    If ot.IndexOf("√") >= 0 Then
                        ' The overline runs from the radicand start across 15 px per counted
                        ' character, less 7.
                        g.DrawLine(pen1b, hx + oo, yy - 11, hx + oo + (15 * hn) - 7, yy - 11)
                    End If
                    ' Denominator glyphs sit at a fixed 15-px pitch from the bar's start. ß and á
                    ' draw a √ with a 10-px or 25-px overline and set sw, so the characters after
                    ' them drop 4 px beneath it.
                    For i2 As Integer = 0 To pt.Length - 1
                        If pt.Substring(i2, 1) >= "a" And pt.Substring(i2, 1) <= "z" Then
                            g.DrawString(pt.Substring(i2, 1), fonttype3, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 12 - 5 + 2)
                        Else
                            If pt.Substring(i2, 1) = "^" Then '2
                                g.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 12 + 2)
                            Else
                                If pt.Substring(i2, 1) = "ß" Then '√
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 8)
                                    sw = True
                                    g.DrawLine(pen1b, xx + r2 + 15 + (15 * (i2 + 1)), 25 + yy - 9, xx + r2 + 15 + (15 * (i2 + 1)) + 10, 25 + yy - 9)
                                Else
                                    If pt.Substring(i2, 1) = "á" Then '√
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 8)
                                        sw = True
                                        g.DrawLine(pen1b, xx + r2 + 15 + (15 * (i2 + 1)), 25 + yy - 9, xx + r2 + 15 + (15 * (i2 + 1)) + 25, 25 + yy - 9)
                                    Else
                                        If sw = False Then
                                            g.DrawString(pt.Substring(i2, 1), fonttype1, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 12)
                                        Else
                                            g.DrawString(pt.Substring(i2, 1), fonttype1, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 8)

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next i2
                    haba = pt.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + r2 + 5, 25 + yy - 12, xx + r2 + haba + 13, 25 + yy - 12)
                    r2 = r2 + haba + 7 + 5
                    r3 = r3 + pt.ToString.Length + 1
                Else
                    ' When the numerator is at least as long, the denominator is shifted by oo
                    ' instead, plus hindex = 2 px when the numerator holds a root, and the bar
                    ' grows by kaikaku = 6 px for that root.
                    oo = (ot.ToString.Length - pt.ToString.Length) * 7
                    xt = xx + r2 + 5
                    kaikaku = 0
                    hh = 0
                    B = 0
                    hindex = 0
                    A = 0
                    For i2 As Integer = 0 To ot.Length - 1
                        If ot.Substring(i2, 1) = "√" Then '√
                            g.DrawString("√", fonttype1, Brushes.Black, xt, yy - 12)
                            hh = xt + 15 + 5
                            xt = xt + 15 + 2
                            kaikaku = 6
                            hindex = 2
                        Else
                            If ot.Substring(i2, 1) = "Æ" Then '±
                                g.DrawString("+", fonttype1, Brushes.Black, xt, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xt, yy - 4)
                                xt = xt + 14
                            Else
                                If ot.Substring(i2, 1) = "^" Then '2
                                    g.DrawString("2", fonttype2, Brushes.Black, xt + 4, yy - 12)
                                    xt = xt + 10
                                Else
                                    If ot.Substring(i2, 1) >= "a" And ot.Substring(i2, 1) <= "z" Then
                                        g.DrawString(ot.Substring(i2, 1), fonttype3, Brushes.Black, xt, yy - 12 - 5)
                                    Else
                                        g.DrawString(ot.Substring(i2, 1), fonttype1, Brushes.Black, xt, yy - 12)
                                    End If
                                    xt = xt + 14
                                End If
                            End If
                            ' A ends up at the last + or - after a root, 5 px into that sign's
                            ' cell.
                            If kaikaku = 6 Then
                                If ot.Substring(i2, 1) = "+" Or ot.Substring(i2, 1) = "-" Then
                                    A = xt + 5 - 14
                                End If
                            End If
                        End If
                    Next
                    ' The root overline stops at A when a sign follows the radicand, and otherwise
                    ' at B, 5 px past the numerator end. For "#√3+1/2#" the line covers only the
                    ' 3, running from X + 20 to X + 36, where X is xx + r2 + 5.
                    If kaikaku = 6 Then
                        B = xt + 5
                        If B > A And A > 0 Then
                            g.DrawLine(pen1b, hh, yy - 11, A, yy - 11)
                        Else
                            g.DrawLine(pen1b, hh, yy - 11, B, yy - 11)
                        End If
                    End If
                    For i2 As Integer = 0 To pt.Length - 1
                        If pt.Substring(i2, 1) >= "a" And pt.Substring(i2, 1) <= "z" Then
                            g.DrawString(pt.Substring(i2, 1), fonttype3, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 12 - 5 + 2)
                        Else
                            If pt.Substring(i2, 1) = "^" Then '2
                                g.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 12 + 2)
                            Else
                                If pt.Substring(i2, 1) = "ß" Then '√
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 8)
                                    sw = True
                                    g.DrawLine(pen1b, xx + r2 + 15 + oo + hindex + (15 * (i2 + 1)), 25 + yy - 9, xx + r2 + 15 + oo + hindex + (15 * (i2 + 1)) + 10, 25 + yy - 9)
                                Else
                                    If pt.Substring(i2, 1) = "á" Then '√
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 8)
                                        sw = True
                                        g.DrawLine(pen1b, xx + r2 + 15 + oo + hindex + (15 * (i2 + 1)), 25 + yy - 9, xx + r2 + 15 + oo + hindex + (15 * (i2 + 1)) + 25, 25 + yy - 9)
                                    Else
                                        If sw = False Then
                                            g.DrawString(pt.Substring(i2, 1), fonttype1, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 12)
                                        Else
                                            g.DrawString(pt.Substring(i2, 1), fonttype1, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 8)

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next i2
                    ' For example, with "#3/4#", haba = 19, so the bar spans xx + r2 + 5 to xx +
                    ' r2 + 26 and r2 grows by 26. r3 grows by the numerator length plus one.
                    haba = ot.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + r2 + 5, 25 + yy - 12, xx + r2 + haba + 7 + kaikaku, 25 + yy - 12)
                    r2 = r2 + haba + 7 + 5 + kaikaku - 5
                    r3 = r3 + ot.ToString.Length + 1

                End If
                GoTo re
            Else
                ' Any other character is drawn in the body font; its advance is chosen just below.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + r2, yy)
            End If
            ' Equal character and Shift_JIS byte counts mean a one-byte character, which takes 14
            ' px and one unit. Two-byte characters take 28 px and two units, except °, which takes
            ' only 12 px.
            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                r2 = r2 + 14
                r3 = r3 + 1
            Else
                If Strings.Left(st, 1) = "°" Then
                    r2 = r2 + 12
                Else
                    r2 = r2 + 28
                End If
                r3 = r3 + 2
            End If
re:
            ' Wraps when r3 reaches su × 2 half-width units or r2 passes 27 px per unit of su;
            ' with su = 30, that is 60 units or 810 px. The check runs only here, after a whole
            ' glyph or span, so a long span can run past the limit.
            If r3 >= su * 2 Or r2 > 27 * su Then
                ' Mid(st, 2, 1) is the next character because the current one is still at the
                ' front. A following 。 ， , or ｡ is drawn at the end of this line instead of
                ' starting the next. The current character is dropped here, with a space appended,
                ' so that the removal below takes the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + r2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hh = r2
                r3 = 0
                ' The next line starts 40 px lower at the original x.
                yy = yy + Space
                r2 = 0
            End If
            ' Every path, including the markers' jumps to re, ends here by dropping one leading
            ' character.
            st = st.Remove(0, 1)
        Next I
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same markup and wrap rules as gyou2, but draws onto g3 (img3,
    ''' 300×600). It has no Þ/Ý switch, and denominators here draw only letters and plain
    ''' characters.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Scratch bitmap for stretched brackets; here it is whitened in full before each glyph.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim r2, r3, Space, hh, kaikaku, xt, haba, A, B, oo, hindex As Integer
        Dim ot, pt, tama, tama1 As String
        Space = 40
        yy = 12 + yy
        r2 = 0
        r3 = 0
        ' Written as one If/ElseIf chain, so every branch falls through to the wrap check at re;
        ' only the 0-numerator and denominator-1 fraction shortcuts jump there.
        For I As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + r2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    r2 = r2 + 22
                Else
                    r2 = r2 + 15
                End If
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "$" Then '1 英語傾き空き
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("$")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g3.DrawString(ot, fnti, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + (ot.Length * 32)
                r3 = r3 + ot.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100) '前の画像の消去
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + r2 + 5, yy - 12, 50, 200)
                r2 = r2 + 11
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100) '前の画像の消去
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + r2 + 3, yy - 12, 50, 200)
                r2 = r2 + 14 - 5 + 3
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100) '前の画像の消去
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + r2 + 5, yy - 12, 50, 200)
                r2 = r2 + 11
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100) '前の画像の消去
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + r2 + 3, yy - 12, 50, 200)
                r2 = r2 + 14 - 5 + 3
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("&")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g3.DrawString("√", fnt, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 19
                r3 = r3 + 1
                tama = ot
                For j As Integer = 1 To ot.Length
                    ' Inside a root, letters use the fixed italic fntcc and other characters the
                    ' fixed fnt, so the bold option chosen on load does not reach root contents
                    ' here.
                    If Strings.Left(tama, 1) >= "a" And Strings.Left(tama, I) < "{" Then
                        g3.DrawString(Strings.Left(tama, 1), fntcc, Brushes.Black, xx + r2, yy - 6 + 3)
                        If Strings.Left(tama, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            r2 = r2 + 18
                        Else
                            r2 = r2 + 18
                        End If
                        r3 = r3 + 1

                    Else

                        If Strings.Left(tama, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + r2, yy)
                            r2 = r2 + 10
                            r3 = r3 + 1
                        Else
                            If Strings.Left(tama, 1) >= "'" And Strings.Left(tama, 1) < ":" Then
                                g3.DrawString(Strings.Left(tama, 1), fnt, Brushes.Black, xx + r2, yy - 6 + 7)
                                r2 = r2 + 15
                                r3 = r3 + 1
                            Else
                                g3.DrawString(Strings.Left(tama, 1), fnt, Brushes.Black, xx + r2, yy - 6 + 7)
                                r2 = r2 + 23
                                r3 = r3 + 1
                            End If
                        End If
                    End If
                    tama = tama.Remove(0, 1)
                Next j
                ' Same overline formula as in gyou2: it starts ot.Length × 16 - 10 px left of the
                ' pen and ends 5 px past it.
                g3.DrawLine(pen1b, xx + r2 - (ot.Length * 16) + 10, yy + 1, xx + r2 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("@")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g3.DrawString(ot, fonttype1, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + (ot.Length * 16)
                r3 = r3 + ot.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                xt = st.IndexOf("¢")  '文字列の検索
                ot = Strings.Left(st, xt)
                tama1 = ""
                For II As Integer = 1 To ot.Length + 2
                    tama1 = tama1 + " "
                Next
                st = st.Remove(0, xt) + tama1
                g3.DrawString(ot, fonttype1, Brushes.Black, xx + r2 + 3, yy)
                If ot.Length = 2 Then
                    g3.DrawArc(pen1b, xx + r2 + 8, yy - 2, 24, 10, 185, 170) ' 楕円
                Else
                    g3.DrawArc(pen1b, xx + r2 + 8, yy - 2, 36, 10, 185, 170) ' 楕円
                End If
                r2 = r2 + (ot.Length * 16)
                r3 = r3 + ot.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then ' ±
                g3.DrawString("+", fonttype1, Brushes.Black, xx + r2 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + r2 + 3, yy + 8)
                r2 = r2 + 17
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 3, yy)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + r2 + 3, yy - 12)
                r2 = r2 + 12
                r3 = r3 + 1
            ElseIf Strings.Left(st, 1) = "#" Then '分数書き
                st = st.Remove(0, 1) + "  "
                xt = st.IndexOf("/")  '文字列の検索
                ot = Strings.Left(st, xt)
                st = st.Remove(0, xt + 1) + "                   　  "
                xt = st.IndexOf("#")  '文字列の検索
                pt = Strings.Left(st, xt)
                st = st.Remove(0, xt) + "                    　 "
                r2 = r2 + 2
                If ot = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + r2, yy)
                    r2 = r2 + 15
                    r3 = r3 + 1
                    GoTo re
                End If
                If pt = "1" Then
                    g3.DrawString(ot, fonttype1, Brushes.Black, xx + r2, yy)
                    r2 = r2 + (ot.Length * 15)
                    r3 = r3 + ot.ToString.Length
                    GoTo re
                End If
                If ot.ToString.Length < pt.ToString.Length Then
                    oo = (pt.ToString.Length - ot.ToString.Length) * 7
                    xt = xx + r2 + 5
                    kaikaku = 0
                    hh = 0
                    B = 0
                    hindex = 0
                    A = 0
                    For i2 As Integer = 0 To ot.Length - 1
                        If ot.Substring(i2, 1) = "√" Then '√
                            g3.DrawString("√", fonttype1, Brushes.Black, xt + oo, yy - 12)
                            hh = xt + 15 + 5
                            xt = xt + 15 + 2
                            ' The root overline is drawn as soon as the √ is met, from the
                            ' radicand start across 15 px per character counted from the √ to the
                            ' end, less 7.
                            g3.DrawLine(pen1b, xt + oo, yy - 11, xt + oo + 15 * (ot.Length - i2) - 7, yy - 11)
                            kaikaku = 6
                            hindex = 2
                        Else
                            If ot.Substring(i2, 1) = "Æ" Then '±
                                g3.DrawString("+", fonttype1, Brushes.Black, xt + oo, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xt + oo, yy - 4)
                                xt = xt + 14
                            Else
                                If ot.Substring(i2, 1) = "^" Then '2
                                    g3.DrawString("2", fonttype2, Brushes.Black, xt + oo + 4, yy - 12)
                                    xt = xt + 10
                                Else
                                    If ot.Substring(i2, 1) >= "a" And ot.Substring(i2, 1) <= "z" Then
                                        g3.DrawString(ot.Substring(i2, 1), fonttype3, Brushes.Black, xt + oo, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(ot.Substring(i2, 1), fonttype1, Brushes.Black, xt + oo, yy - 12)
                                    End If
                                    xt = xt + 14
                                End If
                            End If
                            If kaikaku = 6 Then
                                If ot.Substring(i2, 1) = "+" Or ot.Substring(i2, 1) = "-" Then
                                    A = xt + 5 - 14
                                End If
                            End If
                        End If
                    Next

                    ' Denominator characters are drawn at a 15-px pitch as either italic letters
                    ' or body-font glyphs; ^, ß and á get no special drawing here.
                    For i2 As Integer = 0 To pt.Length - 1
                        If pt.Substring(i2, 1) >= "a" And pt.Substring(i2, 1) <= "z" Then
                            g3.DrawString(pt.Substring(i2, 1), fonttype3, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(pt.Substring(i2, 1), fonttype1, Brushes.Black, xx + r2 + 5 + (15 * i2), 23 + yy - 12)
                        End If
                    Next i2
                    haba = pt.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + r2 + 5, 25 + yy - 12, xx + r2 + haba + 13, 25 + yy - 12)
                    r2 = r2 + haba + 7 + 5
                    r3 = r3 + pt.ToString.Length + 1
                Else
                    oo = (ot.ToString.Length - pt.ToString.Length) * 7
                    xt = xx + r2 + 5
                    kaikaku = 0
                    hh = 0
                    B = 0
                    hindex = 0
                    A = 0
                    For i2 As Integer = 0 To ot.Length - 1
                        If ot.Substring(i2, 1) = "√" Then '√
                            g3.DrawString("√", fonttype1, Brushes.Black, xt, yy - 12)
                            hh = xt + 15 + 5
                            xt = xt + 15 + 2
                            kaikaku = 6
                            hindex = 2
                        Else
                            If ot.Substring(i2, 1) = "Æ" Then '±
                                g3.DrawString("+", fonttype1, Brushes.Black, xt, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xt, yy - 4)
                                xt = xt + 14
                            Else
                                If ot.Substring(i2, 1) = "^" Then '2
                                    g3.DrawString("2", fonttype2, Brushes.Black, xt + 4, yy - 12)
                                    xt = xt + 10
                                Else
                                    If ot.Substring(i2, 1) >= "a" And ot.Substring(i2, 1) <= "z" Then
                                        g3.DrawString(ot.Substring(i2, 1), fonttype3, Brushes.Black, xt, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(ot.Substring(i2, 1), fonttype1, Brushes.Black, xt, yy - 12)
                                    End If
                                    xt = xt + 14
                                End If
                            End If
                            If kaikaku = 6 Then
                                If ot.Substring(i2, 1) = "+" Or ot.Substring(i2, 1) = "-" Then
                                    A = xt + 5 - 14
                                End If
                            End If
                        End If
                    Next
                    If kaikaku = 6 Then
                        B = xt + 5
                        If B > A And A > 0 Then
                            g3.DrawLine(pen1b, hh, yy - 11, A, yy - 11)
                        Else
                            g3.DrawLine(pen1b, hh, yy - 11, B, yy - 11)
                        End If
                    End If
                    For i2 As Integer = 0 To pt.Length - 1
                        If pt.Substring(i2, 1) >= "a" And pt.Substring(i2, 1) <= "z" Then
                            g3.DrawString(pt.Substring(i2, 1), fonttype3, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(pt.Substring(i2, 1), fonttype1, Brushes.Black, xx + r2 + 5 + oo + hindex + (15 * i2), 23 + yy - 12)
                        End If
                    Next i2
                    haba = ot.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + r2 + 5, 25 + yy - 12, xx + r2 + haba + 7 + kaikaku, 25 + yy - 12)
                    r2 = r2 + haba + 7 + 5 + kaikaku - 5
                    r3 = r3 + ot.ToString.Length + 1

                End If
            Else
                ' Body-font fallback, using the same one-byte and two-byte advance rule as gyou2.
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + r2, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    r2 = r2 + 14
                    r3 = r3 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        r2 = r2 + 12
                    Else
                        r2 = r2 + 28
                    End If
                    r3 = r3 + 2
                End If
            End If

re:
            ' Same wrap and punctuation rule as gyou2, drawn on g3.
            If r3 >= su * 2 Or r2 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + r2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hh = r2
                r3 = 0
                yy = yy + Space
                r2 = 0
            End If
            st = st.Remove(0, 1)
        Next I
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet once per load. Order matters: fonts are chosen first because every
    ''' drawing call below uses them. Then Form61's arrays are copied, the bitmap is cleared, the
    ''' headers are drawn, and the body follows the layout code in moniti(1).
    ''' </summary>
    Private Sub Form63_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form61 selects the bold font set; otherwise the regular one is used.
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

        ' Copies elements 0–100 from Form61's arrays, which must each hold at least 101 elements;
        ' mondai's slots above 100 stay Nothing.
        For I = 0 To 100
            mondai(I) = Form61.mondai(I)
            moniti(I) = Form61.moniti(I)
            monstkota(I) = Form61.monstkota(I)
            monkotas(I) = Form61.monkotas(I)
        Next

        ' Whitening the bitmap first also gives the image an opaque background, since a new Bitmap
        ' starts transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height) '前の画像の消去
        ' RadioButton40 chooses a title of 小テスト plus TextBox1's text at x 190; otherwise
        ' TextBox2's text is used at x 100.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a name line framed by a 550×60 box at the top right.
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' su is the vertical offset of the answer sheet within img, and hi is the x indent of the
        ' answer lines in layout 1.
        Dim su As Integer
        Dim hi As Integer
        su = 1040
        hi = 70

        ' The answer sheet repeats the header 1040 px lower with 解答 appended.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form61.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + su)
        Else
            g.DrawString(Form61.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + su)
        End If
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + su)
            g.DrawRectangle(pen1b, 740, 30 + su, 550, 60)
        End If

        ' Codes 2 and 22 are drawn with layout 1. Only this form's own copy of the array changes.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' Layout 1 problems: mondai(0) is the heading at y 90, followed by problems 1–6 in two
        ' columns, odd numbers at x 0 and even at x 650. The two row formulas make pairs share a
        ' row: 1 and 2 at y 150, 3 and 4 at 400, 5 and 6 at 650. Labels use full-width digits from
        ' StrConv, such as (１).
        If moniti(1) = 1 Then '問題
            gyou2(0, 90, mondai(0), 20)
            For I As Integer = 1 To 6
                If I Mod 2 = 0 Then
                    gyou2(650, 125 * I - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")  " & mondai(I), 30)
                Else
                    gyou2(0, 125 * I + 125 - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")  " & mondai(I), 30)
                End If
            Next
        End If
        ' Layout 1 answers use the same grid shifted down by su and a wider wrap limit of 35. Up
        ' to three answer lines per problem come from monstkota(I), (I + 10) and (I + 20), each
        ' prefixed with = and stepped 50 px apart at indent hi = 70. Entries that are empty or
        ' Nothing compare equal to "" and are skipped.
        If moniti(1) = 1 Then '解答
            gyou2(0, 90 + su, mondai(0), 20)
            For I As Integer = 1 To 6
                If I Mod 2 = 0 Then
                    gyou2(650, 125 * I + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")  " & mondai(I), 35)
                    If monstkota(I) <> "" Then
                        gyou2(hi + 650, 125 * I + su - 100 + 50, "=" & monstkota(I), 35)
                    End If
                    If monstkota(I + 10) <> "" Then
                        gyou2(hi + 650, 125 * I + su + 50 - 100 + 50, "=" & monstkota(I + 10), 35)
                    End If
                    If monstkota(I + 20) <> "" Then
                        gyou2(hi + 650, 125 * I + su + 100 - 100 + 50, "=" & monstkota(I + 20), 35)
                    End If

                Else
                    gyou2(0, 125 * I + 125 + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")  " & mondai(I), 35)

                    If monstkota(I) <> "" Then
                        gyou2(hi, 125 * I + 125 + su - 100 + 50, "=" & monstkota(I), 35)
                    End If
                    If monstkota(I + 10) <> "" Then
                        gyou2(hi, 125 * I + 125 + su + 50 - 100 + 50, "=" & monstkota(I + 10), 35)
                    End If
                    If monstkota(I + 20) <> "" Then
                        gyou2(hi, 125 * I + 125 + su + 100 - 100 + 50, "=" & monstkota(I + 20), 35)
                    End If

                End If

            Next
        End If

        ' Layout 3 problems use the same grid and wrap limit as layout 1.
        If moniti(1) = 3 Then  '問題
            gyou2(0, 90, mondai(0), 20)
            For I As Integer = 1 To 6
                If I Mod 2 = 0 Then
                    gyou2(650, 125 * I - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")  " & mondai(I), 30)
                Else
                    gyou2(0, 125 * I + 125 - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")  " & mondai(I), 30)
                End If
            Next
        End If
        ' Layout 3 answers place monkotas(I) and monstkota(I + 40) to (I + 80) beside each problem
        ' at stepped x offsets, 30 px apart in y, with 2-px rules at 40, 100 and 160 px below the
        ' block top; = monkotas(I) is then drawn under the problem. For problem 1, the block
        ' starts at x 400, y 1190, and its first rule runs at y 1230 from x 391 to 600.
        If moniti(1) = 3 Then '解答
            hi = 300
            For I As Integer = 1 To 6
                If I Mod 2 = 0 Then
                    gyou2(650, 125 * I + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")" & mondai(I), 35)
                    gyou2(hi + 650 + 100, 125 * I + su - 100, monkotas(I), 35)
                    gyou2(hi + 650 + 43, 125 * I + su - 100 + 30, monstkota(I + 40), 35)
                    gyou2(hi + 650 + 100, 125 * I + su - 100 + 60, monstkota(I + 50), 35)
                    gyou2(hi + 650 + 150, 125 * I + su - 100 + 90, monstkota(I + 60), 35)
                    gyou2(hi + 650 + 150, 125 * I + su - 100 + 120, monstkota(I + 70), 35)
                    gyou2(hi + 650 + 210, 125 * I + su - 100 + 150, monstkota(I + 80), 35)
                    gyou2(hi + 650 + 210, 125 * I + su - 100 + 180, monstkota(I + 80), 35)
                    g.DrawLine(pen2b, hi + 650 + 100 - 9, 125 * I + su - 100 + 40, hi + 650 + 300, 125 * I + su - 100 + 40)
                    g.DrawLine(pen2b, hi + 650 + 100 - 7, 125 * I + su - 100 + 100, hi + 650 + 300, 125 * I + su - 100 + 100)
                    g.DrawLine(pen2b, hi + 650 + 100 + 50, 125 * I + su - 100 + 160, hi + 650 + 300, 125 * I + su - 100 + 160)
                    gyou2(720, 125 * I + su - 100 + 50, "=" & monkotas(I), 35)
                Else
                    gyou2(0, 125 * I + 125 + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")" & mondai(I), 35)
                    gyou2(hi + 100, 125 * I + 125 + su - 100, monkotas(I), 35)
                    gyou2(hi + 43, 125 * I + 125 + su - 100 + 30, monstkota(I + 40), 35)
                    gyou2(hi + 100, 125 * I + 125 + su - 100 + 60, monstkota(I + 50), 35)
                    gyou2(hi + 150, 125 * I + 125 + su - 100 + 90, monstkota(I + 60), 35)
                    gyou2(hi + 150, 125 * I + 125 + su - 100 + 120, monstkota(I + 70), 35)
                    gyou2(hi + 210, 125 * I + 125 + su - 100 + 150, monstkota(I + 80), 35)
                    gyou2(hi + 210, 125 * I + 125 + su - 100 + 180, monstkota(I + 80), 35)
                    g.DrawLine(pen2b, hi + 100 - 9, 125 * I + 125 + su - 100 + 40, hi + 300, 125 * I + 125 + su - 100 + 40)
                    g.DrawLine(pen2b, hi + 100 - 9, 125 * I + 125 + su - 100 + 100, hi + 300, 125 * I + 125 + su - 100 + 100)
                    g.DrawLine(pen2b, hi + 100 + 50, 125 * I + 125 + su - 100 + 160, hi + 300, 125 * I + 125 + su - 100 + 160)
                    gyou2(70, 125 * I + 125 + su - 100 + 50, "=" & monkotas(I), 35)
                End If

            Next

        End If
        ' Hold the three backslash-separated parts of a layout-4 entry.
        Dim ot, pt, tama, tama1 As String
        Dim hhh As Integer
        Dim ee As Integer
        ' su returns to 0 so the layout-4 problem block below is drawn on the problem sheet.
        su = 0
        ' moniti(10) = 3 lengthens the layout-4 rules by 30 px.
        If moniti(10) = 3 Then
            ee = 30
        Else
            ee = 0
        End If
        ' In layout 4, each mondai(I) holds three parts separated by backslashes. The second part
        ' (pt) goes at x + 100 beside the third (tama1), the first (ot) goes above the third at x
        ' + 140, and a rule runs 72 px below the row top. An entry with fewer than two backslashes
        ' makes IndexOf return -1 and Substring throw.
        If moniti(1) = 4 Then '分数
            gyou2(0, 90, mondai(0), 20)
            For I As Integer = 1 To 6
                ot = ""
                pt = ""
                tama1 = ""
                tama = mondai(I)
                ' For example, "12\3\45" gives ot = "12", pt = "3" and tama1 = "45".
                hhh = tama.IndexOf("\")  '文字列の検索
                ot = tama.Substring(0, hhh)
                tama = tama.Substring(hhh + 1)
                hhh = tama.IndexOf("\")  '文字列の検索
                pt = tama.Substring(0, hhh)
                tama1 = tama.Substring(hhh + 1)
                If I Mod 2 = 0 Then
                    gyou2(650, 125 * I + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + 100, 125 * I + su - 100 + 30, pt, 15)
                    gyou2(650 + 40 + 100, 125 * I + su - 100, ot, 15)
                    gyou2(650 + 40 + 100, 125 * I + su - 100 + 30, tama1, 15)
                    ' The right-column rule runs from x 750 to 930, or to 960 with the moniti(10)
                    ' option; the left-column rule runs from x 100 to 280 plus the same option.
                    g.DrawLine(pen1b, 650 + 100, 125 * I + su - 100 + 72, 850 + 80 + ee, 125 * I + su - 100 + 72)
                Else
                    gyou2(0, 125 * I + 125 + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(0 + 100, 125 * I + 125 - 100 + su + 30, pt, 15)
                    gyou2(0 + 40 + 100, 125 * I + 125 - 100 + su, ot, 15)
                    gyou2(0 + 40 + 100, 125 * I + 125 - 100 + su + 30, tama1, 15)
                    g.DrawLine(pen1b, 0 + 100, 125 * I + 125 - 100 + 72, 230 + 50 + ee, 125 * I + 125 - 100 + 72)
                End If
            Next
        End If
        ' hi = 0 and su = 1040 place the answer copy of layout 4 on the answer sheet, aligned with
        ' the problem block.
        hi = 0
        su = 1040

        ' Uses the same three-part split and placement as above, with monkotas(I) added at y + 60
        ' in line with the first part.
        If moniti(1) = 4 Then '分数
            For I As Integer = 1 To 6
                ot = ""
                pt = ""
                tama1 = ""
                tama = mondai(I)
                hhh = tama.IndexOf("\")  '文字列の検索
                ot = tama.Substring(0, hhh)
                tama = tama.Substring(hhh + 1)
                hhh = tama.IndexOf("\")  '文字列の検索
                pt = tama.Substring(0, hhh)
                tama1 = tama.Substring(hhh + 1)
                If I Mod 2 = 0 Then
                    gyou2(650 + hi, 125 * I + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + hi + 100, 125 * I + su - 100 + 30, pt, 15)
                    gyou2(650 + hi + 100 + 40, 125 * I + su - 100, ot, 15)
                    gyou2(650 + hi + 100 + 40, 125 * I + su - 100 + 30, tama1, 15)
                    g.DrawLine(pen1b, 650 + hi + 100, 125 * I + su - 100 + 72, 650 + hi + 100 + 180 + ee, 125 * I + su - 100 + 72)
                    gyou2(650 + hi + 100 + 40, 125 * I + su - 100 + 60, monkotas(I), 15)
                Else
                    gyou2(0 + hi, 125 * I + 125 + su - 100, "(" & StrConv(I.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + hi, 125 * I + 125 - 100 + su + 30, pt, 15)
                    gyou2(100 + hi + 40, 125 * I + 125 - 100 + su, ot, 15)
                    gyou2(100 + hi + 40, 125 * I + 125 - 100 + su + 30, tama1, 15)
                    g.DrawLine(pen1b, 100 + hi, 125 * I + su + 125 - 100 + 72, 100 + hi + 180 + ee, 125 * I + su + 125 - 100 + 72)
                    gyou2(100 + hi + 40, 125 * I + su + 125 - 100 + 60, monkotas(I), 15)
                End If
            Next
        End If




        ' Shows the finished bitmap; printing and the clipboard copy both read it back from
        ' PictureBox1.Image.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks before copying; passing True to SetDataObject keeps the image on the clipboard after
    ''' the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(
        sender As Object, e As EventArgs) _
        Handles PictureBox1.Click
        Dim ret As DialogResult =
            MessageBox.Show(
            "クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)
        If ret = DialogResult.Yes Then
            'PictureBoxに表示されている画像をコピーする
            With Me.PictureBox1
                ' The confirmation message below is shown even when there was no image to copy.
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
