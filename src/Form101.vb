' Draws a marked-up math string onto the form's shared Graphics object g, advancing a horizontal
' pen position and wrapping onto new rows. Gyou2 looks only at the first character of st on each
' pass and then removes it. It dispatches on that character: lowercase letters, small digits,
' plus-minus and stretched brackets, delimited runs ($, @, ¢, &), and #numerator/denominator#
' blocks laid out as fractions. Pen offset a and unit count b grow with every glyph, and a limit
' derived from su triggers each 40-pixel line break. A scratch bitmap stretches tall glyphs and is
' disposed both on the early return and at the end.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Draws st starting near (xx, yy) and wraps when the unit count b reaches 2*su or the pen
    ''' offset a exceeds 27*su pixels. For example, su = 10 breaks the row after 20 counted units or
    ''' once a passes 270. Every branch adds its own pixel width to a and its unit count to b.
    ''' </summary>
    Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' a is the pen offset from xx and b counts units for wrapping. c is the row spacing. e
        ' holds marker positions. f is the centring shift in fractions. k and l are the widths of
        ' the numerator and denominator, and j indexes their characters.
        Dim a, b, c, d, e, f, j, k, l As Integer
        Dim n, o, p, q, r, x As String
        ' Scratch canvas for brackets and the large radical. A glyph is drawn into it and the
        ' canvas is then painted at 50x200 or 50x180, which stretches it vertically to span a
        ' fraction's two rows.
        Dim bmp2 As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(bmp2)
        ' When set, plain denominator characters are drawn at 23+yy-8 instead of 23+yy-12, 4
        ' pixels lower. Þ sets it and Ý clears it at top level, and ß or á set it inside a
        ' denominator.
        Dim hu As Boolean
        Dim flg As Boolean
        ' Pending-overline flags. nagasaR belongs to the large radical, nagasaA to a √ in a
        ' numerator, nagasaB to an open &…& pair inside a fraction, and nagasa to a √ in a
        ' denominator. Each is cleared once its line is drawn.
        Dim nagasaR As Boolean
        Dim nagasaA As Boolean
        Dim nagasaB As Boolean
        Dim nagasa As Boolean

        ' ichi is the running x position inside a fraction row. nagayS, nagayA, nagayB and nagayR
        ' record where the overlines start, and naga and fn1 hold overline widths.
        Dim ichi As Integer
        Dim nagayS As Integer
        Dim naga As Integer
        Dim fn1 As Integer
        Dim nagayA As Integer
        Dim nagayB As Integer
        Dim nagayR As Integer
        ' Empty input draws nothing, and the scratch objects are released before returning.
        If st = "" Then
            g2.Dispose()
            bmp2.Dispose()
            Exit Sub
        End If
        flg = False
        hu = False
        nagasaR = False
        nagasaB = False
        nagasaA = False
        nagasa = False
        ' Each wrap moves yy down by this many pixels.
        c = 40
        ' Shifting the baseline 12 pixels down makes glyphs placed at yy - 12, such as raised
        ' digits and numerator rows, start at the caller's original y.
        yy = 12 + yy
        a = 0
        b = 0

        ' VB evaluates the bound once, so the pass count is fixed at the original length. Each
        ' pass removes one leading character. Branches that consume a whole run append blanks,
        ' which keeps enough characters for the remaining passes. Those blanks are then drawn as
        ' plain characters.
        For me3 As Integer = 1 To st.Length
            ' Þ and Ý draw nothing and only toggle hu. They still go through the wrap check and
            ' are removed like any other character.
            If VB.Left(st, 1) = "Þ" Then
                hu = True
            ElseIf VB.Left(st, 1) = "Ý" Then
                hu = False
            ElseIf VB.Left(st, 1) >= "a" And VB.Left(st, me3) < "{" Then
                g.DrawString(VB.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                If VB.Left(st, 1) = "m" Or VB.Left(st, 1) = "w" Then
                    a += 22
                Else
                    a += 15
                End If
                b += 1
            ElseIf VB.Left(st, 1) = "$" Then
                ' The text between two $ signs, p, is drawn as one string in fnti. A closing $
                ' must follow, because IndexOf gives -1 otherwise and Left rejects a negative
                ' length. The consumed text is replaced by p.Length+2 blanks. For example, "$ab$c"
                ' becomes "$c" plus seven blanks, and the pass then removes that "$". a grows by
                ' 2*32 = 64.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                p = VB.Left(st, e)
                q = ""
                For i As Integer = 1 To p.Length + 2
                    q = q + " "
                Next
                st = st.Remove(0, e) + q
                ' Advances 32 pixels per character of the run and counts each character as one
                ' unit.
                g.DrawString(p, fnti, Brushes.Black, xx + a + 3, yy)
                a += p.Length * 32
                b += p.Length
            ElseIf VB.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a raised 2 or 3 at yy-12. ~ and ¡ below draw a small 3 or 4 on the
                ' baseline. All four advance 12 pixels.
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "Í" Then
                ' Only the top 35 rows of the canvas are cleared before "(" is drawn into it. The
                ' 100-row canvas is then painted 200 high, doubling the bracket's height. Ì, Ú and
                ' Ù below repeat this for ")", "{" and "}" with their own offsets.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp2, xx + a + 5, yy - 12, 50, 200)
                a += 11
                b += 1
            ElseIf VB.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp2, xx + a + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels and opening ones advance 11.
                a += 14 - 5 + 3
                b += 1
            ElseIf VB.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp2, xx + a + 5, yy - 12, 50, 200)
                a += 11
                b += 1
            ElseIf VB.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp2, xx + a + 3, yy - 12, 50, 200)
                a += 14 - 5 + 3
                b += 1
            ElseIf VB.Left(st, 1) = "&" Then
                ' &radicand& draws √ and then each character of the radicand with its own width
                ' rule. An overline is drawn over the radicand afterwards. The run is consumed
                ' with blank padding in the same way as a $ run.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                p = VB.Left(st, e)
                q = ""
                For i As Integer = 1 To p.Length + 2
                    q = q + " "
                Next
                st = st.Remove(0, e) + q
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a += 22
                ' Records where the radicand starts so that the overline begins after the √ sign.
                nagayS = a
                For i As Integer = 1 To p.Length
                    ' Inside the radicand, ^, ~ and ¡ become small 2, 3 and 4 digits on the
                    ' baseline. Other characters use fnt.
                    If VB.Left(p, 1) >= "a" And VB.Left(p, me3) < "{" Then
                        g.DrawString(VB.Left(p, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If VB.Left(p, 1) = "m" Or VB.Left(p, 1) = "w" Then
                            a += 22
                        Else
                            a += 15
                        End If
                        b += 1
                    Else
                        If VB.Left(p, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + a + 4, yy)
                            a += 12
                            b += 1
                        ElseIf VB.Left(p, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + a + 4, yy)
                            a += 12
                            b += 1
                        ElseIf VB.Left(p, 1) = "¡" Then
                            g.DrawString("4", fntt, Brushes.Black, xx + a + 4, yy)
                            a += 10
                            b += 1
                        Else
                            g.DrawString(VB.Left(p, 1), fnt, Brushes.Black, xx + a, yy)
                            ' Characters from "(" through "9" (brackets, digits and most ASCII
                            ' punctuation) take 14 pixels, and anything else takes 28.
                            If VB.Left(p, 1) >= "(" And VB.Left(p, me3) < ":" Then
                                a += 14
                                b += 1
                            Else
                                a += 28
                                b += 1
                            End If
                        End If

                    End If
                    ' Drops the character just drawn so that Left(p, 1) sees the next one.
                    p = p.Remove(0, 1)
                Next
                ' The overline runs 1 pixel below yy, from the radicand start to 5 pixels past the
                ' last glyph.
                g.DrawLine(pen1b, xx + nagayS, yy + 1, xx + a + 5, yy + 1)
            ElseIf VB.Left(st, 1) = "@" Then
                ' @text@ draws the enclosed text in fnt and advances 16 pixels per character. It
                ' is consumed the same way as a $ run.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                p = VB.Left(st, e)
                q = ""
                For i As Integer = 1 To p.Length + 2
                    q = q + " "
                Next
                st = st.Remove(0, e) + q
                g.DrawString(p, fnt, Brushes.Black, xx + a + 3, yy)
                a += p.Length * 16
                b += p.Length
            ElseIf VB.Left(st, 1) = "¢" Then
                ' ¢text¢ draws the text with an arc above it. The sweep of 170° starts at 185°,
                ' which covers the upper half of the ellipse. The arc is 24 pixels wide for two
                ' characters and 36 wide otherwise.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                p = VB.Left(st, e)
                q = ""
                For i As Integer = 1 To p.Length + 2
                    q = q + " "
                Next
                st = st.Remove(0, e) + q
                g.DrawString(p, fnt, Brushes.Black, xx + a + 3, yy)
                If p.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If


                a += p.Length * 16
                b += p.Length
            ElseIf VB.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - to form a plus-minus sign and advances 17 pixels.
                g.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                a += 17
                b += 1
            ElseIf VB.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the baseline and advances 12 pixels.
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a += 12
                b += 1
            ElseIf VB.Left(st, 1) = "¶" Then
                ' ¶ paints a √ stretched to 180 pixels high and blanks a 15x20 patch 12 pixels
                ' into it. It then leaves an overline pending from nagayR.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp2, xx + a + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + a + 17, yy - 12, 15, 20)
                a += 13
                b += 1
                nagasaR = True
                ' The pending overline is drawn only when a later character reaches the final
                ' branch (a fraction or a plain character). It then extends from here to that
                ' pass's right edge.
                nagayR = xx + a + 3
            Else
                ' A fraction is written #n/o#. x is the text between the two # signs, n is the
                ' part before "/", and o is the part after it. For example, "#12/5#" gives n =
                ' "12" and o = "5". k and l are the values mojinagasa returns for each part. They
                ' are compared, halved and used as pixel widths below.
                If VB.Left(st, 1) = "#" Then
                    x = st
                    x = x.Substring(1)
                    x = SLeft(x, x.IndexOf("#"))
                    n = SLeft(x, x.IndexOf("/"))
                    o = SRight(x, x.Length - x.IndexOf("/") - 1)
                    k = 0
                    l = 0
                    k = mojinagasa(n)
                    l = mojinagasa(o)

                    ' Consumes the fraction marker by marker. It removes the opening #, then
                    ' everything through "/", then everything up to the closing #, adding blank
                    ' padding each time. The closing # is removed at the end of the pass.
                    st = st.Remove(0, 1) + "  "
                    e = st.IndexOf("/")
                    st = st.Remove(0, e + 1) + "                   　  "
                    e = st.IndexOf("#")
                    st = st.Remove(0, e) + "                    　 "
                    a += 2
                    ' A numerator of exactly "0" draws only "0", with no bar or denominator, and
                    ' advances 15 pixels.
                    If n = "0" Then
                        g.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                        a += 15
                        b += 1
                    ElseIf o = "1" Then
                        ichi = xx + a
                        For j = 0 To n.Length - 1
                            If n.Substring(j, 1) = "√" Then
                                ' r is everything after the first √ in n, so the overline started
                                ' here covers the rest of the numerator. It is drawn once the loop
                                ' ends.
                                r = SRight(n, n.Length - n.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, ichi, yy)
                                ichi += 15 + 2
                                nagayA = ichi
                                fn1 = mojinagasa(r)
                                nagasaA = True
                            ElseIf n.Substring(j, 1) = "&" Then
                                ' The first & draws √, measures the text up to the next & and
                                ' opens the overline. The second & draws that overline and closes
                                ' the pair. The characters between the two & signs are drawn
                                ' normally.
                                If nagasaB = False Then
                                    g.DrawString("√", fnt, Brushes.Black, ichi, yy)
                                    p = n.Substring(j)
                                    ichi += 15 + 2
                                    nagayS = ichi
                                    p = SRight(p, p.Length - 1)
                                    nagasaB = True
                                    p = SLeft(p, p.IndexOf("&"))
                                    naga = mojinagasa(p)
                                Else
                                    g.DrawLine(pen1b, nagayS, yy + 1, nagayS + naga + 5, yy + 1)
                                    nagasaB = False
                                End If
                            ElseIf n.Substring(j, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, ichi, yy - 14 + 12)
                                g.DrawString("-", fnt, Brushes.Black, ichi, yy - 4 + 11)
                                ichi += 14
                            ElseIf n.Substring(j, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, ichi + 4, yy - 12 + 12)
                                ichi += 10
                            ElseIf n.Substring(j, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, ichi + 4, yy - 12 + 12)
                                ichi += 10
                            ElseIf n.Substring(j, 1) >= "a" And n.Substring(j, 1) <= "z" Then
                                g.DrawString(n.Substring(j, 1), fntcc, Brushes.Black, ichi, yy - 12 - 5 + 12)
                                If n.Substring(j, 1) = "m" Or n.Substring(j, 1) = "w" Then
                                    ichi += 22
                                Else
                                    ichi += 15
                                End If
                            Else
                                g.DrawString(n.Substring(j, 1), fnt, Brushes.Black, ichi, yy - 12 + 12)
                                ' Characters for which LenB returns 2 advance 28 pixels, and
                                ' others advance 14.
                                If LenB(n.Substring(j, 1)) = 2 Then
                                    ichi += 28
                                Else
                                    ichi += 14
                                End If
                            End If
                        Next
                        If nagasaA Then
                            g.DrawLine(pen1b, nagayA, yy + 1, nagayA + fn1 + 5, yy + 1)
                            nagasaA = False
                        End If
                        a += k - 5
                        b = b + n.Length + o.Length + 1
                    Else
                        ' When the denominator is wider, the numerator is shifted right by f = (l
                        ' - k) / 2 so that it sits centred above. Assigning to an Integer rounds
                        ' half to even. For example, k = 20 and l = 35 gives 7.5, which becomes f
                        ' = 8.
                        If k < l Then
                            f = (l - k) / 2
                            ichi = xx + a + 5
                            For j = 0 To n.Length - 1
                                If n.Substring(j, 1) = "√" Then
                                    r = SRight(n, n.Length - n.IndexOf("√") - 1)
                                    ' Numerator glyphs sit on the upper row at yy - 12, and their
                                    ' overlines sit at yy - 11.
                                    g.DrawString("√", fnt, Brushes.Black, ichi + f, yy - 12)
                                    ichi += 15 + 2
                                    nagayA = ichi
                                    fn1 = mojinagasa(r)
                                    nagasaA = True
                                ElseIf n.Substring(j, 1) = "&" Then
                                    If nagasaB = False Then
                                        g.DrawString("√", fnt, Brushes.Black, ichi + f, yy - 12)
                                        p = n.Substring(j)
                                        ichi += 15 + 2
                                        nagayS = ichi
                                        p = SRight(p, p.Length - 1)
                                        nagasaB = True
                                        p = SLeft(p, p.IndexOf("&"))
                                        naga = mojinagasa(p)
                                    Else
                                        g.DrawLine(pen1b, nagayS + f, yy - 11, nagayS + f + naga + 5, yy - 11)
                                        nagasaB = False
                                    End If
                                ElseIf n.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, ichi + f, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, ichi + f, yy - 4)
                                    ichi += 14
                                ElseIf n.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, ichi + f + 4, yy - 12)
                                    ichi += 10
                                ElseIf n.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, ichi + f + 4, yy - 12)
                                    ichi += 10
                                ElseIf n.Substring(j, 1) >= "a" And n.Substring(j, 1) <= "z" Then
                                    g.DrawString(n.Substring(j, 1), fntcc, Brushes.Black, ichi + f, yy - 12 - 5 + 2)
                                    If n.Substring(j, 1) = "m" Or n.Substring(j, 1) = "w" Then
                                        ichi += 22
                                    Else
                                        ichi += 15
                                    End If
                                Else
                                    g.DrawString(n.Substring(j, 1), fnt, Brushes.Black, ichi + f, yy - 12)
                                    If LenB(n.Substring(j, 1)) = 2 Then
                                        ichi += 28
                                    Else
                                        ichi += 14
                                    End If
                                End If
                            Next
                            If nagasaA Then
                                g.DrawLine(pen1b, nagayA + f, yy - 11, nagayA + f + fn1 + 5, yy - 11)
                                nagasaA = False
                            End If
                            ' The denominator row restarts at the fraction's left edge. It sits
                            ' about 11 to 15 pixels below yy, under the bar at 25 + yy - 12.
                            ichi = a + xx + 5
                            For j = 0 To o.Length - 1
                                If o.Substring(j, 1) = "√" Then
                                    g.DrawString(o.Substring(j, 1), fnt, Brushes.Black, ichi, 23 + yy - 8)
                                    ichi += 15 + 2
                                    nagayB = ichi
                                    ' Here the measured text includes the √ itself, and the
                                    ' overline is drawn naga - 5 long.
                                    p = o.Substring(o.IndexOf("√"))
                                    naga = mojinagasa(p)
                                    nagasa = True
                                ElseIf o.Substring(j, 1) = "&" Then
                                    If nagasaB = False Then
                                        g.DrawString("√", fnt, Brushes.Black, ichi, 23 + yy - 8)
                                        p = o.Substring(j)
                                        ichi += 15 + 2
                                        nagayS = ichi
                                        p = SRight(p, p.Length - 1)
                                        nagasaB = True
                                        p = SLeft(p, p.IndexOf("&"))
                                        naga = mojinagasa(p)
                                    Else
                                        g.DrawLine(pen1b, nagayS, 25 + yy - 9, nagayS + naga + 5, 25 + yy - 9)
                                        nagasaB = False
                                    End If
                                ElseIf o.Substring(j, 1) >= "a" And o.Substring(j, 1) <= "z" Then
                                    g.DrawString(o.Substring(j, 1), fntcc, Brushes.Black, ichi, 23 + yy - 12 - 5 + 2)
                                    If o.Substring(j, 1) = "m" Or o.Substring(j, 1) = "w" Then
                                        ichi += 22
                                    Else
                                        ichi += 15
                                    End If
                                ElseIf o.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, ichi, 23 + yy - 12 + 2)
                                    ichi += 10
                                ElseIf o.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, ichi, 23 + yy - 12 + 2)
                                    ichi += 10
                                ElseIf o.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, ichi, 23 + yy - 8)
                                    hu = True
                                    ichi += 15 + 2
                                    g.DrawLine(pen1b, ichi, 25 + yy - 9, ichi + 18, 25 + yy - 9)
                                ElseIf o.Substring(j, 1) = "á" Then

                                    g.DrawString("√", fnt, Brushes.Black, ichi, 23 + yy - 8)
                                    ichi += 15 + 2
                                    hu = True
                                    g.DrawLine(pen1b, ichi, 25 + yy - 9, ichi + 33, 25 + yy - 9)
                                Else
                                    If hu = False Then
                                        g.DrawString(o.Substring(j, 1), fnt, Brushes.Black, ichi, 23 + yy - 12)
                                        If LenB(o.Substring(j, 1)) = 2 Then
                                            ichi += 28
                                        Else
                                            ichi += 14
                                        End If
                                    Else
                                        g.DrawString(o.Substring(j, 1), fnt, Brushes.Black, ichi, 23 + yy - 8)
                                        If LenB(o.Substring(j, 1)) = 2 Then
                                            ichi += 28
                                        Else
                                            ichi += 14
                                        End If
                                    End If
                                End If
                            Next
                            If nagasa Then
                                g.DrawLine(pen1b, nagayB, 25 + yy - 9, nagayB + naga - 5, 25 + yy - 9)
                                nagasa = False
                            End If
                            ' The bar spans l + 18 pixels from 5 pixels past the fraction start,
                            ' and a then advances by l + 17. b grows by the denominator length
                            ' plus one.
                            g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + l + 13 + 5, 25 + yy - 12)
                            a = a + l + 7 + 5 + 5
                            b = b + o.ToString.Length + 1
                        Else
                            ' Otherwise the numerator is at least as wide, so the denominator is
                            ' shifted right by f = (k - l) / 2. The bar and the advance then
                            ' follow k instead of l.
                            f = (k - l) / 2
                            ichi = xx + a + 5
                            For j = 0 To n.Length - 1
                                If n.Substring(j, 1) = "√" Then
                                    r = SRight(n, n.Length - n.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, Brushes.Black, ichi, yy - 12)
                                    ichi += 15 + 2
                                    nagayA = ichi
                                    fn1 = mojinagasa(r)
                                    nagasaA = True
                                ElseIf n.Substring(j, 1) = "&" Then
                                    If nagasaB = False Then
                                        g.DrawString("√", fnt, Brushes.Black, ichi, yy - 12)
                                        p = n.Substring(j)
                                        ichi += 15 + 2
                                        nagayS = ichi
                                        p = SRight(p, p.Length - 1)
                                        nagasaB = True
                                        p = SLeft(p, p.IndexOf("&"))
                                        naga = mojinagasa(p)
                                    Else
                                        g.DrawLine(pen1b, nagayS, yy - 11, nagayS + naga + 5, yy - 11)
                                        nagasaB = False
                                    End If
                                ElseIf n.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, ichi, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, ichi, yy - 4)
                                    ichi += 14
                                ElseIf n.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, ichi + 4, yy - 12)
                                    ichi += 10
                                ElseIf n.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, ichi + 4, yy - 12)
                                    ichi += 10
                                ElseIf n.Substring(j, 1) >= "a" And n.Substring(j, 1) <= "z" Then
                                    g.DrawString(n.Substring(j, 1), fntcc, Brushes.Black, ichi, yy - 12 - 5)
                                    If n.Substring(j, 1) = "m" Or n.Substring(j, 1) = "w" Then
                                        ichi += 22
                                    Else
                                        ichi += 15
                                    End If
                                Else
                                    g.DrawString(n.Substring(j, 1), fnt, Brushes.Black, ichi, yy - 12)
                                    If LenB(n.Substring(j, 1)) = 2 Then
                                        ichi += 28
                                    Else
                                        ichi += 14
                                    End If
                                End If
                            Next
                            If nagasaA Then
                                g.DrawLine(pen1b, nagayA, yy - 11, nagayA + fn1 + 5, yy - 11)
                                nagasaA = False
                            End If
                            ichi = a + xx + 5
                            For j = 0 To o.Length - 1
                                If o.Substring(j, 1) = "√" Then
                                    g.DrawString(o.Substring(j, 1), fnt, Brushes.Black, ichi + f, 23 + yy - 8)
                                    ichi += 15 + 2
                                    nagayB = ichi
                                    p = o.Substring(o.IndexOf("√"))
                                    naga = mojinagasa(p)
                                    nagasa = True
                                ElseIf o.Substring(j, 1) = "&" Then
                                    If nagasaB = False Then
                                        g.DrawString("√", fnt, Brushes.Black, ichi + f, 23 + yy - 8)
                                        p = o.Substring(j)
                                        ichi += 15 + 2
                                        nagayS = ichi
                                        p = SRight(p, p.Length - 1)
                                        nagasaB = True
                                        p = SLeft(p, p.IndexOf("&"))
                                        naga = mojinagasa(p)
                                    Else
                                        g.DrawLine(pen1b, nagayS + f, 25 + yy - 9, nagayS + naga + 5 + f, 25 + yy - 9)
                                        nagasaB = False
                                    End If
                                ElseIf o.Substring(j, 1) >= "a" And o.Substring(j, 1) <= "z" Then
                                    g.DrawString(o.Substring(j, 1), fntcc, Brushes.Black, ichi + f, 23 + yy - 12 - 5 + 2)
                                    If o.Substring(j, 1) = "m" Or o.Substring(j, 1) = "w" Then
                                        ichi += 22
                                    Else
                                        ichi += 15
                                    End If
                                ElseIf o.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, ichi + f, 23 + yy - 12 + 2)
                                    ichi += 10
                                ElseIf o.Substring(j, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, ichi + f, 23 + yy - 12 + 2)
                                    ichi += 10
                                ElseIf o.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, ichi + f, 23 + yy - 8)
                                    hu = True
                                    ichi += 15 + 2
                                    g.DrawLine(pen1b, ichi + f, 25 + yy - 9, ichi + 18 + f, 25 + yy - 9)
                                ElseIf o.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, ichi + f, 23 + yy - 8)
                                    ichi += 15 + 2
                                    hu = True
                                    g.DrawLine(pen1b, ichi + f, 25 + yy - 9, ichi + 33 + f, 25 + yy - 9)
                                Else
                                    If hu = False Then
                                        g.DrawString(o.Substring(j, 1), fnt, Brushes.Black, ichi + f, 23 + yy - 12)
                                        If LenB(o.Substring(j, 1)) = 2 Then
                                            ichi += 28
                                        Else
                                            ichi += 14
                                        End If
                                    Else
                                        g.DrawString(o.Substring(j, 1), fnt, Brushes.Black, ichi + f, 23 + yy - 8)
                                        If LenB(o.Substring(j, 1)) = 2 Then
                                            ichi += 28
                                        Else
                                            ichi += 14
                                        End If
                                    End If
                                End If
                            Next
                            If nagasa Then
                                g.DrawLine(pen1b, nagayB + f, 25 + yy - 9, nagayB + naga - 5 + f, 25 + yy - 9)
                                nagasa = False
                            End If
                            g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + k + 13 + 5, 25 + yy - 12)
                            a = a + k + 7 + 5 + 5
                            b = b + n.ToString.Length + 1
                        End If
                    End If
                Else
                    ' A plain character is drawn on the baseline. It takes 14 pixels and 1 unit
                    ' when LenB equals its length. Otherwise it takes 28 pixels and 2 units,
                    ' except ° which takes 12 pixels.
                    g.DrawString(VB.Left(st, 1), fnt, Brushes.Black, xx + a, yy)

                    If VB.Left(st, 1).Length = LenB(VB.Left(st, 1)) Then
                        a += 14
                        b += 1
                    Else
                        If VB.Left(st, 1) = "°" Then
                            a += 12
                        Else
                            a += 28
                        End If
                        b += 2
                    End If
                End If
                ' This draws the pending overline from the ¶ branch, at yy - 12, up to the current
                ' pen position.
                If nagasaR Then
                    g.DrawLine(pen1b, nagayR, yy - 12, a + xx, yy - 12)
                    nagasaR = False
                End If
            End If

            ' Wraps once either limit is reached. The current character is still at position 1, so
            ' Mid(st, 2, 1) is the next one. If the next character is a comma or full stop, it is
            ' drawn at the end of this row and removed. A blank is appended to keep the length, so
            ' the punctuation never starts a new row.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' A new row starts at xx, 40 pixels lower, with the unit count reset.
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            ' Removes the character handled in this pass so that the next pass sees the following
            ' one.
            st = st.Remove(0, 1)
        Next me3
        ' Releases the scratch canvas and its Graphics. The shared g is left open for the caller.
        g2.Dispose()
        bmp2.Dispose()

    End Sub
End Class
