''' <summary>
''' Builds a printable worksheet as one 1310 by 1950 pixel bitmap, with the questions on the upper
''' part and the same questions with answers starting 1040 pixels lower. On load it takes the font
''' choice, titles and question data from the form that oya returns, then kaku places each question
''' and answer by calling gyou2, which reads a marked-up text format for fractions, roots, exponents
''' and brackets and draws it into g. For modes 3 and 5, mon35 and tumeru use haba's width estimates
''' to decide whether an answer fits beside its question or goes onto the working rows below. The
''' finished bitmap goes into PictureBox1, from where Button1 prints it scaled into the page margins
''' and a confirmed click copies it to the clipboard. oya, kaku and the load handler are
''' Overridable, so a derived sheet can draw from another form or lay out differently while reusing
''' gyou2.
''' </summary>
Public Class Form82
    ''' <summary>
    ''' Every drawing method writes into this bitmap through g. The answer half starts at y = 1040,
    ''' the value kaku receives as a, which leaves 910 rows below it for the answers.
    ''' </summary>
    Dim img As New Bitmap(1310, 1950)
    ''' <summary>
    ''' Created once when the form is constructed, so gyou2, Gkakko and a derived sheet's kaku all
    ''' draw into the same img that load later puts into PictureBox1.
    ''' </summary>
    Protected g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' The fonts come in plain and bold pairs: fnt and fntb for body text, fntt and fnttb for the
    ''' small digits of exponents, fntcc and fntccb for italic letters, and fntTaitol1 and
    ''' fntTaitol2 for titles. The load handler copies one member of each pair into fonttype1 to
    ''' fonttype4, and gyou2 draws through those four except for the $ runs, which use fnti
    ''' directly.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Protected fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Protected fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Protected fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Protected fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    ''' <summary>
    ''' One-pixel black pen for every rule gyou2 draws (fraction bars, root overbars and arcs) and
    ''' for the name box on the title line.
    ''' </summary>
    Protected pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Used only by Gkakko, which draws the brace at this larger size before stretching it.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)

    ''' <summary>
    ''' Each array has 101 slots, indexes 0 to 100, and load fills all of them from the source form.
    ''' kaku reads moniti(1) as the sheet mode and mondai(0) as the heading line; questions 1 to 10
    ''' sit in mondai(1) to mondai(10), their final answers in monkotas, and up to four working
    ''' lines per question in monstkota at n, n + 10, n + 20 and n + 30.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String
    'Load で選択フォームの RadioButton1（太字）から決める
    Protected fonttype1 As Font
    Protected fonttype2 As Font
    Protected fonttype3 As Font
    Protected fonttype4 As Font

    '問題を作った選択フォーム。単元９～１４のシートはここだけを書きかえる
    Protected Overridable Function oya() As Object
        ' Form81 here is that form's default instance. Returning Object makes expressions such as
        ' oya.mondai(i) late-bound, resolved by name at run time, so an overriding oya can return
        ' any form that has members with those names.
        Return Form81
    End Function
    '選択フォームのボタン、テキストボックス（Friend なので名前で探す）
    Protected Function oyakontororu(namae As String) As Object
        ' Find with True also searches controls nested inside containers, and the first match is
        ' taken. A name with no match yields an empty array, so the (0) index throws
        ' IndexOutOfRangeException. The result is Object, so .Checked and .Text on it are
        ' late-bound as well.
        Return CType(oya(), Form).Controls.Find(namae, True)(0)
    End Function

    ''' <summary>
    ''' gyou2 calls LenB to tell half-width characters (one byte) from full-width ones (two bytes),
    ''' which decides whether a plain character advances 14 or 28 pixels.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' With iLength above the length the whole string comes back; a negative iLength passes the
    ''' test and Substring then throws ArgumentOutOfRangeException. gyou2 uses this for the
    ''' denominator: for "12/3" it asks for 4 - 2 - 1 = 1 character and gets "3".
    ''' </summary>
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' SLeft(x, x.IndexOf(m)) gives the text before marker m. When m is absent, IndexOf returns -1
    ''' and Substring(0, -1) throws ArgumentOutOfRangeException rather than returning an empty
    ''' string.
    ''' </summary>
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' pd_PrintPage is hooked to this document and prints one page, the picture; both dialogs
        ' below edit this same document.
        Dim pd As New System.Drawing.Printing.PrintDocument()
        'PrintPageイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'プリンタに関するダイアログを作成
        Dim pdi As New PrintDialog()
        'ダイアログにPrintDocumentを設定
        pdi.Document = pd

        'ページ設定ダイアログボックスを作成する
        Dim psd As New PageSetupDialog()
        ' Setting Document makes psd.PageSettings refer to pd's default page settings, so the
        ' margins set here reach pd_PrintPage through MarginBounds. Margins are in hundredths of
        ' an inch, so 150 is 1.5 inches on each side; EnableMetric only makes the dialog show them
        ' in millimetres.
        psd.Document = pd
        psd.EnableMetric = True
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        'ダイアログを表示する
        If pdi.ShowDialog() = DialogResult.OK Then
            ' The printer dialog comes first and then page setup. Cancelling either one skips
            ' printing, and both paths reach the disposal below.
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷の実行
                pd.Print()

            End If
        End If
        ' Print returns after the page has been produced, so the dialogs and the document can be
        ' disposed right away.
        psd.Dispose()
        pdi.Dispose()
        pd.Dispose()
    End Sub
    Protected Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' MarginBounds is the page minus the margins set in Button1_Click. The bitmap is stretched
        ' to exactly this rectangle, so its 1310:1950 shape is not kept: on an A4 portrait page of
        ' 827 by 1169 hundredths of an inch, 1.5-inch margins leave 527 by 869, a width-to-height
        ' ratio of about 0.61 against the bitmap's 0.67.
        Dim mb As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(Me.PictureBox1.Image, mb)
        'この後もページがある時はTrue、無い時はFalseを設定する
        e.HasMorePages = False
    End Sub
    '分数の中の &…& も書く（選択フォームの Gyou2 と同じ）
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' xx and yy give the top-left of the first line, st is the marked-up text and su sets the
        ' wrap width, in the same units that i counts. Everything is drawn into g with fonttype1
        ' to fonttype3, so load must have set those fonts. All the positions and flags below are
        ' locals, reset on each call.
        Dim i As Integer
        Dim izen As Integer
        Dim gyou As Integer
        Dim hajime As Integer
        Dim naram As Integer
        Dim space As Integer
        Dim naka As Integer
        Dim hiki As Integer
        Dim kai As Integer
        Dim h As Integer
        Dim k As Integer
        Dim hjp As Integer
        Dim hiban As Integer
        Dim hsen As Integer
        Dim mini As Integer
        Dim sajimusu As String
        Dim zenmusu As String
        Dim ato As String
        Dim hikidasi As String
        Dim bi1 As String
        Dim bi2 As String
        ' Scratch bitmap for brackets and the tall radical. A glyph is drawn into it and then
        ' copied stretched: 50x100 drawn into 50x200 doubles its height, so it spans both rows of
        ' a fraction.
        Dim bit As Bitmap = New Bitmap(50, 100)
        ' bg draws into bit and is disposed together with it, both on the empty-text exit and at
        ' the end.
        Dim bg As Graphics = Graphics.FromImage(bit)
        ' Empty text draws nothing.
        If st = "" Then bg.Dispose() : bit.Dispose() : Exit Sub
        ' These flags carry from one pass of the main loop to the next. bar1 is set by Þ, ß and á
        ' and cleared only by Ý. men marks an open & pair inside a fraction, even across numerator
        ' and denominator. men2 is armed by ¶. hikn and barn remember a √ in the denominator or
        ' numerator, so its overbar can be drawn once that part is laid out.
        Dim bar1 As Boolean = False
        Dim men As Boolean = False
        Dim men2 As Boolean = False
        Dim hikn As Boolean = False
        Dim barn As Boolean
        ' Line pitch in pixels; each wrap moves yy down by this.
        gyou = 40
        ' Shifts the baseline 12 px down, so that numerators and raised exponents, drawn at yy -
        ' 12, land on the caller's y.
        yy = 12 + yy
        izen = 0
        ' izen is the pixel offset from xx on the current line. i counts width units, 1 for a
        ' half-width and 2 for a full-width character. Both are compared against su for wrapping.
        i = 0
        ' The loop count is fixed at the starting length, and every pass ends by removing the
        ' first character of st. Branches that consume a whole marked run in one pass therefore
        ' pad st with spaces, so st never runs empty before the loop ends. The padding is drawn as
        ' blank space at the end.
        For kaisu As Integer = 1 To st.Length
            ' Þ and Ý switch bar1 on and off without using any width. bar1 lowers the plain
            ' characters of a later denominator by 4 px.
            If Strings.Left(st, 1) = "Þ" Then
                bar1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                bar1 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, kaisu) < "{" Then
                ' Lowercase letters are drawn in the italic fonttype3, 4 pixels higher than plain
                ' text (yy - 6 + 2), and m and w get 22 pixels instead of 15 because they are
                ' wider.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + izen, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    izen = izen + 22
                Else
                    izen = izen + 15
                End If
                i = i + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $text$: the run between the two $ is drawn in fnti at 32 px per character.
                ' Example: "$ab$c" becomes "ab$c   " and space is 2. st then becomes "$c" plus
                ' padding, and the trailing Remove drops the closing $.
                st = st.Remove(0, 1) + "   "
                ' IndexOf now finds the closing $, since the opening one was removed. With no
                ' closing $ it returns -1, and Strings.Left throws ArgumentException for the
                ' negative length.
                space = st.IndexOf("$")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                ' The run length plus two spaces replace the opening marker, the body and the
                ' closing marker, which all go in this one pass.
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                ' The run is drawn in one DrawString call, so its real width depends on the font,
                ' while izen advances a fixed 32 per character.
                g.DrawString(zenmusu, fnti, Brushes.Black, xx + izen + 3, yy)
                izen = izen + zenmusu.Length * 32
                i = i + zenmusu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw 2 and 3 in fonttype2 12 px above the baseline, while ^ and ~ draw them
                ' on the baseline.
                g.DrawString("2", fonttype2, Brushes.Black, xx + izen + 3, yy - 12)
                ' Each of these exponent markers advances 12 pixels and counts one unit, the width
                ' used for a small digit.
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Brackets: the glyph is drawn shifted left into the scratch bitmap, then copied
                ' at double height from yy - 12 so it covers a fraction's numerator and
                ' denominator. Opening brackets advance 11 px, closing ones 12 px (14 - 5 + 3).
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' Only the top 35 rows of bit are cleared, so the lower rows keep what was there
                ' before: transparent in a new bitmap, or white after a ¶ has filled all 100 rows.
                ' The stretch doubles those rows along with the glyph.
                bg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + izen + 5, yy - 12, 50, 200)
                izen = izen + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' The closing bracket is shifted only 4 pixels left and pasted 2 pixels further
                ' left than the opening one, so it sits close to the text before it.
                bg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bit, xx + izen + 3, yy - 12, 50, 200)
                izen = izen + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + izen + 5, yy - 12, 50, 200)
                izen = izen + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bit, xx + izen + 3, yy - 12, 50, 200)
                izen = izen + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &text&: a square root over the run. The √ takes 22 px, and the overbar is drawn
                ' after the run from its first character to 5 px past its end, at yy + 1.
                st = st.Remove(0, 1) + "   "
                ' Same run extraction and padding as for $; a missing closing & makes the Left
                ' call throw in the same way.
                space = st.IndexOf("&")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                ' The √ is drawn 3 pixels in, and hajime then records where the overbar starts,
                ' just after the √'s 22-pixel advance.
                g.DrawString("√", fonttype1, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 22
                hajime = izen
                ' Each run character is measured like top-level text: letters take 15 or 22 px,
                ' and ^ ~ ¡ draw 2, 3 and 4. Characters from "(" up to "9" take 14 px, anything
                ' else 28 px. i grows by one per character whatever its width.
                For j As Integer = 1 To zenmusu.Length
                    If Strings.Left(zenmusu, 1) >= "a" And Strings.Left(zenmusu, kaisu) < "{" Then
                        g.DrawString(Strings.Left(zenmusu, 1), fonttype3, Brushes.Black, xx + izen, yy - 6 + 2)
                        If Strings.Left(zenmusu, 1) = "m" Or Strings.Left(zenmusu, 1) = "w" Then
                            izen = izen + 22
                        Else
                            izen = izen + 15
                        End If
                        i = i + 1
                    ElseIf Strings.Left(zenmusu, 1) = "^" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + izen + 4, yy)
                        izen = izen + 12
                        i = i + 1
                    ElseIf Strings.Left(zenmusu, 1) = "~" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + izen + 4, yy)
                        izen = izen + 12
                        i = i + 1
                    ElseIf Strings.Left(zenmusu, 1) = "¡" Then
                        g.DrawString("4", fonttype2, Brushes.Black, xx + izen + 4, yy)
                        izen = izen + 10
                        i = i + 1
                    Else
                        g.DrawString(Strings.Left(zenmusu, 1), fonttype1, Brushes.Black, xx + izen, yy)
                        If Strings.Left(zenmusu, 1) >= "(" And Strings.Left(zenmusu, kaisu) < ":" Then
                            izen = izen + 14
                            i = i + 1
                        Else
                            izen = izen + 28
                            i = i + 1
                        End If
                    End If
                    ' Each inner pass removes the character just drawn, so Strings.Left(zenmusu,
                    ' 1) always looks at the next one.
                    zenmusu = zenmusu.Remove(0, 1)
                Next j
                g.DrawLine(pen1b, xx + hajime, yy + 1, xx + izen + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @text@ draws the run in fonttype1 at a flat 16 px per character.
                st = st.Remove(0, 1) + "   "
                space = st.IndexOf("@")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                ' One DrawString call covers the whole run; the 16-pixel advance per character is
                ' fixed and does not depend on the glyphs.
                g.DrawString(zenmusu, fonttype1, Brushes.Black, xx + izen + 3, yy)
                izen = izen + zenmusu.Length * 16
                i = i + zenmusu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢text¢: the text with an arc above it. DrawArc from 185° sweeping 170° traces
                ' the upper half of the ellipse. The ellipse is 24 px wide for a two-character run
                ' and 36 px for any other length.
                st = st.Remove(0, 1) + "   "
                space = st.IndexOf("¢")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                g.DrawString(zenmusu, fonttype1, Brushes.Black, xx + izen + 3, yy)
                If zenmusu.Length = 2 Then
                    ' The arc starts 8 pixels in and 2 above the baseline and is 10 pixels high.
                    ' For a two-character run, 24 pixels spans both characters, which advance 32
                    ' pixels together.
                    g.DrawArc(pen1b, xx + izen + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + izen + 8, yy - 2, 36, 10, 185, 170)
                End If
                izen = izen + zenmusu.Length * 16
                i = i + zenmusu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ builds ± by stacking + and - 10 px apart.
                g.DrawString("+", fonttype1, Brushes.Black, xx + izen + 3, yy - 2)
                ' The + is drawn 2 pixels above the baseline and the - 8 below it, so they overlap
                ' into one ±, which takes 17 pixels and one unit.
                g.DrawString("-", fonttype1, Brushes.Black, xx + izen + 3, yy + 8)
                izen = izen + 17
                i = i + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "¶" Then
                ' ¶ draws a √ stretched to 1.8 times its height and blanks a 15x20 area 12 px to
                ' its right. It also arms men2, so the overbar from naka is drawn after the next
                ' character that reaches the outer Else branch, which is a fraction or a plain
                ' character.
                bg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                bg.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + izen + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + izen + 17, yy - 12, 15, 20)
                izen = izen + 13
                i = i + 1
                men2 = True
                ' naka is the overbar's start, 3 pixels past the advanced izen, so the bar begins
                ' just right of the stretched √.
                naka = xx + izen + 3
            Else
                ' #num/den#: a stacked fraction. hikidasi is the text between the two #, with bi1
                ' the part before / and bi2 the part after. The text is expected to hold the / and
                ' a closing #. kai and hiki are the widths of the two parts from mojinagasa.
                If Strings.Left(st, 1) = "#" Then
                    hikidasi = st
                    hikidasi = hikidasi.Substring(1)
                    ' Example: with st = "#12/3#+1", hikidasi becomes "12/3#+1" and then "12/3";
                    ' bi1 is "12" and bi2 is SRight("12/3", 4 - 2 - 1) = "3".
                    hikidasi = SLeft(hikidasi, hikidasi.IndexOf("#"))
                    bi1 = SLeft(hikidasi, hikidasi.IndexOf("/"))
                    bi2 = SRight(hikidasi, hikidasi.Length - hikidasi.IndexOf("/") - 1)
                    kai = 0
                    hiki = 0
                    kai = mojinagasa(bi1)
                    hiki = mojinagasa(bi2)
                    ' This removes the opening #, then everything up to and including /, then
                    ' everything up to the closing #, which the Remove at the end of the pass
                    ' drops. The added spaces and ideographic spaces keep st long enough for the
                    ' fixed loop count. Example: "#1/2#x" leaves "#x" plus padding.
                    st = st.Remove(0, 1) + "  "
                    space = st.IndexOf("/")
                    st = st.Remove(0, space + 1) + "                   " + ChrW(&H3000) + "  "
                    space = st.IndexOf("#")
                    st = st.Remove(0, space) + "                    " + ChrW(&H3000) + " "
                    ' A 2-pixel gap comes before every fraction form, including the single 0 and
                    ' the whole-number case below.
                    izen = izen + 2
                    ' A numerator of exactly "0" is drawn as a single 0 with no bar or
                    ' denominator.
                    If bi1 = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + izen, yy)
                        izen = izen + 15
                        i = i + 1
                    ElseIf bi2 = "1" Then
                        ' h is the drawing cursor within this part; izen is only advanced once the
                        ' whole fraction is done.
                        h = xx + izen
                        For j As Integer = 0 To bi1.Length - 1
                            If bi1.Substring(j, 1) = "√" Then
                                barn = True
                                ' A √ puts an overbar over everything after it in the part. The
                                ' bar is mini + 5 long and is drawn once the loop is done.
                                ato = SRight(bi1, bi1.Length - bi1.IndexOf("√") - 1)
                                g.DrawString("√", fonttype1, Brushes.Black, h, yy)
                                h = h + 15 + 2
                                hsen = h
                                mini = mojinagasa(ato)
                            ElseIf bi1.Substring(j, 1) = "&" Then
                                ' & works in pairs. The first draws √ and measures the text up to
                                ' the next & into hiban; the second only draws the overbar over
                                ' that width. men tracks an open pair and carries over between
                                ' parts.
                                If Not men Then
                                    g.DrawString("√", fonttype1, Brushes.Black, h, yy)
                                    zenmusu = bi1.Substring(j)
                                    h = h + 15 + 2
                                    hajime = h
                                    zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                    men = True
                                    zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                    hiban = mojinagasa(zenmusu)
                                Else
                                    ' The closing & of a pair draws the bar from hajime across the
                                    ' measured width plus 5 pixels, on the baseline row used for
                                    ' this single-row form.
                                    g.DrawLine(pen1b, hajime, yy + 1, hajime + hiban + 5, yy + 1)
                                    men = False
                                End If
                            ElseIf bi1.Substring(j, 1) = "Æ" Then
                                ' yy - 14 + 12 and yy - 4 + 11 put the + at yy - 2 and the - at yy
                                ' + 7, the same stacking as the top-level Æ but one pixel closer.
                                g.DrawString("+", fonttype1, Brushes.Black, h, yy - 14 + 12)
                                g.DrawString("-", fonttype1, Brushes.Black, h, yy - 4 + 11)
                                h = h + 14
                            ElseIf bi1.Substring(j, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, h + 4, yy - 12 + 12)
                                h = h + 10
                            ElseIf bi1.Substring(j, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, h + 4, yy - 12 + 12)
                                h = h + 10
                            ElseIf bi1.Substring(j, 1) >= "a" And bi1.Substring(j, 1) <= "z" Then
                                g.DrawString(bi1.Substring(j, 1), fonttype3, Brushes.Black, h, yy - 12 - 5 + 12)
                                If bi1.Substring(j, 1) = "m" Or bi1.Substring(j, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                g.DrawString(bi1.Substring(j, 1), fonttype1, Brushes.Black, h, yy - 12 + 12)
                                ' LenB is 2 for full-width characters, which get 28 pixels;
                                ' anything else gets 14.
                                If LenB(bi1.Substring(j, 1)) = 2 Then
                                    h = h + 28
                                Else
                                    h = h + 14
                                End If
                            End If
                        Next j
                        If barn = True Then
                            g.DrawLine(pen1b, hsen, yy + 1, hsen + mini + 5, yy + 1)
                            barn = False
                        End If
                        ' The advance comes from kai, the measured width, minus 5, not from h, so
                        ' the width mojinagasa reports decides where the next text starts.
                        izen = izen + kai - 5
                        i = i + bi1.Length + bi2.Length + 1
                    Else
                        ' The narrower part is offset by k, half the width difference, so it is
                        ' centred over or under the wider one. The division is floating point and
                        ' rounds to even when assigned to Integer: a difference of 5 gives 2, and
                        ' 7 gives 4.
                        If kai < hiki Then
                            'kaiに空白をplus（bi1がhikiと同じ長さになるよう）
                            k = (hiki - kai) / 2
                            ' Numerator row: drawn at yy - 12, with its √ bars at yy - 11.
                            h = xx + izen + 5
                            ' Numerator narrower than denominator: each numerator glyph is drawn
                            ' at h + k while h itself advances without k, so the whole row moves
                            ' right by k, and its bars are shifted by k to match.
                            For j As Integer = 0 To bi1.Length - 1
                                If bi1.Substring(j, 1) = "√" Then
                                    barn = True
                                    ato = SRight(bi1, bi1.Length - bi1.IndexOf("√") - 1)
                                    g.DrawString("√", fonttype1, Brushes.Black, h + k, yy - 12)
                                    h = h + 15 + 2
                                    hsen = h
                                    mini = mojinagasa(ato)
                                ElseIf bi1.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fonttype1, Brushes.Black, h + k, yy - 12)
                                        zenmusu = bi1.Substring(j)
                                        h = h + 15 + 2
                                        hajime = h
                                        zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                        men = True
                                        zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                        hiban = mojinagasa(zenmusu)
                                    Else
                                        ' Bars in the numerator row sit at yy - 11, just above the
                                        ' numerator text at yy - 12.
                                        g.DrawLine(pen1b, hajime + k, yy - 11, hajime + k + hiban + 5, yy - 11)
                                        men = False
                                    End If
                                ElseIf bi1.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, h + k, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, h + k, yy - 4)
                                    h = h + 14
                                ElseIf bi1.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, h + k + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, h + k + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) >= "a" And bi1.Substring(j, 1) <= "z" Then
                                    ' yy - 12 - 5 + 2 puts numerator letters at yy - 15, 3 pixels
                                    ' above the plain numerator text.
                                    g.DrawString(bi1.Substring(j, 1), fonttype3, Brushes.Black, h + k, yy - 12 - 5 + 2)
                                    If bi1.Substring(j, 1) = "m" Or bi1.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                Else
                                    g.DrawString(bi1.Substring(j, 1), fonttype1, Brushes.Black, h + k, yy - 12)
                                    If LenB(bi1.Substring(j, 1)) = 2 Then
                                        h = h + 28
                                    Else
                                        h = h + 14
                                    End If
                                End If
                            Next j
                            If barn = True Then
                                g.DrawLine(pen1b, hsen + k, yy - 11, hsen + k + mini + 5, yy - 11)
                                barn = False
                            End If
                            ' Denominator row: text is drawn at yy + 11 and its rules at yy + 16.
                            ' The fraction bar lies between them at yy + 13.
                            h = izen + xx + 5
                            For j As Integer = 0 To bi2.Length - 1
                                If bi2.Substring(j, 1) = "√" Then
                                    g.DrawString(bi2.Substring(j, 1), fonttype1, Brushes.Black, h, 23 + yy - 8)
                                    h = h + 15 + 2
                                    hjp = h
                                    ' Unlike in the numerator, zenmusu here starts at the √
                                    ' itself, so hiban includes the √, and the bar drawn after the
                                    ' loop is hiban - 5 long.
                                    zenmusu = bi2.Substring(bi2.IndexOf("√"))
                                    hiban = mojinagasa(zenmusu)
                                    hikn = True
                                ElseIf bi2.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fonttype1, Brushes.Black, h, 23 + yy - 8)
                                        zenmusu = bi2.Substring(j)
                                        h = h + 15 + 2
                                        hajime = h
                                        zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                        men = True
                                        zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                        hiban = mojinagasa(zenmusu)
                                    Else
                                        g.DrawLine(pen1b, hajime, 25 + yy - 9, hajime + hiban + 5, 25 + yy - 9)
                                        men = False
                                    End If
                                ElseIf bi2.Substring(j, 1) >= "a" And bi2.Substring(j, 1) <= "z" Then
                                    g.DrawString(bi2.Substring(j, 1), fonttype3, Brushes.Black, h, 23 + yy - 12 - 5 + 2)
                                    If bi2.Substring(j, 1) = "m" Or bi2.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                ElseIf bi2.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, h, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, h, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "ß" Then
                                    ' ß and á draw a √ with a fixed overbar of 18 and 33 pixels
                                    ' and set bar1, so from then on plain denominator characters
                                    ' drop to yy + 15 to sit under the bar. bar1 stays set for the
                                    ' rest of this call unless a Ý resets it.
                                    g.DrawString("√", fonttype1, Brushes.Black, h, 23 + yy - 8)
                                    bar1 = True
                                    h = h + 15 + 2
                                    g.DrawLine(pen1b, h, 25 + yy - 9, h + 18, 25 + yy - 9)
                                ElseIf bi2.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, h, 23 + yy - 8)
                                    h = h + 15 + 2
                                    bar1 = True
                                    g.DrawLine(pen1b, h, 25 + yy - 9, h + 33, 25 + yy - 9)
                                Else
                                    ' 23 + yy - 12 is yy + 11, the normal denominator row; with
                                    ' bar1 on, 23 + yy - 8 lowers it to yy + 15.
                                    If bar1 = False Then
                                        g.DrawString(bi2.Substring(j, 1), fonttype1, Brushes.Black, h, 23 + yy - 12)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    Else
                                        g.DrawString(bi2.Substring(j, 1), fonttype1, Brushes.Black, h, 23 + yy - 8)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    End If
                                End If
                            Next j
                            ' The bar is 13 px longer than the wider part, or 18 px when the
                            ' denominator holds a √. izen then advances by that width plus 12 or
                            ' 17 px.
                            If hikn = True Then
                                g.DrawLine(pen1b, hjp, 25 + yy - 9, hjp + hiban - 5, 25 + yy - 9)
                                hikn = False
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + hiki + 13 + 5, 25 + yy - 12)
                                izen = izen + hiki + 7 + 5 + 5
                            Else
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + hiki + 13, 25 + yy - 12)
                                izen = izen + hiki + 7 + 5
                            End If
                            ' The wrap counter grows by the wider part's character count plus one,
                            ' not by the length of the full marker text.
                            i = i + bi2.ToString.Length + 1
                        Else
                            'hikiにの空白をplus
                            k = (kai - hiki) / 2
                            ' Numerator at least as wide: the numerator starts at the left edge,
                            ' and the denominator glyphs and bars are offset by k. Example: kai 42
                            ' and hiki 14 give k = 14, centring the 14-pixel denominator under the
                            ' 42-pixel numerator. Equal widths also land here, with k = 0.
                            h = xx + izen + 5
                            For j As Integer = 0 To bi1.Length - 1
                                If bi1.Substring(j, 1) = "√" Then
                                    barn = True
                                    ato = SRight(bi1, bi1.Length - bi1.IndexOf("√") - 1)
                                    g.DrawString("√", fonttype1, Brushes.Black, h, yy - 12)
                                    h = h + 15 + 2
                                    hsen = h
                                    mini = mojinagasa(ato)
                                ElseIf bi1.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fonttype1, Brushes.Black, h, yy - 12)
                                        zenmusu = bi1.Substring(j)
                                        h = h + 15 + 2
                                        hajime = h
                                        zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                        men = True
                                        zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                        hiban = mojinagasa(zenmusu)
                                    Else
                                        g.DrawLine(pen1b, hajime, yy - 11, hajime + hiban + 5, yy - 11)
                                        men = False
                                    End If
                                ElseIf bi1.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, h, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, h, yy - 4)
                                    h = h + 14
                                ElseIf bi1.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, h + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, h + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) >= "a" And bi1.Substring(j, 1) <= "z" Then
                                    g.DrawString(bi1.Substring(j, 1), fonttype3, Brushes.Black, h, yy - 12 - 5)
                                    If bi1.Substring(j, 1) = "m" Or bi1.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                Else
                                    g.DrawString(bi1.Substring(j, 1), fonttype1, Brushes.Black, h, yy - 12)
                                    If LenB(bi1.Substring(j, 1)) = 2 Then
                                        h = h + 28
                                    Else
                                        h = h + 14
                                    End If
                                End If
                            Next j
                            If barn = True Then
                                g.DrawLine(pen1b, hsen, yy - 11, hsen + mini + 5, yy - 11)
                                barn = False
                            End If
                            ' Denominator row, drawn at the same heights as in the other branch
                            ' but shifted right by k.
                            h = izen + xx + 5
                            For j As Integer = 0 To bi2.Length - 1
                                If bi2.Substring(j, 1) = "√" Then
                                    g.DrawString(bi2.Substring(j, 1), fonttype1, Brushes.Black, h + k, 23 + yy - 8)
                                    h = h + 15 + 2
                                    hjp = h
                                    zenmusu = bi2.Substring(bi2.IndexOf("√"))
                                    hiban = mojinagasa(zenmusu)
                                    hikn = True
                                ElseIf bi2.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fonttype1, Brushes.Black, h + k, 23 + yy - 8)
                                        zenmusu = bi2.Substring(j)
                                        h = h + 15 + 2
                                        hajime = h
                                        zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                        men = True
                                        zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                        hiban = mojinagasa(zenmusu)
                                    Else
                                        g.DrawLine(pen1b, hajime + k, 25 + yy - 9, hajime + hiban + 5 + k, 25 + yy - 9)
                                        men = False
                                    End If
                                ElseIf bi2.Substring(j, 1) >= "a" And bi2.Substring(j, 1) <= "z" Then
                                    g.DrawString(bi2.Substring(j, 1), fonttype3, Brushes.Black, h + k, 23 + yy - 12 - 5 + 2)
                                    If bi2.Substring(j, 1) = "m" Or bi2.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                ElseIf bi2.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, h + k, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, h + k, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, h + k, 23 + yy - 8)
                                    bar1 = True
                                    h = h + 15 + 2
                                    g.DrawLine(pen1b, h + k, 25 + yy - 9, h + 18 + k, 25 + yy - 9)
                                ElseIf bi2.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, h + k, 23 + yy - 8)
                                    h = h + 15 + 2
                                    bar1 = True
                                    g.DrawLine(pen1b, h + k, 25 + yy - 9, h + 33 + k, 25 + yy - 9)
                                Else
                                    If bar1 = False Then
                                        g.DrawString(bi2.Substring(j, 1), fonttype1, Brushes.Black, h + k, 23 + yy - 12)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    Else
                                        g.DrawString(bi2.Substring(j, 1), fonttype1, Brushes.Black, h + k, 23 + yy - 8)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    End If
                                End If
                            Next j
                            If hikn = True Then
                                g.DrawLine(pen1b, hjp + k, 25 + yy - 9, hjp + hiban - 5 + k, 25 + yy - 9)
                                hikn = False
                                ' The bar and the advance use kai here, the wider part, in the
                                ' same way that hiki is used in the other branch.
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + kai + 13 + 5, 25 + yy - 12)
                                izen = izen + kai + 7 + 5 + 5
                            Else
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + kai + 13, 25 + yy - 12)
                                izen = izen + kai + 7 + 5
                            End If
                            ' The wrap counter adds the numerator's length plus one, mirroring the
                            ' other branch, which counts the denominator.
                            i = i + bi1.ToString.Length + 1
                        End If
                    End If
                Else
                    ' Plain character. When LenB matches the length it counts as half-width,
                    ' taking 14 px and one unit. Otherwise it takes 28 px and two units, except °
                    ' at 12 px.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + izen, yy)
                    ' Left(st, 1) is one character, so the lengths match only when LenB is 1.
                    ' Example: "A" gives 14 pixels and one unit, and "あ" gives 28 and two. "°",
                    ' which Shift_JIS encodes in two bytes, gives 12 pixels but still two units.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        izen = izen + 14
                        i = i + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            izen = izen + 12
                        Else
                            izen = izen + 28
                        End If
                        i = i + 2
                    End If
                End If
                ' Ends the overbar armed by ¶ at the right edge of what was just drawn.
                If men2 Then
                    ' The bar runs from naka to the right edge just reached, 12 pixels above the
                    ' baseline, level with the top of the stretched √.
                    g.DrawLine(pen1b, naka, yy - 12, izen + xx, yy - 12)
                    men2 = False
                End If
            End If
            ' This is the wrap test. Example with su = 20: a new line starts after 40 units, or
            ' once izen passes 540 px.
            If i >= su * 2 Or izen > 27 * su Then
                ' A full stop or comma that would open the next line is drawn at the end of this
                ' one instead. Appending a space and removing the current character here, plus the
                ' Remove below, consumes both while keeping the loop count matched.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' Mid(st, 2, 1) is the character after the one just drawn; it is placed at the
                    ' current end of this line before being removed.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + izen, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                naram = izen
                ' The counters restart for the next line: i and izen go to 0 while yy moves down
                ' by gyou. xx is unchanged, so every wrapped line starts at the caller's left
                ' edge.
                i = 0
                ' A wrap never happens inside a marked run or a fraction, because this check runs
                ' only after the whole construct is drawn.
                yy = yy + gyou
                izen = 0
            End If
            ' Removing one character per pass keeps st in step with the fixed loop count; the
            ' padding added by the marker branches is what later passes remove.
            st = st.Remove(0, 1)
        Next
        bg.Dispose()
        bit.Dispose()
    End Sub

    ''' <summary>
    ''' Does all the drawing once, when the form loads: fonts first, then the data copy, the white
    ''' background, the titles for both halves and kaku, and only then shows the bitmap.
    ''' </summary>
    Protected Overridable Sub Form82_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a As Integer

        ' RadioButton1 on the source form chooses bold for all four roles; otherwise the plain
        ' fonts are used.
        If oyakontororu("RadioButton1").Checked Then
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
        ' All 101 entries of each array are copied through oya by late-bound access before
        ' anything is drawn, so kaku and mon35 read only these local copies.
        For i = 0 To 100
            mondai(i) = oya.mondai(i)
            moniti(i) = oya.moniti(i)
            monstkota(i) = oya.monstkota(i)
            monkotas(i) = oya.monkotas(i)
        Next
        ' A new Bitmap starts fully transparent, so this fill gives the printed and copied image a
        ' white background everywhere, including areas where nothing else is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        '↓↓↓↓↓↓↓↓↓↓↓↓↓タイトル↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓

        If oyakontororu("RadioButton40").Checked Then
            ' With RadioButton40 checked, the title is "小テスト" followed by TextBox1's text, drawn
            ' from x = 190; otherwise it is TextBox2's text alone, from x = 100. Both are drawn at
            ' y = 10 in the title font.
            g.DrawString("小テスト" & oyakontororu("TextBox1").Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(oyakontororu("TextBox2").Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If oyakontororu("RadioButton3").Checked Then
            ' RadioButton3 adds a name field: the label at (800, 50) inside a 550 by 60 box
            ' starting at (740, 30), which reaches x = 1290 of the bitmap's 1310.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        '解答は 1040 下
        a = 1040

        ' The answer half repeats the title with "解答" appended, with everything moved down by a.
        If oyakontororu("RadioButton40").Checked Then
            g.DrawString("小テスト" & oyakontororu("TextBox1").Text & "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(oyakontororu("TextBox2").Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If oyakontororu("RadioButton3").Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If
        '↑↑↑↑↑↑↑↑↑↑↑↑↑↑タイトル↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑

        kaku(a)
        ' The picture box shows img itself, so printing and copying use the same bitmap that g
        ' drew into.
        PictureBox1.Image = img

    End Sub

    '問題と解答（a は解答の位置）。前半６問、後半４問などのシートはここを書きかえる
    Protected Overridable Sub kaku(a As Integer)
        ' b is the indent of the answer lines under each question; st holds the text for the
        ' second working line.
        Dim b As Integer
        Dim st As String
        '--------------------------------------------------
        'モード２、２２（問題）
        If moniti(1) = 2 Or moniti(1) = 22 Then
            ' The heading gets su = 20, so it wraps at 40 units or 540 pixels.
            gyou2(0, 90, mondai(0), 20)
            ' Odd questions go in the left column at x = 0 and even ones in the right column at x
            ' = 650, each pair on one row: questions 1 and 2 both land at y = 150, 3 and 4 at 300,
            ' and 9 and 10 at 750.
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        ' Question 10 keeps half-width digits, while 1 to 9 are made full-width by
                        ' StrConv. Either way the label is 4 units and 56 pixels wide, so the
                        ' question text after it starts at the same place.
                        gyou2(650, 75 * i, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                    End If

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード２、２２（解答）
        If moniti(1) = 2 Or moniti(1) = 22 Then
            ' Answer lines are indented 70 pixels under their question, at 50 and 100 pixels below
            ' it.
            b = 70
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 10
                'モード２２は２行目に monstkota(i + 20)、空なら (i + 10)
                st = monstkota(i + 10)
                ' In mode 22, monstkota(i + 20) replaces monstkota(i + 10) on the second line
                ' whenever it is not empty.
                If moniti(1) = 22 And monstkota(i + 20) <> "" Then st = monstkota(i + 20)

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        ' The answer half uses su = 35, wrapping at 70 units or 945 pixels, wider
                        ' than the question half.
                        gyou2(650, 75 * i + a, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    End If

                    ' Each working line is written only when its text is not empty, prefixed with
                    ' "=".
                    If monstkota(i) <> "" Then
                        gyou2(b + 650, 75 * i + a + 50, "=" & monstkota(i), 35)
                    End If
                    If st <> "" Then
                        gyou2(b + 650, 75 * i + a + 100, "=" & st, 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 50, "=" & monstkota(i), 35)
                    End If
                    If st <> "" Then
                        gyou2(b, 75 * i + 75 + a + 100, "=" & st, 35)
                    End If
                End If
            Next
        End If
        '--------------------------------------------------
        'モード３（方程式）、５（連立方程式）
        If moniti(1) = 3 Or moniti(1) = 5 Then
            ' Modes 3 and 5 draw the heading in both halves here; mon35 then draws each question
            ' in both halves itself.
            gyou2(0, 90, mondai(0), 20)
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 10
                If i = 10 Then st = "(10)" Else st = "(" & StrConv(i.ToString, VbStrConv.Wide) & ")"
                If i Mod 2 = 0 Then
                    ' dan3 gives two working rows, 50 and 100 pixels below the question. dan5 is
                    ' empty, so in mode 5 tumeru returns before drawing anything, and only the
                    ' answer beside the equations is shown.
                    mon35(650, 75 * i, a, st, i, {50, 100}, {})
                Else
                    mon35(0, 75 * i + 75, a, st, i, {50, 100}, {})
                End If
            Next
        End If
    End Sub

    'モード３、５の１問。x, y は問題の位置、a は解答の位置、bango は (１) など
    'dan3, dan5 は途中式の行（問題からの下がり）。モード３はモード２の途中式の行、モード５は連立の２行の下
    Protected Sub mon35(x As Integer, y As Integer, a As Integer, bango As String, n As Integer, dan3() As Integer, dan5() As Integer)
        ' h is the x where the answer goes, beside the question.
        Dim h As Integer
        Dim st() As String
        Dim kou As New List(Of String)
        ' Working lines come from slots n, n + 10, n + 20 and n + 30, in that order. Empty ones
        ' and any equal to the final answer monkotas(n) are skipped, so the answer is not written
        ' twice.
        For Each t In {n, n + 10, n + 20, n + 30}
            If monstkota(t) <> "" And monstkota(t) <> monkotas(n) Then kou.Add(monstkota(t))
        Next
        If moniti(1) = 3 Then
            gyou2(x, y, bango & "  " & mondai(n), 30)
            gyou2(x, y + a, bango & "  " & mondai(n), 35)
            '解は問題の横。入らないときは途中式のあと
            h = x + Math.Max(400, haba(bango & "  " & mondai(n)) + 40)
            ' The answer stays beside the question when it ends within x + 640, just short of the
            ' next column at 650. Example: a 300-pixel question puts h at x + 400; an answer 200
            ' wide ends at x + 600 and fits, while one 260 wide would end at x + 660 and is added
            ' as the last working line instead.
            If h + haba(monkotas(n)) <= x + 640 Then
                gyou2(h, y + a, monkotas(n), 35)
            Else
                kou.Add(monkotas(n))
            End If
            ' Working rows start 70 pixels in, under the question text, at the offsets in dan3.
            tumeru(x + 70, y + a, dan3, kou)
        Else
            '連立方程式（選択フォームの答表示 Case 5 と同じ）。２式と２点は "\" で区切ってある
            st = mondai(n).Split("\"c)
            ' b takes 0 and then a, so the same label, brace and two equations are drawn in both
            ' halves, with the equations 55 pixels apart.
            For Each b In {0, a}
                gyou2(x, y + b, bango, 20)
                ' bai 150 stretches the 60-pixel brace image 2.5 times, tall enough to span both
                ' equation rows. The point passed is 70 pixels right of the label and 10 below its
                ' top.
                Gkakko(x + 70, y + b + 10, 150)
                gyou2(x + 86, y + b, st(0), 20)
                gyou2(x + 86, y + b + 55, st(1), 20)
            Next
            ' The answer column starts 40 pixels after the wider of the two equations.
            h = x + 86 + Math.Max(haba(st(0)), haba(st(1))) + 40
            st = monkotas(n).Split("\"c)
            If h + haba(st(0) & "," & st(1)) <= x + 640 Then
                gyou2(h, y + a + 25, st(0) & "," & st(1), 35)
            Else
                gyou2(h, y + a, st(0) & ",", 35)
                gyou2(h, y + a + 55, st(1), 35)
            End If
            tumeru(x + 70, y + a, dan5, kou)
        End If
    End Sub

    '途中式を dan の行に。行が足りないときは１行に詰める。入らない分は書かない
    Protected Sub tumeru(x As Integer, y As Integer, dan() As Integer, kou As List(Of String))
        ' d is the index into dan of the current row and h the x where the next item starts; each
        ' item is followed by a 40-pixel gap.
        Dim d As Integer = 0
        Dim h As Integer = x
        For k = 0 To kou.Count - 1
            ' A new row starts only when this row already holds something and either the items
            ' left are no more than the rows left after this one, or the item would pass x + 570.
            ' Example with two rows: two items go one per row, since at k = 1 one item remains and
            ' one row is left. With three items, the first two share row 0 if they fit and the
            ' third goes to row 1.
            If h > x And (kou.Count - k <= dan.Length - d - 1 Or h + haba(kou(k)) > x + 570) Then
                d = d + 1
                h = x
            End If
            ' Items left over after the last row are not drawn; with an empty dan this exit is
            ' taken on the first item.
            If d >= dan.Length Then Exit Sub
            gyou2(h, y + dan(d), kou(k), 35)
            h = h + haba(kou(k)) + 40
        Next
    End Sub

    '書いたときの幅（分数は長い方の段の幅）
    Protected Function haba(st As String) As Integer
        ' k is a position in st; bu holds the two halves of a fraction.
        Dim k As Integer
        Dim bu() As String
        haba = 0
        ' Each pass measures the text before the next # with mojinagasa, then the fraction up to
        ' the closing #, counted as its wider part plus 12 pixels, then drops both. Example:
        ' "x+#1/23#" is mojinagasa("x+") plus the wider of "1" and "23" plus 12. A # without a
        ' closing # makes Substring throw, and a fraction without "/" makes bu(1) throw.
        Do While st.IndexOf("#") >= 0
            k = st.IndexOf("#")
            haba = haba + mojinagasa(st.Substring(0, k))
            st = st.Substring(k + 1)
            k = st.IndexOf("#")
            bu = st.Substring(0, k).Split("/"c)
            haba = haba + Math.Max(mojinagasa(bu(0)), mojinagasa(bu(1))) + 12
            st = st.Substring(k + 1)
        Loop
        ' Whatever follows the last fraction is measured in one piece. The 12 in the loop matches
        ' the 7 + 5 that gyou2 adds after a fraction's wider part when its denominator has no √.
        haba = haba + mojinagasa(st)
    End Function

    ''' <summary>
    ''' Form82's own brace drawing, the same steps as Form81's Gkakko but drawing with this form's
    ''' fntc into this form's g. mon35 uses it for the brace before a pair of equations; the image's
    ''' top-left lands 10 pixels left of and 13 above the point given.
    ''' </summary>
    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim bmp3 As New Bitmap(30, 60)
        Dim gb3 As Graphics = Graphics.FromImage(bmp3)
        gb3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gb3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(bmp3, xx - 10, yy - 13, 30, bai)
        gb3.Dispose()
        bmp3.Dispose()
    End Sub

    Protected Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Only Yes copies; No leaves the clipboard as it was.
        Dim answer As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If answer = DialogResult.Yes Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then
                    ' The True argument keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
