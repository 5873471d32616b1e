' Renders a string of math text with embedded marker characters onto the drawing target g3 at a
' given position, wrapping onto new lines, and separately computes least common multiples. Gyou23
' works through the string one leading character at a time. Plain characters are drawn and advance
' a pixel offset and a width-unit counter. Marker characters draw exponents, stretched brackets or
' a ± sign, or open delimited blocks (a run, a square root, an arc-topped run, a fraction) whose
' contents are consumed from the string in one pass. Both counters reset and the baseline drops 40
' px once the limit derived from su is reached. Drawing uses the class-level g3, fonts and pen1b,
' which must be set up before the call.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st starting at (xx, yy). yoko1 is the pixel offset on the current line and yoko2
    ''' counts width units, where most single characters count one and wide characters count two.
    ''' With su = 10, a line breaks after 20 units or once the offset exceeds 270 px, whichever
    ''' comes first.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, m, n, k, l, ue As Integer, rusu As Integer, rusu2 As Integer, haba As Integer, yoko3 As Integer, bai As String, sai As String, w, x As String, Baix, Baix2 As Integer
        ' Scratch bitmap used only for brackets and braces. Each glyph is drawn into its top 50x35
        ' area, and the whole bitmap is then painted at 50x200, doubling its height so the bracket
        ' spans taller content. It is disposed together with g4 at the end.
        Dim bm As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(bm)
        ' Vertical step in pixels between wrapped lines.
        Dim henzkaz As Integer = 40

        ' Shifts the baseline down 12 px so content drawn at yy - 12, such as exponents and
        ' numerators, lands at the caller's y.
        yy += 12

        Dim yoko1 As Integer = 0
        Dim yoko2 As Integer = 0

        ' Set by the Þ marker and cleared by Ý; ß or á inside a denominator also set it. While it
        ' is true, plain denominator characters are drawn 4 px lower (yy - 8 instead of yy - 12).
        Dim allr5 As Boolean
        ' The pass count is fixed at the starting length, while st loses one character per pass.
        ' Block markers remove their contents early and append spaces so st keeps enough
        ' characters, and any leftover passes draw those spaces.
        For j = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                allr5 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                allr5 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, j) < "{" Then
                ' Lowercase Latin letters use fntcc, raised 4 px, and advance 22 px for m and w
                ' and 15 px for the rest.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + yoko1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    yoko1 += 22
                Else
                    yoko1 += 15
                End If
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' In a "$...$" block, the text up to the closing $ is drawn in one call with fnti
                ' at 32 px per character; the closing $ stays in front and is dropped by the
                ' removal at the end of the pass. For "$ab$", bai = "ab", the offset grows by 64
                ' and the units by 2.
                st = st.Remove(0, 1) + "   "
                rusu = st.IndexOf("$")
                ' Without a closing marker, IndexOf returns -1 and Strings.Left throws.
                bai = Strings.Left(st, rusu)
                sai = ""
                For i = 1 To bai.Length + 2
                    sai += " "
                Next
                st = st.Remove(0, rusu) + sai
                g3.DrawString(bai, fnti, Brushes.Black, xx + yoko1 + 3, yy)
                yoko1 += bai.Length * 32
                yoko2 += bai.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a raised 2 or 3 placed 12 px above the baseline; each advances 12
                ' px and counts one unit.
                g3.DrawString("2", fntt, Brushes.Black, xx + yoko1 + 3, yy - 12)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + yoko1 + 3, yy - 12)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a 3 or 4 in fntt on the baseline, with the same 12 px advance as
                ' the raised exponents.
                g3.DrawString("3", fntt, Brushes.Black, xx + yoko1 + 3, yy)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + yoko1 + 3, yy)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Opening glyphs are drawn 7 px left inside the bitmap and placed 5 px right of
                ' the offset, advancing 11 px; closing glyphs use 4 px and 3 px and advance 12 px.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bm, xx + yoko1 + 5, yy - 12, 50, 200)
                yoko1 += 11
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bm, xx + yoko1 + 3, yy - 12, 50, 200)
                yoko1 += 14 - 5 + 3
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bm, xx + yoko1 + 5, yy - 12, 50, 200)
                yoko1 += 11
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bm, xx + yoko1 + 3, yy - 12, 50, 200)
                yoko1 += 14 - 5 + 3
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' In an "&...&" square root, the radical takes 22 px, the contents are laid out
                ' one character at a time from rusu2, and a line from rusu2 to the final offset is
                ' drawn along the top of the contents at yy + 1.
                st = st.Remove(0, 1) + "   "
                rusu = st.IndexOf("&")
                bai = Strings.Left(st, rusu)
                sai = ""
                For i = 1 To bai.Length + 2
                    sai += " "
                Next
                st = st.Remove(0, rusu) + sai
                g3.DrawString("√", fnt, Brushes.Black, xx + yoko1 + 3, yy)
                yoko1 += 22
                rusu2 = yoko1
                ' Each pass handles the first character of bai and then removes it, so every
                ' character is visited once. Inside the root, ^ becomes a 2, characters from (
                ' through 9 take 14 px, and others take 28 px.
                For m = 1 To bai.Length
                    If Strings.Left(bai, 1) >= "a" And Strings.Left(bai, j) < "{" Then
                        g3.DrawString(Strings.Left(bai, 1), fntcc, Brushes.Black, xx + yoko1, yy - 6 + 2)
                        If Strings.Left(bai, 1) = "m" Or Strings.Left(bai, 1) = "w" Then
                            yoko1 += 22
                        Else
                            yoko1 += 15
                        End If
                        yoko2 += 1
                    ElseIf Strings.Left(bai, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + yoko1 + 3, yy)
                        yoko1 += 12
                        yoko2 += 1
                    Else
                        g3.DrawString((Strings.Left(bai, 1)), fnt, Brushes.Black, xx + yoko1, yy)
                        If Strings.Left(bai, 1) >= "(" And Strings.Left(bai, j) < ":" Then
                            yoko1 += 14
                            yoko2 += 1
                        Else
                            yoko1 += 28
                            yoko2 += 1
                        End If
                    End If
                    bai = bai.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + rusu2, yy + 1, xx + yoko1, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' An "@...@" run is drawn with fnt at a flat 16 px per character.
                st = st.Remove(0, 1) + "   "
                rusu = st.IndexOf("@")
                bai = Strings.Left(st, rusu)
                sai = ""
                For i = 1 To bai.Length + 2
                    sai += " "
                Next
                st = st.Remove(0, rusu) + sai
                g3.DrawString(bai, fnt, Brushes.Black, xx + yoko1 + 3, yy)
                yoko1 += bai.Length * 16
                yoko2 += bai.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' A "¢...¢" run is drawn with an arc over it starting 8 px in. The arc is 24 px
                ' wide for exactly two characters and 36 px otherwise, and the offset grows by 16
                ' px per character.
                st = st.Remove(0, 1) + "   "
                rusu = st.IndexOf("¢")
                bai = Strings.Left(st, rusu)
                sai = ""
                For i = 1 To bai.Length + 2
                    sai += " "
                Next
                st = st.Remove(0, rusu) + sai
                g3.DrawString(bai, fnt, Brushes.Black, xx + yoko1 + 3, yy)
                If bai.Length = 2 Then
                    g3.DrawArc(pen1b, xx + yoko1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + yoko1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                yoko1 += bai.Length * 16
                yoko2 += bai.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - to form a ± sign 17 px wide.
                g3.DrawString("+", fnt, Brushes.Black, xx + yoko1 + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + yoko1 + 3, yy + 8)
                yoko1 += 17
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + yoko1 + 3, yy)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + yoko1 + 3, yy - 12)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + yoko1 + 3, yy - 12)
                yoko1 += 12
                yoko2 += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' A "#w/x#" fraction: w is the text before /, and x is the text up to the closing
                ' #. For "#3/4#", dropping the first # puts / at index 1, so w = "3". Removing
                ' "3/" puts # at index 1, so x = "4". The closing # goes at the end of the pass.
                st = st.Remove(0, 1) + "  "
                rusu = st.IndexOf("/")
                w = Strings.Left(st, rusu)
                st = st.Remove(0, rusu + 1) + "                                       　  "
                rusu = st.IndexOf("#")
                x = Strings.Left(st, rusu)
                st = st.Remove(0, rusu) + "                                    　 "
                yoko1 += 2
                ' A numerator of 0 draws only 0, and a denominator of 1 draws only the numerator;
                ' both sit on the baseline at 15 px per character.
                If w = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + yoko1, yy)
                    yoko1 += 15
                    yoko2 += 1
                ElseIf x = "1" Then
                    g3.DrawString(w, fnt, Brushes.Black, xx + yoko1, yy)
                    yoko1 += w.Length * 15
                    yoko2 += w.ToString.Length
                ElseIf w.ToString.Length < x.ToString.Length Then
                    ' With a shorter numerator, ue shifts each numerator character right by 7 px
                    ' per character of length difference to centre it; for w = "1" and x = "12",
                    ' ue = 7.
                    ue = (x.ToString.Length - w.ToString.Length) * 7
                    k = xx + yoko1 + 5 : Baix = 0 : Dim rusu7 As Integer = 0 : l = 0 : Baix2 = 0 : Dim rusu4 As Integer = 0
                    For rusu = 0 To w.Length - 1
                        If w.Substring(rusu, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, k + ue, yy - 12)
                            rusu7 = k + 15 + 5
                            k += 15 + 2 : Baix = 6 : Baix2 = 2
                            ' The radical's overline is drawn at once, reaching 15 px per
                            ' remaining numerator character minus 7.
                            g3.DrawLine(pen1b, k + ue, yy - 11, k + ue + 15 * (w.Length - rusu) - 7, yy - 11)
                        ElseIf w.Substring(rusu, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, k + ue, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, k + ue, yy - 4)
                            k += 14
                        ElseIf w.Substring(rusu, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, k + ue + 4, yy - 12 + 2)
                            k += 10
                        Else
                            If w.Substring(rusu, 1) >= "a" And w.Substring(rusu, 1) <= "z" Then
                                g3.DrawString(w.Substring(rusu, 1), fntcc, Brushes.Black, k + ue, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(w.Substring(rusu, 1), fnt, Brushes.Black, k + ue, yy - 12)
                            End If
                            k += 14
                        End If
                        If Baix = 6 Then
                            If w.Substring(rusu, 1) = "+" Or w.Substring(rusu, 1) = "-" Then
                                rusu4 = k + 5 - 14
                            End If
                        End If
                    Next
                    ' Denominator characters sit at a fixed 15 px pitch from the bar's start. ß
                    ' and á draw a radical with a 10 px or 25 px overline and turn allr5 on for
                    ' the characters that follow.
                    For rusu = 0 To x.Length - 1
                        If x.Substring(rusu, 1) >= "a" And x.Substring(rusu, 1) <= "z" Then
                            g3.DrawString(x.Substring(rusu, 1), fntcc, Brushes.Black, xx + yoko1 + 5 + 15 * rusu, 23 + yy - 12 - 5 + 2)
                        ElseIf x.Substring(rusu, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + yoko1 + 5 + 15 * rusu, 23 + yy - 12 + 2)
                        ElseIf x.Substring(rusu, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + yoko1 + 5 + 15 * rusu, 23 + yy - 8) : allr5 = True
                            g3.DrawLine(pen1b, xx + yoko1 + 15 + 15 * (rusu + 1), 25 + yy - 9, xx + yoko1 + 15 + 15 * (rusu + 1) + 10, 25 + yy - 9)
                        ElseIf x.Substring(rusu, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + yoko1 + 5 + 15 * rusu, 23 + yy - 8) : allr5 = True
                            g3.DrawLine(pen1b, xx + yoko1 + 15 + 15 * (rusu + 1), 25 + yy - 9, xx + yoko1 + 15 + 15 * (rusu + 1) + 25, 25 + yy - 9)
                        Else
                            If allr5 = False Then
                                g3.DrawString(x.Substring(rusu, 1), fnt, Brushes.Black, xx + yoko1 + 5 + 15 * rusu, 23 + yy - 12)
                            Else
                                g3.DrawString(x.Substring(rusu, 1), fnt, Brushes.Black, xx + yoko1 + 5 + 15 * rusu, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar is 13 px per denominator character plus 5, drawn at yy + 13, between
                    ' the numerator at yy - 12 and the denominator at yy + 11. For x = "12", haba
                    ' = 31, the bar runs from offset + 5 to offset + 44, and the offset grows by
                    ' 43.
                    haba = x.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + yoko1 + 5, 25 + yy - 12, xx + yoko1 + haba + 13, 25 + yy - 12)
                    yoko1 += haba + 7 + 5
                    yoko2 += x.ToString.Length + 1
                Else
                    ' When the numerator is at least as long, ue centres the denominator instead,
                    ' and Baix2 moves it 2 px further when the numerator contains √.
                    ue = (w.ToString.Length - x.ToString.Length) * 7
                    k = xx + yoko1 + 5 : Baix = 0 : Dim rusu7 As Integer = 0 : l = 0 : Baix2 = 0 : Dim rusu4 As Integer = 0
                    For rusu = 0 To w.Length - 1
                        If w.Substring(rusu, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, k, yy - 12)
                            ' rusu7 marks where the radical's overline starts, 5 px past its
                            ' glyph; Baix becomes 6 to lengthen the bar.
                            rusu7 = k + 15 + 5
                            k += 15 + 2 : Baix = 6 : Baix2 = 2
                        ElseIf w.Substring(rusu, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, k, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, k, yy - 4)
                            k += 14
                        ElseIf w.Substring(rusu, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, k + 4, yy - 12)
                            k += 10
                        Else
                            If w.Substring(rusu, 1) >= "a" And w.Substring(rusu, 1) <= "z" Then
                                g3.DrawString(w.Substring(rusu, 1), fntcc, Brushes.Black, k, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(w.Substring(rusu, 1), fnt, Brushes.Black, k, yy - 12)
                            End If
                            k += 14
                        End If

                        ' Once a radical has appeared, each + or - records rusu4 so the overline
                        ' can stop before that sign.
                        If Baix = 6 Then
                            If w.Substring(rusu, 1) = "+" Or w.Substring(rusu, 1) = "-" Then
                                rusu4 = k + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline ends at rusu4 when a sign followed the radical, or else at l.
                    ' For w = "√2+1" with k starting at b: rusu7 = b + 25, rusu4 = b + 41 and l =
                    ' b + 69, so the line covers only the 2.
                    If Baix = 6 Then
                        l = k + 5
                        If l > rusu4 And rusu4 > 0 Then
                            g3.DrawLine(pen1b, rusu7, yy - 11, rusu4, yy - 11)
                        Else
                            g3.DrawLine(pen1b, rusu7, yy - 11, l, yy - 11)
                        End If

                    End If
                    For rusu = 0 To x.Length - 1
                        If x.Substring(rusu, 1) >= "a" And x.Substring(rusu, 1) <= "z" Then
                            g3.DrawString(x.Substring(rusu, 1), fntcc, Brushes.Black, xx + yoko1 + 5 + ue + Baix2 + 15 * rusu, 23 + yy - 12 - 5 + 2)
                        ElseIf x.Substring(rusu, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + yoko1 + 5 + ue + Baix2 + 15 * rusu, 23 + yy - 12 + 2)
                        ElseIf x.Substring(rusu, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + yoko1 + 5 + ue + Baix2 + 15 * rusu, 23 + yy - 8) : allr5 = True
                            g3.DrawLine(pen1b, xx + yoko1 + 15 + ue + Baix2 + 15 * (rusu + 1), 25 + yy - 9, xx + yoko1 + 15 + ue + Baix2 + 15 * (rusu + 1) + 10, 25 + yy - 9)
                        ElseIf x.Substring(rusu, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + yoko1 + 5 + ue + Baix2 + 15 * rusu, 23 + yy - 8) : allr5 = True
                            g3.DrawLine(pen1b, xx + yoko1 + 15 + ue + Baix2 + 15 * (rusu + 1), 25 + yy - 9, xx + yoko1 + 15 + ue + Baix2 + 15 * (rusu + 1) + 25, 25 + yy - 9)
                        Else
                            If allr5 = False Then
                                g3.DrawString(x.Substring(rusu, 1), fnt, Brushes.Black, xx + yoko1 + 5 + ue + Baix2 + 15 * rusu, 23 + yy - 12)
                            Else
                                g3.DrawString(x.Substring(rusu, 1), fnt, Brushes.Black, xx + yoko1 + 5 + ue + Baix2 + 15 * rusu, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar is 14 px per numerator character plus 5, lengthened by Baix, and the
                    ' offset advances by haba + 7 + Baix. For "√2+1", haba = 61 and both the bar
                    ' end and the advance are 74 px.
                    haba = w.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + yoko1 + 5, 25 + yy - 12, xx + yoko1 + haba + 7 + Baix, 25 + yy - 12)
                    yoko1 += haba + 7 + 5 + Baix - 5
                    yoko2 += w.ToString.Length + 1
                End If
            Else
                ' Characters with no marker meaning are drawn with fnt. When LenB equals the
                ' length, the character takes 14 px and one unit; otherwise it takes 28 px (12 px
                ' for °) and two units.
                g3.DrawString((Strings.Left(st, 1)), fnt, Brushes.Black, xx + yoko1, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    yoko1 += 14 : yoko2 += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        yoko1 += 12
                    Else
                        yoko1 += 28
                    End If
                    yoko2 += 2
                End If
            End If
            If yoko2 >= su * 2 Or yoko1 > 27 * su Then
                ' If the next character is punctuation, it is drawn at the end of this line rather
                ' than starting the next one. Padding st and removing one character here means the
                ' removal at the end of the pass drops that punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + yoko1, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                yoko3 = yoko1
                yoko2 = 0
                yy += henzkaz
                yoko1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        bm.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the least common multiple of aa and bb by dividing out their largest common divisor.
    ''' For 12 and 18, k is 6 and the result is 2 * 3 * 6 = 36. A zero input gives 0.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim i, j As Integer
        Dim k As Integer

        ' Every i up to the larger magnitude is tested, so k ends as the greatest common divisor.
        ' The bound is at least 1, so two zero inputs give k = 1 rather than leaving k at 0 for
        ' the divisions below. With one zero, k becomes the other value's magnitude.
        For i = 1 To Math.Max(Math.Max(Math.Abs(aa), Math.Abs(bb)), 1)
            If aa Mod i = 0 And bb Mod i = 0 Then
                k = i
            End If
        Next
        ' / yields a Double that is converted back to Integer on assignment, which is exact
        ' because k divides both values. Signs carry through, so -4 and 6 give -12.
        aa = aa / k
        bb = bb / k

        Smallbai = aa * bb * k
    End Function
End Class
