Imports System.Drawing.Printing
''' <summary>
''' Builds a two-part quiz sheet on one 1310×1940 bitmap and offers it for printing and for copying
''' to the clipboard. On load the form copies problem strings and layout settings from Form21 and
''' picks a plain or bold font set. It then calls gyou2 over and over to draw an instruction line
''' and four chosen problems on the question half, and the same problems with their answer strings
''' from y = 1040. gyou2 walks each string one character at a time, turning inline markers into
''' fractions, roots, small digits and stretched brackets, and wraps by a width budget given in each
''' call. The finished bitmap becomes PictureBox1's image; Button1 prints it stretched into the page
''' margins, and a click on the picture copies it. The fonttype fields that gyou2 and gyou23 draw
''' with must be assigned before either routine runs, which Form27_Load does first.
''' </summary>
Public Class Form27

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img matches the 1310×1940 PictureBox. It holds the question sheet in its top half and the
    ''' answer sheet from y = 1040.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Every drawing call in Form27_Load, gyou2 and gkakko goes through this one Graphics, so
    ''' output builds up on img across calls. The white fill at the start of Form27_Load is the only
    ''' thing that paints the whole image. It must run before any text is drawn, because a fill done
    ''' later would cover everything already on the sheet.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' g3 draws on this 300×600 bitmap; gyou23 and kakko target it.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the plain set's body font. It is also used directly, in either set, for the root sign
    ''' of an '&amp;' segment in gyou2 and gyou23, and for the non-letter radicand characters in
    ''' gyou23.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntb becomes fonttype1 when Form21's RadioButton1 is checked. It keeps the 20 pt size, and
    ''' every pixel step in gyou2 is a fixed number, so the layout spacing is the same for both
    ''' sets.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' The two 40 pt title fonts become fonttype4, which draws only the two sheet titles in
    ''' Form27_Load.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti draws every '$' segment in both gyou2 and gyou23, so that text is italic and stays
    ''' non-bold even when the bold set is chosen.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the brace font of kakko and gkakko. It is drawn at 26 pt into a 30×60 bitmap, which
    ''' is then stretched to the height those routines are given.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc is the plain set's italic letter font (fonttype3). gyou23 also uses it directly for
    ''' letters inside a radicand, whichever set is chosen.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' The bold italic letter face, chosen as fonttype3 together with fntb when the bold set is on.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt, 12 pt, is the plain set's small digit font (fonttype2) for raised and inline small
    ''' digits. gyou2 and gyou23 also use it directly for the 2 drawn for a '^' inside a radicand,
    ''' in either set.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' The bold small digit face, chosen as fonttype2 with the bold set.
    ''' </summary>
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, System.Drawing.FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every fraction bar, root overline and arc in gyou2 and gyou23. It also draws the
    ''' name box and the layout 4 rules in Form27_Load.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' pen2b draws only the three thicker rules of each layout 3 answer block.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random
    ''' <summary>
    ''' fonttype1 to fonttype4 stay Nothing until Form27_Load picks the plain or bold set: body
    ''' text, small digits, italic letters and title.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Filled from Form21 at load. moniti(1) picks the layout and moniti(10) the rule length.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Indexed by problem number, like mondai. Layout 3 draws the entry beside the problem and
    ''' again after an '=' under it. Layout 4 draws it under the rule, on the answer side only.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) is the instruction line drawn on both halves. The problem numbers typed into
    ''' Form21's four text boxes index the other entries. In layout 4 each chosen entry is split at
    ''' its first two backslashes into three parts.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Read at the problem number plus 0, 10 and 20 for layout 1, and plus 40 to 80 for layout 3.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Byte count of the string in Shift_JIS: 1 per ASCII or half-width character, 2 per full-width
    ''' character. Passing Nothing throws from GetByteCount.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' gyou2 and gyou23 pass a single character, so LenB equals that character's Length exactly
        ' when it encodes to one byte. This choice decides between the 14 px and 28 px steps
        ' there.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    '右からLength文字数を取得する関数
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' A length longer than the string returns the whole string; a negative length makes
        ' Substring throw. Example: sRight("abcd", 2) gives "cd", and sRight("abc", 5) gives
        ' "abc".
        If iLength <= stTarget.Length Then

            ' The start index is Length - iLength, so an iLength of 0 gives an empty string, and
            ' an iLength equal to the length gives Substring(0), the whole string. Passing Nothing
            ' throws when .Length is read.
            Return stTarget.Substring((stTarget.Length - iLength))

        Else

            ' Too long a request returns the input unchanged, with no padding added.
            Return stTarget

        End If

    End Function

    '左からLength文字数を取得する関数
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Same rule from the left. Example: sLeft("abcd", 2) gives "ab", and sLeft("abc", 5) gives
        ' "abc".
        If iLength <= stTarget.Length Then


            ' Substring(0, iLength) with iLength = 0 gives an empty string. As in sRight, a
            ' negative length throws and Nothing fails on .Length.
            Return stTarget.Substring(0, iLength)

        Else

            ' Same rule as sRight: a length beyond the string gives the whole string, unpadded.
            Return stTarget

        End If

    End Function
    ''' <summary>
    ''' Shows the printer dialog and then page setup. Cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'PrintDocumentオブジェクトを作成する
        Dim pd As New PrintDocument()
        ' The handler draws the whole sheet on a single page.
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
        '印刷の設定を行うダイアログ
        'プリンタの選択、部数の指定、用紙や印刷の向きを設定する
        Dim ppd As New PrintDialog()
        ' Linking the document lets the print dialog write the chosen printer, copies and range
        ' into pd.PrinterSettings. Print later uses those settings.
        ppd.Document = pd
        'プリンタの設定を行うダイアログ
        'ページサイズ、印刷の向き、余白、プリンタを選択する
        Dim psd As New PageSetupDialog()
        ' Both dialogs share pd, so choices from each reach the same document.
        psd.Document = pd
        ' EnableMetric makes the dialog show margins in millimetres where the system uses metric
        ' units, and convert them back to hundredths of an inch. The 150 set below therefore
        ' appears as about 38 mm.
        psd.EnableMetric = True
        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on each side. They are set
        ' before page setup opens, so the dialog starts from these values.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        'ダイアログを表示する
        If ppd.ShowDialog() = DialogResult.OK Then
            ' Page setup opens only after the print dialog returns OK. Once Document is set,
            ' psd.PageSettings is pd's default page settings, so margins edited there are the ones
            ' pd_PrintPage later receives as MarginBounds. Cancelling either dialog skips Print
            ' but still reaches the disposal below.
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If
        ' PrintDocument.Print raises PrintPage for every page before it returns, so disposing
        ' right after it does not cut the job short. The dialogs and the document are disposed
        ' whichever button the user pressed.
        psd.Dispose()
        ppd.Dispose()
        pd.Dispose()
    End Sub
    'PrintPageイベントハンドラ
    'ページを印刷するときに呼ばれる
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '印刷するページの余白内の領域
        Dim marginBounds As System.Drawing.Rectangle = e.MarginBounds
        '余白内に画像を印刷
        e.Graphics.DrawImage(PictureBox1.Image, marginBounds)
        '印刷するページがまだあるか
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" in fntc into a 30×60 bitmap, then stretches it to 30 wide and bai high on g3, 10
    ''' px left of and 13 px above (xx, yy).
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' Each call makes a fresh 30×60 scratch image, whitens it and draws the brace at its
        ' corner. The whole image is then stretched, white background included. Example:
        ' kakko(100, 50, 120) fills x = 90 to 120 and y = 37 to 157 on g3, and the opaque white
        ' hides anything already drawn in that box.
        Dim kakuimg As New Bitmap(30, 60)
        Dim kg As Graphics = Graphics.FromImage(kakuimg)
        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Width stays 30 and only the height follows bai. A bai of 60 keeps the brace at its drawn
        ' size, and 120 doubles it vertically.
        g3.DrawImage(kakuimg, xx - 10, yy - 13, 30, bai)
        kg.Dispose()
        kakuimg.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko but draws on g, the full sheet.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        ' Same scratch-image steps as kakko. The white box here lands on img, so gkakko must run
        ' before any text that shares its rectangle, or it covers that text.
        Dim kakuimg As New Bitmap(30, 60)
        Dim kg As Graphics = Graphics.FromImage(kakuimg)
        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The target is g, so with the 1040 px answer offset added to yy the brace can be placed
        ' on either half of the sheet.
        g.DrawImage(kakuimg, xx - 10, yy - 13, 30, bai)
        kg.Dispose()
        kakuimg.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one problem string onto g, the full sheet, starting at (xx, yy). Inline markers are
    ''' read for fractions, roots, brackets, exponents and italic segments, and the text wraps
    ''' according to su. st is consumed from the front, one character or one whole segment per pass.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' a is the pen offset in pixels within the current row, b the width used in half-width
        ' units, and c the row spacing.
        Dim a, b, c, d, e, f, p, ruu, rux, jo, z1, z2, zz, pritto, ppp, up As Integer

        ' stp is the working copy of a '&' radicand. It loses its first character on each inner
        ' pass, so Strings.Left always sees the next radicand character.
        Dim stp As String, stt As String, stb As String
        Dim mb As Boolean
        ' s1 and s2 receive the text cut out of a segment. For a '#' fraction, s1 is the numerator
        ' and s2 the denominator. For the other segments s2 only builds the padding spaces.
        Dim s, s1, s2 As String, t00, t01, t02 As String
        ' The scratch image is made per call and disposed at the end. A new Bitmap starts fully
        ' transparent, and the bracket branches whiten only its top 35 rows. After the 100-to-200
        ' px stretch, only the top 70 px land on the sheet as an opaque white box; the rest adds
        ' nothing.
        Dim kakuimg As New Bitmap(50, 100)
        Dim kg As Graphics = Graphics.FromImage(kakuimg)
        ' Every call starts with the lowered-denominator flag off. Only a marker or a denominator
        ' root inside this call turns it on.
        mb = False
        c = 40
        ' Every row is drawn 12 px below the y passed in. Raised exponents sit at yy - 12 and
        ' fraction bars 13 px below yy.
        yy = 12 + yy
        a = 0 : b = 0
        ' VB evaluates the For upper bound once, so this loop runs exactly as many times as st had
        ' characters on entry. Each pass removes the first character at the bottom. Segment
        ' markers remove more than one character, so they append spaces to st. That keeps the
        ' final Remove(0, 1) from running on an empty string before the last pass.
        For i = 1 To st.Length
            ' This marker sets mb and the next one clears it. mb lowers denominator characters by
            ' 4 px. Nothing else in this routine resets it, so once set it applies to every later
            ' fraction in the same call.
            If Strings.Left(st, 1) = "Þ" Then
                mb = True
            Else

                ' Both flag markers draw nothing and leave a and b unchanged. Each still uses one
                ' pass of the fixed-count loop and is removed at the bottom like any character.
                If Strings.Left(st, 1) = "Ý" Then
                    mb = False
                Else
                    ' Lowercase letters use the italic Latin font fonttype3. m and w get 22 px and
                    ' other letters 15 px. Each counts one unit of b.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        ' Letters sit at yy - 4, four px above body characters. Their advance is a
                        ' fixed number, not a measured width, so the bold italic face in the bold
                        ' set moves the pen by the same amounts as the plain one.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 22
                        Else
                            a = a + 15
                        End If
                        b = b + 1
                    Else
                        If Strings.Left(st, 1) = "$" Then
                            ' "$text$" segment. The leading marker is dropped and three spaces are
                            ' appended. The text up to the closing "$" is then cut out and
                            ' Length+2 spaces are appended in its place. The closing "$" stays
                            ' first and is removed at the bottom of the pass. Example: "$ab$x"
                            ' becomes "$x" followed by padding, and "ab" is drawn. Without a
                            ' closing "$", IndexOf returns -1 and Left throws.
                            st = st.Remove(0, 1) & "   "
                            e = st.IndexOf("$")
                            ' e is the index of the closing '$' in the shortened string, so s1 is
                            ' exactly the text between the markers. An empty segment "$$" gives e
                            ' = 0 and an empty s1, which draws nothing and adds 0 to both a and b.
                            s1 = Strings.Left(st, e)
                            s2 = ""
                            ' A segment of n characters is consumed in one pass, leaving n - 1
                            ' spare passes. Here e + 5 spaces are added against e + 1 spare
                            ' passes, so st never runs dry. Once the real text is used up, spare
                            ' passes read padding spaces through the default branch, each an
                            ' invisible 14 px and one unit. Example: "$ab$" has n = 4, so 3 spare
                            ' passes against 7 added spaces.
                            For j = 1 To (s1.Length + 2)
                                s2 = s2 & " "
                            Next
                            st = st.Remove(0, e) & s2
                            ' This text always uses fnti, whatever font set was chosen.
                            g.DrawString(s1, fnti, Brushes.Black, xx + a + 3, yy)
                            ' The italic "$" text advances 32 px per character but adds only its
                            ' character count to b.
                            a = a + s1.Length * 32
                            b = b + s1.Length
                        Else
                            If Strings.Left(st, 1) = "Ò" Then
                                ' Each small digit marker advances 12 px and counts one unit,
                                ' narrower than the 14 px step of a body digit. The digit comes
                                ' from fonttype2, so it follows the bold setting.
                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                a = a + 12
                                b = b + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                    a = a + 12
                                    b = b + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                                        a = a + 12
                                        b = b + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                                            a = a + 12
                                            b = b + 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' Bracket glyphs are drawn into the small scratch
                                                ' bitmap and stretched from 100 to 200 px high. That
                                                ' makes them tall enough to enclose a stacked
                                                ' fraction. The same scratch bitmap serves every
                                                ' bracket in the call, so its top area is refilled
                                                ' white before each glyph. The negative x, -7 for an
                                                ' opening bracket and -4 for a closing one, shifts
                                                ' the glyph left inside it.
                                                kg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                kg.DrawString("(", fonttype1, Brushes.Black, 16 - 23, 0)
                                                ' Example: with xx = 0, a = 100 and yy = 192 after
                                                ' the shift, the stretched image covers x = 105 to
                                                ' 155 and y = 180 to 380. Its white top 70 px hide
                                                ' anything already drawn from y = 180 to 250 in that
                                                ' span. Characters drawn later on the row paint over
                                                ' the white.
                                                g.DrawImage(kakuimg, xx + a + 5, yy - 12, 50, 200)
                                                a = a + 11
                                                b = b + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    kg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    kg.DrawString(")", fonttype1, Brushes.Black, 19 - 23, 0)
                                                    g.DrawImage(kakuimg, xx + a + 3, yy - 12, 50, 200)
                                                    ' A closing bracket advances 12 px (14 - 5 + 3); an
                                                    ' opening one advances 11.
                                                    a = a + 14 - 5 + 3
                                                    b = b + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        ' Braces reuse the bracket handling unchanged: the
                                                        ' same scratch image, the same negative x inside it,
                                                        ' the same stretch, and advances of 11 px for the
                                                        ' opening brace and 12 px for the closing one.
                                                        kg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        kg.DrawString("{", fonttype1, Brushes.Black, 16 - 23, 0)
                                                        g.DrawImage(kakuimg, xx + a + 5, yy - 12, 50, 200)
                                                        a = a + 11
                                                        b = b + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            kg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            kg.DrawString("}", fonttype1, Brushes.Black, 19 - 23, 0)
                                                            g.DrawImage(kakuimg, xx + a + 3, yy - 12, 50, 200)
                                                            a = a + 14 - 5 + 3
                                                            b = b + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                e = st.IndexOf("&")
                                                                s1 = Strings.Left(st, e)
                                                                s2 = ""
                                                                For j = 1 To (s1.Length + 2)
                                                                    s2 = s2 & " "
                                                                Next
                                                                st = st.Remove(0, e) & s2
                                                                ' "&radicand&" draws a root. The sign is drawn in
                                                                ' fnt, which stays non-bold even in bold mode. Each
                                                                ' radicand character then takes its own step: 18 px
                                                                ' for letters, 10 for "^" drawn as a small 2, 15 for
                                                                ' digits and similar marks, and 23 otherwise. The
                                                                ' radicand segment is cut out and padded like the
                                                                ' "$" segment.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                                                                ' The sign takes 19 px and one unit, and each
                                                                ' radicand character adds one more unit. A two-digit
                                                                ' radicand therefore counts three units toward
                                                                ' wrapping.
                                                                a = a + 19
                                                                b = b + 1
                                                                stp = s1
                                                                For j = 1 To s1.Length
                                                                    ' Radicand letters use fonttype3 at yy - 3, one px
                                                                    ' lower than letters in the main text at yy - 4.
                                                                    ' Every letter steps 18 px, wider than the 15 px of
                                                                    ' an ordinary letter outside a root.
                                                                    If Strings.Left(stp, 1) >= "a" And Strings.Left(stp, i) < "{" Then
                                                                        g.DrawString(Strings.Left(stp, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                                                                        ' Both branches add 18, so every radicand letter
                                                                        ' takes the same step.
                                                                        If Strings.Left(stp, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            a = a + 18
                                                                        Else
                                                                            a = a + 18
                                                                        End If
                                                                        b = b + 1
                                                                    Else
                                                                        If Strings.Left(stp, 1) = "^" Then
                                                                            ' A '^' inside a root draws its 2 in fntt, the plain
                                                                            ' small face, even in the bold set. It sits at the
                                                                            ' body baseline, not raised, and takes 10 px.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                                                            a = a + 10
                                                                            b = b + 1
                                                                        Else

                                                                            ' This range, apostrophe through 9 in character
                                                                            ' order, covers the digits and ( ) * + , - . / and
                                                                            ' gives them the narrower 15 px step.
                                                                            If Strings.Left(stp, 1) >= "'" And Strings.Left(stp, 1) < ":" Then
                                                                                ' Non-letters under the root sit at yy + 1, one px
                                                                                ' below main-text characters. Only this character
                                                                                ' range gets the 15 px step; any other character,
                                                                                ' such as a full-width one, takes 23 px.
                                                                                g.DrawString(Strings.Left(stp, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                                                                a = a + 15
                                                                                b = b + 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(stp, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                                                                a = a + 23
                                                                                b = b + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' The inner loop's bound is fixed at s1.Length, so
                                                                    ' stp is empty after the last pass and never read
                                                                    ' again.
                                                                    stp = stp.Remove(0, 1)
                                                                Next
                                                                ' The overline's start is estimated at 16 px per
                                                                ' radicand character back from the end, not from the
                                                                ' steps actually taken above. Its end is 5 px past
                                                                ' the last character. Example: for a one-digit
                                                                ' radicand the line runs from 6 px before the end to
                                                                ' 5 px after it.
                                                                g.DrawLine(pen1b, xx + a - s1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
                                                            Else
                                                                ' "@text@" writes the text as one string and
                                                                ' advances a flat 16 px per character.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    e = st.IndexOf("@")
                                                                    s1 = Strings.Left(st, e)
                                                                    s2 = ""
                                                                    For j = 1 To (s1.Length + 2)
                                                                        s2 = s2 & " "
                                                                    Next
                                                                    st = st.Remove(0, e) & s2
                                                                    ' The segment is drawn as one string, so its real
                                                                    ' width comes from the font. a counts a flat 16 px
                                                                    ' per character, and the next character starts there
                                                                    ' whatever the drawn width was.
                                                                    g.DrawString(s1, fonttype1, Brushes.Black, xx + a + 3, yy)
                                                                    a = a + s1.Length * 16
                                                                    b = b + s1.Length
                                                                Else
                                                                    ' "¢text¢" writes the text and an arc above it. The
                                                                    ' arc is 24 px wide for two characters and 36 px
                                                                    ' otherwise. It sweeps 170 degrees from 185, passing
                                                                    ' over the top, so it opens downward.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        e = st.IndexOf("¢")
                                                                        s1 = Strings.Left(st, e)
                                                                        s2 = ""
                                                                        For j = 1 To (s1.Length + 2)
                                                                            s2 = s2 & " "
                                                                        Next
                                                                        st = st.Remove(0, e) & s2
                                                                        g.DrawString(s1, fonttype1, Brushes.Black, xx + a + 3, yy)
                                                                        ' The arc starts 8 px right of the text and is 10 px
                                                                        ' tall from yy - 2. Only a two-character text gets
                                                                        ' the narrow 24 px arc; one- and three-character
                                                                        ' texts both get 36 px, while a still moves 16 px
                                                                        ' per character.
                                                                        If s1.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        a = a + s1.Length * 16
                                                                        b = b + s1.Length
                                                                    Else
                                                                        ' A plus drawn 10 px above a minus forms a
                                                                        ' plus-minus sign.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                                                                            ' The plus-minus sign takes 17 px and one unit,
                                                                            ' wider than a body character's 14 px.
                                                                            a = a + 17
                                                                            b = b + 1
                                                                        Else

                                                                            ' "^" draws a small 2 level with the text. The
                                                                            ' raised-2 and raised-3 markers draw theirs 12 px
                                                                            ' higher as exponents. The "~" and "¡" markers draw
                                                                            ' a small 3 and 4 level with the text.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                                                                                a = a + 12
                                                                                b = b + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                    a = a + 12
                                                                                    b = b + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                        a = a + 12
                                                                                        b = b + 1
                                                                                    Else


                                                                                        ' "#numerator/denominator#" draws a fraction. After
                                                                                        ' the marker is dropped, the numerator is cut at "/"
                                                                                        ' and the denominator at the closing "#". Each cut
                                                                                        ' is balanced by trailing spaces, as with the other
                                                                                        ' segments. Both "/" and the closing "#" must be
                                                                                        ' present, or Left receives -1 and throws. Example:
                                                                                        ' "#1/2#" gives s1 = "1" and s2 = "2".
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            e = st.IndexOf("/")
                                                                                            s1 = Strings.Left(st, e)
                                                                                            st = st.Remove(0, e + 1) & "                   　  "
                                                                                            e = st.IndexOf("#")
                                                                                            s2 = Strings.Left(st, e)
                                                                                            st = st.Remove(0, e) & "                    　 "
                                                                                            ' A 2 px gap comes before every fraction, including
                                                                                            ' the plain 0 and whole-number shortcuts below.
                                                                                            a = a + 2
                                                                                            ' A numerator of "0" is drawn as a plain 0. A
                                                                                            ' denominator of "1" draws the numerator alone. So
                                                                                            ' 0/5 shows as 0, and 7/1 shows as 7 with no bar.
                                                                                            If s1 = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                                                                                                a = a + 15
                                                                                                b = b + 1
                                                                                            Else
                                                                                                If s2 = "1" Then
                                                                                                    g.DrawString(s1, fonttype1, Brushes.Black, xx + a, yy)
                                                                                                    ' Whole numbers written as "#n/1#" step 15 px per
                                                                                                    ' character, one more than body digits. They count
                                                                                                    ' one unit per character, with no extra unit for a
                                                                                                    ' bar.
                                                                                                    a = a + s1.Length * 15
                                                                                                    b = b + s1.ToString.Length
                                                                                                Else
                                                                                                    ' Shorter numerator. ppp shifts it right by 7 px per
                                                                                                    ' missing character, half of the 14 px step, to
                                                                                                    ' centre it over the denominator. Example: 3 over 12
                                                                                                    ' gives ppp = 7.
                                                                                                    If s1.ToString.Length < s2.ToString.Length Then
                                                                                                        ppp = (s2.ToString.Length - s1.ToString.Length) * 7
                                                                                                        ' ruu is the numerator's own pen, starting 5 px
                                                                                                        ' right of the main pen. a does not move while the
                                                                                                        ' numerator and denominator are drawn; it advances
                                                                                                        ' once, after the bar.
                                                                                                        ruu = xx + a + 5
                                                                                                        ' These are reset for each fraction, so a root in
                                                                                                        ' one fraction does not widen or shift the next. mb
                                                                                                        ' is not among them and carries over.
                                                                                                        jo = 0 : z1 = 0 : rux = 0 : up = 0 : z2 = 0
                                                                                                        For c1 = 0 To s1.Length - 1
                                                                                                            If s1.Substring(c1, 1) = "√" Then
                                                                                                                ' The sign is drawn at numerator height, yy - 12,
                                                                                                                ' and the pen moves 17 px. zz records the new pen
                                                                                                                ' position, where the overline starts. z1 is 3 px
                                                                                                                ' further right.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, ruu + ppp, yy - 12)
                                                                                                                z1 = ruu + 15 + 5
                                                                                                                ruu = ruu + 15 + 2
                                                                                                                jo = 6
                                                                                                                up = 2
                                                                                                                zz = ruu
                                                                                                                ' pritto counts the characters from the root sign to
                                                                                                                ' the end of the numerator. The overline drawn after
                                                                                                                ' this loop spans 15 px per such character, less 7.
                                                                                                                pritto = s1.Length - s1.IndexOf("√")
                                                                                                            Else
                                                                                                                If s1.Substring(c1, 1) = "Æ" Then
                                                                                                                    ' In a numerator the two halves of the plus-minus
                                                                                                                    ' sit 10 px apart, at yy - 14 and yy - 4, and take
                                                                                                                    ' 14 px.
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, ruu + ppp, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, ruu + ppp, yy - 4)
                                                                                                                    ruu = ruu + 14
                                                                                                                Else
                                                                                                                    If s1.Substring(c1, 1) = "^" Then
                                                                                                                        ' A '^' in a numerator draws a raised 2, 4 px right
                                                                                                                        ' of the pen, and moves only 10 px.
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, ruu + ppp + 4, yy - 12)
                                                                                                                        ruu = ruu + 10
                                                                                                                    Else
                                                                                                                        ' Numerator letters sit at yy - 15 in this branch, 3
                                                                                                                        ' px above the numerator digits at yy - 12. Every
                                                                                                                        ' ordinary numerator character takes 14 px.
                                                                                                                        If s1.Substring(c1, 1) >= "a" And s1.Substring(c1, 1) <= "z" Then
                                                                                                                            g.DrawString(s1.Substring(c1, 1), fonttype3, Brushes.Black, ruu + ppp, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(s1.Substring(c1, 1), fonttype1, Brushes.Black, ruu + ppp, yy - 12)
                                                                                                                        End If

                                                                                                                        ruu = ruu + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If jo = 6 Then
                                                                                                                    If s1.Substring(c1, 1) = "+" Or s1.Substring(c1, 1) = "-" Then
                                                                                                                        rux = ruu + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The numerator overline is drawn whenever the
                                                                                                        ' numerator holds a root sign.
                                                                                                        If s1.IndexOf("√") >= 0 Then
                                                                                                            ' Example: numerator √2 over denominator 123, with X
                                                                                                            ' = xx + a + 5. Then ppp = 7 and zz = X + 17, and
                                                                                                            ' pritto = 2, so the overline runs from X + 24 to X
                                                                                                            ' + 47 at yy - 11.
                                                                                                            g.DrawLine(pen1b, zz + ppp, yy - 11, zz + ppp + 15 * pritto - 7, yy - 11)
                                                                                                        End If
                                                                                                        ' In this branch the denominator is not shifted. It
                                                                                                        ' starts at xx + a + 5 and steps a fixed 15 px per
                                                                                                        ' character, whatever the character is. Digits sit
                                                                                                        ' at yy + 11, letters at yy + 8, and a '^' 2 at yy +
                                                                                                        ' 13.
                                                                                                        For c2 = 0 To s2.Length - 1
                                                                                                            If s2.Substring(c2, 1) >= "a" And s2.Substring(c2, 1) <= "z" Then
                                                                                                                g.DrawString(s2.Substring(c2, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If s2.Substring(c2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' These two denominator markers draw a root sign
                                                                                                                    ' with an overline 10 or 25 px long. They also set
                                                                                                                    ' mb, so the remaining denominator characters sit 4
                                                                                                                    ' px lower under the sign.
                                                                                                                    If s2.Substring(c2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 8)
                                                                                                                        mb = True
                                                                                                                        ' The denominator root's overline sits at yy + 16
                                                                                                                        ' and starts 25 px right of the sign's x. Example: a
                                                                                                                        ' sign at the first position is drawn at xx + a + 5,
                                                                                                                        ' and its line runs from xx + a + 30 to +40 for one
                                                                                                                        ' root marker or to +55 for the other.
                                                                                                                        g.DrawLine(pen1b, xx + a + 15 + 15 * (c2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (c2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If s2.Substring(c2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 8)
                                                                                                                            mb = True
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + 15 * (c2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (c2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If mb = False Then
                                                                                                                                g.DrawString(s2.Substring(c2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(s2.Substring(c2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' In this branch the bar width comes from the
                                                                                                        ' denominator: 13 px per character plus 5, with the
                                                                                                        ' bar ending 8 px beyond that. Example: a two-digit
                                                                                                        ' denominator gives f = 31, a bar from xx+a+5 to
                                                                                                        ' xx+a+44, and a advances by 43.
                                                                                                        f = s2.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + f + 13, 25 + yy - 12)
                                                                                                        a = a + f + 7 + 5
                                                                                                        ' b grows by the denominator length plus one. A
                                                                                                        ' fraction therefore counts one unit wider than its
                                                                                                        ' bottom row toward wrapping.
                                                                                                        b = b + s2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Numerator at least as long as the denominator.
                                                                                                        ' Here ppp centres the denominator under it instead.
                                                                                                        ' up adds 2 px more once a root sign has been seen
                                                                                                        ' in the numerator.
                                                                                                        ppp = (s1.ToString.Length - s2.ToString.Length) * 7
                                                                                                        ruu = xx + a + 5
                                                                                                        jo = 0 : z1 = 0 : rux = 0 : up = 0 : z2 = 0
                                                                                                        For c1 = 0 To s1.Length - 1
                                                                                                            If s1.Substring(c1, 1) = "√" Then
                                                                                                                ' In this branch the numerator is drawn at ruu with
                                                                                                                ' no ppp added; only the denominator is shifted to
                                                                                                                ' centre it.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, ruu, yy - 12)
                                                                                                                z1 = ruu + 15 + 5
                                                                                                                ruu = ruu + 15 + 2
                                                                                                                jo = 6
                                                                                                                up = 2
                                                                                                            Else
                                                                                                                If s1.Substring(c1, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, ruu, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, ruu, yy - 4)
                                                                                                                    ruu = ruu + 14
                                                                                                                Else
                                                                                                                    If s1.Substring(c1, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, ruu + 4, yy - 12)
                                                                                                                        ruu = ruu + 10
                                                                                                                    Else
                                                                                                                        If s1.Substring(c1, 1) >= "a" And s1.Substring(c1, 1) <= "z" Then
                                                                                                                            ' Numerator letters sit at yy - 17 here, 5 px above
                                                                                                                            ' the digits. The shorter-numerator branch lifts
                                                                                                                            ' them only 3 px.
                                                                                                                            g.DrawString(s1.Substring(c1, 1), fonttype3, Brushes.Black, ruu, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(s1.Substring(c1, 1), fonttype1, Brushes.Black, ruu, yy - 12)
                                                                                                                        End If
                                                                                                                        ruu = ruu + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' rux records where a + or - after the root sign was
                                                                                                                ' drawn. The root's overline can then stop before
                                                                                                                ' the following term instead of running over it.
                                                                                                                If jo = 6 Then
                                                                                                                    If s1.Substring(c1, 1) = "+" Or s1.Substring(c1, 1) = "-" Then
                                                                                                                        rux = ruu + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' When the numerator held a root, its overline runs
                                                                                                        ' from just after the sign (z1) either to rux, if a
                                                                                                        ' term follows, or to 5 px past the numerator's end.
                                                                                                        ' Example: for √3+1 the bar covers only the 3.
                                                                                                        If jo = 6 Then
                                                                                                            z2 = ruu + 5
                                                                                                            ' Example: √3+1 with X = xx + a + 5 gives z1 = X +
                                                                                                            ' 20, rux = X + 36 and z2 = X + 64, so the line runs
                                                                                                            ' from X + 20 to X + 36. rux keeps the last + or -
                                                                                                            ' after the root, so in √3+1-2 the line reaches the
                                                                                                            ' minus sign.
                                                                                                            If z2 > rux And rux > 0 Then
                                                                                                                g.DrawLine(pen1b, z1, yy - 11, rux, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, z1, yy - 11, z2, yy - 11)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' Example: 12 over 5 gives ppp = 7 and up = 0, so
                                                                                                        ' the 5 starts at xx + a + 12. With √2 over 5, up =
                                                                                                        ' 2 puts it at xx + a + 14.
                                                                                                        For c2 = 0 To s2.Length - 1
                                                                                                            If s2.Substring(c2, 1) >= "a" And s2.Substring(c2, 1) <= "z" Then
                                                                                                                g.DrawString(s2.Substring(c2, 1), fonttype3, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If s2.Substring(c2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If s2.Substring(c2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 8)
                                                                                                                        mb = True
                                                                                                                        g.DrawLine(pen1b, xx + a + 15 + ppp + up + 15 * (c2 + 1), 25 + yy - 9, xx + a + 15 + ppp + up + 15 * (c2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If s2.Substring(c2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 8)
                                                                                                                            mb = True
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + ppp + up + 15 * (c2 + 1), 25 + yy - 9, xx + a + 15 + ppp + up + 15 * (c2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If mb = False Then
                                                                                                                                g.DrawString(s2.Substring(c2, 1), fonttype1, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(s2.Substring(c2, 1), fonttype1, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Bar width from the numerator: 14 px per character
                                                                                                        ' plus 5, plus jo = 6 when a root sign widened it.
                                                                                                        ' Example: 12 over 5 gives f = 33, and a advances by
                                                                                                        ' 40. With a root in the numerator it advances 6 px
                                                                                                        ' more.
                                                                                                        f = s1.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + f + 7 + jo, 25 + yy - 12)
                                                                                                        a = a + f + 7 + 5 + jo - 5
                                                                                                        b = b + s1.ToString.Length + 1
                                                                                                    End If

                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Anything no marker branch takes, such as digits,
                                                                                            ' spaces and kana, is drawn at yy in fonttype1. Its
                                                                                            ' step follows the byte count below, not the drawn
                                                                                            ' width.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                                                                                            ' The Shift_JIS byte count separates half-width from
                                                                                            ' full-width characters. One byte gives a 14 px step
                                                                                            ' and one unit of b. Two bytes give a 28 px step and
                                                                                            ' two units. Wrapping by b therefore treats a
                                                                                            ' full-width character as two half-width ones.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                a = a + 14
                                                                                                b = b + 1
                                                                                            Else

                                                                                                ' The degree sign takes two bytes in Shift_JIS but
                                                                                                ' is narrow on the page. It advances only 12 px
                                                                                                ' while still counting as two units.
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    a = a + 12
                                                                                                Else
                                                                                                    a = a + 28
                                                                                                End If
                                                                                                b = b + 2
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
            ' Wrap rule. A new line starts once b reaches su*2 half-width units or the pen has
            ' moved more than 27*su pixels. With su = 30 that is 60 units or 810 px. With su = 35
            ' it is 70 units or 945 px. With su = 20 it is 40 units or 540 px, and with su = 15 it
            ' is 30 units or 405 px.
            If b >= su * 2 Or a > 27 * su Then
                ' A following full stop or comma, full-width, half-width or ASCII, is drawn at the
                ' end of this line so it never opens the next one. The extra space balances the
                ' added Remove. That Remove drops the current character, and the Remove at the
                ' bottom of the pass then drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current pen and a is not advanced, since the
                    ' reset below starts the next line at xx anyway.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' Only yy moves, by c = 40 px. Every wrapped line starts again at xx with a and b
                ' back at zero.
                d = a : b = 0 : yy = yy + c : a = 0
            End If

            ' The removal comes after the wrap check. During that check the character just drawn
            ' is still first in st, so Mid(st, 2, 1) is the following character.
            st = st.Remove(0, 1)
        Next
        kg.Dispose()
        kakuimg.Dispose()
    End Sub
    ''' <summary>
    ''' Same marker rules and wrap rule as gyou2, but its glyphs go to g3, the 300×600 bitmap. Its
    ''' bracket scratch bitmap is cleared in full (50×100). Its denominators have no root markers,
    ''' and mb is not used here.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim a, b, c, d, e, f As Integer
        Dim rx1, ry1, rx2, rx3 As Integer
        Dim s, s1, s2 As String, t00, t01, t02 As String
        Dim rux, ruu, jo, z1, z2, ppp, up, moji, textnum1, textnum2, textnum3, fukuatai, tenka, zenkaku, honto, kuukan As Integer
        Dim kakuimg As New Bitmap(50, 100)
        Dim kg As Graphics = Graphics.FromImage(kakuimg)
        ' Rows are 40 px apart and the 12 px shift below is the same as in gyou2, so line geometry
        ' on g3 matches what gyou2 produces on the sheet.
        c = 40
        yy = 12 + yy
        a = 0 : b = 0
        For i = 1 To st.Length
            ' Here the letter test is a plain a-to-z range on the first character. Only lowercase
            ' ASCII letters take the italic path, at the same yy - 4 and the same 15 or 22 px
            ' steps as gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    e = st.IndexOf("$")
                    s1 = Strings.Left(st, e)
                    s2 = ""
                    For j = 1 To (s1.Length + 2)
                        s2 = s2 & " "
                    Next
                    st = st.Remove(0, e) & s2
                    g3.DrawString(s1, fnti, Brushes.Black, xx + a + 3, yy)
                    a = a + s1.Length * 32
                    b = b + s1.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        b = b + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                            a = a + 12
                            b = b + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                                a = a + 12
                                b = b + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                                    a = a + 12
                                    b = b + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then
                                        ' Filling all 100 rows makes the whole stretched image
                                        ' opaque. Each bracket therefore lays a 50×200 white box
                                        ' from yy - 12 downward on g3, covering anything already
                                        ' drawn in that area.
                                        kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        kg.DrawString("(", fonttype1, Brushes.Black, 16 - 23, 0)
                                        g3.DrawImage(kakuimg, xx + a + 5, yy - 12, 50, 200)
                                        a = a + 11
                                        b = b + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            kg.DrawString(")", fonttype1, Brushes.Black, 19 - 23, 0)
                                            g3.DrawImage(kakuimg, xx + a + 3, yy - 12, 50, 200)
                                            a = a + 14 - 5 + 3
                                            b = b + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                kg.DrawString("{", fonttype1, Brushes.Black, 16 - 23, 0)
                                                g3.DrawImage(kakuimg, xx + a + 5, yy - 12, 50, 200)
                                                a = a + 11
                                                b = b + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    kg.DrawString("}", fonttype1, Brushes.Black, 19 - 23, 0)
                                                    g3.DrawImage(kakuimg, xx + a + 3, yy - 12, 50, 200)
                                                    a = a + 14 - 5 + 3
                                                    b = b + 1
                                                Else
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        e = st.IndexOf("&")
                                                        s1 = Strings.Left(st, e)
                                                        s2 = ""
                                                        For j = 1 To (s1.Length + 2)
                                                            s2 = s2 & " "
                                                        Next
                                                        st = st.Remove(0, e) & s2
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                                                        a = a + 19
                                                        b = b + 1
                                                        s = s1
                                                        For j = 1 To s1.Length
                                                            If Strings.Left(s, 1) >= "a" And Strings.Left(s, i) < "{" Then
                                                                ' Radicand letters always use fntcc, the plain
                                                                ' italic face, even in the bold set. gyou2 uses
                                                                ' fonttype3 at this spot.
                                                                g3.DrawString(Strings.Left(s, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                                                                If Strings.Left(s, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    a = a + 18
                                                                Else
                                                                    a = a + 18
                                                                End If
                                                                b = b + 1
                                                            Else
                                                                If Strings.Left(s, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                                                    a = a + 10
                                                                    b = b + 1
                                                                Else
                                                                    If Strings.Left(s, 1) >= "'" And Strings.Left(s, 1) < ":" Then
                                                                        ' Radicand digits and symbols use fnt here, where
                                                                        ' gyou2 uses fonttype1. Only gyou2 therefore follows
                                                                        ' the bold setting inside a root.
                                                                        g3.DrawString(Strings.Left(s, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                                                        a = a + 15
                                                                        b = b + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(s, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                                                        a = a + 23
                                                                        b = b + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            s = s.Remove(0, 1)
                                                        Next
                                                        ' Same overline estimate as gyou2: 16 px per
                                                        ' radicand character back from the pen, plus 10, to
                                                        ' 5 px past the pen, at yy + 1 on g3.
                                                        g3.DrawLine(pen1b, xx + a - s1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            e = st.IndexOf("@")
                                                            s1 = Strings.Left(st, e)
                                                            s2 = ""
                                                            For j = 1 To (s1.Length + 2)
                                                                s2 = s2 & " "
                                                            Next
                                                            st = st.Remove(0, e) & s2
                                                            ' The text is drawn as one string at the flat 16 px
                                                            ' per character, exactly as gyou2 does for this
                                                            ' segment.
                                                            g3.DrawString(s1, fonttype1, Brushes.Black, xx + a + 3, yy)
                                                            a = a + s1.Length * 16
                                                            b = b + s1.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                e = st.IndexOf("¢")
                                                                s1 = Strings.Left(st, e)
                                                                s2 = ""
                                                                For j = 1 To (s1.Length + 2)
                                                                    s2 = s2 & " "
                                                                Next
                                                                st = st.Remove(0, e) & s2
                                                                g3.DrawString(s1, fonttype1, Brushes.Black, xx + a + 3, yy)
                                                                If s1.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                a = a + s1.Length * 16
                                                                b = b + s1.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                                                                    a = a + 17
                                                                    b = b + 1
                                                                Else

                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                                                                        a = a + 12
                                                                        b = b + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                            a = a + 12
                                                                            b = b + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                a = a + 12
                                                                                b = b + 1
                                                                            Else


                                                                                ' The cuts, padding, 2 px gap and the two shortcuts
                                                                                ' match gyou2, so a fraction string takes the same
                                                                                ' width and units on g3 as on the sheet.
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    e = st.IndexOf("/")
                                                                                    s1 = Strings.Left(st, e)
                                                                                    st = st.Remove(0, e + 1) & "                   　  "
                                                                                    e = st.IndexOf("#")
                                                                                    s2 = Strings.Left(st, e)
                                                                                    st = st.Remove(0, e) & "                    　 "
                                                                                    a = a + 2
                                                                                    If s1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                                                                                        a = a + 15
                                                                                        b = b + 1
                                                                                    Else
                                                                                        If s2 = "1" Then
                                                                                            g3.DrawString(s1, fonttype1, Brushes.Black, xx + a, yy)
                                                                                            a = a + s1.Length * 15
                                                                                            b = b + s1.ToString.Length
                                                                                        Else
                                                                                            If s1.ToString.Length < s2.ToString.Length Then
                                                                                                ppp = (s2.ToString.Length - s1.ToString.Length) * 7
                                                                                                ruu = xx + a + 5
                                                                                                jo = 0 : z1 = 0 : rux = 0 : up = 0 : z2 = 0
                                                                                                For c1 = 0 To s1.Length - 1
                                                                                                    If s1.Substring(c1, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, ruu + ppp, yy - 12)
                                                                                                        z1 = ruu + 15 + 5
                                                                                                        ruu = ruu + 15 + 2
                                                                                                        ' Here the numerator overline is drawn as soon as
                                                                                                        ' the root sign is met, to 15 px per remaining
                                                                                                        ' character less 7. Example: √2 over 123, with X =
                                                                                                        ' xx + a + 5, runs from X + 24 to X + 47, the same
                                                                                                        ' span gyou2 gives after its loop.
                                                                                                        g3.DrawLine(pen1b, ruu + ppp, yy - 11, ruu + ppp + 15 * (s1.Length - c1) - 7, yy - 11)
                                                                                                        jo = 6
                                                                                                        up = 2

                                                                                                    Else
                                                                                                        If s1.Substring(c1, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, ruu + ppp, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, ruu + ppp, yy - 4)
                                                                                                            ruu = ruu + 14
                                                                                                        Else
                                                                                                            If s1.Substring(c1, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, ruu + ppp + 4, yy - 12)
                                                                                                                ruu = ruu + 10
                                                                                                            Else
                                                                                                                If s1.Substring(c1, 1) >= "a" And s1.Substring(c1, 1) <= "z" Then
                                                                                                                    g3.DrawString(s1.Substring(c1, 1), fonttype3, Brushes.Black, ruu + ppp, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(s1.Substring(c1, 1), fonttype1, Brushes.Black, ruu + ppp, yy - 12)
                                                                                                                End If

                                                                                                                ruu = ruu + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If jo = 6 Then
                                                                                                            If s1.Substring(c1, 1) = "+" Or s1.Substring(c1, 1) = "-" Then
                                                                                                                rux = ruu + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' In this branch every denominator character steps
                                                                                                ' 15 px from xx + a + 5. Letters are italic and
                                                                                                ' everything else, including '^', is drawn as itself
                                                                                                ' in fonttype1 at yy + 11.
                                                                                                For c2 = 0 To s2.Length - 1
                                                                                                    If s2.Substring(c2, 1) >= "a" And s2.Substring(c2, 1) <= "z" Then
                                                                                                        g3.DrawString(s2.Substring(c2, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(s2.Substring(c2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * c2, 23 + +yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                f = s2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + f + 13, 25 + yy - 12)
                                                                                                a = a + f + 7 + 5
                                                                                                b = b + s2.ToString.Length + 1
                                                                                            Else
                                                                                                ppp = (s1.ToString.Length - s2.ToString.Length) * 7
                                                                                                ruu = xx + a + 5
                                                                                                jo = 0 : z1 = 0 : rux = 0 : up = 0 : z2 = 0
                                                                                                For c1 = 0 To s1.Length - 1
                                                                                                    If s1.Substring(c1, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, ruu, yy - 12)
                                                                                                        z1 = ruu + 15 + 5
                                                                                                        ruu = ruu + 15 + 2
                                                                                                        jo = 6
                                                                                                        up = 2
                                                                                                    Else
                                                                                                        If s1.Substring(c1, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, ruu, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, ruu, yy - 4)
                                                                                                            ruu = ruu + 14
                                                                                                        Else
                                                                                                            If s1.Substring(c1, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, ruu + 4, yy - 12)
                                                                                                                ruu = ruu + 10
                                                                                                            Else
                                                                                                                If s1.Substring(c1, 1) >= "a" And s1.Substring(c1, 1) <= "z" Then
                                                                                                                    g3.DrawString(s1.Substring(c1, 1), fonttype3, Brushes.Black, ruu, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(s1.Substring(c1, 1), fonttype1, Brushes.Black, ruu, yy - 12)
                                                                                                                End If
                                                                                                                ruu = ruu + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If jo = 6 Then
                                                                                                            If s1.Substring(c1, 1) = "+" Or s1.Substring(c1, 1) = "-" Then
                                                                                                                rux = ruu + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If jo = 6 Then
                                                                                                    z2 = ruu + 5
                                                                                                    ' Same overline choice as gyou2: √3+1 again stops at
                                                                                                    ' X + 36, at the last + or - recorded after the
                                                                                                    ' sign.
                                                                                                    If z2 > rux And rux > 0 Then
                                                                                                        g3.DrawLine(pen1b, z1, yy - 11, rux, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, z1, yy - 11, z2, yy - 11)
                                                                                                    End If
                                                                                                End If

                                                                                                For c2 = 0 To s2.Length - 1
                                                                                                    If s2.Substring(c2, 1) >= "a" And s2.Substring(c2, 1) <= "z" Then
                                                                                                        ' The denominator is shifted by ppp plus the 2 px up
                                                                                                        ' once a root was seen. Without root markers or the
                                                                                                        ' lowered flag, each character sits at yy + 11, or
                                                                                                        ' at yy + 8 for letters.
                                                                                                        g3.DrawString(s2.Substring(c2, 1), fonttype3, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(s2.Substring(c2, 1), fonttype1, Brushes.Black, xx + a + 5 + ppp + up + 15 * c2, 23 + +yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                f = s1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + f + 7 + jo, 25 + yy - 12)
                                                                                                a = a + f + 7 + 5 + jo - 5
                                                                                                b = b + s1.ToString.Length + 1
                                                                                            End If

                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Same byte-count step as gyou2: 14 px and one unit
                                                                                    ' for a single-byte character, 28 px and two units
                                                                                    ' otherwise, with the degree sign at 12 px.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        a = a + 14
                                                                                        b = b + 1
                                                                                    Else

                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            a = a + 12
                                                                                        Else
                                                                                            a = a + 28
                                                                                        End If
                                                                                        b = b + 2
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
            ' The wrap budget is the same as in gyou2, so a given su breaks lines at the same unit
            ' count and pixel width on g3.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a : b = 0 : yy = yy + c : a = 0
            End If

            st = st.Remove(0, 1)
        Next
        ' The scratch image is released at the end of each call, so every call starts from a fresh
        ' transparent bitmap.
        kg.Dispose()
        kakuimg.Dispose()
    End Sub

    ''' <summary>
    ''' Builds both sheets on img: the questions in the top half and the answers from y = 1040.
    ''' Everything is read from Form21, which must already be loaded and filled in before this form
    ''' loads.
    ''' </summary>
    Private Sub Form27_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim type1, type2, type3, type4 As Boolean, vv11 As String, vv12 As String
        Dim kurai, suu As Integer
        Dim z1, z2, z3, ten, k As Integer
        Dim a, b, x7, ys As Integer, k1 As Integer
        ' kk(1) to kk(4) hold the problem numbers, one per slot in the two-column grid. Each
        ' slot's mondai, monstkota and monkotas entries are read through these.
        Dim kk(4) As Integer
        Dim s, s1, s2, t02 As String, ix As Integer
        ' The font set must be chosen before any gyou2 call. gyou2 draws with fonttype1 to
        ' fonttype3, and they stay Nothing until this point. RadioButton1 selects the bold set.
        If Form21.RadioButton1.Checked = True Then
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

        ' Copies indices 0 to 100 only, although mondai has 121 slots.
        For i = 0 To 100
            ' The arrays are copied once, when the form loads. The moniti(1) rewrite below touches
            ' only this copy, and edits made later in Form21 do not reach a sheet already drawn.
            mondai(i) = Form21.mondai(i)
            moniti(i) = Form21.moniti(i)
            monstkota(i) = Form21.monstkota(i)
            monkotas(i) = Form21.monkotas(i)
        Next

        ' The four problem numbers come from text boxes and are converted to Integer implicitly,
        ' so each must be a whole number and a valid index into mondai. The layout 3 answer reads
        ' monstkota up to the number plus 80, so there it must not exceed 20.
        kk(1) = Form21.TextBox3.Text
        kk(2) = Form21.TextBox4.Text
        kk(3) = Form21.TextBox5.Text
        kk(4) = Form21.TextBox6.Text
        ' A new Bitmap starts transparent. Filling it white gives the printed and copied image a
        ' white page.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        If Form21.RadioButton40.Checked = True Then
            ' RadioButton40 puts the fixed title word plus TextBox1 at x = 190. Otherwise TextBox2
            ' alone is drawn at x = 100.
            g.DrawString("小テスト" & Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form21.RadioButton3.Checked = True Then
            ' Name box from x = 740 to 1290 and y = 30 to 90, drawn only when RadioButton3 is on.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' a = 1040 is the vertical offset of the answer sheet within the 1940 px image. b = 70
        ' indents the "=" answer lines.
        a = 1040 : b = 70
        If Form21.RadioButton40.Checked = True Then
            ' The answer title adds a fixed suffix to whichever title the question half used. It
            ' is drawn at y = 1050, the question title's position plus the 1040 px offset.
            g.DrawString("小テスト" & Form21.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form21.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form21.RadioButton3.Checked = True Then
            ' The name box is repeated 1040 px lower, at y = 1070 to 1130, on the answer half.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If
        ' Layout 2 is drawn exactly as layout 1. Only the local copy changes, not Form21.moniti.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 1 Then
            ' mondai(0) holds the instruction line, wrapped at su = 20: 40 units or 540 px.
            gyou2(0, 90, mondai(0), 20)
            For i2 = 1 To 4
                If i2 Mod 2 = 0 Then

                    ' Two columns. Odd problems sit at x = 0, y = 190*i2 - 10; even problems at x
                    ' = 650, y = 190*i2 - 200. So (1) and (2) share y = 180, and (3) and (4) share
                    ' y = 560. StrConv with vbWide makes the number full-width, so it counts two
                    ' units.
                    gyou2(650, 190 * i2 - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")  " & mondai(kk(i2)), 30)
                Else
                    gyou2(0, 190 * i2 + 190 - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")  " & mondai(kk(i2)), 30)
                End If
            Next
        End If

        ' Answer sheet for layouts 1 and 2. The same problems are drawn with su = 35. Then up to
        ' three "=" lines follow at +50, +100 and +150, taken from monstkota at the problem
        ' number, +10 and +20. An empty entry leaves its row blank; later rows keep their place.
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For i2 As Integer = 1 To 4
                If i2 Mod 2 = 0 Then
                    ' Example: for (2), the answer problem is at y = 380 + 1040 - 200 = 1220, and
                    ' its '=' lines are at 1270, 1320 and 1370, starting 70 px right of the
                    ' problem's x. Problems (3) and (4) share y = 1600.
                    gyou2(650, 190 * i2 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")  " & mondai(kk(i2)), 35)
                    If monstkota(kk(i2)) <> "" Then gyou2(b + 650, 190 * i2 + a - 200 + 50, "=" & monstkota(kk(i2)), 35)
                    If monstkota(kk(i2) + 10) <> "" Then gyou2(b + 650, 190 * i2 + a + 50 - 200 + 50, "=" & monstkota(kk(i2) + 10), 35)
                    If monstkota(kk(i2) + 20) <> "" Then gyou2(b + 650, 190 * i2 + a + 100 - 200 + 50, "=" & monstkota(kk(i2) + 20), 35)
                Else
                    gyou2(0, 190 * i2 + 190 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")  " & mondai(kk(i2)), 35)
                    ' For (1), y = 190 + 190 + 1040 - 200 = 1220, level with (2). Its '=' lines
                    ' start at x = 70. An empty entry is skipped, and its row stays blank.
                    If monstkota(kk(i2)) <> "" Then gyou2(b, 190 * i2 + 190 + a - 200 + 50, "=" & monstkota(kk(i2)), 35)
                    If monstkota(kk(i2) + 10) <> "" Then gyou2(b, 190 * i2 + 190 + a + 50 - 200 + 50, "=" & monstkota(kk(i2) + 10), 35)
                    If monstkota(kk(i2) + 20) <> "" Then gyou2(b, 190 * i2 + 190 + a + 100 - 200 + 50, "=" & monstkota(kk(i2) + 20), 35)
                End If
            Next
        End If
        ' Layout 3's question half is drawn exactly as layout 1's: the same instruction line, the
        ' same positions and the same su = 30.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i2 As Integer = 1 To 4
                If i2 Mod 2 = 0 Then

                    gyou2(650, 190 * i2 - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")  " & mondai(kk(i2)), 30)
                Else
                    gyou2(0, 190 * i2 + 190 - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")  " & mondai(kk(i2)), 30)
                End If
            Next
        End If
        ' Layout 3 answer. The problem text is drawn at the column edge and monkotas 400 px in on
        ' the same row. monstkota entries from the problem number +40 to +80 then step down 30 px
        ' at a time and further right. Rules are drawn at +40, +100 and +160 to close each part.
        If moniti(1) = 3 Then
            ' b = 300 moves the worked block right of the problem text.
            b = 300
            For i2 As Integer = 1 To 4
                If i2 Mod 2 = 0 Then
                    ' This label has no spaces after the closing bracket, unlike layout 1.
                    gyou2(650, 190 * i2 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")" & mondai(kk(i2)), 35)
                    ' For even problems monkotas starts at x = 650 + 300 + 100 = 1050, and for odd
                    ' ones at x = 400. Both are on the problem's own row.
                    gyou2(b + 650 + 100, 190 * i2 + a - 200, monkotas(kk(i2)), 35)
                    ' The steps move 30 px down each time. For even problems their x values are
                    ' 993, 1050, 1100, 1100, 1160 and 1160, and for odd ones 343, 400, 450, 450,
                    ' 510 and 510. An empty string makes gyou2's loop run zero times, so an
                    ' unfilled step leaves only a gap.
                    gyou2(b + 650 + 43, 190 * i2 + a - 200 + 30, monstkota(kk(i2) + 40), 35)
                    gyou2(b + 650 + 100, 190 * i2 + a - 200 + 60, monstkota(kk(i2) + 50), 35)
                    gyou2(b + 650 + 150, 190 * i2 + a - 200 + 90, monstkota(kk(i2) + 60), 35)
                    gyou2(b + 650 + 150, 190 * i2 + a - 200 + 120, monstkota(kk(i2) + 70), 35)
                    gyou2(b + 650 + 210, 190 * i2 + a - 200 + 150, monstkota(kk(i2) + 80), 35)
                    gyou2(b + 650 + 210, 190 * i2 + a - 200 + 180, monstkota(kk(i2) + 80), 35)
                    ' Example for (2), whose row is at y = 1220: rules at y = 1260 from x = 1041
                    ' to 1250, at 1320 from 1043 to 1250, and at 1380 from 1100 to 1250.
                    g.DrawLine(pen2b, b + 650 + 100 - 9, 190 * i2 + a - 200 + 40, b + 650 + 300, 190 * i2 + a - 200 + 40)
                    g.DrawLine(pen2b, b + 650 + 100 - 7, 190 * i2 + a - 200 + 100, b + 650 + 300, 190 * i2 + a - 200 + 100)
                    g.DrawLine(pen2b, b + 650 + 100 + 50, 190 * i2 + a - 200 + 160, b + 650 + 300, 190 * i2 + a - 200 + 160)
                    ' An "=" line with monkotas goes 50 px under the problem and 70 px in.
                    gyou2(650 + 70, 190 * i2 + a - 200 + 50, "=" & monkotas(kk(i2)), 35)
                Else
                    gyou2(0, 190 * i2 + 190 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")" & mondai(kk(i2)), 35)
                    ' The odd-problem block mirrors the even one 650 px to the left, with monkotas
                    ' at x = 400 on the problem's row.
                    gyou2(b + 100, 190 * i2 + 190 + a - 200, monkotas(kk(i2)), 35)
                    gyou2(b + 43, 190 * i2 + 190 + a - 200 + 30, monstkota(kk(i2) + 40), 35)
                    gyou2(b + 100, 190 * i2 + 190 + a - 200 + 60, monstkota(kk(i2) + 50), 35)
                    gyou2(b + 150, 190 * i2 + 190 + a - 200 + 90, monstkota(kk(i2) + 60), 35)
                    gyou2(b + 150, 190 * i2 + 190 + a - 200 + 120, monstkota(kk(i2) + 70), 35)
                    gyou2(b + 210, 190 * i2 + 190 + a - 200 + 150, monstkota(kk(i2) + 80), 35)
                    gyou2(b + 210, 190 * i2 + 190 + a - 200 + 180, monstkota(kk(i2) + 80), 35)
                    ' Example for (1), also at y = 1220: rules at y = 1260 and 1320 from x = 391
                    ' to 600, and at 1380 from 450 to 600.
                    g.DrawLine(pen2b, b + 100 - 9, 190 * i2 + 190 + a - 200 + 40, b + 300, 190 * i2 + 190 + a - 200 + 40)
                    g.DrawLine(pen2b, b + 100 - 9, 190 * i2 + 190 + a - 200 + 100, b + 300, 190 * i2 + 190 + a - 200 + 100)
                    g.DrawLine(pen2b, b + 100 + 50, 190 * i2 + 190 + a - 200 + 160, b + 300, 190 * i2 + 190 + a - 200 + 160)
                    ' The '=' line for odd problems starts at x = 70, under the problem text, 50
                    ' px below its row.
                    gyou2(0 + 70, 190 * i2 + 190 + a - 200 + 50, "=" & monkotas(kk(i2)), 35)
                End If
            Next
        End If

        ' Resets the offsets for the question side of layout 4: no vertical shift and no indent.
        a = 0 : b = 0
        ' moniti(10) = 3 lengthens the layout 4 rule by 30 px, from 180 to 210.
        If moniti(10) = 3 Then
            k = 30
        Else
            k = 0
        End If
        ' Layout 4. Each chosen mondai entry must hold two backslashes. It is split into s1, s2
        ' and t02; a missing backslash gives IndexOf -1, and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i2 As Integer = 1 To 4
                ' s1 is the text before the first backslash and s2 the text between the first two.
                ' t02 is everything after the second, further backslashes included. Example:
                ' "a\b\c" gives s1 = "a", s2 = "b" and t02 = "c".
                s1 = "" : s2 = "" : t02 = "" : s = mondai(kk(i2))
                ix = s.IndexOf("\") : s1 = s.Substring(0, ix) : s = s.Substring(ix + 1)
                ix = s.IndexOf("\") : s2 = s.Substring(0, ix) : t02 = s.Substring(ix + 1)
                If i2 Mod 2 = 0 Then
                    ' Only the bracketed number is drawn at the row start here. The three parts of
                    ' the mondai entry are placed separately, each wrapped at su = 15.
                    gyou2(650 + b, 190 * i2 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")", 35)
                    ' s2 goes 100 px in and 30 px down, s1 goes 140 px in on the top row, and t02
                    ' goes 140 px in on the second row. A rule is drawn 72 px below the row top.
                    gyou2(650 + b + 100, 190 * i2 + a - 200 + 30, s2, 15)
                    gyou2(650 + b + 100 + 40, 190 * i2 + a - 200, s1, 15)
                    gyou2(650 + b + 100 + 40, 190 * i2 + a - 200 + 30, t02, 15)
                    ' Example for (2), whose row top is y = 180: the rule runs at y = 252 from x =
                    ' 750 to 930, or to 960 when moniti(10) is 3. It starts at the same x as s2.
                    g.DrawLine(pen1b, 650 + b + 100, 190 * i2 + a - 200 + 72, 650 + b + 100 + 180 + k, 190 * i2 + a - 200 + 72)
                Else
                    gyou2(0 + b, 190 * i2 + 190 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")", 35)
                    gyou2(100 + b, 190 * i2 + 190 - 200 + a + 30, s2, 15)
                    gyou2(100 + b + 40, 190 * i2 + 190 - 200 + a, s1, 15)
                    gyou2(100 + b + 40, 190 * i2 + 190 - 200 + a + 30, t02, 15)
                    ' Example for (1): the rule runs at y = 252 from x = 100 to 280, or to 310
                    ' with the longer setting.
                    g.DrawLine(pen1b, 100 + b, 190 * i2 + a + 190 - 200 + 72, 100 + b + 180 + k, 190 * i2 + a + 190 - 200 + 72)
                End If
            Next
        End If
        ' The answer side of layout 4 repeats the question layout 1040 px lower.
        a = 1040 : b = 0
        If moniti(1) = 4 Then
            ' The answer half's instruction line is placed at y = 1130, which gyou2 shifts to
            ' 1142.
            gyou2(0, 90 + a, mondai(0), 20)
            For i2 As Integer = 1 To 4
                s1 = "" : s2 = "" : t02 = "" : s = mondai(kk(i2))
                ix = s.IndexOf("\") : s1 = s.Substring(0, ix) : s = s.Substring(ix + 1)
                ix = s.IndexOf("\") : s2 = s.Substring(0, ix) : t02 = s.Substring(ix + 1)
                If i2 Mod 2 = 0 Then
                    ' Example for (2) on the answer half: the label is at y = 1220, the rule at y
                    ' = 1292, and monkotas at 1280 before gyou2's shift.
                    gyou2(650 + b, 190 * i2 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")", 35)
                    gyou2(650 + b + 100, 190 * i2 + a - 200 + 30, s2, 15)
                    gyou2(650 + b + 100 + 40, 190 * i2 + a - 200, s1, 15)
                    gyou2(650 + b + 100 + 40, 190 * i2 + a - 200 + 30, t02, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 190 * i2 + a - 200 + 72, 650 + b + 100 + 180 + k, 190 * i2 + a - 200 + 72)
                    ' monkotas is placed at +60, which gyou2's own 12 px shift brings to the
                    ' rule's height.
                    gyou2(650 + b + 100 + 40, 190 * i2 + a - 200 + 60, monkotas(kk(i2)), 15)
                Else
                    gyou2(0 + b, 190 * i2 + 190 + a - 200, "(" & StrConv((i2).ToString, vbWide, 0) & ")", 35)
                    gyou2(100 + b, 190 * i2 + 190 - 200 + a + 30, s2, 15)
                    gyou2(100 + b + 40, 190 * i2 + 190 - 200 + a, s1, 15)
                    gyou2(100 + b + 40, 190 * i2 + 190 - 200 + a + 30, t02, 15)
                    g.DrawLine(pen1b, 100 + b, 190 * i2 + a + 190 - 200 + 72, 100 + b + 180 + k, 190 * i2 + a + 190 - 200 + 72)
                    ' For odd problems monkotas starts at x = 140, under t02 and above the rule's
                    ' left part.
                    gyou2(100 + b + 40, 190 * i2 + a + 190 - 200 + 60, monkotas(kk(i2)), 15)
                End If
            Next

        End If
        ' The PictureBox shows the same Bitmap that g drew on. Printing and the clipboard both
        ' read the image from here.
        PictureBox1.Image = img
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult


        ' Asks first; answering No leaves the clipboard untouched.
        result = MessageBox.Show("クリックボードにコピーしますか？",
                                                  "",
                                                  MessageBoxButtons.YesNo,
                                                  MessageBoxIcon.Information)

        If result = DialogResult.Yes Then

            With Me.PictureBox1

                ' SetDataObject throws when given Nothing, so the copy is skipped when the picture
                ' has no image.
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If

            End With
            ' The confirmation appears after any Yes answer, whether or not an image was actually
            ' copied.
            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub
End Class
