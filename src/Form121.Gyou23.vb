' Lays out one string of text with inline math markup on the form's g3 surface, then wraps it into
' lines of a fixed capacity. Gyou23 reads st one character per pass, with aa as the pixel offset
' into the current line and bb as a count of width units. Each marker character picks a drawing
' style: raised digits, stretched brackets, radicals with overbars, arcs, ± and stacked fractions.
' Characters a pass uses are trimmed from the front of st. The form members g3, fnt, fntt, fntcc,
' fnti and pen1b must be ready before any call. Smallbai is a separate least-common-multiple
' helper.
Partial Public Class Form121
    Inherits Form

    ''' <summary>
    ''' Draws st from xx across and from 12 below yy down, and wraps when the line is full. su sets
    ''' the capacity: about su full-width characters, or 27*su pixels.
    ''' </summary>
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim aa, bb, ss, daisuu, mojiyoko, x, y, lll, rrr, mojisu, yosa, yosa2, nn, mm, nnn, posi As Integer
        Dim mm1 As Integer
        Dim ss1, ss2, moji1, moji2 As String
        ' This is a scratch bitmap for bracket glyphs. Each bracket is drawn here first, then
        ' copied to g3 stretched to twice its height.
        Dim bf As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(bf)
        ' This is the vertical distance between wrapped lines, in pixels.
        ss = 40
        yy = 12 + yy
        aa = 0
        bb = 0
        ' When flag is set, later plain characters in a fraction's denominator are drawn 4 px
        ' lower. It stays set for the rest of the call unless a Ý arrives.
        Dim flag As Boolean

        ' The count is fixed at the first length of st. That is why every branch that uses several
        ' characters pads st with spaces: the Remove(0, 1) at the end of each pass must still find
        ' a character. The padding is then drawn as trailing spaces.
        For i As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                flag = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                flag = False

            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                ' These glyphs use fntcc and sit 4 px above the plain baseline. m and w advance 22
                ' px and the others 15 px.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + aa, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    aa = aa + 22
                Else
                    aa = aa + 15
                End If
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' This takes a $...$ group in one pass. Say st is "$ab$c". The opening $ is
                ' dropped and the text is padded, x = 2 and moji1 = "ab". The text before the
                ' closing $ is then cut, so the closing $ is what the end-of-pass Remove takes.
                ' The next pass sees "c".
                st = st.Remove(0, 1) & "   "
                ' A closing $ must follow. Without one IndexOf returns -1, and Left then throws
                ' because its length is negative.
                x = st.IndexOf("$")
                moji1 = Microsoft.VisualBasic.Left(st, x)
                Dim cs As String = ""
                For x00 As Integer = 1 To moji1.Length + 2
                    cs = cs & " "
                Next
                st = st.Remove(0, x) & cs
                g3.DrawString(moji1, fnti, Brushes.Black, xx + aa + 3, yy)
                ' Text in fnti gets 32 px per character, twice the 16 px step used for fnt groups.
                aa = aa + moji1.Length * 32
                bb = bb + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó give a superscript 2 or 3 raised 12 px. ~ and ¡ below give a small 3 or
                ' 4 on the baseline.
                g3.DrawString("2", fntt, Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                bb = bb + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' Only the top 35 rows are cleared to white, which is where the bracket glyph is
                ' drawn. The bitmap is reused for each bracket.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' A 50×100 bitmap drawn into 50×200 doubles in height only. The bracket then spans
                ' a numerator and denominator that start 12 px above the line.
                g3.DrawImage(bf, xx + aa + 5, yy - 12, 50, 200)
                aa = aa + 11
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bf, xx + aa + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px; opening ones advance 11 px.
                aa = aa + 14 - 5 + 3
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bf, xx + aa + 5, yy - 12, 50, 200)
                aa = aa + 11
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bf, xx + aa + 3, yy - 12, 50, 200)
                aa = aa + 14 - 5 + 3
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' This reads a &...& radical group, using the same cut-and-pad steps as the $
                ' case.
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("&")
                moji1 = Microsoft.VisualBasic.Left(st, x)
                Dim cs As String = ""
                For x00 As Integer = 1 To moji1.Length + 2
                    cs = cs & " "
                Next
                st = st.Remove(0, x) & cs
                g3.DrawString("√", fnt, Brushes.Black, xx + aa + 3, yy)
                aa = aa + 22
                ' lll records where the radicand starts so the overbar can be drawn over it after
                ' the loop.
                lll = aa
                For kk As Integer = 1 To moji1.Length
                    If Microsoft.VisualBasic.Left(moji1, 1) >= "a" And Microsoft.VisualBasic.Left(moji1, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(moji1, 1), fntcc, Brushes.Black, xx + aa, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(moji1, 1) = "m" Or Microsoft.VisualBasic.Left(moji1, 1) = "w" Then
                            aa = aa + 22
                        Else
                            aa = aa + 15
                        End If
                        bb = bb + 1
                    ElseIf Microsoft.VisualBasic.Left(moji1, 1) = "^" Then
                        ' Inside a radical, ^ stands for a small 2.
                        g3.DrawString("2", fntt, Brushes.Black, xx + aa + 3, yy)
                        aa = aa + 12
                        bb = bb + 1
                    Else
                        ' Other radicand characters use fnt. Those in the digit and punctuation
                        ' range advance 14 px; wider ones advance 28 px.
                        g3.DrawString(Microsoft.VisualBasic.Left(moji1, 1), fnt, Brushes.Black, xx + aa, yy)
                        If Microsoft.VisualBasic.Left(moji1, 1) >= "(" And Microsoft.VisualBasic.Left(moji1, i) < ":" Then
                            aa = aa + 14
                            bb = bb + 1
                        Else
                            aa = aa + 28
                            bb = bb + 1
                        End If
                    End If
                    moji1 = moji1.Remove(0, 1)
                Next
                ' The overbar runs from the radicand's start to the offset reached after its last
                ' character, 1 px below yy.
                g3.DrawLine(pen1b, xx + lll, yy + 1, xx + aa, yy + 1)


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' An @...@ group is drawn as one string in fnt, with 16 px per character.
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("@")
                moji1 = Microsoft.VisualBasic.Left(st, x)
                Dim cs As String = ""
                For x00 As Integer = 1 To moji1.Length + 2
                    cs = cs & " "
                Next
                st = st.Remove(0, x) & cs
                g3.DrawString(moji1, fnt, Brushes.Black, xx + aa + 3, yy)
                aa = aa + moji1.Length * 16
                bb = bb + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' A ¢...¢ group is drawn like @ text with an arc over it.
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("¢")
                moji1 = Microsoft.VisualBasic.Left(st, x)
                Dim cs As String = ""
                For x00 As Integer = 1 To moji1.Length + 2
                    cs = cs & " "
                Next
                st = st.Remove(0, x) & cs
                g3.DrawString(moji1, fnt, Brushes.Black, xx + aa + 3, yy)
                ' The arc sweeps 170° from 185°, so it is the upper half of an ellipse. It is 24
                ' px wide for two characters and 36 px otherwise.
                If moji1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + aa + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + aa + 8, yy - 2, 36, 10, 185, 170)
                End If
                aa = aa + moji1.Length * 16
                bb = bb + moji1.Length


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' ± is built from + with - drawn 10 px below it, and takes 17 px.
                g3.DrawString("+", fnt, Brushes.Black, xx + aa + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + aa + 3, yy + 8)
                aa = aa + 17
                bb = bb + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                bb = bb + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + aa + 3, yy - 12)

                aa = aa + 12
                bb = bb + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                bb = bb + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' This reads a fraction written #numerator/denominator#. ss1 is the text before /,
                ' and ss2 the text from there to the closing #. The closing # is left for the
                ' end-of-pass Remove. The padding covers the many characters used in this one
                ' pass.
                st = st.Remove(0, 1) & "  "
                Dim slt As Integer = st.IndexOf("/")
                ss1 = Microsoft.VisualBasic.Left(st, slt)
                st = st.Remove(0, slt + 1) & "                                       　  "
                Dim ss2sdth As Integer = st.IndexOf("#")
                ss2 = Microsoft.VisualBasic.Left(st, ss2sdth)
                st = st.Remove(0, ss2sdth) & "                                    　 "

                aa = aa + 2
                ' A zero numerator is drawn as a plain 0, and a denominator of 1 as the plain
                ' numerator. Neither draws a bar.
                If ss1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + aa, yy)
                    aa = aa + 15
                    bb = bb + 1
                ElseIf ss2 = "1" Then
                    g3.DrawString(ss1, fnt, Brushes.Black, xx + aa, yy)
                    aa = aa + ss1.Length * 15
                    bb = bb + ss1.ToString.Length
                ElseIf ss1.ToString.Length < ss2.ToString.Length Then
                    ' Each character is about 14 px, so 7 px per character of difference centres
                    ' the shorter numerator. For 3 over 12, yosa = (2 − 1) × 7 = 7.
                    yosa = (ss2.ToString.Length - ss1.ToString.Length) * 7

                    ' lll is the pen position for the numerator, 12 px above the line.
                    lll = xx + aa + 5
                    mm = 0
                    rrr = 0
                    mm1 = 0
                    nnn = 0
                    nn = 0
                    For mmm As Integer = 0 To ss1.Length - 1
                        ' A √ in the numerator starts an overbar at rrr. mm = 6 widens the
                        ' fraction bar for it, and nnn = 2 moves the denominator right.
                        If ss1.Substring(mmm, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, lll + yosa, yy - 12)
                            rrr = lll + yosa + 15 + 5
                            lll = lll + 15 + 2

                            mm = 6
                            nnn = 2
                        ElseIf ss1.Substring(mmm, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, lll + yosa, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, lll + yosa, yy - 4)
                            lll = lll + 14
                        ElseIf ss1.Substring(mmm, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, lll + yosa + 4, yy - 12 + 2)
                            lll = lll + 10

                        Else

                            ' In the numerator, letters from a to z use fntcc raised 3 px more.
                            ' Everything else uses fnt.
                            If ss1.Substring(mmm, 1) >= "a" And ss1.Substring(mmm, 1) <= "z" Then
                                g3.DrawString(ss1.Substring(mmm, 1), fntcc, Brushes.Black, lll + yosa, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(ss1.Substring(mmm, 1), fnt, Brushes.Black, lll + yosa, yy - 12)
                            End If

                            lll = lll + 14
                        End If
                        ' Once a radical is open, mm1 takes the position of each later + or -. The
                        ' overbar then stops before the last sign and does not cover the whole
                        ' tail.
                        If mm = 6 Then
                            If ss1.Substring(mmm, 1) = "+" Or ss1.Substring(mmm, 1) = "-" Then
                                mm1 = lll + yosa + 5 - 14
                            End If
                        End If
                    Next
                    If mm = 6 Then
                        nn = lll + yosa + 5
                        ' For √3+1, take lll starting at L. rrr is L+yosa+20. After + is drawn,
                        ' mm1 is L+yosa+36. nn ends as L+yosa+64, so the bar spans only 20 to 36
                        ' past L+yosa, over the 3.
                        If nn > mm1 And mm1 > 0 Then
                            g3.DrawLine(pen1b, rrr, yy - 11, mm1, yy - 11)
                        Else
                            g3.DrawLine(pen1b, rrr, yy - 11, nn, yy - 11)
                        End If
                    End If

                    ' Denominator characters sit on a fixed 15 px grid, 11 px below yy.
                    For ddd As Integer = 0 To ss2.Length - 1
                        If ss2.Substring(ddd, 1) >= "a" And ss2.Substring(ddd, 1) <= "z" Then
                            g3.DrawString(ss2.Substring(ddd, 1), fntcc, Brushes.Black, xx + aa + 5 + 15 * ddd, 23 + yy - 12 - 5 + 2)
                        ElseIf ss2.Substring(ddd, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + aa + 5 + 15 * ddd, 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(ddd, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + aa + 5 + 15 * ddd, 23 + yy - 8)
                            flag = True
                            g3.DrawLine(pen1b, xx + aa + 15 + 15 * (ddd + 1), 25 + yy - 9, xx + aa + 15 + 15 * (ddd + 1) + 10, 25 + yy - 9)
                        ElseIf ss2.Substring(ddd, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + aa + 5 + 15 * ddd, 23 + yy - 8)
                            flag = True
                            g3.DrawLine(pen1b, xx + aa + 15 + 15 * (ddd + 1), 25 + yy - 9, xx + aa + 15 + 15 * (ddd + 1) + 25, 25 + yy - 9)
                        Else
                            If flag = False Then
                                g3.DrawString(ss2.Substring(ddd, 1), fnt, Brushes.Black, xx + aa + 5 + 15 * ddd, 23 + yy - 12)
                            Else
                                g3.DrawString(ss2.Substring(ddd, 1), fnt, Brushes.Black, xx + aa + 5 + 15 * ddd, 23 + yy - 8)
                            End If

                        End If
                    Next
                    ' The bar is sized from the longer denominator at 13 px per character plus 5.
                    ' The pen moves past it by 12 px more.
                    yosa2 = (ss2.ToString.Length) * 13 + 5

                    g3.DrawLine(pen1b, xx + aa + 5, 25 + yy - 12, xx + aa + yosa2 + 13, 25 + yy - 12)
                    aa = aa + yosa2 + 7 + 5
                    ' A fraction counts as its longer part plus one unit toward the wrap limit.
                    bb = bb + ss2.ToString.Length + 1
                Else

                    ' Here the numerator is at least as long, so yosa centres the denominator
                    ' under it.
                    yosa = (ss1.ToString.Length - ss2.ToString.Length) * 7

                    lll = xx + aa + 5
                    mm = 0
                    rrr = 0
                    mm1 = 0
                    nnn = 0
                    nn = 0
                    For mmm As Integer = 0 To ss1.Length - 1
                        If ss1.Substring(mmm, 1) = "√" Then

                            g3.DrawString("√", fnt, Brushes.Black, lll, yy - 12)

                            rrr = lll + 15 + 5
                            lll = lll + 15 + 2

                            mm = 6
                            nnn = 2
                        ElseIf ss1.Substring(mmm, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, lll, yy - 14)

                            g3.DrawString("-", fnt, Brushes.Black, lll, yy - 4)

                            lll = lll + 14
                        ElseIf ss1.Substring(mmm, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, lll + 4, yy - 12)

                            lll = lll + 10

                        Else


                            If ss1.Substring(mmm, 1) >= "a" And ss1.Substring(mmm, 1) <= "z" Then
                                g3.DrawString(ss1.Substring(mmm, 1), fntcc, Brushes.Black, lll, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(ss1.Substring(mmm, 1), fnt, Brushes.Black, lll, yy - 12)
                            End If

                            lll = lll + 14
                        End If
                        ' mm1 is handled as in the other branch, without the yosa shift, because
                        ' here the numerator is not offset.
                        If mm = 6 Then
                            If ss1.Substring(mmm, 1) = "+" Or ss1.Substring(mmm, 1) = "-" Then
                                mm1 = lll + 5 - 14
                            End If
                        End If
                    Next
                    If mm = 6 Then
                        nn = lll + 5



                        If nn > mm1 And mm1 > 0 Then
                            g3.DrawLine(pen1b, rrr, yy - 11, mm1, yy - 11)
                        Else
                            g3.DrawLine(pen1b, rrr, yy - 11, nn, yy - 11)
                        End If

                    End If


                    ' The denominator is shifted by yosa to centre it, plus nnn to clear a radical
                    ' in the numerator.
                    For sss As Integer = 0 To ss2.Length - 1
                        If ss2.Substring(sss, 1) >= "a" And ss2.Substring(sss, 1) <= "z" Then
                            g3.DrawString(ss2.Substring(sss, 1), fntcc, Brushes.Black, xx + aa + 5 + yosa + nnn + 15 * sss, 23 + yy - 12 - 5 + 2)
                        ElseIf ss2.Substring(sss, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + aa + 5 + yosa + nnn + 15 * sss, 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(sss, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + aa + 5 + yosa + nnn + 15 * sss, 23 + yy - 8)
                            flag = True
                            g3.DrawLine(pen1b, xx + aa + 15 + yosa + nnn + 15 * (sss + 1), 25 + yy - 9, xx + aa + 15 + yosa + nnn + 15 * (sss + 1) + 10, 25 + yy - 9)
                        ElseIf ss2.Substring(sss, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + aa + 5 + yosa + nnn + 15 * sss, 23 + yy - 8)
                            flag = True
                            g3.DrawLine(pen1b, xx + aa + 15 + yosa + nnn + 15 * (sss + 1), 25 + yy - 9, xx + aa + 15 + yosa + nnn + 15 * (sss + 1) + 25, 25 + yy - 9)
                        Else
                            If flag = False Then
                                g3.DrawString(ss2.Substring(sss, 1), fnt, Brushes.Black, xx + aa + 5 + yosa + nnn + 15 * sss, 23 + yy - 12)
                            Else
                                g3.DrawString(ss2.Substring(sss, 1), fnt, Brushes.Black, xx + aa + 5 + yosa + nnn + 15 * sss, 23 + yy - 8)
                            End If
                        End If
                    Next

                    ' The bar width comes from the numerator length, 14 px per character plus 5.
                    ' mm adds 6 px when the numerator has a radical.
                    yosa2 = (ss1.ToString.Length) * 14 + 5


                    g3.DrawLine(pen1b, xx + aa + 5, 25 + yy - 12, xx + aa + yosa2 + 7 + mm, 25 + yy - 12)
                    ' The advance matches the bar end plus 5 px of gap; the extra 5 is subtracted
                    ' again.
                    aa = aa + yosa2 + 7 + 5 + mm - 5
                    bb = bb + ss1.ToString.Length + 1

                End If

            Else
                ' Any character with no marker is drawn as it is in fnt. This includes the padding
                ' spaces.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + aa, yy)

                ' When Length and LenB agree, the character counts as narrow: 14 px and one unit.
                ' ° takes 12 px but two units. Everything else counts as wide: 28 px and two
                ' units.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    aa = aa + 14
                    bb = bb + 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    aa = aa + 12
                    bb = bb + 2
                Else
                    aa = aa + 28
                    bb = bb + 2
                End If

            End If

            ' With su = 20, a line wraps once it holds 40 units or its offset passes 540 px,
            ' whichever comes first.
            If bb >= su * 2 Or aa > 27 * su Then

                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' front. A following period or comma is hung at the end of the full line so that
                ' no line starts with it.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + aa, yy)
                    ' One space is appended before the current character is removed. This keeps
                    ' the length, and the end-of-pass Remove then takes the hung punctuation mark.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                daisuu = aa
                bb = 0
                ' A new line starts 40 px lower, with its pen and unit count reset to zero.
                yy = yy + ss
                aa = 0

            End If
            ' Each pass uses up the front character. Multi-character branches have already cut
            ' their group so that only the closing marker is left here.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are disposed. g3 belongs to the form.
        g2.Dispose()
        bf.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the least common multiple as (a/g)·(b/g)·g, where g is the common divisor found by
    ''' the loop. For 12 and 18, g = 6, so the result is 2 × 3 × 6 = 36.
    ''' </summary>
    Public Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim xxx As Integer
        Dim yyy As Integer
        ' Divisors from 1 to the smaller magnitude, or to 400 if that is larger, are tried, so xxx
        ' is the greatest common divisor. If one argument is 0, every trial divides it and the
        ' result is 0.
        For yyy = 1 To Math.Max(400, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod yyy = 0 And bb Mod yyy = 0 Then
                xxx = yyy
            End If
        Next
        ' xxx divides both values exactly, so these quotients are whole and store back into the
        ' Integer parameters without rounding.
        aa = aa / xxx
        bb = bb / xxx

        ' Multiplying the reduced values and xxx gives a·b/g without building the full product a·b
        ' first. A zero argument makes the product zero.
        Return aa * bb * xxx

    End Function

End Class
