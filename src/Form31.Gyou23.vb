' Lays out one string of marked-up math text on the g3 surface, left to right, wrapping into rows
' 40 px apart, and computes least common multiples. Gyou23 reads st one character at a time. Plain
' characters are drawn directly. Marker characters switch modes or draw superscripts, tall
' brackets, roots, plus-minus signs and stacked fractions, and paired markers such as $…$ or #…/…#
' are cut out of st as a whole. Two running counters, the pixel offset x and the width-unit count
' uu, decide when a row is full. Smallbai is independent and uses a divisor search.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy are the drawing origin, st is the marked-up text, and su sets the row width: a row
    ''' breaks once uu reaches su*2 or x passes 27*su pixels, so su = 10 breaks after 20 units or
    ''' beyond 270 px.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' x is the pen offset from xx on the current row, and uu is the width-unit count that is
        ' reset at each row break; hosei, sa, yy2, motoxx and owari hold the layout state for a
        ' single fraction.
        Dim i, jj, x, xx2, xx3, yy2, motoxx, moto2, hosei, uu, sagex, wide, dan, owari, sa, motox As Integer
        Dim s, t, bunsi, bunbo As String
        ' Scratch bitmap for bracket glyphs; each one is drawn here and then stretched onto g3 at
        ' twice its height.
        Dim b1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(b1)
        ' Vertical distance between wrapped rows.
        dan = 40
        ' Moves the baseline down 12 px so that superscripts and numerators drawn at yy - 12 do
        ' not rise above the caller's yy.
        yy = 12 + yy
        x = 0
        uu = 0
        Dim zukei As Boolean
        ' The bound is taken once from the starting length, and each pass removes exactly one
        ' character at its end. Branches that consume a whole delimited token pad st with spaces
        ' so it never runs out before the last pass.
        For i = 1 To st.Length
            ' zukei selects the denominator height, 8 px lower when set; the denominator √ markers
            ' also set it, and it stays set for the rest of the call.
            If Strings.Left(st, 1) = "Þ" Then '図形側の筆算
                zukei = 1
            ElseIf Strings.Left(st, 1) = "Ý" Then '縦式側の筆算
                zukei = 0
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then '↓-６ずらして表示
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "$" Then '$を求める
                ' Drops the opening marker and pads st; xx2 is then the length of the enclosed
                ' text, so the marker must be closed or IndexOf returns -1 and Left fails.
                st = st.Remove(0, 1) + "   "
                xx2 = st.IndexOf("$")
                s = Strings.Left(st, xx2)
                t = ""
                For jj = 1 To s.Length + 2
                    t = t + " "
                Next
                ' Leaves the closing marker at the front, where the Remove at the end of this pass
                ' consumes it; the added spaces make up for the characters taken in one step.
                st = st.Remove(0, xx2) + t
                g3.DrawString(s, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + s.Length * 32
                uu = uu + s.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Only the top 35 rows are cleared, which is enough for one glyph drawn at y = 0,
                ' so the previous bracket does not show through.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(b1, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(b1, xx + x + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px against 11 px for opening ones, because they are
                ' drawn 2 px further left inside their box.
                x = x + 14 - 5 + 3
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(b1, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(b1, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                xx2 = st.IndexOf("&")
                s = Strings.Left(st, xx2)
                t = ""
                For jj = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, xx2) + t
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 22
                ' Remembers where the radicand starts, which is the left end of the overbar.
                motox = x
                For jj = 1 To s.Length
                    If Strings.Left(s, 1) >= "a" And Strings.Left(s, i) < "{" Then '↓-６ずらして表示
                        g3.DrawString(Strings.Left(s, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                        If Strings.Left(s, 1) = "m" Or Strings.Left(s, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If
                        uu = uu + 1
                    ElseIf Strings.Left(s, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                        x = x + 12
                        uu = uu + 1
                    Else
                        g3.DrawString(Strings.Left(s, 1), fnt, Brushes.Black, xx + x, yy)
                        ' Characters from "(" through "9", which covers digits, brackets and + - *
                        ' / , ., advance 14 px; any other character advances 28 px.
                        If Strings.Left(s, 1) >= "(" And Strings.Left(s, i) < ":" Then
                            x = x + 14
                            uu = uu + 1
                        Else
                            x = x + 28
                            uu = uu + 1
                        End If
                    End If
                    s = s.Remove(0, 1)
                Next
                ' The bar sits 1 px below the baseline y, level with the top of the raised √
                ' glyph.
                g3.DrawLine(pen1b, xx + motox, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '定数で計算の場合の　@･･･@
                st = st.Remove(0, 1) + "   "
                xx2 = st.IndexOf("@")
                s = Strings.Left(st, xx2)
                t = ""
                For jj = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, xx2) + t
                ' @text@ is drawn as plain fnt text at 16 px per character.
                g3.DrawString(s, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + s.Length * 16
                uu = uu + s.Length
            ElseIf Strings.Left(st, 1) = "¢" Then '分数の場合の　¢･･･¢
                st = st.Remove(0, 1) + "   "
                xx2 = st.IndexOf("¢")
                s = Strings.Left(st, xx2)
                t = ""
                For jj = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, xx2) + t
                g3.DrawString(s, fnt, Brushes.Black, xx + x + 3, yy)
                ' A two-character run gets a 24 px arc, and anything else gets 36 px.
                If s.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + s.Length * 16
                uu = uu + s.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                uu = uu + 1
            ElseIf Strings.Left(st, 1) = "#" Then '分数の表示　#分子/分母#
                st = st.Remove(0, 1) + "  "
                xx2 = st.IndexOf("/")
                bunsi = Strings.Left(st, xx2)
                ' Cuts off the numerator and the slash; the long padding keeps st long enough for
                ' the fixed number of loop passes.
                st = st.Remove(0, xx2 + 1) + "                                       　  "
                xx2 = st.IndexOf("#")
                bunbo = Strings.Left(st, xx2)
                st = st.Remove(0, xx2) + "                                    　 "
                x = x + 2
                ' A numerator of "0" is drawn as a single 0, and a denominator of "1" as its
                ' numerator alone, both inline and with no bar.
                If bunsi = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    uu = uu + 1
                ElseIf bunbo = "1" Then
                    g3.DrawString(bunsi, fnt, Brushes.Black, xx + x, yy)
                    x = x + (bunsi.Length) * 15
                    uu = uu + bunsi.ToString.Length
                ElseIf bunsi.ToString.Length < bunbo.ToString.Length Then 'a/(b+1)等
                    hosei = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                    xx3 = xx + x + 5
                    yy2 = 0
                    motoxx = 0
                    sagex = 0
                    sa = 0
                    owari = 0
                    ' xx3 walks the numerator from left to right; √ advances 17 px and sets yy2 =
                    ' 6 and sa = 2, ^ gives a small raised 2 and advances 10 px, and other
                    ' characters advance 14 px.
                    For jj = 0 To bunsi.Length - 1 '分子のルートや＋－を表示
                        If bunsi.Substring(jj, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx3 + hosei, yy - 12)
                            motoxx = xx3 + 15 + 5
                            xx3 = xx3 + 15 + 2
                            yy2 = 6
                            sa = 2
                        ElseIf bunsi.Substring(jj, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, xx3 + hosei, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, xx3 + hosei, yy - 4)
                            xx3 = xx3 + 14
                        ElseIf bunsi.Substring(jj, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx3 + hosei + 4, yy - 12 + 2)
                            xx3 = xx3 + 10
                        Else
                            If bunsi.Substring(jj, 1) >= "a" And bunsi.Substring(jj, 1) <= "z" Then
                                g3.DrawString(bunsi.Substring(jj, 1), fntcc, Brushes.Black, xx3 + hosei, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunsi.Substring(jj, 1), fnt, Brushes.Black, xx3 + hosei, yy - 12)
                            End If
                            xx3 = xx3 + 14
                        End If
                        ' After a √, each + or - moves owari to 5 px past that sign's left edge,
                        ' so the radical bar stops at the last sign instead of covering the terms
                        ' after it.
                        If yy2 = 6 Then
                            If bunsi.Substring(jj, 1) = "+" Or bunsi.Substring(jj, 1) = "-" Then
                                owari = xx3 + 5 - 14 'ルート線の最後の位置
                            End If
                        End If
                    Next
                    ' The radical bar runs from motoxx to owari if a sign was found before the
                    ' end, and otherwise to 5 px past the last numerator character; both ends
                    ' include the hosei shift used when drawing.
                    If yy2 = 6 Then
                        sagex = xx3 + 5 + hosei
                        If sagex > owari + hosei And owari > 0 Then
                            g3.DrawLine(pen1b, motoxx + hosei, yy - 11, owari + hosei, yy - 11)
                        Else
                            g3.DrawLine(pen1b, motoxx + hosei, yy - 11, sagex, yy - 11)
                        End If
                    End If
                    ' The denominator is drawn on a fixed 15 px grid starting 5 px right of x,
                    ' with letters raised 4 px.
                    For jj = 0 To bunbo.Length - 1 '分母を表示
                        If bunbo.Substring(jj, 1) >= "a" And bunbo.Substring(jj, 1) <= "z" Then
                            g3.DrawString(bunbo.Substring(jj, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 - 5 + 2)
                        ElseIf bunbo.Substring(jj, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 + 2)
                        ElseIf bunbo.Substring(jj, 1) = "ß" Then '√を上げずに表示
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                            zukei = 1
                            g3.DrawLine(pen1b, xx + x + 15 + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + 15 * (jj + 1) + 10, 25 + yy - 9)
                        ElseIf bunbo.Substring(jj, 1) = "á" Then '√を上げずに表示
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                            zukei = 1
                            g3.DrawLine(pen1b, xx + x + 15 + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + 15 * (jj + 1) + 25, 25 + yy - 9)
                        Else
                            If zukei = 0 Then
                                g3.DrawString(bunbo.Substring(jj, 1), fnt, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12)
                            Else
                                g3.DrawString(bunbo.Substring(jj, 1), fnt, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar width follows the denominator length; for a 3-character denominator,
                    ' wide = 44, so the bar spans xx + x + 5 to xx + x + 57 and x advances 56 px.
                    wide = bunbo.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + wide + 13, 25 + yy - 12)
                    x = x + wide + 7 + 5
                    uu = uu + bunbo.ToString.Length + 1
                Else 'a+1/(b+1)等
                    hosei = (bunsi.ToString.Length - bunbo.ToString.Length) * 7
                    xx3 = xx + x + 5
                    yy2 = 0
                    motoxx = 0
                    sagex = 0
                    sa = 0
                    owari = 0
                    For jj = 0 To bunsi.Length - 1 '分子のルートや＋－を表示
                        If bunsi.Substring(jj, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx3, yy - 12)
                            motoxx = xx3 + 15 + 5
                            xx3 = xx3 + 15 + 2
                            yy2 = 6
                            sa = 2
                        ElseIf bunsi.Substring(jj, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, xx3, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, xx3, yy - 4)
                            xx3 = xx3 + 14
                        ElseIf bunsi.Substring(jj, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx3 + 4, yy - 12)
                            xx3 = xx3 + 10
                        Else
                            If bunsi.Substring(jj, 1) >= "a" And bunsi.Substring(jj, 1) <= "z" Then
                                g3.DrawString(bunsi.Substring(jj, 1), fntcc, Brushes.Black, xx3, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunsi.Substring(jj, 1), fnt, Brushes.Black, xx3, yy - 12)
                            End If
                            xx3 = xx3 + 14
                        End If
                        If yy2 = 6 Then
                            If bunsi.Substring(jj, 1) = "+" Or bunsi.Substring(jj, 1) = "-" Then
                                owari = xx3 + 5 - 14 'ルート線の最後の位置
                            End If
                        End If
                    Next
                    ' Same radical-bar rule as above, but without hosei, because the numerator is
                    ' not shifted here.
                    If yy2 = 6 Then
                        sagex = xx3 + 5
                        If sagex > owari And owari > 0 Then
                            g3.DrawLine(pen1b, motoxx, yy - 11, owari, yy - 11)
                        Else
                            g3.DrawLine(pen1b, motoxx, yy - 11, sagex, yy - 11)
                        End If
                    End If
                    For jj = 0 To bunbo.Length - 1 '分母を表示
                        If bunbo.Substring(jj, 1) >= "a" And bunbo.Substring(jj, 1) <= "z" Then
                            g3.DrawString(bunbo.Substring(jj, 1), fntcc, Brushes.Black, xx + x + 5 + hosei + sa + 15 * jj, 23 + yy - 12 - 5 + 2)
                        ElseIf bunbo.Substring(jj, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + hosei + sa + 15 * jj, 23 + yy - 12 + 2)
                        ElseIf bunbo.Substring(jj, 1) = "ß" Then '√を上げずに表示
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + hosei + sa + 15 * jj, 23 + yy - 8)
                            zukei = 1
                            g3.DrawLine(pen1b, xx + x + 15 + hosei + sa + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + hosei + sa + 15 * (jj + 1) + 10, 25 + yy - 9)
                        ElseIf bunbo.Substring(jj, 1) = "á" Then '√を上げずに表示
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + hosei + sa + 15 * jj, 23 + yy - 8)
                            zukei = 1
                            g3.DrawLine(pen1b, xx + x + 15 + hosei + sa + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + hosei + sa + 15 * (jj + 1) + 25, 25 + yy - 9)
                        Else
                            If zukei = 0 Then
                                g3.DrawString(bunbo.Substring(jj, 1), fnt, Brushes.Black, xx + x + 5 + hosei + sa + 15 * jj, 23 + yy - 12)
                            Else
                                g3.DrawString(bunbo.Substring(jj, 1), fnt, Brushes.Black, xx + x + 5 + hosei + sa + 15 * jj, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Here the bar width follows the numerator, and yy2 lengthens both the bar and
                    ' the advance by 6 px when a root was drawn.
                    wide = bunsi.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + wide + 7 + yy2, 25 + yy - 12)
                    x = x + wide + 7 + 5 + yy2 - 5
                    uu = uu + bunsi.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in fnt on the baseline.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                ' When LenB equals the character count, the character takes 14 px and one unit;
                ' otherwise it takes two units and 28 px, except ° which takes only 12 px.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    uu = uu + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    uu = uu + 2
                End If
            End If
            ' Row-full test, made after each character: su = 10 breaks once uu ≥ 20 or x > 270.
            If (uu >= su * 2) Or x > 27 * su Then
                ' A following 。，,｡ is drawn at the end of the full row and removed, so the next
                ' row does not begin with punctuation. The space appended first keeps the length
                ' of st unchanged.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                moto2 = x
                uu = 0
                yy = yy + dan
                x = 0
            End If
            ' Consumes the character handled in this pass, so Left(st, 1) is always the next one.
            st = st.Remove(0, 1)
        Next i
        g1.Dispose()
        b1.Dispose()
    End Sub
    ''' <summary>
    ''' Returns a least common multiple as aa/cc × bb/cc × cc, where cc is the largest common
    ''' divisor found among 1 to 400.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim i, cc As Integer
        ' Checks every i in the range and keeps the last one that divides both values; i = 1
        ' always qualifies, so cc is never 0.
        For i = 1 To 400
            If aa Mod i = 0 And bb Mod i = 0 Then
                cc = i
            End If
        Next
        ' Both divisions are exact because cc divides both values; for 12 and 18, cc = 6, which
        ' reduces them to 2 and 3, giving 2*3*6 = 36.
        aa = aa / cc
        bb = bb / cc
        Smallbai = aa * bb * cc
    End Function
End Class
