Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy are the start position, st is the marked-up text and su sets the wrap width.
    ''' Markers of one character draw or toggle in place. Paired markers cut their enclosed text out
    ''' of st and pad st with spaces, so the fixed loop count still finds a character each turn.
    ''' </summary>
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim ly, x, y, r As Integer
        Dim sr, svx As String
        Dim sti, svxx, svend, spr, z As Integer
        Dim svkk As Integer
        Dim spp As Integer
        Dim sp As Integer
        Dim spl As Boolean
        Dim dmy As Integer
        ' Scratch image for bracket glyphs; each bracket is drawn into its top area and then
        ' stretched onto g3 at twice the height (50x100 scaled to 50x200), so brackets reach above
        ' and below the line.
        Dim b As Bitmap = New Bitmap(50, 100)                       '追加プラス（スクロール表示）
        Dim g2 As Graphics = Graphics.FromImage(b)
        ly = 40
        ' Shifts every row down 12 pixels; the raised exponents and fraction numerators draw at
        ' yy-12, so they land near the caller's yy.
        yy = yy + 12
        spp = 0
        sp = 0
        Dim base As Integer                                         'プラス処理

        ' The bound is read once, so the loop runs for the original length even though st is
        ' shortened and padded inside; each turn ends by removing the leading character.
        For r = 1 To st.Length                                             '文字数分
            ' Subscript markers draw nothing and do not advance; spl only changes where plain
            ' denominator characters sit in a later fraction (yy-8 instead of yy-12 below the
            ' bar).
            If Strings.Left(st, 1) = "Þ" Then               '下付き
                spl = True
            ElseIf Strings.Left(st, 1) = "Ý" Then            '下付き終了
                spl = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, r) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + spp, yy - 6 + 2)
                If (Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w") Then
                    spp = spp + 22
                Else
                    spp = spp + 15
                End If
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Drops the opening marker and pads, so st can't run empty before the loop count
                ' is used up; a missing closing marker makes IndexOf return -1 and Strings.Left
                ' throw.
                st = st.Remove(0, 1) & "   "
                dmy = st.IndexOf("$")
                sr = Strings.Left(st, dmy)
                svx = ""
                For x = 1 To sr.Length + 2
                    svx = svx & " "
                Next
                ' Leaves the closing marker at the front for the final Remove, and appends one
                ' space per consumed character plus two. For "$ab$c", st becomes "$c" plus spaces,
                ' "ab" is drawn here and the later turns draw the trailing blanks.
                st = st.Remove(0, dmy) & svx
                g3.DrawString(sr, fnti, Brushes.Black, xx + spp + 3, yy)
                ' Each character of the fnti run advances 32 pixels, twice the 16 used by the @
                ' run.
                spp = spp + sr.Length * 32
                sp = sp + sr.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then                        '二乗
                g3.DrawString("2", fntt, Brushes.Black, xx + spp + 3, yy - 12)
                spp = spp + 12
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then                        '三乗
                g3.DrawString("3", fntt, Brushes.Black, xx + spp + 3, yy - 12)
                spp = spp + 12
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "~" Then                        '三乗（ｙ＝）
                g3.DrawString("3", fntt, Brushes.Black, xx + spp + 3, yy)
                spp = spp + 12
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "¡" Then                        '四乗（ｙ＝）
                g3.DrawString("4", fntt, Brushes.Black, xx + spp + 3, yy)
                spp = spp + 12
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Í" Then                        '左丸括弧（1.打ち消し線有り）
                ' Whites out the area where the previous bracket glyph was drawn, so glyphs don't
                ' pile up in the reused bitmap.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)   '追加プラス（スクロール表示）
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)   '追加プラス（スクロール表示）
                g3.DrawImage(b, xx + spp + 5, yy - 12, 50, 200) '追加プラス（スクロール表示）
                spp = spp + 11
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then                        '右丸括弧（1.打ち消し線有り）
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)   '追加プラス（スクロール表示）
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(b, xx + spp + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 (14-5+3), opening ones 11; the glyph sits 3 pixels
                ' in, not 5.
                spp = spp + 14 - 5 + 3
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then                        '左波括弧（1.打ち消し線有り）
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)   '追加プラス（スクロール表示）
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(b, xx + spp + 5, yy - 12, 50, 200)
                spp = spp + 11
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then                        '右波括弧（1.打ち消し線有り）
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)   '追加プラス（スクロール表示）
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(b, xx + spp + 3, yy - 12, 50, 200)
                spp = spp + 14 - 5 + 3
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "&" Then                       '二重根号
                ' Same cut-and-pad scheme as the $ run, with & as both delimiters.
                st = st.Remove(0, 1) & "   "
                dmy = st.IndexOf("&")
                sr = Strings.Left(st, dmy)
                svx = ""
                For x = 1 To sr.Length + 2
                    svx = svx & " "
                Next
                st = st.Remove(0, dmy) & svx
                g3.DrawString("√", fnt, Brushes.Black, xx + spp + 3, yy)
                spp = spp + 22
                ' svkk keeps where the radicand starts, just after the root sign, so the bar at
                ' the end spans only the radicand.
                svkk = spp
                For x = 1 To sr.Length
                    If Strings.Left(sr, 1) >= "a" And Strings.Left(sr, r) < "{" Then
                        g3.DrawString(Strings.Left(sr, 1), fntcc, Brushes.Black, xx + spp, yy - 6 + 2)
                        If (Strings.Left(sr, 1) = "m" Or Strings.Left(sr, 1) = "w") Then
                            spp = spp + 22                      '追加プラス
                        Else
                            spp = spp + 15                      '追加プラス
                        End If
                        sp = sp + 1
                    ElseIf Strings.Left(sr, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + spp + 3, yy)
                        spp = spp + 12
                        sp = sp + 1
                    Else
                        g3.DrawString(Strings.Left(sr, 1), fnt, Brushes.Black, xx + spp, yy)
                        ' Characters from "(" through "9" (brackets, signs, digits) advance 14,
                        ' others 28. For "2x" the bar runs 29 pixels: 14 for "2" and 15 for "x".
                        If Strings.Left(sr, 1) >= "(" And Strings.Left(sr, r) < ":" Then    'プラス処理
                            spp = spp + 14
                            sp = sp + 1
                        Else
                            spp = spp + 28
                            sp = sp + 1
                        End If
                    End If
                    sr = sr.Remove(0, 1)
                Next
                ' Bar drawn one pixel below the row baseline from the radicand start to the final
                ' pen offset.
                g3.DrawLine(pen1b, xx + svkk, yy + 1, xx + spp, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then                       'xを打つ
                st = st.Remove(0, 1) & "   "
                dmy = st.IndexOf("@")
                sr = Strings.Left(st, dmy)
                svx = ""
                For x = 1 To sr.Length + 2
                    svx = svx & " "
                Next
                st = st.Remove(0, dmy) & svx
                g3.DrawString(sr, fnt, Brushes.Black, xx + spp + 3, yy)
                ' The @ run is drawn as one string with fnt and advances 16 per character.
                spp = spp + sr.Length * 16
                sp = sp + sr.Length
            ElseIf Strings.Left(st, 1) = "¢" Then                       '三点リーダー             
                st = st.Remove(0, 1) & "   "
                dmy = st.IndexOf("¢")
                sr = Strings.Left(st, dmy)
                svx = ""
                For x = 1 To sr.Length + 2
                    svx = svx & " "
                Next
                st = st.Remove(0, dmy) & svx
                g3.DrawString(sr, fnt, Brushes.Black, xx + spp + 3, yy)
                ' A two-character run gets an arc 24 wide, any other length 36. Angles 185 to 355
                ' keep the upper half of a flat ellipse 10 high, so it bows over the text.
                If sr.Length = 2 Then
                    g3.DrawArc(pen1b, xx + spp + 8, yy - 2, 24, 10, 185, 170)   '追加プラス（100%以外）
                Else
                    g3.DrawArc(pen1b, xx + spp + 8, yy - 2, 36, 10, 185, 170)  '追加プラス（100%以外）
                End If
                spp = spp + sr.Length * 16

                sp = sp + sr.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then                       'プラスマイナス 
                ' "+" 2 pixels up and "-" 8 pixels down are stacked in one 17-pixel cell.
                g3.DrawString("+", fnt, Brushes.Black, xx + spp + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + spp + 3, yy + 8)
                spp = spp + 17
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "^" Then                        '二乗
                g3.DrawString("2", fntt, Brushes.Black, xx + spp + 3, yy)
                spp = spp + 12
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then                        '二乗
                g3.DrawString("2", fntt, Brushes.Black, xx + spp + 3, yy - 12)
                spp = spp + 12
                sp = sp + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then                        '三乗
                g3.DrawString("3", fntt, Brushes.Black, xx + spp + 3, yy - 12)
                spp = spp + 12                                   '追加プラス（100%以外）
                sp = sp + 1                                        '追加プラス（100%以外）
            ElseIf Strings.Left(st, 1) = "#" Then                       '分数
                ' Fraction form is "#numerator/denominator#"; sr takes the numerator up to "/",
                ' then svx takes the denominator up to the closing "#", which stays at the front
                ' for the final Remove.
                st = st.Remove(0, 1) & "  "
                dmy = st.IndexOf("/")
                sr = Strings.Left(st, dmy)
                st = st.Remove(0, dmy + 1) & "                                       　  "
                dmy = st.IndexOf("#")
                svx = Strings.Left(st, dmy)
                st = st.Remove(0, dmy) & "                                    　 "
                spp = spp + 2
                ' A zero numerator is drawn alone as "0" and a denominator of "1" shows only the
                ' numerator, so no bar is drawn in either case.
                If sr = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + spp, yy)
                    spp = spp + 15
                    sp = sp + 1
                ElseIf svx = "1" Then
                    g3.DrawString(sr, fnt, Brushes.Black, xx + spp, yy)
                    spp = spp + sr.Length * 15
                    sp = sp + sr.ToString.Length
                ElseIf sr.ToString.Length < svx.ToString.Length Then
                    ' Shorter numerator: sti shifts it right by 7 per missing character to center
                    ' it over the denominator. "#1/12#" gives sti 7, bar 31 wide, spp up 43.
                    sti = (svx.ToString.Length - sr.ToString.Length) * 7
                    x = xx + spp + 5
                    y = 0
                    svkk = 0
                    svend = 0
                    spr = 0
                    svxx = 0
                    For z = 0 To sr.Length - 1
                        If sr.Substring(z, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, x + sti, yy - 12)
                            ' A root sign in the numerator draws its bar at once over the
                            ' remaining characters (15 each, minus 7) and sets y and spr.
                            svkk = x + 15 + 5
                            x = x + 15 + 2
                            g3.DrawLine(pen1b, x + sti, yy - 11, x + sti + 15 * (sr.Length - z) - 7, yy - 11)
                            y = 6
                            spr = 2
                        ElseIf sr.Substring(z, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, x + sti, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, x + sti, yy - 4)
                            x = x + 14
                        ElseIf sr.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, x + sti + 4, yy - 12 + 2)
                            x = x + 10
                        Else
                            If sr.Substring(z, 1) >= "a" And sr.Substring(z, 1) <= "z" Then
                                g3.DrawString(sr.Substring(z, 1), fntcc, Brushes.Black, x + sti, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sr.Substring(z, 1), fnt, Brushes.Black, x + sti, yy - 12)
                            End If
                            x = x + 14
                        End If
                        If y = 6 Then
                            If sr.Substring(z, 1) = "+" Or sr.Substring(z, 1) = "-" Then
                                ' After a root, svxx records a sign's start plus 5; the other
                                ' branch uses it to stop the bar before "+" or "-".
                                svxx = x + 5 - 14
                            End If
                        End If
                    Next
                    For z = 0 To svx.Length - 1
                        If svx.Substring(z, 1) >= "a" And svx.Substring(z, 1) <= "z" Then
                            g3.DrawString(svx.Substring(z, 1), fntcc, Brushes.Black, xx + spp + 5 + 15 * z, 23 + yy - 12 - 5 + 2)
                        ElseIf svx.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + spp + 5 + 15 * z, 23 + yy - 12 + 2)
                        ElseIf svx.Substring(z, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + spp + 5 + 15 * z, 23 + yy - 8)
                            spl = True
                            g3.DrawLine(pen1b, xx + spp + 15 + 15 * (z + 1), 25 + yy - 9, xx + spp + 15 + 15 * (z + 1) + 10, 25 + yy - 9)
                        ElseIf svx.Substring(z, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + spp + 5 + 15 * z, 23 + yy - 8)
                            spl = True
                            g3.DrawLine(pen1b, xx + spp + 15 + 15 * (z + 1), 25 + yy - 9, xx + spp + 15 + 15 * (z + 1) + 25, 25 + yy - 9)
                        Else
                            If spl = False Then
                                g3.DrawString(svx.Substring(z, 1), fnt, Brushes.Black, xx + spp + 5 + 15 * z, 23 + yy - 12)
                            Else
                                g3.DrawString(svx.Substring(z, 1), fnt, Brushes.Black, xx + spp + 5 + 15 * z, 23 + yy - 8)
                            End If

                        End If
                    Next
                    ' Bar length follows the denominator at 13 per character plus 5; the pen moves
                    ' past it by 12 more.
                    svkk = svx.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + spp + 5, 25 + yy - 12, xx + spp + svkk + 13, 25 + yy - 12)
                    spp = spp + svkk + 7 + 5
                    sp = sp + svx.ToString.Length + 1
                Else
                    ' Numerator as long or longer: the denominator is shifted right by sti
                    ' instead, plus spr when a root was drawn. "#12/5#" gives sti 7 and bar 33
                    ' wide, so spp grows by 40.
                    sti = (sr.ToString.Length - svx.ToString.Length) * 7
                    x = xx + spp + 5
                    y = 0
                    svkk = 0
                    svend = 0
                    spr = 0
                    svxx = 0
                    For z = 0 To sr.Length - 1
                        If sr.Substring(z, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                            svkk = x + 15 + 5
                            x = x + 15 + 2
                            y = 6
                            spr = 2                                                                                         '追加プラス
                        ElseIf sr.Substring(z, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, x, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, x, yy - 4)
                            x = x + 14
                        ElseIf sr.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, x + 4, yy - 12)
                            x = x + 10
                        Else
                            If sr.Substring(z, 1) >= "a" And sr.Substring(z, 1) <= "z" Then
                                g3.DrawString(sr.Substring(z, 1), fntcc, Brushes.Black, x, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sr.Substring(z, 1), fnt, Brushes.Black, x, yy - 12)
                            End If
                            x = x + 14
                        End If
                        If y = 6 Then
                            If sr.Substring(z, 1) = "+" Or sr.Substring(z, 1) = "-" Then
                                svxx = x + 5 - 14
                            End If
                        End If
                    Next
                    If y = 6 Then                                                                                           '追加プラス
                        svend = x + 5
                        ' Ends the root bar at the first sign seen after the root when there is
                        ' one, else 5 past the last character drawn.
                        If svend > svxx And svxx > 0 Then
                            g3.DrawLine(pen1b, svkk, yy - 11, svxx, yy - 11)
                        Else
                            g3.DrawLine(pen1b, svkk, yy - 11, svend, yy - 11)
                        End If
                    End If
                    For z = 0 To svx.Length - 1
                        If svx.Substring(z, 1) >= "a" And svx.Substring(z, 1) <= "z" Then
                            g3.DrawString(svx.Substring(z, 1), fntcc, Brushes.Black, xx + spp + 5 + sti + spr + 15 * z, 23 + yy - 12 - 5 + 2)
                        ElseIf svx.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + spp + 5 + sti + spr + 15 * z, 23 + yy - 12 + 2)
                        ElseIf svx.Substring(z, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + spp + 5 + sti + spr + 15 * z, 23 + yy - 8)
                            spl = True
                            g3.DrawLine(pen1b, xx + spp + 15 + sti + spr + 15 * (z + 1), 25 + yy - 9, xx + spp + 15 + sti + spr + 15 * (z + 1) + 10, 25 + yy - 9)
                        ElseIf svx.Substring(z, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + spp + 5 + sti + spr + 15 * z, 23 + yy - 8)
                            spl = True
                            g3.DrawLine(pen1b, xx + spp + 15 + sti + spr + 15 * (z + 1), 25 + yy - 9, xx + spp + 15 + sti + spr + 15 * (z + 1) + 25, 25 + yy - 9)
                        Else
                            If spl = False Then
                                g3.DrawString(svx.Substring(z, 1), fnt, Brushes.Black, xx + spp + 5 + sti + spr + 15 * z, 23 + yy - 12)
                            Else
                                g3.DrawString(svx.Substring(z, 1), fnt, Brushes.Black, xx + spp + 5 + sti + spr + 15 * z, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Width follows the numerator at 14 per character; y adds 6 when a root was
                    ' drawn, widening both the bar and the advance.
                    svkk = sr.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + spp + 5, 25 + yy - 12, xx + spp + svkk + 7 + y, 25 + yy - 12)
                    spp = spp + svkk + 7 + 5 + y - 5
                    ' The fraction counts as its numerator length plus one toward the wrap limit.
                    sp = sp + sr.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + spp, yy)                          '通常
                ' Characters whose Length equals LenB advance 14 and count one unit; the rest
                ' count two units and advance 28, except "°" at 12.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    spp = spp + 14
                    sp = sp + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        spp = spp + 12
                    Else
                        spp = spp + 28
                    End If
                    sp = sp + 2
                End If
            End If
            ' Wraps after 2*su units or more than 27*su pixels; su 10 breaks at 20 units or past
            ' 270 pixels.
            If sp >= su * 2 Or spp > 27 * su Then
                ' A following punctuation mark is drawn at the end of the current row so no row
                ' starts with it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + spp, yy)
                    ' Appends a space and removes the current character, so the final Remove drops
                    ' the punctuation and the loop still has a character for each remaining turn.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                base = spp
                sp = 0                                                                                              '追加プラス（使用2行目１文字目に。）
                ' The next row starts 40 pixels lower at xx, with both counters reset.
                yy = yy + ly
                spp = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' The Graphics is released before the bitmap it was created from.
        g2.Dispose()
        b.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a*b divided by their largest common divisor, the least common multiple. For example,
    ''' 4 and 6 give x = 2, so 2*3*2 = 12.
    ''' </summary>
    Function Smallbai(aa As Integer, bb As Integer) As Integer                                                              '追加プラス（255）
        Dim rr, x As Integer
        ' Trial division up to the larger absolute value keeps the last common divisor in x, which
        ' is the largest; rr = 1 always divides, so x is at least 1.
        For rr = 1 To Math.Max(Math.Max(Math.Abs(aa), Math.Abs(bb)), 1)
            ' With a 0 argument every rr divides it, so x becomes the largest divisor of the other
            ' value and the result is 0.
            If aa Mod rr = 0 And bb Mod rr = 0 Then
                x = rr
            End If
        Next
        ' x divides both values, so these quotients are exact; for -4 and 6, x is 2, giving -2 and
        ' 3.
        aa = aa / x
        bb = bb / x
        ' Equals the original product divided by x; the sign follows the product, so -4 and 6 give
        ' -2*3*2 = -12.
        Smallbai = aa * bb * x
    End Function

End Class
