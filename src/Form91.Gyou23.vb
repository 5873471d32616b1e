' Draws a marked-up line of text onto the drawing surface g3 one item at a time, tracking a
' horizontal pen offset and a count of character cells. It wraps to a new row 40 px lower whenever
' either count passes a limit set by su. Plain characters go through fnt and letters a to z
' through fntcc. Single marker characters and delimited segments produce superscripts, tall
' brackets, square roots, arcs, plus-minus signs and stacked fractions. Each pass handles the
' first character of st, or a whole delimited segment, then removes it, so st is eaten from the
' front while the loop count stays fixed. Smallbai is a separate helper that returns the least
' common multiple of two integers.
Imports System

Partial Public Class Form91
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' xx and yy give the top-left of the first row, and st is the marked-up text. su sets the wrap
    ''' limit: a row ends once the cell count reaches su * 2 or the pen passes 27 * su px. For
    ''' example, su = 20 allows 40 cells (20 full-width characters) or 540 px. st and yy are passed
    ''' ByVal, so the trimming and row advances stay inside this call.
    ''' </summary>
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' i6 is the centring shift of a fraction, 7 px for each character by which one part is
        ' longer than the other.
        Dim i6 As Integer
        ' i0 is the index of a closing delimiter found by IndexOf. It is used as the length of the
        ' segment that comes before that delimiter.
        Dim i0 As Integer
        Dim i2 As Integer
        ' i3 is the pen offset in pixels from xx along the current row. Every branch adds the
        ' width of what it drew, and a wrap resets it to 0.
        Dim i3 As Integer

        Dim i8 As Integer
        ' i7 is the row pitch, set once below and added to yy on every wrap.
        Dim i7 As Integer
        ' i9 records where a square-root radicand starts, so its overline can be drawn after the
        ' radicand is laid out.
        Dim i9 As Integer
        Dim i4 As Integer

        ' i5 counts cells on the current row: one for a letter, digit or half-width character, two
        ' for a wide character. A wrap resets it.
        Dim i5 As Integer

        ' str10 and str11 hold the numerator and denominator of a fraction segment, and str12
        ' holds the content of the other delimited segments.
        Dim str10 As String
        Dim str11 As String
        Dim str12 As String

        ' Scratch bitmap for tall brackets. It is 50 x 100 px but is drawn into a 50 x 200 px
        ' area, so each bracket comes out at twice its height. It is reused for every bracket in
        ' the call and disposed at the end.
        Dim Im2 As New Bitmap(50, 50 * 2)
        Dim gIm2 As Graphics = Graphics.FromImage(Im2)

        ' Each wrap adds 40 px to yy, so the second row's baseline sits at the caller's yy + 52.
        i7 = 40

        ' Moving the baseline 12 px down means items drawn at yy - 12 (raised superscripts,
        ' fraction numerators, tall brackets) start at the caller's yy rather than above it.
        yy = 12 + yy

        i3 = 0
        i5 = 0

        ' When True, ordinary denominator characters are drawn at yy + 15 instead of yy + 11,
        ' level with a root drawn in a denominator. Marker characters in st set and clear it. A
        ' root in a denominator also sets it, and it stays set for the rest of the call, including
        ' later fractions and rows.
        Dim ruikei As Boolean
        ' The upper bound is read once, at st's starting length. Segments consume several
        ' characters in one pass, so they append spaces to st. This keeps the front removal at the
        ' end of each pass from running on an empty string. The spare passes at the end draw those
        ' trailing spaces as plain characters.
        For i2 = 1 To st.Length

            ' This marker and the next one only switch ruikei. They draw nothing and leave the pen
            ' and cell count unchanged, but they still use a pass and are removed at the end of
            ' it.
            If Strings.Left(st, 1) = "Þ" Then
                ruikei = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    ruikei = False
                Else
                    ' Letters a to z are drawn in fntcc, 4 px above the baseline. m and w take 22
                    ' px and every other letter 15 px, and each letter counts one cell.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i2) < "{" Then
                        g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i3, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i3 = i3 + 22
                        Else
                            i3 = i3 + 15
                        End If
                        i5 = i5 + 1
                    Else
                        ' Segment form "$text$": the text between the delimiters is drawn as one
                        ' string in fnti. For "$ab$c", st becomes "ab$c   " and i0 = 2, so str12 =
                        ' "ab". st then becomes "$c" plus seven spaces, and the end-of-pass
                        ' removal drops the closing "$". A closing "$" must follow, or IndexOf
                        ' returns -1 and Strings.Left throws on the negative length.
                        If Strings.Left(st, 1) = "$" Then   'gyou1
                            st = st.Remove(0, 1) + "   "
                            i0 = st.IndexOf("$")
                            str12 = Strings.Left(st, i0)
                            Dim str14 As String = ""
                            ' The padding is str12.Length + 2 spaces, one for each character taken
                            ' out along with the delimiters. Together with the three added
                            ' earlier, st gains more than it loses, so the fixed number of passes
                            ' never runs out of text.
                            For i8 = 1 To str12.Length + 2
                                str14 = str14 + " "
                            Next
                            st = st.Remove(0, i0) + str14
                            g3.DrawString(str12, fnti, Brushes.Black, xx + i3 + 3, yy)
                            ' Characters in fnti are counted as 32 px wide and one cell each, so
                            ' the row-width check sees the segment's full width.
                            i3 = i3 + str12.Length * 32
                            i5 = i5 + str12.Length
                        Else
                            ' The raised superscripts are drawn in fntt 12 px above the baseline
                            ' and take 12 px and one cell.
                            If Strings.Left(st, 1) = "Ò" Then   'gyou1
                                g3.DrawString("2", fntt, Brushes.Black, xx + i3 + 3, yy - 12)
                                i3 = i3 + 12
                                i5 = i5 + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then  'gyou1
                                    g3.DrawString("3", fntt, Brushes.Black, xx + i3 + 3, yy - 12)
                                    i3 = i3 + 12
                                    i5 = i5 + 1
                                Else
                                    ' This marker and the next draw a 3 or a 4 in fntt on the
                                    ' baseline row itself, not raised. Each takes 12 px and one
                                    ' cell.
                                    If Strings.Left(st, 1) = "~" Then
                                        g3.DrawString("3", fntt, Brushes.Black, xx + i3 + 3, yy)
                                        i3 = i3 + 12
                                        i5 = i5 + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g3.DrawString("4", fntt, Brushes.Black, xx + i3 + 3, yy)
                                            i3 = i3 + 12
                                            i5 = i5 + 1
                                        Else
                                            ' Tall opening parenthesis: the bitmap's top 35 rows
                                            ' are painted white to clear the last bracket drawn in
                                            ' it. The glyph is drawn 7 px left of the bitmap edge,
                                            ' and the image is then stretched to double height 12
                                            ' px above the baseline. The pen moves only 11 px,
                                            ' less than the 50 px image width.
                                            If Strings.Left(st, 1) = "Í" Then  'gyou1
                                                '５センチ＝３５＊５０ｐｘ
                                                gIm2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                gIm2.DrawString("(", fnt, Brushes.Black, -7, 0)
                                                g3.DrawImage(Im2, xx + i3 + 5, yy - 12, 50, 50 * 4)

                                                i3 = i3 + 11
                                                i5 = i5 + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then  'gyou1
                                                    '５センチ＝３５＊５０ｐｘ
                                                    gIm2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    ' The closing bracket is drawn 4 px left of the
                                                    ' bitmap edge rather than 7 and placed 3 px right of
                                                    ' the pen rather than 5, to sit tighter against what
                                                    ' it closes.
                                                    gIm2.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                    g3.DrawImage(Im2, xx + i3 + 3, yy - 12, 50, 50 * 4)
                                                    ' The advance works out to 12 px, one more than the
                                                    ' opening bracket.
                                                    i3 = i3 + 14 - 5 + 3
                                                    i5 = i5 + 1
                                                Else
                                                    ' Tall braces are handled exactly like the tall
                                                    ' parentheses, with the same bitmap offsets,
                                                    ' placement and advances (11 px opening, 12 px
                                                    ' closing).
                                                    If Strings.Left(st, 1) = "Ú" Then  'gyou1
                                                        '５センチ＝３５＊５０ｐｘ
                                                        gIm2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        gIm2.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                        g3.DrawImage(Im2, xx + i3 + 5, yy - 12, 50, 50 * 4)

                                                        i3 = i3 + 11
                                                        i5 = i5 + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then  'gyou1
                                                            '５センチ＝３５＊５０ｐｘ
                                                            gIm2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            gIm2.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                            g3.DrawImage(Im2, xx + i3 + 3, yy - 12, 50, 50 * 4)
                                                            i3 = i3 + 14 - 5 + 3

                                                            i5 = i5 + 1
                                                        Else
                                                            ' Segment form "&radicand&": a root sign is drawn,
                                                            ' then the radicand one character at a time, then an
                                                            ' overline across the radicand. Parsing and padding
                                                            ' work as in the "$" segment, so a closing "&" must
                                                            ' follow.
                                                            If Strings.Left(st, 1) = "&" Then  'gyou1
                                                                st = st.Remove(0, 1) + "   "
                                                                i0 = st.IndexOf("&")
                                                                str12 = Strings.Left(st, i0)
                                                                Dim str14 As String = ""
                                                                For i8 = 1 To str12.Length + 2
                                                                    str14 = str14 + " "
                                                                Next
                                                                st = st.Remove(0, i0) + str14
                                                                ' The root sign takes 22 px. i9 keeps the pen
                                                                ' position just after it, as the left end of the
                                                                ' overline.
                                                                g3.DrawString("√", fnt, Brushes.Black, xx + i3 + 3, yy)
                                                                i3 = i3 + 22
                                                                i9 = i3
                                                                Dim i10 As Integer
                                                                ' Each pass draws the first character of str12 and
                                                                ' then removes it, so str12 is consumed from the
                                                                ' front in the same way as st.
                                                                For i10 = 1 To str12.Length
                                                                    If Strings.Left(str12, 1) >= "a" And Strings.Left(str12, i2) < "{" Then
                                                                        g3.DrawString(Strings.Left(str12, 1), fntcc, Brushes.Black, xx + i3, yy - 6 + 2)
                                                                        If Strings.Left(str12, 1) = "m" Or Strings.Left(str12, 1) = "w" Then
                                                                            i3 = i3 + 22
                                                                        Else
                                                                            i3 = i3 + 15
                                                                        End If
                                                                        i5 = i5 + 1
                                                                    Else
                                                                        ' Inside a radicand, "^" draws a 2 in fntt on the
                                                                        ' baseline, 12 px wide.
                                                                        If Strings.Left(str12, 1) = "^" Then  'gyou1
                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + i3 + 3, yy)
                                                                            i3 = i3 + 12
                                                                            i5 = i5 + 1
                                                                        Else
                                                                            ' Any other radicand character is drawn in fnt.
                                                                            ' Characters from "(" through "9" in code order
                                                                            ' (brackets, signs, punctuation and digits) take 14
                                                                            ' px, and everything else is treated as wide at 28
                                                                            ' px.
                                                                            g3.DrawString(Strings.Left(str12, 1), fnt, Brushes.Black, xx + i3, yy)
                                                                            If Strings.Left(str12, 1) >= "(" And Strings.Left(str12, i2) < ":" Then
                                                                                i3 = i3 + 14
                                                                                i5 = i5 + 1
                                                                            Else
                                                                                i3 = i3 + 28
                                                                                i5 = i5 + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    str12 = str12.Remove(0, 1)
                                                                Next
                                                                ' The overline runs 1 px below the baseline from the
                                                                ' radicand start to the final pen position. For
                                                                ' "&ab&", the root takes 22 px and the letters 15 px
                                                                ' each, so the line spans 30 px from xx + i9.
                                                                g3.DrawLine(pen1b, xx + i9, yy + 1, xx + i3, yy + 1)
                                                            Else
                                                                ' Segment form "@text@": the text is drawn in fnt as
                                                                ' one string and counted at 16 px and one cell per
                                                                ' character. Parsing and padding match the "$"
                                                                ' segment.
                                                                If Strings.Left(st, 1) = "@" Then  'gyou1
                                                                    st = st.Remove(0, 1) + "   "
                                                                    i0 = st.IndexOf("@")
                                                                    str12 = Strings.Left(st, i0)
                                                                    Dim str14 As String = ""
                                                                    For i8 = 1 To str12.Length + 2
                                                                        str14 = str14 + " "
                                                                    Next
                                                                    st = st.Remove(0, i0) + str14
                                                                    g3.DrawString(str12, fnt, Brushes.Black, xx + i3 + 3, yy)
                                                                    i3 = i3 + str12.Length * 16
                                                                    i5 = i5 + str12.Length
                                                                Else
                                                                    ' Segment form "¢text¢": the text is drawn in fnt
                                                                    ' with an arc above it. The arc starts at 185
                                                                    ' degrees and sweeps 170, which in GDI+'s clockwise,
                                                                    ' y-down angles is the upper half of a 10 px high
                                                                    ' ellipse. The ellipse is 24 px wide for two
                                                                    ' characters and 36 px for any other length, and
                                                                    ' starts 8 px right of the pen.
                                                                    If Strings.Left(st, 1) = "¢" Then  'gyou1
                                                                        st = st.Remove(0, 1) + "   "
                                                                        i0 = st.IndexOf("¢")
                                                                        str12 = Strings.Left(st, i0)
                                                                        Dim str14 As String = ""
                                                                        For i8 = 1 To str12.Length + 2
                                                                            str14 = str14 + " "
                                                                        Next
                                                                        st = st.Remove(0, i0) + str14
                                                                        g3.DrawString(str12, fnt, Brushes.Black, xx + i3 + 3, yy)
                                                                        If str12.Length = 2 Then
                                                                            g3.DrawArc(pen1b, xx + i3 + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g3.DrawArc(pen1b, xx + i3 + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        i3 = i3 + str12.Length * 16
                                                                        i5 = i5 + str12.Length
                                                                    Else
                                                                        ' Plus-minus is built from a "+" drawn 2 px up and a
                                                                        ' "-" drawn 8 px down at the same x, taking 17 px
                                                                        ' and one cell.
                                                                        If Strings.Left(st, 1) = "Æ" Then  'gyou1
                                                                            g3.DrawString("+", fnt, Brushes.Black, xx + i3 + 3, yy - 2)
                                                                            g3.DrawString("-", fnt, Brushes.Black, xx + i3 + 3, yy + 8)
                                                                            i3 = i3 + 17
                                                                            i5 = i5 + 1
                                                                        Else
                                                                            ' "^" outside a radicand also draws a 2 on the
                                                                            ' baseline row, not raised, taking 12 px.
                                                                            If Strings.Left(st, 1) = "^" Then  'gyou1
                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + i3 + 3, yy)
                                                                                i3 = i3 + 12
                                                                                i5 = i5 + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then  'gyou1
                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + i3 + 3, yy - 12)
                                                                                    i3 = i3 + 12
                                                                                    i5 = i5 + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then  'gyou1
                                                                                        g3.DrawString("3", fntt, Brushes.Black, xx + i3 + 3, yy - 12)
                                                                                        i3 = i3 + 12
                                                                                        i5 = i5 + 1
                                                                                    Else
                                                                                        ' Segment form "#numerator/denominator#". The
                                                                                        ' numerator runs up to the first "/" and the
                                                                                        ' denominator from there to the next "#", and both
                                                                                        ' must be present for the IndexOf results to be
                                                                                        ' usable. Each step appends spaces, including a
                                                                                        ' full-width one, so st keeps enough length for the
                                                                                        ' fixed pass count. The end-of-pass removal drops
                                                                                        ' the closing "#".
                                                                                        If Strings.Left(st, 1) = "#" Then  'gyou1
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            i0 = st.IndexOf("/")
                                                                                            str10 = Strings.Left(st, i0)
                                                                                            st = st.Remove(0, i0 + 1) + "                                       　  "

                                                                                            i0 = st.IndexOf("#")
                                                                                            str11 = Strings.Left(st, i0)
                                                                                            st = st.Remove(0, i0) + "                                    　 "


                                                                                            ' The fraction starts with a 2 px gap after the pen.
                                                                                            i3 = i3 + 2
                                                                                            ' A numerator of exactly "0" is drawn as a single 0
                                                                                            ' (15 px, one cell), and the denominator is ignored.
                                                                                            If str10 = "0" Then
                                                                                                g3.DrawString("0", fnt, Brushes.Black, xx + i3, yy)
                                                                                                i3 = i3 + 15
                                                                                                i5 = i5 + 1
                                                                                            Else
                                                                                                ' A denominator of exactly "1" is dropped, and the
                                                                                                ' numerator is drawn inline at 15 px and one cell
                                                                                                ' per character.
                                                                                                If str11 = "1" Then
                                                                                                    g3.DrawString(str10, fnt, Brushes.Black, xx + i3, yy)
                                                                                                    i3 = i3 + str10.Length * 15
                                                                                                    i5 = i5 + str10.ToString.Length
                                                                                                Else
                                                                                                    ' When the numerator is shorter, it is moved right
                                                                                                    ' by i6 to centre it over the denominator. For
                                                                                                    ' "#1/12#", i6 = (2 - 1) * 7 = 7, half of one 14 px
                                                                                                    ' numerator cell.
                                                                                                    If str10.ToString.Length < str11.ToString.Length Then
                                                                                                        i6 = (str11.ToString.Length - str10.ToString.Length) * 7
                                                                                                        Dim i1 As Integer
                                                                                                        ' i1 is an absolute x pen for the numerator row. It
                                                                                                        ' starts 5 px right of the fraction's left edge and
                                                                                                        ' moves independently of i3.
                                                                                                        i1 = xx + i3 + 5
                                                                                                        Dim i11 As Integer
                                                                                                        Dim i12 As Integer
                                                                                                        Dim i13 As Integer
                                                                                                        Dim i14 As Integer

                                                                                                        Dim i16 As Integer

                                                                                                        Dim i17 As Integer

                                                                                                        Dim i21 As Integer

                                                                                                        ' These are reset for each fraction because the same
                                                                                                        ' names are declared again in the other branch. i11
                                                                                                        ' becomes 6 and i21 becomes 2 once the numerator
                                                                                                        ' contains a root.
                                                                                                        i11 = 0
                                                                                                        i12 = 0
                                                                                                        i13 = 0
                                                                                                        i21 = 0
                                                                                                        i16 = 0
                                                                                                        For i14 = 0 To str10.Length - 1
                                                                                                            If str10.Substring(i14, 1) = "√" Then
                                                                                                                ' √ in the numerator is drawn with the i6 centring
                                                                                                                ' shift and its overline. It takes 17 px and adds nothing to
                                                                                                                ' i6.
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, i1 + i6, yy - 12)
                                                                                                                i12 = i1 + 15 + 5
                                                                                                                i1 = i1 + 15 + 2
                                                                                                                ' The overline starts just after the root sign and
                                                                                                                ' covers 15 px for each character from the root to
                                                                                                                ' the end of the numerator, less 7. For numerator
                                                                                                                ' "√2", the root is the first character, so the line
                                                                                                                ' is 15 * 2 - 7 = 23 px long at yy - 11.
                                                                                                                g3.DrawLine(pen1b, i1 + i6, yy - 11, i1 + i6 + 15 * (str10.Length - i14) - 7, yy - 11)
                                                                                                                i11 = 6
                                                                                                                i21 = 2
                                                                                                            Else
                                                                                                                If str10.Substring(i14, 1) = "Æ" Then  'gyou1
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, i1 + i6, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, i1 + i6, yy - 4)

                                                                                                                    i1 = i1 + 14
                                                                                                                Else
                                                                                                                    If str10.Substring(i14, 1) = "^" Then  'gyou1
                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, i1 + i6 + 4, yy - 12 + 2)
                                                                                                                        i1 = i1 + 10
                                                                                                                    Else
                                                                                                                        ' Numerator letters are drawn in fntcc at yy - 15,
                                                                                                                        ' other characters in fnt at yy - 12, and both
                                                                                                                        ' advance 14 px. A raised 2 advances only 10 px and
                                                                                                                        ' plus-minus 14 px.
                                                                                                                        If str10.Substring(i14, 1) >= "a" And str10.Substring(i14, 1) <= "z" Then  'gyou1
                                                                                                                            g3.DrawString(str10.Substring(i14, 1), fntcc, Brushes.Black, i1 + i6, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(str10.Substring(i14, 1), fnt, Brushes.Black, i1 + i6, yy - 12)
                                                                                                                        End If
                                                                                                                        i1 = i1 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If i11 = 6 Then
                                                                                                                    If str10.Substring(i14, 1) = "+" Or str10.Substring(i14, 1) = "-" Then
                                                                                                                        i16 = i1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        Next i14
                                                                                                        ' Denominator characters sit in fixed 15 px slots
                                                                                                        ' from the fraction's left edge, on a row 23 px
                                                                                                        ' below the numerator's (yy + 11 for plain text, yy
                                                                                                        ' + 8 for letters in fntcc).
                                                                                                        For i36 = 0 To str11.Length - 1

                                                                                                            If str11.Substring(i36, 1) >= "a" And str11.Substring(i36, 1) <= "z" Then  'gyou1
                                                                                                                g3.DrawString(str11.Substring(i36, 1), fntcc, Brushes.Black, xx + i3 + 5 + 15 * i36, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If str11.Substring(i36, 1) = "^" Then  'gyou1
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + i3 + 5 + 15 * i36, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' In a denominator, this character and the next one
                                                                                                                    ' each draw a root sign at yy + 15 and turn ruikei
                                                                                                                    ' on, so the characters that follow drop to the same
                                                                                                                    ' row. The overline at yy + 16 starts 10 px into the
                                                                                                                    ' next slot and is 10 px long here and 25 px for the
                                                                                                                    ' other marker.
                                                                                                                    If str11.Substring(i36, 1) = "ß" Then  '1.0.2
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + i3 + 5 + 15 * i36, 23 + yy - 8)
                                                                                                                        ruikei = True
                                                                                                                        g3.DrawLine(pen1b, xx + i3 + 15 + 15 * (i36 + 1), 25 + yy - 9, xx + i3 + 15 + 15 * (i36 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If str11.Substring(i36, 1) = "á" Then  '1.0.2
                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + i3 + 5 + 15 * i36, 23 + yy - 8)
                                                                                                                            ruikei = True
                                                                                                                            g3.DrawLine(pen1b, xx + i3 + 15 + 15 * (i36 + 1), 25 + yy - 9, xx + i3 + 15 + 15 * (i36 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If ruikei = False Then
                                                                                                                                g3.DrawString(str11.Substring(i36, 1), fnt, Brushes.Black, xx + i3 + 5 + 15 * i36, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g3.DrawString(str11.Substring(i36, 1), fnt, Brushes.Black, xx + i3 + 5 + 15 * i36, 23 + yy - 8)

                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next i36
                                                                                                        ' With the shorter numerator, the fraction bar is
                                                                                                        ' sized from the denominator at 13 px per character
                                                                                                        ' plus 5. For a two-character denominator, i17 = 31,
                                                                                                        ' so the bar at yy + 13 runs from 5 to 44 px past
                                                                                                        ' the pen, and the pen then moves 43 px.
                                                                                                        i17 = str11.ToString.Length * 13 + 5
                                                                                                        g3.DrawLine(pen1b, xx + i3 + 5, 25 + yy - 12, xx + i3 + i17 + 13, 25 + yy - 12)
                                                                                                        i3 = i3 + i17 + 7 + 5
                                                                                                        ' A fraction counts one cell more than its longer
                                                                                                        ' part.
                                                                                                        i5 = i5 + str11.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' When the numerator is at least as long as the
                                                                                                        ' denominator, i6 moves the denominator right
                                                                                                        ' instead. For "#123/4#", i6 = 14, and the numerator
                                                                                                        ' is drawn unshifted.
                                                                                                        i6 = (str10.ToString.Length - str11.ToString.Length) * 7
                                                                                                        Dim i1 As Integer
                                                                                                        i1 = xx + i3 + 5
                                                                                                        Dim i11 As Integer
                                                                                                        Dim i12 As Integer
                                                                                                        Dim i13 As Integer
                                                                                                        Dim i14 As Integer

                                                                                                        Dim i16 As Integer

                                                                                                        Dim i17 As Integer

                                                                                                        Dim i21 As Integer

                                                                                                        i11 = 0
                                                                                                        i12 = 0
                                                                                                        i13 = 0
                                                                                                        i21 = 0
                                                                                                        i16 = 0
                                                                                                        For i14 = 0 To str10.Length - 1
                                                                                                            If str10.Substring(i14, 1) = "√" Then
                                                                                                                ' In this branch the root's overline is not drawn on
                                                                                                                ' the spot. i12 keeps its start (20 px past the root
                                                                                                                ' sign's x), and the line is drawn after the whole
                                                                                                                ' numerator is laid out.
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, i1, yy - 12)
                                                                                                                i12 = i1 + 15 + 5
                                                                                                                i1 = i1 + 15 + 2
                                                                                                                i11 = 6
                                                                                                                i21 = 2
                                                                                                            Else
                                                                                                                If str10.Substring(i14, 1) = "Æ" Then  'gyou1
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, i1, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, i1, yy - 4)

                                                                                                                    i1 = i1 + 14
                                                                                                                Else
                                                                                                                    If str10.Substring(i14, 1) = "^" Then  'gyou1
                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, i1 + 4, yy - 12)
                                                                                                                        i1 = i1 + 10
                                                                                                                    Else
                                                                                                                        If str10.Substring(i14, 1) >= "a" And str10.Substring(i14, 1) <= "z" Then  'gyou1
                                                                                                                            g3.DrawString(str10.Substring(i14, 1), fntcc, Brushes.Black, i1, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(str10.Substring(i14, 1), fnt, Brushes.Black, i1, yy - 12)
                                                                                                                        End If
                                                                                                                        i1 = i1 + 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                                ' After a root, every literal "+" or "-" sets i16 to
                                                                                                                ' 5 px past that sign's x, because i1 has already
                                                                                                                ' moved 14 px beyond it. The last such sign in the
                                                                                                                ' numerator therefore decides i16.
                                                                                                                If i11 = 6 Then
                                                                                                                    If str10.Substring(i14, 1) = "+" Or str10.Substring(i14, 1) = "-" Then
                                                                                                                        i16 = i1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        Next i14
                                                                                                        ' The overline ends 5 px past the numerator, or at
                                                                                                        ' the last "+" or "-" after the root if there is
                                                                                                        ' one. For "√3+1" with left edge x0, the root puts
                                                                                                        ' i1 at x0+17, "3" at x0+31 and "+" at x0+45, so i16
                                                                                                        ' = x0+36. The overline then covers only the 3, from
                                                                                                        ' x0+20 to x0+36.
                                                                                                        If i11 = 6 Then
                                                                                                            i13 = i1 + 5
                                                                                                            If i13 > i16 And i16 > 0 Then
                                                                                                                g3.DrawLine(pen1b, i12, yy - 11, i16, yy - 11)
                                                                                                            Else
                                                                                                                g3.DrawLine(pen1b, i12, yy - 11, i13, yy - 11)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' Denominator slots are shifted by the centring
                                                                                                        ' amount i6, plus i21 (2 px) when the numerator
                                                                                                        ' contains a root. The row and root handling are
                                                                                                        ' otherwise the same as in the other branch.
                                                                                                        For i34 = 0 To str11.Length - 1
                                                                                                            If str11.Substring(i34, 1) >= "a" And str11.Substring(i34, 1) <= "z" Then  'gyou1
                                                                                                                g3.DrawString(str11.Substring(i34, 1), fntcc, Brushes.Black, xx + i3 + 5 + i6 + i21 + 15 * i34, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If str11.Substring(i34, 1) = "^" Then  'gyou1
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + i3 + 5 + i6 + i21 + 15 * i34, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If str11.Substring(i34, 1) = "ß" Then  '1.0.2
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + i3 + 5 + i6 + i21 + 15 * i34, 23 + yy - 8)
                                                                                                                        ruikei = True
                                                                                                                        g3.DrawLine(pen1b, xx + i3 + 15 + i6 + i21 + 15 * (i34 + 1), 25 + yy - 9, xx + i3 + 15 + i6 + i21 + 15 * (i34 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If str11.Substring(i34, 1) = "á" Then  '1.0.2
                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + i3 + 5 + i6 + i21 + 15 * i34, 23 + yy - 8)
                                                                                                                            ruikei = True
                                                                                                                            g3.DrawLine(pen1b, xx + i3 + 15 + i6 + i21 + 15 * (i34 + 1), 25 + yy - 9, xx + i3 + 15 + i6 + i21 + 15 * (i34 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If ruikei = False Then
                                                                                                                                g3.DrawString(str11.Substring(i34, 1), fnt, Brushes.Black, xx + i3 + 5 + i6 + i21 + 15 * i34, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g3.DrawString(str11.Substring(i34, 1), fnt, Brushes.Black, xx + i3 + 5 + i6 + i21 + 15 * i34, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next i34
                                                                                                        ' Here the bar is sized from the numerator at 14 px
                                                                                                        ' per character plus 5, and a root extends it by i11
                                                                                                        ' (6 px). For "√3+1", i17 = 61, so the bar ends 74
                                                                                                        ' px past the pen, and the pen also moves 74 px (i17
                                                                                                        ' + 7 + i11).
                                                                                                        i17 = str10.ToString.Length * 14 + 5
                                                                                                        g3.DrawLine(pen1b, xx + i3 + 5, 25 + yy - 12, xx + i3 + i17 + 7 + i11, 25 + yy - 12)
                                                                                                        i3 = i3 + i17 + 7 + 5 + i11 - 5
                                                                                                        i5 = i5 + str10.ToString.Length + 1
                                                                                                    End If
                                                                                                End If


                                                                                            End If
                                                                                        Else

                                                                                            ' Any character not handled above is drawn in fnt at
                                                                                            ' the pen. The comparison below with LenB sorts it
                                                                                            ' into a single-cell 14 px character or a two-cell
                                                                                            ' wide one.
                                                                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i3, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                i3 = i3 + 14
                                                                                                i5 = i5 + 1
                                                                                            Else
                                                                                                ' Among the two-cell characters, "°" advances only
                                                                                                ' 12 px and all others 28 px.
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    i3 = i3 + 12
                                                                                                Else
                                                                                                    i3 = i3 + 28
                                                                                                End If
                                                                                                i5 = i5 + 2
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

            ' The wrap check runs after each item has been drawn, so the item that crosses the
            ' limit stays on the current row, and a row can end past 27 * su px.
            If i5 >= su * 2 Or i3 > 27 * su Then
                ' Position 2 of st is the character after the one just handled, because the
                ' current character has not been removed yet. If it is a full-stop or comma form,
                ' it is drawn at the end of this row, so a new row never begins with that
                ' punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i3, yy)
                    ' A space is appended and the current character removed here. The usual
                    ' removal at the end of the pass then drops the punctuation, and st loses no
                    ' more length than a normal pass.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                i4 = i3
                ' Starting a new row zeroes the cell count and pen offset and lowers the baseline
                ' by the 40 px row pitch.
                i5 = 0
                yy = yy + i7
                i3 = 0

            End If
            ' This removes the character just handled, or for a segment its closing delimiter,
            ' which was left at the front of st.
            st = st.Remove(0, 1)

        Next i2
        ' The scratch bitmap and its Graphics are released only when the loop finishes normally.
        gIm2.Dispose()
        Im2.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the least common multiple of aa and bb, computed as aa * bb divided by their
    ''' greatest common divisor. For 4 and 6, the divisor is 2, so the result is 2 * 3 * 2 = 12. If
    ''' either input is 0 the result is 0, and the sign follows the sign of aa * bb. The loop runs
    ''' up to the larger absolute value, so its cost grows linearly with the inputs.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim i47 As Integer

        Dim ijj As Integer
        Dim aa2 As Integer
        Dim bb2 As Integer

        ' Divisors up to the larger absolute value are tried, so i47 is the gcd. 1 always divides,
        ' so i47 is at least 1.
        For ijj = 1 To Math.Max(Math.Max(Math.Abs(aa), Math.Abs(bb)), 1)
            If aa Mod ijj = 0 And bb Mod ijj = 0 Then
                i47 = ijj
            End If
        Next
        ' "/" is floating-point division, and the result is converted back to Integer on
        ' assignment. Because i47 divides both values exactly, no rounding takes place.
        aa2 = aa / i47
        bb2 = bb / i47

        ' Multiplying the two reduced values by the divisor gives aa * bb / gcd without first
        ' forming the full product aa * bb. The result must still fit in Integer.
        i47 = aa2 * bb2 * i47

        Return i47
    End Function

End Class
