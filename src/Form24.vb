''' <summary>
''' Renders a worksheet image with a question half at the top and an answer half 1040 px lower, and
''' lets the user print it or copy it to the clipboard. On Load the form copies problem data and
''' option states from Form21, picks a bold or a regular font set, and makes many gyou2 calls, one
''' per text block. gyou2 parses an inline markup (exponents, roots, fractions, enlarged brackets,
''' stacked signs) and wraps lines while drawing onto the shared img bitmap through g. moniti(1)
''' selects layout 1 (also used for 2), 3 or 4, each placing four problems in a 2×2 grid. The
''' finished img goes to PictureBox1, which the print and clipboard handlers read. kakko and gyou23
''' draw the same kinds of content into the smaller img3.
''' </summary>
Public Class Form24

    '2ページ目 問題用紙 

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the page image, 1310×1940 px. The question half is drawn from y ≈ 0 and the answer
    ''' half from y = 1040. Every gyou2 call, gkakko and the Load layouts draw into it through g, so
    ''' it is state shared by all of them, and Load hands it to PictureBox1 at the end.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is a separate 300×600 target for kakko and gyou23 through g3. Anything drawn there past
    ''' x = 300 or y = 600 falls outside the bitmap and is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font pool for the renderers. Load copies either a bold or a regular quartet of these into
    ''' fonttype1–4. Some are still used directly: fnti for $...$ runs, fnt for the √ sign, fntt for
    ''' the small 2 inside roots, and fntcc for letters in gyou23's roots.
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
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws fraction bars, root overlines, arcs, the name box and the layout-4 answer lines.
    ''' pen2b draws the heavier 2 px rules of layout 3.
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
    ''' Per-worksheet data copied from Form21 in Load, indices 0–100. moniti(1) selects the layout,
    ''' and moniti(10) = 3 lengthens the layout-4 answer line. mondai(0) is the heading and
    ''' mondai(7)–(10) are the four problems. monkotas(7)–(10) hold answers. monstkota holds extra
    ''' answer lines at steps of 10 per line (i + 6, i + 16, … i + 86).
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set only in Form24_Load. fonttype1 is the body font, fonttype2 the small font for exponents,
    ''' fonttype3 the italic font for letters, and fonttype4 the title font. They stay Nothing until
    ''' Load runs, so gyou2 and gyou23 must not be called before it.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the string's bytes in Shift_JIS. gyou2 and gyou23 compare this count with the
    ''' character count to tell a half-width character from a full-width one. For example, "A" gives
    ''' 1 byte for 1 character (half-width), while "あ" gives 2 bytes for 1 character (full-width).
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it. For
    ''' example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength
    ''' passes the check and makes Substring start past the end, which throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            '全体の長さより長い場合は全体を返す
            sRight = stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer than it.
    ''' For example, sLeft("abcde", 2) gives "ab" and sLeft("ab", 5) gives "ab". A negative iLength
    ''' makes Substring(0, iLength) throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            '全体の長さより長い場合は全体を返す
            sLeft = stTarget
        End If
    End Function


    ''' <summary>
    ''' Builds one PrintDocument and attaches it to both the printer dialog and the page-setup
    ''' dialog, so choices in either apply to the same job. Printing happens only when both dialogs
    ''' return OK. The dialogs and the document are disposed however the user leaves.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()
        ' The handler draws the whole worksheet on a single page; see pd_PrintPage.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim dlg As New PrintDialog()
        dlg.Document = pd
        Dim dlgPage As New PageSetupDialog()
        dlgPage.Document = pd
        dlgPage.EnableMetric = True
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side. EnableMetric
        ' lets the dialog convert them to and from millimetres for display.
        dlgPage.PageSettings.Margins.Top = 150
        dlgPage.PageSettings.Margins.Bottom = 150
        dlgPage.PageSettings.Margins.Right = 150
        dlgPage.PageSettings.Margins.Left = 150
        ' Cancelling the printer dialog skips the page-setup dialog entirely. Cancelling either
        ' one skips Print but still reaches the Dispose calls below.
        If dlg.ShowDialog() = DialogResult.OK Then
            If dlgPage.ShowDialog() = DialogResult.OK Then

                '印刷
                pd.Print()
            End If
        End If
        dlgPage.Dispose()
        dlg.Dispose()
        pd.Dispose()
    End Sub


    ''' <summary>
    ''' Draws PictureBox1.Image into e.MarginBounds. DrawImage with a destination rectangle scales
    ''' width and height independently, so the 1310×1940 image takes the margin box's proportions.
    ''' The image is the one Load assigned, so printing shows whatever Load rendered.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
                   ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim r As Rectangle = e.MarginBounds

        'ページにいっぱいになるように描画する
        e.Graphics.DrawImage(Me.PictureBox1.Image, r)

        ' False ends the job after this single page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" glyph on a white 30×60 scratch bitmap and stretches it to 30 px wide and bai px
    ''' tall at (xx − 10, yy − 13) on img3. For example, bai = 120 doubles the scratch height. The
    ''' white background covers whatever lies under that box. The local img and g shadow the form's
    ''' fields, so the page bitmap is untouched.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko but draws onto the page image through the field g, so the result shows in
    ''' PictureBox1. The scratch objects are named kimg and kg so that g still refers to the field.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim kimg As New Bitmap(30, 60)
        Dim kg As Graphics = Graphics.FromImage(kimg)
        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(kimg, xx - 10, yy - 13, 30, bai)
        kg.Dispose()
        kimg.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the markup string st onto the page via g, starting at (xx, yy + 12), and wraps after
    ''' about su full-width characters. Each pass reads the first character of st, draws it or the
    ''' construct it opens, and advances ssu (x offset in px) and spu (width in half-width units).
    ''' It then removes one character. The pass count is fixed at the original length, so
    ''' multi-character constructs append spaces to keep Remove from running out; the leftover
    ''' passes draw blanks. Lines are gyoukan = 40 px apart.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' Scratch bitmap for bracket glyphs. Each bracket is drawn on it and stretched from 50×100
        ' to 50×200, doubling its height.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim kaisetu As String
        Dim ssu As Integer
        Dim gyoukan As Integer
        Dim syugotyanneb As String
        Dim popo As String
        ' pe selects a baseline 4 px lower (23 + yy − 8 instead of 23 + yy − 12) for plain
        ' denominator characters. Þ, ß and á set it and Ý clears it. It keeps its value across
        ' fractions for the rest of this call.
        Dim pe As Boolean = False
        Dim bunsuub As String
        Dim bunsuus As String
        Dim j As Integer
        Dim i As Integer
        Dim ch As Integer
        Dim spu As Integer
        Dim ccc As Integer
        Dim bunsuupp As Integer
        Dim bunsuupm As Integer
        Dim bunsuupdm As Integer
        Dim bunsuupmon As Integer

        Dim bunsuudm As Integer
        Dim bunsuux As Integer
        Dim memori As Integer
        Dim memori2 As Integer

        gyoukan = 40
        ' All positions in this call are measured from yy + 12. For example, a caller passing y =
        ' 180 gets plain text drawn from y = 192.
        yy = 12 + yy
        spu = 0
        ssu = 0

        ' st.Length is read once here, while st is rewritten inside the loop, so j counts passes,
        ' not positions in st.
        For j = 1 To st.Length
            ' Þ and Ý only toggle pe and draw nothing, but they still use up one pass and one
            ' character.
            If Strings.Left(st, 1) = "Þ" Then
                pe = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                pe = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, j) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ssu, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ssu = ssu + 22
                Else
                    ssu = ssu + 15
                End If
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                ' $...$ run. The opening $ is removed and three spaces appended, then the text up
                ' to the closing $ is cut out and len + 2 spaces are appended. This leaves the
                ' closing $ at the front for the Remove at the end of the pass. For example,
                ' "$ab$x" becomes "$x" plus seven spaces. A closing $ must exist, because IndexOf
                ' would give −1 and Strings.Left throws on a negative length.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("$")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g.DrawString(syugotyanneb, fnti, Brushes.Black, xx + ssu + 3, yy)
                ' The run is drawn as one string but advances 32 px and one unit per character, so
                ' "ab" moves the pen 64 px.
                ssu = ssu + syugotyanneb.Length * 32
                spu = spu + syugotyanneb.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent. The ~ and ¡ branches
                ' below draw a small 3 or 4 on the line instead. Each takes 12 px and one unit.
                g.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Í, Ì, Ú and Ù draw enlarged (, ), { and }. The glyph is drawn on the scratch
                ' bitmap at x = −7 or −4, which shifts it left, then stretched to twice its height
                ' so it reaches below the line. Only the top 35 rows are cleared first, so the
                ' stretch paints white over the top 70 px of its 50×200 box.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + ssu + 5, yy - 12, 50, 200)
                ssu = ssu + 11
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + ssu + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px (14 − 5 + 3) and opening ones 11 px, so a
                ' bracketed group sits tighter than plain text.
                ssu = ssu + 14 - 5 + 3
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + ssu + 5, yy - 12, 50, 200)
                ssu = ssu + 11
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + ssu + 3, yy - 12, 50, 200)
                ssu = ssu + 14 - 5 + 3
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &...& square root. The same cut-out-and-pad step as $...$ isolates the radicand.
                ' √ is then drawn in fnt (19 px), and the radicand is laid out character by
                ' character.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("&")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g.DrawString("√", fnt, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 19
                spu = spu + 1

                kaisetu = syugotyanneb
                ' Radicand characters are handled in order. Letters advance 18 px. ^ draws a small
                ' 2 in 10 px. Characters from ' to 9 (digits and ( ) * + , - . /) take 15 px, and
                ' anything else 23 px. kaisetu is consumed from the front each step.
                For i = 1 To syugotyanneb.Length
                    If Strings.Left(kaisetu, 1) >= "a" And Strings.Left(kaisetu, j) < "{" Then

                        g.DrawString(Strings.Left(kaisetu, 1), fonttype3, Brushes.Black, xx + ssu, yy - 6 + 3)
                        If Strings.Left(kaisetu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ssu = ssu + 18
                        Else
                            ssu = ssu + 18
                        End If
                        spu = spu + 1
                    ElseIf Strings.Left(kaisetu, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + ssu, yy)
                        ssu = ssu + 10
                        spu = spu + 1
                    ElseIf Strings.Left(kaisetu, 1) >= "'" And Strings.Left(kaisetu, 1) < ":" Then
                        g.DrawString(Strings.Left(kaisetu, 1), fonttype1, Brushes.Black, xx + ssu, yy - 6 + 7)
                        ssu = ssu + 15
                        spu = spu + 1
                    Else
                        g.DrawString(Strings.Left(kaisetu, 1), fonttype1, Brushes.Black, xx + ssu, yy - 6 + 7)
                        ssu = ssu + 23
                        spu = spu + 1
                    End If
                    kaisetu = kaisetu.Remove(0, 1)
                Next
                ' The overline ends 5 px past the radicand and starts len × 16 − 10 px before the
                ' pen. For example, radicand "12" from ssu = s reaches s + 49 after the √ (19) and
                ' two digits (15 each). The line then spans xx + s + 27 to xx + s + 54 at yy + 1.
                g.DrawLine(pen1b, xx + ssu - syugotyanneb.Length * 16 + 10, yy + 1, xx + ssu + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '乗る
                ' @...@ block: cut out like $...$, drawn as one string in the body font, and
                ' advanced 16 px and one unit per character.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("@")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g.DrawString(syugotyanneb, fonttype1, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + syugotyanneb.Length * 16
                spu = spu + syugotyanneb.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢...¢ block: drawn like @...@ with an arc above it. DrawArc starts at 185° and
                ' sweeps 170°. GDI+ measures angles clockwise, so this is the upper half of a 10
                ' px-high ellipse, less 5° at each end. The arc is 24 px wide for two characters
                ' and 36 px otherwise.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("¢")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g.DrawString(syugotyanneb, fonttype1, Brushes.Black, xx + ssu + 3, yy)
                If syugotyanneb.Length = 2 Then
                    g.DrawArc(pen1b, xx + ssu + 8, yy - 2, 24, 10, 180 + 5, 180 - 10)
                Else
                    g.DrawArc(pen1b, xx + ssu + 8, yy - 2, 36, 10, 180 + 5, 180 - 10)
                End If

                ssu = ssu + syugotyanneb.Length * 16
                spu = spu + syugotyanneb.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over − (10 px lower) to form a ± sign, 17 px wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + ssu + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + ssu + 3, yy + 8)
                ssu = ssu + 17
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws the small 2 on the line, not raised like Ò.
                g.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' #numerator/denominator# fraction. The numerator is cut at the first / and the
                ' denominator at the next #. Each cut is followed by padding so the loop keeps
                ' running, and the closing # is left at the front for the final Remove. A missing
                ' / or # makes IndexOf return −1 and Strings.Left throw.
                st = st.Remove(0, 1) + "  "
                ch = st.IndexOf("/")
                bunsuub = Strings.Left(st, ch)
                st = st.Remove(0, ch + 1) + "                   　  "

                ch = st.IndexOf("#")
                bunsuus = Strings.Left(st, ch)

                st = st.Remove(0, ch) + "                    　 "

                ssu = ssu + 2
                ' Two degenerate forms draw no bar. Numerator "0" prints just 0, and denominator
                ' "1" prints the numerator inline at 15 px per character; for example, #3/1# draws
                ' 3.
                If bunsuub = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + ssu, yy)
                    ssu = ssu + 15 - 0
                    spu = spu + 1
                ElseIf bunsuus = "1" Then
                    g.DrawString(bunsuub, fonttype1, Brushes.Black, xx + ssu, yy)
                    ssu = ssu + bunsuub.Length * 15 - 0
                    spu = spu + bunsuub.ToString.Length
                ElseIf bunsuub.ToString.Length < bunsuus.ToString.Length Then
                    ' Numerator shorter than denominator. The numerator shifts right by 7 px per
                    ' missing character to centre it over the wider denominator; for example,
                    ' #1/12# shifts it 7 px.
                    bunsuupdm = (bunsuus.ToString.Length - bunsuub.ToString.Length) * 7  ''ブンシの長さの違いを足す
                    bunsuupm = xx + ssu + 5  '0~
                    bunsuupp = 0
                    bunsuupmon = 0 'bunsuu左をいれる
                    bunsuux = 0
                    memori = 0
                    memori2 = 0 '二つあったらlを足さない
                    ' Numerator pass; bunsuupm is the absolute pen x. A √ sets memori to the pen
                    ' just after it, and bunsuux to the number of characters from √ to the end of
                    ' the numerator, for the overline drawn after the loop.
                    For ch = 0 To bunsuub.Length - 1
                        If bunsuub.Substring(ch, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 12)
                            bunsuupmon = bunsuupm + 15 + 5  '下線の始点をきめる
                            bunsuupm = bunsuupm + 15 + 2
                            bunsuupp = 6
                            memori2 = 2
                            memori = bunsuupm
                            bunsuux = bunsuub.Length - bunsuub.IndexOf("√")
                        ElseIf bunsuub.Substring(ch, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 4)
                            bunsuupm = bunsuupm + 14
                        ElseIf bunsuub.Substring(ch, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, bunsuupm + bunsuupdm + 4, yy - 12)
                            bunsuupm = bunsuupm + 10
                        ElseIf bunsuub.Substring(ch, 1) >= "a" And bunsuub.Substring(ch, 1) <= "z" Then
                            g.DrawString(bunsuub.Substring(ch, 1), fonttype3, Brushes.Black, bunsuupm + bunsuupdm, yy - 12 - 5 + 2)
                            bunsuupm = bunsuupm + 14
                        Else
                            g.DrawString(bunsuub.Substring(ch, 1), fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 12)
                            bunsuupm = bunsuupm + 14
                        End If
                        If bunsuupp = 6 Then
                            If bunsuub.Substring(ch, 1) = "+" Or bunsuub.Substring(ch, 1) = "-" Then
                                bunsuupmon = bunsuupm + 5 - 14 ' '-5が関わる場所
                            End If
                        End If
                    Next
                    ' The overline runs 15 px per character from the √ to the end of bunsuub, less
                    ' 7. It is drawn whenever bunsuub holds a √.
                    If bunsuub.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, memori + bunsuupdm, yy - 11, memori + bunsuupdm + 15 * bunsuux - 7, yy - 11)
                    End If

                    ' Denominator pass. Characters sit 23 px below the numerator on a fixed 15 px
                    ' grid. ß and á draw √ with a 10 px or 25 px overline and set pe, which lowers
                    ' later plain characters by 4 px.
                    For ch = 0 To bunsuus.Length - 1
                        If bunsuus.Substring(ch, 1) >= "a" And bunsuus.Substring(ch, 1) <= "z" Then
                            g.DrawString(bunsuus.Substring(ch, 1), fonttype3, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 12 - 5 + 2)
                        ElseIf bunsuus.Substring(ch, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 12 + 2)
                        ElseIf bunsuus.Substring(ch, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 8)
                            pe = True
                            g.DrawLine(pen1b, xx + ssu + 15 + 15 * (ch + 1), 25 + yy - 9, xx + ssu + 15 + 15 * (ch + 1) + 10, 25 + yy - 9)
                        ElseIf bunsuus.Substring(ch, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 8)
                            pe = True
                            g.DrawLine(pen1b, xx + ssu + 15 + 15 * (ch + 1), 25 + yy - 9, xx + ssu + 15 + 15 * (ch + 1) + 25, 25 + yy - 9)
                        Else
                            If pe = False Then
                                g.DrawString(bunsuus.Substring(ch, 1), fonttype1, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 12)
                            Else
                                g.DrawString(bunsuus.Substring(ch, 1), fonttype1, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Bar and advance use 13 px per denominator character. For example, #1/12#
                    ' gives bunsuudm = 2 × 13 + 5 = 31, a bar from xx + ssu + 5 to xx + ssu + 44,
                    ' ssu advanced by 43 and spu by 3.
                    bunsuudm = (bunsuus.ToString.Length * 13) + 5  'タテの長さ
                    g.DrawLine(pen1b, xx + ssu + 5, 25 + yy - 12, xx + ssu + bunsuudm + 13, 25 + yy - 12)
                    ssu = ssu + bunsuudm + 7 + 5
                    spu = spu + bunsuus.ToString.Length + 1
                Else
                    ' Numerator at least as long as the denominator. Now the denominator shifts
                    ' right by 7 px per missing character. A √ in the numerator sets memori
                    ' (overline start, 20 px past the √'s pen x), bunsuupp = 6 (extra bar width)
                    ' and memori2 = 2 (denominator nudge).
                    bunsuupdm = (bunsuub.ToString().Length - bunsuus.ToString().Length) * 7  ''ブンシの長さの違いを足す
                    bunsuupm = xx + ssu + 5  '0~
                    bunsuupp = 0
                    bunsuupmon = 0 'bunsuu左をいれる
                    bunsuux = 0
                    memori = 0
                    memori2 = 0
                    For ch = 0 To bunsuub.Length - 1
                        If bunsuub.Substring(ch, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, bunsuupm, yy - 12)
                            memori = bunsuupm + 15 + 5  '下線の始点をきめる
                            bunsuupm = bunsuupm + 15 + 2
                            bunsuupp = 6
                            memori2 = 2
                        ElseIf bunsuub.Substring(ch, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, bunsuupm, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, bunsuupm, yy - 4)
                            bunsuupm = bunsuupm + 14
                        ElseIf bunsuub.Substring(ch, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, bunsuupm + 4, yy - 12)
                            bunsuupm = bunsuupm + 10
                        ElseIf bunsuub.Substring(ch, 1) >= "a" And bunsuub.Substring(ch, 1) <= "z" Then
                            g.DrawString(bunsuub.Substring(ch, 1), fonttype3, Brushes.Black, bunsuupm, yy - 12 - 5)
                            bunsuupm = bunsuupm + 14
                        Else
                            g.DrawString(bunsuub.Substring(ch, 1), fonttype1, Brushes.Black, bunsuupm, yy - 12)
                            bunsuupm = bunsuupm + 14
                        End If
                        ' After a √, each + or − overwrites bunsuupmon with the pen x just before
                        ' that sign, plus 5. This lets the overline stop before a trailing term.
                        If bunsuupp = 6 Then

                            If bunsuub.Substring(ch, 1) = "+" Or bunsuub.Substring(ch, 1) = "-" Then
                                bunsuupmon = bunsuupm + 5 - 14 ' '-5が関わる場所
                            End If
                        End If
                    Next

                    ' Worked case #√3+1/2# from pen p. √ sets memori = p + 20 and moves the pen to
                    ' p + 17. 3 moves it to p + 31, and + moves it to p + 45 and sets bunsuupmon =
                    ' p + 36. 1 ends at p + 59, so bunsuux = p + 64. Since p + 64 > p + 36, the
                    ' overline spans p + 20 to p + 36, over the 3 only.
                    If bunsuupp = 6 Then
                        bunsuux = bunsuupm + 5 ''下線の終点をきめる
                        If bunsuux > bunsuupmon And bunsuupmon > 0 Then ''下線の終点をきめる
                            g.DrawLine(pen1b, memori, yy - 11, bunsuupmon, yy - 11)
                        Else
                            g.DrawLine(pen1b, memori, yy - 11, bunsuux, yy - 11)
                        End If

                    End If

                    For ch = 0 To bunsuus.Length - 1
                        If bunsuus.Substring(ch, 1) >= "a" And bunsuus.Substring(ch, 1) <= "z" Then
                            g.DrawString(bunsuus.Substring(ch, 1), fonttype3, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 12 - 5 + 2)
                        ElseIf bunsuus.Substring(ch, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 12 + 2)
                        ElseIf bunsuus.Substring(ch, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 8)
                            pe = True
                            g.DrawLine(pen1b, xx + ssu + 15 + bunsuupdm + memori2 + 15 * (ch + 1), 25 + yy - 9, xx + ssu + 15 + bunsuupdm + memori2 + 15 * (ch + 1) + 10, 25 + yy - 9)
                        ElseIf bunsuus.Substring(ch, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 8)
                            pe = True
                            g.DrawLine(pen1b, xx + ssu + 15 + bunsuupdm + memori2 + 15 * (ch + 1), 25 + yy - 9, xx + ssu + 15 + bunsuupdm + memori2 + 15 * (ch + 1) + 25, 25 + yy - 9)
                        Else
                            If pe = False Then
                                g.DrawString(bunsuus.Substring(ch, 1), fonttype1, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 12)
                            Else
                                g.DrawString(bunsuus.Substring(ch, 1), fonttype1, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Here the bar follows the numerator at 14 px per character plus bunsuupp. For
                    ' #√3+1/2#, bunsuudm = 61, so the bar spans xx + ssu + 5 to xx + ssu + 74, ssu
                    ' advances 74 and spu 5.
                    bunsuudm = (bunsuub.ToString.Length * 14) + 5  'タテの長さ
                    g.DrawLine(pen1b, xx + ssu + 5, 25 + yy - 12, xx + ssu + bunsuudm + 7 + bunsuupp, 25 + yy - 12)
                    ssu = ssu + bunsuudm + 7 + 5 + bunsuupp - 5
                    spu = spu + bunsuub.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in the body font, and LenB decides its width. One
                ' Shift_JIS byte gives 14 px and one unit. Otherwise the character takes two units
                ' and 28 px, except ° which takes 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ssu, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ssu = ssu + 14
                    spu = spu + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ssu = ssu + 12
                    Else
                        ssu = ssu + 28
                    End If
                    spu = spu + 2
                End If
            End If

            ' Wrap when spu reaches 2 × su units or ssu exceeds 27 × su px; with su = 20 that is
            ' 40 units or 540 px. If the next character is 。, ，, , or ｡, it is drawn at the end of
            ' this line and consumed now, so such punctuation never starts a line. One space is
            ' appended to keep st long enough.
            If spu >= su * 2 Or ssu > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ssu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ccc = ssu
                spu = 0
                yy = yy + gyoukan
                ssu = 0
            End If
            ' Consumes the character or closing marker just handled. The padding added by the
            ' constructs keeps this Remove from reaching an empty string before the loop ends.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup and wrapping as gyou2, but drawn into img3 through g3. The "$", "Ò" and "Ó"
    ''' branches draw there too. Below the bar, fractions here handle only letters and plain
    ''' characters.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim kaisetu As String
        Dim ssu As Integer
        Dim gyoukan As Integer
        Dim syugotyanneb As String
        Dim popo As String
        Dim bunsuub As String
        Dim bunsuus As String
        Dim j As Integer
        Dim i As Integer
        Dim ch As Integer
        Dim spu As Integer
        Dim ccc As Integer
        Dim bunsuupp As Integer
        Dim bunsuupm As Integer
        Dim bunsuupdm As Integer
        Dim bunsuupmon As Integer
        Dim memori As Integer
        Dim memori2 As Integer

        Dim bunsuudm As Integer
        Dim bunsuux As Integer


        gyoukan = 40
        yy = 12 + yy
        spu = 0
        ssu = 0

        For j = 1 To st.Length
            ' This test checks a to z on the first character only, and gyou23 has no Þ/Ý toggles,
            ' so pe does not exist here.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ssu, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ssu = ssu + 22
                Else
                    ssu = ssu + 15
                End If
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                ' Same cut-out-and-pad step as in gyou2; the closing $ must exist or Strings.Left
                ' throws on the −1 index.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("$")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g3.DrawString(syugotyanneb, fnti, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + syugotyanneb.Length * 32
                spu = spu + syugotyanneb.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The whole 50×100 scratch bitmap is cleared here, so each stretched bracket
                ' paints a full 50×200 white box onto img3.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + ssu + 5, yy - 12, 50, 200)
                ssu = ssu + 11
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + ssu + 3, yy - 12, 50, 200)
                ssu = ssu + 14 - 5 + 3
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + ssu + 5, yy - 12, 50, 200)
                ssu = ssu + 11
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + ssu + 3, yy - 12, 50, 200)
                ssu = ssu + 14 - 5 + 3
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Square root on img3. Radicand letters use fntcc and other characters use fnt
                ' directly, so the bold choice made in Load does not reach characters inside roots
                ' here.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("&")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g3.DrawString("√", fnt, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 19
                spu = spu + 1

                kaisetu = syugotyanneb
                For i = 1 To syugotyanneb.Length
                    If Strings.Left(kaisetu, 1) >= "a" And Strings.Left(kaisetu, j) < "{" Then

                        g3.DrawString(Strings.Left(kaisetu, 1), fntcc, Brushes.Black, xx + ssu, yy - 6 + 3)
                        If Strings.Left(kaisetu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ssu = ssu + 18
                        Else
                            ssu = ssu + 18
                        End If
                        spu = spu + 1
                    ElseIf Strings.Left(kaisetu, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + ssu, yy)
                        ssu = ssu + 10
                        spu = spu + 1
                    ElseIf Strings.Left(kaisetu, 1) >= "'" And Strings.Left(kaisetu, 1) < ":" Then
                        g3.DrawString(Strings.Left(kaisetu, 1), fnt, Brushes.Black, xx + ssu, yy - 6 + 7)
                        ssu = ssu + 15
                        spu = spu + 1
                    Else
                        g3.DrawString(Strings.Left(kaisetu, 1), fnt, Brushes.Black, xx + ssu, yy - 6 + 7)
                        ssu = ssu + 23
                        spu = spu + 1

                    End If
                    kaisetu = kaisetu.Remove(0, 1)
                Next
                ' Overline rule as in gyou2: it ends 5 px past the radicand and starts len × 16 −
                ' 10 px before the pen.
                g3.DrawLine(pen1b, xx + ssu - syugotyanneb.Length * 16 + 10, yy + 1, xx + ssu + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '乗る
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("@")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g3.DrawString(syugotyanneb, fonttype1, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + syugotyanneb.Length * 16
                spu = spu + syugotyanneb.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' Arc block: 24 px arc for two characters, 36 px otherwise, over the upper half of
                ' a 10 px-high ellipse.
                st = st.Remove(0, 1) + "   " 'まずmid(st,1,1)を消す
                ch = st.IndexOf("¢")
                syugotyanneb = Strings.Left(st, ch)
                popo = ""
                For i = 1 To syugotyanneb.Length + 2
                    popo = popo + " "
                Next
                st = st.Remove(0, ch) + popo  'ヒットした一文字目から消す 
                g3.DrawString(syugotyanneb, fonttype1, Brushes.Black, xx + ssu + 3, yy)
                If syugotyanneb.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ssu + 8, yy - 2, 24, 10, 180 + 5, 180 - 10)
                Else
                    g3.DrawArc(pen1b, xx + ssu + 8, yy - 2, 36, 10, 180 + 5, 180 - 10)
                End If

                ssu = ssu + syugotyanneb.Length * 16
                spu = spu + syugotyanneb.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + ssu + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + ssu + 3, yy + 8)
                ssu = ssu + 17
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 3, yy)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ssu + 3, yy - 12)
                ssu = ssu + 12
                spu = spu + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction parsing matches gyou2. The numerator ends at the first / and the
                ' denominator at the next #, and both markers must be present.
                st = st.Remove(0, 1) + "  "
                ch = st.IndexOf("/")
                bunsuub = Strings.Left(st, ch)
                st = st.Remove(0, ch + 1) + "                   　  "

                ch = st.IndexOf("#")
                bunsuus = Strings.Left(st, ch)

                st = st.Remove(0, ch) + "                    　 "
                ssu = ssu + 2
                If bunsuub = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ssu, yy)
                    ssu = ssu + 15 - 0
                    spu = spu + 1
                ElseIf bunsuus = "1" Then
                    g3.DrawString(bunsuub, fonttype1, Brushes.Black, xx + ssu, yy)
                    ssu = ssu + bunsuub.Length * 15 - 0
                    spu = spu + bunsuub.ToString.Length
                ElseIf bunsuub.ToString.Length < bunsuus.ToString.Length Then
                    ' Shorter numerator, centred by 7 px per missing character. The overline for a
                    ' √ uses bunsuux characters at 15 px each.
                    bunsuupdm = (bunsuus.ToString.Length - bunsuub.ToString.Length) * 7  ''ブンシの長さの違いを足す
                    bunsuupm = xx + ssu + 5  '0~
                    bunsuupp = 0
                    bunsuupmon = 0 'bunsuu左をいれる
                    bunsuux = 0
                    memori = 0
                    memori2 = 0 '二つあったらlを足さない
                    For ch = 0 To bunsuub.Length - 1
                        If bunsuub.Substring(ch, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 12)
                            bunsuupmon = bunsuupm + 15 + 5  '下線の始点をきめる
                            bunsuupm = bunsuupm + 15 + 2
                            bunsuupp = 6
                            memori2 = 2
                            memori = bunsuupm
                            bunsuux = bunsuub.Length - bunsuub.IndexOf("√")
                        ElseIf bunsuub.Substring(ch, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 4)
                            bunsuupm = bunsuupm + 14
                        ElseIf bunsuub.Substring(ch, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, bunsuupm + bunsuupdm + 4, yy - 12)
                            bunsuupm = bunsuupm + 10
                        ElseIf bunsuub.Substring(ch, 1) >= "a" And bunsuub.Substring(ch, 1) <= "z" Then
                            g3.DrawString(bunsuub.Substring(ch, 1), fonttype3, Brushes.Black, bunsuupm + bunsuupdm, yy - 12 - 5 + 2)
                            bunsuupm = bunsuupm + 14
                        Else
                            g3.DrawString(bunsuub.Substring(ch, 1), fonttype1, Brushes.Black, bunsuupm + bunsuupdm, yy - 12)
                            bunsuupm = bunsuupm + 14
                        End If
                        If bunsuupp = 6 Then
                            If bunsuub.Substring(ch, 1) = "+" Or bunsuub.Substring(ch, 1) = "-" Then
                                bunsuupmon = bunsuupm + 5 - 14 ' '-5が関わる場所
                            End If
                        End If
                    Next
                    If bunsuub.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, memori + bunsuupdm, yy - 11, memori + bunsuupdm + 15 * bunsuux - 7, yy - 11)
                    End If

                    For ch = 0 To bunsuus.Length - 1
                        If bunsuus.Substring(ch, 1) >= "a" And bunsuus.Substring(ch, 1) <= "z" Then
                            g3.DrawString(bunsuus.Substring(ch, 1), fonttype3, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bunsuus.Substring(ch, 1), fonttype1, Brushes.Black, xx + ssu + 5 + 15 * ch, 23 + yy - 12)
                        End If
                    Next
                    bunsuudm = (bunsuus.ToString.Length * 13) + 5  'タテの長さ
                    g3.DrawLine(pen1b, xx + ssu + 5, 25 + yy - 12, xx + ssu + bunsuudm + 13, 25 + yy - 12)
                    ssu = ssu + bunsuudm + 7 + 5
                    spu = spu + bunsuus.ToString.Length + 1

                Else

                    ' Numerator at least as long as the denominator. The denominator shifts by 7
                    ' px per extra numerator character, and a √ widens the bar by 6 px.
                    bunsuupdm = (bunsuub.ToString().Length - bunsuus.ToString().Length) * 7  ''ブンシの長さの違いを足す
                    bunsuupm = xx + ssu + 5  '0~
                    bunsuupp = 0
                    bunsuupmon = 0 'bunsuu左をいれる
                    bunsuux = 0
                    memori = 0
                    memori2 = 0
                    For ch = 0 To bunsuub.Length - 1
                        If bunsuub.Substring(ch, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, bunsuupm, yy - 12)
                            memori = bunsuupm + 15 + 5  '下線の始点をきめる
                            bunsuupm = bunsuupm + 15 + 2
                            bunsuupp = 6
                            memori2 = 2
                        ElseIf bunsuub.Substring(ch, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, bunsuupm, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, bunsuupm, yy - 4)
                            bunsuupm = bunsuupm + 14
                        ElseIf bunsuub.Substring(ch, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, bunsuupm + 4, yy - 12)
                            bunsuupm = bunsuupm + 10
                        ElseIf bunsuub.Substring(ch, 1) >= "a" And bunsuub.Substring(ch, 1) <= "z" Then
                            g3.DrawString(bunsuub.Substring(ch, 1), fonttype3, Brushes.Black, bunsuupm, yy - 12 - 5 + 2)
                            bunsuupm = bunsuupm + 14
                        Else
                            g3.DrawString(bunsuub.Substring(ch, 1), fonttype1, Brushes.Black, bunsuupm, yy - 12)
                            bunsuupm = bunsuupm + 14
                        End If
                        If bunsuupp = 6 Then

                            If bunsuub.Substring(ch, 1) = "+" Or bunsuub.Substring(ch, 1) = "-" Then
                                bunsuupmon = bunsuupm + 5 - 14 ' '-5が関わる場所
                            End If
                        End If
                    Next

                    ' Overline end as in gyou2. It stops before the last + or − after √ when that
                    ' lies inside the numerator, and otherwise runs 5 px past it.
                    If bunsuupp = 6 Then
                        bunsuux = bunsuupm + 5 ''下線の終点をきめる
                        If bunsuux > bunsuupmon And bunsuupmon > 0 Then ''下線の終点をきめる
                            g3.DrawLine(pen1b, memori, yy - 11, bunsuupmon, yy - 11)
                        Else
                            g3.DrawLine(pen1b, memori, yy - 11, bunsuux, yy - 11)
                        End If

                    End If


                    For ch = 0 To bunsuus.Length - 1
                        If bunsuus.Substring(ch, 1) >= "a" And bunsuus.Substring(ch, 1) <= "z" Then
                            g3.DrawString(bunsuus.Substring(ch, 1), fonttype3, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bunsuus.Substring(ch, 1), fonttype1, Brushes.Black, xx + ssu + 5 + bunsuupdm + memori2 + 15 * ch, 23 + yy - 12)
                        End If
                    Next
                    ' Bar at 14 px per numerator character plus bunsuupp. On the 300 px-wide img3,
                    ' long fractions near the right edge are clipped.
                    bunsuudm = (bunsuub.ToString.Length * 14) + 5  'タテの長さ
                    g3.DrawLine(pen1b, xx + ssu + 5, 25 + yy - 12, xx + ssu + bunsuudm + 7 + bunsuupp, 25 + yy - 12)
                    ssu = ssu + bunsuudm + 7 + 5 + bunsuupp - 5
                    spu = spu + bunsuub.ToString.Length + 1
                End If
            Else

                ' Width from LenB as in gyou2: 14 px for one Shift_JIS byte, 28 px otherwise, and
                ' 12 px for °.
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ssu, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ssu = ssu + 14
                    spu = spu + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ssu = ssu + 12
                    Else
                        ssu = ssu + 28
                    End If
                    spu = spu + 2
                End If
            End If

            ' Same wrap rule as gyou2: 2 × su units or 27 × su px, with 。，, ｡ kept on the line
            ' they follow.
            If spu >= su * 2 Or ssu > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ssu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ccc = ssu
                spu = 0
                yy = yy + gyoukan
                ssu = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole worksheet image from Form21's state. In order: the font set, the data
    ''' arrays, the titles, the optional name box, then the layout chosen by moniti(1). The question
    ''' half is drawn at offset 0 and the answer half at y7 = 1040. The image reaches PictureBox1
    ''' only at the end.
    ''' </summary>
    Private Sub Form24_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Form21.RadioButton1 selects the bold quartet. fonttype1–4 must be set here, before any
        ' gyou2 call below.
        If Form21.RadioButton1.Checked Then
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

        ' Copies indices 0–100 only, so mondai's slots 101–120 stay Nothing. moniti is copied by
        ' value, so the moniti(1) rewrite below does not change Form21's array.
        For i = 0 To 100
            mondai(i) = Form21.mondai(i)
            moniti(i) = Form21.moniti(i)
            monstkota(i) = Form21.monstkota(i)
            monkotas(i) = Form21.monkotas(i)
        Next


        ' img starts fully transparent, so this fill gives the page its white background before
        ' anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        '1列目


        If Form21.RadioButton40.Checked Then
            ' RadioButton40 selects a 小テスト title with TextBox1's text at x = 190. Otherwise
            ' TextBox2's text is drawn alone at x = 100.
            g.DrawString("小テスト" + Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        If Form21.RadioButton3.Checked Then
            ' RadioButton3 adds the class, number and name line inside a 550×60 box at the top
            ' right.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' y7 is the vertical offset of the answer half, and bai7 is the indent of answer lines
        ' under each problem.
        Dim y7 As Integer = 1040
        Dim bai7 As Integer = 70

        '2列目

        If Form21.RadioButton40.Checked Then
            ' The answer half repeats the title with 解答 appended, at the same x, moved down by y7.
            g.DrawString("小テスト" + Form21.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + y7)
        Else
            g.DrawString(Form21.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + y7)
        End If

        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + y7)
            g.DrawRectangle(pen1b, 740, 30 + y7, 550, 60)
        End If
        ' Layout 2 is drawn exactly as layout 1. This rewrites only the local copy.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        If moniti(1) = 1 Then
            ' Layout 1 question half. mondai(0) is the heading, wrapping at 20. Problems
            ' mondai(7)–(10) follow, numbered with full-width digits, in a 2×2 grid: odd i at x =
            ' 0 and even i at x = 650. Both y formulas give rows at 180 and 560; for example, i =
            ' 3 gives 190·3 + 190 − 190 − 10 = 560 and i = 4 gives 190·4 − 190 − 10 = 560.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")  " & mondai(i + 6), 30)
                Else
                    gyou2(0, 190 * i + 190 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")  " & mondai(i + 6), 30)
                End If
            Next
        End If

        If moniti(1) = 1 Then
            ' Layout 1 answer half. The same problems wrap at 35 instead of 30. Up to three lines
            ' "=" + monstkota(i + 6), (i + 16) and (i + 26) follow, 50 px apart, indented by bai7
            ' = 70. An empty entry is skipped but keeps its slot, so later lines do not move up.
            gyou2(0, 90 + y7, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")  " & mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(bai7 + 650, 190 * i + y7 - 190 - 10 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(bai7 + 650, 190 * i + y7 + 50 - 190 - 10 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(bai7 + 650, 190 * i + y7 + 100 - 190 - 10 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If

                Else
                    gyou2(0, 190 * i + 190 + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")  " & mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(bai7, 190 * i + 190 + y7 - 190 - 10 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(bai7, 190 * i + 190 + y7 + 50 - 190 - 10 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(bai7, 190 * i + 190 + y7 + 100 - 190 - 10 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If
                End If
            Next
        End If

        If moniti(1) = 3 Then
            ' Layout 3 question half uses the same grid and wrap width as layout 1.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")  " & mondai(i + 6), 30)
                Else
                    gyou2(0, 190 * i + 190 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")  " & mondai(i + 6), 30)
                End If
            Next
        End If
        If moniti(1) = 3 Then

            ' Layout 3 answer half. With bai7 = 300, a working column sits right of each problem.
            ' monkotas(i + 6) is at +100 px, then monstkota entries from i + 46 upward every 30 px
            ' down, indented 43 to 210 px. "=" + monkotas(i + 6) repeats under the problem at +50.
            bai7 = 300
            For i = 1 To 4

                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & mondai(i + 6), 35)
                    gyou2(bai7 + 650 + 100, 190 * i + y7 - 190 - 10, monkotas(i + 6), 35)
                    gyou2(bai7 + 650 + 43, 190 * i + y7 - 190 - 10 + 30, monstkota(i + 40 + 6), 35)
                    gyou2(bai7 + 650 + 100, 190 * i + y7 - 190 - 10 + 60, monstkota(i + 50 + 6), 35)
                    gyou2(bai7 + 650 + 150, 190 * i + y7 - 190 - 10 + 90, monstkota(i + 60 + 6), 35)
                    gyou2(bai7 + 650 + 150, 190 * i + y7 - 190 - 10 + 120, monstkota(i + 70 + 6), 35)
                    gyou2(bai7 + 650 + 210, 190 * i + y7 - 190 - 10 + 150, monstkota(i + 80 + 6), 35)
                    gyou2(bai7 + 650 + 210, 190 * i + y7 - 190 - 10 + 180, monstkota(i + 80 + 6), 35)

                    ' 2 px rules separate the column's steps at +40, +100 and +160 px below the
                    ' problem's y. All end at the column's x + 300.
                    g.DrawLine(pen2b, bai7 + 650 + 100 - 9, 190 * i + y7 - 190 - 10 + 0000 + 40, bai7 + 650 + 300, 190 * i + y7 - 190 - 10 + 0000 + 40)

                    ''2本線
                    g.DrawLine(pen2b, bai7 + 650 + 100 - 9 + 2, 190 * i + y7 - 190 - 10 + 50 + 50, bai7 + 650 + 300, 190 * i + y7 - 190 - 10 + 50 + 50)
                    g.DrawLine(pen2b, bai7 + 650 + 100 + 50, 190 * i + y7 - 190 - 10 + 50 + 110, bai7 + 650 + 300, 190 * i + y7 - 190 - 10 + 50 + 110)
                    '下線

                    gyou2(720, 190 * i + y7 - 190 - 10 + 50, "=" + monkotas(i + 6), 35)

                Else
                    gyou2(0, 190 * i + 190 + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & mondai(i + 6), 35)
                    gyou2(bai7 + 100, 190 * i + 190 + y7 - 190 - 10, monkotas(i + 6), 35)
                    gyou2(bai7 + 43, 190 * i + 190 + y7 - 190 - 10 + 30, monstkota(i + 40 + 6), 35)
                    gyou2(bai7 + 100, 190 * i + 190 + y7 - 190 - 10 + 60, monstkota(i + 50 + 6), 35)
                    gyou2(bai7 + 150, 190 * i + 190 + y7 - 190 - 10 + 90, monstkota(i + 60 + 6), 35)
                    gyou2(bai7 + 150, 190 * i + 190 + y7 - 190 - 10 + 120, monstkota(i + 70 + 6), 35)
                    gyou2(bai7 + 210, 190 * i + 190 + y7 - 190 - 10 + 150, monstkota(i + 80 + 6), 35)
                    gyou2(bai7 + 210, 190 * i + 190 + y7 - 190 - 10 + 180, monstkota(i + 80 + 6), 35)

                    g.DrawLine(pen2b, bai7 + 100 - 9, 190 * i + 190 + y7 - 190 - 10 + 0000 + 40, bai7 + 300, 190 * i + 190 + y7 - 190 - 10 + 0000 + 40)

                    ''2本線
                    g.DrawLine(pen2b, bai7 + 100 - 9, 190 * i + 190 + y7 - 190 - 10 + 50 + 50, bai7 + 300, 190 * i + 190 + y7 - 190 - 10 + 50 + 50)
                    g.DrawLine(pen2b, bai7 + 100 + 50, 190 * i + 190 + y7 - 190 - 10 + 50 + 110, bai7 + 300, 190 * i + 190 + y7 - 190 - 10 + 50 + 110)
                    '下線

                    gyou2(70, 190 * i + 190 + y7 - 190 - 10 + 50, "=" + monkotas(i + 6), 35)

                End If
            Next
        End If


        ' Layout 4 uses its own offsets. y7 and bai7 are reset to 0 for the question half, and y7
        ' goes back to 1040 for the answer half.
        y7 = 0
        bai7 = 0
        Dim hiragana As Integer
        Dim kaisetu As String
        Dim syugotyanneb As String
        Dim syugotyanneb2 As String
        Dim taitolb As String
        Dim ssu As Integer

        ' moniti(10) = 3 lengthens each layout-4 line by 30 px, from 180 to 210.
        If (moniti(10) = 3) Then
            hiragana = 30
        Else
            hiragana = 0
        End If


        If moniti(1) = 4 Then
            ' Layout 4 question half. Each problem is drawn with its number at 35 and its three
            ' parts at 15, which wraps at 30 units or 405 px.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4


                syugotyanneb = ""
                syugotyanneb2 = ""
                taitolb = ""

                kaisetu = (mondai(i + 6))
                ' Each mondai entry must contain at least two backslashes. With fewer, IndexOf
                ' returns −1 and Substring(0, −1) throws. For example, "a\b\c" splits into
                ' syugotyanneb = "a", syugotyanneb2 = "b" and taitolb = "c"; a third backslash
                ' stays inside taitolb.
                ssu = kaisetu.IndexOf("\")
                syugotyanneb = kaisetu.Substring(0, ssu)
                kaisetu = kaisetu.Substring(ssu + 1)
                ssu = kaisetu.IndexOf("\")
                syugotyanneb2 = kaisetu.Substring(0, ssu)
                taitolb = kaisetu.Substring(ssu + 1)

                If i Mod 2 = 0 Then
                    ' The first part is drawn at +140 px on the problem's row, the middle part at
                    ' +100 px one 30 px step lower, and the rest at +140 px on that lower step. A
                    ' line runs 72 px down, 180 + hiragana px long.
                    gyou2(650 + bai7, 190 * i + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(650 + bai7 + 100, 190 * i + y7 - 190 - 10 + 30, syugotyanneb2, 15)
                    gyou2(650 + bai7 + 100 + 40, 190 * i + y7 - 190 - 10, syugotyanneb, 15)
                    gyou2(650 + bai7 + 100 + 40, 190 * i + y7 - 190 - 10 + 30, taitolb, 15)
                    g.DrawLine(pen1b, 650 + bai7 + 100, 190 * i + y7 - 190 - 10 + 72, 650 + bai7 + 100 + 180 + hiragana, 190 * i + y7 - 190 - 10 + 72)
                Else
                    gyou2(0 + bai7, 190 * i + 190 + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(100 + bai7, 190 * i + 190 - 190 - 10 + y7 + 30, syugotyanneb2, 15)
                    gyou2(100 + bai7 + 40, 190 * i + 190 - 190 - 10 + y7, syugotyanneb, 15)
                    gyou2(100 + bai7 + 40, 190 * i + 190 - 190 - 10 + y7 + 30, taitolb, 15)
                    g.DrawLine(pen1b, 100 + bai7, 190 * i + 190 - 190 - 10 + y7 + 72, 100 + bai7 + 180 + hiragana, 190 * i + 190 - 190 - 10 + y7 + 72)
                End If
            Next
        End If

        y7 = 1040
        bai7 = 0

        ' Layout 4 answer half repeats the same split and positions. It adds monkotas(i + 6) at
        ' +140 px and 60 px down, which gyou2 moves a further 12 px to the height of the line.
        If moniti(1) = 4 Then
            gyou2(0, 90 + y7, mondai(0), 20)
            For i = 1 To 4


                syugotyanneb = ""
                syugotyanneb2 = ""
                taitolb = ""

                kaisetu = mondai(i + 6)
                ssu = kaisetu.IndexOf("\")
                syugotyanneb = kaisetu.Substring(0, ssu)
                kaisetu = kaisetu.Substring(ssu + 1)
                ssu = kaisetu.IndexOf("\")
                syugotyanneb2 = kaisetu.Substring(0, ssu)
                taitolb = kaisetu.Substring(ssu + 1)

                If i Mod 2 = 0 Then
                    gyou2(650 + bai7, 190 * i + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(650 + bai7 + 100, 190 * i + y7 - 190 - 10 + 30, syugotyanneb2, 15)
                    gyou2(650 + bai7 + 100 + 40, 190 * i + y7 - 190 - 10, syugotyanneb, 15)
                    gyou2(650 + bai7 + 100 + 40, 190 * i + y7 - 190 - 10 + 30, taitolb, 15)
                    g.DrawLine(pen1b, 650 + bai7 + 100, 190 * i + y7 - 190 - 10 + 72, 650 + bai7 + 100 + 180 + hiragana, 190 * i + y7 - 190 - 10 + 72)
                    gyou2(650 + bai7 + 100 + 40, 190 * i + y7 - 190 - 10 + 60, monkotas(i + 6), 15)

                Else
                    gyou2(0 + bai7, 190 * i + 190 + y7 - 190 - 10, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(100 + bai7, 190 * i + 190 - 190 - 10 + y7 + 30, syugotyanneb2, 15)
                    gyou2(100 + bai7 + 40, 190 * i + 190 - 190 - 10 + y7, syugotyanneb, 15)
                    gyou2(100 + bai7 + 40, 190 * i + 190 - 190 - 10 + y7 + 30, taitolb, 15)
                    g.DrawLine(pen1b, 100 + bai7, 190 * i + 190 - 190 - 10 + y7 + 72, 100 + bai7 + 180 + hiragana, 190 * i + 190 - 190 - 10 + y7 + 72)
                    gyou2(100 + bai7 + 40, 190 * i + 190 - 190 - 10 + y7 + 60, monkotas(i + 6), 15)

                End If
            Next
        End If

        ' PictureBox1 receives img itself. pd_PrintPage and PictureBox1_Click both read this
        ' image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the picture on the clipboard. SetDataObject with copy =
    ''' True keeps the data available after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = _
        MessageBox.Show("クリックボードにコピーしますか？", "", _
        MessageBoxButtons.YesNo, _
        MessageBoxIcon.Information)

        If result = Windows.Forms.DialogResult.Yes Then
            Dim pb As PictureBox = PictureBox1
            If Not pb.Image Is Nothing Then
                Clipboard.SetDataObject(pb.Image, True)
            End If
            pb = Nothing

            System.Windows.Forms.MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
