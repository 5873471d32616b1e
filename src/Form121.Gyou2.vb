' Draws a string written in an inline markup onto g, laying out formulas such as roots, fractions,
' superscripts, tall brackets and ± signs along with plain text. Gyou2 walks the string one
' leading character at a time. Single marker characters draw a symbol, paired markers ($, &, @, ¢,
' #) cut out an enclosed segment and draw it in one step, and every other character is drawn as
' text. Two running counters carry the layout from step to step: i is the pixel offset from xx and
' j is a character count. Both counters feed the wrap test that moves drawing down a line. A small
' scratch bitmap is shared by the bracket and ¶ branches and is released on both normal exits.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form121
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy give where the first line starts, st is the marked-up text and su sets the line
    ''' capacity for the wrap test. st is consumed by repeatedly removing its leading character, and
    ''' since it is ByVal only the local reference changes. Drawing uses g, the fonts fnt, fntt,
    ''' fntcc and fnti, and the pen pen1b.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' This is a 50x100 scratch bitmap. The bracket and ¶ glyphs are drawn into it and then
        ' stamped onto g with a taller destination box, so they come out taller than the text
        ' font. The bracket branches repaint only its top 35 rows white before reuse.
        Dim Pene As New System.Drawing.Bitmap(50, 100)
        Dim PG As Graphics = Graphics.FromImage(Pene)

        Dim i As Integer
        Dim j As Integer
        Dim s As Integer
        Dim x2 As Integer
        Dim x3 As Integer
        Dim shita As Integer
        Dim taihi As Integer

        Dim s0 As String
        Dim s1 As String

        Dim s2 As String
        Dim s3 As String
        Dim i2 As Integer
        Dim j2 As Integer

        Dim ennsanflag As Boolean
        ' ¶ sets this flag so that the next character handled by the final Else branch gets an
        ' overline starting at x3.
        Dim ennsanflag2 As Boolean
        ' While this is True, ordinary denominator characters in a stacked fraction sit at yy+15
        ' instead of yy+11. Þ and Ý switch it, and ß and á set it.
        Dim ennsanflag3 As Boolean
        ' This holds the open or closed state of an &...& root inside a fraction part. The first &
        ' draws √ and measures the content, and the second & draws the overline.
        Dim rootflag As Boolean
        ' A numerator √ is waiting for its overline, which is drawn after the numerator loop.
        Dim rootflag2 As Boolean
        ' A denominator √ is waiting for its overline, which is drawn after the denominator loop.
        Dim rootflag3 As Boolean
        ' nuryoku1 and nuryoku2 come from mojinagasa for the numerator and the denominator. They
        ' are used as pixel widths for centring and for the length of the fraction bar.
        Dim nuryoku1 As Integer
        Dim nuryoku2 As Integer
        Dim nuryoku3 As Integer
        ' This is the mojinagasa value of the text after a numerator √, and it sets that root's
        ' overline length.
        Dim nuryokusa As Integer
        ' This is the running pen x within a fraction part. Unlike i, it is absolute because it
        ' already includes xx.
        Dim nuryokuh As Integer
        ' This is the centring shift, half the width difference between numerator and denominator,
        ' added to the narrower part.
        Dim outurokukoteii As Integer
        ' rootxb, rootxc and rootxd mark where a root overline starts.
        Dim rootxb As Integer
        Dim rootxc As Integer
        Dim rootxd As Integer

        ' Empty text draws nothing, and the scratch objects are released before the early exit.
        If st = "" Then
            PG.Dispose()
            Pene.Dispose()
            Exit Sub
        End If

        ' Every flag starts cleared on each call. ennsanflag3 then keeps whatever value Þ, Ý, ß or
        ' á leave it with for the rest of the string.
        ennsanflag = False
        ennsanflag3 = False
        ennsanflag2 = False
        rootflag = False
        rootflag2 = False
        rootflag3 = False

        shita = 40 '行とぶ数
        yy = 12 + yy 'やや下に
        i = 0
        j = 0

        ' The upper bound is read once from the starting length, so the loop runs exactly that
        ' many times even though segment branches consume several characters in one pass. Those
        ' branches pad st with spaces so later passes still find characters, and the padding then
        ' flows through the final branch like any other character.
        For s = 1 To st.Length
            ' Þ and Ý only switch ennsanflag3. They draw nothing and leave i and j unchanged.
            If VB.Left(st, 1) = "Þ" Then
                ennsanflag3 = True
            ElseIf VB.Left(st, 1) = "Ý" Then
                ennsanflag3 = False
            ElseIf VB.Left(st, 1) >= "a" And VB.Left(st, s) < "{" Then
                g.DrawString(VB.Left(st, 1), fntcc, System.Drawing.Brushes.Black, xx + i, yy - 6 + 2)
                If VB.Left(st, 1) = "m" Or VB.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf VB.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                x2 = st.IndexOf("$")
                s2 = VB.Left(st, x2)
                s3 = ""
                For i2 = 1 To s2.Length + 2
                    s3 = s3 & " "
                Next i2
                st = st.Remove(0, x2) & s3
                g.DrawString(s2, fnti, System.Drawing.Brushes.Black, xx + i + 3, yy)
                i = i + s2.Length * 32
                j = j + s2.Length
            ElseIf VB.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "Í" Then
                PG.FillRectangle(Brushes.White, 0, 0, 50, 35)
                PG.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(Pene, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf VB.Left(st, 1) = "Ì" Then
                PG.FillRectangle(Brushes.White, 0, 0, 50, 35)
                PG.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(Pene, xx + i + 3, yy - 12, 50, 200)
                ' The closing bracket advances 12 pixels (14 - 5 + 3), one more than the opening
                ' bracket's 11.
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf VB.Left(st, 1) = "Ú" Then
                PG.FillRectangle(Brushes.White, 0, 0, 50, 35)
                PG.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(Pene, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf VB.Left(st, 1) = "Ù" Then
                PG.FillRectangle(Brushes.White, 0, 0, 50, 35)
                PG.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(Pene, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf VB.Left(st, 1) = "&" Then 'ルートのとき
                st = st.Remove(0, 1) & "   "
                x2 = st.IndexOf("&")
                s2 = VB.Left(st, x2)
                s3 = ""
                For i2 = 1 To s2.Length + 2
                    s3 = s3 & " "
                Next i2
                st = st.Remove(0, x2) & s3
                g.DrawString("√", fnt, System.Drawing.Brushes.Black, xx + i + 3, yy)
                i = i + 22
                ' Here rootxb is relative to xx, while the fraction branches store an absolute x
                ' in it.
                rootxb = i
                For j2 = 1 To s2.Length
                    If VB.Left(s2, 1) >= "a" And VB.Left(s2, s) < "{" Then
                        g.DrawString(VB.Left(s2, 1), fntcc, System.Drawing.Brushes.Black, xx + i, yy - 6 + 2)
                        If VB.Left(s2, 1) = "m" Or VB.Left(s2, 1) = "w" Then
                            i = i + 22
                        Else
                            i = i + 15
                        End If
                        j = j + 1
                    ElseIf VB.Left(s2, 1) = "^" Then
                        g.DrawString("2", fntt, System.Drawing.Brushes.Black, xx + i + 4, yy)
                        i = i + 12
                        j = j + 1
                    ElseIf VB.Left(s2, 1) = "~" Then
                        g.DrawString("3", fntt, System.Drawing.Brushes.Black, xx + i + 4, yy)
                        i = i + 12
                        j = j + 1
                    ElseIf VB.Left(s2, 1) = "¡" Then
                        g.DrawString("4", fntt, System.Drawing.Brushes.Black, xx + i + 4, yy)
                        i = i + 10
                        j = j + 1
                    Else
                        g.DrawString(VB.Left(s2, 1), fnt, System.Drawing.Brushes.Black, xx + i, yy)
                        ' The '(' to ':' test chooses a 14-pixel advance, and every other
                        ' character gets 28.
                        If VB.Left(s2, 1) >= "(" And VB.Left(s2, s) < ":" Then
                            i = i + 14
                            j = j + 1
                        Else
                            i = i + 28
                            j = j + 1
                        End If
                    End If
                    ' This drops the character just placed so that VB.Left(s2, 1) sees the next
                    ' one on the following pass.
                    s2 = s2.Remove(0, 1)
                Next j2
                g.DrawLine(pen1b, xx + rootxb, yy + 1, xx + i + 5, yy + 1)
            ElseIf VB.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                x2 = st.IndexOf("@")
                s2 = VB.Left(st, x2)
                s3 = ""
                For i2 = 1 To s2.Length + 2
                    s3 = s3 & " "
                Next i2
                st = st.Remove(0, x2) & s3
                g.DrawString(s2, fnt, System.Drawing.Brushes.Black, xx + i + 3, yy)
                i = i + s2.Length * 16
                j = j + s2.Length
            ElseIf VB.Left(st, 1) = "¢" Then 'カッコのとき
                st = st.Remove(0, 1) & "   "
                x2 = st.IndexOf("¢")
                s2 = VB.Left(st, x2)
                s3 = ""
                For i2 = 1 To s2.Length + 2
                    s3 = s3 & " "
                Next i2
                st = st.Remove(0, x2) & s3
                g.DrawString(s2, fnt, System.Drawing.Brushes.Black, xx + i + 3, yy)
                If s2.Length = 2 Then
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + s2.Length * 16
                j = j + s2.Length
            ElseIf VB.Left(st, 1) = "Æ" Then '複合記号のとき
                g.DrawString("+", fnt, System.Drawing.Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fnt, System.Drawing.Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf VB.Left(st, 1) = "^" Then '上付き文字のとき
                g.DrawString("2", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "Ò" Then '上付き文字のとき
                g.DrawString("2", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "Ó" Then '上付き文字のとき
                g.DrawString("3", fntt, System.Drawing.Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf VB.Left(st, 1) = "¶" Then
                PG.FillRectangle(Brushes.White, 0, 0, 50, 100)
                PG.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(Pene, xx + i + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + i + 17, yy - 12, 15, 20)
                i = i + 13
                j = j + 1
                ennsanflag2 = True
                x3 = xx + i + 3
            Else
                ' A #numerator/denominator# fraction is handled here. s0 is the body between the
                ' opening # and the next #, and it is split at / into s1 and s2.
                If VB.Left(st, 1) = "#" Then '計算のとき
                    s0 = st
                    s0 = s0.Substring(1)
                    s0 = SLeft(s0, s0.IndexOf("#"))
                    s1 = SLeft(s0, s0.IndexOf("/"))
                    s2 = SRight(s0, s0.Length - s0.IndexOf("/") - 1)
                    nuryoku1 = 0
                    nuryoku2 = 0
                    nuryoku1 = mojinagasa(s1)
                    nuryoku2 = mojinagasa(s2)

                    ' This trims st past the fraction. For st = "#12/5#x" the first step gives
                    ' "12/5#x  " and IndexOf("/") is 2. Removing three characters and padding
                    ' leaves "5#x…", where IndexOf("#") is 1. Removing one more leaves the closing
                    ' # in front, which the Remove at the loop end drops, so the next pass sees x.
                    st = st.Remove(0, 1) & "  "
                    x2 = st.IndexOf("/")
                    st = st.Remove(0, x2 + 1) & "                   　  "
                    x2 = st.IndexOf("#")
                    st = st.Remove(0, x2) & "                    　 "
                    i = i + 2
                    ' A numerator of exactly "0" draws a single 0 and ignores the denominator.
                    If s1 = "0" Then
                        g.DrawString("0", fnt, System.Drawing.Brushes.Black, xx + i, yy)
                        i = i + 15
                        j = j + 1
                    ElseIf s2 = "1" Then
                        nuryokuh = xx + i
                        For i2 = 0 To s1.Length - 1
                            ' A bare √ takes everything after the first √ in s1 as its content,
                            ' and its overline is drawn once the loop ends.
                            If s1.Substring(i2, 1) = "√" Then
                                s3 = SRight(s1, s1.Length - s1.IndexOf("√") - 1)
                                g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, yy)
                                nuryokuh = nuryokuh + 15 + 2
                                rootxc = nuryokuh
                                nuryokusa = mojinagasa(s3)
                                rootflag2 = True
                            ElseIf s1.Substring(i2, 1) = "&" Then
                                If rootflag = False Then
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, yy)
                                    s3 = s1.Substring(i2)
                                    nuryokuh = nuryokuh + 15 + 2
                                    rootxb = nuryokuh
                                    s3 = SRight(s3, s3.Length - 1)
                                    rootflag = True
                                    s3 = SLeft(s3, s3.IndexOf("&"))
                                    nuryoku3 = mojinagasa(s3)
                                Else
                                    g.DrawLine(pen1b, rootxb, yy + 1, rootxb + nuryoku3 + 5, yy + 1)
                                    rootflag = False
                                End If
                            ElseIf s1.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 14 + 12)
                                g.DrawString("-", fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 4 + 11)
                                nuryokuh = nuryokuh + 14
                            ElseIf s1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fntt, System.Drawing.Brushes.Black, nuryokuh + 4, yy - 12 + 12)
                                nuryokuh = nuryokuh + 10
                            ElseIf s1.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fntt, System.Drawing.Brushes.Black, nuryokuh + 4, yy - 12 + 12)
                                nuryokuh = nuryokuh + 10
                            ElseIf s1.Substring(i2, 1) >= "a" And s1.Substring(i2, 1) <= "z" Then
                                g.DrawString(s1.Substring(i2, 1), fntcc, System.Drawing.Brushes.Black, nuryokuh, yy - 12 - 5 + 12)
                                If s1.Substring(i2, 1) = "m" Or s1.Substring(i2, 1) = "w" Then
                                    nuryokuh = nuryokuh + 22
                                Else
                                    nuryokuh = nuryokuh + 15
                                End If
                            Else
                                g.DrawString(s1.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 12 + 12)
                                ' A LenB of 2 marks a wide character that advances 28 pixels, and
                                ' anything else advances 14.
                                If LenB(s1.Substring(i2, 1)) = 2 Then
                                    nuryokuh = nuryokuh + 28
                                Else
                                    nuryokuh = nuryokuh + 14
                                End If
                            End If
                        Next i2
                        If rootflag2 Then
                            g.DrawLine(pen1b, rootxc, yy + 1, rootxc + nuryokusa + 5, yy + 1)
                            rootflag2 = False
                        End If
                        ' i moves by nuryoku1 less 5, while j counts both parts plus the slash
                        ' even though the denominator is not drawn.
                        i = i + nuryoku1 - 5
                        j = j + s1.Length + s2.Length + 1
                    Else
                        ' In a stacked fraction the narrower part is shifted right by
                        ' outurokukoteii to centre it. The numerator baseline is yy-12, the
                        ' denominator's is yy+11, and the bar at yy+13 spans the wider part plus
                        ' 18 pixels. For example, widths 20 over 40 give a shift of 10, a bar from
                        ' xx+i+5 to xx+i+58, and an advance of i by 57.
                        If nuryoku1 < nuryoku2 Then
                            ' With Option Strict Off the Double quotient is converted to Integer
                            ' using banker's rounding. Widths 40 and 25 give 7.5, which becomes 8,
                            ' while widths 30 and 25 give 2.5, which becomes 2.
                            outurokukoteii = (nuryoku2 - nuryoku1) / 2
                            nuryokuh = xx + i + 5
                            For i2 = 0 To s1.Length - 1
                                If s1.Substring(i2, 1) = "√" Then
                                    s3 = SRight(s1, s1.Length - s1.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, yy - 12)
                                    nuryokuh = nuryokuh + 15 + 2
                                    rootxc = nuryokuh
                                    nuryokusa = mojinagasa(s3)
                                    rootflag2 = True
                                ElseIf s1.Substring(i2, 1) = "&" Then
                                    If rootflag = False Then
                                        g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, yy - 12)
                                        s3 = s1.Substring(i2)
                                        nuryokuh = nuryokuh + 15 + 2
                                        rootxb = nuryokuh
                                        s3 = SRight(s3, s3.Length - 1)
                                        rootflag = True
                                        s3 = SLeft(s3, s3.IndexOf("&"))
                                        nuryoku3 = mojinagasa(s3)
                                    Else
                                        ' The closing & in the numerator draws its overline at
                                        ' yy-11 and carries the same centring shift as the glyphs.
                                        g.DrawLine(pen1b, rootxb + outurokukoteii, yy - 11, rootxb + outurokukoteii + nuryoku3 + 5, yy - 11)
                                        rootflag = False
                                    End If
                                ElseIf s1.Substring(i2, 1) = "Æ" Then
                                    g.DrawString("+", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, yy - 14)
                                    g.DrawString("-", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, yy - 4)
                                    nuryokuh = nuryokuh + 14
                                ElseIf s1.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fntt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii + 4, yy - 12)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s1.Substring(i2, 1) = "~" Then
                                    g.DrawString("3", fntt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii + 4, yy - 12)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s1.Substring(i2, 1) >= "a" And s1.Substring(i2, 1) <= "z" Then
                                    g.DrawString(s1.Substring(i2, 1), fntcc, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, yy - 12 - 5 + 2)
                                    If s1.Substring(i2, 1) = "m" Or s1.Substring(i2, 1) = "w" Then
                                        nuryokuh = nuryokuh + 22
                                    Else
                                        nuryokuh = nuryokuh + 15
                                    End If
                                Else
                                    g.DrawString(s1.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, yy - 12)
                                    If LenB(s1.Substring(i2, 1)) = 2 Then
                                        nuryokuh = nuryokuh + 28
                                    Else
                                        nuryokuh = nuryokuh + 14
                                    End If
                                End If
                            Next i2
                            If rootflag2 Then
                                g.DrawLine(pen1b, rootxc + outurokukoteii, yy - 11, rootxc + outurokukoteii + nuryokusa + 5, yy - 11)
                                rootflag2 = False
                            End If
                            ' The denominator restarts at the left edge. In this branch it is the
                            ' wider part, so it is not shifted.
                            nuryokuh = i + xx + 5
                            For i2 = 0 To s2.Length - 1
                                If s2.Substring(i2, 1) = "√" Then
                                    g.DrawString(s2.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 8)
                                    nuryokuh = nuryokuh + 15 + 2
                                    rootxd = nuryokuh
                                    ' Unlike the numerator, s3 here keeps the √ itself, which is
                                    ' why the closing overline for this root subtracts 5 rather
                                    ' than adding 5.
                                    s3 = s2.Substring(s2.IndexOf("√"))
                                    nuryoku3 = mojinagasa(s3)
                                    rootflag3 = True
                                ElseIf s2.Substring(i2, 1) = "&" Then
                                    If rootflag = False Then
                                        g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 8)
                                        s3 = s2.Substring(i2)
                                        nuryokuh = nuryokuh + 15 + 2
                                        rootxb = nuryokuh
                                        s3 = SRight(s3, s3.Length - 1)
                                        rootflag = True
                                        s3 = SLeft(s3, s3.IndexOf("&"))
                                        nuryoku3 = mojinagasa(s3)
                                    Else
                                        g.DrawLine(pen1b, rootxb, 25 + yy - 9, rootxb + nuryoku3 + 5, 25 + yy - 9)
                                        rootflag = False
                                    End If
                                ElseIf s2.Substring(i2, 1) >= "a" And s2.Substring(i2, 1) <= "z" Then
                                    g.DrawString(s2.Substring(i2, 1), fntcc, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 12 - 5 + 2)
                                    If s2.Substring(i2, 1) = "m" Or s2.Substring(i2, 1) = "w" Then
                                        nuryokuh = nuryokuh + 22
                                    Else
                                        nuryokuh = nuryokuh + 15
                                    End If
                                ElseIf s2.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fntt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 12 + 2)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s2.Substring(i2, 1) = "~" Then
                                    g.DrawString("3", fntt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 12 + 2)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s2.Substring(i2, 1) = "ß" Then
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 8)
                                    ennsanflag3 = True
                                    nuryokuh = nuryokuh + 15 + 2
                                    g.DrawLine(pen1b, nuryokuh, 25 + yy - 9, nuryokuh + 18, 25 + yy - 9)
                                ElseIf s2.Substring(i2, 1) = "á" Then
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 8)
                                    nuryokuh = nuryokuh + 15 + 2
                                    ennsanflag3 = True
                                    g.DrawLine(pen1b, nuryokuh, 25 + yy - 9, nuryokuh + 33, 25 + yy - 9)
                                ElseIf ennsanflag3 = False Then
                                    g.DrawString(s2.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 12)
                                    If LenB(s2.Substring(i2, 1)) = 2 Then
                                        nuryokuh = nuryokuh + 28
                                    Else
                                        nuryokuh = nuryokuh + 14
                                    End If
                                Else
                                    g.DrawString(s2.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh, 23 + yy - 8)
                                    If LenB(s2.Substring(i2, 1)) = 2 Then
                                        nuryokuh = nuryokuh + 28
                                    Else
                                        nuryokuh = nuryokuh + 14
                                    End If
                                End If
                            Next i2
                            If rootflag3 Then
                                g.DrawLine(pen1b, rootxd, 25 + yy - 9, rootxd + nuryoku3 - 5, 25 + yy - 9)
                                rootflag3 = False
                            End If
                            ' The bar lies 2 pixels below the denominator's baseline and runs from
                            ' 5 to nuryoku2+18 pixels past i.
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + nuryoku2 + 13 + 5, 25 + yy - 12)
                            ' i advances by the denominator width plus 17 pixels, and j counts
                            ' only the denominator's characters plus one.
                            i = i + nuryoku2 + 7 + 5 + 5
                            j = j + s2.ToString.Length + 1
                        Else
                            ' When the numerator is the wider part or the parts are equal, the
                            ' numerator is drawn unshifted and the denominator carries the
                            ' centring shift.
                            outurokukoteii = (nuryoku1 - nuryoku2) / 2
                            nuryokuh = xx + i + 5
                            For i2 = 0 To s1.Length - 1
                                If s1.Substring(i2, 1) = "√" Then
                                    s3 = SRight(s1, s1.Length - s1.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 12)
                                    nuryokuh = nuryokuh + 15 + 2
                                    rootxc = nuryokuh
                                    nuryokusa = mojinagasa(s3)
                                    rootflag2 = True
                                ElseIf s1.Substring(i2, 1) = "&" Then
                                    If rootflag = False Then
                                        g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 12)
                                        s3 = s1.Substring(i2)
                                        nuryokuh = nuryokuh + 15 + 2
                                        rootxb = nuryokuh
                                        s3 = SRight(s3, s3.Length - 1)
                                        rootflag = True
                                        s3 = SLeft(s3, s3.IndexOf("&"))
                                        nuryoku3 = mojinagasa(s3)
                                    Else
                                        g.DrawLine(pen1b, rootxb, yy - 11, rootxb + nuryoku3 + 5, yy - 11)
                                        rootflag = False
                                    End If
                                ElseIf s1.Substring(i2, 1) = "Æ" Then
                                    g.DrawString("+", fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 14)
                                    g.DrawString("-", fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 4)
                                    nuryokuh = nuryokuh + 14
                                ElseIf s1.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fntt, System.Drawing.Brushes.Black, nuryokuh + 4, yy - 12)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s1.Substring(i2, 1) = "~" Then
                                    g.DrawString("3", fntt, System.Drawing.Brushes.Black, nuryokuh + 4, yy - 12)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s1.Substring(i2, 1) >= "a" And s1.Substring(i2, 1) <= "z" Then
                                    g.DrawString(s1.Substring(i2, 1), fntcc, System.Drawing.Brushes.Black, nuryokuh, yy - 12 - 5)
                                    If s1.Substring(i2, 1) = "m" Or s1.Substring(i2, 1) = "w" Then
                                        nuryokuh = nuryokuh + 22
                                    Else
                                        nuryokuh = nuryokuh + 15
                                    End If
                                Else
                                    g.DrawString(s1.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh, yy - 12)
                                    If LenB(s1.Substring(i2, 1)) = 2 Then
                                        nuryokuh = nuryokuh + 28
                                    Else
                                        nuryokuh = nuryokuh + 14
                                    End If
                                End If
                            Next i2
                            If rootflag2 Then
                                g.DrawLine(pen1b, rootxc, yy - 11, rootxc + nuryokusa + 5, yy - 11)
                                rootflag2 = False
                            End If
                            ' The denominator restarts at the left edge, and every x below adds
                            ' outurokukoteii to centre it under the numerator.
                            nuryokuh = i + xx + 5
                            For i2 = 0 To s2.Length - 1
                                If s2.Substring(i2, 1) = "√" Then
                                    g.DrawString(s2.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 8)
                                    nuryokuh = nuryokuh + 15 + 2
                                    rootxd = nuryokuh
                                    s3 = s2.Substring(s2.IndexOf("√"))
                                    nuryoku3 = mojinagasa(s3)
                                    rootflag3 = True
                                ElseIf s2.Substring(i2, 1) = "&" Then
                                    If rootflag = False Then
                                        g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 8)
                                        s3 = s2.Substring(i2)
                                        nuryokuh = nuryokuh + 15 + 2
                                        rootxb = nuryokuh
                                        s3 = SRight(s3, s3.Length - 1)
                                        rootflag = True
                                        s3 = SLeft(s3, s3.IndexOf("&"))
                                        nuryoku3 = mojinagasa(s3)
                                    Else
                                        g.DrawLine(pen1b, rootxb + outurokukoteii, 25 + yy - 9, rootxb + nuryoku3 + 5 + outurokukoteii, 25 + yy - 9)
                                        rootflag = False
                                    End If
                                ElseIf s2.Substring(i2, 1) >= "a" And s2.Substring(i2, 1) <= "z" Then
                                    g.DrawString(s2.Substring(i2, 1), fntcc, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 12 - 5 + 2)
                                    If s2.Substring(i2, 1) = "m" Or s2.Substring(i2, 1) = "w" Then
                                        nuryokuh = nuryokuh + 22
                                    Else
                                        nuryokuh = nuryokuh + 15
                                    End If
                                ElseIf s2.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fntt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 12 + 2)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s2.Substring(i2, 1) = "~" Then
                                    g.DrawString("3", fntt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 12 + 2)
                                    nuryokuh = nuryokuh + 10
                                ElseIf s2.Substring(i2, 1) = "ß" Then
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 8)
                                    ennsanflag3 = True
                                    nuryokuh = nuryokuh + 15 + 2
                                    g.DrawLine(pen1b, nuryokuh + outurokukoteii, 25 + yy - 9, nuryokuh + 18 + outurokukoteii, 25 + yy - 9)
                                ElseIf s2.Substring(i2, 1) = "á" Then
                                    g.DrawString("√", fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 8)
                                    nuryokuh = nuryokuh + 15 + 2
                                    ennsanflag3 = True
                                    g.DrawLine(pen1b, nuryokuh + outurokukoteii, 25 + yy - 9, nuryokuh + 33 + outurokukoteii, 25 + yy - 9)
                                ElseIf ennsanflag3 = False Then
                                    g.DrawString(s2.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 12)
                                    If LenB(s2.Substring(i2, 1)) = 2 Then
                                        nuryokuh = nuryokuh + 28
                                    Else
                                        nuryokuh = nuryokuh + 14
                                    End If
                                Else
                                    g.DrawString(s2.Substring(i2, 1), fnt, System.Drawing.Brushes.Black, nuryokuh + outurokukoteii, 23 + yy - 8)
                                    If LenB(s2.Substring(i2, 1)) = 2 Then
                                        nuryokuh = nuryokuh + 28
                                    Else
                                        nuryokuh = nuryokuh + 14
                                    End If
                                End If
                            Next i2
                            If rootflag3 Then
                                g.DrawLine(pen1b, rootxd + outurokukoteii, 25 + yy - 9, rootxd + nuryoku3 - 5 + outurokukoteii, 25 + yy - 9)
                                rootflag3 = False
                            End If
                            ' The bar length now follows the numerator width, and i and j follow
                            ' the numerator as well.
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + nuryoku1 + 13 + 5, 25 + yy - 12)
                            i = i + nuryoku1 + 7 + 5 + 5
                            j = j + s1.ToString.Length + 1
                        End If
                    End If
                Else
                    ' Any other character is drawn in fnt on the line. If LenB equals its length
                    ' it is narrow: it advances 14 pixels and adds 1 to j. Otherwise it is wide:
                    ' it advances 28 pixels, or 12 for °, and adds 2 to j, so j counts in narrow
                    ' units.
                    g.DrawString(VB.Left(st, 1), fnt, System.Drawing.Brushes.Black, xx + i, yy)
                    If VB.Left(st, 1).Length = LenB(VB.Left(st, 1)) Then
                        i = i + 14
                        j = j + 1
                    Else
                        If VB.Left(st, 1) = "°" Then
                            i = i + 12
                        Else
                            i = i + 28
                        End If
                        j = j + 2
                    End If
                End If
                ' This finishes a ¶ root with an overline at yy-12 from x3 to the current pen
                ' position, which already includes the character just drawn.
                If ennsanflag2 Then
                    g.DrawLine(pen1b, x3, yy - 12, i + xx, yy - 12)
                    ennsanflag2 = False
                End If
            End If
            ' The wrap test runs after every pass. With su = 20, a line breaks once j reaches 40
            ' narrow units or i passes 540 pixels.
            If j >= su * 2 Or i > 27 * su Then
                ' The current character is still at position 1, so position 2 is the next one. If
                ' that is a closing punctuation mark, it is drawn at the end of this line rather
                ' than starting the next.
                If VB.Mid(st, 2, 1) = "。" Or VB.Mid(st, 2, 1) = "，" Or VB.Mid(st, 2, 1) = "," Or VB.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(VB.Mid(st, 2, 1), fnt, System.Drawing.Brushes.Black, xx + i, yy)
                    ' Appending a space and removing the current character leaves the punctuation
                    ' in front. The Remove at the loop end then drops it, and the overall length
                    ' stays in step with the loop count.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                taihi = i
                j = 0
                ' The next line starts 40 pixels lower with i and j back at zero, so xx stays the
                ' left margin of every line.
                yy = yy + shita
                i = 0
            End If
            ' Every pass drops exactly one leading character. Segment branches have already moved
            ' their closing marker to the front, so this removes that marker.
            st = st.Remove(0, 1)
        Next s

        ' The scratch graphics and bitmap are released once the whole string has been drawn.
        PG.Dispose()
        Pene.Dispose()

    End Sub

End Class
