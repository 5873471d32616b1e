' Lays out and paints a marked-up run of text onto the form's Graphics g, wrapping it into rows.
' Gyou2 walks st one character at a time. Plain characters are drawn in fnt and lowercase letters
' in fntcc, while marker characters select special renderings: small digits, stretched brackets,
' radicals with overlines, arcs, a stacked plus/minus and stacked fractions. izen is the pixel
' offset of the pen from xx and i counts half-width units in the current row; the wrap test at the
' end of each pass reads both, then moves yy down 40 px and restarts at xx. Multi-character
' constructs are consumed by rewriting st and padding it with spaces, because the loop runs a
' fixed number of passes.
Option Explicit On

Partial Public Class Form81
    Inherits Form

    ''' <summary>
    ''' Draws st starting at (xx, yy) and returns nothing; yy is local, so the caller does not learn
    ''' how many rows were used. su sets the row limit: a row ends once i reaches 2*su half-width
    ''' units or izen passes 27*su pixels. For example, su = 20 wraps at 40 units or beyond 540 px.
    ''' </summary>
    Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' Width of the current row in half-width units: 1 for each narrow character and 2 for each
        ' full-width one.
        Dim i As Integer
        ' Pen offset in pixels from xx for the next glyph; reset to 0 at every wrap.
        Dim izen As Integer
        ' Vertical distance in pixels between rows.
        Dim gyou As Integer
        ' Left x of the content under an open radical, where its overline starts.
        Dim hajime As Integer
        Dim naram As Integer
        ' Index of a construct's closing marker within st.
        Dim space As Integer
        ' Absolute x where the content after a ¶ radical begins; the start of its overline.
        Dim naka As Integer
        ' Width from mojinagasa for the denominator (hiki) and the numerator (kai) of a fraction.
        Dim hiki As Integer
        Dim kai As Integer
        Dim h As Integer
        ' Horizontal shift that centres the narrower part of a fraction under or over the wider
        ' one.
        Dim k As Integer
        ' x after a √ in a denominator, where that √'s overline starts; hiban gives its length.
        Dim hjp As Integer
        Dim hiban As Integer
        ' x after a √ in a numerator, where its overline starts; mini gives its length.
        Dim hsen As Integer
        Dim mini As Integer
        Dim sajimusu As String
        Dim zenmusu As String
        Dim ato As String
        Dim hikidasi As String
        Dim bi1 As String
        Dim bi2 As String
        ' Scratch bitmap for glyphs that are drawn and then stretched. It is created before the
        ' empty-string test, so that exit disposes it and bg too.
        Dim bit As Bitmap = New Bitmap(50, 100)
        Dim bg As Graphics = Graphics.FromImage(bit)
        ' An empty st draws nothing.
        If st = "" Then bg.Dispose() : bit.Dispose() : Exit Sub
        ' When True, plain denominator characters are drawn 4 px lower so they sit under a √ from
        ' ß or á. Þ and Ý also set and clear it at the top level, and nothing resets it between
        ' fractions.
        Dim bar1 As Boolean = False
        ' Toggled by each & inside a fraction: the first & draws √ and measures the content, and
        ' the second & draws the overline. The numerator and denominator loops share it.
        Dim men As Boolean = False
        ' Set by ¶, so the next plain character or fraction closes the radical with an overline.
        Dim men2 As Boolean = False
        ' Set when a denominator holds √, so its overline is drawn after the loop and the fraction
        ' bar is lengthened.
        Dim hikn As Boolean = False
        Dim barn As Boolean
        gyou = 40
        ' Moves the baseline down 12 px, so glyphs placed at yy-12 (fraction numerators, raised
        ' digits) land at the caller's yy.
        yy = 12 + yy
        izen = 0
        i = 0
        ' VB evaluates the upper bound once, from the original length. Each pass removes one
        ' character at its end. Branches that swallow several characters therefore pad st with
        ' spaces so it cannot run empty before the last pass. Those trailing spaces are later
        ' drawn like any other character and still advance izen and i.
        For kaisu As Integer = 1 To st.Length
            ' Only the first character of st is ever examined. Þ and Ý toggle bar1 without drawing
            ' or advancing the pen.
            If Strings.Left(st, 1) = "Þ" Then
                bar1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                bar1 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, kaisu) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + izen, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    izen = izen + 22
                Else
                    izen = izen + 15
                End If
                i = i + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Handles $text$: the whole text is drawn in fnti at 32 px per character. Trace
                ' "$ab$c": st becomes "ab$c   ", space = 2, zenmusu = "ab", and st becomes "$c"
                ' plus 7 spaces. The pass-end removal leaves "c" and 7 spaces for the 4 remaining
                ' passes. A closing $ is required, because IndexOf's -1 would make Strings.Left
                ' throw.
                st = st.Remove(0, 1) + "   "
                space = st.IndexOf("$")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                ' Appends two more spaces than the text removed, so the later passes always find
                ' characters.
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                g.DrawString(zenmusu, fnti, Brushes.Black, xx + izen + 3, yy)
                izen = izen + zenmusu.Length * 32
                i = i + zenmusu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Tall bracket: the top 35 rows of the bitmap are painted white, "(" is drawn
                ' shifted left, and the 50×100 bitmap is stretched into 50×200 so the glyph is
                ' twice as tall, with its top at yy-12. Only those 35 rows are cleared, so rows
                ' below keep whatever an earlier ¶ painted there.
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bg.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + izen + 5, yy - 12, 50, 200)
                izen = izen + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bg.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bit, xx + izen + 3, yy - 12, 50, 200)
                ' Net advance of 12 px for a closing bracket.
                izen = izen + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bg.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + izen + 5, yy - 12, 50, 200)
                izen = izen + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                bg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                bg.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bit, xx + izen + 3, yy - 12, 50, 200)
                izen = izen + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Handles &text&: draws √ and then lays out the text one character at a time under
                ' its own rules. The overline runs from the first content glyph to 5 px past the
                ' last. st is padded the same way as for $text$.
                st = st.Remove(0, 1) + "   "
                space = st.IndexOf("&")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                g.DrawString("√", fnt, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 22
                hajime = izen
                For j As Integer = 1 To zenmusu.Length
                    ' Inside the radical, letters follow the outer rule, while ^, ~ and ¡ draw
                    ' small 2, 3 and 4.
                    If Strings.Left(zenmusu, 1) >= "a" And Strings.Left(zenmusu, kaisu) < "{" Then
                        g.DrawString(Strings.Left(zenmusu, 1), fntcc, Brushes.Black, xx + izen, yy - 6 + 2)
                        If Strings.Left(zenmusu, 1) = "m" Or Strings.Left(zenmusu, 1) = "w" Then
                            izen = izen + 22
                        Else
                            izen = izen + 15
                        End If
                        i = i + 1
                    ElseIf Strings.Left(zenmusu, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + izen + 4, yy)
                        izen = izen + 12
                        i = i + 1
                    ElseIf Strings.Left(zenmusu, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + izen + 4, yy)
                        izen = izen + 12
                        i = i + 1
                    ElseIf Strings.Left(zenmusu, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + izen + 4, yy)
                        izen = izen + 10
                        i = i + 1
                    Else
                        ' Any other character is drawn in fnt. Characters sorting from ( up to 9
                        ' advance 14 px as narrow; everything else advances 28 px as full-width.
                        g.DrawString(Strings.Left(zenmusu, 1), fnt, Brushes.Black, xx + izen, yy)
                        If Strings.Left(zenmusu, 1) >= "(" And Strings.Left(zenmusu, kaisu) < ":" Then
                            izen = izen + 14
                            i = i + 1
                        Else
                            izen = izen + 28
                            i = i + 1
                        End If
                    End If
                    ' Drops the drawn character so Strings.Left(zenmusu, 1) sees the next one.
                    zenmusu = zenmusu.Remove(0, 1)
                Next j
                g.DrawLine(pen1b, xx + hajime, yy + 1, xx + izen + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' Handles @text@: draws the text as one string in fnt at 16 px per character.
                st = st.Remove(0, 1) + "   "
                space = st.IndexOf("@")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                g.DrawString(zenmusu, fnt, Brushes.Black, xx + izen + 3, yy)
                izen = izen + zenmusu.Length * 16
                i = i + zenmusu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' Handles ¢text¢: draws the text with an arc above it. The arc is the upper part
                ' of a 10 px tall ellipse (from 185° through 170°); it is 24 px wide for a
                ' 2-character text and 36 px otherwise.
                st = st.Remove(0, 1) + "   "
                space = st.IndexOf("¢")
                zenmusu = Strings.Left(st, space)
                sajimusu = ""
                For j As Integer = 1 To zenmusu.Length + 2
                    sajimusu = sajimusu + " "
                Next
                st = st.Remove(0, space) + sajimusu
                g.DrawString(zenmusu, fnt, Brushes.Black, xx + izen + 3, yy)
                If zenmusu.Length = 2 Then
                    g.DrawArc(pen1b, xx + izen + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + izen + 8, yy - 2, 36, 10, 185, 170)
                End If
                izen = izen + zenmusu.Length * 16
                i = i + zenmusu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over − and advances 17 px.
                g.DrawString("+", fnt, Brushes.Black, xx + izen + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + izen + 3, yy + 8)
                izen = izen + 17
                i = i + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 at text level.
                g.DrawString("2", fntt, Brushes.Black, xx + izen + 3, yy)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + izen + 3, yy - 12)
                izen = izen + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "¶" Then
                ' ¶ clears all 100 rows of the bitmap, draws √, and stretches it to 50×180. It
                ' then paints a white 15×20 block over part of the stretched glyph. The overline
                ' is deferred: men2 and naka let the next plain character or fraction draw it.
                ' Letters and the other markers do not trigger it.
                bg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                bg.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + izen + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + izen + 17, yy - 12, 15, 20)
                izen = izen + 13
                i = i + 1
                men2 = True
                naka = xx + izen + 3
            Else
                ' Handles #num/den#. bi1 is the text before the first "/", and bi2 the text after
                ' it up to the closing #; kai and hiki are their mojinagasa widths. Both "/" and
                ' the closing "#" must be present. For "#ab/c#x" the rewrites leave st beginning
                ' "#x" plus padding, and the pass-end removal drops that #.
                If Strings.Left(st, 1) = "#" Then
                    hikidasi = st
                    hikidasi = hikidasi.Substring(1)
                    hikidasi = SLeft(hikidasi, hikidasi.IndexOf("#"))
                    bi1 = SLeft(hikidasi, hikidasi.IndexOf("/"))
                    bi2 = SRight(hikidasi, hikidasi.Length - hikidasi.IndexOf("/") - 1)
                    kai = 0
                    hiki = 0
                    kai = mojinagasa(bi1)
                    hiki = mojinagasa(bi2)
                    st = st.Remove(0, 1) + "  "
                    space = st.IndexOf("/")
                    ' The padding includes an ideographic space (U+3000). Once these padding
                    ' characters reach the front of st they are drawn like any other character,
                    ' and the wide space can count as two units.
                    st = st.Remove(0, space + 1) + "                   " + ChrW(&H3000) + "  "
                    space = st.IndexOf("#")
                    st = st.Remove(0, space) + "                    " + ChrW(&H3000) + " "
                    ' A 2 px gap is left before every fraction.
                    izen = izen + 2
                    ' A numerator of exactly "0" draws a single 0 and no fraction.
                    If bi1 = "0" Then
                        g.DrawString("0", fnt, Brushes.Black, xx + izen, yy)
                        izen = izen + 15
                        i = i + 1
                    ElseIf bi2 = "1" Then
                        h = xx + izen
                        ' The numerator loop gives √, &, Æ, ^, ~, letters and other characters the
                        ' same meanings as the stacked cases below, but at text-line height. LenB
                        ' = 2 marks a full-width character (28 px).
                        For j As Integer = 0 To bi1.Length - 1
                            If bi1.Substring(j, 1) = "√" Then
                                barn = True
                                ato = SRight(bi1, bi1.Length - bi1.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, h, yy)
                                h = h + 15 + 2
                                hsen = h
                                mini = mojinagasa(ato)
                            ElseIf bi1.Substring(j, 1) = "&" Then
                                If Not men Then
                                    g.DrawString("√", fnt, Brushes.Black, h, yy)
                                    zenmusu = bi1.Substring(j)
                                    h = h + 15 + 2
                                    hajime = h
                                    zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                    men = True
                                    zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                    hiban = mojinagasa(zenmusu)
                                Else
                                    g.DrawLine(pen1b, hajime, yy + 1, hajime + hiban + 5, yy + 1)
                                    men = False
                                End If
                            ElseIf bi1.Substring(j, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, h, yy - 14 + 12)
                                g.DrawString("-", fnt, Brushes.Black, h, yy - 4 + 11)
                                h = h + 14
                            ElseIf bi1.Substring(j, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, h + 4, yy - 12 + 12)
                                h = h + 10
                            ElseIf bi1.Substring(j, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, h + 4, yy - 12 + 12)
                                h = h + 10
                            ElseIf bi1.Substring(j, 1) >= "a" And bi1.Substring(j, 1) <= "z" Then
                                g.DrawString(bi1.Substring(j, 1), fntcc, Brushes.Black, h, yy - 12 - 5 + 12)
                                If bi1.Substring(j, 1) = "m" Or bi1.Substring(j, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                g.DrawString(bi1.Substring(j, 1), fnt, Brushes.Black, h, yy - 12 + 12)
                                If LenB(bi1.Substring(j, 1)) = 2 Then
                                    h = h + 28
                                Else
                                    h = h + 14
                                End If
                            End If
                        Next j
                        ' The √ overline is drawn after the loop, from hsen across mini + 5 px,
                        ' where mini is the width of the text after the first √.
                        If barn = True Then
                            g.DrawLine(pen1b, hsen, yy + 1, hsen + mini + 5, yy + 1)
                            barn = False
                        End If
                        izen = izen + kai - 5
                        ' Counts both parts plus one unit for the slash.
                        i = i + bi1.Length + bi2.Length + 1
                    Else
                        ' The numerator is narrower, so only numerator glyphs are shifted right by
                        ' k. Numerator glyphs sit at yy-12, the bar at yy+13, and denominator
                        ' glyphs at yy+11 (or yy+15 under a radical). Example: kai = 30 and hiki =
                        ' 50 give k = 10.
                        If kai < hiki Then
                            'kaiに空白をplus（bi1がhikiと同じ長さになるよう）
                            k = (hiki - kai) / 2
                            h = xx + izen + 5
                            For j As Integer = 0 To bi1.Length - 1
                                If bi1.Substring(j, 1) = "√" Then
                                    barn = True
                                    ato = SRight(bi1, bi1.Length - bi1.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, Brushes.Black, h + k, yy - 12)
                                    h = h + 15 + 2
                                    hsen = h
                                    mini = mojinagasa(ato)
                                ElseIf bi1.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fnt, Brushes.Black, h + k, yy - 12)
                                        zenmusu = bi1.Substring(j)
                                        h = h + 15 + 2
                                        hajime = h
                                        zenmusu = SRight(zenmusu, zenmusu.Length - 1)
                                        men = True
                                        zenmusu = SLeft(zenmusu, zenmusu.IndexOf("&"))
                                        hiban = mojinagasa(zenmusu)
                                    Else
                                        g.DrawLine(pen1b, hajime + k, yy - 11, hajime + k + hiban + 5, yy - 11)
                                        men = False
                                    End If
                                ElseIf bi1.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, h + k, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, h + k, yy - 4)
                                    h = h + 14
                                ElseIf bi1.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, h + k + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, h + k + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) >= "a" And bi1.Substring(j, 1) <= "z" Then
                                    g.DrawString(bi1.Substring(j, 1), fntcc, Brushes.Black, h + k, yy - 12 - 5 + 2)
                                    If bi1.Substring(j, 1) = "m" Or bi1.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                Else
                                    g.DrawString(bi1.Substring(j, 1), fnt, Brushes.Black, h + k, yy - 12)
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
                            ' The wider denominator starts at the fraction's left edge with no
                            ' shift.
                            h = izen + xx + 5
                            For j As Integer = 0 To bi2.Length - 1
                                ' A √ in the denominator sets hjp and measures from the √ to the
                                ' end into hiban. After the loop its overline runs hiban - 5 px
                                ' from hjp.
                                If bi2.Substring(j, 1) = "√" Then
                                    g.DrawString(bi2.Substring(j, 1), fnt, Brushes.Black, h, 23 + yy - 8)
                                    h = h + 15 + 2
                                    hjp = h
                                    zenmusu = bi2.Substring(bi2.IndexOf("√"))
                                    hiban = mojinagasa(zenmusu)
                                    hikn = True
                                ElseIf bi2.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fnt, Brushes.Black, h, 23 + yy - 8)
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
                                    g.DrawString(bi2.Substring(j, 1), fntcc, Brushes.Black, h, 23 + yy - 12 - 5 + 2)
                                    If bi2.Substring(j, 1) = "m" Or bi2.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                ElseIf bi2.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, h, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, h, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, h, 23 + yy - 8)
                                    bar1 = True
                                    h = h + 15 + 2
                                    g.DrawLine(pen1b, h, 25 + yy - 9, h + 18, 25 + yy - 9)
                                ElseIf bi2.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, h, 23 + yy - 8)
                                    h = h + 15 + 2
                                    bar1 = True
                                    g.DrawLine(pen1b, h, 25 + yy - 9, h + 33, 25 + yy - 9)
                                Else
                                    If bar1 = False Then
                                        g.DrawString(bi2.Substring(j, 1), fnt, Brushes.Black, h, 23 + yy - 12)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    Else
                                        g.DrawString(bi2.Substring(j, 1), fnt, Brushes.Black, h, 23 + yy - 8)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    End If
                                End If
                            Next j
                            ' A √ in the denominator adds 5 px to both the bar and the advance.
                            ' Without it, the bar runs from izen+5 to izen+hiki+13 and izen grows
                            ' by hiki+12.
                            If hikn = True Then
                                g.DrawLine(pen1b, hjp, 25 + yy - 9, hjp + hiban - 5, 25 + yy - 9)
                                hikn = False
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + hiki + 13 + 5, 25 + yy - 12)
                                izen = izen + hiki + 7 + 5 + 5
                            Else
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + hiki + 13, 25 + yy - 12)
                                izen = izen + hiki + 7 + 5
                            End If
                            ' The unit count uses only the denominator length plus one.
                            i = i + bi2.ToString.Length + 1
                        Else
                            'hikiにの空白をplus
                            k = (kai - hiki) / 2
                            h = xx + izen + 5
                            For j As Integer = 0 To bi1.Length - 1
                                If bi1.Substring(j, 1) = "√" Then
                                    barn = True
                                    ato = SRight(bi1, bi1.Length - bi1.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, Brushes.Black, h, yy - 12)
                                    h = h + 15 + 2
                                    hsen = h
                                    mini = mojinagasa(ato)
                                ElseIf bi1.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fnt, Brushes.Black, h, yy - 12)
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
                                    g.DrawString("+", fnt, Brushes.Black, h, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, h, yy - 4)
                                    h = h + 14
                                ElseIf bi1.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, h + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, h + 4, yy - 12)
                                    h = h + 10
                                ElseIf bi1.Substring(j, 1) >= "a" And bi1.Substring(j, 1) <= "z" Then
                                    g.DrawString(bi1.Substring(j, 1), fntcc, Brushes.Black, h, yy - 12 - 5)
                                    If bi1.Substring(j, 1) = "m" Or bi1.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                Else
                                    g.DrawString(bi1.Substring(j, 1), fnt, Brushes.Black, h, yy - 12)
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
                            ' The denominator loop mirrors the one above, with every x offset by
                            ' k.
                            h = izen + xx + 5
                            For j As Integer = 0 To bi2.Length - 1
                                If bi2.Substring(j, 1) = "√" Then
                                    g.DrawString(bi2.Substring(j, 1), fnt, Brushes.Black, h + k, 23 + yy - 8)
                                    h = h + 15 + 2
                                    hjp = h
                                    zenmusu = bi2.Substring(bi2.IndexOf("√"))
                                    hiban = mojinagasa(zenmusu)
                                    hikn = True
                                ElseIf bi2.Substring(j, 1) = "&" Then
                                    If Not men Then
                                        g.DrawString("√", fnt, Brushes.Black, h + k, 23 + yy - 8)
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
                                    g.DrawString(bi2.Substring(j, 1), fntcc, Brushes.Black, h + k, 23 + yy - 12 - 5 + 2)
                                    If bi2.Substring(j, 1) = "m" Or bi2.Substring(j, 1) = "w" Then
                                        h = h + 22
                                    Else
                                        h = h + 15
                                    End If
                                ElseIf bi2.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, h + k, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, h + k, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf bi2.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, h + k, 23 + yy - 8)
                                    bar1 = True
                                    h = h + 15 + 2
                                    g.DrawLine(pen1b, h + k, 25 + yy - 9, h + 18 + k, 25 + yy - 9)
                                ElseIf bi2.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, h + k, 23 + yy - 8)
                                    h = h + 15 + 2
                                    bar1 = True
                                    g.DrawLine(pen1b, h + k, 25 + yy - 9, h + 33 + k, 25 + yy - 9)
                                Else
                                    If bar1 = False Then
                                        g.DrawString(bi2.Substring(j, 1), fnt, Brushes.Black, h + k, 23 + yy - 12)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    Else
                                        g.DrawString(bi2.Substring(j, 1), fnt, Brushes.Black, h + k, 23 + yy - 8)
                                        If LenB(bi2.Substring(j, 1)) = 2 Then
                                            h = h + 28
                                        Else
                                            h = h + 14
                                        End If
                                    End If
                                End If
                            Next j
                            ' Here the bar and the advance use kai, the wider numerator width.
                            If hikn = True Then
                                g.DrawLine(pen1b, hjp + k, 25 + yy - 9, hjp + hiban - 5 + k, 25 + yy - 9)
                                hikn = False
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + kai + 13 + 5, 25 + yy - 12)
                                izen = izen + kai + 7 + 5 + 5
                            Else
                                g.DrawLine(pen1b, xx + izen + 5, 25 + yy - 12, xx + izen + kai + 13, 25 + yy - 12)
                                izen = izen + kai + 7 + 5
                            End If
                            ' The unit count uses only the numerator length plus one.
                            i = i + bi1.ToString.Length + 1
                        End If
                    End If
                Else
                    ' A plain character whose Length equals its LenB is narrow: 14 px and 1 unit.
                    ' Any other is full-width: 28 px and 2 units, except ° at 12 px.
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + izen, yy)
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
                ' Closes a pending ¶ radical with an overline at yy-12, from naka to the current
                ' pen position.
                If men2 Then
                    g.DrawLine(pen1b, naka, yy - 12, izen + xx, yy - 12)
                    men2 = False
                End If
            End If
            ' Wrap test, run after every pass. Example: with su = 15, a row ends after 30 units or
            ' once izen exceeds 405 px.
            If i >= su * 2 Or izen > 27 * su Then
                ' When the next character is 。, ，, , or ｡, it is drawn at the end of this row
                ' instead of starting the next. Appending a space and removing the first character
                ' drops the current character while keeping st's length; the pass-end removal then
                ' drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + izen, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                naram = izen
                i = 0
                ' Starts the next row 40 px lower at the left edge.
                yy = yy + gyou
                izen = 0
            End If
            ' Consumes the current character, matching the one-pass-per-character loop count.
            st = st.Remove(0, 1)
        Next
        ' Releases the scratch Graphics and bitmap on the normal exit path.
        bg.Dispose()
        bit.Dispose()
    End Sub

End Class
