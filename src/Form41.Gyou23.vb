' Draws a string of marked-up math text onto g3, one character per pass, wrapping lines as it
' goes. Gyou23 reads marker characters that switch to special layouts: italic runs, superscripts,
' tall brackets, a square root with an overbar, a run with an arc over it, plus-minus, and stacked
' fractions. Every other character is drawn plainly with fnt. A running horizontal offset and a
' width-unit count drive the wrapping. The fonts fnt, fntcc, fntt and fnti, the pen pen1b and g3
' must be ready before a call. Smallbai returns the least common multiple of two integers.
Partial Public Class Form41
    Inherits Form


    ''' <summary>
    ''' xx and yy are the top-left of the first line, and su sets the line width. A line wraps once
    ''' the unit count xa reaches 2*su or the offset gs passes 27*su pixels; with su = 10 that is 20
    ''' units or 270 px.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x1 As Integer
        Dim x As Integer
        Dim gx As Integer
        Dim gs As Integer
        Dim rs As String
        Dim w As Integer
        Dim gys As Integer
        Dim xa As Integer
        Dim x2 As String
        Dim x8 As Integer
        Dim p As String
        Dim q As String
        Dim s1 As Integer
        Dim s2 As Integer
        Dim s3 As Integer
        Dim s4 As Integer
        Dim s5 As Integer
        Dim s6 As Integer
        Dim sx As Integer
        Dim sk As Boolean
        ' Scratch bitmap for tall brackets: a glyph is drawn into its top and copied stretched to
        ' 50x200, which makes it twice as tall.
        Dim bm2 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(bm2)
        ' Vertical step between wrapped lines, in pixels.
        gys = 40
        ' Moves the base down 12 px so numerators and raised digits drawn at yy-12 stay inside the
        ' requested area.
        yy = 12 + yy

        gs = 0
        xa = 0
        ' The bounds are evaluated once, so the loop runs as many times as st had characters at
        ' the start. Each pass consumes the first character at the bottom. Multi-character
        ' segments are cut out early and replaced with trailing spaces, so st never runs empty
        ' before the loop ends.
        For wb = 1 To st.Length
            ' Þ and Ý draw nothing and do not advance. They only switch sk, which lowers plain
            ' denominator characters in later fractions by 4 px.
            If Strings.Left(st, 1) = "Þ" Then
                sk = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                sk = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, wb) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + gs, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    gs = gs + 22
                Else
                    gs = gs + 15
                End If
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Takes the text up to the next $ as one run. With no closing $, x1 is -1 and
                ' Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                x1 = st.IndexOf("$")
                x2 = Strings.Left(st, x1)
                rs = ""
                For x = 1 To x2.Length + 2
                    rs = rs + " "
                Next
                ' Leaves the closing $ at the front for the bottom Remove to consume, and pads
                ' with spaces to keep st long enough.
                st = st.Remove(0, x1) + rs
                g3.DrawString(x2, fnti, Brushes.Black, xx + gs + 3, yy)
                ' The italic run is given a fixed 32 px per character.
                gs = gs + x2.Length * 32
                xa = xa + x2.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clears only the strip the glyph occupies, so each bracket replaces the previous
                ' one.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bm2, xx + gs + 5, yy - 12, 50, 200)
                gs = gs + 11
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bm2, xx + gs + 3, yy - 12, 50, 200)
                ' The closing bracket advances 12 px and the opening one 11 px.
                gs = gs + 14 - 5 + 3
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bm2, xx + gs + 5, yy - 12, 50, 200)
                gs = gs + 11
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bm2, xx + gs + 3, yy - 12, 50, 200)
                gs = gs + 14 - 5 + 3
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Cuts out the text between & markers in the same way as the $ run; this text goes
                ' under a root sign.
                st = st.Remove(0, 1) + "   "
                x1 = st.IndexOf("&")
                x2 = Strings.Left(st, x1)
                rs = ""
                For x = 1 To x2.Length + 2
                    rs = rs + " "
                Next
                st = st.Remove(0, x1) + rs
                g3.DrawString("√", fnt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 22
                ' Remembers where the radicand starts so the overbar can span from here to the
                ' final offset.
                sx = gs
                ' Walks the radicand by repeatedly dropping its first character, so
                ' Strings.Left(x2, 1) is always the current one.
                For w = 1 To x2.Length
                    If Strings.Left(x2, 1) >= "a" And Strings.Left(x2, wb) < "{" Then
                        g3.DrawString(Strings.Left(x2, 1), fntcc, Brushes.Black, xx + gs, yy - 6 + 2)
                        If Strings.Left(x2, 1) = "m" Or Strings.Left(x2, 1) = "w" Then
                            gs = gs + 22
                        Else
                            gs = gs + 15
                        End If
                        xa = xa + 1
                    ElseIf Strings.Left(x2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy)
                        gs = gs + 12
                        xa = xa + 1
                    Else
                        g3.DrawString(Strings.Left(x2, 1), fnt, Brushes.Black, xx + gs, yy)
                        ' Characters from ( through 9 in code order count as narrow (14 px); any
                        ' other character is given 28 px.
                        If Strings.Left(x2, 1) >= "(" And Strings.Left(x2, wb) < ":" Then
                            gs = gs + 14
                            xa = xa + 1
                        Else
                            gs = gs + 28
                            xa = xa + 1
                        End If
                    End If
                    x2 = x2.Remove(0, 1)
                Next
                ' The overbar runs at yy+1, along the top of the radicand.
                g3.DrawLine(pen1b, xx + sx, yy + 1, xx + gs, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                x1 = st.IndexOf("@")
                x2 = Strings.Left(st, x1)
                rs = ""
                For x = 1 To x2.Length + 2
                    rs = rs + " "
                Next
                st = st.Remove(0, x1) + rs
                g3.DrawString(x2, fnt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + x2.Length * 16
                xa = xa + x2.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                x1 = st.IndexOf("¢")
                x2 = Strings.Left(st, x1)
                rs = ""
                For x = 1 To x2.Length + 2
                    rs = rs + " "
                Next
                st = st.Remove(0, x1) + rs
                g3.DrawString(x2, fnt, Brushes.Black, xx + gs + 3, yy)
                ' The arc spans the upper half of an ellipse (185° for 170°). It is 24 px wide
                ' over two characters and 36 px otherwise.
                If x2.Length = 2 Then
                    g3.DrawArc(pen1b, xx + gs + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + gs + 8, yy - 2, 36, 10, 185, 170)
                End If
                gs = gs + x2.Length * 16
                xa = xa + x2.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + gs + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + gs + 3, yy + 8)
                gs = gs + 17
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + gs + 3, yy - 12)
                gs = gs + 12
                xa = xa + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Reads #p/q#: p is the text before /, and q is the text from there to the closing
                ' #.
                st = st.Remove(0, 1) + "  "
                x1 = st.IndexOf("/")
                '/の手前の数字取り出し
                p = Strings.Left(st, x1)
                ' The long padding keeps st long enough for the passes still to run after the
                ' whole fraction is consumed.
                st = st.Remove(0, x1 + 1) + "                                       　  "
                x1 = st.IndexOf("#")
                '#の手前の数字取り出し
                q = Strings.Left(st, x1)
                ' Leaves the closing # at the front for the bottom Remove.
                st = st.Remove(0, x1) + "                                    　 "
                gs = gs + 2
                ' A zero numerator is drawn as a bare 0, and a denominator of 1 shows only the
                ' numerator, with no bar.
                If p = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + gs, yy)
                    gs = gs + 15
                    xa = xa + 1
                ElseIf q = "1" Then '分母が1の場合
                    g3.DrawString(p, fnt, Brushes.Black, xx + gs, yy)
                    gs = gs + p.Length * 15
                    xa = xa + p.ToString.Length
                ElseIf p.ToString.Length < q.ToString.Length Then
                    ' Centres the shorter numerator by half a 14 px character per missing
                    ' character; for p = "1" and q = "12", s1 = 7.
                    s1 = (q.ToString.Length - p.ToString.Length) * 7
                    gx = xx + gs + 5
                    s2 = 0
                    s3 = 0
                    s4 = 0
                    s5 = 0
                    s6 = 0
                    For w = 0 To p.Length - 1
                        If p.Substring(w, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, gx + s1, yy - 12)
                            s3 = gx + 15 + 5
                            gx = gx + 15 + 2
                            ' Draws the root overbar right away, from after the √ across the rest
                            ' of the numerator at 15 px a character.
                            g3.DrawLine(pen1b, gx + s1, yy - 11, gx + s1 + 15 * (p.Length - w) - 7, yy - 11)
                            s2 = 6
                            s5 = 2
                        ElseIf p.Substring(w, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, gx + s1, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, gx + s1, yy - 4)
                            gx = gx + 14
                        ElseIf p.Substring(w, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, gx + s1 + 4, yy - 12 + 2)
                            gx = gx + 10
                        ElseIf p.Substring(w, 1) >= "a" And p.Substring(w, 1) <= "z" Then
                            g3.DrawString(p.Substring(w, 1), fntcc, Brushes.Black, gx + s1, yy - 12 - 5 + 2)
                            gx = gx + 14
                        Else
                            g3.DrawString(p.Substring(w, 1), fnt, Brushes.Black, gx + s1, yy - 12)
                            gx = gx + 14
                        End If
                        ' After a root, the offset of any later + or - is kept in s6 so the
                        ' overbar can stop before it.
                        If s2 = 6 Then
                            If p.Substring(w, 1) = "+" Or p.Substring(w, 1) = "-" Then
                                s6 = gx + 5 - 14
                            End If
                        End If
                    Next
                    For w = 0 To q.Length - 1
                        If q.Substring(w, 1) >= "a" And q.Substring(w, 1) <= "z" Then
                            g3.DrawString(q.Substring(w, 1), fntcc, Brushes.Black, xx + gs + 5 + 15 * w, 23 + yy - 12 - 5 + 2)
                        ElseIf q.Substring(w, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + gs + 5 + 15 * w, 23 + yy - 12 + 2)
                        ElseIf q.Substring(w, 1) = "ß" Then
                            'バグでてるので修正
                            g3.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + 15 * w, 23 + yy - 8)
                            sk = True
                            g3.DrawLine(pen1b, xx + gs + 15 + 15 * (w + 1), 25 + yy - 9, xx + gs + 15 + 15 * (w + 1) + 10, 25 + yy - 9)
                        ElseIf q.Substring(w, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + 15 * w, 23 + yy - 8)
                            sk = True
                            g3.DrawLine(pen1b, xx + gs + 15 + 15 * (w + 1), 25 + yy - 9, xx + gs + 15 + 15 * (w + 1) + 25, 25 + yy - 9)
                        ElseIf sk = False Then
                            g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + gs + 5 + 15 * w, 23 + yy - 12)
                        Else
                            g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + gs + 5 + 15 * w, 23 + yy - 8)
                        End If
                    Next
                    ' The bar is sized from the denominator here; for q = "12", x8 = 31 and the
                    ' bar spans 5 to 44 px past gs.
                    x8 = q.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + gs + 5, 25 + yy - 12, xx + gs + x8 + 13, 25 + yy - 12)
                    gs = gs + x8 + 7 + 5
                    xa = xa + q.ToString.Length + 1
                Else
                    ' Numerator at least as long: the denominator is shifted right by s1, plus s5
                    ' = 2 when the numerator had a root.
                    s1 = (p.ToString.Length - q.ToString.Length) * 7
                    gx = xx + gs + 5
                    s2 = 0
                    s3 = 0
                    s4 = 0
                    s5 = 0
                    s6 = 0
                    For w = 0 To p.Length - 1
                        If p.Substring(w, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, gx, yy - 12)
                            s3 = gx + 15 + 5
                            gx = gx + 15 + 2
                            s2 = 6
                            s5 = 2
                        ElseIf p.Substring(w, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, gx, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, gx, yy - 4)
                            gx = gx + 14
                        ElseIf p.Substring(w, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, gx + 4, yy - 12)
                            gx = gx + 10
                        ElseIf p.Substring(w, 1) >= "a" And p.Substring(w, 1) <= "z" Then
                            g3.DrawString(p.Substring(w, 1), fntcc, Brushes.Black, gx, yy - 12 - 5 + 2)
                            gx = gx + 14
                        Else
                            g3.DrawString(p.Substring(w, 1), fnt, Brushes.Black, gx, yy - 12)
                            gx = gx + 14
                        End If
                        If s2 = 6 Then
                            If p.Substring(w, 1) = "+" Or p.Substring(w, 1) = "-" Then
                                s6 = gx + 5 - 14
                            End If
                        End If
                    Next
                    ' Worked case p = "√3+1" from gx = G: s3 = G+20, the + sets s6 = G+36, and s4
                    ' = G+64. The bar runs from G+20 to G+36, covering only the 3.
                    If s2 = 6 Then
                        s4 = gx + 5
                        If s4 > s6 And s6 > 0 Then
                            g3.DrawLine(pen1b, s3, yy - 11, s6, yy - 11)
                        Else
                            g3.DrawLine(pen1b, s3, yy - 11, s4, yy - 11)
                        End If
                    End If

                    For w = 0 To q.Length - 1
                        If q.Substring(w, 1) >= "a" And q.Substring(w, 1) <= "z" Then
                            g3.DrawString(q.Substring(w, 1), fntcc, Brushes.Black, xx + gs + 5 + s1 + s5 + 15 * w, 23 + yy - 12 - 5 + 2)
                        ElseIf q.Substring(w, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + gs + 5 + s1 + s5 + 15 * w, 23 + yy - 12 + 2)
                        ElseIf q.Substring(w, 1) = "ß" Then
                            'バグでてるので修正
                            g3.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + s1 + s5 + 15 * w, 23 + yy - 8)
                            sk = True
                            g3.DrawLine(pen1b, xx + gs + 15 + s1 + s5 + 15 * (w + 1), 25 + yy - 9, xx + gs + 15 + s1 + s5 + 15 * (w + 1) + 10, 25 + yy - 9)
                        ElseIf q.Substring(w, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + gs + 5 + s1 + s5 + 15 * w, 23 + yy - 8)
                            sk = True
                            g3.DrawLine(pen1b, xx + gs + 15 + s1 + s5 + 15 * (w + 1), 25 + yy - 9, xx + gs + 15 + s1 + s5 + 15 * (w + 1) + 25, 25 + yy - 9)
                        ElseIf sk = False Then
                            g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + gs + 5 + s1 + s5 + 15 * w, 23 + yy - 12)
                        Else
                            g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + gs + 5 + s1 + s5 + 15 * w, 23 + yy - 8)
                        End If
                    Next
                    ' For p = "12", x8 = 33; with no root, the bar spans 5 to 45 px past gs and gs
                    ' advances 40.
                    x8 = p.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + gs + 5, 25 + yy - 12, xx + gs + x8 + 7 + s2, 25 + yy - 12)
                    gs = gs + x8 + 7 + 5 + s2 - 5
                    xa = xa + p.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + gs, yy)
                ' When LenB equals the length, the character counts as one unit and steps 14 px.
                ' Otherwise it counts as two units and steps 28 px, or 12 px for the degree sign.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    gs = gs + 14
                    xa = xa + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        gs = gs + 12
                    Else
                        gs = gs + 28
                    End If
                    xa = xa + 2
                End If
            End If
            ' The unit check and the pixel check both apply, so the wider of the two limits ends
            ' the line first.
            If xa >= su * 2 Or gs > 27 * su Then
                ' If the next character is a period or comma, it is drawn at the end of this line
                ' so it never starts the next. It is removed, with a space appended to keep the
                ' length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + gs, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' The reset gs is what later characters use as their start on the new line.
                gx = gs
                xa = 0
                yy = yy + gys
                gs = 0
            End If

            ' Consumes the character just handled; for a marker segment this is the closing marker
            ' left at the front.
            st = st.Remove(0, 1)
        Next
        ' Releases the scratch graphics and bitmap; g3 stays in use.
        g4.Dispose()
        bm2.Dispose()
    End Sub

    ''' <summary>
    ''' Divides out the greatest common divisor and multiplies back, so 4 and 6 give a1 = 2 and
    ''' 2*3*2 = 12.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim a1 As Integer
        Dim b1 As Integer

        ' The search stops at 400, so a1 is the largest common divisor up to 400. It is at least
        ' 1, because c = 1 divides everything. For two zeros it ends at 400.
        For c = 1 To 400
            If aa Mod c = 0 And bb Mod c = 0 Then
                a1 = c
            End If
        Next
        ' Here / gives a Double, which is converted back to Integer; it is exact because a1
        ' divides both values.
        aa = aa / a1
        bb = bb / a1
        ' The product can overflow Integer for large inputs and throw.
        Smallbai = aa * bb * a1
    End Function
End Class
