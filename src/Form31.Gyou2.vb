Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Drawing.Printing.PrinterSettings

Partial Public Class Form31
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Draws st starting at (xx, yy), replacing inline markers with maths layout. It wraps when the
    ''' unit count reaches 2 * su or x passes 27 * su px. st and yy are ByVal, so consuming and
    ''' moving them here does not change the caller's values.
    ''' </summary>
    Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' x is the pixel offset from xx on the current line, and y is the count of width units on
        ' that line. Both go back to zero at each wrap, so they measure only the line being built,
        ' never the whole text. zz is the line pitch. rr is the position of a closing marker or of
        ' the "/" in a fraction. hh holds the offset where a square-root radicand begins, so its
        ' overline can start there.
        Dim x, y, zz, rr, hh As Integer
        ' These hold fraction layout. treamhanbun is the centring shift, and gg is the running pen
        ' x across the numerator. x1 and kyori are the two ends of a numerator overline, and motox
        ' is the last sign found after a "√". ken and kcx are the extra widths used when a "√"
        ' appears. kxx and index give the overline start and its character span in the
        ' shorter-numerator layout. All are reset at the start of each fraction, so values from
        ' one fraction do not reach the next.
        Dim treamhanbun, gg, ken, x1, kcx, motox, kxx, index, kyori As Integer

        ' kt receives the text inside a marker span, or a fraction numerator. kt2 is reused in two
        ' ways: as the run of spaces appended after a span, or as a fraction denominator. Its
        ' meaning depends on which branch set it last, so it must not be read across branches.
        Dim kt, kt2 As String
        ' kt3 is the fraction bar length before the fixed extra pixels are added. Its
        ' per-character factor is 13 for the shorter-numerator layout and 14 for the other, so the
        ' two layouts give different bar lengths for the same character count.
        Dim kt3 As Integer
        ' Empty text draws nothing.
        If st = "" Then Exit Sub
        ' bmp and g2 are scratch space shared by all four enlarged-bracket markers. Each use
        ' repaints only the top 35 rows.
        Dim bmp As New Bitmap(50, 100)
        ' Every visible mark goes through g, and g draws with fnt, fntt, fntcc, fnti and pen1b.
        ' All of these must be assigned before the call, or the first draw that reaches them
        ' throws. g2 paints only into bmp, and bmp reaches the page through g.DrawImage. A bracket
        ' therefore appears only where the drawing of bmp places it, never directly at a pen
        ' position.
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        ' r3 starts False on every call. A "Þ", "ß" or "á" from an earlier call therefore never
        ' lowers denominators here; only markers met inside this call can set it.
        Dim r3 As Boolean = False
        ' zz is never changed in this method, so each wrapped line sits exactly 40 px below the
        ' one before. Example: with yy passed as 100, main text draws at 112, the first wrap moves
        ' it to 152, and the next to 192.
        zz = 40
        ' Main text is drawn 12 px below the given yy. Fraction numerators and raised exponents
        ' use yy - 12, which lands back on the given yy.
        yy = 12 + yy

        '１行の計算
        x = 0
        y = 0
        Dim dx As Integer

        ' The loop count is fixed from the starting length of st, and each pass removes exactly
        ' one character at the bottom. The marker spans $...$, &...&, @...@, ¢...¢ and #.../...#
        ' are consumed whole in one pass. Those branches therefore append spaces so st cannot run
        ' empty before the count is used up, since Remove on an empty string throws. The appended
        ' spaces are later drawn as ordinary characters and still advance x and y.
        For q = 1 To st.Length
            ' "Þ" and "Ý" draw nothing and take no width. They only switch r3, which lowers
            ' fraction denominator characters by 4 px while it is set.
            If Strings.Left(st, 1) = "Þ" Then
                ' "Þ" still uses up one pass of the loop. It is removed at the bottom like any
                ' character, and it leaves x and y untouched, so it adds nothing toward the wrap
                ' test.
                r3 = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    ' Clearing r3 here is the only way within a call to undo a "Þ", "ß" or "á".
                    ' Denominators drawn after it return to the yy + 11 row.
                    r3 = False
                Else
                    ' The lower-case test is tried before any of the later marker tests, so it
                    ' decides first whether a character is drawn as a letter. The marker branches
                    ' below are reached only when this test fails.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, q) < "{" Then
                        ' Lower-case letters use fntcc, drawn 4 px above other text. "m" and "w"
                        ' advance 22 px and the rest 15 px, each counting one unit.
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If
                        y = y + 1
                    Else
                        If Strings.Left(st, 1) = "$" Then
                            ' Tracing "$ab$c": after this line st is "ab$c   ", rr is 2 and kt is
                            ' "ab". The removal at 358 leaves "$c" followed by seven spaces, and
                            ' the closing "$" is dropped at the bottom of the pass. The span used
                            ' one pass, so four passes remain while st holds eight characters.
                            st = st.Remove(0, 1) + "   "
                            ' If the closing "$" is missing, rr is -1 and Strings.Left throws
                            ' ArgumentException. The "&", "@", "¢" and "#" forms have the same
                            ' rule: every opening marker needs its partner.
                            rr = st.IndexOf("$")
                            ' If the closing marker follows at once, as in "$$", rr is 0 and kt is
                            ' empty. The span then draws an empty string and adds no width or
                            ' units.
                            kt = Strings.Left(st, rr)
                            kt2 = ""
                            ' kt2 is two characters longer than the text removed at 358, on top of
                            ' the three spaces added with the opening marker. The extra length
                            ' covers the characters this one pass consumes.
                            For a = 1 To kt.Length + 2
                                kt2 = kt2 + " "
                            Next
                            ' Only the span text is removed here. The closing marker is left first
                            ' in st, so the shared Remove at the bottom of the loop discards it.
                            st = st.Remove(0, rr) + kt2
                            ' "$" spans use the fnti font and a 3 px inset, and each is drawn as
                            ' one string, not character by character.
                            g.DrawString(kt, fnti, Brushes.Black, xx + x + 3, yy)
                            ' Each character of this span advances 32 px but counts only one unit
                            ' toward the wrap test.
                            x = x + kt.Length * 32
                            y = y + kt.Length
                        Else
                            If Strings.Left(st, 1) = "Ò" Then
                                ' "Ò" and "Ó" are exponents raised 12 px. "~" and "¡" draw "3" and
                                ' "4" in fntt on the text line without raising.
                                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                                ' Both raised exponents advance 12 px and one unit, narrower than
                                ' the 14 px of a plain half-width character.
                                x = x + 12
                                y = y + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                                    x = x + 12
                                    y = y + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                                        x = x + 12
                                        y = y + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fntt, Brushes.Black, xx + x + 3, yy)
                                            x = x + 12
                                            y = y + 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' bmp is 50 x 100 and is drawn into 50 x 200. The
                                                ' bracket is stretched to twice its height at the
                                                ' same width, so it can span a fraction's two rows.
                                                ' Only the top 35 rows are filled white, while a new
                                                ' Bitmap starts transparent. After the stretch, the
                                                ' glyph sits on a 70 px white block that covers
                                                ' anything already drawn beneath it, so drawing
                                                ' order matters.
                                                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' The glyph starts 7 px left of bmp's origin, and
                                                ' bmp is placed 5 px right of the pen. The
                                                ' horizontal scale stays 1:1, so the bracket lands
                                                ' near xx + x - 2.
                                                g2.DrawString("(", fnt, Brushes.Black, 0 - 7, 0)
                                                ' Placing bmp's top at yy - 12 puts the bracket
                                                ' level with the numerator row. The doubled height
                                                ' lets it reach down past the denominator row at yy
                                                ' + 11.
                                                g.DrawImage(bmp, xx + x + 5, yy - 12, 50, 200)
                                                ' The opening bracket always advances 11 px and one
                                                ' unit, however wide the enclosed content is.
                                                x = x + 11
                                                y = y + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    ' ")" starts 4 px left of bmp's origin and the image
                                                    ' is placed at xx + x + 3, so the glyph lands near
                                                    ' xx + x - 1.
                                                    g2.DrawString(")", fnt, Brushes.Black, 0 - 4, 0)
                                                    g.DrawImage(bmp, xx + x + 3, yy - 12, 50, 200)
                                                    ' The closing bracket is drawn 3 px further left
                                                    ' inside bmp and placed 2 px further left than "(".
                                                    ' It advances 12 px against 11 for the opening one.
                                                    x = x + 14 - 5 + 3
                                                    y = y + 1
                                                Else
                                                    ' "Ú" and "Ù" repeat the geometry of "Í" and "Ì"
                                                    ' exactly, drawing "{" and "}" instead. The two
                                                    ' pairs therefore share offsets and advances, and an
                                                    ' edit to one pair's numbers changes the match
                                                    ' between them.
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        g2.DrawString("{", fnt, Brushes.Black, 0 - 7, 0)
                                                        g.DrawImage(bmp, xx + x + 5, yy - 12, 50, 200)
                                                        x = x + 11
                                                        y = y + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g2.DrawString("}", fnt, Brushes.Black, 0 - 4, 0)
                                                            g.DrawImage(bmp, xx + x + 3, yy - 12, 50, 200)
                                                            x = x + 14 - 5 + 3
                                                            y = y + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "&" Then
                                                                ' "&" uses the same padding scheme as "$". The text
                                                                ' up to the next "&" becomes the radicand, and the
                                                                ' closing "&" is left first in st to be dropped at
                                                                ' the bottom of the loop.
                                                                st = st.Remove(0, 1) + "   "
                                                                rr = st.IndexOf("&")
                                                                kt = Strings.Left(st, rr)
                                                                kt2 = ""
                                                                For a = 1 To kt.Length + 2
                                                                    kt2 = kt2 + " "
                                                                Next
                                                                st = st.Remove(0, rr) + kt2
                                                                ' The radicand is drawn character by character after
                                                                ' the "√". hh keeps the x where it starts, so the
                                                                ' line at 152 covers exactly the drawn radicand.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                                                                ' The "√" glyph gets 22 px before the radicand
                                                                ' starts. hh stores that point as an offset from xx,
                                                                ' so the overline is later drawn from xx + hh.
                                                                x = x + 22
                                                                hh = x
                                                                ' Each pass draws kt's first character and then
                                                                ' removes it at 468, so kt always begins with the
                                                                ' character being drawn. The loop limit is read from
                                                                ' kt.Length once, before any removal.
                                                                For a = 1 To kt.Length
                                                                    If Strings.Left(kt, 1) >= "a" And Strings.Left(kt, q) < "{" Then
                                                                        ' Radicand letters use the same fntcc font, height
                                                                        ' and widths as letters on the main line. A root's
                                                                        ' width is therefore the sum of the same
                                                                        ' per-character steps.
                                                                        g.DrawString(Strings.Left(kt, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                                                                        If Strings.Left(kt, 1) = "m" Or Strings.Left(kt, 1) = "w" Then
                                                                            x = x + 22
                                                                        Else
                                                                            x = x + 15
                                                                        End If
                                                                        ' Each radicand character adds to y here, so a long
                                                                        ' root can trigger the wrap test once the whole root
                                                                        ' has been drawn.
                                                                        y = y + 1
                                                                    Else
                                                                        If Strings.Left(kt, 1) = "^" Then
                                                                            ' Inside a root, "^" draws "2" on the text line, not
                                                                            ' raised, the same as "^" outside a root.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                                                                            x = x + 12
                                                                            y = y + 1
                                                                        Else
                                                                            ' Other radicand characters use fnt at the main line
                                                                            ' height, with no inset.
                                                                            g.DrawString(Strings.Left(kt, 1), fnt, Brushes.Black, xx + x, yy)
                                                                            ' Characters that pass this test advance 14 px and
                                                                            ' all others 28 px. Each counts one unit either way.
                                                                            If Strings.Left(kt, 1) >= "(" And Strings.Left(kt, q) < ":" Then
                                                                                x = x + 14
                                                                                y = y + 1
                                                                            Else
                                                                                x = x + 28
                                                                                y = y + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    kt = kt.Remove(0, 1)
                                                                Next
                                                                ' The overline is drawn at yy + 1, along the top of
                                                                ' the radicand's text box.
                                                                g.DrawLine(pen1b, xx + hh, yy + 1, xx + x, yy + 1)
                                                            Else
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    ' "@" follows the same padding scheme: everything
                                                                    ' between the two "@" markers is taken whole into
                                                                    ' kt.
                                                                    st = st.Remove(0, 1) + "   "
                                                                    rr = st.IndexOf("@")
                                                                    kt = Strings.Left(st, rr)
                                                                    kt2 = ""
                                                                    For a = 1 To kt.Length + 2
                                                                        kt2 = kt2 + " "
                                                                    Next
                                                                    st = st.Remove(0, rr) + kt2
                                                                    ' The "@" text is drawn in fnt with a 3 px inset as
                                                                    ' one string, where "$" text uses fnti.
                                                                    g.DrawString(kt, fnt, Brushes.Black, xx + x + 3, yy)
                                                                    ' An "@" span is drawn as one string at 16 px per
                                                                    ' character, one unit each.
                                                                    x = x + kt.Length * 16
                                                                    y = y + kt.Length
                                                                Else
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        ' "¢" uses the same padding scheme. Its text is
                                                                        ' drawn like "@" text and then capped with an arc.
                                                                        st = st.Remove(0, 1) + "   "
                                                                        rr = st.IndexOf("¢")
                                                                        kt = Strings.Left(st, rr)
                                                                        kt2 = ""
                                                                        For a = 1 To kt.Length + 2
                                                                            kt2 = kt2 + " "
                                                                        Next
                                                                        st = st.Remove(0, rr) + kt2
                                                                        g.DrawString(kt, fnt, Brushes.Black, xx + x + 3, yy)
                                                                        ' The arc's bounding box starts 8 px into the item
                                                                        ' and 2 px above yy, and is 10 px tall, so the arc
                                                                        ' sits in the top few pixels of the text box.
                                                                        If kt.Length = 2 Then
                                                                            ' GDI+ measures angles clockwise from the positive
                                                                            ' x-axis with y pointing down. A 170-degree sweep
                                                                            ' from 185 therefore passes 270, the top of the
                                                                            ' ellipse, giving a shallow arc above the text.
                                                                            ' Two-character text gets a 24 px arc and any other
                                                                            ' length 36 px.
                                                                            g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        ' The advance ignores the arc and uses 16 px per
                                                                        ' character, as "@" does.
                                                                        x = x + kt.Length * 16
                                                                        y = y + kt.Length
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            ' "±" is built by stacking "+" 2 px up and "-" 8 px
                                                                            ' down at the same x.
                                                                            g.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                                                                            ' The "-" sits 10 px below the "+", and both share
                                                                            ' the 3 px inset.
                                                                            g.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                                                                            ' "±" advances 17 px and one unit, 3 px wider than a
                                                                            ' plain half-width character.
                                                                            x = x + 17
                                                                            y = y + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                ' Outside a fraction, "^" draws "2" at the text line
                                                                                ' height, while "Ò" raises the same digit 12 px.
                                                                                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                                                                                x = x + 12
                                                                                y = y + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                                                                                    x = x + 12
                                                                                    y = y + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                                                                                        x = x + 12
                                                                                        y = y + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            ' The fraction form is "#numerator/denominator#".
                                                                                            ' Example: "#3/x+1#" gives kt "3" and kt2 "x+1",
                                                                                            ' leaving the closing "#" first in st. A missing "/"
                                                                                            ' or closing "#" makes Strings.Left throw.
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            rr = st.IndexOf("/")
                                                                                            kt = Strings.Left(st, rr)
                                                                                            st = st.Remove(0, rr + 1) + "                   　  "
                                                                                            rr = st.IndexOf("#")
                                                                                            ' kt2 now holds the denominator. The remaining "#"
                                                                                            ' is left first in st and is removed at the bottom
                                                                                            ' of the pass.
                                                                                            kt2 = Strings.Left(st, rr)
                                                                                            st = st.Remove(0, rr) + "                    　 "
                                                                                            ' Every fraction starts with a 2 px gap, including
                                                                                            ' the "0" and "1" shortcuts below.
                                                                                            x = x + 2
                                                                                            ' A numerator of exactly "0" draws a lone "0" and
                                                                                            ' drops the denominator. A denominator of exactly
                                                                                            ' "1" draws the numerator alone. Neither case draws
                                                                                            ' a bar.
                                                                                            If kt = "0" Then
                                                                                                ' The lone "0" advances 15 px and one unit, whatever
                                                                                                ' the denominator was.
                                                                                                g.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                                                                                                x = x + 15
                                                                                                y = y + 1
                                                                                            Else
                                                                                                If kt2 = "1" Then
                                                                                                    ' With a denominator of "1", the numerator is drawn
                                                                                                    ' on the main line in fnt as one string, at 15 px
                                                                                                    ' per character.
                                                                                                    g.DrawString(kt, fnt, Brushes.Black, xx + x, yy)
                                                                                                    x = x + kt.Length * 15
                                                                                                    ' Example: "#12/1#" draws "12" on the line and adds
                                                                                                    ' 30 px and two units.
                                                                                                    y = y + kt.ToString.Length
                                                                                                Else
                                                                                                    ' ＋改行なしの場合、縦になってしまう 3.22
                                                                                                    If kt.ToString.Length < kt2.ToString.Length Then
                                                                                                        ' This branch is for a numerator shorter than the
                                                                                                        ' denominator. The numerator shifts right 7 px per
                                                                                                        ' character of difference, half the 14 px pitch, to
                                                                                                        ' centre it. Example: "3" over "x+1" gives (3 - 1) *
                                                                                                        ' 7 = 14 px.
                                                                                                        treamhanbun = (kt2.ToString.Length - kt.ToString.Length) * 7
                                                                                                        ' gg starts 5 px into the fraction and moves right
                                                                                                        ' as each numerator character is drawn. treamhanbun
                                                                                                        ' is added only when drawing, so gg itself tracks
                                                                                                        ' the unshifted position.
                                                                                                        gg = xx + x + 5
                                                                                                        ' These are cleared for every fraction, so a "√"
                                                                                                        ' seen in an earlier fraction on the same line does
                                                                                                        ' not carry its widths or overline points into this
                                                                                                        ' one.
                                                                                                        ken = 0
                                                                                                        x1 = 0
                                                                                                        kyori = 0
                                                                                                        kcx = 0
                                                                                                        motox = 0
                                                                                                        For a = 0 To kt.Length - 1
                                                                                                            ' The numerator row is drawn 12 px above the main
                                                                                                            ' text line. "√" takes 17 px, "±" and plain
                                                                                                            ' characters 14 px, and the "^" and "~" exponents 10
                                                                                                            ' px.
                                                                                                            If kt.Substring(a, 1) = "√" Then
                                                                                                                ' In this layout the numerator's "√" is shifted by
                                                                                                                ' treamhanbun like every other numerator character.
                                                                                                                g.DrawString("√", fnt, Brushes.Black, gg + treamhanbun, yy - 12)
                                                                                                                x1 = gg + 15 + 5
                                                                                                                gg = gg + 15 + 2
                                                                                                                ken = 6
                                                                                                                kcx = 2
                                                                                                                ' kxx records the pen position just after the "√".
                                                                                                                ' That is where this layout starts its numerator
                                                                                                                ' overline.
                                                                                                                kxx = gg
                                                                                                                ' index counts the characters from the "√" to the
                                                                                                                ' end of the numerator, the "√" included. Example:
                                                                                                                ' "√2" gives 2 - 0 = 2.
                                                                                                                index = kt.Length - kt.IndexOf("√")
                                                                                                            Else
                                                                                                                If kt.Substring(a, 1) = "Æ" Then
                                                                                                                    ' The two strokes sit at yy - 14 and yy - 4. These
                                                                                                                    ' are the same offsets "Æ" uses on the main line, 2
                                                                                                                    ' px up and 8 px down, applied to the yy - 12 row.
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, gg + treamhanbun, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, gg + treamhanbun, yy - 4)
                                                                                                                    gg = gg + 14
                                                                                                                Else
                                                                                                                    If kt.Substring(a, 1) = "^" Then
                                                                                                                        ' Exponents in the numerator are drawn 4 px in and
                                                                                                                        ' take only 10 px, so they sit close to the
                                                                                                                        ' character before them.
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, gg + treamhanbun + 4, yy - 12)
                                                                                                                        gg = gg + 10
                                                                                                                    Else
                                                                                                                        If kt.Substring(a, 1) = "~" Then
                                                                                                                            g.DrawString("3", fntt, Brushes.Black, gg + treamhanbun + 4, yy - 12)
                                                                                                                            gg = gg + 10
                                                                                                                        Else
                                                                                                                            If kt.Substring(a, 1) >= "a" And kt.Substring(a, 1) <= "z" Then
                                                                                                                                ' Numerator letters use fntcc 3 px above the
                                                                                                                                ' numerator row in this layout.
                                                                                                                                g.DrawString(kt.Substring(a, 1), fntcc, Brushes.Black, gg + treamhanbun, yy - 12 - 5 + 2)
                                                                                                                            Else
                                                                                                                                g.DrawString(kt.Substring(a, 1), fnt, Brushes.Black, gg + treamhanbun, yy - 12)
                                                                                                                            End If
                                                                                                                            ' Letters and other characters both take 14 px here,
                                                                                                                            ' the same pitch that treamhanbun's 7 px half-step
                                                                                                                            ' assumes.
                                                                                                                            gg = gg + 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If ken = 6 Then
                                                                                                                If kt.Substring(a, 1) = "+" Or kt.Substring(a, 1) = "-" Then
                                                                                                                    motox = gg + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' IndexOf >= 0 leaves out only a numerator with no
                                                                                                        ' "√" (-1).
                                                                                                        If kt.IndexOf("√") >= 0 Then
                                                                                                            ' The overline is 15 px per character counted by
                                                                                                            ' index, less 7, drawn at yy - 11. Example: index 2
                                                                                                            ' gives a 23 px line starting at kxx + treamhanbun.
                                                                                                            g.DrawLine(pen1b, kxx + treamhanbun, yy - 11, kxx + treamhanbun + (15 * index - 7), yy - 11)
                                                                                                        End If
                                                                                                        ' The denominator row sits 23 px below the numerator
                                                                                                        ' row, with 15 px per character.
                                                                                                        For a = 0 To kt2.Length - 1
                                                                                                            If kt2.Substring(a, 1) >= "a" And kt2.Substring(a, 1) <= "z" Then
                                                                                                                ' Denominator characters are placed at a fixed 15 px
                                                                                                                ' pitch from xx + x + 5, without the narrower steps
                                                                                                                ' the numerator uses. Letters sit 3 px above the yy
                                                                                                                ' + 11 row.
                                                                                                                g.DrawString(kt2.Substring(a, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If kt2.Substring(a, 1) = "^" Then
                                                                                                                    ' Denominator exponents sit 2 px below the row, at
                                                                                                                    ' yy + 13.
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If kt2.Substring(a, 1) = "~" Then
                                                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 12 + 2)
                                                                                                                    Else
                                                                                                                        ' "ß" and "á" draw a "√" whose overline spans the
                                                                                                                        ' following characters, 10 px or 25 px long.
                                                                                                                        ' Example: at a = 0 the 10 px line runs from xx + x
                                                                                                                        ' + 30 to xx + x + 40. Both also set r3, which stays
                                                                                                                        ' set for the rest of the call. Every later
                                                                                                                        ' denominator character is then drawn 4 px lower, at
                                                                                                                        ' yy - 8 instead of yy - 12, until a "Ý" clears it.
                                                                                                                        If kt2.Substring(a, 1) = "ß" Then
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 8)
                                                                                                                            r3 = True
                                                                                                                            g.DrawLine(pen1b, xx + x + 15 + 15 * (a + 1), 25 + yy - 9, xx + x + 15 + 15 * (a + 1) + 10, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If kt2.Substring(a, 1) = "á" Then
                                                                                                                                g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 8)
                                                                                                                                r3 = True
                                                                                                                                g.DrawLine(pen1b, xx + x + 15 + 15 * (a + 1), 25 + yy - 9, xx + x + 15 + 15 * (a + 1) + 25, 25 + yy - 9)
                                                                                                                            Else
                                                                                                                                If r3 = False Then
                                                                                                                                    ' Plain denominator characters go at yy + 11, 23 px
                                                                                                                                    ' below the numerator row.
                                                                                                                                    g.DrawString(kt2.Substring(a, 1), fnt, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 12)
                                                                                                                                Else
                                                                                                                                    ' With r3 set, the same characters go 4 px lower, at
                                                                                                                                    ' yy + 15.
                                                                                                                                    g.DrawString(kt2.Substring(a, 1), fnt, Brushes.Black, xx + x + 5 + 15 * a, 23 + yy - 8)
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The bar is 13 px per denominator character plus 5.
                                                                                                        ' Example: "x+1" gives kt3 = 44, a bar from xx + x +
                                                                                                        ' 5 to xx + x + 57, and an advance of 56 px.
                                                                                                        kt3 = (kt2.ToString.Length * 13) + 5
                                                                                                        ' The bar's y is yy + 13 in both fraction layouts.
                                                                                                        ' That is 25 px below the numerator's drawing origin
                                                                                                        ' and 2 px below the denominator's.
                                                                                                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + kt3 + 13, 25 + yy - 12)
                                                                                                        x = x + kt3 + 7 + 5
                                                                                                        ' The fraction counts as its longer part plus one
                                                                                                        ' unit toward the wrap test.
                                                                                                        y = y + kt2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Here the numerator is at least as long as the
                                                                                                        ' denominator, so the denominator is the part
                                                                                                        ' shifted by 7 px per character of difference.
                                                                                                        treamhanbun = (kt.ToString.Length - kt2.ToString.Length) * 7
                                                                                                        ' In this layout the numerator is drawn without
                                                                                                        ' treamhanbun. It starts at xx + x + 5, with a 14 px
                                                                                                        ' pitch for plain characters.
                                                                                                        gg = xx + x + 5
                                                                                                        ken = 0
                                                                                                        x1 = 0
                                                                                                        kyori = 0
                                                                                                        kcx = 0
                                                                                                        motox = 0

                                                                                                        For a = 0 To kt.Length - 1
                                                                                                            If kt.Substring(a, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, gg, yy - 12)
                                                                                                                ' x1 is where the overline over the radicand starts,
                                                                                                                ' 20 px past the "√".
                                                                                                                x1 = gg + 15 + 5
                                                                                                                gg = gg + 15 + 2
                                                                                                                ' ken = 6 marks a numerator that holds "√". It
                                                                                                                ' widens the bar and the advance by 6 px and turns
                                                                                                                ' on the sign check below. kcx moves the denominator
                                                                                                                ' 2 px right in that case.
                                                                                                                ken = 6
                                                                                                                kcx = 2
                                                                                                            Else
                                                                                                                If kt.Substring(a, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, gg, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, gg, yy - 4)
                                                                                                                    gg = gg + 14
                                                                                                                Else
                                                                                                                    If kt.Substring(a, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, gg + 4, yy - 12)
                                                                                                                        gg = gg + 10
                                                                                                                    Else
                                                                                                                        If kt.Substring(a, 1) = "~" Then
                                                                                                                            g.DrawString("3", fntt, Brushes.Black, gg + 4, yy - 12)
                                                                                                                            gg = gg + 10
                                                                                                                        Else
                                                                                                                            If kt.Substring(a, 1) >= "a" And kt.Substring(a, 1) <= "z" Then
                                                                                                                                ' Numerator letters in this layout sit 5 px above
                                                                                                                                ' the numerator row.
                                                                                                                                g.DrawString(kt.Substring(a, 1), fntcc, Brushes.Black, gg, yy - 12 - 5)
                                                                                                                            Else
                                                                                                                                g.DrawString(kt.Substring(a, 1), fnt, Brushes.Black, gg, yy - 12)
                                                                                                                            End If
                                                                                                                            gg = gg + 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If ken = 6 Then
                                                                                                                ' gg has already stepped 14 px past the sign, so
                                                                                                                ' motox lands 5 px past the start of the sign's
                                                                                                                ' cell. Each later sign overwrites it, so only the
                                                                                                                ' last "+" or "-" after the "√" counts.
                                                                                                                If kt.Substring(a, 1) = "+" Or kt.Substring(a, 1) = "-" Then
                                                                                                                    motox = gg + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline stops at that sign if one was found,
                                                                                                        ' and otherwise runs 5 px past the numerator's end.
                                                                                                        ' Example: "√3+1" with G = xx + x + 5 draws the line
                                                                                                        ' from G + 20 to G + 36 and leaves "+1" uncovered.
                                                                                                        If ken = 6 Then
                                                                                                            ' kyori is 5 px past the pen position after the last
                                                                                                            ' numerator character.
                                                                                                            kyori = gg + 5
                                                                                                            ' motox > 0 shows that a sign was seen after the
                                                                                                            ' "√". Since gg only grows, kyori is then past
                                                                                                            ' motox.
                                                                                                            If kyori > motox And motox > 0 Then
                                                                                                                g.DrawLine(pen1b, x1, yy - 11, motox, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, x1, yy - 11, kyori, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' The denominator loop mirrors the one in the
                                                                                                        ' shorter-numerator layout, but adds treamhanbun and
                                                                                                        ' kcx to every x, including the overlines drawn for
                                                                                                        ' "ß" and "á".
                                                                                                        For a = 0 To kt2.Length - 1
                                                                                                            If kt2.Substring(a, 1) >= "a" And kt2.Substring(a, 1) <= "z" Then
                                                                                                                g.DrawString(kt2.Substring(a, 1), fntcc, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If kt2.Substring(a, 1) = "^" Then
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 12 + 2)
                                                                                                                ElseIf kt2.Substring(a, 1) = "~" Then
                                                                                                                    g.DrawString("3", fntt, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If kt2.Substring(a, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 8)
                                                                                                                        r3 = True
                                                                                                                        g.DrawLine(pen1b, xx + x + 15 + treamhanbun + kcx + 15 * (a + 1), 25 + yy - 9, xx + x + 15 + treamhanbun + kcx + 15 * (a + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If kt2.Substring(a, 1) = "á" Then
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 8)
                                                                                                                            r3 = True

                                                                                                                            g.DrawLine(pen1b, xx + x + 15 + treamhanbun + kcx + 15 * (a + 1), 25 + yy - 9, xx + x + 15 + treamhanbun + kcx + 15 * (a + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If r3 = False Then
                                                                                                                                g.DrawString(kt2.Substring(a, 1), fnt, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(kt2.Substring(a, 1), fnt, Brushes.Black, xx + x + 5 + treamhanbun + kcx + 15 * a, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The bar is 14 px per numerator character plus 5,
                                                                                                        ' then widened by 7 and ken. Example: "12" without
                                                                                                        ' "√" gives kt3 = 33, a bar from xx + x + 5 to xx +
                                                                                                        ' x + 40, and an advance of 40 px.
                                                                                                        kt3 = (kt.ToString.Length * 14) + 5
                                                                                                        ' With ken = 6, the bar grows by 6 px. Example: "√3"
                                                                                                        ' gives kt3 = 33 and a bar ending at xx + x + 46.
                                                                                                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + kt3 + 7 + ken, 25 + yy - 12)
                                                                                                        ' The net advance is kt3 + 7 + ken. Example: "√3"
                                                                                                        ' over "2" advances 46 px.
                                                                                                        x = x + kt3 + 7 + 5 + ken - 5
                                                                                                        ' This layout counts the fraction as its numerator
                                                                                                        ' length plus one unit.
                                                                                                        y = y + kt.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' A character not claimed by any marker branch lands
                                                                                            ' here. It is drawn in fnt at the line height, with
                                                                                            ' no inset.
                                                                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                                                                                            ' A character whose LenB equals its length advances
                                                                                            ' 14 px and one unit. Any other advances 28 px, or
                                                                                            ' 12 px for "°", and two units.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                x = x + 14
                                                                                                y = y + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    ' "°" reaches this branch only by failing the LenB
                                                                                                    ' test, so it counts two units even though it
                                                                                                    ' advances just 12 px.
                                                                                                    x = x + 12
                                                                                                Else
                                                                                                    x = x + 28
                                                                                                End If
                                                                                                ' Example: "あ" is two Shift_JIS bytes, so it
                                                                                                ' advances 28 px and two units.
                                                                                                y = y + 2
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' y counts width units and x counts pixels. Example: with su = 20 the line wraps once
            ' y reaches 40 or x passes 540 px. The test runs after a whole item is drawn, so one
            ' item, such as a complete fraction, can overrun the limit.
            If y >= su * 2 Or x > 27 * su Then
                ' st still starts with the character just drawn, so Mid(st, 2, 1) is the next one.
                ' A following "。", "，", "," or "｡" is drawn at the end of this line so that it
                ' never starts the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current x without advancing it, because x is
                    ' reset to 0 just below.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    ' Appending a space before dropping the current character keeps st's length in
                    ' step with the loop count. The punctuation, now first, is removed at the
                    ' bottom of the loop.
                    st = st + " "
                    ' Example: with st "a。b" and the wrap firing on "a", st becomes "。b " here.
                    ' The bottom Remove then leaves "b ", so "。" is not drawn again at the start
                    ' of the next line.
                    st = st.Remove(0, 1)
                End If
                dx = x
                ' y is reset here but r3 is not, so a "Þ" or a denominator root from the previous
                ' line still lowers denominators on this one.
                y = 0
                ' The next line is zz = 40 px lower, and both x and the unit count restart at
                ' zero.
                yy = yy + zz
                ' x restarts at zero, so each wrapped line starts back at the caller's xx.
                x = 0
            End If

            ' This single Remove per pass keeps the fixed loop count and st in step. Any branch
            ' that consumes more than one character must pad st, as the span and fraction branches
            ' do.
            st = st.Remove(0, 1)
        Next
        ' bmp and g2 are disposed once, after the loop, because every bracket marker in the call
        ' reuses them.
        g2.Dispose()
        bmp.Dispose()

    End Sub
End Class
