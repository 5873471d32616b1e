' Draws one line of a custom math markup string onto an off-screen drawing surface, wrapping onto
' further lines when a width limit is passed, and also provides a least-common-multiple helper.
' Gyou23 consumes its input from the front, one character per loop pass. Single marker characters
' draw symbols such as exponents, brackets and plus-minus, while paired markers ($, @, ¢, & and
' #…/…#) enclose spans that are cut out and drawn as a unit. Two counters track progress: a is the
' pixel offset from xx, and j counts character cells, with wide characters counting two. Both are
' reset and yy is lowered 40 px when the su-based limit is reached. All output goes to g3, and g2
' with its own small bitmap is a scratch surface for stretched brackets that is disposed at the
' end.
Partial Public Class Form11
    Inherits Form

    Dim img As New Bitmap(1300, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' All drawing in Gyou23 goes to g3, a Graphics over a 1090 by 140 px bitmap created here; the
    ''' xx and yy passed to Gyou23 are coordinates on it.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(New Bitmap(1090, 140))
    ''' <summary>
    ''' Regular text, digits, brackets and the root sign use this 20-pt face; fnti is its italic
    ''' form, used for $ spans.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Lowercase letters a–z are drawn in this italic 22-pt face, placed 4 px higher (yy - 6 + 2)
    ''' so they line up with the 20-pt text.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Small 12-pt face for exponent and index digits.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fntc As New Font("Times New Roman", 26)

    Dim pen1b As New Pen(Color.Black, 1)

    ''' <summary>
    ''' xx and yy give the left edge and top of the first line on g3, and su sets the wrap limit in
    ''' full-width cells. Because st is taken ByVal, the removals below change only the local copy.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, su As Integer)
        '１行
        Dim i As Integer
        Dim j As Integer
        Dim jj As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim a As Integer
        Dim b As Integer
        Dim addr As Integer
        Dim s1 As String
        Dim s2 As String
        Dim gyou As Integer
        Dim f As Integer
        ' karei starts False. Þ sets it and Ý clears it, and ß or á in a denominator also set it;
        ' while it is set, plain denominator characters sit 4 px lower (yy - 8 instead of yy -
        ' 12).
        Dim karei As Boolean
        Dim bun1 As String
        Dim bun2 As String

        ' Scratch 50 by 100 px bitmap for bracket glyphs. Each bracket is drawn at its top and
        ' then painted into a 50 by 200 px target, so the glyph comes out twice as tall.
        Dim bmp = New Bitmap(50, 100)
        Dim g2 = Graphics.FromImage(bmp)

        gyou = 40
        ' Text is drawn 12 px below the given yy, which leaves room for fraction numerators and
        ' raised digits that are drawn above yy.
        yy += 12

        ' a is the pixel offset of the next glyph from xx; j counts cells on the current line, one
        ' per narrow character and two per wide one.
        a = 0
        j = 0

        ' The bound is fixed from the length on entry. Each pass ends by removing the first
        ' character of st, so every branch looks at Strings.Left(st, 1). Branches that cut out a
        ' span append spaces so st never runs short for the remaining passes, which then process
        ' those spaces.
        For ii As Integer = 1 To st.Length
            ' Þ and Ý draw nothing and advance nothing; they only switch karei.
            If Strings.Left(st, 1) = "Þ" Then
                karei = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                karei = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a += 22
                Else
                    a += 15      'アルファベットの幅
                End If
                j = j + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' Span form $text$: drop the opening $, take everything up to the closing $ as s1,
                ' and cut s1 from st. This leaves the closing $ first, so the removal at the end
                ' of the pass discards it. With no closing $, IndexOf gives -1 and Strings.Left
                ' throws.
                st = st.Remove(0, 1) + "   "
                addr = st.IndexOf("$")
                s1 = Strings.Left(st, addr)
                s2 = ""
                ' Padding makes st longer than before. For example, "$ab$x" (5 chars) becomes "$x"
                ' followed by 7 spaces (9 chars).
                For n = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, addr) + s2
                ' "$" text is drawn in fnti and advances 32 px per character; "@" advances 16 px.
                g3.DrawString(s1, fnti, Brushes.Black, xx + a + 3, yy)
                a += s1.Length * 32
                j += s1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent, while ~ and ¡ below put
                ' a small 3 or 4 on the baseline instead.
                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                a += 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                a += 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clear the top 35 rows of the scratch bitmap so the previous bracket does not
                ' show through, then draw the glyph with a small negative x so it sits near the
                ' left edge.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + a + 5, yy - 12, 50, 200)
                ' An opening bracket advances 11 px; the closing forms advance 14 - 5 + 3 = 12 px.
                a += 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + a + 3, yy - 12, 50, 200)
                a += 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + a + 5, yy - 12, 50, 200)
                a += 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + a + 3, yy - 12, 50, 200)
                a += 14 - 5 + 3
                j = j + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' Root span &text&: it is cut out the same way as a $ span, the √ is drawn, and
                ' then the radicand is laid out one character at a time.
                st = st.Remove(0, 1) + "   "
                addr = st.IndexOf("&")
                s1 = Strings.Left(st, addr)
                s2 = ""
                For n = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, addr) + s2

                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a += 22
                '上付き=======================================================
                o = a
                For n = 1 To s1.Length
                    '----------------------------------------------------
                    If Strings.Left(s1, 1) >= "a" And Strings.Left(s1, ii) < "{" Then
                        g3.DrawString(Strings.Left(s1, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(s1, 1) = "m" Or Strings.Left(s1, 1) = "w" Then
                            a += 22
                        Else
                            a += 15      'アルファベットの幅
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                        a += 12
                        j = j + 1
                    Else
                        g3.DrawString(Strings.Left(s1, 1), fnt, Brushes.Black, xx + a, yy)
                        If Strings.Left(s1, 1) >= "(" And Strings.Left(s1, ii) < ":" Then
                            a += 14       '文字の幅
                            j = j + 1
                        Else
                            a += 28
                            j = j + 1
                        End If
                    End If
                    s1 = s1.Remove(0, 1)
                Next
                '----------------------------------------------------
                g3.DrawLine(pen1b, xx + o, yy + 1, xx + a, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' Span @text@ is drawn as one string in the upright face, advancing 16 px per
                ' character.
                st = st.Remove(0, 1) + "   "
                addr = st.IndexOf("@")
                s1 = Strings.Left(st, addr)
                s2 = ""
                For n = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, addr) + s2
                g3.DrawString(s1, fnt, Brushes.Black, xx + a + 3, yy)
                a += s1.Length * 16
                j += s1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' Span ¢text¢ is drawn like @ with an arc over it, 24 px wide when s1 has two
                ' characters and 36 px otherwise. The arc sweeps 170 degrees from 185, which is
                ' the upper half of a flat ellipse.
                st = st.Remove(0, 1) + "   "
                addr = st.IndexOf("¢")
                s1 = Strings.Left(st, addr)
                s2 = ""
                For n = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, addr) + s2
                g3.DrawString(s1, fnt, Brushes.Black, xx + a + 3, yy)
                '-----------------------------------------------------

                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If


                a += s1.Length * 16
                j += s1.Length


            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Plus-minus: + is drawn 2 px up and - 8 px down at the same x so they stack, then
                ' the offset advances 17 px.
                g3.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                a += 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                a += 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "#" Then


                '分数
                st = st.Remove(0, 1) + "  "
                ' Fraction form #num/den#: bun1 is the text between # and /, and bun2 is the text
                ' between / and the closing #. The closing # is left first in st for the
                ' end-of-pass removal, and the long space padding keeps st long enough for the
                ' passes counted for the removed characters.
                addr = st.IndexOf("/")
                bun1 = Strings.Left(st, addr)
                st = st.Remove(0, addr + 1) + "                                       　  "
                addr = st.IndexOf("#")
                bun2 = Strings.Left(st, addr)
                st = st.Remove(0, addr) + "                                    　 "

                a += 2
                ' Numerator 0 draws just 0, and denominator 1 draws the numerator inline at 15 px
                ' per character; neither case draws a bar. Everything else is stacked.
                If bun1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                    a += 15
                    j = j + 1
                ElseIf bun2 = "1" Then
                    g3.DrawString(bun1, fnt, Brushes.Black, xx + a, yy)
                    a += bun1.Length * 15
                    j = j + bun1.ToString.Length
                Else
                    ' In stacked form the numerator sits at yy - 12, the denominator at yy + 11
                    ' (23 + yy - 12), and the bar at yy + 13. f is the length difference times 7
                    ' px, half a 14 px character, and centres the shorter part; for example,
                    ' #1/123# gives f = 14, shifting the 1 right by 14 px.
                    If bun1.ToString.Length < bun2.ToString.Length Then
                        '上が少ない時
                        f = (bun2.ToString.Length - bun1.ToString.Length) * 7
                        i = xx + a + 5
                        jj = 0
                        k = 0
                        l = 0
                        n = 0
                        m = 0
                        ' i is the running x. A √ sets k to where its overline starts, with jj = 6
                        ' as a flag and n = 2. While the flag is set, each + or - makes m record
                        ' that sign's x, so the overline stops before the last sign.
                        For kk As Integer = 0 To bun1.Length - 1               '分子
                            If bun1.Substring(kk, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, i + f, yy - 12)
                                k = i + 15 + 5
                                i = i + 15 + 2
                                jj = 6
                                n = 2
                            ElseIf bun1.Substring(kk, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, i + f, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, i + f, yy - 4)
                                i = i + 14
                            ElseIf bun1.Substring(kk, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, i + f + 4, yy - 12 + 2)
                                i = i + 10
                            ElseIf bun1.Substring(kk, 1) >= "a" And bun1.Substring(kk, 1) <= "z" Then
                                g3.DrawString(bun1.Substring(kk, 1), fntcc, Brushes.Black, i + f, yy - 12 - 5 + 2)  'アルファベット
                                i = i + 14
                            Else
                                g3.DrawString(bun1.Substring(kk, 1), fnt, Brushes.Black, i + f, yy - 12)
                                i = i + 14
                            End If
                            ' Example, √3+1 from i = 0: √ sets k = 20 and i = 17; 3 moves i to 31;
                            ' + moves i to 45 and sets m = 36; 1 moves i to 59. So l = 64, but the
                            ' overline runs from 20 to 36, covering only the 3.
                            If jj = 6 Then If bun1.Substring(kk, 1) = "+" Or bun1.Substring(kk, 1) = "-" Then m = i + 5 - 14
                        Next
                        ' Without a + or - after the root, m stays 0 and the overline runs to l, 5
                        ' px past the last character.
                        If jj = 6 Then
                            l = i + 5
                            If l > m And m > 0 Then
                                g3.DrawLine(pen1b, k + f, yy - 11, m + f, yy - 11)
                            Else
                                g3.DrawLine(pen1b, k + f, yy - 11, l + f, yy - 11)
                            End If
                        End If
                        ' The longer denominator starts at xx + a + 5 in fixed 15 px steps,
                        ' without f. ß and á draw a √ with a fixed overline 10 or 25 px long and
                        ' set karei, which lowers the characters after them by 4 px.
                        For kk As Integer = 0 To bun2.Length - 1               '分母
                            If bun2.Substring(kk, 1) >= "a" And bun2.Substring(kk, 1) <= "z" Then
                                g3.DrawString(bun2.Substring(kk, 1), fntcc, Brushes.Black, xx + a + 5 + (15 * kk), 23 + yy - 12 - 5 + 2)  'アルファベット
                            ElseIf bun2.Substring(kk, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + (15 * kk), 23 + yy - 12 + 2)
                            ElseIf bun2.Substring(kk, 1) = "ß" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + (15 * kk), 23 + yy - 8)
                                karei = True
                                g3.DrawLine(pen1b, xx + a + 15 + (15 * (kk + 1)), 25 + yy - 9, xx + a + 15 + (15 * (kk + 1)) + 10, 25 + yy - 9)
                            ElseIf bun2.Substring(kk, 1) = "á" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + (15 * kk), 23 + yy - 8)
                                karei = True
                                g3.DrawLine(pen1b, xx + a + 15 + (15 * (kk + 1)), 25 + yy - 9, xx + a + 15 + (15 * (kk + 1)) + 25, 25 + yy - 9)
                            Else
                                If karei = False Then
                                    g3.DrawString(bun2.Substring(kk, 1), fnt, Brushes.Black, xx + a + 5 + (15 * kk), 23 + yy - 12)

                                Else
                                    g3.DrawString(bun2.Substring(kk, 1), fnt, Brushes.Black, xx + a + 5 + (15 * kk), 23 + yy - 8)
                                End If
                            End If
                        Next

                        l = bun2.ToString.Length * 13 + 5                'l は横棒の長さ
                        ' The bar spans l + 8 px. For example, a three-character denominator gives
                        ' l = 44 and a bar from xx + a + 5 to xx + a + 57, and a then advances 56
                        ' px.
                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + l + 13, 25 + yy - 12)
                        a += l + 7 + 5
                        j += bun2.ToString.Length + 1


                    Else
                        '下が少ない時
                        f = (bun1.ToString.Length - bun2.ToString.Length) * 7
                        ' Here the numerator is at least as long, so it is drawn from i without f.
                        ' Instead, f (plus n = 2 when the numerator holds a root) shifts the
                        ' denominator right to centre it. The same root and overline rules apply.
                        i = xx + a + 5
                        jj = 0
                        k = 0
                        l = 0
                        n = 0
                        m = 0
                        For kk As Integer = 0 To bun1.Length - 1               '分子
                            If bun1.Substring(kk, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, i, yy - 12)
                                k = i + 15 + 5
                                i = i + 15 + 2
                                jj = 6
                                n = 2
                            ElseIf bun1.Substring(kk, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, i, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, i, yy - 4)
                                i = i + 14
                            ElseIf bun1.Substring(kk, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, i + 4, yy - 12)
                                i = i + 10
                            ElseIf bun1.Substring(kk, 1) >= "a" And bun1.Substring(kk, 1) <= "z" Then
                                g3.DrawString(bun1.Substring(kk, 1), fntcc, Brushes.Black, i, yy - 12 - 5 + 2)  'アルファベット
                                i = i + 14
                            Else
                                g3.DrawString(bun1.Substring(kk, 1), fnt, Brushes.Black, i, yy - 12)
                                i = i + 14
                            End If
                            If jj = 6 Then If bun1.Substring(kk, 1) = "+" Or bun1.Substring(kk, 1) = "-" Then m = i + 5 - 14
                        Next
                        If jj = 6 Then
                            l = i + 5
                            If l > m And m > 0 Then
                                g3.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                            Else
                                g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                            End If
                        End If
                        For kk As Integer = 0 To bun2.Length - 1               '分母
                            If bun2.Substring(kk, 1) >= "a" And bun2.Substring(kk, 1) <= "z" Then
                                g3.DrawString(bun2.Substring(kk, 1), fntcc, Brushes.Black, xx + a + 5 + f + n + (15 * kk), 23 + yy - 12 - 5 + 2)  'アルファベット
                            ElseIf bun2.Substring(kk, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + f + n + (15 * kk), 23 + yy - 12 + 2)
                            ElseIf bun2.Substring(kk, 1) = "ß" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + f + n + (15 * kk), 23 + yy - 8)
                                karei = True
                                g3.DrawLine(pen1b, xx + a + 15 + f + n + (15 * (kk + 1)), 25 + yy - 9, xx + a + 15 + f + n + (15 * (kk + 1)) + 10, 25 + yy - 9)
                            ElseIf bun2.Substring(kk, 1) = "á" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + f + n + (15 * kk), 23 + yy - 8)
                                karei = True
                                g3.DrawLine(pen1b, xx + a + 15 + f + n + (15 * (kk + 1)), 25 + yy - 9, xx + a + 15 + f + n + (15 * (kk + 1)) + 25, 25 + yy - 9)
                            Else
                                If karei = False Then
                                    g3.DrawString(bun2.Substring(kk, 1), fnt, Brushes.Black, xx + a + 5 + f + n + (15 * kk), 23 + yy - 12)
                                Else
                                    g3.DrawString(bun2.Substring(kk, 1), fnt, Brushes.Black, xx + a + 5 + f + n + (15 * kk), 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length comes from the numerator and is extended by jj (6 px) when
                        ' the numerator holds a root. For example, #12/3# gives l = 33, a bar from
                        ' xx + a + 5 to xx + a + 40, and a growing by 40, with the 3 placed at xx
                        ' + a + 12.
                        l = bun1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + l + 7 + jj, 25 + yy - 12)
                        a += l + 7 + 5 + jj - 5
                        j += bun1.ToString.Length + 1
                    End If

                End If

            Else
                ' Any other character uses the 20-pt face. A character whose LenB equals its
                ' length counts as one cell and 14 px; otherwise it counts as two cells and 28 px,
                ' except ° which advances only 12 px.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a += 14   '通常文字の幅
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        a += 12    'アキ1
                    Else
                        a += 28    'アキ2
                    End If
                    j = j + 2
                End If

            End If

            ' The wrap test runs after each character. For example, su = 20 wraps at 40 cells or
            ' beyond 540 px.
            If j >= su * 2 Or a > 27 * su Then                '27文字で改行　または　２行
                ' If the character after the current one is a full stop or comma (full-width,
                ' half-width or ASCII), it is drawn at the end of this line and dropped from st,
                ' so the new line does not start with punctuation. A space is appended to keep the
                ' length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If


                b = a                  'B=２行での最大値bの値保持

                j = 0

                yy += gyou
                a = 0
            End If
            ' Consumes the character just handled; for span and fraction branches this is the
            ' closing marker.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are released; g3 and the fonts are fields and
        ' remain open for later calls.
        g2.Dispose()
        bmp.Dispose()
    End Sub
    ''' <summary>
    ''' Least common multiple: sb becomes the largest i from 1 to 400 that divides both arguments,
    ''' which is their greatest common divisor when that is 400 or less. The result is (aa / sb) *
    ''' (bb / sb) * sb; for example, 12 and 18 give sb = 6, aa = 2, bb = 3 and a result of 36.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim sb As Integer
        For i As Integer = 1 To 400
            If aa Mod i = 0 And bb Mod i = 0 Then sb = i
        Next
        ' i = 1 always divides, so sb is at least 1, and since sb divides both values the / result
        ' is whole and assigning it back to Integer loses nothing.
        aa = aa / sb
        bb = bb / sb
        Smallbai = aa * bb * sb

    End Function

End Class
