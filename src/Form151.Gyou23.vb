' Renders a string of marked-up math text into the shared bitmap img3 through its Graphics g3, and
' separately computes a common multiple of two integers. The text can hold plain characters plus
' one-character codes for fractions, roots, small digits, tall brackets and arcs. Gyou23 handles
' whatever token begins the string on each pass, draws it, and advances two running counters: k,
' the pixel offset from xx, and j, a count of width units. Tokens longer than one character are
' cut out of the string and padded with trailing spaces, so the remaining passes still have
' characters to consume. When either counter passes the limit set by su, drawing moves down one
' line. Smallbai does not touch the drawing state.
Imports System.Data.OleDb

Partial Public Class Form151
    Inherits Form

    Dim img As New Bitmap(1300, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' Every draw in Gyou23 lands here: 1980 \ 2 + 100 = 1090 px wide and 140 px high, and anything
    ''' drawn below 140 px falls outside the bitmap.
    ''' </summary>
    Dim img3 As New Bitmap(1980 * 1 \ 2 + 100, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' fnt is the 20 pt face for ordinary characters, brackets and fraction text; fnti serves $...$
    ''' runs, fntcc lowercase Latin letters drawn one at a time, and fntt the small digits.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)

    ''' <summary>
    ''' Draws st on g3 starting at (xx, yy), wrapping by su. k is the pixel offset from xx and j the
    ''' width in units (1 for narrow, 2 for wide characters), both reset at each wrap; each pass
    ''' handles the token at the front of st and ends by dropping one character.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim i As Integer, j As Integer, k As Integer, kk As Integer, kn As Integer, ju As Integer
        Dim ii As Integer, jj As Integer, kl As Integer, ju2 As Integer
        Dim maxlen As Integer
        Dim st1 As String
        Dim st2 As String, st3 As String, st4 As String
        ' Scratch bitmap for drawing one bracket glyph before stretching it to double height;
        ' disposed at the end of the method.
        Dim bit As Bitmap = New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(bit)
        Dim hha As Integer

        ' Vertical step in pixels between wrapped lines.
        maxlen = 40 '改行用

        ' Fraction numerators are drawn at yy - 12, so this 12 px drop puts them at the caller's
        ' yy.
        yy += 12
        k = 0
        j = 0
        Dim ku As Boolean
        Dim ku0 As Boolean

        ' The bound is read once, from the original length. Tokens that swallow several characters
        ' append spaces, and the extra passes then draw those spaces as blanks through the default
        ' branch.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and take no width. They only switch ku; a ß or á sets it only
            ' up to the end of its own denominator.
            If Strings.Left(st, 1) = "Þ" Then
                ku = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ku = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                ' Times italic letters are raised 4 px to sit on the line; m and w advance 22 px,
                ' the others 15.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + k, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    k += 22
                Else
                    k += 15
                End If
                j += 1
            ElseIf Strings.Left(st, 1) = "$" Then
                '		Gyou23(xx,yy,"$0.8$",1)	$数学B分数$ -> g3.DrawString("",fnti,..

                st = st.Remove(0, 1) + "   "
                ' After the opening $ is removed, kk is the index of the closing $ and st1 the
                ' text between. Removing st1 leaves the closing $ at the front for the end-of-pass
                ' removal. For "$ab$x", st becomes "ab$x   ", st1 = "ab", then "$x   " plus 4
                ' spaces. Without a closing $, kk is -1 and Strings.Left throws.
                kk = st.IndexOf("$")
                st1 = Strings.Left(st, kk)
                st2 = ""
                For kn = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next kn
                st = st.Remove(0, kk) + st2

                g3.DrawString(st1, fnti, Brushes.Black, xx + k + 3, yy)
                ' Italic runs advance 32 px per character, wider than the 28 px full-width step.
                k += st1.Length * 32
                j += st1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px; ~ and ¡ draw a small 3 or 4 on the
                ' line.
                g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The glyph is drawn into the 50x100 scratch bitmap over white, then stretched to
                ' 50x200 so it spans a fraction's two rows. The white background covers a 50 px
                ' strip from yy - 12 down, hiding anything already there, so the bracket must be
                ' drawn before what sits inside it.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bit, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bit, xx + k + 3, yy - 12, 50, 200)
                ' Closing brackets advance 14 - 5 + 3 = 12 px, opening ones 11.
                k = k + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bit, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bit, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                '	Gyou23(xx,yy,"&2!3&",1)	−>　g3.DrawString("√2!3",fnt,..
                st = st.Remove(0, 1) + "   "
                ' The content between the & marks is cut out as in the $ case. √ takes 22 px, then
                ' each inner character is drawn and measured in turn. hha keeps where the content
                ' starts, so the overline spans exactly the content.
                kk = st.IndexOf("&")
                st1 = Strings.Left(st, kk)
                st2 = ""
                For kn = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next kn
                st = st.Remove(0, kk) + st2

                g3.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                k = k + 22

                hha = k

                For kn = 1 To st1.Length
                    If Strings.Left(st1, 1) >= "a" And Strings.Left(st1, i) < "{" Then
                        g3.DrawString(Strings.Left(st1, 1), fntcc, Brushes.Black, xx + k, yy - 6 + 2)
                        If Strings.Left(st1, 1) = "m" Or Strings.Left(st1, 1) = "w" Then
                            k += 22
                        Else
                            k += 15
                        End If
                        j += 1
                    ElseIf Strings.Left(st1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy)
                        k = k + 12
                        j = j + 1
                    Else
                        g3.DrawString(Strings.Left(st1, 1), fnt, Brushes.Black, xx + k, yy)
                        ' Digits and the ASCII signs just before them take 14 px; other characters
                        ' take 28.
                        If Strings.Left(st1, 1) >= "(" And Strings.Left(st1, i) < ":" Then
                            k = k + 14
                            j = j + 1
                        Else
                            k = k + 28
                            j = j + 1
                        End If
                    End If
                    st1 = st1.Remove(0, 1)
                Next kn

                ' Overline 1 px below yy, from the first inner character to the final k.
                g3.DrawLine(pen1b, xx + hha, yy + 1, xx + k, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then

                ' Text between the @ marks is drawn as one string in the regular face, advancing
                ' 16 px per character.
                st = st.Remove(0, 1) + "   "
                kk = st.IndexOf("@")
                st1 = Strings.Left(st, kk)
                st2 = ""
                For kn = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next kn
                st = st.Remove(0, kk) + st2

                g3.DrawString(st1, fnt, Brushes.Black, xx + k + 3, yy)
                k = k + st1.Length * 16
                j = j + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' DrawArc from 185° sweeping 170° traces the upper half of a 10 px high ellipse at
                ' yy - 2 over the text. The ellipse is 24 px wide for two characters and 36 px
                ' otherwise.
                st = st.Remove(0, 1) + "   "
                kk = st.IndexOf("¢")
                st1 = Strings.Left(st, kk)
                st2 = ""
                For kn = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next kn
                st = st.Remove(0, kk) + st2

                g3.DrawString(st1, fnt, Brushes.Black, xx + k + 3, yy)
                If st1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)
                End If
                k = k + st1.Length * 16
                j = j + st1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' A + with a - drawn 10 px below it makes ±.
                g3.DrawString("+", fnt, Brushes.Black, xx + k + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + k + 3, yy + 8)
                k += 17
                j += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                '分数
                '#/2/3#→%2/3。#/ア/2＋イ/3。%ア。$3$。√@1@6。
                st = st.Remove(0, 1) + "  "
                ' st1 is the text before the first /, and st2 the text up to the next #. Each cut
                ' appends long padding, and the closing # is left at the front for the end-of-pass
                ' removal. For "#1/12#", st1 = "1" and st2 = "12".
                kk = st.IndexOf("/")
                st1 = Strings.Left(st, kk)
                st = st.Remove(0, kk + 1) + "                                       　  "
                kk = st.IndexOf("#")
                st2 = Strings.Left(st, kk)
                st = st.Remove(0, kk) + "                                    　 "
                k = k + 2

                ' A numerator of 0 prints only 0, and a denominator of 1 prints only the
                ' numerator; neither case draws a bar.
                If st1 = "0" Then
                    '上下のBOX-Aなし
                    g3.DrawString("0", fnt, Brushes.Black, xx + k, yy)
                    k += 15
                    j += 1
                ElseIf st2 = "1" Then
                    g3.DrawString(st1, fnt, Brushes.Black, xx + k, yy)
                    k += st1.Length * 15
                    j += st1.ToString.Length
                ElseIf st1.ToString.Length < st2.ToString.Length Then
                    '分子が分母より短い。[分子は左側。$2$（ルート）だけのとき。　分子が短いとき。

                    kk = st2.ToString.Length - st1.ToString.Length
                    ' Centering offset of 7 px (half a 14 px glyph) per character the numerator is
                    ' shorter. For "#1/12#", kk = 7, so the 1 sits 7 px right of the denominator's
                    ' start.
                    kk = kk * 7
                    ' kn is the absolute x of the next numerator glyph; glyphs are drawn at kn +
                    ' kk, 12 px above yy.
                    kn = xx + k + 5
                    ' Root tracking: hha = 6 marks a √ in the numerator, ju is where its overline
                    ' starts, and ju2 is where it stops if a sign follows. jj shifts the
                    ' denominator only in the other branch.
                    hha = 0
                    ju = 0
                    kl = 0
                    jj = 0
                    ju2 = 0
                    For ii = 0 To st1.Length - 1
                        If st1.Substring(ii, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, kn + kk, yy - 12)
                            ju = kn + kk + 15 + 5
                            kn = kn + 15 + 2
                            hha = 6
                            jj = 2
                        ElseIf st1.Substring(ii, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, kn + kk, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, kn + kk, yy - 4)
                            kn = kn + 14
                        ElseIf st1.Substring(ii, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, kn + kk + 4, yy - 12 + 2)
                            kn += 10
                        ElseIf st1.Substring(ii, 1) >= "a" And st1.Substring(ii, 1) <= "z" Then
                            g3.DrawString(st1.Substring(ii, 1), fntcc, Brushes.Black, kn + kk, yy - 12 - 5 + 2)
                            kn = kn + 14
                        Else
                            g3.DrawString(st1.Substring(ii, 1), fnt, Brushes.Black, kn + kk, yy - 12)
                            kn = kn + 14
                        End If
                        ' After a √, each + or - sets ju2 to that sign's x + 5, measured before kk
                        ' is added; the last such sign wins.
                        If hha = 6 Then
                            If st1.Substring(ii, 1) = "+" Or st1.Substring(ii, 1) = "-" Then ju2 = kn + 5 - 14 '5　のときは？？？？??? 15　のときは　破線が短い。
                        End If
                    Next
                    ' The overline at yy - 11 runs from ju to just past the last sign recorded
                    ' after the root. When no sign was recorded and ju2 is still 0, it runs to the
                    ' numerator's end plus 5.
                    If hha = 6 Then
                        kl = kn + kk + 5
                        If kl > ju2 + kk And ju2 > 0 Then
                            g3.DrawLine(pen1b, ju, yy - 11, ju2 + kk, yy - 11)
                        Else
                            g3.DrawLine(pen1b, ju, yy - 11, kl, yy - 11)
                        End If
                    End If
                    ' Save ku so a ß or á in this denominator lowers only the glyphs after it; ku
                    ' is restored after the loop.
                    ku0 = ku

                    For ii = 0 To st2.Length - 1
                        If st2.Substring(ii, 1) >= "a" And st2.Substring(ii, 1) <= "z" Then
                            ' Denominator glyphs sit on a fixed 15 px grid, 11 px below yy; the
                            ' bar is drawn 2 px lower.
                            g3.DrawString(st2.Substring(ii, 1), fntcc, Brushes.Black, xx + k + 5 + 15 * ii, 23 + yy - 12 - 5 + 2)
                        ElseIf st2.Substring(ii, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + k + 5 + 15 * ii, 23 + yy - 12 + 2)
                        ElseIf st2.Substring(ii, 1) = "ß" Then
                            '下段にルート○
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + 15 * ii, 23 + yy - 8)
                            ' From here to the end of this denominator, plain characters drop 4 px
                            ' (yy-8 instead of yy-12) to clear the root bar. ß draws a 10 px bar
                            ' and á a 25 px bar.
                            ku = 1
                            ' The bar at yy + 16 starts 25 px right of the √ origin (15 * (ii + 1)
                            ' + 15 against 15 * ii + 5).
                            g3.DrawLine(pen1b, xx + k + 15 + 15 * (ii + 1), 25 + yy - 9, xx + k + 15 + 15 * (ii + 1) + 10, 25 + yy - 9)
                        ElseIf st2.Substring(ii, 1) = "á" Then
                            '下段にルート○
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + 15 * ii, 23 + yy - 8)
                            ku = 1
                            g3.DrawLine(pen1b, xx + k + 15 + 15 * (ii + 1), 25 + yy - 9, xx + k + 15 + 15 * (ii + 1) + 25, 25 + yy - 9)
                        Else
                            If ku = 0 Then
                                g3.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + k + 5 + 15 * ii, 23 + yy - 12)
                            Else
                                g3.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + k + 5 + 15 * ii, 23 + yy - 8)
                            End If
                        End If
                    Next ii
                    ku = ku0
                    ' Bar length is 13 px per denominator character plus 5, extended 13 px more.
                    ' For "12", kn = 31 and the bar runs from xx + k + 5 to xx + k + 44.
                    kn = st2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + kn + 13, 25 + yy - 12)

                    ' Advance by kn + 12, which is 43 px for a two-character denominator; j counts
                    ' the denominator plus one.
                    k = k + kn + 7 + 5 '5を足す位置調整　5は仮
                    j = j + st2.ToString.Length + 1

                Else
                    '分子が分母より長い。
                    kk = st1.ToString.Length - st2.ToString.Length
                    ' When the numerator is not shorter, kk shifts the denominator right by 7 px
                    ' per extra numerator character, and jj adds 2 more when there is a root. For
                    ' "#12/3#", kk = 7, so the 3 starts 7 px right of the 1.
                    kk = kk * 7
                    kn = xx + k + 5
                    hha = 0
                    ju = 0
                    kl = 0
                    jj = 0
                    ju2 = 0
                    For ii = 0 To st1.Length - 1
                        If st1.Substring(ii, 1) = "√" Then
                            ' The numerator is drawn from its left edge here; only the denominator
                            ' is offset.
                            g3.DrawString("√", fnt, Brushes.Black, kn, yy - 12)
                            ju = kn + 15 + 5
                            kn = kn + 15 + 2
                            hha = 6
                            jj = 2
                        ElseIf st1.Substring(ii, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, kn, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, kn, yy - 4)
                            kn = kn + 14
                        ElseIf st1.Substring(ii, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, kn + 4, yy - 12)
                            kn += 10
                        ElseIf st1.Substring(ii, 1) >= "a" And st1.Substring(ii, 1) <= "z" Then
                            g3.DrawString(st1.Substring(ii, 1), fntcc, Brushes.Black, kn, yy - 12 - 5 + 2)
                            kn = kn + 14
                        Else
                            g3.DrawString(st1.Substring(ii, 1), fnt, Brushes.Black, kn, yy - 12)
                            kn = kn + 14
                        End If
                        If hha = 6 Then
                            If st1.Substring(ii, 1) = "+" Or st1.Substring(ii, 1) = "-" Then ju2 = kn + 5 - 14
                        End If
                    Next
                    If hha = 6 Then
                        kl = kn + 5
                        ' Same overline rule as the shorter case, but without kk because the
                        ' numerator is not shifted.
                        If kl > ju2 And ju2 > 0 Then
                            g3.DrawLine(pen1b, ju, yy - 11, ju2, yy - 11)
                        Else
                            g3.DrawLine(pen1b, ju, yy - 11, kl, yy - 11)
                        End If
                    End If
                    ku0 = ku
                    For ii = 0 To st2.Length - 1
                        If st2.Substring(ii, 1) >= "a" And st2.Substring(ii, 1) <= "z" Then
                            g3.DrawString(st2.Substring(ii, 1), fntcc, Brushes.Black, xx + k + 5 + kk + jj + 15 * ii, 23 + yy - 12 - 5 + 2)
                        ElseIf st2.Substring(ii, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + k + 5 + kk + jj + 15 * ii, 23 + yy - 12 + 2)
                        ElseIf st2.Substring(ii, 1) = "ß" Then
                            '下段にルート○
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + kk + jj + 15 * ii, 23 + yy - 8)
                            ku = 1
                            g3.DrawLine(pen1b, xx + k + 15 + kk + jj + 15 * (ii + 1), 25 + yy - 9, xx + k + 15 + kk + jj + 15 * (ii + 1) + 10, 25 + yy - 9)
                        ElseIf st2.Substring(ii, 1) = "á" Then
                            '下段にルート○
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + kk + jj + 15 * ii, 23 + yy - 8)
                            ku = 1
                            g3.DrawLine(pen1b, xx + k + 15 + kk + jj + 15 * (ii + 1), 25 + yy - 9, xx + k + 15 + kk + jj + 15 * (ii + 1) + 25, 25 + yy - 9)
                        Else
                            If ku = 0 Then
                                g3.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + k + 5 + kk + jj + 15 * ii, 23 + yy - 12)
                            Else
                                g3.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + k + 5 + kk + jj + 15 * ii, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ku = ku0
                    ' Bar length follows the numerator: 14 px per character plus 5, extended by 7
                    ' and by hha when there is a root. For "#12/3#", kn = 33, the bar ends at xx +
                    ' k + 40, and k advances 40.
                    kn = st1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + kn + 7 + hha, 25 + yy - 12)
                    k = k + kn + 7 + 5 + hha - 5
                    j = j + st1.ToString.Length + 1
                End If
            Else
                ' Any other character uses the regular face. Where LenB of the character equals
                ' its Length, it advances 14 px and counts 1 unit; otherwise it advances 28 px (12
                ' for °) and counts 2 units.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + k, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    '半角のとき、幅14
                    k = k + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        k = k + 12
                    Else
                        k = k + 28
                    End If
                    j = j + 2
                End If
            End If

            ' Wrap when j reaches 2 * su or k exceeds 27 * su px; with su = 20, that is 40 units
            ' or 540 px. If the next character is a period or comma, it is drawn at the end of
            ' this line and consumed, with a space appended, so it does not start the next line.
            If j >= su * 2 Or k > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + k, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hha = k
                j = 0
                ' Move 40 px down and return to xx.
                yy += maxlen
                k = 0
            End If
            ' Drop the character just handled; for token cases this is the closing delimiter left
            ' at the front.
            st = st.Remove(0, 1)
        Next i
        ' Only the scratch bracket bitmap is released; the shared g3 stays open for later calls.
        g2.Dispose()
        bit.Dispose()
    End Sub







    ''' <summary>
    ''' kk becomes the largest number up to 200 that divides both inputs, and (aa / kk) * (bb / kk)
    ''' * kk is a common multiple of them. This result is the least common multiple whenever their
    ''' greatest common divisor is at most 200. For 4 and 6: kk = 2, aa = 2, bb = 3, result 12.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim ii As Integer, jj As Integer, kk As Integer
        ' kk is at least 1 because 1 divides any integer. If both inputs are 0, every ii divides
        ' them, kk ends at 200 and the result is 0.
        For ii = 1 To 200 '値を適当に大きくして、
            If aa Mod (ii) = 0 And bb Mod (ii) = 0 Then kk = ii
        Next
        ' Both divisions are exact because kk divides each value, so converting the Double
        ' quotient back to Integer loses nothing.
        aa = aa / kk : bb = bb / kk
        jj = aa * bb * kk
        Return jj
    End Function

End Class
