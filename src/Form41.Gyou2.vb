' Draws a line of marked-up math text one character at a time, moving a horizontal cursor and
' wrapping to a new row when a width limit is reached. Gyou2 reads the string from its front. Each
' loop pass looks at the first character, draws it or the construct it opens, and then removes one
' character. Constructs that use up several characters rewrite and pad the string so that the
' loop's fixed pass count still finds characters to read. Marker characters pick special drawings:
' italic letters, small raised or level digits, tall brackets, a radical with an overbar, a
' plus-minus sign, arcs and stacked fractions. The font and pen fields are shared by every call,
' while a scratch bitmap is created and disposed within each call.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Base 20-point font for ordinary characters, brackets, radical signs and fraction digits.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Italic form of the base font, used only for runs between $ markers.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Larger italic font for lowercase letters. Callers draw with it 4 px higher so it lines up
    ''' with the base font.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Small 12-point font for superscript and level small digits.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' One-pixel pen shared by radical overbars, fraction bars and arcs.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)

    ''' <summary>
    ''' Draws st starting at (xx, yy). lx is the x offset within the row, and ln counts width units:
    ''' narrow characters add 1 and wide ones add 2. A row wraps when ln reaches su*2 or lx exceeds
    ''' 27*su. For example, su = 10 wraps after 20 units or once lx passes 270.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim p As String
        Dim q As String
        Dim r As String
        Dim S As String
        Dim IGOki As Boolean
        Dim ss As String
        Dim m1, m2, m3 As Integer
        Dim xtmp As Integer
        Dim ms, ms1, ms2 As Integer
        Dim mnum1, mnum2, mnum3 As Integer
        Dim mlx, mln As Integer
        Dim msp, msp2, mlong As Integer
        Dim mh As Integer
        Dim mha As Integer
        Dim i As Integer
        Dim Tx As Integer
        Dim font_height As Integer
        Dim last_x As Integer
        Dim pn As Integer
        Dim No As Integer
        Dim Nhi As Integer
        Dim lx As Integer
        Dim ln As Integer
        Dim Rhi As Integer
        ' Brackets are drawn into this 50x100 scratch bitmap and then drawn at 50x200. That
        ' doubles the height, so each bracket comes out twice as tall as normal text.
        Dim Bit As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(Bit)
        ' An empty string draws nothing, but the scratch objects are still disposed before
        ' returning.
        If st = "" Then
            g2.Dispose()
            Bit.Dispose()
            Exit Sub
        End If
        IGOki = False
        ' Each wrap moves down 40 px.
        font_height = 40
        ' Shifts the baseline down 12 px. Superscripts and fraction numerators, which are drawn at
        ' yy-12, then land back at the caller's y.
        yy = 12 + yy
        lx = 0
        ln = 0
        ' The upper bound is read once, so the loop runs exactly as many passes as the original
        ' length. Each pass removes one leading character, and multi-character branches pad the
        ' end with spaces so the string never runs short. That padding is later drawn as blank
        ' space.
        For i = 1 To st.Length
            ' Þ turns IGOki on and Ý turns it off. While it is on, fraction denominator characters
            ' are drawn 4 px lower.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                IGOki = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                IGOki = False
            ElseIf (Microsoft.VisualBasic.Left(st, 1) >= "a") And (Microsoft.VisualBasic.Left(st, i) < "{") Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + lx, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    lx += 22
                Else
                    lx += 15
                End If
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1)
                st = st & "   "
                pn = st.IndexOf("$")
                ss = Microsoft.VisualBasic.Left(st, pn)
                S = ""
                For No = 1 To ss.Length + 2
                    S += " "
                Next
                st = st.Remove(0, pn)
                st = st & S
                g.DrawString(ss, fnti, Brushes.Black, xx + lx + 3, yy)
                lx += ss.Length * 32
                ln += ss.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + lx + 3, yy - 12)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + lx + 3, yy - 12)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + lx + 3, yy)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + lx + 3, yy)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(Bit, xx + lx + 5, yy - 12, 50, 200)
                lx += 11
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(Bit, xx + lx + 3, yy - 12, 50, 200)
                ' Advances 12 px.
                lx += 14 - 5 + 3
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(Bit, xx + lx + 5, yy - 12, 50, 200)
                lx += 11
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(Bit, xx + lx + 3, yy - 12, 50, 200)
                lx += 14 - 5 + 3
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   "
                pn = st.IndexOf("&")
                ss = Microsoft.VisualBasic.Left(st, pn)
                S = ""
                For No = 1 To ss.Length + 2
                    S += " "
                Next
                st = st.Remove(0, pn)
                st = st & S
                g.DrawString("√", fnt, Brushes.Black, xx + lx + 3, yy)
                lx += 22
                ' No is reused here to hold the x where the overbar starts.
                No = lx
                For Nhi = 1 To ss.Length
                    If (Microsoft.VisualBasic.Left(ss, 1) >= "a") And (Microsoft.VisualBasic.Left(ss, i) < "{") Then
                        g.DrawString(Microsoft.VisualBasic.Left(ss, 1), fntcc, Brushes.Black, xx + lx, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(ss, 1) = "m" Or Microsoft.VisualBasic.Left(ss, 1) = "w" Then
                            lx += 22
                        Else
                            lx += 15
                        End If
                        ln += 1
                    ElseIf Microsoft.VisualBasic.Left(ss, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + lx + 3, yy)
                        lx += 12
                        ln += 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(ss, 1), fnt, Brushes.Black, xx + lx, yy)
                        ' Inside the radical, characters from "(" up to the digits advance 14 px,
                        ' and other characters advance 28 px.
                        If (Microsoft.VisualBasic.Left(ss, 1) >= "(") And (Microsoft.VisualBasic.Left(ss, i) < ":") Then
                            lx += 14
                            ln += 1
                        Else
                            lx += 28
                            ln += 1
                        End If
                    End If
                    ' Removing the drawn character keeps the next one at the front of ss.
                    ss = ss.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + No, yy + 1, xx + lx, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   "
                pn = st.IndexOf("@")
                ss = Microsoft.VisualBasic.Left(st, pn)
                S = ""
                For No = 1 To ss.Length + 2
                    S += " "
                Next
                st = st.Remove(0, pn)
                st = st & S
                g.DrawString(ss, fnt, Brushes.Black, xx + lx + 3, yy)
                lx += ss.Length * 16
                ln += ss.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   "
                pn = st.IndexOf("¢")
                ss = Microsoft.VisualBasic.Left(st, pn)
                S = ""
                For No = 1 To ss.Length + 2
                    S += " "
                Next
                st = st.Remove(0, pn)
                st = st & S
                g.DrawString(ss, fnt, Brushes.Black, xx + lx + 3, yy)
                If ss.Length = 2 Then
                    g.DrawArc(pen1b, xx + lx + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + lx + 8, yy - 2, 36, 10, 185, 170)
                End If
                lx += ss.Length * 16
                ln += ss.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + lx + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + lx + 3, yy + 8)
                lx += 17
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + lx + 3, yy)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + lx + 3, yy - 12)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + lx + 3, yy - 12)
                lx += 12
                ln += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1)
                st = st & "  "
                mnum1 = st.IndexOf("/")
                p = Microsoft.VisualBasic.Left(st, mnum1)
                st = st.Remove(0, mnum1 + 1)
                st = st & "                   　  "
                mnum1 = st.IndexOf("#")
                q = Microsoft.VisualBasic.Left(st, mnum1)
                st = st.Remove(0, mnum1)
                st = st & "                    　 "
                lx += 2
                If p = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + lx, yy)
                    lx += 15
                    ln += 1
                    GoTo END1
                ElseIf q = "1" Then
                    g.DrawString(p, fnt, Brushes.Black, xx + lx, yy)
                    lx += p.Length * 15
                    ln += p.ToString.Length
                    GoTo END1
                ElseIf p.ToString.Length < q.ToString.Length Then
                    GoTo jo
                Else
                    GoTo go
                End If

' Case where the numerator is shorter: the numerator is shifted right by mlx, and the denominator
' starts at the left edge with a 15 px pitch.
jo:
                mlx = (q.ToString.Length - p.ToString.Length) * 7
                mlong = xx + lx + 5
                mha = 0
                mh = 0
                ms = 0
                mnum2 = 0
                mnum3 = 0
                ' mlong is the absolute x of the next numerator character. A √ records in Tx where
                ' its radicand starts, and last_x counts the characters from the √ to the end. For
                ' p = "√3", last_x is 2, so the overbar is 15*2-7 = 23 px long.
                For msp = 0 To p.Length - 1
                    If p.Substring(msp, 1) = "√" Then
                        g.DrawString("√", fnt, Brushes.Black, mlong + mlx, yy - 12)
                        mh = mlong + 15 + 5
                        mlong = mlong + 15 + 2
                        mha = 6
                        mnum2 = 2
                        Tx = mlong
                        last_x = p.Length - p.IndexOf("√")
                    ElseIf p.Substring(msp, 1) = "Æ" Then
                        g.DrawString("+", fnt, Brushes.Black, mlong + mlx, yy - 14)
                        g.DrawString("-", fnt, Brushes.Black, mlong + mlx, yy - 4)
                        mlong += 14
                    ElseIf p.Substring(msp, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, mlong + mlx + 4, yy - 12)
                        mlong += 10
                    ElseIf p.Substring(msp, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, mlong + mlx + 4, yy - 12)
                        mlong += 10
                    ElseIf (p.Substring(msp, 1) >= "a") And (p.Substring(msp, 1) <= "z") Then
                        g.DrawString(p.Substring(msp, 1), fntcc, Brushes.Black, mlong + mlx, yy - 12 - 5 + 2)
                        mlong += 14
                    Else
                        g.DrawString(p.Substring(msp, 1), fnt, Brushes.Black, mlong + mlx, yy - 12)
                        mlong += 14
                    End If
                    If mha = 6 Then
                        If p.Substring(msp, 1) = "+" Or p.Substring(msp, 1) = "-" Then
                            mnum3 = mlong + 5 - 14
                        End If
                    End If
                Next
                If p.IndexOf("√") >= 0 Then
                    g.DrawLine(pen1b, Tx + mlx, yy - 11, (Tx + mlx) + 15 * last_x - 7, yy - 11)
                End If
                ' Denominator characters sit 23 px below the numerator row. ß and á draw a √
                ' followed by a 10 or 25 px overbar, and set IGOki so that the following
                ' denominator characters drop 4 px. IGOki stays set for the rest of the string
                ' until a Ý appears.
                For ms1 = 0 To q.Length - 1
                    If (q.Substring(ms1, 1) >= "a") And (q.Substring(ms1, 1) <= "z") Then
                        g.DrawString(q.Substring(ms1, 1), fntcc, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 12 - 5 + 2)
                    ElseIf q.Substring(ms1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 12 + 2)
                    ElseIf q.Substring(ms1, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 12 + 2)
                    ElseIf q.Substring(ms1, 1) = "ß" Then
                        g.DrawString("√", fnt, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 8)
                        IGOki = True
                        g.DrawLine(pen1b, xx + lx + 15 + 15 * (ms1 + 1), 25 + yy - 9, xx + lx + 15 + 15 * (ms1 + 1) + 10, 25 + yy - 9)
                    ElseIf q.Substring(ms1, 1) = "á" Then
                        g.DrawString("√", fnt, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 8)
                        IGOki = True
                        g.DrawLine(pen1b, xx + lx + 15 + 15 * (ms1 + 1), 25 + yy - 9, xx + lx + 15 + 15 * (ms1 + 1) + 25, 25 + yy - 9)
                    ElseIf IGOki = False Then
                        g.DrawString(q.Substring(ms1, 1), fnt, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 12)
                    Else
                        g.DrawString(q.Substring(ms1, 1), fnt, Brushes.Black, xx + lx + 5 + 15 * ms1, 23 + yy - 8)
                    End If
                Next
                ' The bar length follows the denominator. For q = "12", mnum1 is 31, the bar runs
                ' from lx+5 to lx+44, and lx advances 43.
                mnum1 = q.ToString.Length * 13 + 5
                g.DrawLine(pen1b, xx + lx + 5, 25 + yy - 12, xx + lx + mnum1 + 13, 25 + yy - 12)
                lx = lx + mnum1 + 7 + 5
                ln += q.ToString.Length + 1
                GoTo END1

' Case where the numerator is as long or longer: the numerator starts at the left, and the
' denominator is shifted by mlx plus 2 more px when the numerator contains √.
go:
                mlx = (p.ToString.Length - q.ToString.Length) * 7
                mlong = xx + lx + 5
                mha = 0
                mh = 0
                ms = 0
                mnum2 = 0
                mnum3 = 0
                For msp = 0 To p.Length - 1
                    If p.Substring(msp, 1) = "√" Then
                        g.DrawString("√", fnt, Brushes.Black, mlong, yy - 12)
                        mh = mlong + 15 + 5
                        mlong = mlong + 15 + 2
                        mha = 6
                        mnum2 = 2
                    ElseIf p.Substring(msp, 1) = "Æ" Then
                        g.DrawString("+", fnt, Brushes.Black, mlong, yy - 14)
                        g.DrawString("-", fnt, Brushes.Black, mlong, yy - 4)
                        mlong += 14
                    ElseIf p.Substring(msp, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, mlong + 4, yy - 12)
                        mlong += 10
                    ElseIf p.Substring(msp, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, mlong + 4, yy - 12)
                        mlong += 10
                    ElseIf (p.Substring(msp, 1) >= "a") And (p.Substring(msp, 1) <= "z") Then
                        g.DrawString(p.Substring(msp, 1), fntcc, Brushes.Black, mlong, yy - 12 - 5)
                        mlong += 14
                    Else
                        g.DrawString(p.Substring(msp, 1), fnt, Brushes.Black, mlong, yy - 12)
                        mlong += 14
                    End If
                    ' After a √, mnum3 records the x of the last + or - so the overbar can stop
                    ' there. For "√2+1" relative to the start: mh is 20, the + begins at 31, mnum3
                    ' is 36, and ms is 64, so the bar spans 20 to 36.
                    If mha = 6 Then
                        If p.Substring(msp, 1) = "+" Or p.Substring(msp, 1) = "-" Then
                            mnum3 = mlong + 5 - 14
                        End If
                    End If
                Next
                ' With no + or - after the √, mnum3 stays 0 and the bar runs to the end of the
                ' numerator.
                If mha = 6 Then
                    ms = mlong + 5
                    If ms > mnum3 And mnum3 > 0 Then
                        g.DrawLine(pen1b, mh, yy - 11, mnum3, yy - 11)
                    Else
                        g.DrawLine(pen1b, mh, yy - 11, ms, yy - 11)
                    End If
                End If
                For ms2 = 0 To q.Length - 1
                    If (q.Substring(ms2, 1) >= "a") And (q.Substring(ms2, 1) <= "z") Then
                        g.DrawString(q.Substring(ms2, 1), fntcc, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 12 - 5 + 2)
                    ElseIf q.Substring(ms2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 12 + 2)
                    ElseIf q.Substring(ms2, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 12 + 2)
                    ElseIf q.Substring(ms2, 1) = "ß" Then
                        g.DrawString("√", fnt, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 8)
                        IGOki = True
                        g.DrawLine(pen1b, xx + lx + 15 + mlx + mnum2 + 15 * (ms2 + 1), 25 + yy - 9, xx + lx + 15 + mlx + mnum2 + 15 * (ms2 + 1) + 10, 25 + yy - 9)
                    ElseIf q.Substring(ms2, 1) = "á" Then
                        g.DrawString("√", fnt, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 8)
                        IGOki = True
                        g.DrawLine(pen1b, xx + lx + 15 + mlx + mnum2 + 15 * (ms2 + 1), 25 + yy - 9, xx + lx + 15 + mlx + mnum2 + 15 * (ms2 + 1) + 25, 25 + yy - 9)
                    ElseIf IGOki = False Then
                        g.DrawString(q.Substring(ms2, 1), fnt, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 12)
                    Else
                        g.DrawString(q.Substring(ms2, 1), fnt, Brushes.Black, xx + lx + 5 + mlx + mnum2 + 15 * ms2, 23 + yy - 8)
                    End If
                Next
                ' The bar length follows the numerator at 14 px per character. mha adds 6 px when
                ' a √ is present.
                mnum1 = p.ToString.Length * 14 + 5
                g.DrawLine(pen1b, xx + lx + 5, 25 + yy - 12, xx + lx + mnum1 + 7 + mha, 25 + yy - 12)
                lx = lx + mnum1 + 7 + 5 + mha - 5
                ln += p.ToString.Length + 1
' All fraction paths meet here and skip the plain-character branch.
END1:
                GoTo ho1

            Else
                ' Any other character is drawn in the base font. If Length equals LenB, the
                ' character advances 14 px and counts one unit. ° advances 12 px and counts two,
                ' and anything else advances 28 px and counts two.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + lx, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    lx += 14
                    ln += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    lx += 12
                    ln += 2
                Else
                    lx += 28
                    ln += 2
                End If
            End If

ho1:
            ' Wrap check. If the next character is a comma or period, it is drawn at the end of
            ' this row rather than starting the next one. It is removed here, and a space is
            ' appended to keep the loop's count.
            If ln >= su * 2 Or lx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + lx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                m1 = lx
                ln = 0
                ' Moves to the next row and resets both the x offset and the width count.
                yy = yy + (font_height)
                lx = 0
            End If
            ' Consumes the character handled in this pass.
            st = st.Remove(0, 1)
        Next
        ' Frees the scratch bitmap and its drawing surface.
        g2.Dispose()
        Bit.Dispose()
    End Sub
End Class
