Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy give the start of the first line, st is the marked-up text and su is the wrap
    ''' width. A line breaks once mozisu reaches su*2 or i exceeds 27*su, so su = 20 allows 40 count
    ''' units or 540 pixels. i is the x offset from xx and mozisu the count on the current line.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim pm As Integer
        Dim n As Integer
        Dim t As Integer
        Dim ty1 As String
        Dim tem1 As Integer
        Dim tem1ru As Integer = 0
        Dim mozisu As Integer = 0
        Dim hasu As Integer
        Dim msi As String
        Dim msi1 As String
        Dim msi2 As String
        Dim msi3 As String
        Dim hen1 As Boolean
        Dim axx As Integer
        Dim byy As Integer

        ' Scratch image for the tall brackets: a bracket is drawn into its top 50x35 area, and the
        ' whole 50x100 image is then stretched onto g at 50x200, which doubles its height. It is
        ' created before the empty check, so both exits release it.
        Dim bmp1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(bmp1)

        ' Empty text draws nothing, but the scratch bitmap and its Graphics must still be disposed
        ' before leaving.
        If st = "" Then
            g1.Dispose()
            bmp1.Dispose()
            Exit Sub
        End If
        ' hen1 is read only while drawing fraction denominators, and it keeps its value for the
        ' whole call. A root in one denominator therefore also lowers the plain characters of
        ' later denominators, until Ý clears it.
        hen1 = False             '全角
        t = 40                 '行
        ' Shifts the baseline 12 pixels down, so the numerator row of a fraction, drawn at yy-12,
        ' lands on the caller's yy.
        yy = 12 + yy

        Dim z As Integer
        Dim moji As String

        Dim nn As Integer
        Dim nn1 As Integer

        i = 0
        mozisu = 0
        ' The bound is read once, so the loop runs as many times as st had characters on entry,
        ' even though st is cut and padded inside. Each pass handles only st's first character,
        ' and the Remove at the end of the pass drops it.
        For z = 1 To st.Length
            ty1 = ""
            ' Þ and Ý draw nothing and do not move i; they only switch hen1.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                hen1 = True      '半角
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                hen1 = False     '全角

            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, z) < "{" Then

                ' Letters are drawn in fntcc, raised 4 pixels. m and w take 22 pixels and the
                ' others 15, each counting 1.
                moji = Microsoft.VisualBasic.Left(st, 1)
                g.DrawString(moji, fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' $...$ segment. After the opening $ is dropped, ty1 takes the text up to the
                ' closing $, and st is cut to start at that $ so the pass-end Remove drops it. The
                ' blanks added here and in hst keep st long enough for the passes still to come;
                ' they are drawn later as ordinary spaces. Without a closing $, IndexOf returns -1
                ' and Left throws.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("$")
                ty1 = Microsoft.VisualBasic.Left(st, nn)
                Dim hst As String = ""
                For nn1 = 1 To ty1.Length + 2
                    hst = hst & " "
                Next nn1
                st = st.Remove(0, nn) & hst
                ' The segment is drawn in fnti, at 32 pixels and 1 count per character.
                g.DrawString(ty1, fnti, Brushes.Black, xx + i + 3, yy)
                i = i + (ty1.Length * 32)
                mozisu = mozisu + ty1.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels as an exponent; ~ and ¡ draw a
                ' small 3 or 4 on the baseline. Each advances 12 pixels.
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then

                ' Clearing the top area first removes the previous bracket from the reused bitmap.
                ' The x offsets -7 and -4 pull each glyph toward the left edge of its image.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)

                g.DrawImage(bmp1, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then

                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)

                g.DrawImage(bmp1, xx + i + 3, yy - 12, 50, 200)
                ' Closing brackets advance 14-5+3 = 12 pixels; opening ones advance 11.
                i = i + 14 - 5 + 3
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then

                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)

                g.DrawImage(bmp1, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then

                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)

                g.DrawImage(bmp1, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' &...& segment: a square root whose radicand is parsed and padded like the $
                ' segment. axx records where the radicand starts, so the bar drawn after it runs
                ' from there to the final x offset. For "&23&", i moves 22 for the √ and then 14
                ' per digit, giving a 28-pixel bar.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("&")
                ty1 = Microsoft.VisualBasic.Left(st, nn)
                Dim hst As String = ""
                For nn1 = 1 To ty1.Length + 2
                    hst = hst & " "
                Next nn1
                st = st.Remove(0, nn) & hst
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 22
                axx = i
                For nn1 = 1 To ty1.Length
                    ' Radicand characters follow the main rules: letters in fntcc at 15 or 22
                    ' pixels, and ^ as a small 2. Any other character is drawn in fnt at 14 pixels
                    ' if it passes the "(" to ":" test and at 28 pixels otherwise.
                    If Microsoft.VisualBasic.Left(ty1, 1) >= "a" And Microsoft.VisualBasic.Left(ty1, z) < "{" Then

                        moji = Microsoft.VisualBasic.Left(ty1, 1)
                        g.DrawString(moji, fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(ty1, 1) = "m" Or Microsoft.VisualBasic.Left(ty1, 1) = "w" Then
                            i = i + 22
                        Else
                            i = i + 15
                        End If
                        mozisu = mozisu + 1
                    ElseIf Microsoft.VisualBasic.Left(ty1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                        i = i + 12
                        mozisu = mozisu + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(ty1, 1), fnt, Brushes.Black, xx + i, yy)

                        If Microsoft.VisualBasic.Left(ty1, 1) >= "(" And Microsoft.VisualBasic.Left(ty1, z) < ":" Then
                            i = i + 14
                            mozisu = mozisu + 1
                        Else
                            i = i + 28
                            mozisu = mozisu + 1
                        End If
                    End If
                    ' Drops the radicand character just drawn, so Left(ty1, 1) reaches the next
                    ' one on the following pass.
                    ty1 = ty1.Remove(0, 1)

                Next nn1
                ' The root bar sits at yy+1 and spans from the radicand's start to its end.
                g.DrawLine(pen1b, xx + axx, yy + 1, xx + i, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' @...@ segment: the text is drawn in fnt at 16 pixels per character.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("@")
                ty1 = Microsoft.VisualBasic.Left(st, nn)
                Dim hst As String = ""
                For nn1 = 1 To ty1.Length + 2
                    hst = hst & " "
                Next nn1
                st = st.Remove(0, nn) & hst
                g.DrawString(ty1, fnt, Brushes.Black, xx + i + 3, yy)
                i = i + ty1.Length * 16
                mozisu = mozisu + ty1.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' ¢...¢ segment: the text is drawn with an arc above it. In GDI+, angles run
                ' clockwise with y pointing down, so starting at 185° and sweeping 170° traces the
                ' upper half of the ellipse. The arc is 24 pixels wide for two characters and 36
                ' pixels otherwise.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("¢")
                ty1 = Microsoft.VisualBasic.Left(st, nn)
                Dim hst As String = ""
                For nn1 = 1 To ty1.Length + 2
                    hst = hst & " "
                Next nn1
                st = st.Remove(0, nn) & hst
                g.DrawString(ty1, fnt, Brushes.Black, xx + i + 3, yy)
                If ty1.Length = 2 Then
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + ty1.Length * 16
                mozisu = mozisu + ty1.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' Æ stacks a + above a -, 10 pixels apart, to form a plus-minus sign.
                g.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the baseline.
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                mozisu = mozisu + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                mozisu = mozisu + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                mozisu = mozisu + 1


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' #num/den# fraction. ty1 becomes the numerator up to /, msi the denominator up to
                ' the closing #, and st is left starting at that # for the pass-end Remove. Both /
                ' and the closing # must be present, or IndexOf returns -1 and Left throws.
                st = st.Remove(0, 1) + "  "
                nn = st.IndexOf("/")
                ty1 = Microsoft.VisualBasic.Left(st, nn)

                st = st.Remove(0, nn + 1) + "                   　  "
                nn = st.IndexOf("#")
                msi = Microsoft.VisualBasic.Left(st, nn)
                st = st.Remove(0, nn) + "                    　 "

                i = i + 2
                ' A numerator of "0" is drawn alone and the denominator is dropped. A denominator
                ' of "1" leaves the numerator inline, at 15 pixels per character.
                If ty1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i = i + 15
                    mozisu = mozisu + 1
                ElseIf msi = "1" Then
                    g.DrawString(ty1, fnt, Brushes.Black, xx + i, yy)
                    i = i + ty1.Length * 15
                    mozisu = mozisu + ty1.ToString.Length
                Else
                    ' When the denominator is longer, the numerator row is shifted right by hasu,
                    ' 7 pixels per extra denominator character, which centres it at roughly 14
                    ' pixels per character. A 1-character numerator over a 3-character denominator
                    ' gives hasu = 14.
                    If ty1.ToString.Length < msi.ToString.Length Then
                        hasu = (msi.ToString.Length - ty1.ToString.Length) * 7
                        byy = xx + i + 5
                        j = 0
                        k = 0
                        l = 0
                        m = 0
                        pm = 0

                        ' The numerator row is drawn 12 pixels above the baseline. A √ starts a
                        ' root: axx marks where its bar begins, and j = 6 records that a root was
                        ' seen.
                        For mm As Integer = 0 To ty1.Length - 1
                            If ty1.Substring(mm, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, byy + hasu, yy - 12)
                                k = byy + 15 + 5
                                byy = byy + 15 + 2
                                j = 6
                                m = 2
                                axx = byy
                                ' tem1ru counts the characters from the √ to the end of the
                                ' numerator and sets the bar length to 15*tem1ru-7. For "√3",
                                ' tem1ru is 2 and the bar is 23 pixels.
                                tem1ru = ty1.Length - ty1.IndexOf("√")
                            ElseIf ty1.Substring(mm, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, byy + hasu, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, byy + hasu, yy - 4)
                                byy = byy + 14
                            ElseIf ty1.Substring(mm, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, byy + hasu + 4, yy - 12)
                                byy = byy + 10
                            ElseIf ty1.Substring(mm, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, byy + hasu + 4, yy - 12)
                                byy = byy + 10
                            Else
                                If ty1.Substring(mm, 1) >= "a" And ty1.Substring(mm, 1) <= "z" Then
                                    g.DrawString(ty1.Substring(mm, 1), fntcc, Brushes.Black, byy + hasu, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(ty1.Substring(mm, 1), fnt, Brushes.Black, byy + hasu, yy - 12)
                                End If
                                byy = byy + 14
                            End If
                            If j = 6 Then
                                If ty1.Substring(mm, 1) = "+" Or ty1.Substring(mm, 1) = "-" Then
                                    pm = byy + 5 - 14
                                End If
                            End If
                        Next mm
                        If ty1.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, axx + hasu, yy - 11, axx + hasu + 15 * tem1ru - 7, yy - 11)
                        End If

                        ' The denominator row sits 23 pixels below the numerator row, at a fixed
                        ' 15-pixel pitch. ß and á draw a root with a 10- or 25-pixel bar and set
                        ' hen1, which drops the following plain characters from yy+11 to yy+15 so
                        ' they sit under that bar.
                        For n = 0 To msi.Length - 1
                            If msi.Substring(n, 1) >= "a" And msi.Substring(n, 1) <= "z" Then

                                g.DrawString(msi.Substring(n, 1), fntcc, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 12 - 5 + 2)

                            ElseIf msi.Substring(n, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 12 + 2)
                            ElseIf msi.Substring(n, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 12 + 2)
                            ElseIf msi.Substring(n, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 8)
                                hen1 = True
                                g.DrawLine(pen1b, xx + i + 15 + (15 * (n + 1)), 25 + yy - 9, xx + i + 15 + (15 * (n + 1)) + 10, 25 + yy - 9)
                            ElseIf msi.Substring(n, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 8)
                                hen1 = True
                                g.DrawLine(pen1b, xx + i + 15 + (15 * (n + 1)), 25 + yy - 9, xx + i + 15 + (15 * (n + 1)) + 25, 25 + yy - 9)
                            Else
                                If hen1 = False Then
                                    g.DrawString(msi.Substring(n, 1), fnt, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 12)
                                Else
                                    g.DrawString(msi.Substring(n, 1), fnt, Brushes.Black, xx + i + 5 + (15 * n), 23 + yy - 8)
                                End If
                            End If
                        Next n
                        ' The fraction bar follows the denominator width, msi.Length*13+5. For a
                        ' 3-character denominator, hasu = 44, the bar runs from i+5 to i+57, i
                        ' advances 56 and the count grows by 4.
                        hasu = ((msi.ToString.Length) * 13) + 5
                        g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + hasu + 13, 25 + yy - 12)
                        i = i + hasu + 7 + 5
                        mozisu = mozisu + msi.ToString.Length + 1
                    Else
                        ' When the numerator is at least as long, it starts unshifted, and the
                        ' denominator is moved right by hasu instead. For "a+b" over "2", hasu =
                        ' 14.
                        hasu = (ty1.ToString.Length - msi.ToString.Length) * 7
                        byy = xx + i + 5
                        j = 0
                        k = 0
                        l = 0
                        m = 0
                        pm = 0

                        For mm As Integer = 0 To ty1.Length - 1
                            If ty1.Substring(mm, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, byy, yy - 12)
                                ' k marks where the radicand starts, 20 pixels past the √. m = 2
                                ' nudges the denominator 2 pixels right, and j = 6 later widens
                                ' the fraction bar by 6.
                                k = byy + 15 + 5
                                byy = byy + 15 + 2
                                j = 6
                                m = 2

                            ElseIf ty1.Substring(mm, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, byy, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, byy, yy - 4)
                                byy = byy + 14

                            Else
                                If ty1.Substring(mm, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, byy + 4, yy - 12)
                                    byy = byy + 10
                                Else
                                    If ty1.Substring(mm, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, byy + 4, yy - 12)
                                        byy = byy + 10
                                    Else
                                        If ty1.Substring(mm, 1) >= "a" And ty1.Substring(mm, 1) <= "z" Then
                                            g.DrawString(ty1.Substring(mm, 1), fntcc, Brushes.Black, byy, yy - 12 - 5)
                                        Else
                                            g.DrawString(ty1.Substring(mm, 1), fnt, Brushes.Black, byy, yy - 12)
                                        End If

                                        byy = byy + 14
                                    End If
                                End If
                            End If
                            ' After a root, pm takes a position 5 pixels past the start of each +
                            ' or - that follows, so the last such sign sets where the root bar
                            ' stops.
                            If j = 6 Then
                                If ty1.Substring(mm, 1) = "+" Or ty1.Substring(mm, 1) = "-" Then
                                    pm = byy + 5 - 14
                                End If
                            End If
                        Next mm
                        ' The root bar ends at pm when a + or - followed the root, so it covers
                        ' only the first term. Otherwise it ends at l, 5 pixels past the last
                        ' glyph.
                        If j = 6 Then
                            l = byy + 5
                            If l > pm And pm > 0 Then
                                g.DrawLine(pen1b, k, yy - 11, pm, yy - 11)
                            Else
                                g.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                            End If
                        End If


                        ' This is the same denominator drawing as the other branch, plus the
                        ' centring shift hasu and the root nudge m.
                        For n = 0 To msi.Length - 1
                            If msi.Substring(n, 1) >= "a" And msi.Substring(n, 1) <= "z" Then

                                g.DrawString(msi.Substring(n, 1), fntcc, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 12 - 5 + 2)

                            ElseIf msi.Substring(n, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 12 + 2)
                            ElseIf msi.Substring(n, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 12 + 2)
                            ElseIf msi.Substring(n, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 8)
                                hen1 = True
                                g.DrawLine(pen1b, xx + i + 15 + hasu + m + (15 * (n + 1)), 25 + yy - 9, xx + i + 15 + hasu + m + (15 * (n + 1)) + 10, 25 + yy - 9)
                            ElseIf msi.Substring(n, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 8)
                                hen1 = True
                                g.DrawLine(pen1b, xx + i + 15 + hasu + m + (15 * (n + 1)), 25 + yy - 9, xx + i + 15 + hasu + m + (15 * (n + 1)) + 25, 25 + yy - 9)
                            Else
                                If hen1 = False Then
                                    g.DrawString(msi.Substring(n, 1), fnt, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 12)
                                Else
                                    g.DrawString(msi.Substring(n, 1), fnt, Brushes.Black, xx + i + 5 + hasu + m + (15 * n), 23 + yy - 8)
                                End If
                            End If
                        Next n
                        ' The fraction bar follows the numerator width, ty1.Length*14+5, widened
                        ' by j after a root. For "a+b" over "2" with no root, hasu = 47, the bar
                        ' runs from i+5 to i+54, i advances 54 and the count grows by 4.
                        hasu = ((ty1.ToString.Length) * 14) + 5
                        g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + hasu + 7 + j, 25 + yy - 12)
                        i = i + hasu + 7 + 5 + j - 5
                        mozisu = mozisu + ty1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fnt. When LenB matches its length, it takes 14
                ' pixels and counts 1. Otherwise it counts 2 and takes 28 pixels, or 12 pixels for
                ' °, which is why the wrap limit is su*2.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    i = i + 14
                    mozisu = mozisu + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    mozisu = mozisu + 2
                End If
            End If
            ' Wraps when the count or the pixel width reaches the su limit. The test runs after
            ' each drawn item, so a wide segment can overrun the limit before the break.
            If mozisu >= su * 2 Or i > 27 * su Then
                ' If the next character is closing punctuation, it is drawn at the end of this
                ' line rather than starting the next. Appending a blank and removing the first
                ' character moves the punctuation to the front, where the pass-end Remove drops
                ' it.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                tem1 = i
                mozisu = 0
                ' The new line starts t = 40 pixels lower, with i and the count reset.
                yy = yy + t
                i = 0

            End If
            ' For segment markers this drops the closing marker, because those branches left st
            ' starting at it.
            st = st.Remove(0, 1)
        Next z

        ' The scratch bitmap and its Graphics belong to this call and are released here; g itself
        ' is left open.
        g1.Dispose()
        bmp1.Dispose()
    End Sub


End Class
