' Lays out a string of text with inline math markup as wrapped lines drawn through g3, and also
' provides an integer least-common-multiple helper. Gyou23 walks the string one leading character
' at a time. It draws each plain glyph or marked-up construct (italic, plain or arced runs,
' radicals, fractions, stretched brackets, small digits and ±) and advances a horizontal offset by
' fixed pixel widths for each kind. Constructs spanning several characters are cut out of the
' string, and spaces are appended so that the fixed number of passes still finds characters. The
' fonts and pen held in fields are shared by every call, while Smallbai stands apart.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Main body font, also used for the stretched brackets and for plain numerator and denominator
    ''' characters.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Italic variant, used only for $-delimited runs.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Larger italic font for letters in the a–z range, drawn at yy - 4 to line up with the body
    ''' font.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Small font for the digits produced by Ò, Ó, ~, ¡ and ^.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' One-pixel pen for fraction bars, radical overlines and the arc over ¢ runs.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)

    ''' <summary>
    ''' Draws st starting at (xx, yy) and wraps it so each line holds about su double-width units.
    ''' </summary>
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Scratch image for brackets: the glyph is painted into its top 50x35, then drawn at
        ' 50x200, which doubles its height so it reaches well below the text row it starts on.
        Dim Bitmap5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(Bitmap5)
        ' A is the pixel offset from xx on the current line and B the width units used on it; R,
        ' S, K, L, U, J, G4 and H are scratch positions for fractions.
        Dim A, B, LineH, H, R, S, T, bas, G4, K, L, U, Se, J As Integer
        Dim jyou, jyou2, Te, U1 As String
        Dim ruu As Boolean
        ' Vertical step between wrapped lines.
        LineH = 40
        ' Moving the baseline down 12 lets fraction numerators, drawn at yy - 12, start at the
        ' caller's yy.
        yy += 12
        A = 0
        B = 0
        ' The bound is fixed at the starting length and each pass consumes the leading character
        ' at the loop bottom; tokens that swallow more append spaces so st stays long enough for
        ' the remaining passes, and those spaces reach the final Else as blanks.
        For F = 1 To st.Length
            ' Þ and Ý only switch ruu, which selects the lower placement of plain denominator
            ' characters; the flag carries across fractions until it is reset.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ruu = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                ruu = False

            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, F) < "{" Then

                ' Letters advance 22 for the wide m and w and 15 otherwise; each adds one unit to
                ' B.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + A, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    A = A + 22
                Else
                    A = A + 15
                End If

                B = B + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' For $text$, the opening $ is dropped and the content cut out, leaving st
                ' starting with the closing $, which the loop-bottom Remove discards.
                st = st.Remove(0, 1) + "   "
                Se = st.IndexOf("$")
                Te = Microsoft.VisualBasic.Left(st, Se)
                U1 = ""
                For I = 1 To Te.Length + 2
                    U1 += " "
                Next
                st = st.Remove(0, Se) + U1

                g3.DrawString(Te, fnti, Brushes.Black, xx + A + 3, yy)
                ' Italic runs advance 32 pixels per character, so a 3-character run moves A by 96.
                A = A + Te.Length * 32
                B = B + Te.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then

                ' Ò and Ó draw a small 2 or 3 raised 12 pixels, while ~ and ¡ below draw 3 or 4 on
                ' the baseline; all of them advance 12.
                g3.DrawString("2", fntt, Brushes.Black, xx + A + 3, yy - 12)
                A = A + 12
                B = B + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then

                g3.DrawString("3", fntt, Brushes.Black, xx + A + 3, yy - 12)
                A = A + 12
                B = B + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then

                g3.DrawString("3", fntt, Brushes.Black, xx + A + 3, yy)
                A = A + 12
                B = B + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then

                g3.DrawString("4", fntt, Brushes.Black, xx + A + 3, yy)
                A = A + 12
                B = B + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' Filling with white wipes the previous bracket from the reused bitmap before the
                ' new glyph is painted.
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(Bitmap5, xx + A + 5, yy - 12, 50, 200)
                A = A + 11
                B = B + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(Bitmap5, xx + A + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 (14 - 5 + 3), against 11 for opening ones.
                A = A + 14 - 5 + 3
                B = B + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(Bitmap5, xx + A + 5, yy - 12, 50, 200)
                A = A + 11
                B = B + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(Bitmap5, xx + A + 3, yy - 12, 50, 200)
                A = A + 14 - 5 + 3
                B = B + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' &text& is cut out with the same padding scheme as $, then drawn as √ followed by
                ' its content character by character.
                st = st.Remove(0, 1) + "   "
                Se = st.IndexOf("&")
                Te = Microsoft.VisualBasic.Left(st, Se)
                U1 = ""
                For I = 1 To Te.Length + 2
                    U1 += " "
                Next
                st = st.Remove(0, Se) + U1

                g3.DrawString("√", fnt, Brushes.Black, xx + A + 3, yy)
                A = A + 22
                ' bas marks where the radicand begins, so the overline after the loop spans
                ' exactly the offset advanced over it.
                bas = A
                For N = 1 To Te.Length

                    ' Te shrinks by one on each pass, so its leading character is the one being
                    ' drawn.
                    If Microsoft.VisualBasic.Left(Te, 1) >= "a" And Microsoft.VisualBasic.Left(Te, F) < "{" Then

                        g3.DrawString(Microsoft.VisualBasic.Left(Te, 1), fntcc, Brushes.Black, xx + A, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(Te, 1) = "m" Or Microsoft.VisualBasic.Left(Te, 1) = "w" Then
                            A = A + 22
                        Else
                            A = A + 15
                        End If

                        B = B + 1
                    ElseIf Microsoft.VisualBasic.Left(Te, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + A + 3, yy)
                        A = A + 12
                        B = B + 1
                    Else
                        ' Other characters use the body font and advance 14 or 28, each adding one
                        ' unit to B.
                        g3.DrawString(Microsoft.VisualBasic.Left(Te, 1), fnt, Brushes.Black, xx + A, yy)
                        If Microsoft.VisualBasic.Left(Te, 1) >= "(" And Microsoft.VisualBasic.Left(Te, F) < ":" Then
                            A = A + 14
                            B = B + 1
                        Else
                            A = A + 28
                            B = B + 1
                        End If

                    End If
                    Te = Te.Remove(0, 1)
                Next
                ' The overline sits at yy + 1, running from bas to the final offset.
                g3.DrawLine(pen1b, xx + bas, yy + 1, xx + A, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' @text@ is drawn plainly as one run at 16 pixels per character.
                st = st.Remove(0, 1) + "   "
                Se = st.IndexOf("@")
                Te = Microsoft.VisualBasic.Left(st, Se)
                U1 = ""
                For I = 1 To Te.Length + 2
                    U1 += " "
                Next
                st = st.Remove(0, Se) + U1

                g3.DrawString(Te, fnt, Brushes.Black, xx + A + 3, yy)
                A = A + Te.Length * 16
                B = B + Te.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' ¢text¢ is drawn like @ with an arc above it, 24 wide for two characters and 36
                ' otherwise; a 185° start with a 170° sweep keeps only the upper half of the
                ' ellipse.
                st = st.Remove(0, 1) + "   "
                Se = st.IndexOf("¢")
                Te = Microsoft.VisualBasic.Left(st, Se)
                U1 = ""
                For I = 1 To Te.Length + 2
                    U1 += " "
                Next
                st = st.Remove(0, Se) + U1

                g3.DrawString(Te, fnt, Brushes.Black, xx + A + 3, yy)
                If Te.Length = 2 Then
                    g3.DrawArc(pen1b, xx + A + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + A + 8, yy - 2, 36, 10, 185, 170)
                End If

                A = A + Te.Length * 16
                B = B + Te.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - to form ±, advancing 17.
                g3.DrawString("+", fnt, Brushes.Black, xx + A + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + A + 3, yy + 8)
                A = A + 17
                B = B + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' ^ outside a fraction draws a small 2 on the baseline, not raised.
                g3.DrawString("2", fntt, Brushes.Black, xx + A + 3, yy)
                A = A + 12
                B = B + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' #num/den# is a fraction: jyou gets the text before /, jyou2 the text up to the
                ' closing #, which is left for the loop-bottom Remove; the long padding covers
                ' both cut-outs.
                st = st.Remove(0, 1) + "  "
                Se = st.IndexOf("/")
                jyou = Microsoft.VisualBasic.Left(st, Se)
                st = st.Remove(0, Se + 1) + "                                       　  "
                Se = st.IndexOf("#")
                jyou2 = Microsoft.VisualBasic.Left(st, Se)
                st = st.Remove(0, Se) + "                                    　 "
                A = A + 2
                ' A numerator of 0 collapses to a lone 0, and a denominator of 1 to the bare
                ' numerator, with no bar in either case.
                If jyou = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + A, yy)
                    A = A + 15
                    B = B + 1
                ElseIf jyou2 = "1" Then
                    g3.DrawString(jyou, fnt, Brushes.Black, xx + A, yy)
                    A = A + jyou.Length * 15
                    B = B + jyou.ToString.Length
                ElseIf jyou.ToString.Length < jyou2.ToString.Length Then

                    ' A shorter numerator is centred by shifting it R = 7 pixels per character of
                    ' difference; for 1/12, R = 7.
                    R = (jyou2.ToString.Length - jyou.ToString.Length) * 7
                    S = xx + A + 5
                    L = 0
                    K = 0
                    J = 0
                    G4 = 0
                    U = 0
                    For M = 0 To jyou.Length - 1

                        ' A √ starts an overline at K, shifts later characters right by 17, and
                        ' sets L = 6 (extra bar length) and G4 = 2 (denominator nudge used by the
                        ' other branch).
                        If jyou.Substring(M, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, S + R, yy - 12)
                            K = S + 15 + 5
                            S = S + 15 + 2
                            L = 6
                            G4 = 2

                        ElseIf jyou.Substring(M, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, S + R, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, S + R, yy - 4)
                            S = S + 14

                        ElseIf jyou.Substring(M, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, S + R + 4, yy - 12 + 2)
                            S = S + 10
                        Else
                            If jyou.Substring(M, 1) >= "a" And jyou.Substring(M, 1) <= "z" Then
                                g3.DrawString(jyou.Substring(M, 1), fntcc, Brushes.Black, S + R, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(jyou.Substring(M, 1), fnt, Brushes.Black, S + R, yy - 12)
                            End If

                            S = S + 14
                        End If

                        ' After a √, each + or - sets U at its own position, so the overline stops
                        ' at the last such sign; U = 0 means none was seen.
                        If L = 6 Then
                            If jyou.Substring(M, 1) = "+" Or jyou.Substring(M, 1) = "-" Then
                                U = S + 5 - 14
                            End If
                        End If

                    Next
                    ' The overline ends at U when a sign followed the root, otherwise 5 pixels
                    ' past the numerator.
                    If L = 6 Then
                        J = S + 5
                        If J > U And U > 0 Then
                            g3.DrawLine(pen1b, K + R, yy - 11, U + R, yy - 11)
                        Else
                            g3.DrawLine(pen1b, K + R, yy - 11, J + R, yy - 11)
                        End If
                    End If
                    ' Denominator characters sit on a fixed 15-pixel grid from xx + A + 5, 23
                    ' pixels below the numerator row.
                    For M = 0 To jyou2.Length - 1
                        If jyou2.Substring(M, 1) >= "a" And jyou2.Substring(M, 1) <= "z" Then
                            g3.DrawString(jyou2.Substring(M, 1), fntcc, Brushes.Black, xx + A + 5 + 15 * M, (23) + yy - 12 - 5 + 2)
                        ElseIf jyou2.Substring(M, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + A + 5 + 15 * M, (23) + yy - 12 + 2)

                        ElseIf jyou2.Substring(M, 1) = "ß" Then
                            ' ß and á draw a root with an overline 10 or 25 pixels long and set
                            ' ruu, so following characters drop 4 pixels to yy + 15; ruu stays set
                            ' after the fraction.
                            g3.DrawString("√", fnt, Brushes.Black, xx + A + 5 + 15 * M, (23) + yy - 8)
                            ruu = True
                            g3.DrawLine(pen1b, xx + A + 15 + 15 * (M + 1), 25 + yy - 9, xx + A + 15 + 15 * (M + 1) + 10, 25 + yy - 9)
                        ElseIf jyou2.Substring(M, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + A + 5 + 15 * M, (23) + yy - 8)
                            ruu = True
                            g3.DrawLine(pen1b, xx + A + 15 + 15 * (M + 1), 25 + yy - 9, xx + A + 15 + 15 * (M + 1) + 25, 25 + yy - 9)

                        Else
                            If ruu = False Then
                                g3.DrawString(jyou2.Substring(M, 1), fnt, Brushes.Black, xx + A + 5 + 15 * M, (23) + yy - 12)

                            Else
                                g3.DrawString(jyou2.Substring(M, 1), fnt, Brushes.Black, xx + A + 5 + 15 * M, (23) + yy - 8)
                            End If

                        End If
                    Next
                    ' Bar length follows the denominator: for 1/12, H = 31, the bar runs from xx +
                    ' A + 5 to xx + A + 44, and A grows by 43.
                    H = jyou2.ToString.Length * 13 + 5

                    ' The bar lies at yy + 13, between the numerator row at yy - 12 and the
                    ' denominator row at yy + 11.
                    g3.DrawLine(pen1b, xx + A + 5, (25) + yy - 12, xx + A + H + 13, (25) + yy - 12)

                    A = A + H + 7 + 5

                    ' The fraction counts as the longer part's length plus one unit toward the
                    ' wrap limit.
                    B = B + jyou2.ToString.Length + 1
                Else
                    ' A numerator at least as long starts unshifted, and the denominator moves
                    ' right by R + G4 instead.
                    R = (jyou.ToString.Length - jyou2.ToString.Length) * 7
                    S = xx + A + 5
                    L = 0
                    K = 0
                    J = 0
                    G4 = 0
                    U = 0
                    For M = 0 To jyou.Length - 1

                        If jyou.Substring(M, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, S, yy - 12)
                            K = S + 15 + 5
                            S = S + 15 + 2
                            L = 6
                            G4 = 2

                        ElseIf jyou.Substring(M, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, S, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, S, yy - 4)
                            S = S + 14

                        ElseIf jyou.Substring(M, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, S + 4, yy - 12)
                            S = S + 10

                        Else
                            If jyou.Substring(M, 1) >= "a" And jyou.Substring(M, 1) <= "z" Then
                                g3.DrawString(jyou.Substring(M, 1), fntcc, Brushes.Black, S, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(jyou.Substring(M, 1), fnt, Brushes.Black, S, yy - 12)
                            End If

                            S = S + 14
                        End If

                        If L = 6 Then
                            If jyou.Substring(M, 1) = "+" Or jyou.Substring(M, 1) = "-" Then
                                U = S + 5 - 14

                            End If
                        End If

                    Next

                    If L = 6 Then

                        J = S + 5
                        If J > U And U > 0 Then
                            g3.DrawLine(pen1b, K, yy - 11, U, yy - 11)
                        Else
                            g3.DrawLine(pen1b, K, yy - 11, J, yy - 11)
                        End If

                    End If

                    For M = 0 To jyou2.Length - 1
                        If jyou2.Substring(M, 1) >= "a" And jyou2.Substring(M, 1) <= "z" Then
                            g3.DrawString(jyou2.Substring(M, 1), fntcc, Brushes.Black, xx + A + 5 + R + G4 + 15 * M, (23) + yy - 12 - 5 + 2)
                        ElseIf jyou2.Substring(M, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + A + 5 + R + G4 + 15 * M, (23) + yy - 12 + 2)

                        ElseIf jyou2.Substring(M, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + A + 5 + R + G4 + 15 * M, (23) + yy - 8)
                            ruu = True
                            g3.DrawLine(pen1b, xx + A + 15 + R + G4 + 15 * (M + 1), 25 + yy - 9, xx + A + 15 + R + G4 + 15 * (M + 1) + 10, 25 + yy - 9)
                        ElseIf jyou2.Substring(M, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + A + 5 + R + G4 + 15 * M, (23) + yy - 8)
                            ruu = True
                            g3.DrawLine(pen1b, xx + A + 15 + R + G4 + 15 * (M + 1), 25 + yy - 9, xx + A + 15 + R + G4 + 15 * (M + 1) + 25, 25 + yy - 9)

                        Else
                            If ruu = False Then
                                g3.DrawString(jyou2.Substring(M, 1), fnt, Brushes.Black, xx + A + 5 + R + G4 + 15 * M, (23) + yy - 12)
                            Else
                                g3.DrawString(jyou2.Substring(M, 1), fnt, Brushes.Black, xx + A + 5 + R + G4 + 15 * M, (23) + yy - 8)
                            End If

                        End If

                    Next
                    ' Bar length follows the numerator plus L, so it covers a radical's extra
                    ' width; for 12/5 with no root, H = 33, the bar ends at xx + A + 40, and A
                    ' grows by 40.
                    H = jyou.ToString.Length * 14 + 5

                    g3.DrawLine(pen1b, xx + A + 5, (25) + yy - 12, xx + A + H + 7 + L, (25) + yy - 12)

                    A = A + H + 7 + 5 + L - 5
                    B = B + jyou.ToString.Length + 1

                End If

            Else

                ' When LenB of a character equals its length, it counts as one unit and advances
                ' 14; otherwise it counts two units and advances 28, with ° narrowed to 12.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + A, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    A = A + 14
                    B = B + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        A = A + 12
                    Else
                        A = A + 28

                    End If

                    B = B + 2
                End If

            End If

            ' Wraps once B reaches two units per su or A exceeds 27 pixels per su; with su = 10,
            ' that is 20 units or past 270 pixels. The test runs after drawing, so the last
            ' character may overrun.
            If B >= (su * 2) Or A > (27 * su) Then
                '「、」も「。」は行の先頭に出してはいけない。
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "、" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    ' Punctuation due next is drawn at the end of this line; appending a space and
                    ' removing the current character leaves it first, so the loop-bottom Remove
                    ' consumes it without drawing it again.
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + A, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                T = A
                B = 0
                ' yy drops one line, and A and B restart at zero.
                yy = yy + LineH
                A = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its graphics are released; the field fonts and pen remain
        ' for later calls.
        g5.Dispose()
        Bitmap5.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the least common multiple of aa and bb, built from the divisor A found below.
    ''' </summary>
    Function Smallbai(aa As Integer, bb As Integer) As Integer
        Dim A As Integer
        ' Divisors up to the larger absolute value are tried and the last match wins, so A is the
        ' greatest common divisor. j = 1 always matches, so A is never 0. With a zero argument every
        ' j divides it, so Smallbai(0, 12) returns 0.
        For j As Integer = 1 To Math.Max(Math.Max(Math.Abs(aa), Math.Abs(bb)), 1)
            If aa Mod j = 0 And bb Mod j = 0 Then
                A = j
            End If
        Next
        ' / yields a Double, but A divides both values, so the assignment back to Integer is
        ' exact.
        aa = aa / A
        bb = bb / A
        ' This equals aa * bb / A: for 4 and 6, A = 2, aa = 2, bb = 3, giving 12. Signs carry
        ' through, so Smallbai(-4, 6) returns -12.
        Return aa * bb * A
    End Function


End Class
