Imports System.Drawing.Drawing2D

Partial Public Class Form11
    Inherits Form

    ''' <summary>
    ''' Draws st starting at (xx, yy) and wraps when the count reaches su * 2 or the pixel offset
    ''' passes 27 * su. offsetx2 is the pen's x offset from xx on the current line, and Scounter is
    ''' the count used for wrapping, in which a full-width glyph counts 2 and a half-width one
    ''' counts 1. st is consumed as it is drawn, which the caller does not see because it is passed
    ''' ByVal.
    ''' </summary>
    Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim offsetx1, offsetx2 As Integer
        Dim ofsetY1 As Integer
        Dim xx2, offsetx3 As Integer
        Dim Name1, Name2, Name1b, Name2b, Name3b As String
        Dim N1, N3, Name3 As Integer
        Dim ss As String
        Dim offsetx11 As Integer
        Dim offsetx4 As Integer
        Dim sax, sax2, size1, size2 As Integer


        ' Scratch surface: a glyph is painted here, then the whole 50x100 image is copied onto g
        ' into a taller destination rectangle, so it is stretched vertically.
        Dim s As New Bitmap(50, 100) '文字の幅50 高さ100で文字を作る
        Dim p1 As Graphics = Graphics.FromImage(s)

        ' Empty input draws nothing; the scratch bitmap and its Graphics already exist at this
        ' point, so they are released before leaving.
        If st = "" Then
            p1.Dispose()
            s.Dispose()
            Exit Sub
        End If
        ' Kakou is true between the opening and closing "&" of an inline root inside a fraction
        ' part. Flag_Sk and sax2 carry a pending overline from a "¶" glyph to the next character.
        ' Flag_ao moves plain denominator glyphs 4 pixels lower. Flag_ao2 and Flag_ao3 mark a "√"
        ' seen in a denominator or a numerator.
        Dim KH_Flag As Boolean = False
        Dim Flag_ao As Boolean = False
        Dim Flag_Sk As Boolean = False
        Dim Kakou As Boolean = False
        Dim Flag_ao2 As Boolean
        Dim Flag_ao3 As Boolean = False


        Flag_ao2 = False
        ' Vertical distance between wrapped lines, in pixels.
        ofsetY1 = 40
        ' Shifts everything 12 pixels down, so numerators drawn at yy - 12 start at the y the
        ' caller passed.
        yy = 0 + 12 + yy

        Dim Scounter As Integer
        offsetx2 = 0
        Scounter = 0
        ' The loop runs exactly the original length of st and takes one leading character per
        ' pass. Paired tags consume several characters in one pass and append spaces, so the
        ' passes left over run through that padding and the Remove at the end of each pass still
        ' finds characters.
        For cnt1 = 1 To st.Length
            ' "Þ" and "Ý" switch Flag_ao on and off; they draw nothing and do not move the pen,
            ' and Flag_ao only changes where plain denominator glyphs are placed.
            If Strings.Left(st, 1) = "Þ" Then
                Flag_ao = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                Flag_ao = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, cnt1) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + offsetx2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    offsetx2 = offsetx2 + 22
                Else
                    offsetx2 = offsetx2 + 15
                End If
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' "$text$" tag: once the opening "$" is dropped, N1 is the index of the closing
                ' one, so Name1b is the enclosed text. For "$ab$c", st becomes "ab$c   ", N1 = 2
                ' and Name1b = "ab", and after the body is removed st is "$c" followed by seven
                ' spaces. The closing "$" is dropped by the Remove at the end of the pass.
                st = st.Remove(0, 1) + "   "
                N1 = st.IndexOf("$")
                Name1b = Strings.Left(st, N1)
                Name2b = ""
                ' Builds Name1b.Length + 2 spaces of padding, standing in for the extra characters
                ' this pass consumes.
                For i2 = 1 To Name1b.Length + 2
                    Name2b = Name2b + " "
                Next
                st = st.Remove(0, N1) + Name2b
                ' The enclosed text is drawn in one call with fnti and counted as 32 pixels and 1
                ' count per character, so "ab" moves the pen 64 pixels.
                g.DrawString(Name1b, fnti, Brushes.Black, xx + offsetx2 + 3, yy)
                offsetx2 = offsetx2 + Name1b.Length * 32
                Scounter = Scounter + Name1b.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then '²
                g.DrawString("2", fntt, Brushes.Black, xx + offsetx2 + 3, yy - 12)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '³
                g.DrawString("3", fntt, Brushes.Black, xx + offsetx2 + 3, yy - 12)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "~" Then '³
                g.DrawString("3", fntt, Brushes.Black, xx + offsetx2 + 3, yy)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '⁴
                g.DrawString("4", fntt, Brushes.Black, xx + offsetx2 + 3, yy)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1


            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clears only the top 35 rows of the scratch bitmap before drawing the bracket;
                ' the negative x moves the glyph left inside the image.
                p1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                p1.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The destination is 50x200, twice the source height, so the bracket is stretched
                ' to double height; it starts 12 pixels above the baseline.
                g.DrawImage(s, xx + offsetx2 + 5, yy - 12, 50, 200)
                offsetx2 = offsetx2 + 11
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                p1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                p1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(s, xx + offsetx2 + 3, yy - 12, 50, 200)
                ' Closing brackets advance 14 - 5 + 3 = 12 pixels, one more than opening brackets.
                offsetx2 = offsetx2 + 14 - 5 + 3
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                p1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                p1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(s, xx + offsetx2 + 5, yy - 12, 50, 200)
                offsetx2 = offsetx2 + 11
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                p1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                p1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(s, xx + offsetx2 + 3, yy - 12, 50, 200)
                offsetx2 = offsetx2 + 14 - 5 + 3
                Scounter = Scounter + 1


            ElseIf Strings.Left(st, 1) = "&" Then 'kiのタグの中にルートタグ
                ' "&text&" tag: consumed exactly like "$" above, but the body is drawn glyph by
                ' glyph after a root sign and then overlined.
                st = st.Remove(0, 1) + "   "
                N1 = st.IndexOf("&")
                Name1b = Strings.Left(st, N1)
                Name2b = ""
                For i2 = 1 To Name1b.Length + 2
                    Name2b = Name2b + " "
                Next
                st = st.Remove(0, N1) + Name2b
                ' The root sign is drawn on the baseline and given 22 pixels.
                g.DrawString("√", fnt, Brushes.Black, xx + offsetx2 + 3, yy)
                offsetx2 = offsetx2 + 22
                ' offsetx3 keeps where the body starts, so the overline drawn after the inner loop
                ' runs from there to 5 pixels past the last glyph.
                offsetx3 = offsetx2
                For i1 = 1 To Name1b.Length
                    ' Each pass handles Name1b's first character and removes it at the bottom, so
                    ' Name1b is empty when the inner loop ends.
                    If Strings.Left(Name1b, 1) >= "a" And Strings.Left(Name1b, cnt1) < "{" Then
                        g.DrawString(Strings.Left(Name1b, 1), fntcc, Brushes.Black, xx + offsetx2, yy - 6 + 2)
                        If Strings.Left(Name1b, 1) = "m" Or Strings.Left(Name1b, 1) = "w" Then
                            offsetx2 = offsetx2 + 22
                        Else
                            offsetx2 = offsetx2 + 15
                        End If
                        Scounter = Scounter + 1
                    ElseIf Strings.Left(Name1b, 1) = "^" Then
                        ' Inside the root, "^" gives a "2" on the baseline, 4 pixels right of the
                        ' pen.
                        g.DrawString("2", fntt, Brushes.Black, xx + offsetx2 + 4, yy)
                        offsetx2 = offsetx2 + 12
                        Scounter = Scounter + 1
                    ElseIf Strings.Left(Name1b, 1) = "~" Then '³
                        g.DrawString("3", fntt, Brushes.Black, xx + offsetx2 + 4, yy)
                        offsetx2 = offsetx2 + 12
                        Scounter = Scounter + 1
                    ElseIf Strings.Left(Name1b, 1) = "¡" Then '⁴
                        g.DrawString("4", fntt, Brushes.Black, xx + offsetx2 + 4, yy)
                        offsetx2 = offsetx2 + 10
                        Scounter = Scounter + 1
                    Else
                        g.DrawString(Strings.Left(Name1b, 1), fnt, Brushes.Black, xx + offsetx2, yy)
                        ' Glyphs that pass this range test take 14 pixels and others take 28;
                        ' either way each counts 1 toward wrapping.
                        If Strings.Left(Name1b, 1) >= "(" And Strings.Left(Name1b, cnt1) < ":" Then
                            offsetx2 = offsetx2 + 14
                            Scounter = Scounter + 1
                        Else
                            offsetx2 = offsetx2 + 28
                            Scounter = Scounter + 1
                        End If
                    End If
                    Name1b = Name1b.Remove(0, 1)
                Next

                ' Overline for the inline root, drawn 1 pixel below yy.
                g.DrawLine(pen1b, xx + offsetx3, yy + 1, xx + offsetx2 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' "@text@" tag: consumed like "$", but drawn with fnt at 16 pixels per character.
                st = st.Remove(0, 1) + "   "
                N1 = st.IndexOf("@")
                Name1b = Strings.Left(st, N1)
                Name2b = ""
                For i2 = 1 To Name1b.Length + 2
                    Name2b = Name2b + " "
                Next
                st = st.Remove(0, N1) + Name2b
                g.DrawString(Name1b, fnt, Brushes.Black, xx + offsetx2 + 3, yy)
                offsetx2 = offsetx2 + (Name1b.Length * 16)
                Scounter = Scounter + Name1b.Length


            ElseIf Strings.Left(st, 1) = "¢" Then '複数文字
                ' "¢text¢" tag: consumed like "$" and drawn like "@", with an arc over the text.
                st = st.Remove(0, 1) + "   "
                N1 = st.IndexOf("¢")
                Name1b = Strings.Left(st, N1)
                Name2b = ""
                For i2 = 1 To Name1b.Length + 2
                    Name2b = Name2b + " "
                Next
                st = st.Remove(0, N1) + Name2b
                g.DrawString(Name1b, fnt, Brushes.Black, xx + offsetx2 + 3, yy)
                If Name1b.Length = 2 Then
                    ' Start angle 185 with a 170-degree sweep traces the upper part of the
                    ' ellipse, because GDI+ measures angles clockwise with y growing downward. The
                    ' ellipse is 24 pixels wide for a two-character body and 36 for any other
                    ' length.
                    g.DrawArc(pen1b, xx + offsetx2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + offsetx2 + 8, yy - 2, 36, 10, 185, 170)
                End If

                ' Same 16-pixel-per-character advance and count as "@".
                offsetx2 = offsetx2 + (Name1b.Length * 16)
                Scounter = Scounter + Name1b.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '+の上に-を描く
                ' "+" is raised 2 pixels and "-" lowered 8 at the same x, so both share one
                ' 17-pixel cell.
                g.DrawString("+", fnt, Brushes.Black, xx + offsetx2 + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + offsetx2 + 3, yy + 8)
                offsetx2 = offsetx2 + 17
                Scounter = Scounter + 1


            ElseIf Strings.Left(st, 1) = "^" Then
                ' "^" outside a tag draws a "2" on the baseline with fntt.
                g.DrawString("2", fntt, Brushes.Black, xx + offsetx2 + 3, yy)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '²
                g.DrawString("2", fntt, Brushes.Black, xx + offsetx2 + 3, yy - 12)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '³
                g.DrawString("3", fntt, Brushes.Black, xx + offsetx2 + 3, yy - 12)
                offsetx2 = offsetx2 + 12
                Scounter = Scounter + 1

            ElseIf Strings.Left(st, 1) = "¶" Then '√分数で*があるとこ
                ' "¶": paints a root sign into the scratch bitmap, clearing the full 100 rows
                ' first, and copies it stretched to 180 pixels high, 1.8 times the source.
                p1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                p1.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(s, xx + offsetx2 + 5, yy - 12, 50, 180)
                ' Paints a white 15x20 block to the right of the stretched sign, starting 12
                ' pixels above the baseline, over part of the stretched image.
                g.FillRectangle(Brushes.White, xx + offsetx2 + 17, yy - 12, 15, 20)
                offsetx2 = offsetx2 + 13
                Scounter = Scounter + 1
                Flag_Sk = True
                ' sax2 is the absolute x where the pending overline starts; the final branch below
                ' draws it once the next character it handles has been placed.
                sax2 = xx + offsetx2 + 3

            Else
                ' "#numerator/denominator#" fraction.
                If Strings.Left(st, 1) = "#" Then '分数
                    ss = st
                    ss = ss.Substring(1)
                    ' ss is the text after the opening "#", cut with SLeft at the index of the
                    ' next "#". Name1 and Name2 are taken with SLeft and SRight around the "/"
                    ' index, and mojinagasa of each gives size1 and size2, which choose the layout
                    ' and the bar length.
                    ss = SLeft(ss, ss.IndexOf("#"))
                    Name1 = SLeft(ss, ss.IndexOf("/"))
                    Name2 = SRight(ss, ss.Length - ss.IndexOf("/") - 1)
                    size1 = 0
                    size2 = 0
                    size1 = mojinagasa(Name1)
                    size2 = mojinagasa(Name2)
                    ' Removes the fraction from st in three steps: drop the "#", drop through the
                    ' "/", then drop up to the closing "#", which the Remove at the end of the
                    ' pass takes. Each step appends padding spaces for the passes the loop still
                    ' has to run.
                    st = st.Remove(0, 1) + "  "
                    N1 = st.IndexOf("/")
                    st = st.Remove(0, N1 + 1) + "                   " + "　" + "  "
                    N1 = st.IndexOf("#")
                    st = st.Remove(0, N1) + "                    " + "　" + " "

                    ' Every fraction form starts 2 pixels right of the pen.
                    offsetx2 = offsetx2 + 2
                    ' A numerator of "0" is drawn as a lone "0" with no bar, whatever the
                    ' denominator.
                    If Name1 = "0" Then
                        g.DrawString(Name1, fnt, Brushes.Black, xx + offsetx2, yy)
                        offsetx2 = offsetx2 + 15
                        Scounter = Scounter + 1

                    ElseIf Name2 = "1" Then
                        ' Denominator "1": only the numerator is drawn, on the baseline, with
                        ' offsetx1 as an absolute x. Afterwards offsetx2 grows by size1 - 5, and
                        ' Scounter counts every character of both parts plus the slash.
                        offsetx1 = xx + offsetx2
                        For i3 = 0 To Name1.Length - 1
                            ' A "√" starts a root that runs to the end of the part: N3 is
                            ' mojinagasa of the text after it, and the overline from sax, N3 + 5
                            ' pixels long, is drawn once the whole part is done.
                            If Name1.Substring(i3, 1) = "√" Then
                                Name3b = SRight(Name1, Name1.Length - Name1.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, offsetx1, yy)
                                offsetx1 = offsetx1 + 15 + 2
                                sax = offsetx1
                                N3 = mojinagasa(Name3b)
                                Flag_ao3 = True


                            ElseIf Name1.Substring(i3, 1) = "&" Then
                                ' Paired "&" inside a fraction part: the first draws the sign and
                                ' measures the text up to the next "&" into Name3; the second
                                ' draws the overline from offsetx3, Name3 + 5 pixels long, and
                                ' clears Kakou. The characters between them are still drawn by
                                ' later passes of this loop.
                                If Kakou = False Then
                                    g.DrawString("√", fnt, Brushes.Black, offsetx1, yy)
                                    Name1b = Name1.Substring(i3)
                                    offsetx1 = offsetx1 + 15 + 2
                                    offsetx3 = offsetx1
                                    Name1b = SRight(Name1b, Name1b.Length - 1)

                                    Kakou = True
                                    Name1b = SLeft(Name1b, Name1b.IndexOf("&"))
                                    Name3 = mojinagasa(Name1b)
                                Else
                                    g.DrawLine(pen1b, offsetx3, yy + 1, offsetx3 + Name3 + 5, yy + 1)
                                    Kakou = False
                                End If

                            ElseIf Name1.Substring(i3, 1) = "Æ" Then '+の上に-を描く
                                g.DrawString("+", fnt, Brushes.Black, offsetx1, yy + 12 + -14)
                                g.DrawString("-", fnt, Brushes.Black, offsetx1, yy + 11 + -4)
                                offsetx1 = offsetx1 + 14
                            ElseIf Name1.Substring(i3, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, offsetx1 + 4, yy + 12 + -12)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name1.Substring(i3, 1) = "~" Then '³
                                g.DrawString("3", fntt, Brushes.Black, offsetx1 + 4, yy + 12 + -12)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name1.Substring(i3, 1) >= "a" And Name1.Substring(i3, 1) <= "z" Then
                                g.DrawString(Name1.Substring(i3, 1), fntcc, Brushes.Black, offsetx1, yy + -12 + -5 + 12)
                                If Name1.Substring(i3, 1) = "m" Or Name1.Substring(i3, 1) = "w" Then
                                    offsetx1 = offsetx1 + 22
                                Else
                                    offsetx1 = offsetx1 + 15
                                End If
                            Else
                                g.DrawString(Name1.Substring(i3, 1), fnt, Brushes.Black, offsetx1, yy + -12 + 12)
                                ' A character for which LenB returns 2 takes 28 pixels; others
                                ' take 14.
                                If LenB(Name1.Substring(i3, 1)) = 2 Then
                                    offsetx1 = offsetx1 + 28
                                Else
                                    offsetx1 = offsetx1 + 14
                                End If
                            End If
                        Next
                        ' Draws the deferred "√" overline at yy + 1, the same height as the inline
                        ' "&" overline.
                        If Flag_ao3 = True Then
                            g.DrawLine(pen1b, sax, yy + 1, sax + N3 + 5, yy + 1)
                            Flag_ao3 = False
                        End If

                        offsetx2 = offsetx2 + size1 - 5
                        Scounter = Scounter + Name1.Length + Name2.Length + 1

                    ElseIf size1 < size2 Then
                        ' The numerator is narrower, so its glyphs are shifted right by half the
                        ' difference. offsetx11 is an Integer, so the result of / is rounded with
                        ' halves going to the even number: size1 = 30 and size2 = 45 give 7.5,
                        ' stored as 8.
                        offsetx11 = ((size2 - size1) / 2)
                        ' The numerator starts 5 pixels right of the pen, matching the bar's start
                        ' at xx + offsetx2 + 5.
                        offsetx1 = xx + offsetx2 + 5

                        For i1 = 0 To Name1.Length - 1
                            If Name1.Substring(i1, 1) = "√" Then
                                Name3b = SRight(Name1, Name1.Length - Name1.IndexOf("√") - 1)
                                ' Numerator glyphs sit at yy - 12, and lowercase letters 3 pixels
                                ' higher.
                                g.DrawString("√", fnt, Brushes.Black, offsetx1 + offsetx11, yy - 12)
                                offsetx1 = offsetx1 + 15 + 2
                                sax = offsetx1
                                N3 = mojinagasa(Name3b)
                                Flag_ao3 = True

                            ElseIf Name1.Substring(i1, 1) = "&" Then
                                If Kakou = False Then
                                    g.DrawString("√", fnt, Brushes.Black, offsetx1 + offsetx11, yy - 12)
                                    Name1b = Name1.Substring(i1)
                                    offsetx1 = offsetx1 + 15 + 2
                                    offsetx3 = offsetx1
                                    Name1b = SRight(Name1b, Name1b.Length - 1)
                                    Kakou = True
                                    Name1b = SLeft(Name1b, Name1b.IndexOf("&"))
                                    Name3 = mojinagasa(Name1b)
                                Else
                                    ' In the numerator, inline-root overlines are drawn at yy - 11
                                    ' and shifted by offsetx11 like the glyphs.
                                    g.DrawLine(pen1b, offsetx3 + offsetx11, yy + -11, offsetx3 + offsetx11 + Name3 + 5, yy + -11)
                                    Kakou = False
                                End If
                            ElseIf Name1.Substring(i1, 1) = "Æ" Then '+の上に-を描く
                                g.DrawString("+", fnt, Brushes.Black, offsetx1 + offsetx11, yy + -14)
                                g.DrawString("-", fnt, Brushes.Black, offsetx1 + offsetx11, yy + -4)
                                offsetx1 = offsetx1 + 14
                            ElseIf Name1.Substring(i1, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, offsetx1 + offsetx11 + 4, yy + -12)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name1.Substring(i1, 1) = "~" Then '³
                                g.DrawString("3", fntt, Brushes.Black, offsetx1 + offsetx11 + 4, yy + -12)
                                offsetx1 = offsetx1 + 10

                            ElseIf Name1.Substring(i1, 1) >= "a" And Name1.Substring(i1, 1) <= "z" Then
                                g.DrawString(Name1.Substring(i1, 1), fntcc, Brushes.Black, offsetx1 + offsetx11, yy + -12 + -5 + 2)
                                If Name1.Substring(i1, 1) = "m" Or Name1.Substring(i1, 1) = "w" Then
                                    offsetx1 = offsetx1 + 22
                                Else
                                    offsetx1 = offsetx1 + 15
                                End If
                            Else
                                g.DrawString(Name1.Substring(i1, 1), fnt, Brushes.Black, offsetx1 + offsetx11, yy + -12)
                                If LenB(Name1.Substring(i1, 1)) = 2 Then
                                    offsetx1 = offsetx1 + 28
                                Else
                                    offsetx1 = offsetx1 + 14
                                End If
                            End If
                        Next
                        If Flag_ao3 = True Then
                            g.DrawLine(pen1b, sax + offsetx11, yy + -11, sax + offsetx11 + N3 + 5, yy + -11)
                            Flag_ao3 = False
                        End If

                        ' Back to the bar's left edge for the denominator; in this branch the
                        ' denominator is not shifted, because it is the wider part.
                        offsetx1 = offsetx2 + xx + 5

                        For i1 = 0 To Name2.Length - 1
                            If Name2.Substring(i1, 1) = "√" Then
                                ' Denominator glyphs sit at yy + 11, or at yy + 15 for "√" and for
                                ' plain glyphs once Flag_ao is set. The bar is at yy + 13 and root
                                ' overlines at yy + 16.
                                g.DrawString(Name2.Substring(i1, 1), fnt, Brushes.Black, offsetx1, 23 + yy + -8)
                                offsetx1 = offsetx1 + 15 + 2
                                xx2 = offsetx1
                                ' Here Name1b includes the "√" itself and Name3 is measured from
                                ' it; the overline drawn after the loop subtracts 5 instead of
                                ' adding 5.
                                Name1b = Name2.Substring(Name2.IndexOf("√"))
                                Name3 = mojinagasa(Name1b)
                                Flag_ao2 = True
                            ElseIf Name2.Substring(i1, 1) = "&" Then
                                If Kakou = False Then
                                    g.DrawString("√", fnt, Brushes.Black, offsetx1, 23 + yy + -8)
                                    Name1b = Name2.Substring(i1)
                                    offsetx1 = offsetx1 + 15 + 2
                                    offsetx3 = offsetx1
                                    Name1b = SRight(Name1b, Name1b.Length - 1)
                                    Kakou = True
                                    Name1b = SLeft(Name1b, Name1b.IndexOf("&"))
                                    Name3 = mojinagasa(Name1b)
                                Else
                                    g.DrawLine(pen1b, offsetx3, 25 + yy + -9, offsetx3 + Name3 + 5, 25 + yy + -9)
                                    Kakou = False
                                End If
                            ElseIf Name2.Substring(i1, 1) >= "a" And Name2.Substring(i1, 1) <= "z" Then
                                g.DrawString(Name2.Substring(i1, 1), fntcc, Brushes.Black, offsetx1, 23 + yy + -12 + -5 + 2)
                                If Name2.Substring(i1, 1) = "m" Or Name2.Substring(i1, 1) = "w" Then
                                    offsetx1 = offsetx1 + 22
                                Else
                                    offsetx1 = offsetx1 + 15
                                End If
                            ElseIf Name2.Substring(i1, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, offsetx1, 23 + yy + -12 + 2)
                                offsetx1 = offsetx1 + 10

                            ElseIf Name2.Substring(i1, 1) = "~" Then '³
                                g.DrawString("3", fntt, Brushes.Black, offsetx1, 23 + yy + -12 + 2)
                                offsetx1 = offsetx1 + 10

                            ElseIf Name2.Substring(i1, 1) = "ß" Then
                                ' "ß" and "á" draw a root sign with a fixed overline, 18 or 33
                                ' pixels long, at yy + 16, and set Flag_ao so the following plain
                                ' glyphs drop to yy + 15.
                                g.DrawString("√", fnt, Brushes.Black, offsetx1, 23 + yy + -8)
                                Flag_ao = True
                                offsetx1 = offsetx1 + 15 + 2
                                g.DrawLine(pen1b, offsetx1, 25 + yy + -9, offsetx1 + 18, 25 + yy + -9)

                            ElseIf Name2.Substring(i1, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, offsetx1, 23 + yy + -8)
                                offsetx1 = offsetx1 + 15 + 2
                                Flag_ao = True
                                g.DrawLine(pen1b, offsetx1, 25 + yy + -9, offsetx1 + 33, 25 + yy + -9)
                            Else
                                ' Flag_ao only picks between the two y positions; the width still
                                ' comes from LenB.
                                If Flag_ao = False Then
                                    g.DrawString(Name2.Substring(i1, 1), fnt, Brushes.Black, offsetx1, 23 + yy + -12)
                                    If LenB(Name2.Substring(i1, 1)) = 2 Then
                                        offsetx1 = offsetx1 + 28
                                    Else
                                        offsetx1 = offsetx1 + 14
                                    End If
                                Else
                                    g.DrawString(Name2.Substring(i1, 1), fnt, Brushes.Black, offsetx1, 23 + yy + -8)
                                    If LenB(Name2.Substring(i1, 1)) = 2 Then
                                        offsetx1 = offsetx1 + 28
                                    Else
                                        offsetx1 = offsetx1 + 14
                                    End If
                                End If
                            End If
                        Next

                        ' With a denominator root, the bar is 5 pixels longer and the pen moves 5
                        ' pixels further. For size2 = 45 the bar runs from xx + offsetx2 + 5 to xx
                        ' + offsetx2 + 63 and offsetx2 grows by 62; without the root it ends at +
                        ' 58 and offsetx2 grows by 57.
                        If Flag_ao2 = True Then
                            g.DrawLine(pen1b, xx2, 25 + yy + -9, xx2 + Name3 + -5, 25 + yy + -9)
                            Flag_ao2 = False
                            g.DrawLine(pen1b, xx + offsetx2 + 5, 25 + yy + -12, xx + offsetx2 + size2 + 13 + 5, 25 + yy + -12)
                            offsetx2 = offsetx2 + size2 + 7 + 5 + 5
                        Else
                            g.DrawLine(pen1b, xx + offsetx2 + 5, 25 + yy + -12, xx + offsetx2 + size2 + 13, 25 + yy + -12)
                            offsetx2 = offsetx2 + size2 + 7 + 5
                        End If

                        ' Counts the denominator's characters plus one, because it was judged the
                        ' wider part.
                        Scounter = Scounter + Name2.ToString.Length + 1
                    Else
                        ' The numerator is as wide as or wider than the denominator, equal sizes
                        ' included, so offsetx11 centers the denominator and only denominator
                        ' glyphs are shifted by it.
                        offsetx11 = ((size1 - size2) / 2)
                        offsetx1 = xx + offsetx2 + 5

                        For i1 = 0 To Name1.Length - 1
                            If Name1.Substring(i1, 1) = "√" Then
                                Name3b = SRight(Name1, Name1.Length - Name1.IndexOf("√") - 1)
                                ' The numerator is drawn from the bar's left edge with no
                                ' centering shift.
                                g.DrawString("√", fnt, Brushes.Black, offsetx1, yy + -12)
                                offsetx1 = offsetx1 + 15 + 2
                                sax = offsetx1
                                N3 = mojinagasa(Name3b)
                                Flag_ao3 = True
                            ElseIf Name1.Substring(i1, 1) = "&" Then
                                If Kakou = False Then
                                    g.DrawString("√", fnt, Brushes.Black, offsetx1, yy + -12)
                                    Name1b = Name1.Substring(i1)
                                    offsetx1 = offsetx1 + 15 + 2
                                    offsetx3 = offsetx1
                                    Name1b = SRight(Name1b, Name1b.Length - 1)
                                    Kakou = True
                                    Name1b = SLeft(Name1b, Name1b.IndexOf("&"))
                                    Name3 = mojinagasa(Name1b)
                                Else
                                    g.DrawLine(pen1b, offsetx3, yy + -11, offsetx3 + Name3 + 5, yy + -11)
                                    Kakou = False
                                End If
                            ElseIf Name1.Substring(i1, 1) = "Æ" Then '+の上に-を描く
                                g.DrawString("+", fnt, Brushes.Black, offsetx1, yy + -14)
                                g.DrawString("-", fnt, Brushes.Black, offsetx1, yy + -4)
                                offsetx1 = offsetx1 + 14
                            ElseIf Name1.Substring(i1, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, offsetx1 + 4, yy + -12)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name1.Substring(i1, 1) = "~" Then '³
                                g.DrawString("3", fntt, Brushes.Black, offsetx1 + 4, yy + -12)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name1.Substring(i1, 1) >= "a" And Name1.Substring(i1, 1) <= "z" Then
                                g.DrawString(Name1.Substring(i1, 1), fntcc, Brushes.Black, offsetx1, yy + -12 + -5)
                                If Name1.Substring(i1, 1) = "m" Or Name1.Substring(i1, 1) = "w" Then
                                    offsetx1 = offsetx1 + 22
                                Else
                                    offsetx1 = offsetx1 + 15
                                End If
                            Else
                                g.DrawString(Name1.Substring(i1, 1), fnt, Brushes.Black, offsetx1, yy + -12)
                                If LenB(Name1.Substring(i1, 1)) = 2 Then
                                    offsetx1 = offsetx1 + 28
                                Else
                                    offsetx1 = offsetx1 + 14
                                End If
                            End If
                        Next
                        If Flag_ao3 = True Then
                            g.DrawLine(pen1b, sax, yy + -11, sax + N3 + 5, yy + -11)
                            Flag_ao3 = False
                        End If

                        ' Denominator pass: every x below adds offsetx11 to center it under the
                        ' numerator.
                        offsetx1 = offsetx2 + xx + 5

                        For i1 = 0 To Name2.Length - 1
                            If Name2.Substring(i1, 1) = "√" Then
                                g.DrawString(Name2.Substring(i1, 1), fnt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -8)
                                offsetx1 = offsetx1 + 15 + 2
                                xx2 = offsetx1
                                Name1b = Name2.Substring(Name2.IndexOf("√"))
                                Name3 = mojinagasa(Name1b)
                                Flag_ao2 = True
                            ElseIf Name2.Substring(i1, 1) = "&" Then
                                If Kakou = False Then
                                    g.DrawString("√", fnt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -8)
                                    Name1b = Name2.Substring(i1)
                                    offsetx1 = offsetx1 + 15 + 2
                                    offsetx3 = offsetx1
                                    Name1b = SRight(Name1b, Name1b.Length - 1)
                                    Kakou = True
                                    Name1b = SLeft(Name1b, Name1b.IndexOf("&"))
                                    Name3 = mojinagasa(Name1b)
                                Else
                                    g.DrawLine(pen1b, offsetx3 + offsetx11, 25 + yy + -9, offsetx3 + Name3 + 5 + offsetx11, 25 + yy + -9)
                                    Kakou = False
                                End If
                            ElseIf Name2.Substring(i1, 1) >= "a" And Name2.Substring(i1, 1) <= "z" Then
                                g.DrawString(Name2.Substring(i1, 1), fntcc, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -12 + -5 + 2)
                                If Name2.Substring(i1, 1) = "m" Or Name2.Substring(i1, 1) = "w" Then
                                    offsetx1 = offsetx1 + 22
                                Else
                                    offsetx1 = offsetx1 + 15
                                End If
                            ElseIf Name2.Substring(i1, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -12 + 2)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name2.Substring(i1, 1) = "~" Then '³
                                g.DrawString("3", fntt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -12 + 2)
                                offsetx1 = offsetx1 + 10
                            ElseIf Name2.Substring(i1, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -8)
                                Flag_ao = True
                                offsetx1 = offsetx1 + 15 + 2
                                g.DrawLine(pen1b, offsetx1 + offsetx11, 25 + yy + -9, offsetx1 + 18 + offsetx11, 25 + yy + -9)

                            ElseIf Name2.Substring(i1, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -8)
                                offsetx1 = offsetx1 + 15 + 2
                                Flag_ao = True
                                g.DrawLine(pen1b, offsetx1 + offsetx11, 25 + yy + -9, offsetx1 + 33 + offsetx11, 25 + yy + -9)
                            Else
                                If Flag_ao = False Then
                                    g.DrawString(Name2.Substring(i1, 1), fnt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -12)
                                    If LenB(Name2.Substring(i1, 1)) = 2 Then
                                        offsetx1 = offsetx1 + 28
                                    Else
                                        offsetx1 = offsetx1 + 14
                                    End If
                                Else
                                    g.DrawString(Name2.Substring(i1, 1), fnt, Brushes.Black, offsetx1 + offsetx11, 23 + yy + -8)
                                    If LenB(Name2.Substring(i1, 1)) = 2 Then
                                        offsetx1 = offsetx1 + 28
                                    Else
                                        offsetx1 = offsetx1 + 14
                                    End If
                                End If
                            End If

                        Next

                        If Flag_ao2 = True Then
                            ' Deferred denominator overline, shifted by offsetx11 like the glyphs
                            ' above it.
                            g.DrawLine(pen1b, xx2 + offsetx11, 25 + yy + -9, xx2 + Name3 + -5 + offsetx11, 25 + yy + -9)
                            Flag_ao2 = False
                            ' The bar length and the advance follow size1, the wider part; apart
                            ' from that they match the other branch.
                            g.DrawLine(pen1b, xx + offsetx2 + 5, 25 + yy + -12, xx + offsetx2 + size1 + 13 + 5, 25 + yy + -12)
                            offsetx2 = offsetx2 + size1 + 7 + 5 + 5
                        Else
                            g.DrawLine(pen1b, xx + offsetx2 + 5, 25 + yy + -12, xx + offsetx2 + size1 + 13, 25 + yy + -12)
                            offsetx2 = offsetx2 + size1 + 7 + 5
                        End If
                        ' Counts the numerator's characters plus one.
                        Scounter = Scounter + Name1.ToString.Length + 1
                    End If

                Else
                    ' Plain character drawn on the baseline with fnt.
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + offsetx2, yy)
                    ' A character whose Length equals its LenB takes 14 pixels and counts 1;
                    ' otherwise it takes 28 pixels, or 12 for "°", and counts 2.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        offsetx2 = offsetx2 + 14
                        Scounter = Scounter + 1

                        ''2byte文字の時
                    Else
                        If Strings.Left(st, 1) = "°" Then 'º かける
                            offsetx2 = offsetx2 + 12

                        Else
                            offsetx2 = offsetx2 + 28
                        End If
                        Scounter = Scounter + 2
                    End If
                End If
                ' Finishes a "¶" overline at yy - 12, from sax2 to the pen after this character.
                ' This test sits inside the final branch, so the other markers and tags leave it
                ' pending until a fraction or a plain character arrives.
                If Flag_Sk = True Then
                    g.DrawLine(pen1b, sax2, yy + -12, offsetx2 + xx, yy + -12)
                    Flag_Sk = False
                End If
            End If


            ' Wrap test after every pass, on either the count or the pixel offset; with su = 20, a
            ' line wraps once Scounter reaches 40 or offsetx2 passes 540.
            If Scounter >= su * 2 Or offsetx2 > 27 * su Then

                '40文字を超えると行をへんこうする
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' When the next character is one of these punctuation marks, it is drawn at
                    ' the end of the line being closed instead of opening the next one; Mid is
                    ' 1-based, so Mid(st, 2, 1) is the character after the one just handled.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + offsetx2, yy)
                    ' Adding a space before removing the punctuation keeps st's length, so the
                    ' passes still to run have characters to consume.
                    st = st + " "
                    st = st.Remove(0, 1)

                End If
                ' offsetx4 keeps the width of the line just finished.
                offsetx4 = offsetx2
                Scounter = 0
                yy = yy + ofsetY1
                offsetx2 = 0
            End If


            ' Removes the character handled in this pass; after a paired tag this is the closing
            ' marker left at the front.
            st = st.Remove(0, 1)

        Next

        ' Releases the scratch Graphics and bitmap after the last pass.
        p1.Dispose()
        s.Dispose()

    End Sub

End Class
