''' <summary>
''' Generates sets of ten square-root exercises, draws them as pictures and hands them to other
''' forms for printing. Each MonN generator calls syoki, sets miti(1) and clears the left 600 x 610
''' of img. It then fills monst with question text, mkota with answers and stkota with up to three
''' working lines per question, draws every row through Gyou2 and shows img in PictureBox1. Question
''' and answer strings use single-character markup (&amp; for roots, # for fractions, ^ and ~ for
''' powers, and others), which Gyou2 and its twin Gyou23 turn into positioned glyphs, lines and
''' arcs. Soinsubunkai supplies the factored working lines, and Button12 redraws the current set
''' with answers in the layout chosen by miti(1). The print and check buttons copy monst, mkota,
''' miti and stkota into the mon-prefixed arrays before reopening another form, so they hand over
''' whatever set was generated last.
''' </summary>
Public Class Form71

    ''' <summary>
    ''' Gives the Shift_JIS byte count: 1 for ASCII and half-width katakana, 2 for full-width
    ''' characters. Gyou2 uses it to tell half-width from full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' For a one-character string the result is 1 or 2. Gyou2 compares that with the character
        ' count to choose a 14 px or a 28 px advance. The encoding object is looked up again on
        ' every call.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' When iLength equals the length, this branch is skipped, but Substring then returns the
        ' whole string as well, so both paths give the same result.
        If iLength > stTarget.Length Then
            Return stTarget
        End If

        ' Example SRight("12345", 2): the start index is 5 - 2 = 3, giving "45". An iLength of 0
        ' starts at the end and gives an empty string.
        Return stTarget.Substring(stTarget.Length - iLength)

    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        End If

        ' Example SLeft("12345", 2) gives "12", and SLeft("ab", 5) returns "ab" through the check
        ' above. An iLength of 0 gives an empty string.
        Return stTarget.Substring(0, iLength)

    End Function


    ''' <summary>
    ''' img is 1300 px wide, but the question sets clear only its left 600 x 610, the size of
    ''' PictureBox1.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' gc is created once from canvas and stays bound to it for the life of the form. Both are
    ''' Public, so code outside this class can draw on the 1300 x 1935 canvas through them.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)

    Public pic As New Bitmap(600, 610)
    ''' <summary>
    ''' pic and pg follow the same pattern as the other pairs here: a bitmap and a Graphics created
    ''' together when the form is built and kept for its whole lifetime.
    ''' </summary>
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' img is the picture that every generator and Button12 draw on and then assign to
    ''' PictureBox1.Image. Drawing adds to what is already there, so each set first paints a white
    ''' rectangle over the area it uses.
    ''' </summary>
    Dim img As New Bitmap(1300, 610)

    ''' <summary>
    ''' g is the Graphics that Gyou2 and Gkakko draw through. Any change to its transform or
    ''' clipping would move or cut every question row drawn afterwards, because the object is shared
    ''' for the life of the form.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 610)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    Dim img22 As New Bitmap(600, 610)
    Dim g22 As Graphics = Graphics.FromImage(img22)

    ''' <summary>
    ''' Integer division: 1980 * 1 \ 2 + 100 = 1090 px.
    ''' </summary>
    Dim img3 As New Bitmap(1980 * 1 \ 2 + 100, 140)
    ''' <summary>
    ''' g3 draws into img3 and serves Kakko and Gyou23, which mirror Gkakko and Gyou2 on this
    ''' smaller 1090 x 140 bitmap.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    ''' <summary>
    ''' The fonts are created once and reused by every draw call. In Gyou2, fnt (20 pt) is the
    ''' default for text, fntcc draws italic letters, fntt draws small exponents, fnti draws $ runs,
    ''' and fntc draws the brace in Kakko and Gkakko.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b, one pixel wide and black, draws every overline, fraction bar, arc and rule in this
    ''' form's drawing code.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random serves the whole form. Separate instances created in quick succession can repeat
    ''' the same sequence.
    ''' </summary>
    Dim rnd As New Random()

    ''' <summary>
    ''' mondai, monkotas, moniti and monstkota receive copies of monst, mkota, miti and stkota when
    ''' a print button is clicked.
    ''' </summary>
    Public moniti(100) As Integer '問題の乗り
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String '問題の答え 
    Public monnum As Integer
    ''' <summary>
    ''' mkota(n) holds the answer for question n in the same markup as the questions. The generators
    ''' and Button12 append it after "=" when answers are shown.
    ''' </summary>
    Public mkota(20) As String '問題の答え
    ''' <summary>
    ''' monst(0) is the heading drawn at the top, and monst(1) to monst(10) hold the question
    ''' markup. Button12 layouts 4 and 5 expect backslash-separated parts in these entries.
    ''' </summary>
    Public monst(20) As String '問題文
    ''' <summary>
    ''' Working for question n (1–10) is stored here. stkota(n) is the first line, or the answer
    ''' itself when there is no working. stkota(n + 10) and stkota(n + 20) are the next lines. A
    ''' blank entry means no further line.
    ''' </summary>
    Public stkota(100) As String '印刷用の答え 

    Public itist(20) As Integer '解答者
    ''' <summary>
    ''' miti(1) picks the layout used by Button12_Click. It is 2 for the single-answer sets and 22
    ''' for the product sets.
    ''' </summary>
    Public miti(20) As Integer

    ''' <summary>
    ''' Draws a "{" into a 30 x 60 bitmap and stretches it to bai px high on g3. Gkakko does the
    ''' same on g.
    ''' </summary>
    Public Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' The brace is drawn at 30 x 60 and then scaled, so only its height changes with bai. The
        ' offsets -10 and -13 line the glyph up with (xx, yy). The scratch bitmap and its Graphics
        ' are disposed on every call.
        Dim bmp As New Bitmap(30, 60)
        Dim bgc As Graphics = Graphics.FromImage(bmp)
        bgc.FillRectangle(Brushes.White, 0, 0, 30, 60)
        bgc.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Example bai = 150 stretches the 60 px source by 2.5 vertically, while the width stays at
        ' 30 px.
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        bgc.Dispose()
        bmp.Dispose()
    End Sub

    Public Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim bmp As New Bitmap(30, 60)
        Dim bgc As Graphics = Graphics.FromImage(bmp)
        bgc.FillRectangle(Brushes.White, 0, 0, 30, 60)
        bgc.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        bgc.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one line of question text into img through g, wrapping as it goes. Each character is a
    ''' token. a–z are italic letters. ^, ~ and ¡ draw a small 2, 3 and 4, and Ò and Ó draw a raised
    ''' 2 and 3. Í, Ì, Ú and Ù draw double-height brackets, and Æ stacks + over -. ¶ draws a tall √.
    ''' &amp;…&amp; draws √ with an overline, and #a/b# draws a stacked fraction. $…$, @…@ and ¢…¢
    ''' draw a whole run in one call. Anything else is drawn as text in fnt. su sets the wrap width.
    ''' </summary>
    Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' The 50 x 100 scratch bitmap is shared by the bracket and tall-root tokens. Each of them
        ' repaints the top of the bitmap before drawing, then stretches the whole bitmap onto img.
        Dim bmp As New Bitmap(50, 100)
        Dim bgc As Graphics = Graphics.FromImage(bmp)

        ' An empty string returns here, before anything is drawn, after the scratch bitmap has
        ' been released.
        If st = "" Then bgc.Dispose() : bmp.Dispose() : Exit Sub '空白の場合論外
        ' Once Þ, ß or á sets henka, each later plain denominator character is drawn 4 px lower
        ' (yy - 8 instead of yy - 12) until Ý clears it. The flag lasts across tokens for the rest
        ' of the call.
        Dim henka As Boolean = False '分数の変換
        Dim uevec As Boolean = False '上付きベクトルの場合

        Dim hasuu As Integer
        Dim haba As Integer
        Dim ue As Integer
        Dim uedanwari As Integer

        Dim tate, bunsi As Integer

        hasuu = 40

        ' Raised marks and fraction numerators are drawn at yy - 12, so after this shift they land
        ' on the y the caller passed.
        yy = yy + 12

        ' xn is the x offset of the next token from xx and is reset to 0 on each wrap. ttank
        ' counts the current line's width in half-width units for the wrap test at the end of each
        ' pass.
        Dim xn As Integer = 0
        Dim ttank As Integer = 0
        Dim mko, i, ecom, kara, uekara, Inic, tank2 As Integer
        Dim moji, gmoji, siki1b, siki2b As String
        ' ue becomes 2 when a fraction's numerator holds √, which moves that fraction's
        ' denominator 2 px right. It is reset at the start of every fraction.
        ue = 0

        Dim dou, e2, kousi As Integer

        ' The pass count is fixed at the starting length, and every pass drops one character from
        ' the front of st. Branches that take a whole group pad st with spaces, so the later
        ' Remove(0, 1) calls never run past the end. The padding is drawn as blank half-width
        ' cells.
        For i = 1 To (st.Length)
            ' Þ and Ý draw nothing and take no width. They only switch henka, but each still uses
            ' up one pass of the loop.
            If Strings.Left(st, 1) = "Þ" Then
                henka = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                henka = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xn, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xn = xn + 22
                Else
                    xn = xn + 15
                End If
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' The group runs up to the next $. Only the opening $ and the contents are removed
                ' here; the closing $ stays at the front for the Remove at the end of the pass.
                ' Every opening $ needs a closing one, or IndexOf gives -1 and Strings.Left
                ' throws. The &, @, ¢ and # groups below follow the same rule.
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("$")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                ' Trace of "$ab$x": dropping the $ and padding gives "ab$x   ". mko is 2, so moji
                ' is "ab". Removing two characters and adding four spaces leaves "$x" and seven
                ' spaces, and the Remove at the end of the pass takes the $.
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                g.DrawString(moji, fnti, Brushes.Black, xx + xn + 3, yy)
                ' Italic runs advance 32 px per character, twice the 16 px of an @ run.
                xn = xn + moji.Length * 32
                ttank = ttank + moji.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then '２乗
                ' Ò and Ó are drawn 12 px above the baseline, level with fraction numerators. The
                ' ~ and ¡ marks below sit on the baseline instead.
                g.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '（
                ' Only the top 50 x 35 of the scratch bitmap is repainted before the glyph is
                ' drawn. The whole 50 x 100 bitmap is then drawn at 50 x 200, which doubles the
                ' bracket's height so it can span a fraction's two rows.
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then '）
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp, xx + xn + 3, yy - 12, 50, 200)
                ' The closing bracket advances 14 - 5 + 3 = 12 px, one more than the 11 px of the
                ' opening bracket.
                xn = xn + 14 - 5 + 3
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '｛
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "&" Then '√の場合
                ' For "&144&" the √ takes 22 px and each digit 14 px, so the overline runs 42 px
                ' from e2 to the end of the radicand.
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("&")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                ' The radical sign takes 22 px before the radicand begins. e2 records where the
                ' overline starts, after the sign.
                g.DrawString("√", fnt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 22

                e2 = xn
                ' Inside the root, digits advance 14 px and a full-width × advances 28 px. ^, ~
                ' and ¡ draw small exponents, which lets factored forms such as "&2~×3^&" sit
                ' under one root.
                For tank2 = 1 To moji.Length
                    ' Each pass reads the first character of moji and removes it at the end, so
                    ' the radicand is consumed from left to right, one character per pass.
                    If Strings.Left(moji, 1) >= "a" And Strings.Left(moji, i) < "{" Then

                        g.DrawString(Strings.Left(moji, 1), fntcc, Brushes.Black, xx + xn, yy - 6 + 2)
                        If Strings.Left(moji, 1) = "m" Or Strings.Left(moji, 1) = "w" Then
                            xn = xn + 22
                        Else
                            xn = xn + 15
                        End If
                        ttank = ttank + 1
                    ElseIf Strings.Left(moji, 1) = "^" Then
                        ' Exponents inside the root sit on the baseline, 4 px into their cell. ¡
                        ' advances 10 px, 2 px less than ^ and ~.
                        g.DrawString("2", fntt, Brushes.Black, xx + xn + 4, yy)
                        xn = xn + 12
                        ttank = ttank + 1
                    ElseIf Strings.Left(moji, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + xn + 4, yy)
                        xn = xn + 12
                        ttank = ttank + 1
                    ElseIf Strings.Left(moji, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + xn + 4, yy)
                        xn = xn + 10
                        ttank = ttank + 1
                    Else
                        g.DrawString(Strings.Left(moji, 1), fnt, Brushes.Black, xx + xn, yy)
                        ' By character order, "(" to "9" covers ( ) * + , - . / and the digits, so
                        ' these advance 14 px. Every other character, such as ×, advances 28 px.
                        ' Each counts one unit whichever width it takes.
                        If Strings.Left(moji, 1) >= "(" And Strings.Left(moji, i) < ":" Then
                            xn = xn + 14
                            ttank = ttank + 1
                        Else
                            xn = xn + 28
                            ttank = ttank + 1
                        End If
                    End If
                    moji = moji.Remove(0, 1)
                Next tank2
                ' Example "&2~×3^&": the radicand advances 14 + 12 + 28 + 14 + 12 = 80 px, so the
                ' overline runs 80 px from e2, at yy + 1.
                g.DrawLine(pen1b, xx + e2, yy + 1, xx + xn, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("@")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                ' An @ run is drawn in a single DrawString call in fnt and is never split by the
                ' wrap, because the wrap test only runs after the whole run has been taken in the
                ' same pass. The same holds for $ and ¢ runs.
                g.DrawString(moji, fnt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + moji.Length * 16
                ttank = ttank + moji.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("¢")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                g.DrawString(moji, fnt, Brushes.Black, xx + xn + 3, yy)
                ' The arc over the run is 24 px wide for a two-character run and 36 px for any
                ' other length.
                If moji.Length = 2 Then
                    ' The arc is the upper part of a 10 px tall ellipse, starting at 185° and
                    ' sweeping 170°, placed 8 px into the run so that it bows over the characters.
                    g.DrawArc(pen1b, xx + xn + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xn + 8, yy - 2, 36, 10, 185, 170)
                End If

                xn = xn + moji.Length * 16
                ttank = ttank + moji.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' + is drawn 2 px above the baseline and - 8 px below it, so the pair reads as ±
                ' in a 17 px cell.
                g.DrawString("+", fnt, Brushes.Black, xx + xn + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + xn + 3, yy + 8)
                xn = xn + 17
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the baseline, unlike Ò, which draws it 12 px higher.
                g.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "¶" Then '√つきの場合
                ' The √ is stretched from 100 px to 180 px tall, and a 15 x 20 white box is then
                ' painted at xn + 17, yy - 12 over part of it. xn moves only 13 px, so the next
                ' token starts inside the sign's width.
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                bgc.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + xn + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + xn + 17, yy - 12, 15, 20)
                xn = xn + 13
                ttank = ttank + 1
                ' uevec is tested only in the last branch. The overline is therefore drawn when
                ' the next token is a # fraction or a plain character, from uekara to that token's
                ' right edge, as in "¶#9/16#".
                uevec = True
                uekara = xx + xn + 3
            Else
                ' For "#9/16#", siki1b = "9" and siki2b = "16". The closing # is left at the front
                ' of st for the Remove at the end of the pass. Each Remove is followed by padding
                ' so the fixed pass count still finds characters.
                If Strings.Left(st, 1) = "#" Then '#分数の場合
                    ' The first / ends the numerator and the next # ends the denominator, so
                    ' neither part can contain the character that ends it.
                    st = st.Remove(0, 1) + "  "
                    mko = st.IndexOf("/")
                    siki1b = Strings.Left(st, mko)
                    st = st.Remove(0, mko + 1) + "                   　  "
                    mko = st.IndexOf("#")
                    siki2b = Strings.Left(st, mko)
                    st = st.Remove(0, mko) + "                    　 "
                    ' Every fraction starts 2 px after the previous token, whichever of the cases
                    ' below draws it.
                    xn = xn + 2
                    ' A numerator of "0" prints a plain 0, and a denominator of "1" prints the
                    ' numerator alone, so "#0/5#" and "#3/1#" show no bar.
                    If siki1b = "0" Then
                        g.DrawString("0", fnt, Brushes.Black, xx + xn, yy)
                        xn = xn + 15
                        ttank = ttank + 1
                    Else

                        If siki2b = "1" Then
                            ' With a denominator of 1, the numerator is drawn on the baseline at
                            ' 15 px per character. "#12/1#" prints 12, advances 30 px and counts 2
                            ' units.
                            g.DrawString(siki1b, fnt, Brushes.Black, xx + xn, yy)
                            xn = xn + siki1b.Length * 15
                            ttank = ttank + siki1b.ToString.Length

                        Else
                            ' This branch handles a numerator shorter than its denominator. The
                            ' numerator moves right by kousi, 7 px per character of difference, to
                            ' centre it. The denominator starts at the bar's left edge, 15 px per
                            ' character, 23 px below the numerator. Example "#1/12#": kousi = 7
                            ' and haba = 31, so the bar runs from xn + 5 to xn + 44 and xn
                            ' advances 43.
                            If siki1b.ToString.Length < siki2b.ToString.Length Then '分子が小さい場合---------------------------
                                kousi = (siki2b.ToString.Length - siki1b.ToString.Length) * 7
                                ecom = xx + xn + 5
                                dou = 0
                                uedanwari = 0
                                kara = 0
                                Inic = 0
                                ue = 0

                                For tank2 = 0 To siki1b.Length - 1
                                    ' A √ in the numerator is drawn on the numerator row. ecom
                                    ' then moves 17 px, dou and ue mark the fraction as rooted,
                                    ' and bunsi records the x just after the sign, where the
                                    ' numerator overline begins.
                                    If siki1b.Substring(tank2, 1) = "√" Then
                                        g.DrawString("√", fnt, Brushes.Black, ecom + kousi, yy - 12)
                                        kara = ecom + 15 + 5
                                        ecom = ecom + 15 + 2
                                        dou = 6

                                        ue = 2

                                        bunsi = ecom
                                        ' tate counts the characters from the first √ to the end
                                        ' of the numerator. In "#√3/100#", tate = 2 and kousi = 7,
                                        ' so the overline runs 15 × 2 - 7 = 23 px from bunsi + 7.
                                        tate = siki1b.Length - siki1b.IndexOf("√")
                                    ElseIf siki1b.Substring(tank2, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, ecom + kousi, yy - 14)
                                        g.DrawString("-", fnt, Brushes.Black, ecom + kousi, yy - 4)
                                        ecom = ecom + 14
                                    ElseIf siki1b.Substring(tank2, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, ecom + kousi + 4, yy - 12)
                                        ecom = ecom + 10
                                    ElseIf siki1b.Substring(tank2, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, ecom + kousi + 4, yy - 12)
                                        ecom = ecom + 10
                                    ElseIf siki1b.Substring(tank2, 1) >= "a" And siki1b.Substring(tank2, 1) <= "z" Then
                                        g.DrawString(siki1b.Substring(tank2, 1), fntcc, Brushes.Black, ecom + kousi, yy - 12 - 5 + 2)

                                        ecom = ecom + 14
                                    Else
                                        g.DrawString(siki1b.Substring(tank2, 1), fnt, Brushes.Black, ecom + kousi, yy - 12)
                                        ecom = ecom + 14
                                    End If

                                    ' While the numerator is under √, the x of a following + or -
                                    ' is kept in uedanwari, where the numerator overline is meant
                                    ' to stop.
                                    If dou = 6 Then
                                        If siki1b.Substring(tank2, 1) = "+" Or siki1b.Substring(tank2, 1) = "-" Then '+-ときだけ
                                            uedanwari = ecom + 5 - 14
                                        End If
                                    End If

                                Next tank2
                                ' The overline covers 15 px per character from the √ to the end of
                                ' the numerator, less 7 px.
                                If siki1b.IndexOf("√") >= 0 Then g.DrawLine(pen1b, bunsi + kousi, yy - 11, bunsi + kousi + 15 * tate - 7, yy - 11) '追加近道

                                ' Denominator characters are placed at a fixed 15 px per character
                                ' from xn + 5, on a row 23 px below the numerator (yy + 11), with
                                ' no centring offset.
                                For tank2 = 0 To siki2b.Length - 1
                                    If siki2b.Substring(tank2, 1) >= "a" And siki2b.Substring(tank2, 1) <= "z" Then
                                        g.DrawString(siki2b.Substring(tank2, 1), fntcc, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12 - 5 + 2)
                                    ElseIf siki2b.Substring(tank2, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12 + 2)
                                    ElseIf siki2b.Substring(tank2, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12 + 2)
                                    ElseIf siki2b.Substring(tank2, 1) = "ß" Then '根つき
                                        g.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 8)
                                        henka = True
                                        ' Example ß as the first denominator character: the √ sits
                                        ' at xn + 5 and the overline runs from xn + 30 to xn + 40,
                                        ' at yy + 16.
                                        g.DrawLine(pen1b, xx + xn + 15 + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + 15 * (tank2 + 1) + 10, 25 + yy - 9)

                                    ElseIf siki2b.Substring(tank2, 1) = "á" Then '根つき
                                        g.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 8)
                                        henka = True
                                        g.DrawLine(pen1b, xx + xn + 15 + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + 15 * (tank2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If henka = False Then
                                            g.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12)
                                        Else
                                            g.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 8)
                                        End If
                                    End If
                                Next tank2
                                haba = siki2b.ToString.Length * 13 + 5
                                g.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + haba + 13, 25 + yy - 12)
                                xn = xn + haba + 7 + 5
                                ' The fraction counts as its denominator's length plus 1 toward
                                ' the wrap, so "#1/12#" adds 3 units.
                                ttank = ttank + siki2b.ToString.Length + 1

                            Else

                                '元のここから

                                kousi = (siki1b.ToString.Length - siki2b.ToString.Length) * 7
                                ' This branch handles a numerator at least as long as its
                                ' denominator. The denominator moves right by kousi to centre it
                                ' under the numerator. It moves right by a further ue = 2 px when
                                ' the numerator holds √.
                                ecom = xx + xn + 5
                                dou = 0
                                uedanwari = 0
                                kara = 0
                                Inic = 0
                                ue = 0

                                ' In this branch the numerator starts at xn + 5 with no centring
                                ' offset. Only the denominator is shifted, by kousi and ue.
                                For tank2 = 0 To siki1b.Length - 1

                                    If siki1b.Substring(tank2, 1) = "√" Then
                                        ' kara marks the left end of the numerator overline, 20 px
                                        ' past the √'s left edge. dou = 6 widens the bar below by
                                        ' 6 px, and ue = 2 moves the denominator right.
                                        g.DrawString("√", fnt, Brushes.Black, ecom, yy - 12)
                                        kara = ecom + 15 + 5
                                        ecom = ecom + 15 + 2
                                        dou = 6
                                        ue = 2
                                    ElseIf siki1b.Substring(tank2, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, ecom, yy - 14)
                                        g.DrawString("-", fnt, Brushes.Black, ecom, yy - 4)
                                        ecom = ecom + 14
                                    ElseIf siki1b.Substring(tank2, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, ecom + 4, yy - 12)
                                        ecom = ecom + 10
                                    ElseIf siki1b.Substring(tank2, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, ecom + 4, yy - 12)
                                        ecom = ecom + 10
                                    ElseIf siki1b.Substring(tank2, 1) >= "a" And siki1b.Substring(tank2, 1) <= "z" Then
                                        g.DrawString(siki1b.Substring(tank2, 1), fntcc, Brushes.Black, ecom, yy - 12 - 5)
                                        ecom = ecom + 14
                                    Else
                                        g.DrawString(siki1b.Substring(tank2, 1), fnt, Brushes.Black, ecom, yy - 12)
                                        ecom = ecom + 14
                                    End If

                                    If dou = 6 Then

                                        If siki1b.Substring(tank2, 1) = "+" Or siki1b.Substring(tank2, 1) = "-" Then '+-ときだけ
                                            uedanwari = ecom + 5 - 14
                                        End If
                                    End If


                                Next tank2

                                ' The numerator overline runs from just after the √ to the
                                ' numerator's end. It stops at uedanwari when a + or - came after
                                ' the √, so in √3+1 only the 3 is covered.
                                If dou = 6 Then
                                    ' Inic is 5 px past the end of the numerator, which is where
                                    ' the overline ends by default.
                                    Inic = ecom + 5

                                    If Inic > uedanwari And uedanwari > 0 Then
                                        g.DrawLine(pen1b, kara, yy - 11, uedanwari, yy - 11)
                                    Else
                                        g.DrawLine(pen1b, kara, yy - 11, Inic, yy - 11)
                                    End If

                                End If
                                ' Denominator characters sit at xn + 5 + kousi + ue plus 15 px per
                                ' character, 23 px below the numerator row. kousi centres them
                                ' under the longer numerator.
                                For tank2 = 0 To siki2b.Length - 1
                                    If siki2b.Substring(tank2, 1) >= "a" And siki2b.Substring(tank2, 1) <= "z" Then
                                        g.DrawString(siki2b.Substring(tank2, 1), fntcc, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12 - 5 + 2)
                                    ElseIf siki2b.Substring(tank2, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12 + 2)
                                    ElseIf siki2b.Substring(tank2, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12 + 2)
                                    ElseIf siki2b.Substring(tank2, 1) = "ß" Then '根つき
                                        g.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 8)
                                        henka = True
                                        g.DrawLine(pen1b, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1) + 10, 25 + yy - 9)
                                    ElseIf siki2b.Substring(tank2, 1) = "á" Then '根つき
                                        g.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 8)
                                        henka = True
                                        g.DrawLine(pen1b, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If henka = False Then
                                            g.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12)


                                        Else
                                            g.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 8) '分子は√が長い。上げる
                                        End If
                                    End If
                                Next tank2

                                ' The bar is 14 px per numerator character plus 5, and dou = 6
                                ' more when the numerator has √. Example "#15/4#": haba = 33, the
                                ' bar runs from xn + 5 to xn + 40, and xn advances 40.
                                haba = siki1b.ToString.Length * 14 + 5
                                ' Example "#√3/2#": kousi = 7 and ue = 2, so the 2 is drawn at xn
                                ' + 14. haba = 33, the bar runs from xn + 5 to xn + 46, and xn
                                ' advances 46.
                                g.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + haba + 7 + dou, 25 + yy - 12)
                                xn = xn + haba + 7 + 5 + dou - 5
                                ' The fraction counts as its numerator's length plus 1 toward the
                                ' wrap, so "#√3/2#" adds 3 units.
                                ttank = ttank + siki1b.ToString.Length + 1

                            End If


                        End If
                    End If

                Else
                    ' A character of one Shift_JIS byte advances 14 px and counts 1 toward the
                    ' wrap. A wider character advances 28 px and counts 2, except ° at 12 px.
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xn, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        xn = xn + 14
                        ttank = ttank + 1
                    Else
                        ' In this branch ° is the only wide character given the narrow 12 px
                        ' advance, but it still counts 2 units toward the wrap.
                        If Strings.Left(st, 1) = "°" Then
                            xn = xn + 12
                        Else
                            xn = xn + 28
                        End If
                        ttank = ttank + 2
                    End If
                End If
                ' This finishes the overline started by a ¶ token, across whatever this pass drew.
                If uevec Then
                    ' The overline is drawn at yy - 12, level with fraction numerators, from
                    ' uekara to the right edge of what this pass drew. Clearing uevec stops it
                    ' from being drawn again on later passes.
                    g.DrawLine(pen1b, uekara, yy - 12, xn + xx, yy - 12)
                    uevec = False
                End If
            End If
            ' The line wraps after su * 2 half-width units or 27 * su px, whichever comes first.
            ' su = 30 allows 60 units or 810 px, and su = 15 allows 30 units or 405 px. The next
            ' line starts hasuu (40) px lower at the same xx.
            If ttank >= su * 2 Or xn > 27 * su Then
                ' A comma or full stop due next is drawn at the end of this line instead of
                ' opening the new one. The added space keeps st long enough for the fixed pass
                ' count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn just past the line's last token. Removing one
                    ' character here and another at the end of the pass drops both the current
                    ' token and the punctuation, so it is not drawn again on the new line.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xn, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                mko = xn
                ttank = 0
                ' The new line starts 40 px lower at the same xx. yy is a local copy, so the
                ' caller's own row positions do not move.
                yy = yy + hasuu
                xn = 0
            End If
            st = st.Remove(0, 1)
        Next i


        ' Only the scratch bitmap and its Graphics are released here. img and g stay alive for the
        ' next call.
        bgc.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same token rules as Gyou2, but g3 draws into img3 (1090 x 140). An empty st draws
    ''' nothing because the loop runs zero times. There is no ¶ token here, so a ¶ falls to the last
    ''' branch and is drawn as text.
    ''' </summary>
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' Unlike Gyou2, there is no early exit for an empty string. The loop simply runs zero
        ' times, and the scratch bitmap is still created and disposed.
        Dim bmp As New Bitmap(50, 100)
        Dim bgc As Graphics = Graphics.FromImage(bmp)

        ' henka starts False as a local default. As in Gyou2, it stays set once a ß, á or Þ is
        ' met, until Ý clears it.
        Dim henka As Boolean '分数の変換
        Dim hasuu As Integer
        Dim haba As Integer
        Dim ue As Integer
        Dim uedanwari As Integer


        hasuu = 40

        ' The same 12 px shift as in Gyou2 puts raised marks and numerators on the y the caller
        ' passed.
        yy = yy + 12

        Dim xn As Integer = 0
        Dim ttank As Integer = 0
        Dim mko, i, ecom, kara, Inic, tank2 As Integer
        Dim moji, gmoji, siki1b, siki2b As String
        ue = 0

        Dim dou, e2, kousi As Integer

        For i = 1 To (st.Length)
            If Strings.Left(st, 1) = "Þ" Then
                henka = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                henka = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xn, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xn = xn + 22
                Else
                    xn = xn + 15
                End If
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("$")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                g3.DrawString(moji, fnti, Brushes.Black, xx + xn + 3, yy)
                xn = xn + moji.Length * 32
                ttank = ttank + moji.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then '２乗
                g3.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '（
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then '）
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '｛
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                bgc.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bgc.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "&" Then '√の場合
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("&")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                g3.DrawString("√", fnt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 22

                e2 = xn
                ' Inside a root, this copy handles letters and ^ only. ~ and ¡ reach the last
                ' branch and are drawn as text in fnt, advancing 28 px each.
                For tank2 = 1 To moji.Length
                    If Strings.Left(moji, 1) >= "a" And Strings.Left(moji, i) < "{" Then

                        g3.DrawString(Strings.Left(moji, 1), fntcc, Brushes.Black, xx + xn, yy - 6 + 2)
                        If Strings.Left(moji, 1) = "m" Or Strings.Left(moji, 1) = "w" Then
                            xn = xn + 22
                        Else
                            xn = xn + 15
                        End If
                        ttank = ttank + 1
                    ElseIf Strings.Left(moji, 1) = "^" Then
                        ' Here ^ is drawn 3 px into its cell, 1 px less than in Gyou2's root loop.
                        g3.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy)
                        xn = xn + 12
                        ttank = ttank + 1
                    Else
                        g3.DrawString(Strings.Left(moji, 1), fnt, Brushes.Black, xx + xn, yy)
                        If Strings.Left(moji, 1) >= "(" And Strings.Left(moji, i) < ":" Then
                            xn = xn + 14
                            ttank = ttank + 1
                        Else
                            xn = xn + 28
                            ttank = ttank + 1
                        End If
                    End If
                    moji = moji.Remove(0, 1)
                Next tank2
                g3.DrawLine(pen1b, xx + e2, yy + 1, xx + xn, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("@")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                g3.DrawString(moji, fnt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + moji.Length * 16
                ttank = ttank + moji.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                mko = st.IndexOf("¢")
                moji = Strings.Left(st, mko)
                gmoji = ""
                For tank2 = 1 To moji.Length + 2
                    gmoji = gmoji + " "
                Next tank2
                st = st.Remove(0, mko) + gmoji 'gmojiを追加
                g3.DrawString(moji, fnt, Brushes.Black, xx + xn + 3, yy)
                If moji.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xn + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xn + 8, yy - 2, 36, 10, 185, 170)
                End If

                xn = xn + moji.Length * 16
                ttank = ttank + moji.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + xn + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + xn + 3, yy + 8)
                xn = xn + 17
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xn + 3, yy - 12)
                xn = xn + 12
                ttank = ttank + 1
            ElseIf Strings.Left(st, 1) = "#" Then '#分数の場合
                st = st.Remove(0, 1) + "  "
                mko = st.IndexOf("/")
                siki1b = Strings.Left(st, mko)
                ' The padding strings here are longer than in Gyou2 but serve the same purpose:
                ' they keep st long enough for the fixed pass count.
                st = st.Remove(0, mko + 1) + "                                       　  "
                mko = st.IndexOf("#")
                siki2b = Strings.Left(st, mko)
                st = st.Remove(0, mko) + "                                    　 "
                xn = xn + 2
                If siki1b = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + xn, yy)
                    xn = xn + 15
                    ttank = ttank + 1
                Else

                    If siki2b = "1" Then
                        g3.DrawString(siki1b, fnt, Brushes.Black, xx + xn, yy)
                        xn = xn + siki1b.Length * 15
                        ttank = ttank + siki1b.ToString.Length

                    Else
                        If siki1b.ToString.Length < siki2b.ToString.Length Then '分子が小さい場合---------------------------
                            kousi = (siki2b.ToString.Length - siki1b.ToString.Length) * 7
                            ecom = xx + xn + 5
                            dou = 0
                            uedanwari = 0
                            kara = 0
                            Inic = 0
                            ue = 0

                            For tank2 = 0 To siki1b.Length - 1
                                If siki1b.Substring(tank2, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, ecom + kousi, yy - 12)

                                    kara = ecom + 15 + 5

                                    ecom = ecom + 15 + 2
                                    ' In this branch the numerator overline is drawn as soon as
                                    ' the √ is met, at 15 px per remaining character less 7. For
                                    ' "√5" over a three-digit denominator, it runs 23 px from just
                                    ' after the sign.
                                    g3.DrawLine(pen1b, ecom + kousi, yy - 11, ecom + kousi + 15 * (siki1b.Length - tank2) - 7, yy - 11)
                                    dou = 6

                                    ue = 2


                                ElseIf siki1b.Substring(tank2, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, ecom + kousi, yy - 14)
                                    g3.DrawString("-", fnt, Brushes.Black, ecom + kousi, yy - 4)
                                    ecom = ecom + 14
                                ElseIf siki1b.Substring(tank2, 1) = "^" Then
                                    ' A ^ in a shorter numerator is drawn at yy - 10, 2 px lower
                                    ' than in Gyou2. ~ has no case in this loop, so it is drawn as
                                    ' text in fnt.
                                    g3.DrawString("2", fntt, Brushes.Black, ecom + kousi + 4, yy - 12 + 2)

                                    ecom = ecom + 10
                                ElseIf siki1b.Substring(tank2, 1) >= "a" And siki1b.Substring(tank2, 1) <= "z" Then
                                    g3.DrawString(siki1b.Substring(tank2, 1), fntcc, Brushes.Black, ecom + kousi, yy - 12 - 5 + 2)
                                    ecom = ecom + 14
                                Else
                                    g3.DrawString(siki1b.Substring(tank2, 1), fnt, Brushes.Black, ecom + kousi, yy - 12)
                                    ecom = ecom + 14
                                End If

                                If dou = 6 Then
                                    If siki1b.Substring(tank2, 1) = "+" Or siki1b.Substring(tank2, 1) = "-" Then '+-ときだけ
                                        uedanwari = ecom + 5 - 14

                                    End If
                                End If

                            Next tank2

                            For tank2 = 0 To siki2b.Length - 1
                                If siki2b.Substring(tank2, 1) >= "a" And siki2b.Substring(tank2, 1) <= "z" Then
                                    g3.DrawString(siki2b.Substring(tank2, 1), fntcc, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12 - 5 + 2)
                                ElseIf siki2b.Substring(tank2, 1) = "^" Then
                                    g3.DrawString("2", fntt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12 + 2)
                                ElseIf siki2b.Substring(tank2, 1) = "ß" Then '根つき
                                    g3.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 8)
                                    henka = True
                                    g3.DrawLine(pen1b, xx + xn + 15 + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + 15 * (tank2 + 1) + 10, 25 + yy - 9)

                                ElseIf siki2b.Substring(tank2, 1) = "á" Then '根つき
                                    g3.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 8)
                                    henka = True
                                    g3.DrawLine(pen1b, xx + xn + 15 + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + 15 * (tank2 + 1) + 25, 25 + yy - 9)
                                Else
                                    If henka = False Then
                                        g3.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 12)
                                    Else
                                        g3.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + 15 * tank2, 23 + yy - 8)
                                    End If
                                End If
                            Next tank2
                            ' The bar length follows the denominator: 13 px per character plus 5,
                            ' then a further 13 px past that, as in Gyou2.
                            haba = siki2b.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + haba + 13, 25 + yy - 12)
                            xn = xn + haba + 7 + 5
                            ttank = ttank + siki2b.ToString.Length + 1

                        Else

                            '元のここから

                            kousi = (siki1b.ToString.Length - siki2b.ToString.Length) * 7
                            ecom = xx + xn + 5
                            dou = 0
                            uedanwari = 0
                            kara = 0
                            Inic = 0
                            ue = 0
                            For tank2 = 0 To siki1b.Length - 1
                                If siki1b.Substring(tank2, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, ecom, yy - 12)
                                    kara = ecom + 15 + 5
                                    ecom = ecom + 15 + 2
                                    dou = 6
                                    ue = 2
                                ElseIf siki1b.Substring(tank2, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, ecom, yy - 14)
                                    g3.DrawString("-", fnt, Brushes.Black, ecom, yy - 4)
                                    ecom = ecom + 14
                                ElseIf siki1b.Substring(tank2, 1) = "^" Then
                                    g3.DrawString("2", fntt, Brushes.Black, ecom + 4, yy - 12)
                                    ecom = ecom + 10
                                ElseIf siki1b.Substring(tank2, 1) >= "a" And siki1b.Substring(tank2, 1) <= "z" Then
                                    g3.DrawString(siki1b.Substring(tank2, 1), fntcc, Brushes.Black, ecom, yy - 12 - 5 + 2)
                                    ecom = ecom + 14
                                Else
                                    g3.DrawString(siki1b.Substring(tank2, 1), fnt, Brushes.Black, ecom, yy - 12)
                                    ecom = ecom + 14
                                End If

                                If dou = 6 Then

                                    If siki1b.Substring(tank2, 1) = "+" Or siki1b.Substring(tank2, 1) = "-" Then '+-ときだけ
                                        uedanwari = ecom + 5 - 14
                                    End If
                                End If


                            Next tank2

                            ' As in Gyou2, a + or - after the √ ends the numerator overline at
                            ' uedanwari. Otherwise it runs to 5 px past the numerator.
                            If dou = 6 Then
                                Inic = ecom + 5

                                If Inic > uedanwari And uedanwari > 0 Then
                                    g3.DrawLine(pen1b, kara, yy - 11, uedanwari, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, kara, yy - 11, Inic, yy - 11)
                                End If

                            End If
                            For tank2 = 0 To siki2b.Length - 1
                                If siki2b.Substring(tank2, 1) >= "a" And siki2b.Substring(tank2, 1) <= "z" Then
                                    g3.DrawString(siki2b.Substring(tank2, 1), fntcc, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12 - 5 + 2)
                                ElseIf siki2b.Substring(tank2, 1) = "^" Then
                                    g3.DrawString("2", fntt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12 + 2)
                                ElseIf siki2b.Substring(tank2, 1) = "ß" Then '根つき
                                    g3.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 8)
                                    henka = True
                                    g3.DrawLine(pen1b, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1) + 10, 25 + yy - 9)
                                ElseIf siki2b.Substring(tank2, 1) = "á" Then '根つき
                                    g3.DrawString("√", fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 8)
                                    henka = True
                                    g3.DrawLine(pen1b, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1), 25 + yy - 9, xx + xn + 15 + kousi + ue + 15 * (tank2 + 1) + 25, 25 + yy - 9)
                                Else
                                    If henka = False Then
                                        g3.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 12)


                                    Else
                                        g3.DrawString(siki2b.Substring(tank2, 1), fnt, Brushes.Black, xx + xn + 5 + kousi + ue + 15 * tank2, 23 + yy - 8) '分子は√が長い。上げる
                                    End If
                                End If
                            Next tank2

                            haba = siki1b.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + haba + 7 + dou, 25 + yy - 12)
                            xn = xn + haba + 7 + 5 + dou - 5
                            ttank = ttank + siki1b.ToString.Length + 1

                        End If


                    End If
                End If


            Else
                ' A one-byte character advances 14 px and counts 1 unit. Any wider one counts 2
                ' and advances 28 px, or 12 px for °, as in Gyou2.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xn, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xn = xn + 14
                    ttank = ttank + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xn = xn + 12

                    Else
                        xn = xn + 28
                    End If


                    ttank = ttank + 2
                End If

            End If

            ' The wrap test is the same as in Gyou2. With img3 only 140 px high, a third line at
            ' yy + 80 + 12 is close to the bottom edge for small yy.
            If ttank >= su * 2 Or xn > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xn, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                mko = xn
                ttank = 0
                yy = yy + hasuu
                xn = 0
            End If
            st = st.Remove(0, 1)
        Next i

        bgc.Dispose()
        bmp.Dispose()
    End Sub


    ''' <summary>
    ''' Returns the least common multiple, found through the largest common divisor.
    ''' Example 4 and 6: the divisor is 2, so the result is 2 × 3 × 2 = 12. If one argument is 0,
    ''' the result is 0.
    ''' </summary>
    Public Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer

        Dim kouvai As Integer
        Dim rei As Integer
        ' tank runs up to the larger absolute value, so kouvai ends as the greatest common
        ' divisor. The Max with 1 keeps the loop running once when both arguments are 0, which
        ' leaves kouvai at 1.
        For tank As Integer = 1 To Math.Max(Math.Max(Math.Abs(aa), Math.Abs(bb)), 1)
            If aa Mod tank = 0 And bb Mod tank = 0 Then
                kouvai = tank
            End If
        Next
        ' The Integer assignment is exact because kouvai divides both values.
        aa = aa / kouvai
        bb = bb / kouvai
        ' Example -4 and 6: kouvai = 2, aa = -2 and bb = 3, so the result is -12. The sign follows
        ' the product of the two inputs.
        rei = aa * bb * kouvai
        Return rei
    End Function

    ''' <summary>
    ''' Clears steps 1–100 so working from an earlier set never prints with a new one. Button12 is
    ''' shown only when 問題のみ is checked.
    ''' </summary>
    Public Sub syoki()

        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If

        ' Index 0 is left as it is. The generators then refill the step entries they use for their
        ' ten questions.
        For tank As Integer = 1 To 100
            stkota(tank) = ""
        Next
    End Sub

    ''' <summary>
    ''' Factorises num into text for Gyou2, with ^, ~ and ¡ marking exponents 2, 3 and 4 and ×
    ''' joining the factors. Example 72 = 2³ × 3² gives "2~×3^". Fourth to sixth powers of 2 and 3
    ''' are rewritten as squares: 2⁴ gives "4^", 3⁵ gives "9^×3" and 2⁶ gives "8^". The callers in
    ''' this form pass at most 50, well inside the prime table, which runs to 109.
    ''' </summary>
    Public Function Soinsubunkai(ByVal num As Integer) As String
        ' sosu is filled from index 2, so sosu(k) is the (k - 1)th prime, and siji(k) ends as its
        ' exponent in num. The loops below all run from 2 to 30.
        Dim sosu(30) As Long
        Dim tank, tank2, jisu, kaisu, amari As Integer
        Dim siji(30) As Integer
        sosu(2) = 2
        sosu(3) = 3
        sosu(4) = 5
        sosu(5) = 7
        sosu(6) = 11
        sosu(7) = 13
        sosu(8) = 17
        sosu(9) = 19
        sosu(10) = 23
        sosu(11) = 29
        sosu(12) = 31
        sosu(13) = 37
        sosu(14) = 41
        sosu(15) = 43
        sosu(16) = 47
        sosu(17) = 53
        sosu(18) = 59
        sosu(19) = 61
        sosu(20) = 67
        sosu(21) = 71
        sosu(22) = 73
        sosu(23) = 79
        sosu(24) = 83
        sosu(25) = 89
        sosu(26) = 97
        sosu(27) = 101
        sosu(28) = 103
        sosu(29) = 107
        sosu(30) = 109
        For tank = 2 To 30
            siji(tank) = 0
        Next
        kaisu = 0
        Dim kotae As String
        ' jisu is the highest power tried for each prime, for example 2 up to 2^20. kaisu ends as
        ' the largest tried exponent that divides what is left of num.
        For tank = 2 To 30
            Select Case tank
                Case 2
                    jisu = 20
                Case 3
                    jisu = 13
                Case 4
                    jisu = 9
                Case 5
                    jisu = 8
                Case 6 To 11
                    jisu = 6
                Case 12 To 26
                    jisu = 4
                Case 26 To 30
                    jisu = 3
            End Select
            kaisu = 0
            ' Every power up to jisu is tried rather than stopping at the first failure. Because a
            ' higher power dividing num means every lower one does too, kaisu ends as the
            ' exponent. For 72 and the prime 2: 2, 4 and 8 divide, but 16 does not, so kaisu = 3.
            For tank2 = 1 To jisu
                ' ^ yields a Double, so the Mod is done in floating point. Powers as large as 2^20
                ' and 109^3 are still exact in a Double.
                If num Mod (sosu(tank) ^ tank2) = 0 Then
                    kaisu = tank2
                End If
            Next
            If kaisu = 0 Then
                amari = num
                siji(tank) = 0
            Else
                ' The quotient is assigned back to an Integer. It is exact because that power
                ' divides num.
                amari = num / (sosu(tank) ^ kaisu)
                siji(tank) = kaisu
            End If
            ' num becomes the cofactor left for the next prime. For 72, dividing by 2³ leaves 9,
            ' and dividing 9 by 3² leaves 1, so every later prime gets exponent 0.
            num = amari
        Next
        kotae = ""
        For tank = 2 To 30
            If siji(tank) <> 0 Then
                ' The first factor is written without a leading ×. Every later factor is joined
                ' with ×.
                If kotae = "" Then
                    If siji(tank) = 1 Then kotae = sosu(tank).ToString
                    If siji(tank) > 1 Then
                        Select Case siji(tank)
                            Case 2
                                kotae = sosu(tank).ToString & "^"
                            Case 3
                                kotae = sosu(tank).ToString & "~"
                            Case 4
                                If sosu(tank) = 2 Then
                                    kotae = "4^"
                                ElseIf sosu(tank) = 3 Then
                                    kotae = "9^"
                                Else
                                    kotae = sosu(tank).ToString & "¡"
                                End If
                            Case 5
                                If sosu(tank) = 2 Then
                                    kotae = "4^×2"
                                ElseIf sosu(tank) = 3 Then
                                    kotae = "9^×3"
                                Else
                                    ' A prime other than 2 or 3 with exponent 5 is written as its
                                    ' square, squared, times the prime: 5⁵ gives "25^×5".
                                    kotae = (sosu(tank) * sosu(tank)).ToString & "^×" & sosu(tank)
                                End If
                            Case 6
                                If sosu(tank) = 2 Then
                                    kotae = "8^"
                                ElseIf sosu(tank) = 3 Then
                                    kotae = "27^"
                                Else
                                    kotae = (sosu(tank) * sosu(tank) * sosu(tank)).ToString & "^"
                                End If
                            Case Else
                                ' An exponent of 7 or more is written as p^(e\2) squared, plus ×p
                                ' when e is odd. For example, 2⁷ gives 2³ = 8 and so "8^×2", and
                                ' 2⁸ gives "16^".
                                kotae = CLng(sosu(tank) ^ (siji(tank) \ 2)).ToString & "^"
                                If siji(tank) Mod 2 = 1 Then kotae = kotae & "×" & sosu(tank)
                        End Select
                    End If
                Else
                    If siji(tank) = 1 Then
                        kotae = kotae & "×" & sosu(tank).ToString
                    Else
                        Select Case siji(tank)
                            Case 2
                                kotae = kotae & "×" & sosu(tank).ToString & "^"
                            Case 3
                                kotae = kotae & "×" & sosu(tank).ToString & "~"
                            Case 4
                                If sosu(tank) = 2 Then
                                    kotae = kotae & "×4^"
                                ElseIf sosu(tank) = 3 Then
                                    kotae = kotae & "×9^"
                                Else
                                    kotae = kotae & "×" & sosu(tank).ToString & "¡"
                                End If
                            Case 5
                                If sosu(tank) = 2 Then
                                    kotae = kotae & "×4^×2"
                                ElseIf sosu(tank) = 3 Then
                                    kotae = kotae & "×9^×3"
                                Else
                                    kotae = kotae & "×" & (sosu(tank) * sosu(tank)).ToString & "^×" & sosu(tank)
                                End If
                            Case 6
                                If sosu(tank) = 2 Then
                                    kotae = kotae & "×8^"
                                ElseIf sosu(tank) = 3 Then
                                    kotae = kotae & "×27^"
                                Else
                                    kotae = kotae & "×" & (sosu(tank) * sosu(tank) * sosu(tank)).ToString & "^"
                                End If
                            Case Else
                                kotae = kotae & "×" & CLng(sosu(tank) ^ (siji(tank) \ 2)).ToString & "^"
                                If siji(tank) Mod 2 = 1 Then kotae = kotae & "×" & sosu(tank)
                        End Select
                    End If
                End If
            End If
        Next
        ' A num of 1 leaves every exponent at 0 and returns an empty string.
        Return kotae
    End Function

    ''' <summary>
    ''' Builds (±√n)² and -(±√n)² for n from 1–30. The answer is n or -n whichever sign is inside
    ''' the root. Example "(-&amp;5&amp;)^" gives 5.
    ''' </summary>
    Public Sub Mon1()

        ' The order matters. syoki clears old working lines, miti(1) = 2 chooses Button12's plain
        ' question=answer layout, and the white rectangle wipes the previous set from img before
        ' anything new is drawn.
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim rei As Integer
        Dim tank As Integer
        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            ' Case 0 gives (±√n)² with answer n. Case 1 puts a minus in front and gives -n. In
            ' both, the answer's sign does not depend on the sign chosen inside the brackets.
            Select Case rnd.Next(0, 2)
                Case 0
                    ' rnd.Next(1, 31) returns 1 to 30, because the upper bound is excluded. The
                    ' next rnd.Next(0, 2) < 1 makes the value negative about half the time.
                    rei = rnd.Next(1, 31)
                    If rnd.Next(0, 2) < 1 Then
                        rei = -1 * rei
                    End If
                    If rei < 0 Then
                        mondaib = "(-&" & Math.Abs(rei).ToString & "&)" & "^"
                    Else
                        mondaib = "(&" & Math.Abs(rei).ToString & "&)" & "^"
                    End If
                    kotab = Math.Abs(rei).ToString
                Case 1
                    rei = rnd.Next(1, 31)
                    If rnd.Next(0, 2) < 1 Then
                        rei = -1 * rei
                    End If
                    If rei < 0 Then
                        mondaib = "-(-&" & Math.Abs(rei).ToString & "&)" & "^"
                    Else
                        mondaib = "-(&" & Math.Abs(rei).ToString & "&)" & "^"
                    End If
                    kotab = "-" & Math.Abs(rei).ToString
            End Select
            monst(tank) = mondaib
            mkota(tank) = kotab
            ' These sets have no working, so stkota(n) holds the answer itself, and the two later
            ' step slots are blanked.
            stkota(tank) = kotab
            stkota(tank + 10) = ""
            stkota(tank + 20) = ""
        Next

        ' The heading wraps at su = 15, which allows 30 units. "次の計算をしなさい。" is 10 full-width
        ' characters, 20 units and 280 px, so it stays on one line.
        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                ' Question rows are 55 px apart from y = 55. With 問題+答え checked, the answer
                ' follows the "=".
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Builds √(s²) = s for s from 1–30, sometimes with a leading minus. Example "&amp;144&amp;"
    ''' gives 12.
    ''' </summary>
    Public Sub Mon2()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som As Integer
        Dim tank As Integer
        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            som = rnd.Next(1, 31)
            If rnd.Next(0, 2) < 1 Then
                ' The radicand is always a perfect square from 1 to 900. With the leading minus,
                ' "-&49&" gives -7.
                mondaib = "&" & (som * som).ToString & "&"
                kotab = som.ToString
            Else
                mondaib = "-" & "&" & (som * som).ToString & "&"
                kotab = "-" & som.ToString
            End If

            monst(tank) = mondaib
            mkota(tank) = kotab
            stkota(tank) = kotab
            stkota(tank + 10) = ""
            stkota(tank + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds √(a²/b²) = a/b. Both values are divided by their largest common divisor. A
    ''' pair is drawn again while the reduced denominator is 1, so the answer always shows as a
    ''' fraction. Example 6 and 8 give "¶#9/16#", answer 3/4.
    ''' </summary>
    Public Sub Mon3()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som, som2, ha As Integer
        Dim ha2 As Integer
        Dim kouyaku As Integer
        Dim tank As Integer

        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            Do
                som = rnd.Next(1, 31)
                som2 = rnd.Next(1, 31)
                ha = som
                ha2 = som2
                kouyaku = 1
                '小さくないととまらない
                For tank2 As Integer = 1 To 30
                    ' kouyaku ends as the greatest common divisor, since both values are at most
                    ' 30. For 10 and 5, kouyaku = 5, which gives 2/1, so the Loop Until draws
                    ' again. Equal values always reduce to 1/1 and are redrawn too.
                    If ha Mod tank2 = 0 And ha2 Mod tank2 = 0 Then
                        kouyaku = tank2
                    End If
                Next tank2
                ha = ha / kouyaku
                ha2 = ha2 / kouyaku

            Loop Until ha2 <> 1
            ' The ¶ token draws a tall √ whose overline extends across the fraction that follows.
            ' Because the reduced parts share no factor, their squares share none either, so the
            ' fraction under the root is in lowest terms.
            mondaib = "¶#" & (ha * ha).ToString & "/" & (ha2 * ha2).ToString & "#"
            kotab = "#" & ha.ToString & "/" & ha2.ToString & "#"

            monst(tank) = mondaib
            mkota(tank) = kotab
            stkota(tank) = kotab
            stkota(tank + 10) = ""
            stkota(tank + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' 10, 20 and 30 are never chosen, so som / 10 always has a nonzero tenths digit.
    ''' </summary>
    Public Sub mon4()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som As Integer
        Dim tank As Integer
        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            Do
                som = rnd.Next(1, 31)
            Loop Until som <> 10 And som <> 20 And som <> 30
            ' Case 0 puts two decimal places under the root and Case 1 puts four, each about half
            ' the time.
            Select Case rnd.Next(0, 2)
                Case 0
                    ' som * som / 100 is a Double, and ToString uses the current culture's decimal
                    ' separator. Example som = 13 gives "&1.69&", answer 1.3, or "&0.0169&",
                    ' answer 0.13.
                    mondaib = "&" & (som * som / 100).ToString & "&"
                    kotab = (som / 10).ToString
                Case 1
                    mondaib = "&" & (som * som / 10000).ToString & "&"
                    kotab = (som / 100).ToString
            End Select

            monst(tank) = mondaib
            mkota(tank) = kotab
            stkota(tank) = kotab
            stkota(tank + 10) = ""
            stkota(tank + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds (√(a/b))² = a/b, with the fraction reduced as in Mon3. The double-height brackets and
    ''' the raised Ò size the square to the fraction, as in "Í¶#3/4#ÌÒ".
    ''' </summary>
    Public Sub Mon5()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som, som2, ha As Integer
        Dim ha2 As Integer
        Dim kouyaku As Integer
        Dim tank As Integer

        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            Do
                som = rnd.Next(1, 31)
                som2 = rnd.Next(1, 31)
                ha = som
                ha2 = som2
                kouyaku = 1
                '小さくないととまらない
                For tank2 As Integer = 1 To 30
                    If ha Mod tank2 = 0 And ha2 Mod tank2 = 0 Then
                        kouyaku = tank2
                    End If
                Next tank2
                ha = ha / kouyaku
                ha2 = ha2 / kouyaku

            Loop Until ha2 <> 1
            ' The markup reads as: tall bracket, tall √, the fraction a/b, closing bracket, then a
            ' raised 2, so "Í¶#3/4#ÌÒ" draws (√(3/4))².
            mondaib = "Í¶#" & ha.ToString & "/" & ha2.ToString & "#ÌÒ"
            kotab = "#" & ha.ToString & "/" & ha2.ToString & "#"

            monst(tank) = mondaib
            mkota(tank) = kotab
            stkota(tank) = kotab
            stkota(tank + 10) = ""
            stkota(tank + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds √a × √b with a and b from 2–30. Only pairs whose product has no square factor above 1
    ''' are kept, so the answer is √(ab). Example 2 and 15 give √30.
    ''' </summary>
    Public Sub Mon6()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som, som2, ha As Integer
        Dim ha2 As Integer
        Dim hau As Integer
        Dim tank As Integer

        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            Do
                ' Both factors come from 2 to 30, so the product is from 4 to 900.
                som = rnd.Next(2, 31)
                som2 = rnd.Next(2, 31)

                ha = som * som2

                ha2 = 1
                ' This finds the largest k up to 30 with k² dividing ha. The product is at most
                ' 900, so 30 covers every square factor.
                For tank2 As Integer = 1 To 30
                    If ha Mod (tank2 * tank2) = 0 Then
                        ha2 = tank2
                    End If
                Next tank2
                ha = ha / ha2 / ha2
                hau = ha2

            Loop Until hau = 1
            If ha = 1 Then
                kotab = ha2.ToString
            Else
                If ha2 = 1 Then
                    kotab = "&" & ha.ToString & "&"
                Else
                    If ha2 = 1 Then '正負の平方根
                        kotab = "&" & ha.ToString & "&"
                    Else
                        kotab = ha2.ToString & "&" & ha.ToString & "&"
                    End If
                End If
            End If

            mondaib = "&" & som.ToString & "&×&" & som2.ToString & "&"

            monst(tank) = mondaib
            mkota(tank) = kotab
            stkota(tank) = kotab
            stkota(tank + 10) = ""
            stkota(tank + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Each factor is drawn from 2–50 and is not a perfect square. The pair is kept only when the
    ''' product is a perfect square and the factors differ. Example 2 and 8: the steps are
    ''' "&amp;2×2~&amp;" and "&amp;4^&amp;", and the answer is 4.
    ''' </summary>
    Public Sub Mon7()

        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim som1, som2, ha, hau, ha3, ha4, ha2 As Integer
        Dim tank As Integer

        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            ' After the square factors are stripped, a remainder of 1 means the value was a
            ' perfect square, so it is drawn again.
            Do
                ' Each factor is redrawn until its square-free part is not 1, which rules out 4,
                ' 9, 16, 25, 36 and 49.
                Do
                    som1 = rnd.Next(2, 51)
                    ha3 = som1
                    ha2 = 1
                    For tank2 As Integer = 1 To 30
                        If ha3 Mod (tank2 * tank2) = 0 Then
                            ha2 = tank2
                        End If
                    Next tank2
                    ha3 = ha3 / ha2 / ha2
                Loop Until ha3 <> 1

                Do
                    som2 = rnd.Next(2, 51)
                    ha4 = som2
                    ha2 = 1
                    For tank2 As Integer = 1 To 30
                        If ha4 Mod (tank2 * tank2) = 0 Then
                            ha2 = tank2
                        End If
                    Next tank2
                    ha4 = ha4 / ha2 / ha2

                Loop Until ha4 <> 1

                ha = som1 * som2

                ha2 = 1
                For tank2 As Integer = 1 To 30
                    If ha Mod (tank2 * tank2) = 0 Then
                        ha2 = tank2
                    End If
                Next tank2
                ha = ha / ha2 / ha2
                hau = ha2

            Loop Until ha = 1 And som1 <> som2
            mondaib = "&" & som1.ToString & "&×&" & som2.ToString & "&"

            If ha = 1 Then
                kotab = hau.ToString
                ' Example 3 and 12: the product 36 = 6² gives hau = 6. This line becomes
                ' "&3×2^×3&", the next step is "&6^&", and the answer is 6.
                stkota(tank) = "&" & Soinsubunkai(som1) & "×" & Soinsubunkai(som2) & "&"

                ' When the factored form matches the question text, the working collapses to the
                ' answer alone.
                If stkota(tank) = mondaib Then
                    stkota(tank) = kotab
                    stkota(tank + 10) = ""
                    stkota(tank + 20) = ""
                Else
                    stkota(tank + 10) = "&" & hau.ToString & "^&"
                    stkota(tank + 20) = kotab
                End If
            Else
                If hau = 1 Then '正負の平方根
                    kotab = "&" & ha.ToString & "&"
                    stkota(tank) = "&" & Soinsubunkai(som1) & "×" & Soinsubunkai(som2) & "&"
                    If stkota(tank) = mondaib Then
                        stkota(tank) = kotab
                        stkota(tank + 10) = ""
                        stkota(tank + 20) = ""
                    Else
                        stkota(tank + 10) = kotab
                        stkota(tank + 20) = ""
                    End If
                Else
                    If hau = 1 Then
                        kotab = "&" & ha.ToString & "&"
                        stkota(tank) = "&" & Soinsubunkai(som1) & "×" & Soinsubunkai(som2) & "&"
                        If stkota(tank) = mondaib Then
                            stkota(tank) = kotab
                            stkota(tank + 10) = ""
                            stkota(tank + 20) = ""
                        Else
                            stkota(tank + 10) = kotab
                            stkota(tank + 20) = ""
                        End If
                    Else
                        kotab = hau.ToString & "&" & ha.ToString & "&"
                        stkota(tank) = "&" & Soinsubunkai(som1) & "×" & Soinsubunkai(som2) & "&"
                        stkota(tank + 10) = "&" & hau.ToString & "^×" & ha.ToString & "&"
                        stkota(tank + 20) = kotab
                    End If
                End If
            End If

            monst(tank) = mondaib
            mkota(tank) = kotab
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Both factors are drawn from 2–50 and neither is a perfect square. The product must have a
    ''' square factor without being a square (hau ≠ 1, ha ≠ 1), and its square-free part must be
    ''' under 100. Example 6 × 10 = 60 = 2² × 15: the steps are "&amp;2×3×2×5&amp;" and
    ''' "&amp;2^×15&amp;", and the answer is 2√15.
    ''' </summary>
    Public Sub Mon8()

        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim som1, som2, ha, hau, ha3, ha4, ha2 As Integer
        Dim tank As Integer

        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            Do
                Do
                    Do
                        som1 = rnd.Next(2, 51)
                        ha3 = som1
                        ha2 = 1
                        For tank2 As Integer = 1 To 30
                            If ha3 Mod (tank2 * tank2) = 0 Then
                                ha2 = tank2
                            End If
                        Next tank2
                        ha3 = ha3 / ha2 / ha2
                    Loop Until ha3 <> 1

                    Do
                        som2 = rnd.Next(2, 51)
                        ha4 = som2
                        ha2 = 1
                        For tank2 As Integer = 1 To 30
                            If ha4 Mod (tank2 * tank2) = 0 Then
                                ha2 = tank2
                            End If
                        Next tank2
                        ha4 = ha4 / ha2 / ha2

                    Loop Until ha4 <> 1

                    ha = som1 * som2

                    ha2 = 1
                    ' The product can reach 50 × 50 = 2500, so k is tried up to 50 (50² = 2500).
                    For tank2 As Integer = 1 To 50
                        If ha Mod (tank2 * tank2) = 0 Then
                            ha2 = tank2
                        End If
                    Next tank2
                    ha = ha / ha2 / ha2
                    hau = ha2

                Loop Until hau <> 1 And ha <> 1


                ' stkota(tank + 10) and stkota(tank + 20) are rewritten on every retry, so they
                ' always belong to the pair finally accepted.
                If ha = 1 Then
                    kotab = hau.ToString
                Else
                    If hau = 1 Then '正負の平方根
                        kotab = "&" & ha.ToString & "&"
                        stkota(tank + 10) = "&" & ha.ToString & "^&"
                        stkota(tank + 20) = kotab
                    Else
                        If hau = 1 Then
                            kotab = "&" & ha.ToString & "&"
                            stkota(tank + 10) = "&" & ha.ToString & "^&"
                            stkota(tank + 20) = kotab
                        Else
                            kotab = hau.ToString & "&" & ha.ToString & "&"
                            stkota(tank + 10) = "&" & hau.ToString & "^×" & ha.ToString & "&"
                            stkota(tank + 20) = kotab
                        End If
                    End If
                End If
                mondaib = "&" & som1.ToString & "&×&" & som2.ToString & "&"

            Loop Until ha < 100
            monst(tank) = mondaib
            mkota(tank) = kotab
            ' The factored first step is built after the loop, so it always uses the accepted
            ' pair.
            stkota(tank) = "&" & Soinsubunkai(som1) & "×" & Soinsubunkai(som2) & "&"
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds a√b × c√d with a and c from 1–6 and b and d from 2–18, neither b nor d a perfect
    ''' square. With k² the largest square in bd, the answer is (k·a·c)√(bd / k²). Pairs are redrawn
    ''' until the radicand is under 100. Example 2√3 × 3√6: bd = 18 = 3² × 2, so the steps are
    ''' "6&amp;3×2×3&amp;" and "6&amp;3^×2&amp;", and the answer is "18&amp;2&amp;".
    ''' </summary>
    Public Sub Mon9()

        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim som1, som2, som3, som4, ha, hau, ha7, ha9, ha10 As Integer
        Dim tank As Integer
        Dim mondaib, mondaib2, kotab2, kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            kotab2 = ""
            mondaib2 = ""
            Do
                som1 = rnd.Next(1, 7)
                Do
                    som2 = rnd.Next(2, 19)
                    ha9 = som2
                    ha7 = 1
                    ' som2 is at most 18, so k up to 10 finds its square part. Only values whose
                    ' square-free part is not 1 are kept, which excludes 4, 9 and 16.
                    For tank2 As Integer = 1 To 10
                        If ha9 Mod (tank2 * tank2) = 0 Then
                            ha7 = tank2
                        End If
                    Next tank2
                    ha9 = ha9 / ha7 / ha7
                Loop Until ha9 <> 1
                som3 = rnd.Next(1, 7)
                Do
                    som4 = rnd.Next(2, 19)
                    ha10 = som4
                    ha7 = 1
                    For tank2 As Integer = 1 To 10
                        If ha10 Mod (tank2 * tank2) = 0 Then
                            ha7 = tank2
                        End If
                    Next tank2
                    ha10 = ha10 / ha7 / ha7
                Loop Until ha10 <> 1

                ' A coefficient of 1 is left off, so a = 1 and b = 6 gives "&6&" rather than
                ' "1&6&".
                If som1 = 1 Then
                    mondaib = "&" & som2.ToString & "&"
                Else
                    mondaib = som1.ToString & "&" & som2.ToString & "&"
                End If

                If som3 = 1 Then
                    mondaib2 = "&" & som4.ToString & "&"
                Else
                    mondaib2 = som3.ToString & "&" & som4.ToString & "&"
                End If

                kotab2 = mondaib & "×" & mondaib2
                ' When a·c = 1, the first step has no leading number. Otherwise a·c is written in
                ' front of the root of both factored radicands.
                If som1 * som3 = 1 Then
                    stkota(tank) = "&" & Soinsubunkai(som2) & "×" & Soinsubunkai(som4) & "&"
                Else
                    stkota(tank) = (som1 * som3).ToString & "&" & Soinsubunkai(som2) & "×" & Soinsubunkai(som4) & "&"
                End If

                ha = som2 * som4
                ha7 = 1
                ' bd is at most 18 × 18 = 324, so k up to 100 finds every square factor.
                For tank2 As Integer = 1 To 100
                    If ha Mod (tank2 * tank2) = 0 Then
                        ha7 = tank2
                    End If
                Next tank2
                ha = ha / ha7 / ha7

                ' hau is k·a·c, the whole-number part of the simplified answer, and ha is what
                ' stays under the root.
                hau = ha7 * som1 * som3
                If ha = 1 Then
                    kotab = hau.ToString
                    If som1 * som3 = 1 Then
                        ' Example √2 × √8: bd = 16 = 4², so ha = 1 and hau = 4. The steps are
                        ' "&2×2~&" and "&4^&", and the answer is 4.
                        stkota(tank + 10) = "&" & hau.ToString & "^&"
                        stkota(tank + 20) = kotab
                    Else
                        ' hau / som1 / som3 gives back k. The divisions are Double but exact, so
                        ' ToString prints a whole number.
                        stkota(tank + 10) = (som1 * som3).ToString & "&" & (hau / som1 / som3).ToString & "^&"
                        stkota(tank + 20) = kotab
                    End If
                Else
                    ' hau = 1 only when k, a and c are all 1. The second line is then already the
                    ' answer √(bd), and the third is blank.
                    If hau = 1 Then
                        kotab = "&" & ha.ToString & "&"
                        stkota(tank + 10) = (kotab)
                        stkota(tank + 20) = ""
                    Else
                        kotab = hau.ToString & "&" & ha.ToString & "&"
                        ' The radicand term som2·som4·a²·c² / hau² equals the square-free part ha.
                        ' In the example, 18 × 4 × 9 / 324 = 2.
                        stkota(tank + 10) = (som1 * som3).ToString & "&" & (hau / som1 / som3).ToString & "^×" & (som2 * som4 * som1 * som1 * som3 * som3 / hau / hau) & "&"
                        ' Example √6 × √10: bd = 60 = 2² × 15. The line first reads "1&2^×15&",
                        ' and dropping the leading character gives "&2^×15&". The answer is
                        ' "2&15&".
                        If som1 * som3 = 1 Then stkota(tank + 10) = stkota(tank + 10).Remove(0, 1)
                        stkota(tank + 20) = kotab

                        ' With k = 1 the second line is already (ac)√ha. The third line is cleared
                        ' when it would repeat it, and when ac is also 1 the answer alone becomes
                        ' the second line.
                        If hau / som1 / som3 = 1 Then
                            ' Example 2√3 × 3√5: bd = 15 gives k = 1 and hau = 6. The line is
                            ' rewritten from "6&1^×15&" to "6&15&", which equals the answer, so
                            ' the third line is cleared.
                            stkota(tank + 10) = (som1 * som3).ToString & "&" & (som2 * som4 * som1 * som1 * som3 * som3 / hau / hau) & "&"
                            If stkota(tank + 10) = kotab Then
                                stkota(tank + 20) = ""
                            Else
                                stkota(tank + 20) = kotab
                            End If
                            If som1 * som3 = 1 Then
                                stkota(tank + 10) = kotab
                                stkota(tank + 20) = ""
                            End If
                        End If
                    End If
                End If
            Loop Until ha < 100
            ' The question stored is kotab2, the two terms joined by ×, not mondaib, which holds
            ' only the first term.
            monst(tank) = kotab2
            mkota(tank) = kotab
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds √a × √b × √c, each factor from 2, 3, 5, 6, 7, 8 or 10 (2–10 without the perfect
    ''' squares). The product is at most 1000, so k up to 35 (35² = 1225) finds every square factor.
    ''' Example 2 × 6 × 3 = 36: the steps are "&amp;2×2×3×3&amp;" and "&amp;6^&amp;", and the answer
    ''' is 6.
    ''' </summary>
    Public Sub Mon10()

        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som1, som2, som3, ha, hau, ha7, ha8, ha9, ha10 As Integer
        Dim tank As Integer
        Dim mondaib, mondaib2, mondaib22, kotab2, kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            kotab2 = ""
            mondaib2 = ""
            mondaib22 = ""
            Do
                ' Each of the three factors is redrawn until it is not a perfect square, leaving
                ' 2, 3, 5, 6, 7, 8 or 10.
                som1 = rnd.Next(2, 11)

                ha8 = som1
                ha7 = 1
                For tank2 As Integer = 1 To 11
                    If ha8 Mod (tank2 * tank2) = 0 Then
                        ha7 = tank2
                    End If
                Next tank2
                ha8 = ha8 / ha7 / ha7
            Loop Until ha8 <> 1

            Do
                som2 = rnd.Next(2, 11)

                ha9 = som2
                ha7 = 1
                For tank2 As Integer = 1 To 10
                    If ha9 Mod (tank2 * tank2) = 0 Then
                        ha7 = tank2
                    End If
                Next tank2
                ha9 = ha9 / ha7 / ha7
            Loop Until ha9 <> 1

            Do
                som3 = rnd.Next(2, 11)

                ha10 = som3
                ha7 = 1
                For tank2 As Integer = 1 To 10
                    If ha10 Mod (tank2 * tank2) = 0 Then
                        ha7 = tank2
                    End If
                Next tank2
                ha10 = ha10 / ha7 / ha7
            Loop Until ha10 <> 1

            mondaib22 = "&" & som1.ToString & "&×&" & som2.ToString & "&×&" & som3.ToString & "&"

            stkota(tank) = "&" & Soinsubunkai(som1) & "×" & Soinsubunkai(som2) & "×" & Soinsubunkai(som3) & "&"

            ha = som1 * som2 * som3
            ha7 = 1
            For tank2 As Integer = 1 To 35
                If ha Mod (tank2 * tank2) = 0 Then
                    ha7 = tank2
                End If
            Next tank2
            ha = ha / ha7 / ha7

            hau = ha7
            If ha = 1 Then
                kotab2 = hau.ToString
                stkota(tank + 10) = "&" & hau.ToString & "^&"
                stkota(tank + 20) = kotab2
            Else

                ' Example 2 × 3 × 5 = 30 has no square factor, so the second line is already the
                ' answer √30 and the third line is blank.
                If hau = 1 Then
                    kotab2 = "&" & ha.ToString & "&"
                    stkota(tank + 10) = (kotab2)
                    stkota(tank + 20) = ""
                Else
                    ' Example 2 × 3 × 10 = 60 = 2² × 15: the steps are "&2×3×2×5&" and "&2^×15&",
                    ' and the answer is "2&15&".
                    kotab2 = hau.ToString & "&" & ha.ToString & "&"
                    stkota(tank + 10) = "&" & hau.ToString & "^×" & ha.ToString & "&"
                    stkota(tank + 20) = kotab2
                End If

            End If


            monst(tank) = mondaib22
            mkota(tank) = kotab2
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds √(pq) ÷ √q with q a prime up to 19, p a prime up to 31, and pq ≤ 100. The answer is
    ''' √p, and the working line is √ over the fraction pq/q. Example q = 3, p = 7:
    ''' "&amp;21&amp;÷&amp;3&amp;" gives √7. p may equal q.
    ''' </summary>
    Public Sub Mon11()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som1, tank As Integer
        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            Dim num As Integer
            Do
                ' q is one of the eight primes from 2 to 19, and the next Select picks p from the
                ' eleven primes from 2 to 31.
                Select Case rnd.Next(0, 8)
                    Case 0
                        som1 = 2
                    Case 1
                        som1 = 3
                    Case 2
                        som1 = 5
                    Case 3
                        som1 = 7
                    Case 4
                        som1 = 11
                    Case 5
                        som1 = 13
                    Case 6
                        som1 = 17
                    Case 7
                        som1 = 19
                End Select
                Select Case rnd.Next(0, 11)
                    Case 0
                        num = 2
                    Case 1
                        num = 3
                    Case 2
                        num = 5
                    Case 3
                        num = 7
                    Case 4
                        num = 11
                    Case 5
                        num = 13
                    Case 6
                        num = 17
                    Case 7
                        num = 19
                    Case 8
                        num = 23
                    Case 9
                        num = 29
                    Case 10
                        num = 31
                End Select
            Loop Until num * som1 < 101

            mondaib = "&" & (num * som1).ToString & "&" & "÷" & "&" & som1.ToString & "&"
            kotab = "&" & num.ToString & "&"

            monst(tank) = mondaib
            mkota(tank) = kotab
            ' The working line shows the fraction unreduced, "¶#21/3#" for q = 3 and p = 7, and
            ' the second step is the answer itself.
            stkota(tank) = "¶#" & (num * som1).ToString & "/" & som1.ToString & "#"
            stkota(tank + 10) = kotab
            stkota(tank + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds √(a²b) ÷ √b = a for a and b from 2–9, with √(a²) as the working line. Example a = 3,
    ''' b = 5: √45 ÷ √5, then √9, then 3.
    ''' </summary>
    Public Sub Mon12()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim som1 As Integer, som2, num As Integer
        Dim tank As Integer
        Dim mondaib As String
        Dim kotab As String
        For tank = 1 To 10
            mondaib = ""
            kotab = ""
            som1 = rnd.Next(2, 10)
            som2 = rnd.Next(2, 10)
            ' a and b both come from 2 to 9, so the radicand a²b ranges from 8 to 729.
            num = som1 * som1 * som2
            mondaib = "&" & num.ToString & "&" & "÷" & "&" & som2.ToString & "&"
            kotab = som1.ToString

            monst(tank) = mondaib
            mkota(tank) = kotab
            ' The only working line is √(a²), for example "&9&" when a = 3, followed by the answer
            ' on the second line.
            stkota(tank) = "&" & (som1 * som1).ToString & "&"
            stkota(tank + 10) = kotab
            stkota(tank + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For tank = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 30)
            Else
                Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' The snapshot is taken at click time, so a set made later does not change what was handed
    ''' over. Close disposes the default instance, so the next reference to Form72 creates a fresh
    ''' one and any open print window is replaced. Button20 and Button21 do the same for Form73 and
    ''' Form74.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim index As Integer
        ' Indexes 0 to 10 are copied for the question, answer and layout arrays, and 0 to 100 for
        ' the steps, covering the heading, ten questions and their three step slots.
        For index = 0 To 10
            mondai(index) = monst(index)
            monkotas(index) = mkota(index)
            moniti(index) = miti(index)
        Next
        For index = 0 To 100
            monstkota(index) = stkota(index)
        Next
        Form72.Close()
        Form72.Show()
    End Sub
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        Dim index As Integer
        For index = 0 To 10
            mondai(index) = monst(index)
            monkotas(index) = mkota(index)
            moniti(index) = miti(index)
        Next
        For index = 0 To 100
            monstkota(index) = stkota(index)
        Next
        Form73.Close()
        Form73.Show()
    End Sub
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        Dim index As Integer
        For index = 0 To 10
            mondai(index) = monst(index)
            monkotas(index) = mkota(index)
            moniti(index) = miti(index)
        Next
        For index = 0 To 100
            monstkota(index) = stkota(index)
        Next
        Form74.Close()
        Form74.Show()
    End Sub
    ''' <summary>
    ''' Passing True to SetDataObject keeps the image on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                ' If PictureBox1 has no image, answering Yes does nothing and no confirmation is
                ' shown.
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub
    '１問目
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call Mon1()
    End Sub
    '２問目
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call Mon2()
    End Sub
    '３問目
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call Mon3()
    End Sub
    '４問目
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Call mon4()
    End Sub
    '５問目
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Call Mon6()
    End Sub
    '６問目
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call Mon5()
    End Sub
    '７問目
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Call Mon7()
    End Sub
    '８問目
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Call Mon8()
    End Sub
    '９問目
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Call Mon9()
    End Sub
    '10問目
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Call Mon10()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' Unlike the print buttons, this copies no question data before Form75 is reopened.
        Form75.Close()
        Form75.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current set with answers, taking the layout from miti(1). Afterwards it sets the
    ''' radio buttons back to 問題+答え and hides itself. Layouts 0–2 and 22 draw rows as
    ''' question=answer. Layout 3 puts the answers at x = 400. Layouts 4 and 5 split their entries
    ''' at backslashes. Wrapping here uses su = 25, so long rows break sooner than when the set was
    ''' made.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        Dim mondaib, kotab, mondaib2, kotab2, pq, qp As String
        Dim point, point2 As Integer
        ' stkota and miti are copied into monstkota and moniti here, but mondai and monkotas are
        ' not, so they keep whatever the last print click stored.
        For tank As Integer = 0 To 100
            monstkota(tank) = stkota(tank)
        Next

        For tank As Integer = 1 To 20
            moniti(tank) = miti(tank)
        Next
        ' Layout 5 clears the image and draws the heading itself, so the shared clear is skipped
        ' for it. Layout 4 draws its own smaller heading, so the shared one is skipped for it.
        If moniti(1) = 5 Then

        Else
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If


        ' miti and moniti hold the same values at this point, because moniti was just copied from
        ' miti.
        Select Case miti(1)
            Case 0 To 2
                For tank As Integer = 1 To 10
                    ' Layouts 0 to 2 draw each row as "(n) question=answer", exactly as the
                    ' generators do when answers are shown, but wrapped at su = 25.
                    Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 25)
                Next

            Case 3


                For tank As Integer = 1 To 10
                    Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank), 25)
                    ' In layout 3, the answer is drawn on the same row as its question, starting
                    ' 400 px from the left edge.
                    Gyou2(0 + 400, 55 * (tank - 1) + 55, mkota(tank), 25)


                Next

            Case 4

                ' Layout 4 draws its heading at su = 15 and gives each question a 110 px row.
                ' Questions 1 to 5 fill the left column.
                Gyou2(0, 0, monst(0), 15)
                For tank As Integer = 1 To 5
                    mondaib = ""
                    kotab = ""
                    kotab2 = ""
                    mondaib2 = monst(tank)

                    Gyou2(0, 110 * (tank - 1) + 55, "(" & tank.ToString & ") ", 15)

                    ' For layout 4 each monst entry must hold two backslashes. For layout 5, monst
                    ' and mkota must each hold one. Otherwise IndexOf gives -1 and Substring
                    ' throws.
                    point = mondaib2.IndexOf("\")
                    ' Example "a\b\c": mondaib becomes "a" and mondaib2 becomes "b\c". The second
                    ' split gives kotab "b" and kotab2 "c".
                    mondaib = mondaib2.Substring(0, point)
                    mondaib2 = mondaib2.Substring(point + 1)
                    point = mondaib2.IndexOf("\")

                    kotab = mondaib2.Substring(0, point)
                    kotab2 = mondaib2.Substring(point + 1)

                    ' kotab is drawn at x = 50 and kotab2 at x = 90, both 30 px below the row,
                    ' with mondaib at x = 90 on the row itself. For question 1, the rule below
                    ' them runs from x = 50 to 230 at y = 127.
                    Gyou2(50, 110 * (tank - 1) + 55 + 30, kotab, 15)
                    Gyou2(90, 110 * (tank - 1) + 55, mondaib, 15)
                    Gyou2(90, 110 * (tank - 1) + 55 + 30, kotab2, 15)
                    g.DrawLine(pen1b, 50, 110 * (tank - 1) + 55 + 55 + 17, 50 + 180, 110 * (tank - 1) + 55 + 55 + 17)

                    If RadioButton5.Checked = True Then
                        ' The answer appears only when 問題+答え is checked. It is drawn at x = 90, 60
                        ' px below the row, under the rule.
                        Gyou2(50 + 40, 110 * (tank - 1) + 55 + 60, mkota(tank), 15)
                    End If


                Next
                ' Questions 6–10 go in a second column, 300 px to the right.
                point = 50 + 250
                For tank As Integer = 6 To 10
                    mondaib = ""
                    kotab = ""
                    kotab2 = ""
                    mondaib2 = monst(tank)
                    Gyou2(0 + point, 110 * (tank - 6) + 55, "(" & tank.ToString & ") ", 15)

                    point2 = mondaib2.IndexOf("\")
                    mondaib = mondaib2.Substring(0, point2)
                    mondaib2 = mondaib2.Substring(point2 + 1)
                    point2 = mondaib2.IndexOf("\")

                    kotab = mondaib2.Substring(0, point2)
                    kotab2 = mondaib2.Substring(point2 + 1)

                    Gyou2(50 + point, 110 * (tank - 6) + 55 + 30, kotab, 15)
                    Gyou2(50 + point + 40, 110 * (tank - 6) + 55, mondaib, 15)
                    Gyou2(50 + point + 40, 110 * (tank - 6) + 55 + 30, kotab2, 15)
                    g.DrawLine(pen1b, 50 + point, 110 * (tank - 6) + 55 + 55 + 17, 50 + point + 180, 110 * (tank - 6) + 55 + 55 + 17)

                    If RadioButton5.Checked = True Then
                        Gyou2(50 + point + 40, 110 * (tank - 6) + 55 + 60, mkota(tank), 15)
                    End If

                Next

            ' Layout 5 uses 170 px rows. Question 1 starts at y = 70, and question 4 also starts
            ' at 680 - 100 - 510 = 70, in the right column.
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For tank As Integer = 1 To 6
                    Dim point3, point4 As Integer
                    ' Layout 5 puts questions 1–3 in the left column and 4–6 in the right. point4
                    ' = -510 lifts 4–6 back up by three 170 px rows.
                    If tank <= 3 Then
                        point3 = 0
                        point4 = 0
                    Else
                        point3 = 300
                        point4 = -510
                    End If

                    mondaib = monst(tank)
                    ' The question is split at its first backslash into pq and qp, and the answer
                    ' is split the same way into kotab2 and kotab.
                    point = mondaib.IndexOf("\")
                    pq = mondaib.Substring(0, point)
                    qp = mondaib.Substring(point + 1)
                    kotab = mkota(tank)
                    point = kotab.IndexOf("\")

                    kotab2 = kotab.Substring(0, point)
                    kotab = kotab.Substring(point + 1)
                    Gyou2(0 + point3, 170 * tank - 100 + point4, "(" & tank.ToString & ")", 20)
                    ' Gkakko is given 150 px of height so one brace spans pq and the qp row 55 px
                    ' below it.
                    Gkakko(70 + point3, 170 * tank - 90 + point4, 150)
                    Gyou2(86 + point3, 170 * tank - 100 + point4, pq, 20)
                    Gyou2(86 + point3, 170 * tank - 100 + 55 + point4, qp, 20)

                    ' The answer pair is drawn as "kotab2,kotab", 110 px below its question row.
                    ' For question 2, the rows are at y = 240, 295 and 350.
                    Gyou2(100 + point3, 170 * tank - 100 + 110 + point4, kotab2 + "," + kotab, 30)
                Next

            Case 22
                For tank As Integer = 1 To 10
                    ' Layout 22 draws the same question=answer rows as layouts 0 to 2.
                    Gyou2(0, 55 * (tank - 1) + 55, "(" & tank.ToString & ") " & monst(tank) & "=" & mkota(tank), 25)
                Next
        End Select

        PictureBox1.Image = img
        ' After the redraw, 問題+答え is left checked, so the next generated set also shows its
        ' answers unless the radio button is changed.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' A box that is empty or outside 1–10 is cleared and focused, and nothing is handed over.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim n As Integer
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        ' The boxes are checked in order, and only the first failing box is reported. n is reused
        ' for each check, and the parsed values are not kept in this method.
        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox7.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox8.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If
        Dim index As Integer

        For index = 0 To 10
            mondai(index) = monst(index)
            monkotas(index) = mkota(index)
            moniti(index) = miti(index)
        Next
        For index = 0 To 100
            monstkota(index) = stkota(index)
        Next
        Form76.Close()
        Form76.Show()
    End Sub

    ''' <summary>
    ''' Accepts only digits and backspace (&amp;H8), so a minus sign or letters cannot be typed into
    ''' these boxes.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' This only controls which keys can be typed. A box can still hold 0 or a number above 10,
        ' which Button13 and Button14 reject when clicked.
        If (e.KeyChar < "0"c OrElse _
          "9"c < e.KeyChar) AndAlso _
          e.KeyChar <> Chr(&H8) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same range check as Button13, but only TextBox3–TextBox6 are checked.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim n As Integer
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        Dim index As Integer

        For index = 0 To 10
            mondai(index) = monst(index)
            monkotas(index) = mkota(index)
            moniti(index) = miti(index)
        Next
        For index = 0 To 100
            monstkota(index) = stkota(index)
        Next
        ' The same snapshot as in Button13 is taken before Form77 is reopened.
        Form77.Close()
        Form77.Show()
    End Sub

    '11問目
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Call Mon11()
    End Sub
    '12問目
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Call Mon12()
    End Sub

End Class
