Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    '二行表示
    Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' gs is the pixel offset from xx on the current line. i counts width units on that line:
        ' one per narrow glyph and two per wide one. Both go back to zero on each wrap.
        Dim i, cc, gs, m1, m2, le, ri, h As Integer
        Dim sa, cr, rr, pm, ss, rs, rx, rn As Integer
        Dim s1, s2, s, s0 As String
        Dim ru As Boolean
        '計算用ビットマップ
        Dim bmp1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(bmp1)
        ' An empty string draws nothing, and the scratch objects are released before leaving.
        If st = "" Then g1.Dispose() : bmp1.Dispose() : Exit Sub
        ru = False
        ' Line pitch: each wrap moves yy down by this many pixels.
        cc = 40
        ' Shifts the baseline 12 pixels down so that fraction numerators, which are drawn at yy -
        ' 12, start at the caller's yy.
        yy = 12 + yy
        gs = 0
        i = 0
        ' The bound is fixed from the starting length, so the loop runs that many times even when
        ' one iteration consumes a whole segment. The segment branches therefore append spaces,
        ' which later iterations take as ordinary characters. This keeps st from running empty
        ' before the loop ends, since Remove on an empty string would throw.
        For cou = 1 To st.Length
            ' Þ and Ý switch the ru flag on and off without drawing. ru decides whether plain
            ' denominator characters sit at yy + 15 instead of yy + 11.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ru = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                ru = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, cou) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + gs, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    gs = gs + 22
                Else
                    gs = gs + 15
                End If
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' For st = "$ab$c", dropping the opener and padding gives "ab$c   ", with m1 = 2
                ' and s1 = "ab". Removing s1 and adding s1.Length + 2 spaces leaves "$c" plus
                ' seven spaces, and the closing $ is stripped at the end of the iteration.
                st = st.Remove(0, 1) + "   "
                ' A closing $ must follow, because without one m1 is -1 and Left rejects a
                ' negative length.
                m1 = st.IndexOf("$")
                s1 = Microsoft.VisualBasic.Left(st, m1)
                s = ""
                '空白を入れる
                For sp = 1 To s1.Length + 2
                    s += " "
                Next
                '削除
                st = st.Remove(0, m1) + s

                ' The segment is drawn in fnti as one string and is given 32 pixels and one unit
                ' per character.
                g.DrawString(s1, fnti, Brushes.Black, xx + gs + 3, yy)
                gs = gs + s1.Length * 32
                i = i + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels as an exponent, while ~ and ¡ draw
                ' a small 3 or 4 on the baseline. Each takes 12 pixels and one unit.
                g.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                '(の時
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' Only the top 35 rows are cleared before each bracket, so one bitmap serves all
                ' four bracket markers. Opening forms use x offset -7 and advance 11 pixels;
                ' closing forms use -4 and advance 14 - 5 + 3 = 12.
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp1, xx + gs + 5, yy - 12, 50, 200)
                gs = gs + 11
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                '）の時
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp1, xx + gs + 3, yy - 12, 50, 200)
                gs = gs + 14 - 5 + 3
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                '{の時
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp1, xx + gs + 5, yy - 12, 50, 200)
                gs = gs + 11
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                '}の時
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp1, xx + gs + 3, yy - 12, 50, 200)
                gs = gs + 14 - 5 + 3
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Square root segment: the same extraction as for $ yields the radicand s1, which
                ' is drawn after a √ glyph, one character per step.
                st = st.Remove(0, 1) + "   "
                m1 = st.IndexOf("&")
                s1 = Microsoft.VisualBasic.Left(st, m1)
                s = ""
                '空白を入れる
                For sp = 1 To s1.Length + 2
                    s += " "
                Next
                '削除
                st = st.Remove(0, m1) + s
                '記号
                g.DrawString("√", fnt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 22
                ' rs keeps the offset where the radicand begins, so the overline drawn after the
                ' loop spans from there to the final gs.
                rs = gs
                For ci = 1 To s1.Length
                    If Microsoft.VisualBasic.Left(s1, 1) >= "a" And Microsoft.VisualBasic.Left(s1, cou) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(s1, 1), fntcc, Brushes.Black, xx + gs, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(s1, 1) = "m" Or Microsoft.VisualBasic.Left(s1, 1) = "w" Then
                            gs = gs + 22
                        Else
                            gs = gs + 15
                        End If
                        i = i + 1
                    ElseIf Microsoft.VisualBasic.Left(s1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy)
                        gs = gs + 12
                        i = i + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(s1, 1), fnt, Brushes.Black, xx + gs, yy)
                        ' Characters from ( up to 9 (digits, brackets, + - * / , .) take 14 pixels
                        ' and anything else takes 28. Unlike the outer branch, each counts as one
                        ' unit.
                        If Microsoft.VisualBasic.Left(s1, 1) >= "(" And Microsoft.VisualBasic.Left(s1, cou) < ":" Then
                            gs = gs + 14
                            i = i + 1
                        Else
                            gs = gs + 28
                            i = i + 1
                        End If
                    End If
                    s1 = s1.Remove(0, 1)
                Next
                ' Overline for the radicand, one pixel below yy, from rs to the final offset.
                g.DrawLine(pen1b, xx + rs, yy + 1, xx + gs, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                m1 = st.IndexOf("@")
                s1 = Microsoft.VisualBasic.Left(st, m1)
                s = ""
                '空白を入れる
                For sp = 1 To s1.Length + 2
                    s += " "
                Next
                '削除
                st = st.Remove(0, m1) + s

                ' @ segments are drawn in the regular font at 16 pixels and one unit per
                ' character.
                g.DrawString(s1, fnt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + s1.Length * 16
                i = i + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                m1 = st.IndexOf("¢")
                s1 = Microsoft.VisualBasic.Left(st, m1)
                s = ""
                '空白を入れる
                For sp = 1 To s1.Length + 2
                    s += " "
                Next
                '削除
                st = st.Remove(0, m1) + s

                g.DrawString(s1, fnt, Brushes.Black, xx + gs + 3, yy)
                ' ¢ segments get an upper arc over the text, sweeping 170 degrees from 185. The
                ' arc is 24 pixels wide for a two-character segment and 36 for any other length.
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + gs + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + gs + 8, yy - 2, 36, 10, 185, 170)
                End If
                gs = gs + s1.Length * 16
                i = i + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' ± is built from a + and a - stacked 10 pixels apart, taking 17 pixels.
                g.DrawString("+", fnt, Brushes.Black, xx + gs + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + gs + 3, yy + 8)
                gs = gs + 17
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                i = i + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' Fraction #num/den#: the numerator s0 is taken up to the / and the denominator s2
                ' up to the closing #. Spaces are appended after each cut for the same loop-count
                ' reason as above. For "#1/2#", s0 = "1" and s2 = "2".
                st = st.Remove(0, 1) + "  "
                m1 = st.IndexOf("/")
                s0 = Microsoft.VisualBasic.Left(st, m1)
                st = st.Remove(0, m1 + 1) + "                   　  "
                m1 = st.IndexOf("#")
                s2 = Microsoft.VisualBasic.Left(st, m1)
                st = st.Remove(0, m1) + "                    　 "
                ' Two pixels of lead come before the fraction. A numerator of 0 is then drawn as a
                ' plain 0, and a denominator of 1 as the bare numerator, both on the baseline
                ' without a bar.
                gs = gs + 2

                '分数
                If s0 = "0" Then
                    'ゼロの時
                    g.DrawString("0", fnt, Brushes.Black, xx + gs, yy)
                    gs = gs + 15
                    i = i + 1
                ElseIf s2 = "1" Then
                    '分母なし
                    g.DrawString(s0, fnt, Brushes.Black, xx + gs, yy)
                    gs = gs + s0.Length * 15
                    i = i + s0.ToString.Length
                ElseIf s0.ToString.Length < s2.ToString.Length Then
                    '分母の長さが長い時

                    '分子が短いときの長さ加算
                    sa = (s2.ToString.Length - s0.ToString.Length) * 7
                    ' Shorter numerator: sa adds 7 pixels per missing character to centre it over
                    ' the denominator, so s0 = "1" with s2 = "12" gives sa = 7. The numerator row
                    ' is at yy - 12, the denominator at yy + 11 and the bar at yy + 13.
                    le = xx + gs + 5
                    cr = 0
                    ri = 0
                    rr = 0
                    ss = 0
                    pm = 0
                    For j = 0 To s0.Length - 1
                        If s0.Substring(j, 1) = "√" Then
                            '分子平方根
                            g.DrawString("√", fnt, Brushes.Black, le + sa, yy - 12)
                            ri = le + 15 + 5
                            le = le + 15 + 2
                            cr = 6
                            ss = 2
                            rx = le
                            ' rn counts the characters from the √ to the end of the numerator. The
                            ' overline drawn after the loop spans 15 pixels per counted character
                            ' less 7, which is 23 pixels for "√3".
                            rn = s0.Length - s0.IndexOf("√")
                        ElseIf s0.Substring(j, 1) = "Æ" Then
                            '分子加減
                            g.DrawString("+", fnt, Brushes.Black, le + sa, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, le + sa, yy - 4)
                            le = le + 14
                        ElseIf s0.Substring(j, 1) = "^" Then
                            '分子平方
                            g.DrawString("2", fntt, Brushes.Black, le + sa + 4, yy - 12)
                            le = le + 10
                        ElseIf s0.Substring(j, 1) = "~" Then
                            '分子立方
                            g.DrawString("3", fntt, Brushes.Black, le + sa + 4, yy - 12)
                            le = le + 10
                        ElseIf s0.Substring(j, 1) >= "a" And s0.Substring(j, 1) <= "z" Then
                            g.DrawString(s0.Substring(j, 1), fntcc, Brushes.Black, le + sa, yy - 12 - 5 + 2)
                            le = le + 14
                        Else
                            g.DrawString(s0.Substring(j, 1), fnt, Brushes.Black, le + sa, yy - 12)
                            le = le + 14
                        End If
                        '分子二条線
                        If cr = 6 Then
                            If s0.Substring(j, 1) = "+" Or s0.Substring(j, 1) = "-" Then
                                '分子平方根
                                pm = le + 5 - 14
                            End If
                        End If
                    Next
                    If s0.IndexOf("√") >= 0 Then g.DrawLine(pen1b, rx + sa, yy - 11, rx + sa + 15 * (rn) - 7, yy - 11)

                    For j = 0 To s2.Length - 1
                        If s2.Substring(j, 1) >= "a" And s2.Substring(j, 1) <= "z" Then
                            ' Denominator characters are placed on a fixed 15-pixel grid from xx +
                            ' gs + 5, while the numerator's step depends on each glyph.
                            g.DrawString(s2.Substring(j, 1), fntcc, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf s2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(j, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(j, 1) = "ß" Then
                            ''分母平方根
                            g.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 8)
                            ' ß and á draw a lowered √ with an overline 10 or 25 pixels long and
                            ' set ru. The denominator characters after them then drop to yy + 15
                            ' under that line. ru stays set for the rest of the call unless a Ý
                            ' clears it.
                            ru = True
                            g.DrawLine(pen1b, xx + gs + 15 + 15 * (j + 1), 25 + yy - 9, xx + gs + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf s2.Substring(j, 1) = "á" Then
                            'ねじれなし
                            g.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 8)
                            ru = True
                            g.DrawLine(pen1b, xx + gs + 15 + 15 * (j + 1), 25 + yy - 9, xx + gs + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            If ru = False Then
                                g.DrawString(s2.Substring(j, 1), fnt, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(s2.Substring(j, 1), fnt, Brushes.Black, xx + gs + 5 + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Bar width comes from the denominator: 13 pixels per character plus 5, drawn
                    ' from +5 to h + 13. For a two-character denominator h = 31, so the bar runs
                    ' 39 pixels and gs advances 43.
                    h = s2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + gs + 5, 25 + yy - 12, xx + gs + h + 13, 25 + yy - 12)
                    gs = gs + h + 7 + 5
                    ' The fraction counts as the denominator's length plus one unit.
                    i = i + s2.ToString.Length + 1
                Else

                    '分母の長さが短い時

                    '分母が短いときの長さ加算
                    sa = (s0.ToString.Length - s2.ToString.Length) * 7
                    ' Numerator at least as long: sa now shifts the denominator right instead, by
                    ' 7 pixels per character of difference, and the numerator starts at xx + gs +
                    ' 5.
                    le = xx + gs + 5
                    cr = 0
                    ri = 0
                    rr = 0
                    ss = 0
                    pm = 0
                    For j = 0 To s0.Length - 1
                        If s0.Substring(j, 1) = "√" Then
                            '分子平方根
                            g.DrawString("√", fnt, Brushes.Black, le, yy - 12)
                            ' ri marks where the radical's overline starts, 20 pixels after the √
                            ' glyph. A √ in the numerator also makes cr widen the bar by 6 pixels
                            ' and ss shift the denominator 2 pixels.
                            ri = le + 15 + 5
                            le = le + 15 + 2
                            cr = 6
                            ss = 2
                        ElseIf s0.Substring(j, 1) = "Æ" Then
                            '分子加減
                            g.DrawString("+", fnt, Brushes.Black, le, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, le, yy - 4)
                            le = le + 14
                        ElseIf s0.Substring(j, 1) = "^" Then
                            '分子平方
                            g.DrawString("2", fntt, Brushes.Black, le + 4, yy - 12)
                            le = le + 10
                        ElseIf s0.Substring(j, 1) = "~" Then
                            '分子立方
                            g.DrawString("3", fntt, Brushes.Black, le + 4, yy - 12)
                            le = le + 10
                        ElseIf s0.Substring(j, 1) >= "a" And s0.Substring(j, 1) <= "z" Then
                            g.DrawString(s0.Substring(j, 1), fntcc, Brushes.Black, le, yy - 12 - 5)
                            le = le + 14
                        Else
                            g.DrawString(s0.Substring(j, 1), fnt, Brushes.Black, le, yy - 12)
                            le = le + 14
                        End If
                        '分子二条線
                        If cr = 6 Then
                            ' After a √, each later + or - overwrites pm with that sign's left
                            ' edge plus 5, so the overline stops before the last sign. For √2+1
                            ' the overline covers only the 2.
                            If s0.Substring(j, 1) = "+" Or s0.Substring(j, 1) = "-" Then
                                '分子平方根
                                pm = le + 5 - 14
                            End If
                        End If
                    Next
                    '分子二条線
                    If cr = 6 Then
                        ' rr is the numerator's right end plus 5. When no sign was recorded, pm
                        ' stays 0 and the overline runs to rr.
                        rr = le + 5
                        If rr > pm And pm > 0 Then
                            '分子短かい時
                            g.DrawLine(pen1b, ri, yy - 11, pm, yy - 11)
                        Else
                            '分子長い時
                            g.DrawLine(pen1b, ri, yy - 11, rr, yy - 11)
                        End If
                    End If
                    ' The denominator is drawn on the same 15-pixel grid, pushed right by sa and
                    ' by ss when the numerator holds a radical.
                    For j = 0 To s2.Length - 1
                        If s2.Substring(j, 1) >= "a" And s2.Substring(j, 1) <= "z" Then
                            g.DrawString(s2.Substring(j, 1), fntcc, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf s2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(j, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(j, 1) = "ß" Then
                            ''分母平方根
                            g.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 8)
                            ru = True
                            g.DrawLine(pen1b, xx + gs + 15 + sa + ss + 15 * (j + 1), 25 + yy - 9, xx + gs + 15 + sa + ss + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf s2.Substring(j, 1) = "á" Then
                            'ねじれなし
                            g.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 8)
                            ru = True
                            g.DrawLine(pen1b, xx + gs + 15 + sa + ss + 15 * (j + 1), 25 + yy - 9, xx + gs + 15 + sa + ss + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            If ru = False Then
                                g.DrawString(s2.Substring(j, 1), fnt, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(s2.Substring(j, 1), fnt, Brushes.Black, xx + gs + 5 + sa + ss + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    '線
                    h = s0.ToString.Length * 14 + 5
                    ' Bar width follows the numerator: 14 pixels per character plus 5, plus cr
                    ' when a radical is present. For s0 = "12" and s2 = "3", sa = 7 and h = 33, so
                    ' the bar spans from +5 to +40 and gs advances 40.
                    g.DrawLine(pen1b, xx + gs + 5, 25 + yy - 12, xx + gs + h + 7 + cr, 25 + yy - 12)
                    gs = gs + h + 7 + 5 + cr - 5
                    ' The fraction counts as the numerator's length plus one unit.
                    i = i + s0.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn as it is. When its Length equals LenB, it advances
                ' 14 pixels and counts one unit. Otherwise it advances 28 pixels (12 for °) and
                ' counts two units, so su * 2 units hold su such characters.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + gs, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    gs = gs + 14
                    i = i + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        gs = gs + 12
                    Else
                        gs = gs + 28
                    End If
                    i = i + 2
                End If
            End If
            ' Wrap test: su is the line width in two-unit characters. With su = 20, the line
            ' breaks once i reaches 40 or gs passes 540 pixels.
            If i >= su * 2 Or gs > 27 * su Then
                '。，　，　，の時
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    ' A period or comma of either width that comes next is drawn at the end of the
                    ' current line instead of starting the next one. Appending a space and
                    ' removing the current character here means the strip at the end of the
                    ' iteration removes that punctuation.
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + gs, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                m2 = gs
                i = 0
                ' On a new line, yy moves down one pitch and the offset and unit count start again
                ' from zero.
                yy = yy + cc
                gs = 0
            End If
            '一文字ｽﾄﾘ消去
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are released; g, the fonts and pen1b are not
        ' created here.
        g1.Dispose()
        bmp1.Dispose()
    End Sub
End Class
