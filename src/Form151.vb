Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Gives the Shift_JIS byte count: 1 for ASCII and half-width katakana, 2 for full-width
    ''' characters. Gyou2 uses it to tell half-width from full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts the bytes the text takes in Shift_JIS, not its characters, and looks the encoding
        ' up by name on every call. Gyou2 only ever passes a single character, so the result there
        ' chooses between the 14 px and the 28 px advance. A Nothing argument makes GetByteCount
        ' throw ArgumentNullException.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Only the upper bound is tested. An iLength equal to the length falls through to
        ' Substring(0), which also returns the whole string, and an iLength of 0 returns an empty
        ' string. A Nothing stTarget fails on its Length before any test.
        If iLength > stTarget.Length Then
            Return stTarget
        End If

        ' stTarget.Length - iLength is the start index. For "a/bc" with iLength 2, the start is 2
        ' and the result is "bc", which is what the pair code asks for to get the lower row of
        ' "#a/bc#".
        Return stTarget.Substring(stTarget.Length - iLength)

    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Same bound rule as SRight. The pair code hands it IndexOf results, so a body without
        ' "/", or a span without its closing "#" or "&", arrives here as -1. That value passes
        ' this test and reaches Substring with a negative length, which throws
        ' ArgumentOutOfRangeException.
        If iLength > stTarget.Length Then
            Return stTarget
        End If

        ' SLeft("a/bc", 1) returns "a", the upper row of "#a/bc#". SLeft(x, 0) returns an empty
        ' string, which is what a pair body beginning with "/" gets as its upper row.
        Return stTarget.Substring(0, iLength)

    End Function

    ''' <summary>
    ''' LenB, SRight and SLeft are Shared and work without an instance. Gyou2 is an instance member
    ''' and draws through g, pen1b and the fnt fonts, none of which it declares itself.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Draws st at (xx, yy) onto g, one character per pass, and turns markup characters into
    ''' notation. Mozikosuu is the pen's pixel offset from xx. LineMozikosuu is the current line's
    ''' width in half-width units. su sets where a line wraps.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Every Integer local starts at 0 on each call. pagokari, oku and flag are only loop
        ' counters and soeji only holds IndexOf results. mae, onaji and matuei carry a root's
        ' start and measured width from the √ to the bar that closes it, sometimes across several
        ' passes of a row loop.
        Dim pagokari, Mozikosuu, i, LineMozikosuu, soeji, oku, onaji, flag, soe As Integer

        ' tugi is reused for every span cut out of st, for radicand text and for "&" contents.
        ' tugi2 builds the space pad that replaces a consumed span. som is the text after an
        ' upper-row "√", kept so its width can be measured for the bar.
        Dim tugi, tugi2, som As String
        ' Off-screen tile, 50 px wide and 100 high, for single glyphs that get stretched. Each use
        ' paints it white first and then draws one glyph near its left edge.
        Dim bmpBuff As New Bitmap(50, 100)     '行き幅
        ' g2 draws only into bmpBuff. Both are created before the empty-string test, so the early
        ' exit below has to free them as well as the normal end of the method.
        Dim g2 As Graphics = Graphics.FromImage(bmpBuff)
        ' A Nothing st also compares equal to "" in VB, so it returns here as well.
        If st = "" Then
            ' Nothing is drawn on this path. The pen counters and flags were never touched, so the
            ' early return needs no other cleanup than these two objects.
            g2.Dispose()
            bmpBuff.Dispose()
            Exit Sub
        End If
        Dim Tugihajimari, Tugihajimari3, sore, Hajimari3, Sonoato As Boolean
        ' GyouhabadoT is an absolute x pen used inside pair rows, unlike Mozikosuu, which is
        ' relative to xx. OtokarabuT and OtokarabuT2 keep where a "√" radicand starts in the upper
        ' and lower row. RutoKaishi holds the absolute start of the ¶ overbar, and Msa is the
        ' shift that centres the narrower row of a pair.
        Dim matuei, mae, OtokarabuT, OtokarabuT2, GyouhabadoT, RutoKaishi, Msa As Integer
        ' syokikaiO is added to yy at each wrap. Together with the caller's yy and the fixed 12 px
        ' shift, it is all that places later lines vertically.
        Dim syokikaiO As Integer
        ' reizouka records that an upper row met a "√", so that the bar over som is drawn once
        ' that row's loop has finished. Each of the three places that draw such a bar clears it
        ' again, so it never leaks into the next pair.
        Dim reizouka As Boolean


        ' All flags are locals reset on every call. An open Þ root or unclosed "&" does not carry
        ' into the next line drawn.
        Sonoato = False
        Tugihajimari = False
        sore = False
        Hajimari3 = False
        reizouka = False
        ' Tugihajimari3 records a "√" in a lower row. After that row it adds 5 px to the pair bar
        ' and to the pen advance, and the pair-end code clears it.
        Tugihajimari3 = False

        ' Pixel distance between wrapped lines.
        syokikaiO = 40

        ' Shifts the line down 12 px. Items drawn at yy - 12 (raised 2 and 3, pair numerators,
        ' brackets, the √ tile and the ¶ overbar) then start at the caller's yy, not above it.
        yy = 12 + yy
        ' Every main-line draw adds Mozikosuu to xx. Pair rows copy xx + Mozikosuu into
        ' GyouhabadoT and move that instead. When a pair ends, Mozikosuu advances by an amount
        ' worked out from the measured row widths, not from where GyouhabadoT stopped.
        Mozikosuu = 0
        ' LineMozikosuu counts half-width units toward the wrap limit. "Þ" and "Ý" add nothing.
        ' Raised and small digits add 1 though they take 12 px. A full-width plain character adds
        ' 2, and a root sign adds nothing of its own.
        LineMozikosuu = 0
        ' The end value is read once, from st's length at this point. Every pass removes one
        ' character at the bottom of the loop. Branches that swallow a whole span in one pass pad
        ' st with spaces, so st never runs empty before the last pass; String.Remove(0, 1) on an
        ' empty string throws. Padding left over at the end is drawn as blank advances.
        For i = 1 To st.Length

            ' Þ and Ý only set and clear Tugihajimari. They draw nothing, move the pen by nothing
            ' and do not count toward the wrap limit. While Tugihajimari is set, plain lower-row
            ' characters of a pair sit 4 px lower.
            If Strings.Left(st, 1) = "Þ" Then
                ' Þ uses up one pass and one character like any plain character, so no padding is
                ' needed to keep the pass count in step with st. The wrap test still runs after it
                ' but sees unchanged counts.
                Tugihajimari = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    Tugihajimari = False
                Else
                    ' Under binary string comparison the two halves together pick a first
                    ' character from a to z. A longer prefix of st falls below "{" exactly when
                    ' its first character does, so taking i characters gives the same answer as
                    ' taking one. Uppercase, digits and full-width letters go on to the markup
                    ' tests and end in the plain branch.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        ' Lowercase letters use fntcc at yy - 4 (yy - 6 + 2). m and w advance 22
                        ' px, the others 15.
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + Mozikosuu, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            Mozikosuu = Mozikosuu + 22
                        Else
                            Mozikosuu = Mozikosuu + 15
                        End If
                        ' A lowercase letter counts one unit whatever its advance. With su = 15, a
                        ' run of 15 px letters wraps after 28 letters: the pen then reaches 420
                        ' px, past 405, while the count is still 28 of 30.
                        LineMozikosuu = LineMozikosuu + 1
                    Else
                        ' A "$" span is drawn in one DrawString call with font fnti, 3 px right of
                        ' the pen and at the line's own height yy. The pen then moves 32 px per
                        ' character whatever fnti's real glyph widths are, and the count rises by
                        ' one unit per character.
                        If Strings.Left(st, 1) = "$" Then
                            '$の場合、小さい文字で表示。一文字独立して飛び出るタイプ
                            st = st.Remove(0, 1) + "   "
                            ' Every opening "$" needs a closing "$" later in st. With none,
                            ' IndexOf gives -1 and Left rejects the negative length.
                            soeji = st.IndexOf("$")
                            ' Trace for st = "$ab$c", five passes in all. The first Remove and pad
                            ' give "ab$c   ", so soeji is 2 and tugi is "ab". The cut below leaves
                            ' "$c" followed by seven spaces. After the bottom Remove, the four
                            ' remaining passes draw "c" and then three blank pad spaces, 42 px of
                            ' blank advance.
                            tugi = Strings.Left(st, soeji)
                            tugi2 = ""
                            ' Builds tugi.Length + 2 spaces for the pad.
                            For oku = 1 To tugi.Length + 2
                                tugi2 = tugi2 & " "
                            Next
                            ' Cuts st so that it starts at the closing "$", which the Remove at
                            ' the bottom of the loop then drops. The tugi.Length + 2 spaces make
                            ' up for the span eaten in this single pass.
                            st = st.Remove(0, soeji) + tugi2
                            g.DrawString(tugi, fnti, Brushes.Black, xx + Mozikosuu + 3, yy)
                            ' For a three-character span this is 96 px and 3 units. Because the
                            ' whole span goes in one pass, the wrap test only sees it afterwards,
                            ' so a span is never split across lines.
                            Mozikosuu = Mozikosuu + tugi.Length * 32
                            LineMozikosuu = LineMozikosuu + tugi.Length
                        Else
                            If Strings.Left(st, 1) = "Ò" Then
                                '吹き出し記号
                                g.DrawString("2", fntt, Brushes.Black, xx + Mozikosuu + 3, yy - 12)
                                Mozikosuu = Mozikosuu + 12
                                LineMozikosuu = LineMozikosuu + 1

                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    '吹き出し記号
                                    g.DrawString("3", fntt, Brushes.Black, xx + Mozikosuu + 3, yy - 12)
                                    Mozikosuu = Mozikosuu + 12
                                    LineMozikosuu = LineMozikosuu + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        ' Unlike the raised 2 and 3, this "3" and the "4" below
                                        ' sit at the line top, not 12 px above it.
                                        g.DrawString("3", fntt, Brushes.Black, xx + Mozikosuu + 3, yy)
                                        Mozikosuu = Mozikosuu + 12
                                        LineMozikosuu = LineMozikosuu + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fntt, Brushes.Black, xx + Mozikosuu + 3, yy)
                                            Mozikosuu = Mozikosuu + 12
                                            LineMozikosuu = LineMozikosuu + 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' Only the top 35 of the tile's 100 rows are painted
                                                ' white here; the ¶ branch paints all 100.
                                                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' The negative x pulls the glyph left inside the
                                                ' tile. "(" and "{" tiles are placed at pen + 5, ")"
                                                ' and "}" tiles at pen + 3.
                                                g2.DrawString("(", fnt, Brushes.Black, -7, 0)

                                                ' Drawing the 50×100 tile into a 50×200 box doubles
                                                ' its height, so the bracket spans both rows of a
                                                ' stacked pair. The painted part is opaque white, 50
                                                ' px wide and 70 px tall on screen, and blanks
                                                ' whatever lies under it to the right. This works
                                                ' only because the characters that follow are drawn
                                                ' after it.
                                                g.DrawImage(bmpBuff, xx + Mozikosuu + 5, yy - 12, 50, 200)
                                                ' The pen moves 11 px although the tile covers 50.
                                                ' The tile starts 5 px right of the old pen, so it
                                                ' reaches 44 px past the new pen, under the
                                                ' characters drawn next.
                                                Mozikosuu = Mozikosuu + 11

                                                LineMozikosuu = LineMozikosuu + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    ' The negative x is smaller here than for "(", so
                                                    ' the glyph sits 3 px further right inside the tile.
                                                    ' The tile itself is then placed 2 px further left
                                                    ' on screen.
                                                    g2.DrawString(")", fnt, Brushes.Black, -4, 0)

                                                    ' The tile spans the old pen + 3 to + 53. After the
                                                    ' 12 px advance it reaches 41 px past the new pen,
                                                    ' still opaque white in its top 70 screen rows.
                                                    g.DrawImage(bmpBuff, xx + Mozikosuu + 3, yy - 12, 50, 200)
                                                    ' 28 \ 2 is integer division: 14 - 5 + 3 = 12 px,
                                                    ' one more than "(" takes.
                                                    Mozikosuu = Mozikosuu + 28 \ 2 - 5 + 3
                                                    LineMozikosuu = LineMozikosuu + 1
                                                Else

                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        ' "{" uses the same -7 glyph offset and the same pen
                                                        ' + 5 placement as "(", so the two brackets line up
                                                        ' the same way.
                                                        g2.DrawString("{", fnt, Brushes.Black, -7, 0)

                                                        g.DrawImage(bmpBuff, xx + Mozikosuu + 5, yy - 12, 50, 200)
                                                        Mozikosuu = Mozikosuu + 11
                                                        LineMozikosuu = LineMozikosuu + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            ' "}" repeats the ")" geometry: glyph at -4, tile at
                                                            ' pen + 3, 12 px advance and one unit.
                                                            g2.DrawString("}", fnt, Brushes.Black, -4, 0)

                                                            g.DrawImage(bmpBuff, xx + Mozikosuu + 3, yy - 12, 50, 200)
                                                            Mozikosuu = Mozikosuu + 28 \ 2 - 5 + 3
                                                            LineMozikosuu = LineMozikosuu + 1
                                                        Else
                                                            ' Root over the span up to the next "&". √ takes 22
                                                            ' px, mae keeps where the radicand starts, and after
                                                            ' the span a bar is drawn 1 px below the line top.
                                                            ' The same pairing rule as for "$" applies: a
                                                            ' missing closing "&" makes Left fail.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                '部分下線の中にルートの場合
                                                                st = st.Remove(0, 1) + "   "
                                                                ' The closing "&" is found in the padded st, so the
                                                                ' three spaces just added can never be taken for it.
                                                                ' tugi is the radicand text between the two marks.
                                                                soeji = st.IndexOf("&")
                                                                tugi = Strings.Left(st, soeji)
                                                                tugi2 = ""
                                                                For oku = 1 To tugi.Length + 2
                                                                    tugi2 = tugi2 & " "
                                                                Next
                                                                ' This is the same cut as for "$". st now begins at
                                                                ' the closing "&", and the pad stands in for the
                                                                ' radicand and both marks consumed in this single
                                                                ' pass.
                                                                st = st.Remove(0, soeji) + tugi2
                                                                ' √ is drawn 3 px right of the pen at yy, and the
                                                                ' pen then moves 22 px. The sign adds nothing to
                                                                ' LineMozikosuu; only the radicand's characters are
                                                                ' counted below.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + Mozikosuu + 3, yy)
                                                                Mozikosuu = Mozikosuu + 22
                                                                ' Here mae is relative to xx, like Mozikosuu, and
                                                                ' the bar after the loop adds xx back. In the pair
                                                                ' code mae holds an absolute x taken from
                                                                ' GyouhabadoT instead.
                                                                mae = Mozikosuu
                                                                ' The bound is fixed at tugi's starting length, and
                                                                ' each pass shortens tugi by one. So this runs once
                                                                ' per radicand character and always reads the first
                                                                ' one.
                                                                For flag = 1 To tugi.Length
                                                                    ' This is the same a-to-z test as on the main line.
                                                                    ' Taking i characters of tugi again gives the same
                                                                    ' result as taking one, because the first character
                                                                    ' settles the comparison.
                                                                    If Strings.Left(tugi, 1) >= "a" And Strings.Left(tugi, i) < "{" Then
                                                                        ' Lowercase letters inside the root use the
                                                                        ' main-line font fntcc, height yy - 4 and advances:
                                                                        ' 22 px for m and w, 15 px for the rest.
                                                                        g.DrawString(Strings.Left(tugi, 1), fntcc, Brushes.Black, xx + Mozikosuu, yy - 6 + 2)
                                                                        If Strings.Left(tugi, 1) = "m" Or Strings.Left(tugi, 1) = "w" Then
                                                                            Mozikosuu = Mozikosuu + 22
                                                                        Else
                                                                            Mozikosuu = Mozikosuu + 15
                                                                        End If
                                                                        LineMozikosuu = LineMozikosuu + 1
                                                                    Else
                                                                        If Strings.Left(tugi, 1) = "^" Then
                                                                            ' Small digits inside the root sit 1 px further
                                                                            ' right than on the main line.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + Mozikosuu + 4, yy)
                                                                            Mozikosuu = Mozikosuu + 12
                                                                            LineMozikosuu = LineMozikosuu + 1
                                                                        Else
                                                                            If Strings.Left(tugi, 1) = "~" Then
                                                                                g.DrawString("3", fntt, Brushes.Black, xx + Mozikosuu + 4, yy)
                                                                                Mozikosuu = Mozikosuu + 12
                                                                                LineMozikosuu = LineMozikosuu + 1
                                                                            Else
                                                                                If Strings.Left(tugi, 1) = "¡" Then
                                                                                    g.DrawString("4", fntt, Brushes.Black, xx + Mozikosuu + 4, yy)
                                                                                    ' Inside the root a "4" advances 10 px, not the 12
                                                                                    ' it takes on the main line.
                                                                                    Mozikosuu = Mozikosuu + 10
                                                                                    LineMozikosuu = LineMozikosuu + 1
                                                                                Else
                                                                                    ' Every other radicand character goes out singly
                                                                                    ' with font fnt at yy. The width here comes from a
                                                                                    ' character range, not from LenB as on the main
                                                                                    ' line.
                                                                                    g.DrawString(Strings.Left(tugi, 1), fnt, Brushes.Black, xx + Mozikosuu, yy)
                                                                                    ' Under binary comparison this picks a first
                                                                                    ' character from "(" to "9": the parentheses, * + ,
                                                                                    ' - . / and the ten digits. These get the 14 px
                                                                                    ' narrow advance.
                                                                                    If Strings.Left(tugi, 1) >= "(" And Strings.Left(tugi, i) < ":" Then
                                                                                        Mozikosuu = Mozikosuu + 14
                                                                                        LineMozikosuu = LineMozikosuu + 1
                                                                                    Else
                                                                                        ' Anything outside the narrow set is taken as full
                                                                                        ' width, 28 px, but still counts as 1.
                                                                                        Mozikosuu = Mozikosuu + 28
                                                                                        LineMozikosuu = LineMozikosuu + 1
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    tugi = tugi.Remove(0, 1)
                                                                Next
                                                                ' For "&12&" with 14 px digits, √ takes 22 px and
                                                                ' the radicand 28. The bar then runs from xx + 22 to
                                                                ' xx + 55 past the starting pen, 33 px, overhanging
                                                                ' the last digit by 5.
                                                                g.DrawLine(pen1b, xx + mae, yy + 1, xx + Mozikosuu + 5, yy + 1)
                                                            Else
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    '上下文字
                                                                    st = st.Remove(0, 1) + "   "
                                                                    soeji = st.IndexOf("@")
                                                                    ' "@" follows the same cut-and-pad steps as "$" and
                                                                    ' "&". An "@" span must close with a second "@", or
                                                                    ' Left receives -1 and throws.
                                                                    tugi = Strings.Left(st, soeji)
                                                                    tugi2 = ""
                                                                    For oku = 1 To tugi.Length + 2
                                                                        tugi2 = tugi2 & " "
                                                                    Next
                                                                    st = st.Remove(0, soeji) + tugi2
                                                                    ' An "@" span is drawn as plain text at 16 px per
                                                                    ' character, counting one per character.
                                                                    g.DrawString(tugi, fnt, Brushes.Black, xx + Mozikosuu + 3, yy)
                                                                    Mozikosuu = Mozikosuu + tugi.Length * 16
                                                                    LineMozikosuu = LineMozikosuu + tugi.Length
                                                                Else
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        '鉤かっこのつもり
                                                                        st = st.Remove(0, 1) + "   "
                                                                        ' A "¢" span needs its closing "¢" for the same
                                                                        ' reason. The cut below then leaves st starting at
                                                                        ' that mark.
                                                                        soeji = st.IndexOf("¢")
                                                                        tugi = Strings.Left(st, soeji)
                                                                        tugi2 = ""
                                                                        For oku = 1 To tugi.Length + 2
                                                                            tugi2 = tugi2 & " "
                                                                        Next
                                                                        st = st.Remove(0, soeji) + tugi2
                                                                        ' The span text starts 3 px right of the pen, and
                                                                        ' the arc below starts 8 px right of it, 2 px above
                                                                        ' the line top. So the arc begins 5 px inside the
                                                                        ' text's start.
                                                                        g.DrawString(tugi, fnt, Brushes.Black, xx + Mozikosuu + 3, yy)
                                                                        ' The arc box is 24 px wide for exactly two
                                                                        ' characters and 36 px for any other length, so one
                                                                        ' character or four and more get the 36 px arc.
                                                                        If tugi.Length = 2 Then
                                                                            ' GDI+ measures angles clockwise from the x axis, so
                                                                            ' 185° to 355° is the top of a 10 px tall ellipse.
                                                                            ' That gives an arch starting 2 px above the text.
                                                                            g.DrawArc(pen1b, xx + Mozikosuu + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + Mozikosuu + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        ' Like "@", the span moves the pen 16 px and counts
                                                                        ' one unit per character. For "¢ab¢" that is 32 px,
                                                                        ' under the 24 px arc.
                                                                        Mozikosuu = Mozikosuu + tugi.Length * 16
                                                                        LineMozikosuu = LineMozikosuu + tugi.Length
                                                                    Else

                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            '＋と−
                                                                            g.DrawString("+", fnt, Brushes.Black, xx + Mozikosuu + 3, yy - 2)
                                                                            g.DrawString("-", fnt, Brushes.Black, xx + Mozikosuu + 3, yy + 8)
                                                                            Mozikosuu = Mozikosuu + 17
                                                                            LineMozikosuu = LineMozikosuu + 1

                                                                        Else
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                '２乗と3乗。上付き。左に付く
                                                                                g.DrawString("2", fntt, Brushes.Black, xx + Mozikosuu + 3, yy)
                                                                                Mozikosuu = Mozikosuu + 12
                                                                                LineMozikosuu = LineMozikosuu + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    '吹き出し記号
                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + Mozikosuu + 3, yy - 12)
                                                                                    Mozikosuu = Mozikosuu + 12
                                                                                    LineMozikosuu = LineMozikosuu + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        '吹き出し記号
                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + Mozikosuu + 3, yy - 12)
                                                                                        Mozikosuu = Mozikosuu + 12
                                                                                        LineMozikosuu = LineMozikosuu + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "¶" Then
                                                                                            ' All 100 rows are painted white here, not only the
                                                                                            ' top 35 as for brackets. This clears the tile fully
                                                                                            ' before the √ glyph goes on.
                                                                                            g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                                            ' The glyph is pulled 7 px left inside the tile, as
                                                                                            ' for "(", and the tile is then placed 5 px right of
                                                                                            ' the pen.
                                                                                            g2.DrawString("√", fnt, Brushes.Black, -7, 0)

                                                                                            ' This tile is drawn at 50×180, 1.8 times its
                                                                                            ' height, against 2 for the brackets.
                                                                                            g.DrawImage(bmpBuff, xx + Mozikosuu + 5, yy - 12, 50, 180)
                                                                                            ' This 15 × 20 px white patch starts 12 px into the
                                                                                            ' stretched tile and covers its rows from yy - 12 to
                                                                                            ' yy + 8. It paints over that part of the image just
                                                                                            ' drawn, before any later character is drawn there.
                                                                                            g.FillRectangle(Brushes.White, xx + Mozikosuu + 17, yy - 12, 15, 20)
                                                                                            ' The pen moves 13 px, and the overbar starts 3 px
                                                                                            ' past that.
                                                                                            Mozikosuu = Mozikosuu + 13
                                                                                            LineMozikosuu = LineMozikosuu + 1
                                                                                            ' sore keeps the overbar open. It is closed only in
                                                                                            ' the pair and plain-character branches, so the bar
                                                                                            ' runs from RutoKaishi to the end of the first pair
                                                                                            ' or plain character after ¶. Letters, raised digits
                                                                                            ' and other markup in between are covered without
                                                                                            ' closing it. For "¶3" the bar is 11 px: it starts 3
                                                                                            ' px past the sign's 13 px advance and ends at the
                                                                                            ' 3's 14 px advance.
                                                                                            sore = True
                                                                                            ' RutoKaishi already includes xx, so the overbar is
                                                                                            ' later drawn straight from it to xx + Mozikosuu
                                                                                            ' without adding xx again.
                                                                                            RutoKaishi = xx + Mozikosuu + 3

                                                                                        Else
                                                                                            ' Pair markup is "#main/sub#". The body runs from
                                                                                            ' the opening "#" to the next "#". The first "/" in
                                                                                            ' it splits main (upper row) from sub_ (lower row),
                                                                                            ' so neither row can hold "/" or "#".
                                                                                            If Strings.Left(st, 1) = "#" Then
                                                                                                'ペア項目用　main-sub
                                                                                                '　　　O#O/O# O形式　本来はO行を二つに分けるシンボル

                                                                                                Dim body As String = st
                                                                                                ' Trace for st = "#a/bc#x". Dropping the opening
                                                                                                ' mark gives body "a/bc#x", the cut below makes it
                                                                                                ' "a/bc", main becomes "a" and sub_ becomes "bc".
                                                                                                body = body.Substring(1)
                                                                                                ' body ends just before the first "#" after the
                                                                                                ' opening one. Without a closing "#", IndexOf gives
                                                                                                ' -1 and SLeft throws.
                                                                                                body = SLeft(body, body.IndexOf("#"))

                                                                                                ' main is everything before the first "/". A body
                                                                                                ' with no "/" gives -1 here, and SLeft throws before
                                                                                                ' sub_ is computed.
                                                                                                Dim main As String = SLeft(body, body.IndexOf("/"))
                                                                                                ' The count is body.Length minus the slash index
                                                                                                ' minus one, which is exactly the text after the
                                                                                                ' first "/". Any later "/" stays inside sub_.
                                                                                                Dim sub_ As String = SRight(body, body.Length - body.IndexOf("/") - 1)

                                                                                                Dim mainWidth As Integer = 0
                                                                                                Dim subWidth As Integer = 0

                                                                                                ' These widths decide which row is wider. The
                                                                                                ' narrower row is centred by Msa; the bar and the
                                                                                                ' pen advance follow the wider row.
                                                                                                mainWidth = mojinagasa(main)
                                                                                                subWidth = mojinagasa(sub_)

                                                                                                ' Same padding scheme as "$": two spaces here, then
                                                                                                ' a pad of about twenty blanks, one of them
                                                                                                ' full-width, after each cut. After the second cut
                                                                                                ' st starts at the closing "#", which the loop's
                                                                                                ' Remove drops.
                                                                                                st = st.Remove(0, 1) + "  "
                                                                                                soeji = st.IndexOf("/")
                                                                                                ' For "#a/bc#x", st is "a/bc#x  " before this cut
                                                                                                ' and soeji is 1. The cut removes "a/" and leaves
                                                                                                ' "bc#x" followed by spaces.
                                                                                                st = st.Remove(0, soeji + 1) + "                   　  "

                                                                                                ' sub_ cannot hold "#", so the first "#" found now
                                                                                                ' is the pair's closing mark.
                                                                                                soeji = st.IndexOf("#")
                                                                                                ' For "#a/bc#x" this leaves "#x" followed by spaces.
                                                                                                ' The bottom Remove drops "#" and the next pass
                                                                                                ' draws "x". Of the seven passes, the last five draw
                                                                                                ' pad spaces and move the pen 70 px.
                                                                                                st = st.Remove(0, soeji) + "                    　 "


                                                                                                ' 2 px gap before every pair.
                                                                                                Mozikosuu = Mozikosuu + 2
                                                                                                '0なら省略
                                                                                                If main = "0" Then
                                                                                                    ' With the 2 px gap, the "0" sits 2 px right of the
                                                                                                    ' old pen at the line's own height. The pen moves 17
                                                                                                    ' px in all and the count rises by one.
                                                                                                    g.DrawString("0", fnt, Brushes.Black, xx + Mozikosuu, yy)
                                                                                                    Mozikosuu = Mozikosuu + 15
                                                                                                    LineMozikosuu = LineMozikosuu + 1
                                                                                                ElseIf sub_ = "1" Then
                                                                                                    '小見出し項目。以下の部分がルートの場合
                                                                                                    GyouhabadoT = xx + Mozikosuu
                                                                                                    ' The row is walked by index and main is never
                                                                                                    ' shortened. Only GyouhabadoT moves, and the line
                                                                                                    ' pen is set after the loop from mainWidth.
                                                                                                    For pagokari = 0 To main.Length - 1
                                                                                                        ' With a denominator of exactly "1", main is drawn
                                                                                                        ' on the line itself, at the line's own height, with
                                                                                                        ' no bar and no lower row.
                                                                                                        If main.Substring(pagokari, 1) = "√" Then
                                                                                                            ' For main "2√3x", som is "3x", the text after the
                                                                                                            ' sign. Its width goes into matuei, and the bar over
                                                                                                            ' it is drawn once the loop ends.
                                                                                                            som = SRight(main, main.Length - main.IndexOf("√") - 1)
                                                                                                            ' In this row √ sits at yy, the line's own height,
                                                                                                            ' not at yy - 12 as in the upper row of a two-row
                                                                                                            ' pair.
                                                                                                            g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, yy)
                                                                                                            ' In pair rows √ takes 17 px (15 + 2); on the main
                                                                                                            ' line it takes 22.
                                                                                                            GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                            OtokarabuT = GyouhabadoT
                                                                                                            matuei = mojinagasa(som)
                                                                                                            reizouka = True
                                                                                                        Else
                                                                                                            If main.Substring(pagokari, 1) = "&" Then
                                                                                                                ' Hajimari3 flips on every "&" the row meets. A
                                                                                                                ' first "&" draws √ and measures the text up to the
                                                                                                                ' next "&"; the following "&" draws the bar and
                                                                                                                ' clears the flag.
                                                                                                                If False = Hajimari3 Then
                                                                                                                    g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, yy)
                                                                                                                    tugi = main.Substring(pagokari)
                                                                                                                    GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                    mae = GyouhabadoT
                                                                                                                    tugi = SRight(tugi, tugi.Length - 1)
                                                                                                                    Hajimari3 = True
                                                                                                                    ' tugi becomes the text between this "&" and the
                                                                                                                    ' next one in main. Without a second "&" in the row,
                                                                                                                    ' IndexOf gives -1 and SLeft throws.
                                                                                                                    tugi = SLeft(tugi, tugi.IndexOf("&"))
                                                                                                                    onaji = mojinagasa(tugi)
                                                                                                                Else
                                                                                                                    ' The "&" bar sits at yy + 1, the same height as the
                                                                                                                    ' "&" root bar on the main line.
                                                                                                                    g.DrawLine(pen1b, mae, yy + 1, mae + onaji + 5, yy + 1)
                                                                                                                    Hajimari3 = False
                                                                                                                End If
                                                                                                            Else
                                                                                                                If main.Substring(pagokari, 1) = "Æ" Then
                                                                                                                    '＋と−
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, GyouhabadoT, yy - 14 + 12)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, GyouhabadoT, yy - 4 + 11)
                                                                                                                    GyouhabadoT = GyouhabadoT + 14
                                                                                                                Else
                                                                                                                    If main.Substring(pagokari, 1) = "^" Then
                                                                                                                        '２乗と3乗。上付き。左に付く
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, GyouhabadoT + 4, yy - 12 + 12)
                                                                                                                        GyouhabadoT = GyouhabadoT + 10
                                                                                                                    Else
                                                                                                                        If main.Substring(pagokari, 1) = "~" Then
                                                                                                                            '２乗と3乗。上付き。左に付く
                                                                                                                            g.DrawString("3", fntt, Brushes.Black, GyouhabadoT + 4, yy - 12 + 12)
                                                                                                                            GyouhabadoT = GyouhabadoT + 10
                                                                                                                        Else
                                                                                                                            If main.Substring(pagokari, 1) >= "a" And main.Substring(pagokari, 1) <= "z" Then
                                                                                                                                ' Letters in this row go to yy - 5 (yy - 12 - 5 +
                                                                                                                                ' 12), 1 px above main-line letters at yy - 4.
                                                                                                                                g.DrawString(main.Substring(pagokari, 1), fntcc, Brushes.Black, GyouhabadoT, yy - 12 - 5 + 12)
                                                                                                                                If main.Substring(pagokari, 1) = "m" Or main.Substring(pagokari, 1) = "w" Then
                                                                                                                                    GyouhabadoT = GyouhabadoT + 22
                                                                                                                                Else
                                                                                                                                    GyouhabadoT = GyouhabadoT + 15
                                                                                                                                End If

                                                                                                                            Else
                                                                                                                                ' Other characters sit at yy. The LenB test below
                                                                                                                                ' gives 28 px to double-byte characters and 14 px to
                                                                                                                                ' the rest, but only for placing the next character
                                                                                                                                ' in the row.
                                                                                                                                g.DrawString(main.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT, yy - 12 + 12)
                                                                                                                                ' Characters whose LenB is 2 advance 28 px; all
                                                                                                                                ' others advance 14.
                                                                                                                                If LenB(main.Substring(pagokari, 1)) = 2 Then
                                                                                                                                    GyouhabadoT = GyouhabadoT + 28
                                                                                                                                Else
                                                                                                                                    GyouhabadoT = GyouhabadoT + 14
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next

                                                                                                    If reizouka = True Then
                                                                                                        ' The bar runs at yy + 1 from the radicand start for
                                                                                                        ' matuei + 5 px. It is drawn after the loop, so it
                                                                                                        ' covers whatever the row drew after the √.
                                                                                                        g.DrawLine(pen1b, OtokarabuT, yy + 1, OtokarabuT + matuei + 5, yy + 1)
                                                                                                        reizouka = False
                                                                                                    End If
                                                                                                    ' Together with the 2 px gap, the net advance is
                                                                                                    ' mainWidth - 3. The count covers main, "/" and the
                                                                                                    ' "1".
                                                                                                    Mozikosuu = Mozikosuu + mainWidth - 5
                                                                                                    LineMozikosuu = LineMozikosuu + main.Length + sub_.Length + 1
                                                                                                Else

                                                                                                    ' Equal widths take the Else branch. There Msa comes
                                                                                                    ' out 0 and neither row is shifted.
                                                                                                    If mainWidth < subWidth Then
                                                                                                        ' "/" is floating division, and the Integer target
                                                                                                        ' rounds half to even. A width difference of 5 gives
                                                                                                        ' Msa 2; a difference of 7 gives 4.
                                                                                                        Msa = (subWidth - mainWidth) / 2
                                                                                                        ' GyouhabadoT is an absolute x that already includes
                                                                                                        ' xx. Both rows start 5 px right of the pen.
                                                                                                        GyouhabadoT = xx + Mozikosuu + 5
                                                                                                        For pagokari = 0 To main.Length - 1
                                                                                                            ' A "√" roots the rest of its row. som is everything
                                                                                                            ' after the first "√", and its bar is drawn after
                                                                                                            ' the loop, once matuei holds its width. Only the
                                                                                                            ' first "√" in a row is measured.
                                                                                                            If main.Substring(pagokari, 1) = "√" Then
                                                                                                                som = SRight(main, main.Length - main.IndexOf("√") - 1)
                                                                                                                ' The upper-row √ sits at yy - 12, moved right by
                                                                                                                ' Msa like every other draw in this narrower row.
                                                                                                                ' The positions GyouhabadoT records stay unshifted.
                                                                                                                g.DrawString("√", fnt, Brushes.Black, GyouhabadoT + Msa, yy - 12)
                                                                                                                GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                OtokarabuT = GyouhabadoT
                                                                                                                matuei = mojinagasa(som)
                                                                                                                reizouka = True
                                                                                                            Else
                                                                                                                ' An "&" pair roots only the text up to the next
                                                                                                                ' "&". The first "&" draws √ and measures that text
                                                                                                                ' into onaji; the second draws the bar. Hajimari3 is
                                                                                                                ' shared by both rows and by later pairs in this
                                                                                                                ' call, so an unclosed "&" makes the next "&" in any
                                                                                                                ' row draw a bar instead of a root.
                                                                                                                If main.Substring(pagokari, 1) = "&" Then
                                                                                                                    If False = Hajimari3 Then
                                                                                                                        ' The "&" root in the upper row follows the same
                                                                                                                        ' open and close steps as the single-row case, drawn
                                                                                                                        ' at yy - 12 and shifted by Msa.
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, GyouhabadoT + Msa, yy - 12)
                                                                                                                        tugi = main.Substring(pagokari)
                                                                                                                        GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                        mae = GyouhabadoT
                                                                                                                        tugi = SRight(tugi, tugi.Length - 1)
                                                                                                                        Hajimari3 = True
                                                                                                                        tugi = SLeft(tugi, tugi.IndexOf("&"))
                                                                                                                        onaji = mojinagasa(tugi)
                                                                                                                    Else
                                                                                                                        ' Bar at yy - 11, 1 px below the upper row's top,
                                                                                                                        ' shifted by Msa like the row.
                                                                                                                        g.DrawLine(pen1b, mae + Msa, yy - 11, mae + Msa + onaji + 5, yy - 11)
                                                                                                                        Hajimari3 = False
                                                                                                                    End If
                                                                                                                Else
                                                                                                                    If main.Substring(pagokari, 1) = "Æ" Then
                                                                                                                        '＋と−
                                                                                                                        g.DrawString("+", fnt, Brushes.Black, GyouhabadoT + Msa, yy - 14)
                                                                                                                        g.DrawString("-", fnt, Brushes.Black, GyouhabadoT + Msa, yy - 4)
                                                                                                                        GyouhabadoT = GyouhabadoT + 14
                                                                                                                    Else
                                                                                                                        If main.Substring(pagokari, 1) = "^" Then
                                                                                                                            '２乗と3乗。上付き。左に付く
                                                                                                                            g.DrawString("2", fntt, Brushes.Black, GyouhabadoT + Msa + 4, yy - 12)
                                                                                                                            GyouhabadoT = GyouhabadoT + 10
                                                                                                                        Else
                                                                                                                            If main.Substring(pagokari, 1) = "~" Then
                                                                                                                                '２乗と3乗。上付き。左に付く
                                                                                                                                g.DrawString("3", fntt, Brushes.Black, GyouhabadoT + Msa + 4, yy - 12)
                                                                                                                                GyouhabadoT = GyouhabadoT + 10
                                                                                                                            Else
                                                                                                                                If main.Substring(pagokari, 1) >= "a" And main.Substring(pagokari, 1) <= "z" Then
                                                                                                                                    ' Upper-row letters sit at yy - 15, 3 px above the
                                                                                                                                    ' row's other text.
                                                                                                                                    g.DrawString(main.Substring(pagokari, 1), fntcc, Brushes.Black, GyouhabadoT + Msa, yy - 12 - 5 + 2)
                                                                                                                                    If main.Substring(pagokari, 1) = "m" Or main.Substring(pagokari, 1) = "w" Then
                                                                                                                                        GyouhabadoT = GyouhabadoT + 22
                                                                                                                                    Else
                                                                                                                                        GyouhabadoT = GyouhabadoT + 15
                                                                                                                                    End If

                                                                                                                                Else

                                                                                                                                    ' Other upper-row characters go at yy - 12 with the
                                                                                                                                    ' LenB-based 14 or 28 px step. That step only places
                                                                                                                                    ' the next character; the pair's final advance comes
                                                                                                                                    ' from subWidth.
                                                                                                                                    g.DrawString(main.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT + Msa, yy - 12)
                                                                                                                                    If LenB(main.Substring(pagokari, 1)) = 2 Then
                                                                                                                                        GyouhabadoT = GyouhabadoT + 28
                                                                                                                                    Else
                                                                                                                                        GyouhabadoT = GyouhabadoT + 14
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        If reizouka = True Then
                                                                                                            ' The bar starts where the radicand starts and
                                                                                                            ' overhangs it by 5 px.
                                                                                                            g.DrawLine(pen1b, OtokarabuT + Msa, yy - 11, OtokarabuT + Msa + matuei + 5, yy - 11)
                                                                                                            reizouka = False
                                                                                                        End If

                                                                                                        ' The lower row starts again from the pen. In this
                                                                                                        ' branch the upper row is not shifted back, so it
                                                                                                        ' stays centred by Msa over the wider lower row.
                                                                                                        GyouhabadoT = Mozikosuu + xx + 5

                                                                                                        For pagokari = 0 To sub_.Length - 1

                                                                                                            If sub_.Substring(pagokari, 1) = "√" Then
                                                                                                                ' The lower-row √ sits at yy + 15 (23 + yy - 8), 4
                                                                                                                ' px below plain lower-row characters at yy + 11,
                                                                                                                ' and takes 17 px.
                                                                                                                g.DrawString(sub_.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT, 23 + yy - 8)
                                                                                                                GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                OtokarabuT2 = GyouhabadoT
                                                                                                                ' In the lower row the measured text starts at the
                                                                                                                ' "√" itself. That is why its closing bar is onaji -
                                                                                                                ' 5 long, not onaji + 5.
                                                                                                                tugi = sub_.Substring(sub_.IndexOf("√"))
                                                                                                                onaji = mojinagasa(tugi)
                                                                                                                ' The flag stays set to the end of this row. It then
                                                                                                                ' draws the radical bar and lengthens both the pair
                                                                                                                ' bar and the pen advance by 5 px.
                                                                                                                Tugihajimari3 = True
                                                                                                            Else
                                                                                                                If sub_.Substring(pagokari, 1) = "&" Then
                                                                                                                    If False = Hajimari3 Then
                                                                                                                        ' A lower-row "&" opens its root at yy + 15, the
                                                                                                                        ' same height as a lower-row "√".
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, 23 + yy - 8)
                                                                                                                        tugi = sub_.Substring(pagokari)
                                                                                                                        GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                        mae = GyouhabadoT
                                                                                                                        tugi = SRight(tugi, tugi.Length - 1)
                                                                                                                        Hajimari3 = True
                                                                                                                        tugi = SLeft(tugi, tugi.IndexOf("&"))
                                                                                                                        onaji = mojinagasa(tugi)
                                                                                                                    Else
                                                                                                                        ' Lower-row "&" bar at yy + 16, level with the "ß"
                                                                                                                        ' and "á" bars.
                                                                                                                        g.DrawLine(pen1b, mae, 25 + yy - 9, mae + onaji + 5, 25 + yy - 9)
                                                                                                                        Hajimari3 = False
                                                                                                                    End If
                                                                                                                Else
                                                                                                                    If sub_.Substring(pagokari, 1) >= "a" And sub_.Substring(pagokari, 1) <= "z" Then
                                                                                                                        ' Lower-row letters at yy + 8; "^" and "~" give
                                                                                                                        ' small digits at yy + 13.
                                                                                                                        g.DrawString(sub_.Substring(pagokari, 1), fntcc, Brushes.Black, GyouhabadoT, 23 + yy - 12 - 5 + 2)
                                                                                                                        If sub_.Substring(pagokari, 1) = "m" Or sub_.Substring(pagokari, 1) = "w" Then
                                                                                                                            GyouhabadoT = GyouhabadoT + 22
                                                                                                                        Else
                                                                                                                            GyouhabadoT = GyouhabadoT + 15
                                                                                                                        End If

                                                                                                                    Else
                                                                                                                        If sub_.Substring(pagokari, 1) = "^" Then
                                                                                                                            'ただ単に2乗と変換するだけ
                                                                                                                            g.DrawString("2", fntt, Brushes.Black, GyouhabadoT, 23 + yy - 12 + 2)
                                                                                                                            GyouhabadoT = GyouhabadoT + 10
                                                                                                                        Else
                                                                                                                            If sub_.Substring(pagokari, 1) = "~" Then
                                                                                                                                g.DrawString("3", fntt, Brushes.Black, GyouhabadoT, 23 + yy - 12 + 2)
                                                                                                                                GyouhabadoT = GyouhabadoT + 10
                                                                                                                            Else
                                                                                                                                ' "ß" and "á" are roots with fixed bars, 18 and 33
                                                                                                                                ' px long, at yy + 16. They switch Tugihajimari on,
                                                                                                                                ' so the plain characters after them drop to yy + 15
                                                                                                                                ' under the bar. Nothing in the pair code switches
                                                                                                                                ' it off; only a later "Ý" does, so it also holds
                                                                                                                                ' for the lower rows of later pairs in this call.
                                                                                                                                If sub_.Substring(pagokari, 1) = "ß" Then
                                                                                                                                    g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, 23 + yy - 8)
                                                                                                                                    Tugihajimari = True
                                                                                                                                    GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                                    ' The bar starts where the √ ends, at the new
                                                                                                                                    ' GyouhabadoT, and runs 18 px. GyouhabadoT does not
                                                                                                                                    ' move for it, so the next characters are drawn
                                                                                                                                    ' beneath it.
                                                                                                                                    g.DrawLine(pen1b, GyouhabadoT, 25 + yy - 9, GyouhabadoT + 18, 25 + yy - 9)
                                                                                                                                Else
                                                                                                                                    If sub_.Substring(pagokari, 1) = "á" Then
                                                                                                                                        g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, 23 + yy - 8)
                                                                                                                                        GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                                        Tugihajimari = True
                                                                                                                                        ' Same as "ß" but with a 33 px bar, which covers
                                                                                                                                        ' more than two 14 px characters.
                                                                                                                                        g.DrawLine(pen1b, GyouhabadoT, 25 + yy - 9, GyouhabadoT + 33, 25 + yy - 9)
                                                                                                                                    Else
                                                                                                                                        ' Plain lower-row characters sit at yy + 11 (23 + yy
                                                                                                                                        ' - 12), or at yy + 15 once a "ß", "á" or "Þ" has
                                                                                                                                        ' set Tugihajimari.
                                                                                                                                        If False = Tugihajimari Then
                                                                                                                                            g.DrawString(sub_.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT, 23 + yy - 12)
                                                                                                                                            If LenB(sub_.Substring(pagokari, 1)) = 2 Then
                                                                                                                                                GyouhabadoT = GyouhabadoT + 28
                                                                                                                                            Else
                                                                                                                                                GyouhabadoT = GyouhabadoT + 14
                                                                                                                                            End If
                                                                                                                                        Else
                                                                                                                                            ' Here the character drops 4 px, to the √'s height
                                                                                                                                            ' yy + 15, so it sits under the fixed "ß" or "á" bar
                                                                                                                                            ' at yy + 16 rather than crossing it.
                                                                                                                                            g.DrawString(sub_.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT, 23 + yy - 8)
                                                                                                                                            If LenB(sub_.Substring(pagokari, 1)) = 2 Then
                                                                                                                                                GyouhabadoT = GyouhabadoT + 28
                                                                                                                                            Else
                                                                                                                                                GyouhabadoT = GyouhabadoT + 14
                                                                                                                                            End If
                                                                                                                                        End If
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' For subWidth 40 the bar runs from pen + 5 to pen +
                                                                                                        ' 53 (48 px), and the pen advances 52. A "√" in the
                                                                                                        ' lower row adds 5 to both: a 53 px bar and a 57 px
                                                                                                        ' advance.
                                                                                                        If Tugihajimari3 = True Then
                                                                                                            g.DrawLine(pen1b, OtokarabuT2, 25 + yy - 9, OtokarabuT2 + onaji - 5, 25 + yy - 9)
                                                                                                            Tugihajimari3 = False
                                                                                                            ' The pair bar is drawn at yy + 13 (25 + yy - 12):
                                                                                                            ' upper row from yy - 12, lower row from yy + 11.
                                                                                                            g.DrawLine(pen1b, xx + Mozikosuu + 5, 25 + yy - 12, xx + Mozikosuu + subWidth + 13 + 5, 25 + yy - 12)
                                                                                                            Mozikosuu = Mozikosuu + subWidth + 7 + 5 + 5
                                                                                                        Else
                                                                                                            g.DrawLine(pen1b, xx + Mozikosuu + 5, 25 + yy - 12, xx + Mozikosuu + subWidth + 13, 25 + yy - 12)
                                                                                                            ' With the 2 px gap before the pair, the pen moves
                                                                                                            ' subWidth + 14 in all, 54 px for subWidth 40. The
                                                                                                            ' pair bar ends 1 px past the new pen, and the same
                                                                                                            ' holds with the extra 5 px of a lower-row "√".
                                                                                                            Mozikosuu = Mozikosuu + subWidth + 7 + 5
                                                                                                        End If
                                                                                                        ' Counts the wider row's characters plus one,
                                                                                                        ' whatever the other row holds.
                                                                                                        LineMozikosuu = LineMozikosuu + sub_.ToString.Length + 1

                                                                                                    Else
                                                                                                        ' Same rounding as in the other branch. Here sub_ is
                                                                                                        ' the narrower row and takes the Msa shift.
                                                                                                        Msa = (mainWidth - subWidth) / 2
                                                                                                        ' Both rows again start 5 px right of the pen. Here
                                                                                                        ' the upper row is the wider one and is drawn
                                                                                                        ' without Msa.
                                                                                                        GyouhabadoT = xx + Mozikosuu + 5
                                                                                                        ' main is the wider row, so it is drawn unshifted
                                                                                                        ' from pen + 5.
                                                                                                        For pagokari = 0 To main.Length - 1
                                                                                                            If main.Substring(pagokari, 1) = "√" Then
                                                                                                                som = SRight(main, main.Length - main.IndexOf("√") - 1)
                                                                                                                ' The upper-row √ goes at yy - 12 without Msa, since
                                                                                                                ' this row sets the pair's width.
                                                                                                                g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, yy - 12)
                                                                                                                GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                OtokarabuT = GyouhabadoT
                                                                                                                matuei = mojinagasa(som)
                                                                                                                reizouka = True
                                                                                                            Else
                                                                                                                If main.Substring(pagokari, 1) = "&" Then
                                                                                                                    If False = Hajimari3 Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, GyouhabadoT, yy - 12)
                                                                                                                        tugi = main.Substring(pagokari)
                                                                                                                        GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                        mae = GyouhabadoT
                                                                                                                        tugi = SRight(tugi, tugi.Length - 1)
                                                                                                                        Hajimari3 = True
                                                                                                                        tugi = SLeft(tugi, tugi.IndexOf("&"))
                                                                                                                        onaji = mojinagasa(tugi)
                                                                                                                    Else
                                                                                                                        ' The "&" bar in the wider upper row uses mae as is,
                                                                                                                        ' 1 px below the row top at yy - 11.
                                                                                                                        g.DrawLine(pen1b, mae, yy - 11, mae + onaji + 5, yy - 11)
                                                                                                                        Hajimari3 = False
                                                                                                                    End If
                                                                                                                Else
                                                                                                                    If main.Substring(pagokari, 1) = "Æ" Then
                                                                                                                        '＋と−
                                                                                                                        g.DrawString("+", fnt, Brushes.Black, GyouhabadoT, yy - 14)
                                                                                                                        ' This branch uses the same Æ offsets as the other
                                                                                                                        ' two-row branch, yy - 14 and yy - 4, but without
                                                                                                                        ' the Msa shift.
                                                                                                                        g.DrawString("-", fnt, Brushes.Black, GyouhabadoT, yy - 4)
                                                                                                                        GyouhabadoT = GyouhabadoT + 14
                                                                                                                    Else
                                                                                                                        If main.Substring(pagokari, 1) = "^" Then
                                                                                                                            '２乗と3乗。上付き。左に付く
                                                                                                                            g.DrawString("2", fntt, Brushes.Black, GyouhabadoT + 4, yy - 12)
                                                                                                                            GyouhabadoT = GyouhabadoT + 10
                                                                                                                        Else
                                                                                                                            If main.Substring(pagokari, 1) = "~" Then
                                                                                                                                '２乗と3乗。上付き。左に付く
                                                                                                                                g.DrawString("3", fntt, Brushes.Black, GyouhabadoT + 4, yy - 12)
                                                                                                                                GyouhabadoT = GyouhabadoT + 10
                                                                                                                            Else
                                                                                                                                If main.Substring(pagokari, 1) >= "a" And main.Substring(pagokari, 1) <= "z" Then

                                                                                                                                    ' Upper-row letters go to yy - 17 (yy - 12 - 5)
                                                                                                                                    ' here, 2 px higher than the yy - 15 used when the
                                                                                                                                    ' upper row is the narrower one.
                                                                                                                                    g.DrawString(main.Substring(pagokari, 1), fntcc, Brushes.Black, GyouhabadoT, yy - 12 - 5)
                                                                                                                                    If main.Substring(pagokari, 1) = "m" Or main.Substring(pagokari, 1) = "w" Then
                                                                                                                                        GyouhabadoT = GyouhabadoT + 22
                                                                                                                                    Else
                                                                                                                                        GyouhabadoT = GyouhabadoT + 15
                                                                                                                                    End If

                                                                                                                                Else

                                                                                                                                    ' Other upper-row characters sit at yy - 12 with the
                                                                                                                                    ' LenB-based 14 or 28 px step.
                                                                                                                                    g.DrawString(main.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT, yy - 12)
                                                                                                                                    If LenB(main.Substring(pagokari, 1)) = 2 Then
                                                                                                                                        GyouhabadoT = GyouhabadoT + 28
                                                                                                                                    Else
                                                                                                                                        GyouhabadoT = GyouhabadoT + 14
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next

                                                                                                        If reizouka = True Then
                                                                                                            ' The radical bar over som is drawn unshifted, at yy
                                                                                                            ' - 11, running matuei + 5 px from the radicand
                                                                                                            ' start.
                                                                                                            g.DrawLine(pen1b, OtokarabuT, yy - 11, OtokarabuT + matuei + 5, yy - 11)
                                                                                                            reizouka = False
                                                                                                        End If

                                                                                                        ' The narrower lower row restarts at pen + 5 and
                                                                                                        ' every draw in it adds Msa. GyouhabadoT stays
                                                                                                        ' unshifted, so positions taken from it, such as mae
                                                                                                        ' and OtokarabuT2, get Msa added only when their
                                                                                                        ' bars are drawn.
                                                                                                        GyouhabadoT = Mozikosuu + xx + 5

                                                                                                        For pagokari = 0 To sub_.Length - 1
                                                                                                            If sub_.Substring(pagokari, 1) = "√" Then
                                                                                                                ' The lower-row √ goes at yy + 15 plus Msa. The
                                                                                                                ' onaji measured next starts at the sign itself, as
                                                                                                                ' in the other branch.
                                                                                                                g.DrawString(sub_.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 8)
                                                                                                                GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                OtokarabuT2 = GyouhabadoT
                                                                                                                tugi = sub_.Substring(sub_.IndexOf("√"))
                                                                                                                onaji = mojinagasa(tugi)
                                                                                                                Tugihajimari3 = True
                                                                                                            Else
                                                                                                                If sub_.Substring(pagokari, 1) = "&" Then
                                                                                                                    If False = Hajimari3 Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 8)
                                                                                                                        tugi = sub_.Substring(pagokari)
                                                                                                                        GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                        mae = GyouhabadoT
                                                                                                                        tugi = SRight(tugi, tugi.Length - 1)
                                                                                                                        Hajimari3 = True
                                                                                                                        tugi = SLeft(tugi, tugi.IndexOf("&"))
                                                                                                                        onaji = mojinagasa(tugi)
                                                                                                                    Else
                                                                                                                        ' The lower-row "&" bar moves with the Msa-shifted
                                                                                                                        ' row.
                                                                                                                        g.DrawLine(pen1b, mae + Msa, 25 + yy - 9, mae + onaji + 5 + Msa, 25 + yy - 9)
                                                                                                                        Hajimari3 = False
                                                                                                                    End If
                                                                                                                Else
                                                                                                                    If sub_.Substring(pagokari, 1) >= "a" And sub_.Substring(pagokari, 1) <= "z" Then
                                                                                                                        ' Lower-row letters sit at yy + 8, moved right by
                                                                                                                        ' Msa.
                                                                                                                        g.DrawString(sub_.Substring(pagokari, 1), fntcc, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 12 - 5 + 2)
                                                                                                                        If sub_.Substring(pagokari, 1) = "m" Or sub_.Substring(pagokari, 1) = "w" Then
                                                                                                                            GyouhabadoT = GyouhabadoT + 22
                                                                                                                        Else
                                                                                                                            GyouhabadoT = GyouhabadoT + 15
                                                                                                                        End If

                                                                                                                    Else
                                                                                                                        If sub_.Substring(pagokari, 1) = "^" Then
                                                                                                                            'ただ単に2乗と変換するだけ
                                                                                                                            g.DrawString("2", fntt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 12 + 2)
                                                                                                                            GyouhabadoT = GyouhabadoT + 10
                                                                                                                        Else
                                                                                                                            If sub_.Substring(pagokari, 1) = "~" Then
                                                                                                                                g.DrawString("3", fntt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 12 + 2)
                                                                                                                                GyouhabadoT = GyouhabadoT + 10
                                                                                                                            Else
                                                                                                                                If sub_.Substring(pagokari, 1) = "ß" Then
                                                                                                                                    g.DrawString("√", fnt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 8)
                                                                                                                                    Tugihajimari = True
                                                                                                                                    GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                                    ' The fixed 18 px bar starts where the shifted √
                                                                                                                                    ' ends, so both ends carry Msa.
                                                                                                                                    g.DrawLine(pen1b, GyouhabadoT + Msa, 25 + yy - 9, GyouhabadoT + 18 + Msa, 25 + yy - 9)
                                                                                                                                Else
                                                                                                                                    If sub_.Substring(pagokari, 1) = "á" Then
                                                                                                                                        g.DrawString("√", fnt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 8)
                                                                                                                                        GyouhabadoT = GyouhabadoT + 15 + 2
                                                                                                                                        Tugihajimari = True
                                                                                                                                        g.DrawLine(pen1b, GyouhabadoT + Msa, 25 + yy - 9, GyouhabadoT + 33 + Msa, 25 + yy - 9)
                                                                                                                                    Else
                                                                                                                                        If False = Tugihajimari Then
                                                                                                                                            ' Plain lower-row characters sit at yy + 11, shifted
                                                                                                                                            ' by Msa. The LenB step gives 14 or 28 px.
                                                                                                                                            g.DrawString(sub_.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 12)
                                                                                                                                            If LenB(sub_.Substring(pagokari, 1)) = 2 Then
                                                                                                                                                GyouhabadoT = GyouhabadoT + 28
                                                                                                                                            Else
                                                                                                                                                GyouhabadoT = GyouhabadoT + 14
                                                                                                                                            End If
                                                                                                                                        Else
                                                                                                                                            g.DrawString(sub_.Substring(pagokari, 1), fnt, Brushes.Black, GyouhabadoT + Msa, 23 + yy - 8)
                                                                                                                                            If LenB(sub_.Substring(pagokari, 1)) = 2 Then
                                                                                                                                                GyouhabadoT = GyouhabadoT + 28
                                                                                                                                            Else
                                                                                                                                                GyouhabadoT = GyouhabadoT + 14
                                                                                                                                            End If
                                                                                                                                        End If
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        If Tugihajimari3 = True Then
                                                                                                            ' The radical bar over the lower-row root also moves
                                                                                                            ' by Msa and runs onaji - 5 px from the radicand
                                                                                                            ' start.
                                                                                                            g.DrawLine(pen1b, OtokarabuT2 + Msa, 25 + yy - 9, OtokarabuT2 + onaji - 5 + Msa, 25 + yy - 9)
                                                                                                            Tugihajimari3 = False
                                                                                                            ' Same widths as the other branch, but taken from
                                                                                                            ' mainWidth.
                                                                                                            g.DrawLine(pen1b, xx + Mozikosuu + 5, 25 + yy - 12, xx + Mozikosuu + mainWidth + 13 + 5, 25 + yy - 12)
                                                                                                            Mozikosuu = Mozikosuu + mainWidth + 7 + 5 + 5
                                                                                                        Else
                                                                                                            g.DrawLine(pen1b, xx + Mozikosuu + 5, 25 + yy - 12, xx + Mozikosuu + mainWidth + 13, 25 + yy - 12)
                                                                                                            ' The pen moves mainWidth + 12 after the gap, or
                                                                                                            ' mainWidth + 17 with a lower-row "√", matching the
                                                                                                            ' other branch with the roles of the rows swapped.
                                                                                                            Mozikosuu = Mozikosuu + mainWidth + 7 + 5
                                                                                                        End If

                                                                                                        ' Counts main's characters plus one.
                                                                                                        LineMozikosuu = LineMozikosuu + main.ToString.Length + 1
                                                                                                    End If
                                                                                                End If

                                                                                            Else
                                                                                                ' Every character not caught above is drawn here
                                                                                                ' with font fnt at the line's height, including the
                                                                                                ' pad spaces that end each call.
                                                                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + Mozikosuu, yy)
                                                                                                ' Characters whose length equals LenB advance 14 px
                                                                                                ' and count 1. The rest count 2 and advance 28 px,
                                                                                                ' except "°", which advances 12.
                                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                    Mozikosuu = Mozikosuu + 14
                                                                                                    LineMozikosuu = LineMozikosuu + 1
                                                                                                Else
                                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                                        Mozikosuu = Mozikosuu + 12
                                                                                                    Else
                                                                                                        Mozikosuu = Mozikosuu + 28
                                                                                                    End If
                                                                                                    LineMozikosuu = LineMozikosuu + 2
                                                                                                End If
                                                                                            End If
                                                                                            If sore = True Then
                                                                                                ' Overbar at yy - 12, the same top as the stretched
                                                                                                ' √ tile.
                                                                                                g.DrawLine(pen1b, RutoKaishi, yy - 12, Mozikosuu + xx, yy - 12)
                                                                                                sore = False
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
            ' su is the line length in full-width characters. LineMozikosuu counts half-width
            ' units, so the limit is su * 2 units or 27 px per full-width character. With su = 15,
            ' a line breaks at 30 units or once the pen passes 405 px. The test runs after every
            ' pass, pad spaces included, because they advance the pen too.
            If LineMozikosuu >= su * 2 Or Mozikosuu > 27 * su Then
                ' Mid(st, 2, 1) is the next character, because the current one is only removed at
                ' the bottom of the loop. A following 。，,｡ is drawn at the end of this line, so no
                ' line starts with it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The pulled-up mark goes at the current pen on the old line's y. Neither
                    ' counter changes for it, because both are reset just below.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + Mozikosuu, yy)
                    ' The added space and the removal of the current character leave the
                    ' punctuation first in st. The loop's Remove then drops it, so st stays long
                    ' enough for the remaining passes.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                soe = Mozikosuu
                ' The counters reset only after a pass ends over the limit, and a "$", "@", "¢",
                ' "&" or pair span is drawn whole in one pass. So a line can run past 27 * su px
                ' before it wraps. With su = 15, plain half-width text wraps after 29 characters,
                ' at 406 px.
                LineMozikosuu = 0
                ' Moves down one line pitch; yy keeps the 12 px shift made at the start.
                yy = yy + syokikaiO
                ' The new line starts back at xx.
                Mozikosuu = 0
            End If
            ' The wrap test above reads the next character as Mid(st, 2, 1), so this Remove must
            ' stay last in the pass. If it ran earlier, the test would look one character further
            ' ahead.
            st = st.Remove(0, 1)

        Next
        ' This is reached only when the loop finishes. The empty-string exit frees the two objects
        ' itself.
        g2.Dispose()
        bmpBuff.Dispose()
    End Sub
End Class
