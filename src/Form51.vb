' Generates sheets of ten random quadratic expansion and factoring exercises and draws them onto a
' bitmap shown in PictureBox1, using a small mark-up of marker characters. Each Mon routine fills
' three sets of slots, then calls Gyou2 once per line to draw onto img through g. monst holds the
' heading in slot 0 and the problems in 1–10, mkota holds the answers, and stkota holds the
' working forms. The routine also sets miti(1). Gyou2 and Gyou23 scan a string one character at a
' time, turning markers into exponents, roots, fractions and stretched brackets, and wrap lines by
' a width budget. Button12 redraws the sheet with answers from those same arrays, and the hand-off
' buttons copy the arrays into the public mon* copies before opening another form, so those copies
' hold whatever the last generator left.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D
Imports System.Text '文字数をカウントするのに必要！
Imports System.Windows.Forms

Public Class Form51

    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public pic As New Bitmap(600, 610)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' img is the sheet surface: every Mon routine and Button12 draw into it through g and then
    ''' assign it to PictureBox1.Image. Only its left 600 x 610 area is cleared to white before a
    ''' sheet is drawn, so marks placed further right by an earlier drawing stay.
    ''' </summary>
    Dim img As New Bitmap(1300, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 610)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img22 As New Bitmap(600, 610)
    Dim g22 As Graphics = Graphics.FromImage(img22)
    ''' <summary>
    ''' img3 and g3 are the 1090 x 140 target of Gyou23 and Kakko; nothing drawn there reaches img
    ''' or PictureBox1 through the code here.
    ''' </summary>
    Dim img3 As New Bitmap(1090, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the body font for ordinary characters. fntcc, the italic serif at 22, is used for
    ''' lowercase variables, and fntt at 12 for the small exponent digits. fnti is used for $-runs
    ''' and fntc for the stretched braces of Kakko and Gkakko.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every fraction bar, radical overbar, arc and Button12 rule; the other pens are
    ''' not drawn with in the routines here.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random instance is shared by all generators for the life of the form, so each button
    ''' press continues the same sequence.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' These are the public hand-off arrays. Button10, 13, 14, 20 and 21 copy slots 0–10 of monst,
    ''' mkota and miti and slots 0–100 of stkota into them just before opening another form.
    ''' Button12 refreshes moniti and monstkota as well.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100), mondai(100), monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' monst and mkota hold the current sheet in Gyou2 mark-up: slot 0 is the heading, slots 1–10
    ''' are problem and answer strings. stkota holds per-problem working: slot i is a step form,
    ''' i+10 a second form, and i+20 is blanked. syoki clears slots 1–100.
    ''' </summary>
    Public mkota(20), monst(20), stkota(100) As String
    ''' <summary>
    ''' miti(1) is the layout code that every generator here sets to 2 and that Button12 switches
    ''' on.
    ''' </summary>
    Public itist(20), miti(20) As Integer
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. Gyou2 calls it on one character to tell
    ''' half-width from full-width: "x" gives 1 and "あ" gives 2, so comparing with the character
    ''' count separates the two.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter: SRight("abcde",
    ''' 2) is "de" and SRight("ab", 5) is "ab".
    ''' </summary>
    Shared Function SRight(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter: SLeft("abcde",
    ''' 2) is "ab" and SLeft("ab", 5) is "ab".
    ''' </summary>
    Shared Function SLeft(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Draws a tall "{" on g3. The glyph is rendered into a 30 x 60 tile filled white, and the tile
    ''' is stretched to 30 wide by bai high with its corner at (xx - 10, yy - 13), so bai alone sets
    ''' the brace height. The white fill is opaque and blanks whatever lay under that box.
    ''' </summary>
    Sub Kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img8 As New Bitmap(30, 60)
        Dim g8 As Graphics = Graphics.FromImage(img8)

        g8.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g8.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(img8, xx - 10, yy - 13, 30, bai)
        g8.Dispose()
        img8.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the same tile-and-stretch brace as Kakko but draws through g, so it lands on the sheet
    ''' image. Button12 layout 5 calls it with a height of 150 to group two equation lines.
    ''' </summary>
    Sub Gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img8 As New Bitmap(30, 60)
        Dim g8 As Graphics = Graphics.FromImage(img8)

        g8.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g8.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(img8, xx - 10, yy - 13, 30, bai)
        g8.Dispose()
        img8.Dispose()

    End Sub


    '公式
    Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Draws st on img through g, starting at (xx, yy + 12), one character per pass. x is the
        ' pen offset in pixels and s2 the width used in half-width units. The line wraps 40 px
        ' lower once s2 reaches 2 * su or x passes 27 * su; for su = 30 that is 60 units or 810
        ' px. Ordinary characters go out in fnt, and marker characters select the special drawings
        ' below.
        Dim kai As Integer
        Dim kai2 As Integer
        Dim ybai As Integer
        Dim i As Integer
        Dim s2 As Integer
        Dim s22 As Integer
        Dim s1 As Integer
        Dim ss As Integer
        Dim l As Integer
        Dim x As Integer
        Dim xx2 As Integer
        Dim x3 As Integer
        Dim xx22 As Integer
        Dim xx3 As Integer
        Dim n As Integer

        Dim x2 As Integer
        Dim str As String
        Dim str3 As String
        Dim pp As Integer
        Dim x4 As Integer
        Dim i4 As Integer
        Dim p1 As String
        Dim p2 As String
        ' Scratch 50 x 100 tile for the stretched bracket glyphs. It is created once per call and
        ' disposed both at the early exit and at the end.
        Dim img8 As New Bitmap(50, 100)
        Dim g8 As Graphics = Graphics.FromImage(img8)

        ' An empty string draws nothing; the scratch tile and its Graphics are released before
        ' leaving.
        If st = "" Then g8.Dispose() : img8.Dispose() : Exit Sub

        ' Þ turns find on and Ý turns it off; ß and á in a denominator also turn it on. While it
        ' is on, ordinary denominator characters sit 4 px lower (23 + ybai - 8 instead of 23 +
        ' ybai - 12). Only Ý clears it, so it carries over to later fractions in the same string.
        Dim find As Boolean = False

        ' ybai is the top of the current text line. The 12 px offset leaves room above it for
        ' raised exponents and numerators, which are drawn at ybai - 12.
        ybai = 12 + yy

        ' kai is the line step in pixels added to ybai on each wrap.
        kai = 40 'targetの改行サイズ

        s2 = 0

        x = 0

        ' The bound st.Length is read once when the loop starts, so the number of passes equals
        ' the original length. Each pass removes one leading character at its end. Branches that
        ' consume a whole run in one pass pad st with spaces, so later passes still find a
        ' character to remove instead of calling Remove on an empty string.
        For i = 1 To st.Length

            If Strings.Left(st, 1) = "Þ" Then
                find = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                find = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                ' Lowercase a–z are drawn in the italic fntcc 4 px above the body line. m and w
                ' advance 22 px and other letters 15 px; each letter counts one unit.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, ybai - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15

                End If
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                ' $…$ run: the opening $ is dropped and three spaces are appended, so IndexOf
                ' finds the closing $ and str is the text between. The run is drawn in italic fnti
                ' and advances 32 px and one unit per character. Example: "$ab$" gives str = "ab",
                ' so x grows by 64 and s2 by 2.
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("$")

                str = Strings.Left(st, ss)

                str3 = ""
                ' str3 holds str.Length + 2 spaces. Cutting str from st and appending str3
                ' replaces the consumed characters, so the remaining passes still have input. The
                ' closing $ stays first in st and is removed by the Remove at the end of this
                ' pass.
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss)
                st = st & str3
                g.DrawString(str, fnti, Brushes.Black, xx + x + 3, ybai)
                x = x + str.Length * 32
                s2 = s2 + str.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px, like an exponent on the previous
                ' character, and count one unit.
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ draws a small 3 and ¡ a small 4 at the line top, not raised. The 12 pt digit
                ' against the 20 pt body still sits high, the same way ^ gives the 2 in the
                ' generators' x^.
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, ybai)
                x = x + 12

                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + x + 3, ybai)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Í, Ì, Ú and Ù stand for (, ), { and }. The glyph is drawn into the top 35 rows
                ' of img8 and the whole 50 x 100 tile is stretched to 50 x 200, so it comes out
                ' twice as tall and can span a fraction. The white band becomes a 50 x 70 box from
                ' ybai - 12 and covers what is under it.
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img8, xx + x + 5, ybai - 12, 50, 200)
                x = x + 11
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img8, xx + x + 3, ybai - 12, 50, 200)
                ' Closing brackets advance 12 px (14 - 5 + 3) against 11 px for opening ones,
                ' because they are drawn 2 px further left on the tile and placed 2 px further
                ' left on the sheet.
                x = x + 14 - 5 + 3
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img8, xx + x + 5, ybai - 12, 50, 200)
                x = x + 11
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img8, xx + x + 3, ybai - 12, 50, 200)
                x = x + 14 - 5 + 3
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &…& is a square root. The radicand between the two & marks is cut out with the
                ' same spacing scheme as $…$ and drawn after a √ glyph, character by character. An
                ' overbar is then laid over it.
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("&")

                str = Strings.Left(st, ss) & ""

                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss) & str3

                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, ybai)

                ' The √ glyph takes 22 px. xx22 records where the radicand begins, which is the
                ' left end of the overbar.
                x = x + 22
                xx22 = x
                ' Inside the root, lowercase letters are italic as in the main loop and ^ gives a
                ' small 2. Characters from ( to 9 (digits and signs such as + and -) take 14 px,
                ' and anything else takes 28 px. Example: "&3&" draws √ then 3, so x grows by 36
                ' and the bar is 14 px long.
                For i4 = 1 To str.Length
                    If Strings.Left(str, 1) >= "a" And Strings.Left(str, i) < "{" Then
                        g.DrawString(Strings.Left(str, 1), fntcc, Brushes.Black, xx + x, ybai - 6 + 2)

                        If Strings.Left(str, 1) = "m" Or Strings.Left(str, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If

                        s2 = s2 + 1
                    ElseIf Strings.Left(str, 1) = "^" Then

                        g.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai)
                        x = x + 12
                        s2 = s2 + 1
                    Else
                        g.DrawString(Strings.Left(str, 1), fnt, Brushes.Black, xx + x, ybai)
                        If Strings.Left(str, 1) >= "(" And Strings.Left(str, i) < ":" Then
                            x = x + 14
                            s2 = s2 + 1
                        Else
                            x = x + 28
                            s2 = s2 + 1
                        End If
                    End If

                    str = str.Remove(0, 1)
                Next

                ' The bar runs at ybai + 1, the top of the text cell, from xx22 to the final pen
                ' position, so its length is exactly the radicand's total advance.
                g.DrawLine(pen1b, xx + xx22, ybai + 1, xx + x, ybai + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                ' @…@ run: drawn in plain fnt as one string, advancing 16 px and one unit per
                ' character whatever the characters' real width.
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("@")
                str = Strings.Left(st, ss)
                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss) & str3

                g.DrawString(str, fnt, Brushes.Black, xx + x + 3, ybai)
                x = x + str.Length * 16
                s2 = s2 + str.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢…¢ run: drawn like @ with an arc over it. The arc is the upper part of an
                ' ellipse 10 px high, from 185° sweeping 170°. It is 24 px wide for a
                ' two-character run and 36 px otherwise.
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("¢")
                str = Strings.Left(st, ss)
                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss) & str3

                g.DrawString(str, fnt, Brushes.Black, xx + x + 3, ybai)
                If str.Length = 2 Then
                    g.DrawArc(pen1b, xx + x + 8, ybai - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, ybai - 2, 36, 10, 185, 170)
                End If

                x = x + str.Length * 16
                s2 = s2 + str.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - drawn 10 px apart to form a ± sign 17 px wide.
                g.DrawString("+", fnt, Brushes.Black, xx + x + 3, ybai - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x + 3, ybai + 8)
                x = x + 17
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 at the line top. The generators write x^ for x squared, so
                ' this branch carries most exponents on a sheet.
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai)
                x = x + 12

                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
                '分子／分母
            ElseIf Strings.Left(st, 1) = "#" Then
                ' #num/den# fraction. p1 is the text before /, and p2 the text up to the closing
                ' #. Each cut is followed by an append of spaces and a full-width space, which
                ' re-pads st for the passes the fraction consumes. The closing # stays first for
                ' the end-of-pass Remove. Example: "#1/2#" gives p1 = "1" and p2 = "2".
                st = st.Remove(0, 1) & "  "

                ss = st.IndexOf("/")
                p1 = Strings.Left(st, ss)
                st = st.Remove(0, ss + 1) & "                   　" & "  "

                ss = st.IndexOf("#")
                p2 = Strings.Left(st, ss)

                st = st.Remove(0, ss) & "                    　" & " "

                ' A 2 px lead separates the fraction from the preceding character.
                x = x + 2

                ' A numerator of "0" prints a plain 0, and a denominator of "1" prints the
                ' numerator inline at 15 px per character. So "#0/5#" shows 0 and "#7/1#" shows 7,
                ' neither with a bar.
                If p1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x, ybai)
                    x = x + 15
                    s2 = s2 + 1
                ElseIf p2 = "1" Then
                    g.DrawString(p1, fnt, Brushes.Black, xx + x, ybai)
                    x = x + p1.Length * 15
                    s2 = s2 + p1.ToString.Length
                ElseIf p1.ToString.Length < p2.ToString.Length Then
                    ' When the numerator is shorter, it is shifted right by 7 px per missing
                    ' character to centre it over the denominator. Example: p1 = "1" and p2 = "12"
                    ' give pp = 7.
                    pp = (p2.ToString().Length - p1.ToString().Length) * 7

                    xx2 = xx + x + 5

                    ' Per-fraction state, reset each time. x2 is the start of a numerator radical
                    ' bar, and x3 becomes 6 once √ appears. kai2 shifts the denominator by 2 px
                    ' after √, x4 marks the last + or - after √, and xx3 holds the radical's
                    ' extent.
                    x3 = 0
                    x2 = 0
                    xx3 = 0
                    kai2 = 0
                    x4 = 0
                    ' Numerator characters are drawn 12 px above the line top, each ordinary
                    ' character advancing 14 px. ^ and ~ give a small 2 or 3 and advance 10 px. √
                    ' advances 17 px and marks where its radicand starts.
                    For l = 0 To p1.Length - 1
                        If p1.Substring(l, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, xx2 + pp, ybai - 12)
                            x2 = xx2 + 15 + 5
                            xx2 = xx2 + 15 + 2
                            x3 = 6
                            kai2 = 2
                            xx22 = xx2
                            xx3 = p1.Length - p1.IndexOf("√")

                        ElseIf p1.Substring(l, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, xx2 + pp, ybai - 14)
                            g.DrawString("-", fnt, Brushes.Black, xx2 + pp, ybai - 4)
                            xx2 = xx2 + 14
                        ElseIf p1.Substring(l, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx2 + pp + 4, ybai - 12)
                            xx2 = xx2 + 10
                        ElseIf p1.Substring(l, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx2 + pp + 4, ybai - 12)
                            xx2 = xx2 + 10
                        ElseIf p1.Substring(l, 1) >= "a" And p1.Substring(l, 1) <= "z" Then
                            g.DrawString(p1.Substring(l, 1), fntcc, Brushes.Black, xx2 + pp, ybai - 12 - 5 + 2)
                            xx2 = xx2 + 14
                        Else
                            g.DrawString(p1.Substring(l, 1), fnt, Brushes.Black, xx2 + pp, ybai - 12)
                            xx2 = xx2 + 14
                        End If

                        ' Once √ has been seen, each later + or - sets x4 to 5 px past that sign's
                        ' start, so x4 ends at the last such sign.
                        If x3 = 6 Then
                            If p1.Substring(l, 1) = "+" Or p1.Substring(l, 1) = "-" Then
                                x4 = xx2 + 5 - 14
                            End If
                        End If

                    Next
                    ' Example: p1 = "√2" gives xx3 = 2 - 0 = 2, so the bar is 15 * 2 - 7 = 23 px
                    ' long, starting at xx22 plus the centring shift pp.
                    If p1.IndexOf("√") >= 0 Then
                        ' When the numerator holds √, the overbar runs at 15 px
                        ' per character from just after √ to the end, less 7 px.
                        g.DrawLine(pen1b, xx22 + pp, ybai - 11, xx22 + pp + (15 * xx3) - 7, ybai - 11)
                    End If


                    For l = 0 To p2.Length - 1
                        If p2.Substring(l, 1) >= "a" And p2.Substring(l, 1) <= "z" Then
                            ' Lowercase letters in a denominator use fntcc and are lifted 3 px
                            ' against plain denominator characters (ybai + 8 against ybai + 11).
                            g.DrawString(p2.Substring(l, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12 - 5 + 2)

                        ElseIf p2.Substring(l, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12 + 2)

                        ElseIf p2.Substring(l, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12 + 2)
                        ElseIf p2.Substring(l, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 8)
                            find = True
                            ' The overbar starts 25 px right of where this √ was drawn, at y =
                            ' ybai + 16. It is 10 px long for ß and 25 px for á.
                            g.DrawLine(pen1b, xx + x + 15 + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + (15 * (l + 1)) + 10, 25 + ybai - 9)
                        ElseIf p2.Substring(l, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 8)
                            find = True
                            g.DrawLine(pen1b, xx + x + 15 + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + (15 * (l + 1)) + 25, 25 + ybai - 9)
                        Else
                            If find = False Then
                                g.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12)
                            Else
                                g.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 8)

                            End If

                        End If
                    Next
                    ' Here the bar width follows the denominator: s22 = 13 px per character + 5,
                    ' and the bar runs from x + 5 to x + s22 + 13 at ybai + 13. Example: p2 = "12"
                    ' gives s22 = 31, a 39 px bar, and x grows by 43 and s2 by 3.
                    s22 = (p2.ToString.Length * 13) + 5

                    g.DrawLine(pen1b, xx + x + 5, 25 + ybai - 12, xx + x + s22 + 13, 25 + ybai - 12)

                    x = x + s22 + 7 + 5
                    s2 = s2 + p2.ToString.Length + 1

                Else
                    ' When the numerator is at least as long, the denominator is the one shifted:
                    ' pp = 7 px per character of difference, plus kai2 = 2 px when the numerator
                    ' holds √. Example: p1 = "12" and p2 = "5" give pp = 7.
                    pp = (p1.ToString().Length - p2.ToString().Length) * 7

                    xx2 = xx + x + 5

                    x3 = 0
                    x2 = 0
                    xx3 = 0
                    kai2 = 0
                    x4 = 0
                    For l = 0 To p1.Length - 1
                        If p1.Substring(l, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, xx2, ybai - 12)
                            x2 = xx2 + 15 + 5
                            xx2 = xx2 + 15 + 2
                            x3 = 6
                            kai2 = 2

                        ElseIf p1.Substring(l, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, xx2, ybai - 14)
                            g.DrawString("-", fnt, Brushes.Black, xx2, ybai - 4)
                            xx2 = xx2 + 14
                        ElseIf p1.Substring(l, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx2 + 4, ybai - 12)

                            xx2 = xx2 + 10
                        ElseIf p1.Substring(l, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx2 + 4, ybai - 12)

                            xx2 = xx2 + 10
                        ElseIf p1.Substring(l, 1) >= "a" And p1.Substring(l, 1) <= "z" Then
                            g.DrawString(p1.Substring(l, 1), fntcc, Brushes.Black, xx2, ybai - 12 - 5)
                            xx2 = xx2 + 14
                        Else
                            g.DrawString(p1.Substring(l, 1), fnt, Brushes.Black, xx2, ybai - 12)

                            xx2 = xx2 + 14
                        End If

                        If x3 = 6 Then
                            If p1.Substring(l, 1) = "+" Or p1.Substring(l, 1) = "-" Then
                                x4 = xx2 + 5 - 14

                            End If

                        End If

                    Next
                    ' The numerator's radical bar starts 20 px past the √ position (x2). It ends
                    ' at x4 when a + or - followed √; otherwise it ends 5 px past the last
                    ' numerator character. Example: in "√3+1" the bar stops 5 px into the +,
                    ' covering only 3.
                    If x3 = 6 Then
                        xx3 = xx2 + 5
                        If xx3 > x4 And x4 > 0 Then
                            g.DrawLine(pen1b, x2, ybai - 11, x4, ybai - 11)
                        Else
                            g.DrawLine(pen1b, x2, ybai - 11, xx3, ybai - 11)
                        End If
                    End If

                    For l = 0 To p2.Length - 1
                        If p2.Substring(l, 1) >= "a" And p2.Substring(l, 1) <= "z" Then
                            g.DrawString(p2.Substring(l, 1), fntcc, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12 - 5 + 2)

                        ElseIf p2.Substring(l, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12 + 2)
                        ElseIf p2.Substring(l, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12 + 2)

                        ElseIf p2.Substring(l, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 8)
                            find = True
                            g.DrawLine(pen1b, xx + x + 15 + pp + (kai2) + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + pp + (kai2) + (15 * (l + 1)) + 10, 25 + ybai - 9)
                        ElseIf p2.Substring(l, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 8)
                            find = True
                            g.DrawLine(pen1b, xx + x + 15 + pp + (kai2) + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + pp + (kai2) + (15 * (l + 1)) + 25, 25 + ybai - 9)

                        Else
                            If find = False Then
                                g.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12)

                            Else
                                g.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 8)


                            End If

                        End If
                    Next
                    ' In this branch the bar width follows the numerator: s22 = 14 px per
                    ' character + 5, plus x3 = 6 when √ is present. Example: p1 = "12" gives s22 =
                    ' 33, a bar from x + 5 to x + 40, and x grows by 40 and s2 by 3.
                    s22 = (p1.ToString.Length * 14) + 5
                    g.DrawLine(pen1b, xx + x + 5, 25 + ybai - 12, xx + x + s22 + 7 + x3, 25 + ybai - 12)
                    x = x + s22 + 7 + 5 + x3 - 5
                    s2 = s2 + p1.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in fnt. One Shift_JIS byte means half-width: 14 px
                ' and one unit. Two bytes means full-width: 28 px and two units, except ° which
                ' advances only 12 px while still counting two.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, ybai)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    s2 = s2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If

                    s2 = s2 + 2
                End If
            End If

            ' The wrap test runs after each character. When it fires and the next character is 。，,
            ' or ｡, that mark is drawn at the end of the current line, so it stays with the text
            ' it follows. The inner Remove drops the current character so the pass's final Remove
            ' takes the mark, and the appended space keeps the pass count covered.
            If s2 >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, ybai)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                s1 = x
                s2 = 0
                ybai = ybai + kai
                x = 0
            End If


            st = st.Remove(0, 1)

        Next

        ' The scratch tile is released once the whole string has been drawn.
        g8.Dispose()
        img8.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the same mark-up and wrapping as Gyou2, but draws on g3. There is no early exit
    ''' for an empty string; an empty st simply runs no passes.
    ''' </summary>
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Output goes to g3, whose bitmap is 140 px tall. With yy = 0 the lines start at 12, 52
        ' and 92, and a fourth wrapped line at 132 would be clipped.
        Dim kai As Integer
        Dim kai2 As Integer
        Dim ybai As Integer
        Dim i As Integer
        Dim s2 As Integer
        Dim s22 As Integer
        Dim s1 As Integer
        Dim ss As Integer
        Dim l As Integer
        Dim x As Integer
        Dim xx2 As Integer
        Dim x3 As Integer
        Dim xx22 As Integer
        Dim xx3 As Integer
        Dim n As Integer

        Dim x2 As Integer
        Dim str As String
        Dim str3 As String
        Dim pp As Integer
        Dim x4 As Integer
        Dim i4 As Integer
        Dim p1 As String
        Dim p2 As String
        Dim img8 As New Bitmap(50, 100)
        Dim g8 As Graphics = Graphics.FromImage(img8)


        ' find starts False as an uninitialised Boolean local and follows the same Þ, Ý, ß and á
        ' rules as in Gyou2.
        Dim find As Boolean

        ybai = 12 + yy

        kai = 40 'targetの改行サイズ

        s2 = 0

        x = 0

        ' As in Gyou2, the pass count is fixed at the starting length, and every branch that eats
        ' a run re-pads st so the end-of-pass Remove always has a character.
        For i = 1 To st.Length

            If Strings.Left(st, 1) = "Þ" Then
                find = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                find = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, ybai - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15

                End If
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("$")

                str = Strings.Left(st, ss)

                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss)
                st = st & str3
                g3.DrawString(str, fnti, Brushes.Black, xx + x + 3, ybai)
                x = x + str.Length * 32
                s2 = s2 + str.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, ybai)
                x = x + 12

                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + x + 3, ybai)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The stretched bracket uses the same 35-row band scaled to 70 rows as in Gyou2,
                ' drawn onto g3.
                g3.DrawImage(img8, xx + x + 5, ybai - 12, 50, 200)
                x = x + 11
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(img8, xx + x + 3, ybai - 12, 50, 200)
                x = x + 14 - 5 + 3
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(img8, xx + x + 5, ybai - 12, 50, 200)
                x = x + 11
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g8.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(img8, xx + x + 3, ybai - 12, 50, 200)
                x = x + 14 - 5 + 3
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("&")

                str = Strings.Left(st, ss) & ""

                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss) & str3

                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, ybai)

                x = x + 22
                xx22 = x
                For i4 = 1 To str.Length
                    If Strings.Left(str, 1) >= "a" And Strings.Left(str, i) < "{" Then
                        g3.DrawString(Strings.Left(str, 1), fntcc, Brushes.Black, xx + x, ybai - 6 + 2)

                        If Strings.Left(str, 1) = "m" Or Strings.Left(str, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If

                        s2 = s2 + 1
                    ElseIf Strings.Left(str, 1) = "^" Then

                        g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai)
                        x = x + 12
                        s2 = s2 + 1
                    Else
                        g3.DrawString(Strings.Left(str, 1), fnt, Brushes.Black, xx + x, ybai)
                        If Strings.Left(str, 1) >= "(" And Strings.Left(str, i) < ":" Then
                            x = x + 14
                            s2 = s2 + 1
                        Else
                            x = x + 28
                            s2 = s2 + 1
                        End If
                    End If

                    str = str.Remove(0, 1)
                Next

                g3.DrawLine(pen1b, xx + xx22, ybai + 1, xx + x, ybai + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("@")
                str = Strings.Left(st, ss)
                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss) & str3

                g3.DrawString(str, fnt, Brushes.Black, xx + x + 3, ybai)
                x = x + str.Length * 16
                s2 = s2 + str.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                ss = st.IndexOf("¢")
                str = Strings.Left(st, ss)
                str3 = ""
                For n = 1 To str.Length + 2
                    str3 = str3 & " "
                Next

                st = st.Remove(0, ss) & str3

                g3.DrawString(str, fnt, Brushes.Black, xx + x + 3, ybai)
                If str.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, ybai - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, ybai - 2, 36, 10, 185, 170)
                End If

                x = x + str.Length * 16
                s2 = s2 + str.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, ybai - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, ybai + 8)
                x = x + 17
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai)
                x = x + 12

                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, ybai - 12)
                x = x + 12
                s2 = s2 + 1
                '分子／分母
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "

                ss = st.IndexOf("/")
                p1 = Strings.Left(st, ss)
                ' The fraction padding here is made of longer runs of spaces than in Gyou2, giving
                ' more spare passes after a fraction.
                st = st.Remove(0, ss + 1) & "                                       　" & "  "

                ss = st.IndexOf("#")
                p2 = Strings.Left(st, ss)

                st = st.Remove(0, ss) & "                                    　" & " "

                x = x + 2

                If p1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, ybai)
                    x = x + 15
                    s2 = s2 + 1
                ElseIf p2 = "1" Then
                    g3.DrawString(p1, fnt, Brushes.Black, xx + x, ybai)
                    x = x + p1.Length * 15
                    s2 = s2 + p1.ToString.Length
                ElseIf p1.ToString.Length < p2.ToString.Length Then
                    pp = (p2.ToString().Length - p1.ToString().Length) * 7

                    xx2 = xx + x + 5

                    x3 = 0
                    x2 = 0
                    xx3 = 0
                    kai2 = 0
                    x4 = 0
                    For l = 0 To p1.Length - 1
                        If p1.Substring(l, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx2 + pp, ybai - 12)
                            x2 = xx2 + 15 + 5
                            xx2 = xx2 + 15 + 2
                            ' In this branch the numerator's overbar is drawn at once when √ is
                            ' met. It starts just past the √ and runs 15 px per character from √
                            ' to the end, less 7. Example: p1 = "√2" at l = 0 gives 15 * 2 - 7 =
                            ' 23 px.
                            g3.DrawLine(pen1b, xx2 + pp, ybai - 11, xx2 + pp + 15 * (p1.Length - l) - 7, ybai - 11)
                            x3 = 6
                            kai2 = 2

                        ElseIf p1.Substring(l, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, xx2 + pp, ybai - 14)
                            g3.DrawString("-", fnt, Brushes.Black, xx2 + pp, ybai - 4)
                            xx2 = xx2 + 14
                        ElseIf p1.Substring(l, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx2 + pp + 4, ybai - 12 + 2)
                            xx2 = xx2 + 10
                        ElseIf p1.Substring(l, 1) >= "a" And p1.Substring(l, 1) <= "z" Then
                            g3.DrawString(p1.Substring(l, 1), fntcc, Brushes.Black, xx2 + pp, ybai - 12 - 5 + 2)
                            xx2 = xx2 + 14
                        Else
                            g3.DrawString(p1.Substring(l, 1), fnt, Brushes.Black, xx2 + pp, ybai - 12)
                            xx2 = xx2 + 14
                        End If

                        If x3 = 6 Then
                            If p1.Substring(l, 1) = "+" Or p1.Substring(l, 1) = "-" Then
                                x4 = xx2 + 5 - 14
                            End If
                        End If

                    Next


                    For l = 0 To p2.Length - 1
                        If p2.Substring(l, 1) >= "a" And p2.Substring(l, 1) <= "z" Then
                            g3.DrawString(p2.Substring(l, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12 - 5 + 2)

                        ElseIf p2.Substring(l, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12 + 2)

                        ElseIf p2.Substring(l, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 8)
                            find = True
                            g3.DrawLine(pen1b, xx + x + 15 + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + (15 * (l + 1)) + 10, 25 + ybai - 9)
                        ElseIf p2.Substring(l, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 8)
                            find = True
                            g3.DrawLine(pen1b, xx + x + 15 + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + (15 * (l + 1)) + 25, 25 + ybai - 9)
                        Else
                            If find = False Then
                                g3.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 12)
                            Else
                                g3.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + 15 * l, 23 + ybai - 8)

                            End If

                        End If
                    Next
                    ' The bar width follows the denominator exactly as in Gyou2: 13 px per
                    ' character + 5, then + 13 for the right end.
                    s22 = (p2.ToString.Length * 13) + 5

                    g3.DrawLine(pen1b, xx + x + 5, 25 + ybai - 12, xx + x + s22 + 13, 25 + ybai - 12)

                    x = x + s22 + 7 + 5
                    s2 = s2 + p2.ToString.Length + 1

                Else
                    pp = (p1.ToString().Length - p2.ToString().Length) * 7

                    xx2 = xx + x + 5

                    x3 = 0
                    x2 = 0
                    xx3 = 0
                    kai2 = 0
                    x4 = 0
                    For l = 0 To p1.Length - 1
                        If p1.Substring(l, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx2, ybai - 12)
                            x2 = xx2 + 15 + 5
                            xx2 = xx2 + 15 + 2
                            x3 = 6
                            kai2 = 2

                        ElseIf p1.Substring(l, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, xx2, ybai - 14)
                            g3.DrawString("-", fnt, Brushes.Black, xx2, ybai - 4)
                            xx2 = xx2 + 14
                        ElseIf p1.Substring(l, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx2 + 4, ybai - 12)

                            xx2 = xx2 + 10
                        ElseIf p1.Substring(l, 1) >= "a" And p1.Substring(l, 1) <= "z" Then
                            g3.DrawString(p1.Substring(l, 1), fntcc, Brushes.Black, xx2, ybai - 12 - 5 + 2)
                            xx2 = xx2 + 14
                        Else
                            g3.DrawString(p1.Substring(l, 1), fnt, Brushes.Black, xx2, ybai - 12)

                            xx2 = xx2 + 14
                        End If

                        If x3 = 6 Then
                            If p1.Substring(l, 1) = "+" Or p1.Substring(l, 1) = "-" Then
                                x4 = xx2 + 5 - 14

                            End If

                        End If

                    Next
                    ' The radical bar in a longer numerator ends at the last + or - after √ if
                    ' there is one, otherwise 5 px past the numerator, as in Gyou2.
                    If x3 = 6 Then
                        xx3 = xx2 + 5
                        If xx3 > x4 And x4 > 0 Then
                            g3.DrawLine(pen1b, x2, ybai - 11, x4, ybai - 11)
                        Else
                            g3.DrawLine(pen1b, x2, ybai - 11, xx3, ybai - 11)
                        End If
                    End If

                    For l = 0 To p2.Length - 1
                        If p2.Substring(l, 1) >= "a" And p2.Substring(l, 1) <= "z" Then
                            g3.DrawString(p2.Substring(l, 1), fntcc, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12 - 5 + 2)

                        ElseIf p2.Substring(l, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12 + 2)

                        ElseIf p2.Substring(l, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 8)
                            find = True
                            g3.DrawLine(pen1b, xx + x + 15 + pp + (kai2) + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + pp + (kai2) + (15 * (l + 1)) + 10, 25 + ybai - 9)
                        ElseIf p2.Substring(l, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 8)
                            find = True
                            g3.DrawLine(pen1b, xx + x + 15 + pp + (kai2) + (15 * (l + 1)), 25 + ybai - 9, xx + x + 15 + pp + (kai2) + (15 * (l + 1)) + 25, 25 + ybai - 9)

                        Else
                            If find = False Then
                                g3.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 12)

                            Else
                                g3.DrawString(p2.Substring(l, 1), fnt, Brushes.Black, xx + x + 5 + pp + (kai2) + 15 * l, 23 + ybai - 8)


                            End If

                        End If
                    Next
                    ' The bar width follows the numerator, 14 px per character + 5, widened by 6
                    ' px when √ is present.
                    s22 = (p1.ToString.Length * 14) + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + ybai - 12, xx + x + s22 + 7 + x3, 25 + ybai - 12)
                    x = x + s22 + 7 + 5 + x3 - 5
                    s2 = s2 + p1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, ybai)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    s2 = s2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If

                    s2 = s2 + 2
                End If
            End If


            ' The same wrap rule as Gyou2: 2 * su units or 27 * su pixels, with trailing 。，, ｡
            ' pulled onto the ending line.
            If s2 >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, ybai)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                s1 = x
                s2 = 0
                ybai = ybai + kai
                x = 0
            End If

            st = st.Remove(0, 1)

        Next
        g8.Dispose()
        img8.Dispose()

    End Sub

    ''' <summary>
    ''' Resets per-sheet state before a generator runs. Button12, which redraws with answers, is
    ''' shown only when RadioButton6 is checked. stkota slots 1–100 are blanked so no working
    ''' survives from a previous sheet; slot 0 is left as it is.
    ''' </summary>
    Sub syoki()
        Dim i As Integer

        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()

        For i = 1 To 100
            stkota(i) = ""
        Next

    End Sub
    ''' <summary>
    ''' Returns the least common multiple through a common divisor found by trial. dd ends as the
    ''' largest i up to 400 that divides both numbers, and the result is (aa/dd)(bb/dd)dd. Example:
    ''' 4 and 6 give dd = 2, then 2 * 3 * 2 = 12. Only divisors up to 400 are tried.
    ''' </summary>
    Public Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim dd As Integer
        Dim cc As Integer
        Dim i As Integer
        For i = 1 To 400
            If aa Mod i = 0 And bb Mod i = 0 Then
                dd = i
            End If
        Next
        ' dd divides both exactly, so the division that converts back to Integer loses nothing.
        aa = aa / dd
        bb = bb / dd

        cc = aa * bb * dd
        Return cc
    End Function

    ''' <summary>
    ''' Builds ten monic trinomials x² + (a+b)x + ab whose answers are (x+a)(x+b). a and b are
    ''' nonzero values in ±1..±9 with |a| ≠ |b|, and pairs whose sum and product are both negative
    ''' are drawn again. The problem shows the terms in shuffled order, while stkota(i) keeps the
    ''' standard order.
    ''' </summary>
    Sub Mon1()
        Dim a, b, c, d As Integer
        Dim stn, sts, stm, stmn, sti, stk, stzn, stz As String
        Dim tok1 As Boolean

        Dim i As Integer

        syoki()

        ' Layout code 2 makes Button12 use its one-line-per-problem layout (case 0 To 2).
        miti(1) = 2

        ' Only the left 600 x 610 part of img is cleared before the new sheet is drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"
        i = 1
        Do
            tok1 = True

            stn = "" : sts = "" : sti = "" : stm = ""
            stmn = "" : stz = ""
            stzn = ""
            Select Case (rnd.Next(0, 3))
                Case 0
                    stm = "x"
                Case 1
                    stm = "y"
                Case 2
                    stm = "a"
            End Select

            ' Draws are repeated until |a| ≠ |b|, so the sum d is never 0, and until d and c are
            ' not both negative. Each accepted pair then has one of the three sign patterns
            ' handled below, so the default stk built first is always replaced.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                d = a + b
                c = a * b
                If d < 0 And c < 0 Then
                    tok1 = False
                Else
                    tok1 = True
                End If

            Loop While Math.Abs(a) = Math.Abs(b) Or Not (tok1)

            ' sti is the x-term without its sign (|d| with the letter, or just the letter for ±1)
            ' for the shuffled orders. stmn is the signed form for the standard order. Example: d
            ' = -5 gives sti = "5x" and stmn = "-5x".
            Select Case d

                Case Is < -1
                    sti = Math.Abs(d).ToString + stm
                    stmn = d.ToString + stm
                Case -1
                    sti = stm
                    stmn = "-" + stm
                Case 0
                    sti = ""
                    stmn = ""
                Case 1
                    sti = stm
                    stmn = "+" + stm
                Case Is > 1
                    sti = d.ToString + stm
                    stmn = "+" + d.ToString + stm
            End Select

            ' stzn is the unsigned constant used in shuffled problems, and stz the signed one for
            ' stkota. c is never 0 because a and b are nonzero.
            Select Case c
                Case Is < 0
                    stzn = Math.Abs(c).ToString
                    stz = c.ToString
                Case 0
                    stzn = ""
                    stz = ""
                Case Is > 0
                    stzn = Math.Abs(c).ToString
                    stz = "+" + c.ToString
            End Select

            stk = stm + "^" + sti + stzn
            ' When both are positive, one of four term orders is chosen, and cases 2 and 3 give
            ' the same string. Example: a = 2, b = 3 (d = 5, c = 6) can give "6+5x+x^".
            If d > 0 And c > 0 Then
                Select Case rnd.Next(0, 4)
                    Case 0
                        stk = stzn + "+" + sti + "+" + stm + "^"
                    Case 1
                        stk = sti + "+" + stzn + "+" + stm + "^"
                    Case 2
                        stk = sti + "+" + stm + "^+" + stzn
                    Case 3
                        stk = sti + "+" + stm + "^+" + stzn

                End Select
            End If

            ' With a positive sum and a negative product the x-term leads. Example: a = 5, b = -2
            ' gives "3x-10+x^" or "3x+x^-10".
            If d > 0 And c < 0 Then
                If rnd.Next(0, 2) < 1 Then
                    stk = sti + "-" + stzn + "+" + stm + "^"
                Else
                    stk = sti + "+" + stm + "^-" + stzn
                End If
            End If

            ' With a negative sum and a positive product the constant leads. Example: a = -2, b =
            ' -3 gives "6-5x+x^" or "6+x^-5x".
            If d < 0 And c > 0 Then
                If rnd.Next(0, 2) < 1 Then
                    stk = stzn + "-" + sti + "+" + stm + "^"
                Else
                    stk = stzn + "+" + stm + "^-" + sti
                End If
            End If

            Select Case a
                Case Is < 0
                    stn = a.ToString
                Case 0
                    stn = ""
                Case Is > 0
                    stn = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    sts = b.ToString
                Case 0
                    sts = ""
                Case Is > 0
                    sts = "+" + b.ToString
            End Select

            ' stzn is reused for the answer. Example: a = 2, b = -3 with x gives "(x+2)(x-3)".
            stzn = "(" + stm + stn + ")(" + stm + sts + ")"

            monst(i) = stk
            mkota(i) = stzn

            ' Slot i keeps the trinomial in standard order, for example "x^+5x+6", and slot i+10
            ' the product form.
            stkota(i) = stm + "^" + stmn & stz
            stkota(i + 10) = stzn
            stkota(i + 20) = ""

            i = i + 1
        Loop While i <= 10

        ' The heading is drawn at y = 0 with su = 15. Problems go at y = 55, 110, … 550 with su =
        ' 30. With RadioButton5 checked, each line also shows = and the answer.
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Perfect-square version of Mon1: b = a, so the product a² is positive and the sum 2a is
    ''' nonzero. The sign test therefore accepts the first draw, and the answer is written as
    ''' (x+a)².
    ''' </summary>
    Sub Mon2()
        Dim a, b, c, d As Integer
        Dim stn, sts, stm, stmn, sti, stk, stzn, stz As String
        Dim tok1 As Boolean

        Dim i As Integer

        syoki()

        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"
        i = 1
        Do

            stn = "" : sts = "" : sti = "" : stm = ""
            stmn = "" : stz = ""
            stzn = ""
            Select Case (rnd.Next(0, 3))
                Case 0
                    stm = "x"
                Case 1
                    stm = "y"
                Case 2
                    stm = "a"
            End Select
            ' tok1 is set False before the loop, but with b = a every draw passes one of the two
            ' positive-product tests.
            tok1 = False
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = a

                d = a + b
                c = a * b
                If d > 0 And c > 0 Then
                    tok1 = True
                ElseIf d < 0 And c > 0 Then
                    tok1 = True
                Else
                    tok1 = False
                End If
            Loop While Not tok1

            Select Case d
                Case Is < -1
                    sti = Math.Abs(d).ToString + stm
                    stmn = d.ToString + stm
                Case -1
                    sti = stm
                    stmn = "-" + stm
                Case 0
                    sti = ""
                    stmn = ""
                Case 1
                    sti = stm
                    stmn = "+" + stm
                Case Is > 1
                    sti = d.ToString + stm
                    stmn = "+" + d.ToString + stm
            End Select

            Select Case c
                Case Is < 0
                    stzn = Math.Abs(c).ToString
                    stz = c.ToString
                Case 0
                    stzn = ""
                    stz = ""
                Case Is > 0
                    stzn = Math.Abs(c).ToString
                    stz = "+" + c.ToString
            End Select

            stk = stm + "^" + sti + stzn
            If d > 0 And c > 0 Then
                Select Case rnd.Next(0, 4)
                    Case 0
                        stk = stzn + "+" + sti + "+" + stm + "^"
                    Case 1
                        stk = sti + "+" + stzn + "+" + stm + "^"
                    Case 2
                        stk = sti + "+" + stm + "^+" + stzn
                    Case 3
                        stk = sti + "+" + stm + "^+" + stzn

                End Select
            End If

            ' Only these two orders can occur because c > 0. Example: a = -3 gives "9-6x+x^" or
            ' "9+x^-6x", with answer "(x-3)^".
            If d < 0 And c > 0 Then
                If rnd.Next(0, 2) < 1 Then
                    stk = stzn + "-" + sti + "+" + stm + "^"
                Else
                    stk = stzn + "+" + stm + "^-" + sti
                End If
            End If

            Select Case a
                Case Is < 0
                    stn = a.ToString
                Case 0
                    stn = ""
                Case Is > 0
                    stn = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    sts = b.ToString
                Case 0
                    sts = ""
                Case Is > 0
                    sts = "+" + b.ToString
            End Select

            ' The answer squares a single factor, for example "(x+4)^".
            stzn = "(" + stm + stn + ")^"

            monst(i) = stk
            mkota(i) = stzn

            stkota(i) = stm + "^" + stmn & stz
            stkota(i + 10) = stzn
            stkota(i + 20) = ""

            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Builds differences of squares with a in 1..19. Half the time the problem is a² - x²,
    ''' answered (a+x)(a-x); otherwise it is -a² + x², answered (x+a)(x-a). Example: a = 4 gives
    ''' "16-x^" and "(4+x)(4-x)".
    ''' </summary>
    Sub Mon3()
        Dim a As Integer
        Dim stn, stmn, sti, stk, stzn As String

        Dim i As Integer

        syoki()

        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"
        i = 1
        Do
            stn = "" : stk = ""
            sti = ""
            stzn = ""
            stmn = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    sti = "x"
                Case 1
                    sti = "y"
                Case 2
                    sti = "a"
            End Select

            a = rnd.Next(1, 20)
            stmn = (a * a).ToString
            stn = a.ToString

            ' The working slots differ between the two forms. For a² - x², slot i holds the
            ' product and i+10 is blank. For -a² + x², slot i holds the reordered x^-a² and i+10
            ' the product.
            If rnd.Next(0, 2) < 1 Then
                stk = stmn + "-" + sti + "^"
                stzn = "(" + stn + "+" + sti + ")(" + stn + "-" + sti + ")"

                stkota(i) = stzn
                stkota(i + 10) = ""
                stkota(i + 20) = ""

            Else

                stk = "-" + stmn + "+" + sti + "^"
                stzn = "(" + sti + "+" + stn + ")(" + sti + "-" + stn + ")"

                stkota(i) = sti + "^-" + stmn
                stkota(i + 10) = stzn
                stkota(i + 20) = ""

            End If
            monst(i) = stk
            mkota(i) = stzn

            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Builds common-factor trinomials e(x+a)(x+b) with e in 2..9 and |a| ≠ |b|. The problem is the
    ''' expansion ex² + e(a+b)x + eab, the answer keeps e outside, and stkota(i) shows e times the
    ''' inner trinomial.
    ''' </summary>
    Sub mon4()
        Dim a, b, c, d, e As Integer
        Dim stn, sts, stm, stmn, sti, stj, stk, stz As String
        Dim anssi As String
        Dim stop1 As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1
        Do
            stn = "" : sts = "" : stk = "" : stj = ""
            sti = "" : stz = ""
            stm = "" : stmn = "" : stop1 = ""
            anssi = ""
            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"
                Case 1
                    stj = "y"
                Case 2
                    stj = "a"
            End Select

            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
            Loop While Math.Abs(a) = Math.Abs(b)

            ' e starts at 2, so the common factor always appears as a digit in front of the
            ' answer.
            e = rnd.Next(2, 10)

            ' d is first the scaled x coefficient e(a+b) for the problem and is then reused as a +
            ' b for the working form; c below follows the same pattern, eab then ab.
            d = (a + b) * e

            Select Case d
                Case Is < -1
                    stk = d.ToString + stj
                Case -1
                    stk = "-" + stj
                Case 0
                    stk = ""
                Case 1
                    stk = "+" + stj
                Case Is > 1
                    stk = "+" + d.ToString + stj
            End Select

            d = a + b

            Select Case d
                Case Is < -1
                    stop1 = d.ToString + stj
                Case -1
                    stop1 = "-" + stj
                Case 0
                    stop1 = ""
                Case 1
                    stop1 = "+" + stj
                Case Is > 1
                    stop1 = "+" + d.ToString + stj
            End Select

            c = a * b * e
            Select Case c
                Case Is < 0
                    stm = c.ToString

                Case 0
                    stm = ""

                Case Is > 0
                    stm = "+" + c.ToString
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    sts = c.ToString

                Case 0
                    sts = ""

                Case Is > 0
                    sts = "+" + c.ToString
            End Select

            stn = e.ToString
            stmn = stn + stj + "^" & stk + stm

            Select Case a
                Case Is < 0
                    sti = a.ToString
                Case 0
                    sti = ""
                Case Is > 0
                    sti = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    stz = b.ToString
                Case 0
                    stz = ""
                Case Is > 0
                    stz = "+" + b.ToString

            End Select

            ' Example: a = 2, b = 3, e = 2 give the problem "2x^+10x+12" and the answer
            ' "2(x+2)(x+3)".
            anssi = stn + "(" + stj + sti + ")(" + stj + stz + ")"
            monst(i) = stmn
            mkota(i) = anssi

            ' The working form for the example above is "2(x^+5x+6)": e outside the trinomial
            ' built from a + b and ab.
            stkota(i) = stn + "(" + stj + "^" + stop1 + sts & ")"
            stkota(i + 10) = anssi
            stkota(i + 20) = ""

            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Works like mon4, but the common factor is e times the letter a, with e in 1..9. The variable
    ''' is x, y or b. Example: a = 2, b = -5, e = 3 with x give "3ax^-9ax-30a", the answer
    ''' "3a(x+2)(x-5)" and the working "3a(x^-3x-10)".
    ''' </summary>
    Sub Mon5()

        Dim a, b, c, d, e As Integer
        Dim stn, sts, stm, stmn, sti, stj, stk, stzn, stz As String
        Dim anssi As String
        Dim stop1 As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1
        Do
            stn = "" : sts = "" : stk = "" : stj = "" : stz = ""
            sti = "" : stm = "" : stmn = ""
            stop1 = "" : anssi = "" : stzn = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"
                    sti = "a"
                Case 1
                    stj = "y"
                    sti = "a"
                Case 2
                    stj = "b"
                    sti = "a"
            End Select
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
            Loop While Math.Abs(a) = Math.Abs(b)

            ' e may be 1 here, in which case stn is emptied below and the factor is just the
            ' letter a.
            e = rnd.Next(1, 10)
            d = (a + b) * e

            Select Case d
                Case Is < -1
                    stk = d.ToString + sti + stj
                Case -1
                    stk = "-" + sti + stj
                Case 0
                    stk = ""
                Case 1
                    stk = "+" + sti + stj
                Case Is > 1
                    stk = "+" + d.ToString + sti + stj
            End Select

            d = a + b

            Select Case d
                Case Is < -1
                    stop1 = d.ToString + stj
                Case -1
                    stop1 = "-" + stj
                Case 0
                    stop1 = ""
                Case 1
                    stop1 = "+" + stj
                Case Is > 1
                    stop1 = "+" + d.ToString + stj
            End Select

            c = a * b * e

            ' This is the signed constant term with the letter a attached, and ±1 prints only the
            ' sign and the letter. Positive values above 1 reach the last case because the Case
            ' tests run in order.
            Select Case c
                Case Is < -1
                    stz = c.ToString + sti
                Case -1
                    stz = "-" + sti
                Case 0
                    stz = ""
                Case 1
                    stz = "+" + sti
                Case Is > -1
                    stz = "+" + c.ToString + sti
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    sts = c.ToString

                Case 0
                    sts = ""

                Case Is > 0
                    sts = "+" + c.ToString
            End Select

            stn = e.ToString
            ' Dropping "1" keeps the factor as "a" rather than "1a".
            If e = 1 Then
                stn = ""
            End If

            stmn = stn + sti + stj + "^" + stk + stz

            Select Case a
                Case Is < 0
                    stm = a.ToString
                Case 0
                    stm = ""
                Case Is > 0
                    stm = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    stzn = b.ToString
                Case 0
                    stzn = ""
                Case Is > 0
                    stzn = "+" + b.ToString
            End Select

            anssi = stn + sti + "(" + stj + stm + ")(" + stj + stzn + ")"

            monst(i) = stmn
            mkota(i) = anssi

            stkota(i) = stn + sti + "(" + stj + "^" + stop1 + sts & ")"
            stkota(i + 10) = anssi
            stkota(i + 20) = ""

            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Squared version of Mon5: b = a gives e·a(x+a)². Example: a = 3, e = 2 with y give
    ''' "2ay^+12ay+18a", the answer "2a(y+3)^" and the working "2a(y^+6y+9)".
    ''' </summary>
    Sub Mon6()

        Dim a, b, c, d, e As Integer
        Dim stn, sts, stm, stmn, sti, stj, stk, stzn, stz As String
        Dim anssi As String
        Dim stop1 As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1
        Do
            stn = "" : sts = "" : stk = "" : stj = "" : stz = ""
            sti = "" : stm = "" : stmn = ""
            stop1 = "" : anssi = "" : stzn = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"
                    sti = "a"
                Case 1
                    stj = "y"
                    sti = "a"
                Case 2
                    stj = "b"
                    sti = "a"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            ' With b equal to a, the sum is 2a and never zero, and the product a² is positive.
            b = a

            e = rnd.Next(1, 10)
            d = (a + b) * e

            Select Case d
                Case Is < -1
                    stk = d.ToString + sti + stj
                Case -1
                    stk = "-" + sti + stj
                Case 0
                    stk = ""
                Case 1
                    stk = "+" + sti + stj
                Case Is > 1
                    stk = "+" + d.ToString + sti + stj
            End Select

            d = a + b

            Select Case d
                Case Is < -1
                    stop1 = d.ToString + stj
                Case -1
                    stop1 = "-" + stj
                Case 0
                    stop1 = ""
                Case 1
                    stop1 = "+" + stj
                Case Is > 1
                    stop1 = "+" + d.ToString + stj
            End Select

            c = a * b * e

            Select Case c
                Case Is < -1
                    stz = c.ToString + sti
                Case -1
                    stz = "-" + sti
                Case 0
                    stz = ""
                Case 1
                    stz = "+" + sti
                Case Is > -1
                    stz = "+" + c.ToString + sti
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    sts = c.ToString

                Case 0
                    sts = ""

                Case Is > 0
                    sts = "+" + c.ToString
            End Select

            stn = e.ToString
            If e = 1 Then
                stn = ""
            End If

            stmn = stn + sti + stj + "^" + stk + stz

            Select Case a
                Case Is < 0
                    stm = a.ToString
                Case 0
                    stm = ""
                Case Is > 0
                    stm = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    stzn = b.ToString
                Case 0
                    stzn = ""
                Case Is > 0
                    stzn = "+" + b.ToString
            End Select

            anssi = stn + sti + "(" + stj + stm + ")^"

            monst(i) = stmn
            mkota(i) = anssi

            stkota(i) = stn + sti + "(" + stj + "^" + stop1 + sts & ")"
            stkota(i + 10) = anssi
            stkota(i + 20) = ""

            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Difference of squares with a factor: b = -a makes d = 0, so stk and stop1 are empty and
    ''' there is no middle term.
    ''' </summary>
    Sub Mon7()
        Dim a, b, c, d, e As Integer
        Dim stn, sts, stm, stmn, sti, stj, stk, stzn, stz As String
        Dim anssi As String
        Dim stop1 As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1
        Do
            stn = "" : sts = "" : stk = "" : stj = "" : stz = ""
            sti = "" : stm = "" : stmn = ""
            stop1 = "" : anssi = "" : stzn = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"
                    sti = "a"
                Case 1
                    stj = "y"
                    sti = "a"
                Case 2
                    stj = "b"
                    sti = "a"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            ' Example: a = 4, e = 1 give "ax^-16a", the answer "a(x+4)(x-4)" and the working
            ' "a(x^-16)".
            b = -1 * a

            e = rnd.Next(1, 10)
            d = (a + b) * e

            Select Case d
                Case Is < -1
                    stk = d.ToString + sti + stj
                Case -1
                    stk = "-" + sti + stj
                Case 0
                    stk = ""
                Case 1
                    stk = "+" + sti + stj
                Case Is > 1
                    stk = "+" + d.ToString + sti + stj
            End Select

            d = a + b

            Select Case d
                Case Is < -1
                    stop1 = d.ToString + stj
                Case -1
                    stop1 = "-" + stj
                Case 0
                    stop1 = ""
                Case 1
                    stop1 = "+" + stj
                Case Is > 1
                    stop1 = "+" + d.ToString + stj
            End Select

            c = a * b * e

            Select Case c
                Case Is < -1
                    stz = c.ToString + sti
                Case -1
                    stz = "-" + sti
                Case 0
                    stz = ""
                Case 1
                    stz = "+" + sti
                Case Is > -1
                    stz = "+" + c.ToString + sti
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    sts = c.ToString

                Case 0
                    sts = ""

                Case Is > 0
                    sts = "+" + c.ToString
            End Select

            stn = e.ToString
            If e = 1 Then
                stn = ""
            End If

            stmn = stn + sti + stj + "^" + stk + stz

            Select Case a
                Case Is < 0
                    stm = a.ToString
                Case 0
                    stm = ""
                Case Is > 0
                    stm = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    stzn = b.ToString
                Case 0
                    stzn = ""
                Case Is > 0
                    stzn = "+" + b.ToString
            End Select

            anssi = stn + sti + "(" + stj + stm + ")(" + stj + stzn + ")"

            monst(i) = stmn
            mkota(i) = anssi

            stkota(i) = stn + sti + "(" + stj + "^" + stop1 + sts & ")"
            stkota(i + 10) = anssi
            stkota(i + 20) = ""

            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Builds cubics ex³ + e(a+b)x² + eab·x answered ex(x+a)(x+b). a and b are any nonzero values
    ''' in ±1..±9 and e is in 1..9. ~ renders the exponent 3 and ^ the exponent 2. a = -b leaves no
    ''' x² term.
    ''' </summary>
    Sub Mon8()

        Dim a, b, c, d, e As Integer
        Dim stn, sts, stm, stmn, sti, stj, stk, stz As String
        Dim anssi As String

        Dim stop1 As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1
        Do
            stn = "" : sts = "" : stk = "" : stj = "" : stz = ""
            sti = "" : stm = "" : stmn = ""
            stop1 = "" : anssi = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"

                Case 1
                    stj = "y"

                Case 2
                    stj = "b"

            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b

            ' Example: a = 1, b = 2, e = 1 with x give "x~+3x^+2x", the answer "x(x+1)(x+2)" and
            ' the working "x(x^+3x+2)".
            e = rnd.Next(1, 10)
            d = (a + b) * e

            Select Case d
                Case Is < -1
                    ' The x² term carries its own ^ here because the leading term uses ~ for the
                    ' cube.
                    stk = d.ToString + stj & "^"
                Case -1
                    stk = "-" + stj & "^"
                Case 0
                    stk = ""
                Case 1
                    stk = "+" + stj & "^"
                Case Is > 1
                    stk = "+" + d.ToString + stj & "^"
            End Select

            d = a + b

            Select Case d
                Case Is < -1
                    stop1 = d.ToString + stj
                Case -1
                    stop1 = "-" + stj
                Case 0
                    stop1 = ""
                Case 1
                    stop1 = "+" + stj
                Case Is > 1
                    stop1 = "+" + d.ToString + stj
            End Select

            c = a * b * e

            Select Case c
                Case Is < -1
                    stz = c.ToString + stj
                Case -1
                    stz = "-" + stj
                Case 0
                    stz = ""
                Case 1
                    stz = "+" + stj
                Case Is > -1
                    stz = "+" + c.ToString + stj
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    sts = c.ToString

                Case 0
                    sts = ""

                Case Is > 0
                    sts = "+" + c.ToString
            End Select

            stn = e.ToString
            If e = 1 Then
                stn = ""
            End If

            stmn = stn & stj & "~" + stk + stz

            Select Case a
                Case Is < 0
                    sti = a.ToString
                Case 0
                    sti = ""
                Case Is > 0
                    sti = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    stm = b.ToString
                Case 0
                    stm = ""
                Case Is > 0
                    stm = "+" + b.ToString
            End Select

            anssi = stn & stj & "(" + stj & sti + ")(" & stj + stm & ")"

            ' When a equals b the answer becomes a square. Example: a = b = -2, e = 1 give
            ' "x(x-2)^".
            If a = b Then
                anssi = stn & stj & "(" & stj & sti & ")^"

            End If


            monst(i) = stmn
            mkota(i) = anssi

            stkota(i) = stn.ToString & stj & "(" & stj & "^" + stop1 + sts & ")"
            stkota(i + 10) = anssi
            stkota(i + 20) = ""
            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Builds squares of binomials (ax+b)² with a ≥ 2. The problem is a²x² + 2abx + b², the answer
    ''' "(ax+b)^", and stkota(i) spells out the square-of-a-sum step. Example: a = 3, b = -2 give
    ''' "9x^-12x+4", "(3x-2)^" and "(3x)^+2×(-2)×3x+(-2)^".
    ''' </summary>
    Sub Mon9()

        Dim a, b, c, d, e, f, h As Integer
        Dim stn, sts, stk, stj, sti, stm, stmn As String
        Dim s As String

        Dim i, j As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1

        Do

            stn = "" : sts = "" : stk = "" : stj = ""
            sti = "" : stm = "" : stmn = ""
            s = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"

                Case 1
                    stj = "y"

                Case 2
                    stj = "a"

            End Select

            ' a is drawn from 2..20 and b from ±1..±20. Both are reduced by their common divisor,
            ' and the draw repeats until a > 1 and |a| + |b| < 18.
            Do
                a = rnd.Next(2, 21)
                b = rnd.Next(1, 21)

                If rnd.Next(0, 2) < 1 Then b = -1 * b

                e = a
                f = b
                h = 1

                ' h ends as the largest j up to 20 that divides both numbers. Example: a = 4, b =
                ' 6 become 2 and 3. Mod on a negative b still gives 0 for divisors, so the sign
                ' does not matter.
                For j = 1 To 20
                    If e Mod j = 0 And f Mod j = 0 Then
                        h = j
                    End If
                Next
                a = e / h
                b = f / h

            Loop Until a > 1 And Math.Abs(a) + Math.Abs(b) < 18

            d = 2 * a * b

            Select Case d
                Case Is < -1
                    sti = d.ToString + stj
                Case -1
                    sti = "-" + stj
                Case 0
                    sti = ""
                Case 1
                    sti = "+" + stj
                Case Is > 1
                    sti = "+" + d.ToString + stj
            End Select

            ' b² is positive, so the constant is always written with a leading +.
            c = b * b
            stm = "+" & c.ToString

            stn = (a * a).ToString + stj & "^" + sti + stm

            monst(i) = stn

            sts = a.ToString + stj

            Select Case b
                Case Is < 0
                    stk = b.ToString
                Case 0
                    stk = ""
                Case Is > 0
                    stk = "+" + b.ToString
            End Select

            stmn = "(" & sts + stk & ")^"


            ' For the working step a negative b is wrapped in parentheses, so it reads (-2) both
            ' inside the product and under the square.
            Select Case b
                Case Is < 0
                    stk = "(" & b.ToString & ")"
                Case 0
                    stk = ""
                Case Is > 0
                    stk = b.ToString
            End Select

            ' The working follows (A)² + 2 × B × A + B², with A = ax and B = b.
            s = "(" + a.ToString + stj + ")^" & "+2" & "×" & stk & "×" + a.ToString + stj & "+" & stk & "^"

            stkota(i) = s

            mkota(i) = stmn

            stkota(i + 10) = stmn
            stkota(i + 20) = ""
            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Two-letter version of Mon9: (ax + by)², with a and b drawn and reduced in the same way. The
    ''' problem is a²x² + 2abxy + b²y². The letter pair is x and y, a and b, or a and x.
    ''' </summary>
    Sub Mon10()

        Dim a, b, c, d, e, f, h As Integer
        Dim sts, stk, stj, stz, stm, stmn As String
        Dim s As String
        Dim stk2 As String

        Dim i, j As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        i = 1

        Do

            sts = "" : stk = "" : stj = "" : stz = ""
            stm = "" : stmn = ""
            s = ""
            stk2 = ""
            Select Case (rnd.Next(0, 3))
                Case 0
                    stj = "x"
                    stz = "y"
                Case 1
                    stj = "a"
                    stz = "b"
                Case 2
                    stj = "a"
                    stz = "x"

            End Select

            Do
                a = rnd.Next(2, 21)
                b = rnd.Next(1, 21)

                If rnd.Next(0, 2) < 1 Then b = -1 * b

                e = a
                f = b
                h = 1

                For j = 1 To 20
                    If e Mod j = 0 And f Mod j = 0 Then
                        h = j
                    End If
                Next
                a = e / h
                b = f / h

            Loop Until a > 1 And Math.Abs(a) + Math.Abs(b) < 18

            d = 2 * a * b

            Select Case d
                Case Is < -1
                    stk = d.ToString + stj + stz
                Case -1
                    stk = "-" + stj + stz
                Case 0
                    stk = ""
                Case 1
                    stk = "+" + stj + stz
                Case Is > 1
                    stk = "+" + d.ToString + stj + stz
            End Select

            c = b * b
            stm = "+" & c.ToString & stz & "^"

            ' When b² is 1 the constant digit is dropped, giving "+y^" rather than "+1y^".
            If c = 1 Then
                stm = "+" + stz & "^"
            End If


            stmn = (a * a).ToString + stj & "^" & stk & stm

            monst(i) = stmn

            sts = a.ToString + stj

            Select Case b
                Case Is < -1
                    stk = b.ToString & stz
                Case -1
                    stk = "-" & stz
                Case 0
                    stk = ""
                Case 1
                    stk = "+" & stz
                Case Is > 1
                    stk = "+" & b.ToString & stz
            End Select

            stmn = "(" & sts + stk & ")^"


            ' stk is the factor inside 2×…×, and stk2 is the base of the final square. A positive
            ' b above 1 is bare in stk but parenthesised in stk2. Example: a = 2, b = 3 with x and
            ' y give the working "(2x)^+2×3y×2x+(3y)^".
            Select Case b
                Case Is < -1
                    stk = "(" & b.ToString & stz & ")"
                    stk2 = "(" + b.ToString & stz + ")"
                Case -1
                    stk = "(" & "-" & stz & ")"
                    stk2 = "(-" & stz & ")"
                Case 0
                    stk = ""
                    stk2 = ""
                Case 1
                    stk = stz
                    stk2 = stz
                Case Is > 1
                    stk = b.ToString & stz
                    stk2 = "(" + b.ToString + stz & ")"
            End Select

            s = "(" + a.ToString + stj + ")^" & "+2" & "×" & stk & "×" + a.ToString + stj & "+" & stk2 & "^"

            stkota(i) = s

            mkota(i) = stmn

            stkota(i + 10) = stmn
            stkota(i + 20) = ""
            i = i + 1
        Loop While i <= 10


        '　(2x+3y)^2 = 4x^2 + 12xy + 9y^2


        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Builds substitution problems. With t = (x+e), the problem is t² + (a+b)t + ab and the answer
    ''' is (x+a+e)(x+b+e). e, a and b are nonzero in ±1..±9 with |a| ≠ |b|. Example: e = 2, a = 1, b
    ''' = 3 give "(x+2)^+4(x+2)+3" and "(x+3)(x+5)".
    ''' </summary>
    Sub Mon11()

        Dim a, b, c, d, e As Integer
        Dim sts, stm, stmn, sti, stj, stk, stz As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"

        i = 1
        Do
            sts = "" : stk = "" : stj = "" : stz = ""
            sti = "" : stm = "" : stmn = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    sti = "x"
                Case 1
                    sti = "y"
                Case 2
                    sti = "a"
            End Select

            ' e sets the inner constant of t; it is drawn once per problem, before a and b.
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then e = -1 * e

            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
            Loop While Math.Abs(a) = Math.Abs(b)

            Select Case e
                Case Is < 0
                    stm = e.ToString
                Case 0
                    stm = ""
                Case Is > 0
                    stm = "+" + e.ToString

            End Select

            stj = "(" + sti + stm + ")"

            d = a + b

            Select Case d
                Case Is < -1
                    sts = d.ToString + stj
                Case -1
                    sts = "-" + stj
                Case 0
                    sts = ""
                Case 1
                    sts = "+" + stj
                Case Is > 1
                    sts = "+" + d.ToString + stj
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    stk = c.ToString

                Case 0
                    stk = ""

                Case Is > 0
                    stk = "+" + c.ToString
            End Select

            stmn = stj + "^" + sts + stk

            ' Each answer factor is the letter plus the combined constant a + e. A zero sum leaves
            ' the bare letter: a = -2, e = 2 give "x".
            If a + e < 0 Then
                stk = "(" & sti & (a + e).ToString & ")"
            ElseIf a + e = 0 Then
                stk = sti
            Else
                stk = "(" & sti + "+" & (a + e).ToString & ")"
            End If

            If b + e < 0 Then
                stz = "(" & sti & (b + e).ToString & ")"
            ElseIf b + e = 0 Then
                stz = sti
            Else
                stz = "(" & sti + "+" & (b + e).ToString & ")"
            End If

            ' The shorter factor string is written first, so a bare letter leads. On a tie, the
            ' factor built from a comes first.
            If stk.Length < stz.Length Then
                sts = stk + stz
            Else
                If stz.Length < stk.Length Then
                    sts = stz + stk
                Else
                    sts = stk + stz
                End If
            End If


            monst(i) = stmn
            mkota(i) = sts

            ' The working form wraps t and each constant in braces. Example: e = 2, a = 1, b = 3
            ' give "{(x+2)+1}{(x+2)+3}".
            Select Case a
                Case Is < 0
                    stk = "{" + stj & a.ToString + "}"
                Case 0
                    stk = "{" + stj + "}"
                Case Is > 0
                    stk = "{" + stj & "+" & a.ToString + "}"
            End Select

            Select Case b
                Case Is < 0
                    stz = "{" + stj & b.ToString + "}"
                Case 0
                    stz = "{" + stj + "}"
                Case Is > 0
                    stz = "{" + stj & "+" & b.ToString + "}"
            End Select


            stkota(i) = stk & stz
            stkota(i + 10) = sts
            stkota(i + 20) = ""
            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Squared substitution: b = a gives t² + 2at + a², answered (x+a+e)². Example: e = -1, a = 3
    ''' give "(x-1)^+6(x-1)+9", the answer "(x+2)^" and the working "{(x-1)+3}^".
    ''' </summary>
    Sub Mon12()

        Dim a, b, c, d, e As Integer
        Dim sts, stm, stmn, sti, stj, stk As String
        Dim i As Integer

        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"

        i = 1
        Do
            sts = "" : stk = "" : stj = ""
            sti = "" : stm = "" : stmn = ""

            Select Case (rnd.Next(0, 3))
                Case 0
                    sti = "x"
                Case 1
                    sti = "y"
                Case 2
                    sti = "a"
            End Select

            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then e = -1 * e
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a

            ' With b equal to a, the middle coefficient is 2a and the constant a², which makes the
            ' expression a perfect square in t.
            b = a

            Select Case e
                Case Is < 0
                    stm = e.ToString
                Case 0
                    stm = ""
                Case Is > 0
                    stm = "+" + e.ToString

            End Select

            stj = "(" + sti + stm + ")"

            d = a + b

            Select Case d
                Case Is < -1
                    sts = d.ToString + stj
                Case -1
                    sts = "-" + stj
                Case 0
                    sts = ""
                Case 1
                    sts = "+" + stj
                Case Is > 1
                    sts = "+" + d.ToString + stj
            End Select

            c = a * b

            Select Case c
                Case Is < 0
                    stk = c.ToString

                Case 0
                    stk = ""

                Case Is > 0
                    stk = "+" + c.ToString
            End Select

            stmn = stj + "^" + sts + stk

            If a + e < 0 Then
                stk = "(" & sti & (a + e).ToString & ")"
            ElseIf a + e = 0 Then
                stk = sti
            Else
                stk = "(" & sti + "+" & (a + e).ToString & ")"
            End If

            ' The answer squares the single factor built from a + e.
            sts = stk + "^"

            monst(i) = stmn
            mkota(i) = sts

            Select Case a
                Case Is < 0
                    stk = "{" + stj & a.ToString + "}^"
                Case 0
                    stk = stj + "^"
                Case Is > 0
                    stk = "{" + stj & "+" & a.ToString + "}^"
            End Select


            stkota(i) = stk
            stkota(i + 10) = sts
            stkota(i + 20) = ""
            i = i + 1
        Loop While i <= 10

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Hands the sheet to Form52. Slots 0–10 of monst, mkota and miti and slots 0–100 of stkota are
    ''' copied to the public arrays before the form is shown.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i) '問題
            monkotas(i) = mkota(i) '答え
            moniti(i) = miti(i) '問題に対する公式番号
        Next

        ' stkota is copied in full because the working forms sit at i, i+10 and i+20.
        For i = 0 To 100
            monstkota(i) = stkota(i) '問題に対する、答え番号
        Next

        ' Any open Form52 is closed, and the form is then shown again after the copies are in
        ' place.
        Form52.Close()
        Form52.Show()

    End Sub

    ''' <summary>
    ''' Hands the sheet to Form53 in the same way as Button10: the arrays are copied first, then the
    ''' form is closed and shown again.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i) '問題
            monkotas(i) = mkota(i) '答え
            moniti(i) = miti(i) '問題に対する公式番号
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i) '問題に対する、答え番号
        Next

        Form53.Close()
        Form53.Show()
    End Sub

    ''' <summary>
    ''' Hands the sheet to Form54 in the same way as Button10.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i) '問題
            monkotas(i) = mkota(i) '答え
            moniti(i) = miti(i) '問題に対する公式番号
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i) '問題に対する、答え番号
        Next

        Form54.Close()
        Form54.Show()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then places the current image on the clipboard. Passing True keeps
    ''' the data on the clipboard after the application exits. If PictureBox1 has no image yet,
    ''' nothing is copied.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim dr As DialogResult
        dr = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If dr = System.Windows.Forms.DialogResult.Yes Then

            With PictureBox1


                If Not .Image Is Nothing Then
                    'Clipboardに設定する
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If

            End With
        End If
    End Sub

    ''' <summary>
    ''' Buttons 1–9, 11, 15 and 16 each redraw the sheet with one generator. Button11 runs Mon10,
    ''' Button15 runs Mon11 and Button16 runs Mon12; the others run the Mon with their own number.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Mon1()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Opens Form55 without copying the sheet arrays first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form55.Close()
        Form55.Show()
    End Sub
    '解答表示
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Redraws the current sheet with answers, choosing a layout from miti(1). Layouts 0–2 and
        ' 22 draw problem = answer on each line, and layout 3 puts answers in a column at x = 400.
        ' Layouts 4 and 5 split monst and mkota strings at "\". Afterwards the form returns to
        ' answers-inline mode.
        Dim st, st2, st3 As String
        Dim i As Integer
        Dim s As String
        Dim s2 As String
        Dim s3 As String

        Dim j As Integer
        Dim k As Integer

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Only moniti slots 1–20 are refreshed here; slot 0 keeps its earlier value.
        For i = 1 To 20
            moniti(i) = miti(i)


        Next

        ' Layout 5 clears the image itself and layout 4 draws its own heading with su = 15, so the
        ' shared clear and the su = 25 heading are skipped for them.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If

        ' Every generator in this form sets miti(1) to 2, so sheets made here take the first case.
        Select Case miti(1)

            Case 0 To 2
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
            ' The problem is on the left, and the answer is drawn separately at x = 400 on the
            ' same row.
            Case 3
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                    Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
                Next

            Case 4
                Gyou2(0, 0, monst(0), 15)
                For i = 1 To 5
                    st3 = ""
                    s = "" : s2 = ""

                    ' Each monst entry must hold two "\" separators, splitting into st3, s and s2.
                    ' Without them IndexOf returns -1 and Substring throws
                    ' ArgumentOutOfRangeException.
                    st = monst(i)

                    Gyou2(0, 110 * (i - 1) + 55, "(" & i.ToString & ") ", 15)

                    ' Rows are 110 px apart. s is drawn at x = 50 on the lower half of the row,
                    ' with st3 above s2 at x = 90.
                    j = st.IndexOf("\")
                    st3 = st.Substring(0, j)
                    st = st.Substring(j + 1)
                    j = st.IndexOf("\")
                    s = st.Substring(0, j)
                    s2 = st.Substring(j + 1)

                    Gyou2(50, 110 * (i - 1) + 55 + 30, s, 15)

                    Gyou2(90, 110 * (i - 1) + 55, st3, 15)
                    Gyou2(90, 110 * (i - 1) + 55 + 30, s2, 15)
                    ' The rule lies 72 px below the row top, from x = 50 to 230, and the answer
                    ' goes under it only when RadioButton5 is checked.
                    g.DrawLine(pen1b, 50, 110 * (i - 1) + 55 + 72, 230, 110 * (i - 1) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (i - 1) + 55 + 60, mkota(i), 15)
                    End If

                Next
                ' Problems 6–10 repeat the layout shifted right by j = 300, with their rows
                ' starting again at the top.
                j = 300
                For i = 6 To 10
                    st3 = ""
                    s = "" : s2 = ""
                    st = monst(i)

                    Gyou2(0 + j, 110 * (i - 6) + 55, "(" & i.ToString & ") ", 15)

                    k = st.IndexOf("\")
                    st3 = st.Substring(0, k)
                    st = st.Substring(k + 1)

                    k = st.IndexOf("\")
                    s = st.Substring(0, k)
                    s2 = st.Substring(k + 1)

                    Gyou2(50 + j, 110 * (i - 6) + 55 + 30, s, 15)
                    Gyou2(50 + j + 40, 110 * (i - 6) + 55, st3, 15)
                    Gyou2(50 + j + 40, 110 * (i - 6) + 55 + 30, s2, 15)
                    g.DrawLine(pen1b, 50 + j, 110 * (i - 6) + 55 + 72, 50 + j + 180, 110 * (i - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + j + 40, 110 * (i - 6) + 55 + 60, mkota(i), 15)
                    End If

                Next

            ' Six problems in two columns. monst(i) splits at "\" into two lines grouped by a
            ' brace from Gkakko. mkota(i) splits into two parts that are shown as "part1,part2"
            ' under them.
            Case 5

                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                Dim x, y As Integer
                For i = 1 To 6
                    If i < 4 Then
                        x = 0
                        y = 0
                    Else
                        ' In the right column x = 300 and y = -510 cancel three rows of 170 px, so
                        ' problem 4 sits level with problem 1: 170 * 4 - 100 - 510 = 70 = 170 * 1
                        ' - 100.
                        x = 300
                        y = -510
                    End If
                    st = monst(i)
                    j = st.IndexOf("\")
                    s = st.Substring(0, j)
                    s2 = st.Substring(j + 1)
                    st2 = mkota(i)
                    j = st2.IndexOf("\")
                    st3 = st2.Substring(0, j)
                    s3 = st2.Substring(j + 1)

                    Gyou2(0 + x, 170 * i - 100 + y, "(" & i.ToString & ")", 20)
                    Gkakko(70 + x, 170 * i - 90 + y, 150)
                    Gyou2(86 + x, 170 * i - 100 + y, s, 20)

                    Gyou2(86 + x, 170 * i - 100 + 55 + y, s2, 20)
                    Gyou2(100 + x, 170 * i - 100 + 110 + y, st3 + "," + s3, 30)
                Next

            Case 22
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next

        End Select

        ' The redrawn img is shown. Button12 is hidden until a generator runs with RadioButton6
        ' checked again.
        PictureBox1.Image = img
        Button12.Hide()
        ' Checking RadioButton5 means the next generated sheet shows each answer inline.
        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub

    ''' <summary>
    ''' Each of TextBox3–8 must hold 1–10. The first box that is empty or out of range is cleared
    ''' and focused, and nothing is sent.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim i As Integer
        Dim n As Integer

        ' TryParse also rejects empty text and digit strings too large for an Integer, which key
        ' filtering alone still allows.
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If


        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If


        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox7.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox8.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If

        ' Only when all six boxes pass are the sheet arrays copied and Form56 opened.
        For i = 0 To 10
            mondai(i) = monst(i) '問題
            monkotas(i) = mkota(i) '答え
            moniti(i) = miti(i) '問題に対する公式番号
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i) '問題に対する、答え番号
        Next

        Form56.Close()
        Form56.Show()


    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress

        ' Lets through only the digits 0–9 and Backspace; any other key is swallowed by setting
        ' Handled.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Runs the same checks as Button13 but only for TextBox3–6; TextBox7 and TextBox8 are not
    ''' examined before the hand-off to Form57.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim i As Integer
        Dim n As Integer

        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If


        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If


        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        For i = 0 To 10
            mondai(i) = monst(i) '問題
            monkotas(i) = mkota(i) '答え
            moniti(i) = miti(i) '問題に対する公式番号
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i) '問題に対する、答え番号
        Next

        Form57.Close()
        Form57.Show()


    End Sub

    ''' <summary>
    ''' Runs the substitution generator Mon11.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub

End Class
