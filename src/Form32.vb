Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Text

''' <summary>
''' Draws the quiz and its answer key onto one 1310 by 1950 bitmap. The questions fill the top part
''' and the answers start 1040 px lower. The form shows that bitmap, prints it and copies it to the
''' clipboard.
''' </summary>
Public Class Form32

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1950)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet itself. It is cleared to white, drawn on in Form32_Load and then shown by
    ''' PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1950)
    ''' <summary>
    ''' Every gyou2 stroke and every drawing call in Form32_Load goes through g, so all of it lands
    ''' on img. gkakko also reaches this Graphics through Me.g.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' kakko and gyou23 draw through g3 onto this 300 by 600 bitmap, not onto the sheet img. Their
    ''' results therefore stay apart from what PictureBox1 shows, prints and copies.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Sizes are in points. fntc is used only for the stretched brace in kakko and gkakko.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' Regular 20-point face. It becomes fonttype1 when the bold option is off, and it is always
    ''' the face of the √ sign that opens an &amp;…&amp; run in gyou2 and gyou23, whatever the bold
    ''' setting.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Bold 20-point face, taken as fonttype1 when Form31.RadioButton1 is checked. Every plain
    ''' character, bracket glyph and fraction digit then comes out bold.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' 40-point title faces. fonttype4 takes this regular one or the bold one on the next line, and
    ''' only the two title lines of the sheet use fonttype4.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Italic 20-point face used by $…$ runs in both gyou2 and gyou23. It is fixed, so $ runs do
    ''' not follow the bold option.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' 26-point face drawn into the 30 by 60 scratch cell of kakko and gkakko. At this size the
    ''' brace fills most of that cell before it is stretched to height bai.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic 22-point face for single Latin letters. It is fonttype3 when bold is off. In gyou23
    ''' it is also always used for letters inside a root, whatever the bold setting.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Bold italic counterpart, taken as fonttype3 when the bold option is on.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' 12-point face for the small digits: exponents, the inline 3 and 4, and the 2 drawn for ^. It
    ''' is fonttype2 when bold is off, and the ^ inside an &amp;…&amp; root always uses it.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' Bold 12-point face, taken as fonttype2 when the bold option is on.
    ''' </summary>
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws fraction bars, root overlines and vector arcs. pen2b draws the two rules in the
    ''' mode 3 answers.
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
    ''' Filled from Form31 in Form32_Load, indexes 0 to 100 only. moniti(1) picks the layout mode
    ''' and moniti(10) the answer offset. mondai(0) is the heading and mondai(1..10) the problems.
    ''' monstkota holds answer lines at i, i + 10, i + 20 and, in mode 3, at i + 40 to i + 70.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' monkotas(i) is the final answer for problem i. Modes 3 and 4 draw it on the answer half, and
    ''' mode 3 also draws it again behind an "=".
    ''' </summary>
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set in Form32_Load from Form31.RadioButton1: the bold faces when it is checked, the regular
    ''' ones otherwise. gyou2 and gyou23 draw with these.
    ''' </summary>
    Dim fonttype1 As Font
    ''' <summary>
    ''' fonttype2 carries the small exponent and subscript digits (Ò, Ó, ~, ¡, ^ and ^ inside
    ''' fractions).
    ''' </summary>
    Dim fonttype2 As Font
    ''' <summary>
    ''' fonttype3 carries single Latin letters in running text, numerators and denominators.
    ''' </summary>
    Dim fonttype3 As Font
    ''' <summary>
    ''' fonttype4 is used only for the titles of the question half and the answer half.
    ''' </summary>
    Dim fonttype4 As Font

    ''' <summary>
    ''' Byte count of the text in Shift_JIS. It is 1 for a half-width character and 2 for a
    ''' full-width one. Example: "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up on every call. gyou2 and gyou23 call this once for each plain
        ' character they place, and compare the byte count with the character count to choose a 14
        ' px or a 28 px advance.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Last iLength characters, or the whole string when it is shorter. A negative iLength makes
    ''' Substring throw.
    ''' </summary>
    Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Example: sRight("abcde", 2) takes Substring(3) and gives "de". sRight("ab", 5) fails the
        ' test and returns "ab" unchanged. A length equal to the string's length returns the whole
        ' string through Substring(0).
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' First iLength characters, or the whole string when it is shorter. A negative iLength makes
    ''' Substring throw.
    ''' </summary>
    Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Example: sLeft("abcde", 2) gives "ab" and sLeft("ab", 5) returns "ab". A zero length
        ' gives "" from Substring(0, 0).
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function


    ''' <summary>
    ''' The print dialog comes first, then page setup. Cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷
        'プリントドキュメントオブジェクトを作成 
        Dim pd As New System.Drawing.Printing.PrintDocument()
        'PrintPageイベントハンドラを追加 
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
        'PrintDialogオブジェクトの作成 
        Dim dlg As New PrintDialog()
        ' With Document set, the printer and copy count chosen in the print dialog are written
        ' into pd.PrinterSettings, which pd.Print then uses.
        dlg.Document = pd
        'PageSetupDialogオブジェクトの作成 
        Dim dlg2 As New PageSetupDialog()
        ' Assigning Document makes dlg2.PageSettings the document's default page settings, so the
        ' margins set below reach pd. This assignment must come before them.
        dlg2.Document = pd
        ' EnableMetric lets the page setup dialog show the margins in millimetres on a metric
        ' system. The values stored in PageSettings stay in hundredths of an inch.
        dlg2.EnableMetric = True
        '上下左右の余白をデフォルトにする 
        dlg2.PageSettings.Margins.Top = 150
        dlg2.PageSettings.Margins.Bottom = 150
        dlg2.PageSettings.Margins.Right = 150
        dlg2.PageSettings.Margins.Left = 150
        'ダイアログを表示する 
        If dlg.ShowDialog() = DialogResult.OK Then
            ' The page setup dialog opens only after the print dialog returns OK, and it starts
            ' from the 150 margins set above. The user can still change them before printing.
            If dlg2.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage once for this document, because pd_PrintPage sets
                ' HasMorePages to False on its first call.
                pd.Print()
            End If
        End If
        ' The dialogs and the document are disposed on every path, whether printing happened or
        ' either dialog was cancelled.
        dlg2.Dispose()
        dlg.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' This handler is attached to a new PrintDocument on each Button1 click, so it runs only for
    ''' that print job.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        ' MarginBounds is the page minus the margins from the page setup dialog, in the printer's
        ' default unit of hundredths of an inch. The sheet image is scaled into it.
        Dim rect As Rectangle = e.MarginBounds
        ' The whole sheet is stretched into the margin rectangle without keeping its shape. On A4
        ' that rectangle is 527 by 869, against a 1310 by 1950 bitmap. PictureBox1.Image is set
        ' only at the end of Form32_Load.
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        ' The question half and the answer half always print together on one page.
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a "{" into a 30 by 60 bitmap and stretches it onto g3 to height bai. The -10 and -13
    ''' offsets line up the glyph's left edge and top with (xx, yy).
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' A fresh 30 by 60 scratch bitmap on each call keeps one brace's pixels from mixing with
        ' the next.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        ' The scratch cell is filled white, so the stretched copy paints a white 30 by bai
        ' rectangle as well as the brace and covers anything already drawn there on g3.
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Width stays 30 while height becomes bai. Example: bai = 120 doubles the 60 px cell
        ' vertically, and the glyph grows twice as tall but no wider.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        ' The scratch Graphics and bitmap are disposed at once. DrawImage has already copied the
        ' pixels to the target.
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same steps as kakko, but the stretched brace goes onto the sheet itself through the field g
    ''' instead of onto img3.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Me.g is needed because the local g above hides the field. Without it the brace would
        ' land on the scratch bitmap.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Draws one marked-up string st on g at (xx, yy), wrapping every su * 2 half-width units.
    ''' Single characters (Ò, Ó, ~, ¡, ^, Í, Ì, Ú, Ù, Æ) draw a symbol. Paired markers enclose a
    ''' run: $…$ (italic, wide), @…@ (plain text), ¢…¢ (arc over the text), &amp;…&amp; (root),
    ''' #…/…# (fraction). fonttype1 to fonttype3 must be set before any call.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' gy is the scratch cell for the tall brackets Í, Ì, Ú and Ù. It is made once per call and
        ' reused for every bracket in st, and it is disposed at the end.
        Dim gy As New Bitmap(50, 100)
        Dim gg As Graphics = Graphics.FromImage(gy)
        ' minus starts False on every call, so a Þ, ß or á in one string never carries over to the
        ' next gyou2 call.
        Dim minus As Boolean = False
        ' Wrapped lines are 40 px apart.
        Dim kankaku As Integer = 40
        ' All drawing is placed 12 px below the given top. Raised marks use negative offsets from
        ' this line.
        yy = 12 + yy
        ' niti is the pen's x offset from xx in pixels on the current line. Every branch adds its
        ' advance here, and a wrap sets it back to 0.
        Dim niti As Integer = 0
        ' suu counts half-width units on the current line. It feeds the wrap test together with
        ' niti.
        Dim suu As Integer = 0
        Dim keisan As Integer
        ' iti is the absolute x of the next numerator character inside a fraction. It starts 5 px
        ' right of the pen, where the bar also starts.
        Dim iti As Integer
        ' start holds the index of a closing marker, of the "/" or of the closing "#" while a run
        ' or fraction is cut out of st.
        Dim start As Integer
        ' gyousya holds the text between a pair of markers. gyoubun holds the spaces appended in
        ' its place, so that later passes still find characters.
        Dim gyousya, gyoubun As String
        ' tmp1 and tmp2 are a fraction's numerator and denominator. In an &…& run tmp1 is also a
        ' copy of the radicand that shrinks one character per inner pass.
        Dim tmp1, tmp2 As String
        ' hhh is the centring shift between numerator and denominator. lll and llr mark where a
        ' numerator root's overline starts and how many characters it spans. maxhhh adds 2 px to
        ' the denominator shift when the numerator holds a root.
        Dim hhh, lll, llr, maxhhh As Integer
        ' start2 becomes 6 once a numerator holds √. kaijo is where that root's overline starts,
        ' kaisuu is where the numerator ends, shita is the spot recorded after the last sign past
        ' the √, and hibikisuu is the bar length.
        Dim start2, kaijo, kaisuu, shita, hibikisuu As Integer
        ' The pass count is fixed by the length st has on entry, because For evaluates its limit
        ' once. Each pass reads the head of st, and the Remove at the end of the pass moves to the
        ' next character.
        For i As Integer = 1 To st.Length
            ' Þ and Ý only switch the minus flag, and nothing is drawn for them. The flag changes
            ' only the height of fraction denominators.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ' Þ sets the flag for every later fraction in this call, until a Ý clears it.
                minus = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    minus = False
                Else
                    If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                        ' Letters are set in fonttype3, the italic Times face, 4 px higher than
                        ' other text. m and w advance 22 px and other letters 15 px.
                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + niti, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            niti = niti + 22
                        Else
                            niti = niti + 15
                        End If
                        suu = suu + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                            ' Paired-marker runs work like this: drop the opening marker, pad with
                            ' 3 spaces, cut the text up to the closing marker, then pad again by
                            ' its length + 2. Example: "$AB$cd" takes 6 passes: one draws AB, then
                            ' c, then d, and the last three meet padding spaces.
                            st = st.Remove(0, 1) & "   "
                            ' A run needs its closing $. Without one IndexOf gives -1, and Left
                            ' with a negative length throws.
                            start = st.IndexOf("$")
                            ' gyousya is the run text. For "$AB$cd" it is "AB".
                            gyousya = Microsoft.VisualBasic.Left(st, start)
                            gyoubun = ""
                            ' The padding is the run length + 2, so "AB" adds 4 spaces. Passes
                            ' spent on the run's own characters then land on spaces near the end
                            ' instead of cutting st short.
                            For j As Integer = 1 To gyousya.Length + 2
                                gyoubun = gyoubun + " "
                            Next
                            ' Cutting start characters leaves the closing $ at the head of st, so
                            ' the Remove at the end of this pass drops it and the next pass reads
                            ' the text after the run.
                            st = st.Remove(0, start) & gyoubun
                            ' The whole run is drawn as one string, 3 px right of the pen and on
                            ' the normal line, not raised like single letters.
                            g.DrawString(gyousya, fnti, Brushes.Black, xx + niti + 3, yy)
                            ' $-runs advance 32 px per character, the width of full-width text in
                            ' fnti. suu grows by only one unit per character.
                            niti = niti + gyousya.Length * 32
                            suu = suu + gyousya.Length
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent. ~ and ¡
                                ' draw a small 3 or 4 on the line itself.
                                g.DrawString("2", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                                niti = niti + 12
                                suu = suu + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                    ' Same as Ò but with a 3. The 12 px raise puts it at exponent
                                    ' height above the normal line.
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                                    niti = niti + 12
                                    suu = suu + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                        ' ~ draws the small 3 on the line itself, not raised.
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + niti + 3, yy)
                                        niti = niti + 12
                                        suu = suu + 1
                                    Else

                                        If Microsoft.VisualBasic.Left(st, 1) = "¡" Then    '４ｎ
                                            ' Same as ~ but with a small 4.
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + niti + 3, yy)
                                            niti = niti + 12
                                            suu = suu + 1
                                        Else
                                            ' Í, Ì, Ú and Ù draw tall brackets. The glyph is drawn
                                            ' into the 50 by 100 scratch bitmap gy and stretched
                                            ' to 50 by 200, twice its height, so it can span a
                                            ' fraction.
                                            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                                ' Only the top 50 by 35 of gy is cleared to white,
                                                ' and that patch also doubles when stretched. Each
                                                ' bracket therefore paints a 50 by 70 white block at
                                                ' its spot, hiding anything drawn there earlier.
                                                gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' The horizontal scale is 1 (50 to 50), so a glyph
                                                ' drawn at x -7 in the cell lands at pen + 5 - 7, 2
                                                ' px left of the pen. Only its height is doubled.
                                                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)      '(
                                                ' The stretched copy starts 12 px above the shifted
                                                ' yy, so the doubled bracket reaches above the text
                                                ' row and down past where a fraction's denominator
                                                ' sits.
                                                g.DrawImage(gy, xx + niti + 5, yy - 12, 50, 200)
                                                niti = niti + 11
                                                suu = suu + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then     ')
                                                    gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    ' The closing glyph is drawn at -4 in the cell and
                                                    ' placed at pen + 3, so it lands 1 px left of the
                                                    ' pen, matching the ( offset.
                                                    gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(gy, xx + niti + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 12 px and opening ones 11
                                                    ' px, so the bracket sits close to the text it
                                                    ' encloses.
                                                    niti = niti + 14 - 5 + 3
                                                    suu = suu + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                        gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        ' { uses the same offsets and advance as the opening
                                                        ' round bracket, so a brace and a bracket built from
                                                        ' the same text line up alike.
                                                        gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(gy, xx + niti + 5, yy - 12, 50, 200)
                                                        niti = niti + 11
                                                        suu = suu + 1
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                            gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            ' } uses the same offsets and advance as the closing
                                                            ' round bracket.
                                                            gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(gy, xx + niti + 3, yy - 12, 50, 200)
                                                            niti = niti + 14 - 5 + 3
                                                            suu = suu + 1
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "&" Then     '根号
                                                                ' The opening & is dropped and 3 spaces are
                                                                ' appended, as for the other paired markers, before
                                                                ' the closing & is searched for. A missing closing &
                                                                ' makes Left throw.
                                                                st = st.Remove(0, 1) & "   "
                                                                start = st.IndexOf("&")                         'gyousya は根号の中の部分
                                                                gyousya = Microsoft.VisualBasic.Left(st, start)
                                                                gyoubun = ""
                                                                For j As Integer = 1 To gyousya.Length + 2
                                                                    gyoubun = gyoubun + " "
                                                                Next
                                                                ' Same padding rule as the $ run. gyousya holds the
                                                                ' text under the root sign.
                                                                st = st.Remove(0, start) & gyoubun
                                                                ' The √ is drawn in fnt, not fonttype1, so the sign
                                                                ' stays regular weight even when the bold option is
                                                                ' on. Its contents still follow fonttype1 and
                                                                ' fonttype3.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + niti + 3, yy)
                                                                ' The 19 px advance clears the sign before the first
                                                                ' character under it is drawn.
                                                                niti = niti + 19
                                                                suu = suu + 1

                                                                ' Root contents are drawn one character at a time.
                                                                ' Letters advance 18 px, "^" draws a small 2 and
                                                                ' advances 10, and characters from ' to 9 in ASCII
                                                                ' order (signs and digits) advance 15. Anything else
                                                                ' advances 23.
                                                                tmp1 = gyousya
                                                                ' The inner loop walks the copy tmp1, so st, which
                                                                ' already has the run cut out, is left alone. Each
                                                                ' inner pass places one radicand character.
                                                                For j As Integer = 1 To gyousya.Length
                                                                    If Microsoft.VisualBasic.Left(tmp1, 1) >= "a" And Microsoft.VisualBasic.Left(tmp1, i) < "{" Then
                                                                        g.DrawString(Microsoft.VisualBasic.Left(tmp1, 1), fonttype3, Brushes.Black, xx + niti, yy - 6 + 3)
                                                                        If Microsoft.VisualBasic.Left(tmp1, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                            niti = niti + 18
                                                                        Else
                                                                            niti = niti + 18
                                                                        End If
                                                                        suu = suu + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(tmp1, 1) = "^" Then
                                                                            ' A ^ inside a root draws its small 2 in fntt on the
                                                                            ' normal line, whatever the bold setting, and
                                                                            ' advances 10 px.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + niti, yy)
                                                                            niti = niti + 10
                                                                            suu = suu + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(tmp1, 1) >= "'" And Microsoft.VisualBasic.Left(tmp1, 1) < ":" Then     '分数記号
                                                                                ' Signs and digits sit 1 px lower than plain text
                                                                                ' (yy - 6 + 7 = yy + 1), just under the overline
                                                                                ' drawn at yy + 1 after the loop.
                                                                                g.DrawString(Microsoft.VisualBasic.Left(tmp1, 1), fonttype1, Brushes.Black, xx + niti, yy - 6 + 7)
                                                                                niti = niti + 15
                                                                                suu = suu + 1
                                                                            Else
                                                                                ' Other characters under the root take the wider 23
                                                                                ' px advance, enough for a full-width glyph.
                                                                                g.DrawString(Microsoft.VisualBasic.Left(tmp1, 1), fonttype1, Brushes.Black, xx + niti, yy - 6 + 7)
                                                                                niti = niti + 23
                                                                                suu = suu + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' Dropping tmp1's head makes Left(tmp1, 1) the next
                                                                    ' radicand character on the following inner pass.
                                                                    tmp1 = tmp1.Remove(0, 1)
                                                                Next
                                                                ' The overline is sized at 16 px per character, not
                                                                ' by the advances above. For a single digit it
                                                                ' starts 6 px left of the pen and ends 5 px right of
                                                                ' it.
                                                                g.DrawLine(pen1b, xx + niti - gyousya.Length * 16 + 10, yy + 1, xx + niti + 5, yy + 1)
                                                            Else
                                                                ' @…@ draws the run as one string in fonttype1 and
                                                                ' advances 16 px per character.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "@" Then    '文字のみ
                                                                    ' The same cut-and-pad steps as the $ run. After
                                                                    ' them, the closing @ is at the head of st and the
                                                                    ' end-of-pass Remove drops it.
                                                                    st = st.Remove(0, 1) & "   "
                                                                    start = st.IndexOf("@")
                                                                    gyousya = Microsoft.VisualBasic.Left(st, start)
                                                                    gyoubun = ""
                                                                    For j As Integer = 1 To gyousya.Length + 2
                                                                        gyoubun = gyoubun + " "
                                                                    Next
                                                                    st = st.Remove(0, start) & gyoubun
                                                                    ' Unlike $ runs, @ text follows the bold option
                                                                    ' through fonttype1. It is drawn 3 px right of the
                                                                    ' pen on the normal line.
                                                                    g.DrawString(gyousya, fonttype1, Brushes.Black, xx + niti + 3, yy)
                                                                    ' The advance is 16 px and one unit per character,
                                                                    ' whatever each character's width.
                                                                    niti = niti + gyousya.Length * 16
                                                                    suu = suu + gyousya.Length
                                                                Else
                                                                    ' ¢…¢ draws the run with an arc over it. The arc is
                                                                    ' 24 px wide for exactly two characters and 36 px
                                                                    ' otherwise.
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "¢" Then     'ベクトル記号
                                                                        ' ¢ runs use the same cut-and-pad steps, so a
                                                                        ' missing closing ¢ makes Left throw.
                                                                        st = st.Remove(0, 1) & "   "
                                                                        start = st.IndexOf("¢")
                                                                        gyousya = Microsoft.VisualBasic.Left(st, start)
                                                                        gyoubun = ""
                                                                        For j As Integer = 1 To gyousya.Length + 2
                                                                            gyoubun = gyoubun + " "
                                                                        Next
                                                                        st = st.Remove(0, start) & gyoubun
                                                                        g.DrawString(gyousya, fonttype1, Brushes.Black, xx + niti + 3, yy)
                                                                        If gyousya.Length = 2 Then
                                                                            ' The arc's bounding box starts 8 px right of the
                                                                            ' pen and 2 px above yy and is 10 px tall. The sweep
                                                                            ' from 185° through 170° traces its upper half, a
                                                                            ' cap over the letters.
                                                                            g.DrawArc(pen1b, xx + niti + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + niti + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        ' 16 px per character, the same advance as an @ run.
                                                                        niti = niti + gyousya.Length * 16
                                                                        suu = suu + gyousya.Length
                                                                    Else
                                                                        ' Æ stacks + over - in one 17 px cell.
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then     '+ーの集合記号
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + niti + 3, yy - 2)
                                                                            ' The minus is drawn 10 px below the plus in the
                                                                            ' same column, so together they read as a stacked
                                                                            ' sign.
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + niti + 3, yy + 8)
                                                                            niti = niti + 17
                                                                            suu = suu + 1
                                                                        Else
                                                                            ' "^" draws a small 2 on the line, not raised. Ò is
                                                                            ' the raised form.
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                                ' The small 2 sits on the line and advances 12 px,
                                                                                ' like ~ and ¡.
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + niti + 3, yy)
                                                                                niti = niti + 12
                                                                                suu = suu + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                                                                                    niti = niti + 12
                                                                                    suu = suu + 1
                                                                                Else
                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                                                                                        niti = niti + 12
                                                                                        suu = suu + 1
                                                                                    Else
                                                                                        ' A fraction is written as #numerator/denominator#.
                                                                                        ' tmp1 is the text before "/" and tmp2 is the text
                                                                                        ' up to the closing "#". Both "/" and the closing
                                                                                        ' "#" must be present. Otherwise IndexOf returns -1
                                                                                        ' and Left with -1 throws.
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "#" Then     '置き換え記号
                                                                                            ' The 2 spaces added here and the 22 characters
                                                                                            ' added on each of the next cuts keep st longer than
                                                                                            ' the passes still to run. The full-width space
                                                                                            ' counts as one character but two units if it is
                                                                                            ' ever drawn.
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            ' start now indexes the "/" in st, after the opening
                                                                                            ' # was dropped. A fraction with no "/" gives -1
                                                                                            ' here.
                                                                                            start = st.IndexOf("/")
                                                                                            ' tmp1 is everything before the slash. For "#3/14#"
                                                                                            ' it is "3".
                                                                                            tmp1 = Microsoft.VisualBasic.Left(st, start)
                                                                                            ' Removing start + 1 drops the numerator and the
                                                                                            ' slash together, so st begins with the denominator.
                                                                                            ' The long padding keeps later passes from running
                                                                                            ' out of text.
                                                                                            st = st.Remove(0, start + 1) + "                   " + "　  "
                                                                                            start = st.IndexOf("#")
                                                                                            ' tmp2 runs up to the closing #. For "#3/14#" it is
                                                                                            ' "14".
                                                                                            tmp2 = Microsoft.VisualBasic.Left(st, start)
                                                                                            ' This cut leaves the closing # at the head of st,
                                                                                            ' so the end-of-pass Remove drops it. Passes left
                                                                                            ' over at the end of the string draw the appended
                                                                                            ' spaces, moving the pen and counting units, which
                                                                                            ' can trigger a wrap after the visible text.
                                                                                            st = st.Remove(0, start) + "                    " + "　 "
                                                                                            ' A 2 px gap is left before every fraction,
                                                                                            ' including the plain 0 and inline cases.
                                                                                            niti = niti + 2
                                                                                            ' A numerator of exactly "0" is drawn as a plain 0
                                                                                            ' with no bar, whatever the denominator.
                                                                                            If tmp1 = "0" Then
                                                                                                ' The plain 0 is drawn on the normal line and
                                                                                                ' advances 15 px, like one digit.
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + niti, yy)
                                                                                                niti = niti + 15
                                                                                                suu = suu + 1
                                                                                            Else
                                                                                                ' A denominator of exactly "1" makes the numerator
                                                                                                ' print inline at normal height, 15 px per
                                                                                                ' character.
                                                                                                If tmp2 = "1" Then
                                                                                                    ' The numerator is drawn as one string on the normal
                                                                                                    ' line and no bar is drawn.
                                                                                                    g.DrawString(tmp1, fonttype1, Brushes.Black, xx + niti, yy)
                                                                                                    niti = niti + tmp1.Length * 15
                                                                                                    suu = suu + tmp1.ToString.Length
                                                                                                Else

                                                                                                    ' The numerator is shorter, so it is shifted right
                                                                                                    ' to centre it over the denominator. The bar and the
                                                                                                    ' advance follow the denominator length.
                                                                                                    If tmp1.ToString.Length < tmp2.ToString.Length Then
                                                                                                        ' 7 px per character of length difference. Example:
                                                                                                        ' "#3/14#" gives hhh = (2 - 1) * 7 = 7, so the 3
                                                                                                        ' sits 7 px in from the left end of the bar.
                                                                                                        hhh = (tmp2.ToString.Length - tmp1.ToString.Length) * 7
                                                                                                        ' iti starts 5 px right of the pen, the bar's left
                                                                                                        ' end. The shorter numerator is then drawn at iti +
                                                                                                        ' hhh.
                                                                                                        iti = xx + niti + 5

                                                                                                        ' These are reset for every fraction, so a root in
                                                                                                        ' one numerator never widens the bar or moves the
                                                                                                        ' overline of the next fraction.
                                                                                                        start2 = 0
                                                                                                        kaijo = 0
                                                                                                        kaisuu = 0
                                                                                                        maxhhh = 0
                                                                                                        shita = 0
                                                                                                        ' Numerator characters sit on the upper row at the
                                                                                                        ' local yy - 12. The bar is at yy + 13, and
                                                                                                        ' denominator characters sit at yy + 11, or at yy +
                                                                                                        ' 15 once minus is set.
                                                                                                        For j As Integer = 0 To tmp1.Length - 1
                                                                                                            ' A √ in the numerator makes the glyph 17 px wide.
                                                                                                            ' kaijo marks where its overline starts, and start2
                                                                                                            ' = 6 widens the fraction bar later.
                                                                                                            If tmp1.Substring(j, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, iti + hhh, yy - 12)
                                                                                                                kaijo = iti + 15 + 5
                                                                                                                iti = iti + 15 + 2
                                                                                                                start2 = 6
                                                                                                                maxhhh = 2
                                                                                                                ' lll is the x just after the √, where this branch's
                                                                                                                ' overline starts. The overline is shifted by hhh
                                                                                                                ' together with the numerator.
                                                                                                                lll = iti
                                                                                                                ' llr counts the characters from the √ to the end of
                                                                                                                ' the numerator, the √ included. Example: "2√3"
                                                                                                                ' gives 3 - 1 = 2, so the line spans 15 * 2 - 7 = 23
                                                                                                                ' px.
                                                                                                                llr = tmp1.Length - tmp1.IndexOf("√")
                                                                                                            ElseIf tmp1.Substring(j, 1) = "Æ" Then
                                                                                                                ' Æ in a numerator is the stacked + and -, each 12
                                                                                                                ' px higher than the inline form because the
                                                                                                                ' numerator row is raised.
                                                                                                                g.DrawString("+", fonttype1, Brushes.Black, iti + hhh, yy - 14)
                                                                                                                g.DrawString("-", fonttype1, Brushes.Black, iti + hhh, yy - 4)
                                                                                                                iti = iti + 14
                                                                                                            Else
                                                                                                                If tmp1.Substring(j, 1) = "^" Then
                                                                                                                    ' A ^ in a numerator draws a small 2 4 px right of
                                                                                                                    ' iti on the numerator row and moves only 10 px.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, iti + hhh + 4, yy - 12)
                                                                                                                    iti = iti + 10
                                                                                                                Else
                                                                                                                    If tmp1.Substring(j, 1) >= "a" And tmp1.Substring(j, 1) <= "z" Then
                                                                                                                        ' Letters sit 3 px higher than other numerator
                                                                                                                        ' characters (yy - 15 against yy - 12), and are
                                                                                                                        ' shifted by hhh like the rest.
                                                                                                                        g.DrawString(tmp1.Substring(j, 1), fonttype3, Brushes.Black, iti + hhh, yy - 12 - 5 + 2)
                                                                                                                    Else
                                                                                                                        g.DrawString(tmp1.Substring(j, 1), fonttype1, Brushes.Black, iti + hhh, yy - 12)
                                                                                                                    End If
                                                                                                                    iti = iti + 14
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a √, the position of each + or - is stored
                                                                                                            ' in shita. The root overline then stops at the last
                                                                                                            ' sign, so in "√3+1" the bar covers the 3 and not
                                                                                                            ' the "+1".
                                                                                                            If start2 = 6 Then
                                                                                                                If tmp1.Substring(j, 1) = "+" Or tmp1.Substring(j, 1) = "-" Then
                                                                                                                    ' iti has already moved 14 px past the sign, so
                                                                                                                    ' shita is the sign's left edge + 5. The overline
                                                                                                                    ' stops there.
                                                                                                                    shita = iti + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' This overline is drawn whenever the numerator
                                                                                                        ' holds a √. lll and llr are
                                                                                                        ' set in the √ step above. The bar spans 15 px per
                                                                                                        ' character from the √ to the end, less 7 px.
                                                                                                        If tmp1.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, lll + hhh, yy - 11, lll + hhh + 15 * llr - 7, yy - 11)
                                                                                                        End If

                                                                                                        ' Denominator characters are set at 15 px steps, 23
                                                                                                        ' px below the numerator row.
                                                                                                        For j As Integer = 0 To tmp2.Length - 1
                                                                                                            If tmp2.Substring(j, 1) >= "a" And tmp2.Substring(j, 1) <= "z" Then
                                                                                                                ' Denominator letters sit at yy + 8, 3 px above the
                                                                                                                ' digits beside them.
                                                                                                                g.DrawString(tmp2.Substring(j, 1), fonttype3, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If tmp2.Substring(j, 1) = "^" Then
                                                                                                                    ' A ^ in the denominator draws a small 2 at yy + 13,
                                                                                                                    ' in the same 15 px column step as the other
                                                                                                                    ' characters.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß draws a √ in the denominator with a 10 px
                                                                                                                    ' overline. á does the same with a 25 px overline.
                                                                                                                    ' Both set minus.
                                                                                                                    If tmp2.Substring(j, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 8)
                                                                                                                        ' minus is not reset when the fraction ends. It
                                                                                                                        ' stays True for the rest of st, including later
                                                                                                                        ' fractions, until a Ý is read.
                                                                                                                        minus = True

                                                                                                                        ' The 10 px overline starts at the √'s x + 25 and
                                                                                                                        ' sits at yy + 16, so it covers the character that
                                                                                                                        ' follows the √ in the denominator.
                                                                                                                        g.DrawLine(pen1b, xx + niti + 15 + 15 * (j + 1), 25 + yy - 9, xx + niti + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If tmp2.Substring(j, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 8)
                                                                                                                            minus = True

                                                                                                                            ' á uses the same start and height, but the line is
                                                                                                                            ' 25 px long.
                                                                                                                            g.DrawLine(pen1b, xx + niti + 15 + 15 * (j + 1), 25 + yy - 9, xx + niti + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            ' With minus False a denominator character sits at
                                                                                                                            ' 23 + yy - 12. With minus True it sits 4 px lower,
                                                                                                                            ' at 23 + yy - 8.
                                                                                                                            If minus = False Then
                                                                                                                                ' The denominator column steps 15 px from niti + 5
                                                                                                                                ' and is not shifted, because this branch centres
                                                                                                                                ' the shorter numerator instead.
                                                                                                                                g.DrawString(tmp2.Substring(j, 1), fonttype1, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(tmp2.Substring(j, 1), fonttype1, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Bar length follows the denominator. For "14",
                                                                                                        ' hibikisuu = 2 * 13 + 5 = 31, so the bar runs from
                                                                                                        ' niti + 5 to niti + 44 and the pen moves right by
                                                                                                        ' 31 + 12 = 43.
                                                                                                        hibikisuu = tmp2.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + niti + 5, 25 + yy - 12, xx + niti + hibikisuu + 13, 25 + yy - 12)
                                                                                                        niti = niti + hibikisuu + 7 + 5
                                                                                                        suu = suu + tmp2.ToString.Length + 1
                                                                                                    Else

                                                                                                        ' The numerator is at least as long, so the
                                                                                                        ' denominator is shifted right by hhh. maxhhh adds 2
                                                                                                        ' more px when the numerator has a root.
                                                                                                        hhh = (tmp1.ToString.Length - tmp2.ToString.Length) * 7
                                                                                                        ' iti starts at the bar's left end. Here numerator
                                                                                                        ' characters are not shifted by hhh, since the
                                                                                                        ' numerator is the wider part.
                                                                                                        iti = xx + niti + 5

                                                                                                        start2 = 0
                                                                                                        kaijo = 0
                                                                                                        kaisuu = 0
                                                                                                        maxhhh = 0
                                                                                                        shita = 0
                                                                                                        For j As Integer = 0 To tmp1.Length - 1
                                                                                                            If tmp1.Substring(j, 1) = "√" Then
                                                                                                                ' Same √ handling as the shorter-numerator branch,
                                                                                                                ' but lll and llr are not set. The overline is drawn
                                                                                                                ' after the loop from kaijo to kaisuu or shita.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, iti, yy - 12)
                                                                                                                kaijo = iti + 15 + 5
                                                                                                                iti = iti + 15 + 2
                                                                                                                start2 = 6
                                                                                                                maxhhh = 2
                                                                                                            ElseIf tmp1.Substring(j, 1) = "Æ" Then
                                                                                                                ' The stacked sign is 12 px above its inline
                                                                                                                ' position, as in the other branch.
                                                                                                                g.DrawString("+", fonttype1, Brushes.Black, iti, yy - 14)
                                                                                                                g.DrawString("-", fonttype1, Brushes.Black, iti, yy - 4)
                                                                                                                iti = iti + 14
                                                                                                            Else
                                                                                                                If tmp1.Substring(j, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, iti + 4, yy - 12)
                                                                                                                    iti = iti + 10
                                                                                                                Else
                                                                                                                    If tmp1.Substring(j, 1) >= "a" And tmp1.Substring(j, 1) <= "z" Then
                                                                                                                        ' Letters here sit at yy - 17, 2 px higher than in
                                                                                                                        ' the shorter-numerator branch.
                                                                                                                        g.DrawString(tmp1.Substring(j, 1), fonttype3, Brushes.Black, iti, yy - 12 - 5)
                                                                                                                    Else
                                                                                                                        g.DrawString(tmp1.Substring(j, 1), fonttype1, Brushes.Black, iti, yy - 12)
                                                                                                                    End If
                                                                                                                    iti = iti + 14
                                                                                                                End If
                                                                                                            End If
                                                                                                            If start2 = 6 Then
                                                                                                                If tmp1.Substring(j, 1) = "+" Or tmp1.Substring(j, 1) = "-" Then
                                                                                                                    shita = iti + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' kaisuu is the right end of the numerator. The
                                                                                                        ' overline stops at shita when a sign was seen after
                                                                                                        ' the √, and runs to the end otherwise.
                                                                                                        If start2 = 6 Then
                                                                                                            ' Example "√3": kaijo = iti0 + 20, the √ moves iti
                                                                                                            ' to iti0 + 17, and the 3 moves it to iti0 + 31.
                                                                                                            ' That makes kaisuu iti0 + 36, and the overline is
                                                                                                            ' 16 px long.
                                                                                                            kaisuu = iti + 5

                                                                                                            ' Example "√3+1": the + moves iti to iti0 + 45, so
                                                                                                            ' shita = iti0 + 36. The 1 then brings kaisuu to
                                                                                                            ' iti0 + 64, and the line runs from iti0 + 20 to
                                                                                                            ' iti0 + 36, over the 3 only.
                                                                                                            If kaisuu > shita And shita > 0 Then
                                                                                                                g.DrawLine(pen1b, kaijo, yy - 11, shita, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, kaijo, yy - 11, kaisuu, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Example: "√3" over "2" gives hhh = (2 - 1) * 7 = 7
                                                                                                        ' and maxhhh = 2, so the 2 starts at niti + 14.
                                                                                                        For j As Integer = 0 To tmp2.Length - 1
                                                                                                            If tmp2.Substring(j, 1) >= "a" And tmp2.Substring(j, 1) <= "z" Then
                                                                                                                g.DrawString(tmp2.Substring(j, 1), fonttype3, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If tmp2.Substring(j, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If tmp2.Substring(j, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 8)
                                                                                                                        minus = True

                                                                                                                        ' Same 10 px overline as in the other branch, moved
                                                                                                                        ' by hhh + maxhhh along with the denominator.
                                                                                                                        g.DrawLine(pen1b, xx + niti + 15 + hhh + maxhhh + 15 * (j + 1), 25 + yy - 9, xx + niti + 15 + hhh + maxhhh + 15 * (j + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If tmp2.Substring(j, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 8)
                                                                                                                            minus = True
                                                                                                                            g.DrawLine(pen1b, xx + niti + 15 + hhh + maxhhh + 15 * (j + 1), 25 + yy - 9, xx + niti + 15 + hhh + maxhhh + 15 * (j + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If minus = False Then
                                                                                                                                ' The upper denominator position, yy + 11, is used
                                                                                                                                ' while minus is False.
                                                                                                                                g.DrawString(tmp2.Substring(j, 1), fonttype1, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 12)

                                                                                                                            Else
                                                                                                                                g.DrawString(tmp2.Substring(j, 1), fonttype1, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Here the bar follows the numerator at 14 px per
                                                                                                        ' character. start2 adds 6 px when the numerator
                                                                                                        ' holds a root. Example: "2x" gives 2 * 14 + 5 = 33.
                                                                                                        hibikisuu = tmp1.ToString.Length * 14 + 5
                                                                                                        ' For "2x" the bar runs from niti + 5 to niti + 40
                                                                                                        ' (33 + 7). With a root, start2 extends it 6 px
                                                                                                        ' further.
                                                                                                        g.DrawLine(pen1b, xx + niti + 5, 25 + yy - 12, xx + niti + hibikisuu + 7 + start2, 25 + yy - 12)
                                                                                                        ' The advance is the bar length + 7, plus start2
                                                                                                        ' when a root is present. Later text then starts
                                                                                                        ' just past the bar.
                                                                                                        niti = niti + hibikisuu + 7 + 5 + start2 - 5
                                                                                                        ' suu grows by the numerator length plus one.
                                                                                                        suu = suu + tmp1.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Every character not caught above is drawn in
                                                                                            ' fonttype1.
                                                                                            g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + niti, yy)
                                                                                            ' LenB tells half-width from full-width. A Shift_JIS
                                                                                            ' length of 1 byte advances 14 px and counts 1 unit.
                                                                                            ' 2 bytes advance 28 px and count 2 units.
                                                                                            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                                niti = niti + 14
                                                                                                suu = suu + 1
                                                                                            Else
                                                                                                ' ° is two bytes in Shift_JIS but narrow, so it
                                                                                                ' advances only 12 px while still counting 2 units.
                                                                                                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                                    niti = niti + 12
                                                                                                Else
                                                                                                    niti = niti + 28
                                                                                                End If
                                                                                                suu = suu + 2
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
            ' Line wrap test. suu counts half-width units and niti counts pixels, and either limit
            ' starts a new line. With su = 30 the line breaks at 60 units or past 810 px, so a run
            ' of full-width characters (28 px each) breaks after 29 of them, when niti reaches
            ' 812.
            If suu >= su * 2 Or niti > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just handled, and Mid returns ""
                ' past the end instead of throwing. A following 。，,｡ is drawn at the end of the
                ' current line so that no line starts with that punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current pen without advancing, just right of
                    ' the character placed on this pass.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + niti, yy)
                    ' A space is appended before the current character is dropped, so the
                    ' punctuation comes to the head of st and the end-of-pass Remove drops it too.
                    ' The string length then still matches the passes left.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                keisan = niti
                suu = 0
                ' A new line starts 40 px lower at the left edge xx, and the unit and pixel counts
                ' restart from zero.
                yy = yy + kankaku
                ' The new line starts at xx. A fraction or bracket that was just placed is not
                ' moved, so a wrap only affects the characters that follow.
                niti = 0
            End If
            ' Every branch above reads the head of st, so this single Remove is what moves on to
            ' the next character. Runs and fractions arrive here with their closing marker at the
            ' head.
            st = st.Remove(0, 1)
        Next
        ' The scratch Graphics is disposed before its bitmap. The tall brackets were already
        ' copied onto the sheet.
        gg.Dispose()
        gy.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup reader as gyou2, but its strokes go to g3 (img3, 300 by 600). There is no minus
    ''' flag and no ß or á handling, so denominators always sit at the upper position.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        ' A separate scratch cell for this call's tall brackets, disposed at the end like the one
        ' in gyou2.
        Dim gy As New Bitmap(50, 100)
        Dim gg As Graphics = Graphics.FromImage(gy)
        Dim kankaku As Integer = 40
        ' The same 12 px shift as in gyou2, so strings drawn at the same (xx, yy) by either
        ' routine share a baseline.
        yy = 12 + yy
        Dim niti As Integer = 0
        Dim suu As Integer = 0
        Dim keisan As Integer
        Dim iti As Integer
        Dim start As Integer
        Dim gyousya, gyoubun As String
        Dim tmp1, tmp2 As String
        Dim hhh, maxhhh As Integer
        Dim start2, kaijo, kaisuu, shita, hibikisuu As Integer
        ' As in gyou2, the pass count is fixed on entry and each pass reads and then drops the
        ' head of st.
        For i As Integer = 1 To st.Length
            ' Only a to z take the italic letter face here. Every other character falls through to
            ' the marker tests and then to the plain branch.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + niti, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    niti = niti + 22
                Else
                    niti = niti + 15
                End If
                suu = suu + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    start = st.IndexOf("$")
                    gyousya = Microsoft.VisualBasic.Left(st, start)
                    gyoubun = ""
                    For j As Integer = 1 To gyousya.Length + 2
                        gyoubun = gyoubun + " "
                    Next
                    st = st.Remove(0, start) & gyoubun
                    ' The $ run is drawn onto g3 in fnti and advances 32 px and one unit per
                    ' character, as in gyou2.
                    g3.DrawString(gyousya, fnti, Brushes.Black, xx + niti + 3, yy)
                    niti = niti + gyousya.Length * 32
                    suu = suu + gyousya.Length
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        ' The exponent 2 is raised 12 px above the line onto g3.
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                        niti = niti + 12
                        suu = suu + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                            niti = niti + 12
                            suu = suu + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                ' ~ places a small 3 on the line onto g3.
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + niti + 3, yy)
                                niti = niti + 12
                                suu = suu + 1
                            Else

                                If Microsoft.VisualBasic.Left(st, 1) = "¡" Then    '４ｎ
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + niti + 3, yy)
                                    niti = niti + 12
                                    suu = suu + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                        ' Here the whole 50 by 100 scratch bitmap is cleared, so
                                        ' each bracket paints a 50 by 200 white block onto g3.
                                        gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)      '(
                                        ' The horizontal scale is 1 here as well, so the ( lands 2
                                        ' px left of the pen while its height doubles.
                                        g3.DrawImage(gy, xx + niti + 5, yy - 12, 50, 200)
                                        niti = niti + 11
                                        suu = suu + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then     ')
                                            gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            ' The closing bracket lands 1 px left of the pen and
                                            ' advances 12 px.
                                            g3.DrawImage(gy, xx + niti + 3, yy - 12, 50, 200)
                                            niti = niti + 14 - 5 + 3
                                            suu = suu + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(gy, xx + niti + 5, yy - 12, 50, 200)
                                                niti = niti + 11
                                                suu = suu + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                    gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(gy, xx + niti + 3, yy - 12, 50, 200)
                                                    niti = niti + 14 - 5 + 3
                                                    suu = suu + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then     '根号
                                                        ' Same &…& cut and padding as in gyou2. A missing
                                                        ' closing & makes Left throw.
                                                        st = st.Remove(0, 1) & "   "
                                                        start = st.IndexOf("&")                         'gyousya は根号の中の部分
                                                        gyousya = Microsoft.VisualBasic.Left(st, start)
                                                        gyoubun = ""
                                                        For j As Integer = 1 To gyousya.Length + 2
                                                            gyoubun = gyoubun + " "
                                                        Next
                                                        st = st.Remove(0, start) & gyoubun
                                                        ' The √ is drawn in fnt onto g3 and advances 19 px.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + niti + 3, yy)
                                                        niti = niti + 19
                                                        suu = suu + 1

                                                        tmp1 = gyousya
                                                        For j As Integer = 1 To gyousya.Length
                                                            If Microsoft.VisualBasic.Left(tmp1, 1) >= "a" And Microsoft.VisualBasic.Left(tmp1, i) < "{" Then
                                                                ' Root contents here always use fntcc and fnt,
                                                                ' whatever the bold setting chose for fonttype1 and
                                                                ' fonttype3.
                                                                g3.DrawString(Microsoft.VisualBasic.Left(tmp1, 1), fntcc, Brushes.Black, xx + niti, yy - 6 + 3)
                                                                If Microsoft.VisualBasic.Left(tmp1, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                    niti = niti + 18
                                                                Else
                                                                    niti = niti + 18
                                                                End If
                                                                suu = suu + 1
                                                            Else
                                                                If Microsoft.VisualBasic.Left(tmp1, 1) = "^" Then
                                                                    ' A ^ inside a root draws its small 2 in fntt on the
                                                                    ' line and advances 10 px.
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + niti, yy)
                                                                    niti = niti + 10
                                                                    suu = suu + 1
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(tmp1, 1) >= "'" And Microsoft.VisualBasic.Left(tmp1, 1) < ":" Then     '分数記号
                                                                        ' Signs and digits under the root use fnt at yy + 1
                                                                        ' and advance 15 px. Other characters take 23 px.
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(tmp1, 1), fnt, Brushes.Black, xx + niti, yy - 6 + 7)
                                                                        niti = niti + 15
                                                                        suu = suu + 1
                                                                    Else
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(tmp1, 1), fnt, Brushes.Black, xx + niti, yy - 6 + 7)
                                                                        niti = niti + 23
                                                                        suu = suu + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            tmp1 = tmp1.Remove(0, 1)
                                                        Next
                                                        ' Example "ab": the letters add 36 px, so the line
                                                        ' runs 27 px, from 22 px left of the final pen to 5
                                                        ' px right of it.
                                                        g3.DrawLine(pen1b, xx + niti - gyousya.Length * 16 + 10, yy + 1, xx + niti + 5, yy + 1)
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then    '文字のみ
                                                            st = st.Remove(0, 1) & "   "
                                                            start = st.IndexOf("@")
                                                            gyousya = Microsoft.VisualBasic.Left(st, start)
                                                            gyoubun = ""
                                                            For j As Integer = 1 To gyousya.Length + 2
                                                                gyoubun = gyoubun + " "
                                                            Next
                                                            st = st.Remove(0, start) & gyoubun
                                                            ' @ text on g3 follows fonttype1 and moves 16 px and
                                                            ' one unit per character.
                                                            g3.DrawString(gyousya, fonttype1, Brushes.Black, xx + niti + 3, yy)
                                                            niti = niti + gyousya.Length * 16
                                                            suu = suu + gyousya.Length
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then     'ベクトル記号
                                                                st = st.Remove(0, 1) & "   "
                                                                start = st.IndexOf("¢")
                                                                gyousya = Microsoft.VisualBasic.Left(st, start)
                                                                gyoubun = ""
                                                                For j As Integer = 1 To gyousya.Length + 2
                                                                    gyoubun = gyoubun + " "
                                                                Next
                                                                st = st.Remove(0, start) & gyoubun
                                                                g3.DrawString(gyousya, fonttype1, Brushes.Black, xx + niti + 3, yy)
                                                                If gyousya.Length = 2 Then
                                                                    ' The same upper-half arc as in gyou2, 24 px wide
                                                                    ' for two characters and 36 px otherwise.
                                                                    g3.DrawArc(pen1b, xx + niti + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + niti + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                niti = niti + gyousya.Length * 16
                                                                suu = suu + gyousya.Length
                                                            Else
                                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then     '+ーの集合記号
                                                                    ' + and - are stacked 10 px apart in one 17 px cell
                                                                    ' on g3.
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + niti + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + niti + 3, yy + 8)
                                                                    niti = niti + 17
                                                                    suu = suu + 1
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + niti + 3, yy)
                                                                        niti = niti + 12
                                                                        suu = suu + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                                                                            niti = niti + 12
                                                                            suu = suu + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + niti + 3, yy - 12)
                                                                                niti = niti + 12
                                                                                suu = suu + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then     '置き換え記号
                                                                                    ' Fractions are cut from st exactly as in gyou2, so
                                                                                    ' both "/" and the closing "#" must be present.
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    start = st.IndexOf("/")
                                                                                    tmp1 = Microsoft.VisualBasic.Left(st, start)
                                                                                    st = st.Remove(0, start + 1) + "                   " + "　  "
                                                                                    start = st.IndexOf("#")
                                                                                    tmp2 = Microsoft.VisualBasic.Left(st, start)
                                                                                    st = st.Remove(0, start) + "                    " + "　 "
                                                                                    niti = niti + 2
                                                                                    ' A numerator of exactly "0" draws a plain 0 with no
                                                                                    ' bar, and a denominator of exactly "1" draws the
                                                                                    ' numerator inline.
                                                                                    If tmp1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + niti, yy)
                                                                                        niti = niti + 15
                                                                                        suu = suu + 1
                                                                                    Else
                                                                                        If tmp2 = "1" Then
                                                                                            g3.DrawString(tmp1, fonttype1, Brushes.Black, xx + niti, yy)
                                                                                            niti = niti + tmp1.Length * 15
                                                                                            suu = suu + tmp1.ToString.Length
                                                                                        Else

                                                                                            If tmp1.ToString.Length < tmp2.ToString.Length Then
                                                                                                hhh = (tmp2.ToString.Length - tmp1.ToString.Length) * 7
                                                                                                ' iti starts at the bar's left end, and the shorter
                                                                                                ' numerator is drawn shifted right by hhh.
                                                                                                iti = xx + niti + 5

                                                                                                start2 = 0
                                                                                                kaijo = 0
                                                                                                kaisuu = 0
                                                                                                maxhhh = 0
                                                                                                shita = 0
                                                                                                For j As Integer = 0 To tmp1.Length - 1
                                                                                                    If tmp1.Substring(j, 1) = "√" Then
                                                                                                        ' Here the √ in a numerator sets no lll or llr. The
                                                                                                        ' overline is drawn after the loop from kaijo.
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, iti + hhh, yy - 12)
                                                                                                        kaijo = iti + 15 + 5
                                                                                                        iti = iti + 15 + 2
                                                                                                        start2 = 6
                                                                                                        maxhhh = 2
                                                                                                    ElseIf tmp1.Substring(j, 1) = "Æ" Then
                                                                                                        g3.DrawString("+", fonttype1, Brushes.Black, iti + hhh, yy - 14)
                                                                                                        g3.DrawString("-", fonttype1, Brushes.Black, iti + hhh, yy - 4)
                                                                                                        iti = iti + 14
                                                                                                    Else
                                                                                                        If tmp1.Substring(j, 1) = "^" Then
                                                                                                            g3.DrawString("2", fonttype2, Brushes.Black, iti + hhh + 4, yy - 12)
                                                                                                            iti = iti + 10
                                                                                                        Else
                                                                                                            If tmp1.Substring(j, 1) >= "a" And tmp1.Substring(j, 1) <= "z" Then
                                                                                                                g3.DrawString(tmp1.Substring(j, 1), fonttype3, Brushes.Black, iti + hhh, yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                g3.DrawString(tmp1.Substring(j, 1), fonttype1, Brushes.Black, iti + hhh, yy - 12)
                                                                                                            End If
                                                                                                            iti = iti + 14
                                                                                                        End If
                                                                                                    End If
                                                                                                    If start2 = 6 Then
                                                                                                        If tmp1.Substring(j, 1) = "+" Or tmp1.Substring(j, 1) = "-" Then
                                                                                                            shita = iti + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If start2 = 6 Then
                                                                                                    ' The numerator characters were drawn at iti + hhh,
                                                                                                    ' so kaisuu includes hhh and the overline sits over
                                                                                                    ' the shifted numerator.
                                                                                                    kaisuu = iti + 5 + hhh
                                                                                                    ' shita + hhh puts the recorded sign position in the
                                                                                                    ' same shifted frame as kaisuu before they are
                                                                                                    ' compared.
                                                                                                    If kaisuu > shita + hhh And shita > 0 Then
                                                                                                        g3.DrawLine(pen1b, kaijo + hhh, yy - 11, shita + hhh, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, kaijo + hhh, yy - 11, kaisuu, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' Denominators in this branch are never centred.
                                                                                                ' They start at the left end of the bar.
                                                                                                For j As Integer = 0 To tmp2.Length - 1
                                                                                                    ' Every non-letter, ^ included, is drawn as itself
                                                                                                    ' in fonttype1 at yy + 11. Letters sit at yy + 8.
                                                                                                    If tmp2.Substring(j, 1) >= "a" And tmp2.Substring(j, 1) <= "z" Then
                                                                                                        g3.DrawString(tmp2.Substring(j, 1), fonttype3, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(tmp2.Substring(j, 1), fonttype1, Brushes.Black, xx + niti + 5 + 15 * j, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                hibikisuu = tmp2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + niti + 5, 25 + yy - 12, xx + niti + hibikisuu + 13, 25 + yy - 12)
                                                                                                ' Example "#1/23#": hhh = 7 puts the 1 at niti + 12,
                                                                                                ' and niti then grows by 2 * 13 + 5 + 12 = 43.
                                                                                                niti = niti + hibikisuu + 7 + 5
                                                                                                suu = suu + tmp2.ToString.Length + 1
                                                                                            Else

                                                                                                hhh = (tmp1.ToString.Length - tmp2.ToString.Length) * 7
                                                                                                ' iti starts at the bar's left end, and numerator
                                                                                                ' characters are not shifted in this branch.
                                                                                                iti = xx + niti + 5

                                                                                                start2 = 0
                                                                                                kaijo = 0
                                                                                                kaisuu = 0
                                                                                                maxhhh = 0
                                                                                                shita = 0
                                                                                                For j As Integer = 0 To tmp1.Length - 1
                                                                                                    If tmp1.Substring(j, 1) = "√" Then
                                                                                                        ' The √ moves iti 17 px and marks kaijo 20 px past
                                                                                                        ' its start.
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, iti, yy - 12)
                                                                                                        kaijo = iti + 15 + 5
                                                                                                        iti = iti + 15 + 2
                                                                                                        start2 = 6
                                                                                                        maxhhh = 2
                                                                                                    ElseIf tmp1.Substring(j, 1) = "Æ" Then
                                                                                                        g3.DrawString("+", fonttype1, Brushes.Black, iti, yy - 14)
                                                                                                        g3.DrawString("-", fonttype1, Brushes.Black, iti, yy - 4)
                                                                                                        iti = iti + 14
                                                                                                    Else
                                                                                                        If tmp1.Substring(j, 1) = "^" Then
                                                                                                            g3.DrawString("2", fonttype2, Brushes.Black, iti + 4, yy - 12)
                                                                                                            iti = iti + 10
                                                                                                        Else
                                                                                                            If tmp1.Substring(j, 1) >= "a" And tmp1.Substring(j, 1) <= "z" Then
                                                                                                                g3.DrawString(tmp1.Substring(j, 1), fonttype3, Brushes.Black, iti, yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                g3.DrawString(tmp1.Substring(j, 1), fonttype1, Brushes.Black, iti, yy - 12)
                                                                                                            End If
                                                                                                            iti = iti + 14
                                                                                                        End If
                                                                                                    End If
                                                                                                    If start2 = 6 Then
                                                                                                        If tmp1.Substring(j, 1) = "+" Or tmp1.Substring(j, 1) = "-" Then
                                                                                                            shita = iti + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If start2 = 6 Then
                                                                                                    kaisuu = iti + 5

                                                                                                    ' shita > 0 means a sign followed the √, and the
                                                                                                    ' overline then stops at that sign.
                                                                                                    If kaisuu > shita And shita > 0 Then
                                                                                                        g3.DrawLine(pen1b, kaijo, yy - 11, shita, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, kaijo, yy - 11, kaisuu, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' Example "12/3": hhh = 7 and maxhhh = 0, so the 3
                                                                                                ' starts at niti + 12.
                                                                                                For j As Integer = 0 To tmp2.Length - 1
                                                                                                    If tmp2.Substring(j, 1) >= "a" And tmp2.Substring(j, 1) <= "z" Then
                                                                                                        g3.DrawString(tmp2.Substring(j, 1), fonttype3, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(tmp2.Substring(j, 1), fonttype1, Brushes.Black, xx + niti + 5 + hhh + maxhhh + 15 * j, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' Example "12/3": the bar is 2 * 14 + 5 = 33 px and
                                                                                                ' reaches niti + 40, and niti grows by 40.
                                                                                                hibikisuu = tmp1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + niti + 5, 25 + yy - 12, xx + niti + hibikisuu + 7 + start2, 25 + yy - 12)
                                                                                                niti = niti + hibikisuu + 7 + 5 + start2 - 5
                                                                                                suu = suu + tmp1.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Plain characters go onto g3 in fonttype1. The LenB
                                                                                    ' test below then picks a 14 px or 28 px advance.
                                                                                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + niti, yy)
                                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                        niti = niti + 14
                                                                                        suu = suu + 1
                                                                                    Else
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                            ' ° counts 2 units but moves only 12 px, as in
                                                                                            ' gyou2.
                                                                                            niti = niti + 12
                                                                                        Else
                                                                                            niti = niti + 28
                                                                                        End If
                                                                                        suu = suu + 2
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
            ' The same wrap test as gyou2. With su = 10 a line breaks at 20 units or past 270 px.
            If suu >= su * 2 Or niti > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' A trailing 。，,｡ is drawn at the end of the line on g3 and then skipped, as
                    ' in gyou2.
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + niti, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                keisan = niti
                suu = 0
                ' The next line starts 40 px lower at xx with both counters at zero.
                yy = yy + kankaku
                niti = 0
            End If
            st = st.Remove(0, 1)
        Next
        gg.Dispose()
        gy.Dispose()
    End Sub

    ''' <summary>
    ''' Reads Form31 through its default instance, so that form's controls and arrays must already
    ''' hold the setup.
    ''' </summary>
    Private Sub Form32_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The fonts are chosen before any drawing, since every gyou2 call uses them.
        If Form31.RadioButton1.Checked = True Then
            fonttype1 = fntb
            ' The small-digit face follows the same bold choice as the main face.
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If


        ' mondai has room up to 120, but only 0 to 100 are copied. The highest index read below is
        ' i + 70 = 80.
        For i As Integer = 0 To 100
            ' The sheet is drawn once during load, so changes made on Form31 afterwards do not
            ' show until a new Form32 loads.
            mondai(i) = Form31.mondai(i)
            moniti(i) = Form31.moniti(i)
            monstkota(i) = Form31.monstkota(i)
            monkotas(i) = Form31.monkotas(i)
        Next
        ' A new Bitmap is transparent. White is painted first so the printed and copied image has
        ' a white background, and every later drawing call must come after this fill.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40 the title is "小テスト" plus TextBox1 at x 190. Otherwise it is TextBox2
        ' alone at x 100.
        If Form31.RadioButton40.Checked = True Then
            ' The title sits at y 10 in fonttype4, the 40-point face.
            g.DrawString("小テスト" + Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If
        ' The name box is optional. The answer half repeats it 1040 px lower.
        If Form31.RadioButton3.Checked = True Then
            ' The label text starts at x 800, inside the 550 by 60 box that runs from x 740, y 30
            ' to x 1290, y 90.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' The vertical offset of the answer half. Everything drawn with + haba mirrors the
        ' question layout below it.
        Dim haba As Integer = 1040


        ' x of the answer column on the left: 350 by default, 400 when moniti(10) = 2, 300 when it
        ' is 3. Modes 2, 22 and 3 override it.
        Dim hang As Integer = 350
        If moniti(10) = 2 Then
            ' With hang = 400 an even problem's answers start at x 1050, which leaves 260 px
            ' before the 1310 px edge.
            hang = 400
        End If
        If moniti(10) = 3 Then
            hang = 300
        End If

        If Form31.RadioButton40.Checked = True Then
            ' The answer title repeats the question title with 解答 appended, at y 1050.
            g.DrawString("小テスト" + Form31.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + haba)
        Else
            g.DrawString(Form31.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + haba)
        End If
        If Form31.RadioButton3.Checked = True Then
            ' The name box on the answer half spans y 1070 to 1130.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + haba)
            g.DrawRectangle(pen1b, 740, 30 + haba, 550, 60)
        End If
        If moniti(1) = 1 Then           '問題が文字と小問だけのとき
            ' mondai(0) is drawn at y 90 with su = 20, so it wraps at 40 units or past 540 px.
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 10
                ' Odd problems go in the left column and even ones at x 650. Problems 2k - 1 and
                ' 2k share y = 150k. Example: (3) at 75 * 3 + 75 = 300 and (4) at 75 * 4 = 300.
                If i Mod 2 = 0 Then
                    ' "(10)" stays half-width because StrConv with vbWide would turn it into two
                    ' full-width digits. Problems 1 to 9 get full-width numbers.
                    If i = 10 Then
                        ' (10) sits in the right column at y 750, level with (9) on the left.
                        gyou2(650, 75 * i, "(10)  " + mondai(10), 30)
                    Else
                        ' Example: i = 4 gives the label "(４)  " at x 650, y 300. Questions wrap
                        ' at su = 30, that is 60 units or past 810 px.
                        gyou2(650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                    End If
                Else
                    ' Example: i = 1 goes at y 150 and i = 9 at y 750.
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                End If
            Next
        End If
        ' Mode 1 answers sit to the right of each problem at x hang. Up to three lines (i, i + 10,
        ' i + 20) go 50 px apart, and empty entries are skipped. They stay inside the 150 px band
        ' of each pair of problems.
        If moniti(1) = 1 Then           '問題が文字と小問だけのとき
            ' The heading is repeated 1040 px lower, at y 1130.
            gyou2(0, 90 + haba, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        ' The answer half redraws each problem with su = 35, so it wraps at 70
                        ' units or past 945 px.
                        gyou2(650, 75 * i + haba, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 35)
                    End If
                    ' The answers wrap at su = 35 rather than 30, so they can run slightly longer
                    ' than the questions.
                    If monstkota(i) <> "" Then
                        ' Example: i = 2 with hang = 350 puts the first answer at x 1000, y 1190,
                        ' on the same line as the problem.
                        gyou2(hang + 650, 75 * i + haba, "=" + monstkota(i), 35)
                    End If


                    If monstkota(i + 10) <> "" Then
                        gyou2(hang + 650, 75 * i + haba + 50, "=" + monstkota(i + 10), 35)
                    End If

                    If monstkota(i + 20) <> "" Then
                        gyou2(hang + 650, 75 * i + haba + 100, "=" + monstkota(i + 20), 35)
                    End If
                Else
                    ' Odd problems are repeated in the left column, 1040 px below their question
                    ' position.
                    gyou2(0, 75 * i + 75 + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        ' Example: i = 1 puts the problem at y 1190 and its answers at x 350 and y
                        ' 1190, 1240 and 1290.
                        gyou2(hang, 75 * i + 75 + haba, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then

                        gyou2(hang, 75 * i + 75 + haba + 50, "=" + monstkota(i + 10), 35)
                    End If

                    If monstkota(i + 20) <> "" Then
                        gyou2(hang, 75 * i + 75 + haba + 100, "=" + monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If
        ' The question half for modes 2, 22 and 3 is drawn exactly as in mode 1. Only the answer
        ' halves differ.
        If moniti(1) = 2 Then           '問題が文字と小問だけのとき
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)  " + mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                    End If
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                End If
            Next
        End If
        If moniti(1) = 2 Then           '問題が文字と小問だけのとき
            ' Mode 2 moves the answers under the problem at x 70. Lines i and i + 10 go 50 and 100
            ' px down.
            hang = 70
            gyou2(0, 90 + haba, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + haba, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        ' Example: i = 2 puts the first answer at x 720, y 1240, under the problem
                        ' text.
                        gyou2(hang + 650, 75 * i + haba + 50, "=" + monstkota(i), 35)
                    End If


                    If monstkota(i + 10) <> "" Then
                        gyou2(hang + 650, 75 * i + haba + 100, "=" + monstkota(i + 10), 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        ' Example: i = 1 puts the first answer at x 70, y 1240, and the second at
                        ' y 1290.
                        gyou2(hang, 75 * i + 75 + haba + 50, "=" + monstkota(i), 35)
                    End If


                    If monstkota(i + 10) <> "" Then
                        gyou2(hang, 75 * i + 75 + haba + 100, "=" + monstkota(i + 10), 35)
                    End If

                End If
            Next
        End If

        If moniti(1) = 22 Then           '問題が文字と小問だけのとき
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)  " + mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                    End If
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                End If
            Next
        End If
        If moniti(1) = 22 Then           '問題が文字と小問だけのとき
            ' As in mode 2, the answers move under the problem at x 70, whatever moniti(10) chose.
            hang = 70
            gyou2(0, 90 + haba, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + haba, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        ' Line i always goes 50 px below the row top, and a second answer, if any,
                        ' goes 100 px below.
                        gyou2(hang + 650, 75 * i + haba + 50, "=" + monstkota(i), 35)
                    End If


                    ' Mode 22 shows line i, then either line i + 20 or, only when that one is
                    ' empty, line i + 10, in the same second slot.
                    If monstkota(i + 20) <> "" Then
                        gyou2(hang + 650, 75 * i + haba + 100, "=" + monstkota(i + 20), 35)
                    Else
                        If monstkota(i + 10) <> "" Then
                            gyou2(hang + 650, 75 * i + haba + 100, "=" + monstkota(i + 10), 35)
                        End If
                    End If

                Else
                    gyou2(0, 75 * i + 75 + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        ' Odd problems use the same two slots at x 70.
                        gyou2(hang, 75 * i + 75 + haba + 50, "=" + monstkota(i), 35)
                    End If


                    If monstkota(i + 20) <> "" Then
                        gyou2(hang, 75 * i + 75 + haba + 100, "=" + monstkota(i + 20), 35)
                    Else
                        If monstkota(i + 10) <> "" Then
                            gyou2(hang, 75 * i + 75 + haba + 100, "=" + monstkota(i + 10), 35)
                        End If
                    End If

                End If
            Next
        End If

        If moniti(1) = 3 Then           '問題が文字と小問だけのとき

            ' The question half of mode 3 keeps the mondai(0) heading and the two-space labels.
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)  " + mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                    End If
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, vbWide, 0) + ")  " + mondai(i), 30)
                End If
            Next
        End If
        ' The mode 3 answer half has no mondai(0) heading, and the labels omit the two spaces
        ' after the number.
        If moniti(1) = 3 Then           '問題が文字と小問だけのとき

            ' Set to 300 whatever moniti(10) chose.
            hang = 300
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        ' (10) keeps half-width digits here too, with no gap before the problem
                        ' text.
                        gyou2(650, 75 * i + haba, "(10)" + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")" + mondai(i), 35)
                    End If
                    ' monkotas(i) heads the working, monstkota(i + 40) to (i + 70) follow 30 px
                    ' apart at staggered x, and a final "=" monkotas(i) line goes under the
                    ' problem.
                    gyou2(hang + 650 + 100, 75 * i + haba, monkotas(i), 35)
                    ' Example: i = 2 puts monkotas(2) at x 1050, y 1190 and the working rows at x
                    ' 993, 1050, 1100 and 1100, with y from 1220 to 1310.
                    gyou2(hang + 650 + 43, 75 * i + haba + 30, monstkota(i + 40), 35)
                    gyou2(hang + 650 + 100, 75 * i + haba + 60, monstkota(i + 50), 35)
                    gyou2(hang + 650 + 150, 75 * i + haba + 90, monstkota(i + 60), 35)
                    gyou2(hang + 650 + 150, 75 * i + haba + 120, monstkota(i + 70), 35)
                    ' Two 2 px rules at +40 and +100 separate the working rows.
                    g.DrawLine(pen2b, hang + 650 + 100 - 9, 75 * i + haba + 40, hang + 650 + 300, 75 * i + haba + 40)
                    g.DrawLine(pen2b, hang + 650 + 100 - 7, 75 * i + haba + 100, hang + 650 + 300, 75 * i + haba + 100)
                    ' The final "=" line starts at x 720, 50 px below the row top, between the two
                    ' rules.
                    gyou2(720, 75 * i + haba + 50, "=" + monkotas(i), 35)
                Else
                    gyou2(0, 75 * i + 75 + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")" + mondai(i), 35)
                    ' For odd rows hang = 300 puts monkotas(i) at x 400 and the working at x 343,
                    ' 400, 450 and 450.
                    gyou2(hang + 100, 75 * i + 75 + haba, monkotas(i), 35)
                    gyou2(hang + 43, 75 * i + 75 + haba + 30, monstkota(i + 40), 35)
                    gyou2(hang + 100, 75 * i + 75 + haba + 60, monstkota(i + 50), 35)
                    gyou2(hang + 150, 75 * i + 75 + haba + 90, monstkota(i + 60), 35)
                    gyou2(hang + 150, 75 * i + 75 + haba + 120, monstkota(i + 70), 35)
                    ' For odd rows both rules run from x 391 to 600.
                    g.DrawLine(pen2b, hang + 100 - 9, 75 * i + 75 + haba + 40, hang + 300, 75 * i + 75 + haba + 40)
                    g.DrawLine(pen2b, hang + 100 - 9, 75 * i + 75 + haba + 100, hang + 300, 75 * i + 75 + haba + 100)
                    ' The final "=" line goes at x 70, under the problem label.
                    gyou2(70, 75 * i + 75 + haba + 50, "=" + monkotas(i), 35)
                End If
            Next
        End If
        ' When moniti(10) = 3, the rule under each mode 4 problem is 30 px longer.
        Dim haba2 As Integer
        If moniti(10) = 3 Then
            ' haba2 = 30 moves the right end of each mode 4 rule from 930 to 960 in the right
            ' column, and from 280 to 310 in the left.
            haba2 = 30
        Else
            haba2 = 0
        End If
        Dim tmp1 As String
        Dim tmp2 As String
        Dim tmp3 As String
        Dim tmp4 As String
        Dim start As Integer


        If moniti(1) = 4 Then
            ' The mode 4 heading is drawn at y 90, as in the other modes.
            gyou2(0, 90, mondai(0), 20)

            For i As Integer = 1 To 10

                tmp1 = ""
                tmp2 = ""
                tmp3 = ""
                tmp4 = mondai(i)
                ' In mode 4 each mondai(i) must hold two "\" characters, which VB reads literally,
                ' splitting it into tmp1, tmp2 and tmp3. A missing one makes IndexOf return -1 and
                ' Substring throw ArgumentOutOfRangeException.
                start = tmp4.IndexOf("\")
                ' Example: "a\b\c" gives tmp1 "a", then tmp4 "b\c", then tmp2 "b" and tmp3 "c".
                tmp1 = tmp4.Substring(0, start)
                tmp4 = tmp4.Substring(start + 1)
                start = tmp4.IndexOf("\")
                tmp2 = tmp4.Substring(0, start)
                ' tmp3 takes everything after the second backslash, further backslashes included.
                tmp3 = tmp4.Substring(start + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        ' Mode 4 labels (10) with i.ToString, so it stays half-width, and draws
                        ' only the label here. The three parts follow.
                        gyou2(650, 75 * i, "(" + i.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    End If

                    ' tmp2 sits alone on the lower row, 40 px to the left. tmp1 and tmp3 share x
                    ' 790 on the upper and lower rows. Each wraps at su = 15.
                    gyou2(750, 75 * i + 30, tmp2, 15)
                    ' Example: i = 2 puts tmp1 at (790, 150), tmp2 at (750, 180) and tmp3 at (790,
                    ' 180). The rule is at y 222 from x 750 to 930.
                    gyou2(790, 75 * i, tmp1, 15)
                    gyou2(790, 75 * i + 30, tmp3, 15)
                    ' The rule is 72 px below the row top, under both text rows.
                    g.DrawLine(pen1b, 750, 75 * i + 72, 930 + haba2, 75 * i + 72)
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    ' Odd rows place tmp2 at x 100 and tmp1 and tmp3 at x 140. For i = 1 the rows
                    ' are at y 150 and 180, and the rule at y 222 runs from x 100 to 280.
                    gyou2(100, 75 * i + 75 + 30, tmp2, 15)
                    gyou2(140, 75 * i + 75, tmp1, 15)
                    gyou2(140, 75 * i + 75 + 30, tmp3, 15)
                    g.DrawLine(pen1b, 100, 75 * i + 75 + 72, 280 + haba2, 75 * i + 75 + 72)

                End If
            Next
        End If
        ' The horizontal shift of the mode 4 answer layout. It is 0 here, so the answers line up
        ' with the questions.
        Dim haba3 As Integer = 0
        If moniti(1) = 4 Then
            ' The heading is repeated at y 1130 for the answer half.
            gyou2(0, 90 + haba, mondai(0), 20)

            For i As Integer = 1 To 10

                tmp1 = ""
                tmp2 = ""
                tmp3 = ""
                tmp4 = mondai(i)
                ' The split is repeated from the same mondai(i) for the answer half, so the same
                ' two-backslash rule applies.
                start = tmp4.IndexOf("\")
                tmp1 = tmp4.Substring(0, start)
                tmp4 = tmp4.Substring(start + 1)
                start = tmp4.IndexOf("\")
                tmp2 = tmp4.Substring(0, start)
                tmp3 = tmp4.Substring(start + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + haba, "(" + i.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * i + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    End If

                    gyou2(750 + haba3, 75 * i + 30 + haba, tmp2, 15)
                    gyou2(750 + haba3 + 40, 75 * i + haba, tmp1, 15)
                    gyou2(750 + haba3 + 40, 75 * i + 30 + haba, tmp3, 15)
                    ' The rule runs from x 750 to 930 + haba2, the same as the question half since
                    ' haba3 is 0.
                    g.DrawLine(pen1b, 650 + haba3 + 100, 75 * i + 72 + haba, 650 + haba3 + 100 + 180 + haba2, 75 * i + 72 + haba)
                    ' The mode 4 answer goes 60 px under the row top, below the rule.
                    gyou2(750 + haba3 + 40, 75 * i + 60 + haba, monkotas(i), 15)
                Else
                    gyou2(0 + haba3, 75 * i + 75 + haba, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    gyou2(100 + haba3, 75 * i + 75 + 30 + haba, tmp2, 15)
                    gyou2(100 + haba3 + 40, 75 * i + 75 + haba, tmp1, 15)
                    gyou2(100 + haba3 + 40, 75 * i + 75 + 30 + haba, tmp3, 15)
                    g.DrawLine(pen1b, 100 + haba3, 75 * i + 75 + 72 + haba, 280 + haba3 + haba2, 75 * i + 75 + 72 + haba)
                    ' Example: i = 1 puts the answer at x 140, y 1250, 60 px under the row top and
                    ' below the rule.
                    gyou2(140 + haba3, 75 * i + 75 + 60 + haba, monkotas(i), 15)
                End If
            Next
        End If

        ' Shown only after all drawing is done. PictureBox1, printing and the clipboard all use
        ' this same bitmap.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. "No" leaves the clipboard unchanged.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The prompt offers only Yes and No, and any answer but Yes ends the handler with nothing
        ' copied.
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", _
       "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ret = DialogResult.Yes Then
            With PictureBox1
                ' Only a set image is copied. It is the same sheet bitmap that was shown and
                ' printed.
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            ' The confirmation appears after the copy attempt on the Yes path.
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

End Class
