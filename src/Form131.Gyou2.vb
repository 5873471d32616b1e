' Renders a marked-up string as one or more rows of text through DrawString, DrawLine and DrawArc
' calls on g, handling inline markers for small digits, stretched brackets, radicals with
' overlines, arcs and stacked fractions. Gyou2 looks at the first character of the string on each
' pass and removes it at the end of that pass. Groups spanning several characters are taken in one
' pass, and the string is padded with spaces so the fixed number of passes never runs out of
' characters. Two running counters, the pixel offset i and the unit count b, decide when a new row
' starts. Several Boolean flags carry radical and lowering state from one character to later ones,
' and one small scratch bitmap is reused for every stretched glyph.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st from (xx, yy) and wraps rows using su as the row length in units. st is passed
    ''' ByVal, so the removals and padding done here never reach the caller's string.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' kao2 is a 50x100 scratch bitmap shared by the bracket and "¶" branches. A glyph is drawn
        ' into it through fcao2, and then the whole bitmap is drawn scaled into the output, so the
        ' glyph comes out stretched vertically.
        Dim kao2 As New System.Drawing.Bitmap(50, 100)               '空白
        Dim fcao2 As System.Drawing.Graphics = Graphics.FromImage(kao2)
        ' i is the pixel offset from xx along the current row and b the number of character units
        ' on it. Both are reset at each wrap and together drive the wrap test at the end of every
        ' pass.
        Dim i As Integer = 0
        Dim b As Integer = 0
        Dim l As Integer
        Dim n, q As String
        ' xr is set by the "¶" marker and stays set until a later character reaches the final Else
        ' branch, which then draws the overline starting at xLen.
        Dim xr As Boolean = False
        ' Once hen1hanten is set by "Þ", "ß" or "á", ordinary denominator characters draw 4 pixels
        ' lower (23 + yy - 8 instead of 23 + yy - 12). Only "Ý" clears it, so it carries over to
        ' later fractions in the same call.
        Dim hen1hanten As Boolean = False
        ' ruito and ruito2 record a "√" in the denominator and the numerator respectively, so its
        ' overline can be drawn after the whole part is laid out.
        Dim ruito As Boolean = False
        Dim ruito2 As Boolean = False
        ' hen5hanten toggles on each "&" inside a fraction part to pair an opening sign with its
        ' closing overline. It is not reset between numerator and denominator.
        Dim hen5hanten As Boolean = False
        ' Ruitobasex is an absolute x, with xx already added, used while laying out fraction
        ' parts, unlike i, which is an offset from xx.
        Dim Ruitobasex As Integer
        Dim suu As Integer
        Dim y As Integer
        Dim yy2 As Integer
        Dim a2 As Integer
        Dim l2 As Integer
        Dim ruito2base As Integer
        Dim xy As Integer
        Dim xLen As Integer
        ' jj holds where a radicand starts: an offset from xx in the top-level "&" branch, but an
        ' absolute x inside fractions.
        Dim jj As Integer
        Dim m, s As String
        Dim xx1, xx2 As String
        Dim ff, tt As Integer
        ' An empty string draws nothing, and the scratch graphics and bitmap are released before
        ' leaving.
        If st = "" Then
            fcao2.Dispose()
            kao2.Dispose()
            Exit Sub
        End If
        ' l is the row pitch: each wrap moves yy down 40 pixels.
        l = 40
        ' The first row's text position sits 12 pixels below the yy passed in. Fraction numerators
        ' are drawn at yy - 12, which on the first row is the caller's yy.
        yy = 12 + yy
        i = 0
        b = 0

        ' The bound st.Length is read once when the loop starts, so the loop runs once for each
        ' character st had on entry, however st is later shortened or padded.
        For psl As Integer = 1 To st.Length
            ' "Þ" and "Ý" draw nothing and advance nothing; they only switch the
            ' lowered-denominator flag.
            If Strings.Left(st, 1) = "Þ" Then
                hen1hanten = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                hen1hanten = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, psl) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then i += 22 Else i += 15
                b += 1
            ElseIf Strings.Left(st, 1) = "$" Then                'right mini
                st = st.Remove(0, 1) + "   "
                y = CInt(st.IndexOf("$"))
                n = Strings.Left(st, y)
                q = ""
                For ps = 1 To n.Length + 2
                    q = q & " "
                Next
                st = st.Remove(0, y) + q
                g.DrawString(n, fnti, Brushes.Black, xx + i + 3, yy)
                ' The group advances a fixed 32 pixels per character of n, whatever the glyphs
                ' are.
                i += n.Length * 32
                b += n.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then                'woman
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then                'man
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "Í" Then                '(
                ' Only the top 50x35 area is cleared before the bracket is drawn, so rows below
                ' keep whatever earlier draws left, such as the white fill from a "¶". The
                ' 100-pixel bitmap is then drawn into a 200-pixel-high box, doubling the bracket's
                ' height, starting 12 pixels above the row.
                fcao2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                fcao2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(kao2, xx + i + 5, yy - 12, 50, 200)
                i += 11
                b += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then                ')
                fcao2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                fcao2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(kao2, xx + i + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 is 12, so a closing bracket, drawn 3 pixels right of i, advances one
                ' pixel more than an opening one, drawn 5 pixels right.
                i += 14 - 5 + 3
                b += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then                '{
                fcao2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                fcao2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(kao2, xx + i + 5, yy - 12, 50, 200)
                i += 11
                b += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then                '}
                fcao2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                fcao2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(kao2, xx + i + 3, yy - 12, 50, 200)
                i += 14 - 5 + 3
                b += 1
            ElseIf Strings.Left(st, 1) = "&" Then                  '√(
                st = st.Remove(0, 1) + "   "
                y = CInt(st.IndexOf("&"))
                n = Strings.Left(st, y)
                q = ""
                For ps = 1 To n.Length + 2
                    q = q & " "
                Next
                st = st.Remove(0, y) + q


                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)

                ' jj keeps the offset where the radicand starts, 22 pixels after the sign. The
                ' overline after the loop spans from there to 5 pixels past the last character.
                i += 22
                jj = i
                ' Each pass draws the first character of n and removes it. Lowercase letters keep
                ' their usual widths, "^", "~" and "¡" become small "2", "3" and "4", and anything
                ' else uses fnt. Characters from "(" up to before ":" take 14 pixels and the rest
                ' 28. For example, "x^" advances 15 + 12 = 27 pixels and its overline is 32 long.
                For jl = 1 To n.Length
                    If Strings.Left(n, 1) >= "a" And Strings.Left(n, psl) < "{" Then
                        g.DrawString(Strings.Left(n, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                        If Strings.Left(n, 1) = "m" Or Strings.Left(n, 1) = "w" Then i += 22 Else i += 15
                        b += 1
                    ElseIf Strings.Left(n, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + i + 4, yy)
                        i += 12
                        b += 1
                    ElseIf Strings.Left(n, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + i + 4, yy)
                        i += 12
                        b += 1
                    ElseIf Strings.Left(n, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + i + 4, yy)
                        i += 10
                        b += 1
                    Else
                        g.DrawString(Strings.Left(n, 1), fnt, Brushes.Black, xx + i, yy)
                        If Strings.Left(n, 1) >= "(" And Strings.Left(n, psl) < ":" Then i += 14 : b += 1 Else i += 28 : b += 1
                    End If
                    n = n.Remove(0, 1)
                Next

                g.DrawLine(pen1b, xx + jj, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then                '()
                st = st.Remove(0, 1) + "   "
                y = CInt(st.IndexOf("@"))
                n = Strings.Left(st, y)
                q = ""
                For ps = 1 To n.Length + 2
                    q = q & " "
                Next
                st = st.Remove(0, y) + q
                g.DrawString(n, fnt, Brushes.Black, xx + i + 3, yy)
                i += n.Length * 16
                b += n.Length
            ElseIf Strings.Left(st, 1) = "¢" Then                '￢
                st = st.Remove(0, 1) + "   "
                y = CInt(st.IndexOf("¢"))
                n = Strings.Left(st, y)
                q = ""
                For ps = 1 To n.Length + 2
                    q = q & " "
                Next
                st = st.Remove(0, y) + q
                g.DrawString(n, fnt, Brushes.Black, xx + i + 3, yy)
                If n.Length = 2 Then
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i += n.Length * 16
                b += n.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then                'ICHI
                g.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i += 17
                b += 1
            ElseIf Strings.Left(st, 1) = "^" Then                'men1\2
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then                'woman
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then                'man
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                b += 1
            ElseIf Strings.Left(st, 1) = "¶" Then                '√
                fcao2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                fcao2.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(kao2, xx + i + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + i + 17, yy - 12, 15, 20)
                i += 13
                b += 1
                xr = True
                xLen = xx + i + 3
            Else
                ' "#num/den#" is a fraction, and s is the text between the two "#". xx1 takes
                ' s.IndexOf("/") characters from the left and xx2 takes s.Length - IndexOf("/") -
                ' 1 from the right, so "12/5" gives counts 2 and 1. Their mojinagasa widths ff and
                ' tt drive centering, bar length and advance.
                If Strings.Left(st, 1) = "#" Then
                    s = st

                    s = s.Substring(1)
                    s = SLeft(s, CInt(s.IndexOf("#")))

                    xx1 = SLeft(s, CInt(s.IndexOf("/")))
                    xx2 = SRight(s, CInt(s.Length - s.IndexOf("/") - 1))

                    ff = 0
                    tt = 0
                    ff = mojinagasa(xx1)
                    tt = mojinagasa(xx2)
                    ' st is cut in three steps: the leading "#", everything through the "/", then
                    ' everything before the closing "#", which the end-of-pass Remove drops. Each
                    ' step appends spaces, one of them full-width, so the remaining passes still
                    ' have characters.
                    st = st.Remove(0, 1) + "  "
                    y = CInt(st.IndexOf("/"))


                    st = st.Remove(0, y + 1) + "                   　  "
                    y = CInt(st.IndexOf("#"))
                    st = st.Remove(0, y) + "                    　 "

                    i += 2
                    ' A numerator of exactly "0" draws only "0". A denominator of exactly "1"
                    ' draws the numerator inline with no bar. Otherwise the narrower part is
                    ' centered by half the width difference.
                    If xx1 = "0" Then
                        g.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                        i += 15
                        b += 1
                    ElseIf xx2 = "1" Then
                        Ruitobasex = xx + i
                        For ssl = 0 To xx1.Length - 1
                            If xx1.Substring(ssl, 1) = "√" Then
                                m = SRight(xx1, CInt(xx1.Length - xx1.IndexOf("√") - 1))
                                g.DrawString("√", fnt, Brushes.Black, Ruitobasex, yy)
                                Ruitobasex += 15 + 2
                                ruito2base = Ruitobasex
                                suu = mojinagasa(m)

                                ruito2 = True

                            ElseIf xx1.Substring(ssl, 1) = "&" Then
                                If hen5hanten = False Then
                                    g.DrawString("√", fnt, Brushes.Black, Ruitobasex, yy)
                                    s = xx1.Substring(ssl)
                                    Ruitobasex += 15 + 2
                                    jj = Ruitobasex
                                    s = SRight(s, CInt(s.Length - 1))
                                    hen5hanten = True
                                    s = SLeft(s, CInt(s.IndexOf("&")))
                                    l2 = mojinagasa(s)
                                Else
                                    g.DrawLine(pen1b, jj, yy + 1, jj + l2 + 5, yy + 1)
                                    hen5hanten = False
                                End If

                            ElseIf xx1.Substring(ssl, 1) = "Æ" Then

                                g.DrawString("+", fnt, Brushes.Black, Ruitobasex, yy - 14 + 12)
                                g.DrawString("-", fnt, Brushes.Black, Ruitobasex, yy - 4 + 11)
                                Ruitobasex += 14

                            ElseIf xx1.Substring(ssl, 1) = "^" Then
                                ' Inside fractions, "^" and "~" become small "2" and "3" taking 10
                                ' pixels each.
                                g.DrawString("2", fntt, Brushes.Black, Ruitobasex + 4, yy - 12 + 12)
                                Ruitobasex += 10

                            ElseIf xx1.Substring(ssl, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, Ruitobasex + 4, yy - 12 + 12)
                                Ruitobasex += 10

                            Else

                                If xx1.Substring(ssl, 1) >= "a" And xx1.Substring(ssl, 1) <= "z" Then

                                    g.DrawString(xx1.Substring(ssl, 1), fntcc, Brushes.Black, Ruitobasex, yy - 12 - 5 + 12)
                                    If xx1.Substring(ssl, 1) = "m" Or xx1.Substring(ssl, 1) = "w" Then Ruitobasex += 22 Else Ruitobasex += 15
                                Else
                                    g.DrawString(xx1.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex, yy - 12 + 12)

                                    ' Characters for which LenB reports 2 take 28 pixels; others
                                    ' take 14.
                                    If LenB(xx1.Substring(ssl, 1)) = 2 Then
                                        Ruitobasex += 28
                                    Else
                                        Ruitobasex += 14
                                    End If
                                End If
                            End If
                        Next
                        If ruito2 = True Then
                            g.DrawLine(pen1b, ruito2base, yy + 1, ruito2base + suu + 5, yy + 1)
                            ruito2 = False
                        End If
                        ' The slot advances by the numerator width less 5, while b counts both
                        ' parts plus the slash.
                        i += ff - 5
                        b += xx1.Length + xx2.Length + 1
                    ElseIf ff < tt Then
                        yy2 = CInt((tt - ff) / 2)
                        Ruitobasex = xx + i + 5
                        For ssl = 0 To xx1.Length - 1
                            If xx1.Substring(ssl, 1) = "√" Then
                                m = SRight(xx1, CInt(xx1.Length - xx1.IndexOf("√") - 1))
                                g.DrawString("√", fnt, Brushes.Black, Ruitobasex + yy2, yy - 12)
                                Ruitobasex += 15 + 2
                                ruito2base = Ruitobasex
                                suu = mojinagasa(m)
                                ruito2 = True

                            ElseIf xx1.Substring(ssl, 1) = "&" Then
                                If hen5hanten = False Then
                                    g.DrawString("√", fnt, Brushes.Black, Ruitobasex + yy2, yy - 12)
                                    s = xx1.Substring(ssl)
                                    Ruitobasex += 15 + 2
                                    jj = Ruitobasex
                                    s = SRight(s, CInt(s.Length - 1))
                                    hen5hanten = True
                                    s = SLeft(s, CInt(s.IndexOf("&")))
                                    l2 = mojinagasa(s)
                                Else
                                    ' Overlines inside a raised numerator sit at yy - 11, just
                                    ' above its row.
                                    g.DrawLine(pen1b, jj + yy2, yy - 11, jj + yy2 + l2 + 5, yy - 11)
                                    hen5hanten = False
                                End If
                            ElseIf xx1.Substring(ssl, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, Ruitobasex + yy2, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, Ruitobasex + yy2, yy - 4)
                                Ruitobasex += 14
                            ElseIf xx1.Substring(ssl, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, Ruitobasex + yy2 + 4, yy - 12)
                                Ruitobasex += 10
                            ElseIf xx1.Substring(ssl, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, Ruitobasex + yy2 + 4, yy - 12)
                                Ruitobasex += 10

                            Else

                                If xx1.Substring(ssl, 1) >= "a" And xx1.Substring(ssl, 1) <= "z" Then
                                    g.DrawString(xx1.Substring(ssl, 1), fntcc, Brushes.Black, Ruitobasex + yy2, yy - 12 - 5 + 2)
                                    If xx1.Substring(ssl, 1) = "m" Or xx1.Substring(ssl, 1) = "w" Then Ruitobasex += 22 Else Ruitobasex += 15
                                Else
                                    g.DrawString(xx1.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex + yy2, yy - 12)
                                    If LenB(xx1.Substring(ssl, 1)) = 2 Then
                                        Ruitobasex += 28
                                    Else
                                        Ruitobasex += 14
                                    End If
                                End If

                            End If
                        Next
                        If ruito2 = True Then
                            g.DrawLine(pen1b, ruito2base + yy2, yy - 11, ruito2base + yy2 + suu + 5, yy - 11)
                            ruito2 = False
                        End If
                        ' The denominator restarts at the fraction's left edge on a lower row at
                        ' 23 + yy - 12, unshifted because it is the wider part.
                        Ruitobasex = i + xx + 5
                        For ssl = 0 To xx2.Length - 1

                            ' Here the width is taken from the text including the "√" itself, and
                            ' the overline ends 5 pixels short of that width rather than 5 beyond
                            ' it.
                            If xx2.Substring(ssl, 1) = "√" Then
                                g.DrawString(xx2.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex, 23 + yy - 8)
                                Ruitobasex += 15 + 2
                                a2 = Ruitobasex
                                s = xx2.Substring(xx2.IndexOf("√"))
                                l2 = mojinagasa(s)
                                ruito = True

                            ElseIf xx2.Substring(ssl, 1) = "&" Then
                                If hen5hanten = False Then
                                    g.DrawString("√", fnt, Brushes.Black, Ruitobasex, 23 + yy - 8)
                                    s = xx2.Substring(ssl)
                                    Ruitobasex += 15 + 2
                                    jj = Ruitobasex
                                    s = SRight(s, CInt(s.Length - 1))
                                    hen5hanten = True
                                    s = SLeft(s, CInt(s.IndexOf("&")))
                                    l2 = mojinagasa(s)
                                Else
                                    g.DrawLine(pen1b, jj, 25 + yy - 9, jj + l2 + 5, 25 + yy - 9)
                                    hen5hanten = False
                                End If

                            Else

                                If xx2.Substring(ssl, 1) >= "a" And xx2.Substring(ssl, 1) <= "z" Then

                                    g.DrawString(xx2.Substring(ssl, 1), fntcc, Brushes.Black, Ruitobasex, 23 + yy - 12 - 5 + 2)
                                    If xx2.Substring(ssl, 1) = "m" Or xx2.Substring(ssl, 1) = "w" Then Ruitobasex += 22 Else Ruitobasex += 15
                                Else
                                    If xx2.Substring(ssl, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, Ruitobasex, 23 + yy - 12 + 2)
                                        Ruitobasex += 10
                                    ElseIf xx2.Substring(ssl, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, Ruitobasex, 23 + yy - 12 + 2)
                                        Ruitobasex += 10
                                    ElseIf xx2.Substring(ssl, 1) = "ß" Then
                                        g.DrawString("√", fnt, Brushes.Black, Ruitobasex, 23 + yy - 8)
                                        hen1hanten = True
                                        Ruitobasex += 15 + 2
                                        g.DrawLine(pen1b, Ruitobasex, 25 + yy - 9, Ruitobasex + 18, 25 + yy - 9)

                                    ElseIf xx2.Substring(ssl, 1) = "á" Then
                                        g.DrawString("√", fnt, Brushes.Black, Ruitobasex, 23 + yy - 8)
                                        Ruitobasex += 15 + 2
                                        hen1hanten = True
                                        g.DrawLine(pen1b, Ruitobasex, 25 + yy - 9, Ruitobasex + 33, 25 + yy - 9)
                                    Else
                                        ' The lowered form drops the character to 23 + yy - 8;
                                        ' widths are the same either way.
                                        If hen1hanten = False Then
                                            g.DrawString(xx2.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex, 23 + yy - 12)

                                            If LenB(xx2.Substring(ssl, 1)) = 2 Then
                                                Ruitobasex += 28
                                            Else
                                                Ruitobasex += 14
                                            End If
                                        Else
                                            g.DrawString(xx2.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex, 23 + yy - 8)

                                            If LenB(xx2.Substring(ssl, 1)) = 2 Then
                                                Ruitobasex += 28
                                            Else
                                                Ruitobasex += 14
                                            End If
                                        End If

                                    End If

                                End If
                            End If

                        Next
                        If ruito = True Then

                            g.DrawLine(pen1b, a2, 25 + yy - 9, a2 + l2 - 5, 25 + yy - 9)
                            ruito = False
                        End If
                        ' The bar is drawn at yy + 13, between the rows, from 5 pixels into the
                        ' slot to tt + 18. With a denominator width of 28, it spans 5 to 46 and
                        ' the slot advances 45 pixels.
                        g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + tt + 13 + 5, 25 + yy - 12)

                        i += tt + 7 + 5 + 5
                        b += xx2.ToString.Length + 1
                    Else
                        ' When the numerator is at least as wide, equal widths included, the
                        ' numerator sits unshifted and the denominator is moved right by (ff - tt)
                        ' / 2.
                        yy2 = CInt((ff - tt) / 2)
                        Ruitobasex = xx + i + 5
                        For ssl = 0 To xx1.Length - 1
                            If xx1.Substring(ssl, 1) = "√" Then
                                m = SRight(xx1, CInt(xx1.Length - xx1.IndexOf("√") - 1))
                                g.DrawString("√", fnt, Brushes.Black, Ruitobasex, yy - 12)
                                Ruitobasex += 15 + 2
                                ruito2base = Ruitobasex
                                suu = mojinagasa(m)
                                ruito2 = True

                            ElseIf xx1.Substring(ssl, 1) = "&" Then
                                If hen5hanten = False Then
                                    g.DrawString("√", fnt, Brushes.Black, Ruitobasex, yy - 12)
                                    s = xx1.Substring(ssl)
                                    Ruitobasex += 15 + 2
                                    jj = Ruitobasex
                                    s = SRight(s, CInt(s.Length - 1))
                                    hen5hanten = True
                                    s = SLeft(s, CInt(s.IndexOf("&")))
                                    l2 = mojinagasa(s)
                                Else
                                    g.DrawLine(pen1b, jj, yy - 11, jj + l2 + 5, yy - 11)
                                    hen5hanten = False
                                End If
                            ElseIf xx1.Substring(ssl, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, Ruitobasex, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, Ruitobasex, yy - 4)
                                Ruitobasex += 14
                            ElseIf xx1.Substring(ssl, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, Ruitobasex + 4, yy - 12)
                                Ruitobasex += 10
                            ElseIf xx1.Substring(ssl, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, Ruitobasex + 4, yy - 12)
                                Ruitobasex += 10

                            Else

                                If xx1.Substring(ssl, 1) >= "a" And xx1.Substring(ssl, 1) <= "z" Then
                                    g.DrawString(xx1.Substring(ssl, 1), fntcc, Brushes.Black, Ruitobasex, yy - 12 - 5)
                                    If xx1.Substring(ssl, 1) = "m" Or xx1.Substring(ssl, 1) = "w" Then Ruitobasex += 22 Else Ruitobasex += 15
                                Else
                                    g.DrawString(xx1.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex, yy - 12)
                                    If LenB(xx1.Substring(ssl, 1)) = 2 Then
                                        Ruitobasex += 28
                                    Else
                                        Ruitobasex += 14
                                    End If
                                End If

                            End If
                        Next
                        If ruito2 = True Then
                            g.DrawLine(pen1b, ruito2base, yy - 11, ruito2base + suu + 5, yy - 11)
                            ruito2 = False
                        End If
                        Ruitobasex = i + xx + 5
                        For ssl = 0 To xx2.Length - 1

                            If xx2.Substring(ssl, 1) = "√" Then
                                g.DrawString(xx2.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 8)
                                Ruitobasex += 15 + 2
                                a2 = Ruitobasex
                                s = xx2.Substring(xx2.IndexOf("√"))
                                l2 = mojinagasa(s)
                                ruito = True

                            ElseIf xx2.Substring(ssl, 1) = "&" Then
                                If hen5hanten = False Then
                                    g.DrawString("√", fnt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 8)
                                    s = xx2.Substring(ssl)
                                    Ruitobasex += 15 + 2
                                    jj = Ruitobasex
                                    s = SRight(s, CInt(s.Length - 1))
                                    hen5hanten = True
                                    s = SLeft(s, CInt(s.IndexOf("&")))
                                    l2 = mojinagasa(s)
                                Else
                                    g.DrawLine(pen1b, jj + yy2, 25 + yy - 9, jj + l2 + 5 + yy2, 25 + yy - 9)
                                    hen5hanten = False
                                End If

                            Else

                                If xx2.Substring(ssl, 1) >= "a" And xx2.Substring(ssl, 1) <= "z" Then

                                    g.DrawString(xx2.Substring(ssl, 1), fntcc, Brushes.Black, Ruitobasex + yy2, 23 + yy - 12 - 5 + 2)
                                    If xx2.Substring(ssl, 1) = "m" Or xx2.Substring(ssl, 1) = "w" Then Ruitobasex += 22 Else Ruitobasex += 15
                                Else
                                    If xx2.Substring(ssl, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 12 + 2)
                                        Ruitobasex += 10
                                    ElseIf xx2.Substring(ssl, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 12 + 2)
                                        Ruitobasex += 10
                                    ElseIf xx2.Substring(ssl, 1) = "ß" Then
                                        g.DrawString("√", fnt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 8)
                                        hen1hanten = True
                                        Ruitobasex += 15 + 2
                                        g.DrawLine(pen1b, Ruitobasex + yy2, 25 + yy - 9, Ruitobasex + 18 + yy2, 25 + yy - 9)

                                    ElseIf xx2.Substring(ssl, 1) = "á" Then
                                        g.DrawString("√", fnt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 8)
                                        Ruitobasex += 15 + 2
                                        hen1hanten = True
                                        g.DrawLine(pen1b, Ruitobasex + yy2, 25 + yy - 9, Ruitobasex + 33 + yy2, 25 + yy - 9)
                                    Else
                                        If hen1hanten = False Then
                                            g.DrawString(xx2.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 12)

                                            If LenB(xx2.Substring(ssl, 1)) = 2 Then
                                                Ruitobasex += 28
                                            Else
                                                Ruitobasex += 14
                                            End If
                                        Else
                                            g.DrawString(xx2.Substring(ssl, 1), fnt, Brushes.Black, Ruitobasex + yy2, 23 + yy - 8)

                                            If LenB(xx2.Substring(ssl, 1)) = 2 Then
                                                Ruitobasex += 28
                                            Else
                                                Ruitobasex += 14
                                            End If
                                        End If

                                    End If

                                End If
                            End If

                        Next
                        If ruito = True Then

                            g.DrawLine(pen1b, a2 + yy2, 25 + yy - 9, a2 + l2 - 5 + yy2, 25 + yy - 9)
                            ruito = False
                        End If
                        ' The bar and advance use ff here, and b adds the numerator's length plus
                        ' one, where the wider-denominator case adds the denominator's.
                        g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + ff + 13 + 5, 25 + yy - 12)

                        i += ff + 7 + 5 + 5
                        b += xx1.ToString.Length + 1
                    End If

                Else
                    ' Any other character is drawn with fnt at the row position. When LenB equals
                    ' its length, it counts one unit and 14 pixels. Otherwise it counts two units
                    ' and takes 28 pixels, except "°", which takes 12.
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i, yy)               'disp
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        i += 14
                        b += 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            i += 12
                        Else
                            i += 28
                        End If
                        b += 2
                    End If
                End If
                ' A pending "¶" overline is finished here, from xLen to the end of what this pass
                ' drew, at yy - 12, and then cleared.
                If xr = True Then
                    g.DrawLine(pen1b, xLen, yy - 12, i + xx, yy - 12)
                    xr = False
                End If
            End If

            ' A row wraps once b reaches twice su or i exceeds 27 pixels per su. With su = 20,
            ' that is 40 units or more than 540 pixels.
            If b >= su * 2 Or i > 27 * su Then                        'nisin
                ' If the next character is "。", "，", "," or "｡", it is drawn at the end of this
                ' row and moved to the front of st, so the Remove below drops it and it never
                ' starts a row. The appended space replaces the extra character taken.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' The next row starts 40 pixels lower at offset 0 with a fresh unit count.
                xy = i
                b = 0
                yy = yy + l
                i = 0
            End If

            ' Dropping the handled character here is what moves the loop along. The padding added
            ' by group branches keeps st long enough for this Remove on every remaining pass.
            st = st.Remove(0, 1)
        Next

        fcao2.Dispose()
        kao2.Dispose()
    End Sub

End Class
