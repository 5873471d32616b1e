Imports System.Drawing.Drawing2D

Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy give the pen origin of the first line. st holds the markup, and su sets the line
    ''' limit that the wrap test near the end of the loop applies.
    ''' </summary>
    Public Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer) '日本語テキストに指定バイト数以内で折り返し記載


        Dim i As Integer , ii As Integer , iii As Integer
        Dim sx As String
        Dim ss As String
        Dim s1 As String
        Dim s2 As String , s3 As String
        Dim n As Integer , nn As Integer
        Dim k As Integer
        Dim stx As String
        Dim ue As String
        Dim nnx As Integer , nnn As Integer
        Dim h As Integer
        Dim mn As Integer
        Dim hs4 As Integer
        Dim nagasa1 As Integer , nagasa2 As Integer


        ' Scratch surface: a glyph is drawn here, then copied onto g scaled to a taller size. It
        ' is created before the empty-string test, so that early exit must dispose it too.
        Dim bmpp1 As New Bitmap(50, 100)
        Dim gr1 As Graphics = Graphics.FromImage(bmpp1)

        ' An empty st draws nothing. The bitmap and its Graphics are released before returning.
        If st = "" Then
            gr1.Dispose()
            bmpp1.Dispose()
            Exit Sub
        End If

        ' kakushi and naigaw pass a pending √ overbar from the ¶ branch to the next character
        ' handled by the general branch.
        Dim kakushi As Boolean = False
        ' uekomi persists for the whole call. Þ sets it, Ý clears it, and ß/á in a denominator
        ' also set it. While it is True, ordinary denominator characters are drawn 4 px lower.
        Dim uekomi As Boolean = False
        Dim kakko1r As Boolean = False
        ' simae2 toggles on each & inside a fraction: the first & opens a radical and the second
        ' draws its bar. The flag is shared by numerators, denominators and later fractions, so an
        ' unpaired & turns the next & into a closer.
        Dim simae2 As Boolean = False
        Dim t As Integer
        Dim u As Integer
        Dim v As Integer
        Dim w As Integer
        Dim naigaw As Integer
        Dim simae3 As Boolean = False
        Dim ue2 As Boolean = False

        ' v is the vertical distance added to yy at each wrap.
        v = 40 '次行送り
        ' Raised elements are drawn at yy - 12, so after this shift they land exactly on the
        ' caller's yy. Example: caller yy = 100 gives yy = 112, and a numerator is drawn at 100.
        yy = 12 + yy
        ' t is the pixel offset from xx on the current line. u counts narrow units on the line,
        ' where a wide character counts 2. Both reset at each wrap.
        t = 0 '１行最初の位置
        u = 0 'サンプル要素数カウント

        '***** 各文字列の処理
        For i = 1 To st.Length

            ' The toggle markers only switch uekomi. They add nothing to t or u, so they take no
            ' width.
            If Strings.Left(st, 1) = "Þ" Then '赤色
                uekomi = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                uekomi = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + t, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    t = t + 22
                Else
                    t = t + 15
                End If
                u = u + 1

            ElseIf Strings.Left(st, 1) = "$" Then

                ' Drops the opening $, then the run up to the closing $, leaving the closer to be
                ' removed at the end of the pass. The appended spaces replace the consumed
                ' characters, because the For bound was fixed at the starting length. A missing
                ' closer makes IndexOf return -1, and Strings.Left then throws.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("$")
                s1 = Strings.Left(st, n)
                s2 = ""

                For ii = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, n) + s2
                ' The whole run is drawn as one string in fnti and advances 32 px per character.
                g.DrawString(s1, fnti, Brushes.Black, xx + t + 3, yy)
                t = t + s1.Length * 32
                u = u + s1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px, for use as exponents. Each advances 12
                ' px.
                g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a small 3 or 4 on the line itself, not raised.
                g.DrawString("3", fntt, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Brackets are drawn into the top 50×35 of the scratch bitmap, then copied at
                ' double height (100 → 200). This gives a bracket tall enough to span a two-level
                ' fraction.
                gr1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gr1.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmpp1, xx + t + 5, yy - 12, 50, 200)
                t = t + 11
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then
                gr1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gr1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmpp1, xx + t + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px (14 - 5 + 3), while opening ones advance 11 px.
                t = t + 14 - 5 + 3
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then
                gr1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gr1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmpp1, xx + t + 5, yy - 12, 50, 200)
                t = t + 11
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then
                gr1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gr1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmpp1, xx + t + 3, yy - 12, 50, 200)
                t = t + 14 - 5 + 3
                u = u + 1

            ElseIf Strings.Left(st, 1) = "&" Then '下線
                ' The & run is treated as a radicand. It is consumed from st the same way as the $
                ' run, padding included.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("&")
                s1 = Strings.Left(st, n)
                s2 = ""

                For ii = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, n) + s2
                ' A √ is drawn first. ii keeps the offset just after it, so the bar drawn after
                ' the loop starts there.
                g.DrawString("√", fnt, Brushes.Black, xx + t + 3, yy)

                t = t + 22
                ii = t
                ' Each radicand character is drawn separately, so t grows by that glyph's own
                ' advance. Small ^, ~ and ¡ digits become 2, 3 and 4.
                For iii = 1 To s1.Length
                    If Strings.Left(s1, 1) >= "a" And Strings.Left(s1, i) < "{" Then
                        g.DrawString(Strings.Left(s1, 1), fntcc, Brushes.Black, xx + t, yy - 6 + 2)
                        If Strings.Left(s1, 1) = "m" Or Strings.Left(s1, 1) = "w" Then
                            t = t + 22
                        Else
                            t = t + 15
                        End If
                        u = u + 1

                    ElseIf Strings.Left(s1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + t + 4, yy)
                        t = t + 12
                        u = u + 1

                    ElseIf Strings.Left(s1, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + t + 4, yy)
                        t = t + 12
                        u = u + 1

                    ElseIf Strings.Left(s1, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + t + 4, yy)
                        t = t + 10
                        u = u + 1

                    Else
                        g.DrawString(Strings.Left(s1, 1), fnt, Brushes.Black, xx + t, yy)
                        ' Characters in the range from ( up to 9 advance 14 px, and all others
                        ' advance 28 px. Either way u grows by only 1 here.
                        If Strings.Left(s1, 1) >= "(" And Strings.Left(s1, i) < ":" Then
                            t = t + 14
                            u = u + 1
                        Else
                            t = t + 28
                            u = u + 1
                        End If

                    End If
                    ' Shifts s1 so that its first character is always the one to handle next.
                    s1 = s1.Remove(0, 1)
                Next
                ' The bar runs at yy + 1, along the top of the drawn text, from just after the √
                ' to 5 px past the last radicand glyph.
                g.DrawLine(pen1b, xx + ii, yy + 1, xx + t + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' The @ run is drawn as one fnt string at a fixed 16 px per character.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("@")
                s1 = Strings.Left(st, n)
                s2 = ""

                For ii = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, n) + s2
                g.DrawString(s1, fnt, Brushes.Black, xx + t + 3, yy)
                t = t + s1.Length * 16
                u = u + s1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' The ¢ run is drawn like @, then topped with an arc.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("¢")
                s1 = Strings.Left(st, n)
                s2 = ""

                For ii = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, n) + s2
                g.DrawString(s1, fnt, Brushes.Black, xx + t + 3, yy)
                ' A start angle of 185° with a sweep of 170° traces the upper half of the ellipse,
                ' so the arc arches over the text. It is 24 px wide for a two-character run and 36
                ' px wide otherwise.
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + t + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + t + 8, yy - 2, 36, 10, 185, 170)
                End If

                t = t + s1.Length * 16
                u = u + s1.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Stacks + over - (10 px lower) in one 17 px cell.
                g.DrawString("+", fnt, Brushes.Black, xx + t + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + t + 3, yy + 8)
                t = t + 17
                u = u + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                u = u + 1

            ElseIf Strings.Left(st, 1) = "¶" Then '√が画像枠からあふれる要注意　上に１０ドット　：　右に１０ドット
                ' The √ is drawn into the whole scratch bitmap, then copied at 1.8× height (100 →
                ' 180).
                gr1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gr1.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmpp1, xx + t + 5, yy - 12, 50, 180)
                ' Paints white over a 15×20 area starting 12 px right of the copied image's left
                ' edge, at the image's top.
                g.FillRectangle(Brushes.White, xx + t + 17, yy - 12, 15, 20)
                t = t + 13
                u = u + 1
                kakushi = True
                naigaw = xx + t + 3

            Else
                ' #num/den# is a fraction. ss is the text before / and sx is the text after it,
                ' both taken from the run up to the closing #.
                If Strings.Left(st, 1) = "#" Then
                    ue = st
                    ue = ue.Substring(1)
                    ue = SLeft(ue, ue.IndexOf("#"))
                    ss = SLeft(ue, ue.IndexOf("/"))
                    sx = SRight(ue, ue.Length - ue.IndexOf("/") - 1)

                    ' nnn and nnx are the pixel widths of numerator and denominator, as reported
                    ' by mojinagasa. They decide centering and the length of the fraction bar.
                    nnn = 0
                    nnx = 0
                    nnn = mojinagasa(ss)
                    nnx = mojinagasa(sx)
                    ' Removes the opening #, the numerator with its /, and the denominator,
                    ' stopping at the closing #. Each removal is followed by padding so later
                    ' passes still find characters.
                    st = st.Remove(0, 1) + "  "
                    n = st.IndexOf("/")

                    st = st.Remove(0, n + 1) + "                   　  " '0やき対策
                    n = st.IndexOf("#")
                    st = st.Remove(0, n) + "                    　 "

                    ' Gives a 2 px gap before any fraction form.
                    t = t + 2
                    ' A numerator of "0" is drawn as a plain 0. The denominator is ignored.
                    If ss = "0" Then
                        g.DrawString("0", fnt, Brushes.Black, xx + t, yy)
                        t = t + 15
                        u = u + 1
                    ElseIf sx = "1" Then
                        h = xx + t
                        For ik = 0 To ss.Length - 1
                            ' A √ inside the part records where its bar starts (nn) and the width
                            ' of everything after the first √ (nagasa2). The bar is drawn once the
                            ' loop ends.
                            If ss.Substring(ik, 1) = "√" Then
                                stx = SRight(ss, ss.Length - ss.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, h, yy)

                                h = h + 15 + 2
                                nn = h
                                nagasa2 = mojinagasa(stx)
                                simae3 = True
                            ElseIf ss.Substring(ik, 1) = "&" Then '下線挿入
                                If simae2 = False Then
                                    g.DrawString("√", fnt, Brushes.Black, h, yy)
                                    s1 = ss.Substring(ik)
                                    h = h + 15 + 2
                                    ii = h
                                    s1 = SRight(s1, s1.Length - 1)
                                    simae2 = True
                                    s1 = SLeft(s1, s1.IndexOf("&"))
                                    nagasa1 = mojinagasa(s1)
                                Else
                                    g.DrawLine(pen1b, ii, yy + 1, ii + nagasa1 + 5, yy + 1)
                                    simae2 = False
                                End If
                            ElseIf ss.Substring(ik, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, h, yy - 14 + 12)
                                g.DrawString("-", fnt, Brushes.Black, h, yy - 4 + 11)
                                h = h + 14
                            ElseIf ss.Substring(ik, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, h + 4, yy - 12 + 12)
                                h = h + 10
                            ElseIf ss.Substring(ik, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, h + 4, yy - 12 + 12)
                                h = h + 10

                            ElseIf ss.Substring(ik, 1) >= "a" And ss.Substring(ik, 1) <= "z" Then
                                g.DrawString(ss.Substring(ik, 1), fntcc, Brushes.Black, h, yy - 12 - 5 + 12)

                                If ss.Substring(ik, 1) = "m" Or ss.Substring(ik, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                g.DrawString(ss.Substring(ik, 1), fnt, Brushes.Black, h, yy - 12 + 12)
                                If LenB(ss.Substring(ik, 1)) = 2 Then
                                    h = h + 28
                                Else
                                    h = h + 14
                                End If

                            End If
                        Next
                        ' The bar for a lone √ covers the rest of the part, plus 5 px.
                        If simae3 = True Then
                            g.DrawLine(pen1b, nn, yy + 1, nn + nagasa2 + 5, yy + 1)
                            simae3 = False
                        End If
                        ' The line advances by the measured width less 5 px, because the inline
                        ' form has no fraction padding.
                        t = t + nnn - 5
                        u = u + ss.Length + sx.Length + 1
                    ElseIf nnn < nnx Then
                        mn = CInt((nnx - nnn) / 2)
                        ' Numerator glyphs sit 12 px above yy, on the caller's original baseline,
                        ' with mn added to every x.
                        h = xx + t + 5
                        For ik = 0 To ss.Length - 1
                            If ss.Substring(ik, 1) = "√" Then
                                stx = SRight(ss, ss.Length - ss.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, h + mn, yy - 12)
                                h = h + 15 + 2
                                nn = h
                                nagasa2 = mojinagasa(stx)
                                simae3 = True
                            ElseIf ss.Substring(ik, 1) = "&" Then '下線挿入
                                If simae2 = False Then
                                    g.DrawString("√", fnt, Brushes.Black, h + mn, yy - 12)
                                    s1 = ss.Substring(ik)
                                    h = h + 15 + 2
                                    ii = h
                                    s1 = SRight(s1, s1.Length - 1)
                                    simae2 = True
                                    s1 = SLeft(s1, s1.IndexOf("&"))
                                    nagasa1 = mojinagasa(s1)
                                Else
                                    ' Closing & bar for a numerator radical, drawn at yy - 11 just
                                    ' above the numerator text.
                                    g.DrawLine(pen1b, ii + mn, yy - 11, ii + mn + nagasa1 + 5, yy - 11)
                                    simae2 = False
                                End If
                            ElseIf ss.Substring(ik, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, h + mn, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, h + mn, yy - 4)
                                h = h + 14
                            ElseIf ss.Substring(ik, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, h + mn + 4, yy - 12)
                                h = h + 10
                            ElseIf ss.Substring(ik, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, h + mn + 4, yy - 12)
                                h = h + 10

                            ElseIf ss.Substring(ik, 1) >= "a" And ss.Substring(ik, 1) <= "z" Then
                                g.DrawString(ss.Substring(ik, 1), fntcc, Brushes.Black, h + mn, yy - 12 - 5 + 2)

                                If ss.Substring(ik, 1) = "m" Or ss.Substring(ik, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                g.DrawString(ss.Substring(ik, 1), fnt, Brushes.Black, h + mn, yy - 12)
                                If LenB(ss.Substring(ik, 1)) = 2 Then
                                    h = h + 28
                                Else
                                    h = h + 14
                                End If

                            End If

                        Next
                        If simae3 = True Then
                            g.DrawLine(pen1b, nn + mn, yy - 11, nn + mn + nagasa2 + 5, yy - 11)
                            simae3 = False
                        End If

                        ' The denominator restarts at the same left edge as the numerator. It is
                        ' not shifted, since it is the wider part.
                        h = xx + t + 5
                        For ik = 0 To sx.Length - 1
                            ' In the denominator, the measured text starts at the √ itself, so its
                            ' later bar is shortened by 5 px, not lengthened.
                            If sx.Substring(ik, 1) = "√" Then
                                g.DrawString(sx.Substring(ik, 1), fnt, Brushes.Black, h, 23 + yy - 8)
                                h = h + 15 + 2
                                hs4 = h
                                s1 = sx.Substring(sx.IndexOf("√"))
                                nagasa1 = mojinagasa(s1)
                                ue2 = True
                            ElseIf sx.Substring(ik, 1) = "&" Then '下線挿入
                                If simae2 = False Then
                                    g.DrawString("√", fnt, Brushes.Black, h, 23 + yy - 8)
                                    s1 = sx.Substring(ik)
                                    h = h + 15 + 2
                                    ii = h
                                    s1 = SRight(s1, s1.Length - 1)
                                    simae2 = True
                                    s1 = SLeft(s1, s1.IndexOf("&"))
                                    nagasa1 = mojinagasa(s1)
                                Else
                                    ' Denominator radical bars sit at yy + 16, 3 px below the
                                    ' fraction bar at yy + 13.
                                    g.DrawLine(pen1b, ii, 25 + yy - 9, ii + nagasa1 + 5, 25 + yy - 9)
                                    simae2 = False
                                End If

                            ElseIf sx.Substring(ik, 1) >= "a" And sx.Substring(ik, 1) <= "z" Then
                                g.DrawString(sx.Substring(ik, 1), fntcc, Brushes.Black, h, 23 + yy - 12 - 5 + 2)
                                If sx.Substring(ik, 1) = "m" Or sx.Substring(ik, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                ' Small exponents in the denominator get no extra 4 px inset,
                                ' unlike in the numerator.
                                If sx.Substring(ik, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, h, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf sx.Substring(ik, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, h, 23 + yy - 12 + 2)
                                    h = h + 10

                                ElseIf sx.Substring(ik, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, h, 23 + yy - 8)
                                    uekomi = True
                                    h = h + 15 + 2
                                    g.DrawLine(pen1b, h, 25 + yy - 9, h + 18, 25 + yy - 9)
                                ElseIf sx.Substring(ik, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, h, 23 + yy - 8)
                                    h = h + 15 + 2
                                    uekomi = True
                                    g.DrawLine(pen1b, h, 25 + yy - 9, h + 33, 25 + yy - 9)
                                ElseIf uekomi = False Then
                                    g.DrawString(sx.Substring(ik, 1), fnt, Brushes.Black, h, 23 + yy - 12)
                                    If LenB(sx.Substring(ik, 1)) = 2 Then
                                        h = h + 28
                                    Else
                                        h = h + 14
                                    End If
                                Else
                                    g.DrawString(sx.Substring(ik, 1), fnt, Brushes.Black, h, 23 + yy - 8)
                                    If LenB(sx.Substring(ik, 1)) = 2 Then
                                        h = h + 28
                                    Else
                                        h = h + 14
                                    End If
                                End If
                            End If
                        Next
                        ' Draws the bar for a denominator √ that had no & pair.
                        If ue2 = True Then
                            g.DrawLine(pen1b, hs4, 25 + yy - 9, hs4 + nagasa1 - 5, 25 + yy - 9)
                            ue2 = False
                        End If
                        ' Fraction bar at yy + 13. It is 13 px longer than the wider part, which
                        ' here is the denominator.
                        g.DrawLine(pen1b, xx + t + 5, 25 + yy - 12, xx + t + nnx + 13 + 5, 25 + yy - 12)
                        ' The line advances by the wider width plus 17 px. u counts only the
                        ' denominator and one extra unit.
                        t = t + nnx + 7 + 5 + 5
                        u = u + sx.ToString.Length + 1
                    Else
                        ' The numerator is wider, or both are equal, so mn now shifts only the
                        ' denominator. Equal widths give mn = 0.
                        mn = CInt((nnn - nnx) / 2)

                        h = xx + t + 5
                        For ik = 0 To ss.Length - 1
                            If ss.Substring(ik, 1) = "√" Then
                                stx = SRight(ss, ss.Length - ss.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, h, yy - 12)
                                h = h + 15 + 2
                                nn = h
                                nagasa2 = mojinagasa(stx)
                                simae3 = True

                            ElseIf ss.Substring(ik, 1) = "&" Then '下線挿入
                                If simae2 = False Then
                                    g.DrawString("√", fnt, Brushes.Black, h, yy - 12)
                                    s1 = ss.Substring(ik)
                                    h = h + 15 + 2
                                    ii = h
                                    s1 = SRight(s1, s1.Length - 1)
                                    simae2 = True
                                    s1 = SLeft(s1, s1.IndexOf("&"))
                                    nagasa1 = mojinagasa(s1)
                                Else
                                    g.DrawLine(pen1b, ii, yy - 11, ii + nagasa1 + 5, yy - 11)
                                    simae2 = False
                                End If

                            ElseIf ss.Substring(ik, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, h, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, h, yy - 4)
                                h = h + 14
                            ElseIf ss.Substring(ik, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, h + 4, yy - 12)
                                h = h + 10
                            ElseIf ss.Substring(ik, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, h + 4, yy - 12)
                                h = h + 10
                            ElseIf ss.Substring(ik, 1) >= "a" And ss.Substring(ik, 1) <= "z" Then
                                g.DrawString(ss.Substring(ik, 1), fntcc, Brushes.Black, h, yy - 12 - 5)

                                If ss.Substring(ik, 1) = "m" Or ss.Substring(ik, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                g.DrawString(ss.Substring(ik, 1), fnt, Brushes.Black, h, yy - 12)
                                If LenB(ss.Substring(ik, 1)) = 2 Then
                                    h = h + 28
                                Else
                                    h = h + 14
                                End If
                            End If

                        Next
                        If simae3 = True Then
                            g.DrawLine(pen1b, nn, yy - 11, nn + nagasa2 + 5, yy - 11)
                            simae3 = False
                        End If

                        ' The numerator was drawn at the left edge without mn. Every denominator x
                        ' below adds mn to center it.
                        h = t + xx + 5
                        For ik = 0 To sx.Length - 1
                            If sx.Substring(ik, 1) = "√" Then
                                g.DrawString(sx.Substring(ik, 1), fnt, Brushes.Black, h + mn, 23 + yy - 8)
                                h = h + 15 + 2
                                hs4 = h
                                s1 = sx.Substring(sx.IndexOf("√"))
                                nagasa1 = mojinagasa(s1)
                                ue2 = True

                            ElseIf sx.Substring(ik, 1) = "&" Then '下線挿入
                                If simae2 = False Then
                                    g.DrawString("√", fnt, Brushes.Black, h + mn, 23 + yy - 8)
                                    s1 = sx.Substring(ik)
                                    h = h + 15 + 2
                                    ii = h
                                    s1 = SRight(s1, s1.Length - 1)
                                    simae2 = True
                                    s1 = SLeft(s1, s1.IndexOf("&"))
                                    nagasa1 = mojinagasa(s1)

                                Else
                                    g.DrawLine(pen1b, ii + mn, 25 + yy - 9, ii + nagasa1 + 5 + mn, 25 + yy - 9)
                                    simae2 = False
                                End If
                            ElseIf sx.Substring(ik, 1) >= "a" And sx.Substring(ik, 1) <= "z" Then
                                g.DrawString(sx.Substring(ik, 1), fntcc, Brushes.Black, h + mn, 23 + yy - 12 - 5 + 2)
                                If sx.Substring(ik, 1) = "m" Or sx.Substring(ik, 1) = "w" Then
                                    h = h + 22
                                Else
                                    h = h + 15
                                End If
                            Else
                                If sx.Substring(ik, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, h + mn, 23 + yy - 12 + 2)
                                    h = h + 10
                                ElseIf sx.Substring(ik, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, h + mn, 23 + yy - 12 + 2)
                                    h = h + 10

                                ElseIf sx.Substring(ik, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, h + mn, 23 + yy - 8)
                                    uekomi = True
                                    h = h + 15 + 2
                                    g.DrawLine(pen1b, h + mn, 25 + yy - 9, h + 18 + mn, 25 + yy - 9)
                                ElseIf sx.Substring(ik, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, h + mn, 23 + yy - 8)
                                    h = h + 15 + 2
                                    uekomi = True
                                    g.DrawLine(pen1b, h + mn, 25 + yy - 9, h + 33 + mn, 25 + yy - 9)
                                ElseIf uekomi = False Then
                                    g.DrawString(sx.Substring(ik, 1), fnt, Brushes.Black, h + mn, 23 + yy - 12)
                                    If LenB(sx.Substring(ik, 1)) = 2 Then
                                        h = h + 28
                                    Else
                                        h = h + 14
                                    End If
                                Else
                                    g.DrawString(sx.Substring(ik, 1), fnt, Brushes.Black, h + mn, 23 + yy - 8)
                                    If LenB(sx.Substring(ik, 1)) = 2 Then
                                        h = h + 28
                                    Else
                                        h = h + 14
                                    End If
                                End If
                            End If
                        Next
                        If ue2 = True Then
                            g.DrawLine(pen1b, hs4 + mn, 25 + yy - 9, hs4 + nagasa1 - 5 + mn, 25 + yy - 9)
                            ue2 = False
                        End If

                        ' The bar and the advance follow the numerator width nnn, because it is
                        ' the wider part.
                        g.DrawLine(pen1b, xx + t + 5, 25 + yy - 12, xx + t + nnn + 13 + 5, 25 + yy - 12)
                        t = t + nnn + 7 + 5 + 5
                        u = u + ss.ToString.Length + 1
                    End If

                Else '通常文字列
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + t, yy)
                    ' When LenB equals the character count, the character is treated as narrow: 14
                    ' px and 1 unit. Otherwise it is wide: 28 px and 2 units.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        t = t + 14
                        u = u + 1
                    Else
                        ' ° is counted as wide (2 units) but advances only 12 px.
                        If Strings.Left(st, 1) = "°" Then '実体参照　：　文字
                            t = t + 12
                        Else
                            t = t + 28
                        End If
                        u = u + 2
                    End If
                End If

                ' Completes a pending ¶ radical. The bar runs from naigaw to the end of this
                ' character, and only a pass through this general branch draws it.
                If kakushi = True Then
                    g.DrawLine(pen1b, naigaw, yy - 12, t + xx, yy - 12)
                    kakushi = False
                End If
            End If


            ' Wraps when either limit is reached. Example: su = 10 wraps at 20 narrow units, or at
            ' 10 wide characters (u = 20, t = 280 > 270).
            If u >= su * 2 Or t > 27 * su Then '１行バイト数が指定バイトを超えた場合
                ' Mid(st, 2, 1) is the character after the one just handled. A following period or
                ' comma is hung on the current line, so it never starts the new one. The added
                ' space keeps the padded length, and the first Remove drops the current character.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + t, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                k = t
                u = 0
                ' Moves down one line and returns the pen to xx.
                yy = yy + v
                t = 0
            End If

            ' Consumes the handled character, or a marker run's closing character, so the next
            ' pass sees the next one at the front of st.
            st = st.Remove(0, 1)
        Next

        ' Releases the scratch bitmap and its Graphics once drawing is finished.
        gr1.Dispose()
        bmpp1.Dispose()

    End Sub

End Class
