' Draws a run of marked-up mathematical text onto g3, wrapping it onto new lines, and also holds a
' least-common-multiple helper. Gyou23 walks the string by looking at its first character and
' removing one character per pass. A single marker character draws one glyph, such as a raised
' digit, a plus-minus sign or a stretched bracket. A paired marker ($, &, @, ¢, #) swallows
' everything up to its closing twin and draws it as one unit: a plain group, a root with an
' overline, an arc-topped group or a stacked fraction. Two counters, a pixel offset and a
' half-width count, track the current line, and passing either limit derived from su moves drawing
' down by a fixed line height; Smallbai finds a least common multiple through a trial-division
' common divisor.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st starting at xx, yy, with su as the line width. k counts half-width units, so a line
    ''' ends after su * 2 of them, or once the pixel offset passes 27 * su. The For bound is read
    ''' once, so the number of passes equals st's length on entry, even though the body shortens and
    ''' re-pads st. Units that consume several characters append spaces so st never runs empty
    ''' before the last pass; leftover passes handle those spaces. A paired marker with no closing
    ''' twin makes IndexOf return -1, and VB.Left then raises an ArgumentException.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' Horizontal pixel offset from xx on the current line. Each drawn unit adds its own
        ' advance width, and a wrap resets it to 0.
        Dim i As Integer
        ' Width count for the current line in half-width units. Most glyphs add 1, the default
        ' branch adds 2 for characters whose Length differs from LenB, and groups add their
        ' character count.
        Dim k As Integer
        ' Vertical step in pixels between wrapped lines; it is added to yy at each wrap.
        Dim gyou As Integer
        ' Index of a group's closing marker, or of '/' inside a fraction, in the already shortened
        ' st.
        Dim N As Integer
        ' Contents of the current group; inside a fraction, the numerator.
        Dim sstr As String
        ' String of padding spaces for most groups; inside a fraction, the denominator.
        Dim sstr2 As String
        Dim bb As Integer
        ' Drop flag for fraction denominators: while True, plain denominator characters sit 4
        ' pixels lower. Þ sets it, Ý clears it, and a ß or á inside a denominator also sets it.
        ' Only Ý and the start of a call clear it, so it carries into later fractions and wrapped
        ' lines.
        Dim bk As Boolean
        ' Pixel offset where the radicand of an & group starts; it is the left end of that group's
        ' overline.
        Dim minusname2end As Integer
        ' Absolute x where a numerator's root overline stops early, set at a '+' or '-' that
        ' follows a root. 0 means no such sign was seen.
        Dim minusnameline As Integer
        ' Centering shift for the shorter part of a fraction: 7 pixels per character of length
        ' difference, about half the 14-pixel step each character takes.
        Dim DF As Integer
        ' Absolute x of the next numerator character.
        Dim L1 As Integer
        ' Absolute x where a numerator root's overline begins.
        Dim L2 As Integer
        ' Absolute x 5 pixels past the numerator, the default right end of its root overline.
        Dim L3 As Integer
        ' Extra 2-pixel shift for the denominator once the numerator contains a root; only the
        ' wide-numerator branch adds it.
        Dim L4 As Integer
        ' Set to 6 once the numerator contains '√', otherwise 0. In the wide-numerator branch it
        ' also lengthens the fraction bar and the advance by 6.
        Dim sqr As Integer
        ' Base length of the fraction bar, derived from the character count of the longer part.
        Dim landline As Integer
        ' Scratch bitmap for the tall brackets. Each bracket is drawn into it, then stretched to
        ' twice the height on g3.
        Dim bmp As Bitmap
        Dim gg As Graphics
        bmp = New Bitmap(50, 100)
        ' gg draws into bmp; both are disposed after the loop.
        gg = Graphics.FromImage(bmp)
        gyou = 40
        ' Moves the working baseline 12 pixels down, so glyphs drawn at yy - 12 (raised digits,
        ' numerators, stretched brackets) start at the caller's yy.
        yy = 12 + yy
        i = 0
        k = 0
        ' The denominator drop starts off for each call.
        bk = False
        ' Each pass handles st's first character, then the Remove at the end of the body drops it.
        For ii As Integer = 1 To st.Length
            '文字列の最後までループする
            If VB.Left(st, 1) = "Þ" Then
                ' Þ and Ý only switch bk. They draw nothing and leave i and k unchanged.
                bk = True
            Else
                If VB.Left(st, 1) = "Ý" Then
                    bk = False
                Else
                    '"数字"ではないアルファベット小文字の場合
                    If VB.Left(st, 1) >= "a" And VB.Left(st, ii) < "{" Then
                        ' Lowercase letters are drawn in fntcc, 4 pixels higher than plain text.
                        ' The range test runs from 'a' up to '{', the code point just after 'z'. m
                        ' and w advance 22 pixels; other letters advance 15.
                        g3.DrawString(VB.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                        If VB.Left(st, 1) = "m" Or VB.Left(st, 1) = "w" Then
                            i = i + 22
                        Else
                            i = i + 15
                        End If
                        k = k + 1
                    Else
                        '特殊文字＄の場合
                        If VB.Left(st, 1) = "$" Then
                            ' Text between two $ signs is drawn in fnti as one string. Removing
                            ' the opening $ and appending spaces, then removing the contents and
                            ' appending length + 2 spaces, leaves st starting at the closing $,
                            ' which the end of the pass drops. Example: "$ab$x" gives sstr = "ab"
                            ' and st = "$x" followed by seven spaces.
                            st = st.Remove(0, 1) & "   "
                            '文字列の操作
                            '"$"のindexを取り出す
                            N = st.IndexOf("$")
                            ' sstr is the text before the closing $. An empty pair "$$" gives N =
                            ' 0 and an empty sstr, which draws nothing and advances 0.
                            sstr = VB.Left(st, N)
                            sstr2 = ""
                            For a As Integer = 1 To sstr.Length + 2
                                sstr2 = sstr2 & " "
                            Next
                            st = st.Remove(0, N) & sstr2
                            g3.DrawString(sstr, fnti, Brushes.Black, xx + i + 3, yy)
                            ' 32 pixels and 1 count per character. Example: "ab" adds 64 to i and
                            ' 2 to k.
                            i = i + sstr.Length * 32
                            k = k + sstr.Length
                        Else
                            '特殊文字Ｒの場合
                            If VB.Left(st, 1) = "Ò" Then
                                ' Ò draws a '2' in fntt raised 12 pixels as an exponent, advancing
                                ' 12 pixels and counting 1.
                                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                i = i + 12
                                k = k + 1
                            Else
                                '特殊文字Ｒの場合
                                If VB.Left(st, 1) = "Ó" Then
                                    ' Ó is the same as Ò, with a raised '3'.
                                    g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                    i = i + 12
                                    k = k + 1
                                Else
                                    If VB.Left(st, 1) = "~" Then
                                        ' ~ and ¡ draw a '3' or '4' in fntt at text height rather
                                        ' than raised, with the same 12-pixel advance.
                                        g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                                        i = i + 12
                                        k = k + 1
                                    Else
                                        If VB.Left(st, 1) = "¡" Then
                                            g3.DrawString("4", fntt, Brushes.Black, xx + i + 3, yy)
                                            i = i + 12
                                            k = k + 1
                                        Else
                                            If VB.Left(st, 1) = "Í" Then
                                                ' Tall bracket. Clear the top 50x35 of the scratch
                                                ' bitmap to white and draw the glyph there, shifted
                                                ' 7 pixels left (4 for closing brackets). Then draw
                                                ' the 50x100 bitmap into a 50x200 box starting 12
                                                ' pixels above the baseline, so the glyph appears
                                                ' twice as tall. The white block becomes 50x70 on g3
                                                ' and covers whatever was drawn there before; later
                                                ' glyphs draw over it.
                                                gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                gg.DrawString("(", fnt, Brushes.Black, 0 - 7, 0)
                                                g3.DrawImage(bmp, xx + i + 5, yy - 12, 50, 200)
                                                ' Opening brackets advance 11 pixels.
                                                i = i + 11
                                                k = k + 1
                                            Else
                                                If VB.Left(st, 1) = "Ì" Then
                                                    gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    gg.DrawString(")", fnt, Brushes.Black, 0 - 4, 0)
                                                    ' Closing brackets are placed 2 pixels further left
                                                    ' than opening ones.
                                                    g3.DrawImage(bmp, xx + i + 3, yy - 12, 50, 200)
                                                    ' 14 - 5 + 3 = 12 pixels.
                                                    i = i + 14 - 5 + 3

                                                    k = k + 1
                                                Else
                                                    If VB.Left(st, 1) = "Ú" Then
                                                        ' Braces use the same bitmap stretch as the
                                                        ' parentheses above.
                                                        gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        gg.DrawString("{", fnt, Brushes.Black, 0 - 7, 0)
                                                        g3.DrawImage(bmp, xx + i + 5, yy - 12, 50, 200)
                                                        i = i + 11
                                                        k = k + 1
                                                    Else
                                                        If VB.Left(st, 1) = "Ù" Then
                                                            gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            gg.DrawString("}", fnt, Brushes.Black, 0 - 4, 0)
                                                            g3.DrawImage(bmp, xx + i + 3, yy - 12, 50, 200)
                                                            i = i + 14 - 5 + 3
                                                            k = k + 1

                                                        Else
                                                            If VB.Left(st, 1) = "&" Then
                                                                ' An & group becomes a radicand under '√'. The same
                                                                ' remove-and-pad steps as the $ group leave st at
                                                                ' the closing &.
                                                                st = st.Remove(0, 1) & "   "
                                                                '文字列の操作
                                                                N = st.IndexOf("&")
                                                                sstr = VB.Left(st, N)
                                                                sstr2 = ""
                                                                For a As Integer = 1 To sstr.Length + 2
                                                                    sstr2 = sstr2 & " "
                                                                Next
                                                                st = st.Remove(0, N) & sstr2
                                                                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)

                                                                ' The root sign takes 22 pixels; the overline then
                                                                ' starts where the radicand starts.
                                                                i = i + 22
                                                                minusname2end = i
                                                                ' Radicand characters are drawn one at a time from
                                                                ' the front of sstr. Lowercase takes 15 or 22
                                                                ' pixels, '^' becomes a '2' at text height for 12,
                                                                ' characters from '(' to '9' take 14, and all others
                                                                ' take 28.
                                                                For a As Integer = 1 To sstr.Length
                                                                    If VB.Left(sstr, 1) >= "a" And VB.Left(sstr, ii) < "{" Then
                                                                        g3.DrawString(VB.Left(sstr, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                                                                        If VB.Left(sstr, 1) = "m" Or VB.Left(sstr, 1) = "w" Then
                                                                            i = i + 22
                                                                        Else
                                                                            i = i + 15
                                                                        End If
                                                                        k = k + 1
                                                                    Else
                                                                        If VB.Left(sstr, 1) = "^" Then
                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                                                                            i = i + 12
                                                                            k = k + 1
                                                                        Else
                                                                            g3.DrawString(VB.Left(sstr, 1), fnt, Brushes.Black, xx + i, yy)

                                                                            '記号のときのスペース幅
                                                                            If VB.Left(sstr, 1) >= "(" And VB.Left(sstr, ii) < ":" Then
                                                                                ' '(' through '9' covers digits, brackets,
                                                                                ' arithmetic signs, comma, period and slash.
                                                                                i = i + 14
                                                                                k = k + 1
                                                                            Else
                                                                                i = i + 28
                                                                                k = k + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' Drops the drawn character so VB.Left sees the next
                                                                    ' one.
                                                                    sstr = sstr.Remove(0, 1)
                                                                Next
                                                                ' The overline sits at yy + 1, near the top of the
                                                                ' text box that DrawString starts at yy, and runs
                                                                ' from the radicand's start to the current offset.
                                                                ' Example: radicand "12" with i = 0 puts the root at
                                                                ' 3 and the overline from 22 to 50.
                                                                g3.DrawLine(pen1b, xx + minusname2end, yy + 1, xx + i, yy + 1)

                                                            Else
                                                                If VB.Left(st, 1) = "@" Then
                                                                    ' An @ group is drawn as one fnt string, advancing
                                                                    ' 16 pixels and counting 1 per character.
                                                                    st = st.Remove(0, 1) & "   "
                                                                    '文字列の操作
                                                                    N = st.IndexOf("@")
                                                                    sstr = VB.Left(st, N)
                                                                    sstr2 = ""
                                                                    For a As Integer = 1 To sstr.Length + 2
                                                                        sstr2 = sstr2 & " "
                                                                    Next
                                                                    st = st.Remove(0, N) & sstr2
                                                                    ' Drawn at text height, 3 pixels right of the
                                                                    ' current offset, as in the other groups.
                                                                    g3.DrawString(sstr, fnt, Brushes.Black, xx + i + 3, yy)

                                                                    i = i + sstr.Length * 16
                                                                    k = k + sstr.Length
                                                                Else
                                                                    If VB.Left(st, 1) = "¢" Then
                                                                        ' A ¢ group is drawn like an @ group, with an arc
                                                                        ' over the contents.
                                                                        st = st.Remove(0, 1) & "   "
                                                                        '文字列の操作
                                                                        N = st.IndexOf("¢")
                                                                        sstr = VB.Left(st, N)
                                                                        sstr2 = ""
                                                                        For a As Integer = 1 To sstr.Length + 2
                                                                            sstr2 = sstr2 & " "
                                                                        Next
                                                                        st = st.Remove(0, N) & sstr2

                                                                        g3.DrawString(sstr, fnt, Brushes.Black, xx + i + 3, yy)
                                                                        If sstr.Length = 2 Then
                                                                            ' The arc spans 185° to 355°, the upper half of a
                                                                            ' 10-pixel-high ellipse, because GDI+ angles run
                                                                            ' clockwise from the x-axis. It is 24 pixels wide
                                                                            ' for two characters and 36 for any other length.
                                                                            g3.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)

                                                                        Else

                                                                            g3.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If


                                                                        ' 16 pixels per character, the same as the @ group.
                                                                        i = i + sstr.Length * 16
                                                                        k = k + sstr.Length
                                                                    Else
                                                                        '特殊文字Ｐの場合
                                                                        If VB.Left(st, 1) = "Æ" Then
                                                                            ' Æ is a plus-minus sign built from a '+' 2 pixels
                                                                            ' up and a '-' 8 pixels down, 17 pixels wide.
                                                                            g3.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                                                                            g3.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                                                                            i = i + 17
                                                                            k = k + 1

                                                                        Else
                                                                            If VB.Left(st, 1) = "^" Then
                                                                                ' A '^' outside a group becomes a '2' at text
                                                                                ' height, not raised.
                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)

                                                                                i = i + 12
                                                                                k = k + 1
                                                                            Else
                                                                                '特殊文字Ｒの場合
                                                                                If VB.Left(st, 1) = "Ò" Then
                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                                                                    i = i + 12
                                                                                    k = k + 1
                                                                                Else
                                                                                    '特殊文字Ｒの場合
                                                                                    If VB.Left(st, 1) = "Ó" Then
                                                                                        g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                                                                        i = i + 12
                                                                                        k = k + 1
                                                                                    Else

                                                                                        '＊＊＊＊＊Part 5 分数計算＊＊＊＊
                                                                                        If VB.Left(st, 1) = "#" Then
                                                                                            ' A # group is a fraction written "#num/den#".
                                                                                            ' Removing '#', splitting at '/' and cutting up to
                                                                                            ' the closing '#' fills sstr with the numerator and
                                                                                            ' sstr2 with the denominator. st is left at the
                                                                                            ' closing '#'. The long space strings keep st long
                                                                                            ' enough for the remaining passes.
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            '文字列の操作
                                                                                            '"/"のindexを取り出す
                                                                                            N = st.IndexOf("/")
                                                                                            sstr = VB.Left(st, N)
                                                                                            st = st.Remove(0, N + 1) & "                                       　  "
                                                                                            N = st.IndexOf("#")
                                                                                            sstr2 = VB.Left(st, N)
                                                                                            st = st.Remove(0, N) & "                                    　 "
                                                                                            ' A 2-pixel gap comes before every form of the
                                                                                            ' fraction.
                                                                                            i = i + 2
                                                                                            ' A numerator of exactly "0" prints a single 0
                                                                                            ' whatever the denominator, and skips the bar.
                                                                                            If sstr = "0" Then
                                                                                                g3.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                                                                                                i = i + 15
                                                                                                k = k + 1
                                                                                            Else
                                                                                                ' A denominator of exactly "1" prints the numerator
                                                                                                ' inline at 15 pixels per character, with no bar.
                                                                                                If sstr2 = "1" Then
                                                                                                    g3.DrawString(sstr, fnt, Brushes.Black, xx + i, yy)
                                                                                                    i = i + sstr.Length * 15
                                                                                                    k = k + sstr.ToString.Length
                                                                                                Else
                                                                                                    If sstr.ToString.Length < sstr2.ToString.Length Then
                                                                                                        '  分数幅算出
                                                                                                        '分子と　分母の差を求め　差に７を掛ける
                                                                                                        ' sstr.ToString.Length = 分子の文字数
                                                                                                        ' sstr2.ToString.Length = 分母の文字数
                                                                                                        DF = (sstr2.ToString.Length - sstr.ToString.Length) * 7
                                                                                                        ' Numerator shorter than denominator: the
                                                                                                        ' denominator starts at the left edge and the
                                                                                                        ' numerator is shifted right by DF. Example:
                                                                                                        ' "#1/23#" gives DF = (2 - 1) * 7 = 7, so the '1'
                                                                                                        ' starts at xx + i + 12.
                                                                                                        L1 = xx + i + 5
                                                                                                        sqr = 0
                                                                                                        L2 = 0
                                                                                                        L3 = 0
                                                                                                        L4 = 0
                                                                                                        minusnameline = 0
                                                                                                        ' Numerator characters go 12 pixels above the
                                                                                                        ' baseline; lowercase goes 15 above and the '2' for
                                                                                                        ' '^' 10 above. L1 steps 14 per character, 17 for
                                                                                                        ' '√' and 10 for '^'.
                                                                                                        For kk As Integer = 0 To sstr.Length - 1


                                                                                                            If sstr.Substring(kk, 1) = "√" Then
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, L1 + DF, yy - 12)
                                                                                                                ' L2 is where a root's overline starts. sqr = 6
                                                                                                                ' records that the numerator holds a root.
                                                                                                                L2 = L1 + DF + 15 + 5
                                                                                                                ' '√' advances 17 while L2 sits 20 past it, so the
                                                                                                                ' overline begins 3 pixels into the next character.
                                                                                                                L1 = L1 + 15 + 2
                                                                                                                sqr = 6
                                                                                                                ' L4 is set here too, but only the wide-numerator
                                                                                                                ' branch adds it to the denominator position.
                                                                                                                L4 = 2

                                                                                                                '特殊文字Ｐの場合


                                                                                                            Else
                                                                                                                If sstr.Substring(kk, 1) = "Æ" Then
                                                                                                                    ' The numerator's plus-minus stacks '+' 2 pixels
                                                                                                                    ' above and '-' 8 pixels below the numerator row.
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, L1 + DF, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, L1 + DF, yy - 4)
                                                                                                                    L1 = L1 + 14
                                                                                                                Else
                                                                                                                    If VB.Left(sstr.Substring(kk, 1), 1) = "^" Then
                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, L1 + DF + 4, yy - 12 + 2)
                                                                                                                        L1 = L1 + 10

                                                                                                                    Else

                                                                                                                        If sstr.Substring(kk, 1) >= "a" And sstr.Substring(kk, 1) <= "z" Then
                                                                                                                            g3.DrawString(sstr.Substring(kk, 1), fntcc, Brushes.Black, L1 + DF, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(sstr.Substring(kk, 1), fnt, Brushes.Black, L1 + DF, yy - 12)
                                                                                                                        End If

                                                                                                                        L1 = L1 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a root, a '+' or '-' ends the overline.
                                                                                                            ' minusnameline is set to 5 pixels past that sign's
                                                                                                            ' left edge, because L1 has already moved 14 past
                                                                                                            ' it. A later sign overwrites it, so the last such
                                                                                                            ' sign decides.
                                                                                                            If sqr = 6 Then
                                                                                                                If sstr.Substring(kk, 1) = "+" Or sstr.Substring(kk, 1) = "-" Then
                                                                                                                    minusnameline = L1 + DF + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline is drawn 11 pixels above the
                                                                                                        ' baseline, from L2 to L3, or to minusnameline when
                                                                                                        ' a sign set it before L3.
                                                                                                        If sqr = 6 Then
                                                                                                            L3 = L1 + DF + 5
                                                                                                            If L3 > minusnameline And minusnameline > 0 Then
                                                                                                                g3.DrawLine(pen1b, L2, yy - 11, minusnameline, yy - 11)
                                                                                                            Else
                                                                                                                g3.DrawLine(pen1b, L2, yy - 11, L3, yy - 11)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' Denominator characters start at xx + i + 5 and
                                                                                                        ' step 15 pixels each. Plain ones sit at yy + 11, or
                                                                                                        ' yy + 15 while bk is set; lowercase sits at yy + 8,
                                                                                                        ' and '^' becomes a '2' at yy + 13.
                                                                                                        For r As Integer = 0 To sstr2.Length - 1

                                                                                                            If sstr2.Substring(r, 1) >= "a" And sstr2.Substring(r, 1) <= "z" Then
                                                                                                                g3.DrawString(sstr2.Substring(r, 1), fntcc, Brushes.Black, xx + i + 5 + 15 * r, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If sstr2.Substring(r, 1) = "^" Then
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + i + 5 + 15 * r, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If sstr2.Substring(r, 1) = "ß" Then
                                                                                                                        ' første '√'i let  og lange horisontale streker efter
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + 15 * r, 23 + yy - 8)
                                                                                                                        ' Setting bk here makes the rest of this
                                                                                                                        ' denominator, and later ones, drop to the root's
                                                                                                                        ' lower level.
                                                                                                                        bk = True
                                                                                                                        ' The overline runs at yy + 16, starting 25 pixels
                                                                                                                        ' right of the root's x and 10 pixels long.
                                                                                                                        g3.DrawLine(pen1b, xx + i + 15 + 15 * (r + 1), 25 + yy - 9, xx + i + 15 + 15 * (r + 1) + 10, 25 + yy - 9)


                                                                                                                    Else
                                                                                                                        If sstr2.Substring(r, 1) = "á" Then
                                                                                                                            ' første '√'in tegnes i let  og lange horisontale streker efter dette
                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + 15 * r, 23 + yy - 8)
                                                                                                                            bk = True
                                                                                                                            ' á is identical to ß, but with a 25-pixel overline.
                                                                                                                            g3.DrawLine(pen1b, xx + i + 15 + 15 * (r + 1), 25 + yy - 9, xx + i + 15 + 15 * (r + 1) + 25, 25 + yy - 9)

                                                                                                                        Else


                                                                                                                            If bk = False Then
                                                                                                                                ' With bk off, plain characters sit at yy + 11; with
                                                                                                                                ' bk on, they sit 4 pixels lower, level with a root
                                                                                                                                ' drawn in the denominator.
                                                                                                                                g3.DrawString(sstr2.Substring(r, 1), fnt, Brushes.Black, xx + i + 5 + 15 * r, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g3.DrawString(sstr2.Substring(r, 1), fnt, Brushes.Black, xx + i + 5 + 15 * r, 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The bar length comes from the denominator: 5 + 13
                                                                                                        ' per character. It is drawn at yy + 13, between the
                                                                                                        ' rows, from xx + i + 5 to xx + i + landline + 13.
                                                                                                        ' Example: a 2-character denominator gives landline
                                                                                                        ' 31 and a bar from i + 5 to i + 44; i then grows by
                                                                                                        ' 43 and k by 3.
                                                                                                        landline = 5 + sstr2.ToString.Length * 13
                                                                                                        g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + landline + 13, 25 + yy - 12)

                                                                                                        i = i + landline + 7 + 5
                                                                                                        ' The bar counts as one extra unit in k.
                                                                                                        k = k + sstr2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Numerator at least as long as the denominator: the
                                                                                                        ' numerator starts at the left and the denominator
                                                                                                        ' is shifted right by DF, plus L4 when the numerator
                                                                                                        ' has a root. Example: "#12/3#" gives DF = (2 - 1) *
                                                                                                        ' 7 = 7.
                                                                                                        DF = (sstr.ToString.Length - sstr2.ToString.Length) * 7

                                                                                                        L1 = xx + i + 5
                                                                                                        sqr = 0
                                                                                                        L2 = 0
                                                                                                        L3 = 0
                                                                                                        L4 = 0
                                                                                                        minusnameline = 0
                                                                                                        ' Same numerator layout as the other branch, but
                                                                                                        ' without DF; the '2' for '^' sits at yy - 12 here.
                                                                                                        For kk As Integer = 0 To sstr.Length - 1

                                                                                                            If sstr.Substring(kk, 1) = "√" Then
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, L1, yy - 12)
                                                                                                                L2 = L1 + 15 + 5
                                                                                                                L1 = L1 + 15 + 2
                                                                                                                sqr = 6
                                                                                                                L4 = 2

                                                                                                                '特殊文字Ｐの場合
                                                                                                            Else
                                                                                                                If sstr.Substring(kk, 1) = "Æ" Then
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, L1, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, L1, yy - 4)
                                                                                                                    L1 = L1 + 14

                                                                                                                Else
                                                                                                                    If sstr.Substring(kk, 1) = "^" Then
                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, L1 + 4, yy - 12)
                                                                                                                        L1 = L1 + 10
                                                                                                                    Else
                                                                                                                        If sstr.Substring(kk, 1) >= "a" And sstr.Substring(kk, 1) <= "z" Then
                                                                                                                            g3.DrawString(sstr.Substring(kk, 1), fntcc, Brushes.Black, L1, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(sstr.Substring(kk, 1), fnt, Brushes.Black, L1, yy - 12)
                                                                                                                        End If
                                                                                                                        L1 = L1 + 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If

                                                                                                            If sqr = 6 Then
                                                                                                                If sstr.Substring(kk, 1) = "+" Or sstr.Substring(kk, 1) = "-" Then
                                                                                                                    ' As in the other branch, this marks 5 pixels past
                                                                                                                    ' the left edge of the last sign after a root.
                                                                                                                    minusnameline = L1 + 5 - 14

                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        'ルート
                                                                                                        If sqr = 6 Then
                                                                                                            ' Example: numerator "√2+1" with L1 starting at 100
                                                                                                            ' puts L2 at 120. The '+' is drawn at 131, so
                                                                                                            ' minusnameline = 136, and the overline runs from
                                                                                                            ' 120 to 136 rather than to L3 = 164.
                                                                                                            L3 = L1 + 5
                                                                                                            If L3 > minusnameline And minusnameline > 0 Then

                                                                                                                g3.DrawLine(pen1b, L2, yy - 11, minusnameline, yy - 11)
                                                                                                            Else
                                                                                                                '2段目の横線
                                                                                                                g3.DrawLine(pen1b, L2, yy - 11, L3, yy - 11)
                                                                                                            End If

                                                                                                        End If
                                                                                                        ' The denominator uses the same glyph rules as the
                                                                                                        ' other branch, shifted right by DF + L4.
                                                                                                        For r As Integer = 0 To sstr2.Length - 1
                                                                                                            If sstr2.Substring(r, 1) >= "a" And sstr2.Substring(r, 1) <= "z" Then
                                                                                                                g3.DrawString(sstr2.Substring(r, 1), fntcc, Brushes.Black, xx + i + 5 + DF + L4 + 15 * r, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If sstr2.Substring(r, 1) = "^" Then
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + i + 5 + DF + L4 + 15 * r, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If sstr2.Substring(r, 1) = "ß" Then
                                                                                                                        ' første '√'i let  og lange horisontale streker efter
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + DF + L4 + 15 * r, 23 + yy - 8)
                                                                                                                        bk = True
                                                                                                                        ' As in the other branch, the overline is 10 pixels
                                                                                                                        ' long, 25 pixels right of the root's x, at yy + 16.
                                                                                                                        g3.DrawLine(pen1b, xx + i + 15 + DF + L4 + 15 * (r + 1), 25 + yy - 9, xx + i + 15 + DF + L4 + 15 * (r + 1) + 10, 25 + yy - 9)


                                                                                                                    Else
                                                                                                                        If sstr2.Substring(r, 1) = "á" Then
                                                                                                                            ' første '√'in tegnes i let  og lange horisontale streker efter dette
                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + DF + L4 + 15 * r, 23 + yy - 8)
                                                                                                                            bk = True
                                                                                                                            ' The á form draws a 25-pixel overline.
                                                                                                                            g3.DrawLine(pen1b, xx + i + 15 + DF + L4 + 15 * (r + 1), 25 + yy - 9, xx + i + 15 + DF + L4 + 15 * (r + 1) + 25, 25 + yy - 9)

                                                                                                                        Else

                                                                                                                            If bk = False Then
                                                                                                                                g3.DrawString(sstr2.Substring(r, 1), fnt, Brushes.Black, xx + i + 5 + DF + L4 + 15 * r, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g3.DrawString(sstr2.Substring(r, 1), fnt, Brushes.Black, xx + i + 5 + DF + L4 + 15 * r, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If

                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The bar length comes from the numerator: 5 + 14
                                                                                                        ' per character. sqr lengthens both the bar and the
                                                                                                        ' advance by 6 when a root is present. Example:
                                                                                                        ' "#12/3#" gives landline 33 and a bar from i + 5 to
                                                                                                        ' i + 40; i grows by 40 and k by 3.
                                                                                                        landline = 5 + sstr.ToString.Length * 14

                                                                                                        g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + landline + 7 + sqr, 25 + yy - 12)

                                                                                                        ' The + 5 and - 5 cancel, so the advance is landline
                                                                                                        ' + 7 + sqr, matching the bar's right end.
                                                                                                        i = i + landline + 7 + 5 + sqr - 5
                                                                                                        k = k + sstr.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            '分数　＃以外の処理は通常処理
                                                                                            g3.DrawString(VB.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                                                                                            ' Any other character is drawn in fnt at text
                                                                                            ' height. When its Length equals LenB, it counts 1
                                                                                            ' and advances 14. Otherwise it counts 2 and
                                                                                            ' advances 28, except '°', which advances only 12
                                                                                            ' but still counts 2.
                                                                                            If VB.Left(st, 1).Length = LenB(VB.Left(st, 1)) Then
                                                                                                i = i + 14
                                                                                                k = k + 1
                                                                                            Else
                                                                                                If VB.Left(st, 1) = "°" Then
                                                                                                    i = i + 12
                                                                                                Else
                                                                                                    i = i + 28
                                                                                                End If
                                                                                                k = k + 2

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

            ' The wrap test runs after each whole unit, so a group or fraction is never split
            ' across lines. Example: su = 20 wraps once k reaches 40 or i exceeds 540 pixels.
            If k >= su * 2 Or i > 27 * su Then
                ' VB.Mid(st, 2, 1) is the character after the current one, which has not been
                ' removed yet. If it is one of these commas or full stops, it is drawn at the end
                ' of this line instead of opening the next.
                If VB.Mid(st, 2, 1) = "。" Or VB.Mid(st, 2, 1) = "，" Or VB.Mid(st, 2, 1) = "," Or VB.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(VB.Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    ' Appending a space and removing one character, together with the Remove at
                    ' the end of the pass, drops both the current character and the punctuation.
                    ' st still shrinks by one overall, as in a normal pass.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If



                bb = i
                ' Starts a new line: resets both counters and moves down by gyou.
                k = 0
                yy = yy + gyou
                i = 0
            End If
            ' Each pass drops one character here. Multi-character units have already shortened st
            ' to their closing marker.
            st = st.Remove(0, 1)
        Next
        ' Releases the scratch bitmap and its Graphics.
        gg.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Least common multiple. ans ends as the largest k that divides both numbers, with k running
    ''' from 1 up to the smaller magnitude or 400, whichever is larger, so
    ''' it is at least 1 and the divisions below are exact. Example: 12 and 18 give ans = 6, then 2
    ''' * 3 * 6 = 36. If aa is 0, every k divides it, ans depends on bb alone, and the result is 0.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim ans As Integer

        '最小公倍数を求める
        For k As Integer = 1 To Math.Max(400, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            ' Both Mod tests run on every pass, since And does not short-circuit; the last k to
            ' pass is kept. With aa = bb = 0 every k passes, so ans ends at 400.
            If (aa Mod k = 0 And bb Mod k = 0) Then
                ans = k

            End If

        Next k

        ' Under Option Strict Off, '/' is floating-point division, and the result is converted
        ' back to Integer on assignment.
        aa = (aa / ans)
        bb = (bb / ans)

        ' (aa / ans) * (bb / ans) * ans equals aa * bb / ans. Signs carry through: -4 and 6 give
        ' ans = 2, then -2 * 3 * 2 = -12.
        Smallbai = aa * bb * ans

    End Function

End Class
