' Builds a printable quiz sheet and its answer sheet as one bitmap and shows it in PictureBox1. On
' load the form copies question strings and mode codes from Form51 and picks a regular or bold
' font set. It then calls gyou2 many times to lay out marked-up text on img through g: the
' questions go in the upper half and the same questions with their answers go 1040 px lower. gyou2
' and gyou23 share one inline markup for fractions, roots, exponents and tall brackets, and both
' wrap lines by a width budget; gyou23 and kakko draw on img3 instead of img. Button1 prints
' PictureBox1.Image scaled into the page margins, and clicking the picture copies it to the
' clipboard.
Imports System.Drawing.Printing

Public Class Form57
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main sheet, 1310 px wide and 1940 px tall: the question sheet starts at y = 0 and the answer
    ''' sheet at y = 1040. g is the Graphics that gyou2, gkakko and Form57_Load draw through, and
    ''' img is the bitmap that Form57_Load puts into PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300 by 600 target that gyou23 and kakko draw on through g3. Form57_Load does not
    ''' place it in PictureBox1.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fonts are created once and kept for the form's lifetime. Form57_Load copies one of two
    ''' matching sets, regular or bold, into fonttype1 to fonttype4. The markup renderers also use
    ''' fnti, fnt, fntcc and fntt directly for a few tokens, and those do not follow the bold
    ''' setting.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws fraction bars, root overlines, arcs and the name-box frame; pen2b draws the 2 px
    ''' answer rules of mode 3.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1.0F)
    Dim pen2b As New Pen(Color.Black, 2.0F)
    Dim pen3b As New Pen(Color.Black, 3.0F)
    Dim pen4b As New Pen(Color.Black, 4.0F)
    Dim hpen As New Pen(Color.Black, 1.0F)
    Dim npen As New Pen(Color.Black, 1.0F)
    Dim pen1r As New Pen(Color.Red, 1.0F)
    Dim rnd As New Random
    ''' <summary>
    ''' Per-problem data copied from Form51 in Form57_Load for indices 0 to 100. moniti(1) selects
    ''' the layout mode: 1, 3 or 4, with 2 and 22 treated as 1. moniti(10) = 3 widens the mode-4
    ''' rule. mondai(0) is the instruction line and mondai(n) is question n. monkotas and monstkota
    ''' hold answer strings, looked up by question number plus fixed offsets.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Assigned in Form57_Load: fonttype1 is body text, fonttype2 small digits for exponents,
    ''' fonttype3 italic Latin letters, and fonttype4 the title. They are Nothing until Load runs,
    ''' and DrawString with a Nothing font throws, so gyou2 and gyou23 cannot draw before that
    ''' point.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS, where a half-width character takes one byte
    ''' and a full-width character two. gyou2 and gyou23 compare this count with Length to tell the
    ''' two kinds apart. For example, "a" gives 1 byte for 1 character (half width), while a
    ''' full-width kana gives 2 bytes for 1 character.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length; sRight("abc", 5) returns "abc". A negative iLength passes the test and makes
    ''' Substring start past the end, which throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger than its
    ''' length; sLeft("abc", 2) returns "ab". A negative iLength passes the test and makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Shows the printer dialog and then the page setup dialog for the same PrintDocument, and
    ''' prints only when both return OK. The dialogs and the document are disposed whichever way the
    ''' user answers.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        ' The page is drawn only in pd_PrintPage, so this handler has to be attached before Print
        ' is called.
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
        Dim pDialog As New PrintDialog
        pDialog.Document = pd
        Dim setting As New PageSetupDialog
        setting.Document = pd
        setting.EnableMetric = True
        ' PageSettings margins are in hundredths of an inch, so 150 means 1.5 inch on each side.
        ' Setting them before the setup dialog opens makes them its starting values, and
        ' EnableMetric makes the dialog show them in millimetres.
        setting.PageSettings.Margins.Top = 150
        setting.PageSettings.Margins.Bottom = 150
        setting.PageSettings.Margins.Right = 150
        setting.PageSettings.Margins.Left = 150
        If pDialog.ShowDialog() = DialogResult.OK Then
            If setting.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        setting.Dispose()
        pDialog.Dispose()
        pd.Dispose()

    End Sub
    ''' <summary>
    ''' Stretches the whole PictureBox image into the margin rectangle. The 1310 by 1940 sheet
    ''' therefore fills the printable area, and its aspect ratio is kept only when the margins
    ''' happen to match it. Setting HasMorePages to False ends the job after one page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal e As PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" glyph into a temporary white 30 by 60 bitmap and stretches it onto g3 at 30 px
    ''' wide and bai px tall. It is offset 10 px left and 13 px up from (xx, yy). For example, bai =
    ''' 120 doubles the 60 px glyph height. The local img2 and g2 hide the form fields of the same
    ''' names and are disposed before returning.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        g2.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img2, (xx - 10), (yy - 13), 30, bai)
        g2.Dispose()
        img2.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but draws the stretched brace onto the main sheet through g instead of onto
    ''' img3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        g2.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img2, (xx - 10), (yy - 13), 30, bai)
        g2.Dispose()
        img2.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one marked-up string on img through g, starting at (xx, yy). a is the pixel offset
    ''' on the current line, b counts width in half-width units, and c = 40 is the line step. Each
    ''' pass handles the first token of st and then removes one character, so st always starts at
    ''' the next unread token. A line wraps when b reaches 2*su or a exceeds 27*su px. With su = 30
    ''' that is 60 units or 810 px; with su = 15 it is 30 units or 405 px.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim w As Integer
        Dim x As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim s1 As String
        Dim s2 As String
        Dim tmp1 As String
        Dim tmp2 As String
        ' Scratch bitmap for the tall bracket tokens. A glyph drawn into this 50 by 100 image and
        ' painted at 50 by 200 comes out twice as tall, which is enough to span a stacked
        ' fraction.
        Dim bmp As New Bitmap(50, 100)
        Dim bg As Graphics = Graphics.FromImage(bmp)
        ' Set by Þ and by the ß and á root tokens in a denominator, and cleared by Ý. While it is
        ' set, plain denominator characters are drawn at yy+15 instead of yy+11, 4 px lower. It is
        ' not reset between fractions within one call.
        Dim sq As Boolean = False
        c = 40
        ' After this shift, numerators and raised digits drawn at yy - 12 land at the y the caller
        ' passed in.
        yy = yy + 12
        a = 0
        b = 0
        ' The pass count is fixed from st.Length at entry, but multi-character tokens consume
        ' their whole body in one pass. Each such branch appends spaces to st, so later passes
        ' still find a character to remove; those spaces are drawn as blank 14 px cells. Without
        ' the padding, st.Remove(0, 1) would eventually run on an empty string and throw.
        For k1 = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                sq = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                sq = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, k1) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, (xx + a), (yy - 6 + 2))
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Example: for "$ab$cd" this block leaves st as "$cd" plus padding, and the Remove
                ' at the end of the pass drops that closing $. The closing marker must exist:
                ' otherwise IndexOf returns -1 and Strings.Left throws on the negative length.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g.DrawString(s1, fnti, Brushes.Black, (xx + a + 3), (yy))
                a = a + s1.Length * 32
                b = b + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, (xx + a + 3), (yy))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, (xx + a + 3), (yy))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 35)
                bg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bmp, (xx + a + 5), yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 35)
                bg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bmp, (xx + a + 3), yy - 12, 50, 200)
                ' Closing brackets advance 12 px (14 - 5 + 3); opening brackets advance 11 px.
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 35)
                bg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bmp, (xx + a + 5), yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 35)
                bg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bmp, (xx + a + 3), yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g.DrawString("√", fnt, Brushes.Black, (xx + a + 3), (yy))
                a = a + 19
                b = b + 1
                s2 = s1
                For k4 = 1 To s1.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, k1) < "{" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype3, Brushes.Black, (xx + a), (yy - 6 + 3))
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, (xx + a), (yy))
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, (xx + a), (yy - 6 + 7))
                        a = a + 15
                        b = b + 1
                    Else
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, (xx + a), (yy - 6 + 7))
                        a = a + 23
                        b = b + 1
                    End If
                    s2 = s2.Remove(0, 1)
                Next
                ' The overline is measured back from the running offset, not from the root sign.
                ' For body "12" the digits end 49 px after the root's start, and the line runs
                ' from 27 px to 54 px, i.e. 8 px into the first digit until 5 px past the last.
                g.DrawLine(pen1b, xx + a - s1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g.DrawString(s1, fonttype1, Brushes.Black, (xx + a + 3), (yy))
                a = a + s1.Length * 16
                b = b + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g.DrawString(s1, fonttype1, Brushes.Black, (xx + a + 3), (yy))
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + s1.Length * 16
                b = b + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, (xx + a + 3), (yy - 2))
                g.DrawString("-", fonttype1, Brushes.Black, (xx + a + 3), (yy + 8))
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, (xx + a + 3), (yy))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")
                tmp1 = Strings.Left(st, e)
                ' The long padding, which includes a full-width space, keeps st longer than the
                ' remaining pass count after both parts have been cut out.
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")
                tmp2 = Strings.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                a = a + 2
                ' A numerator of 0 is drawn alone as 0. A denominator of 1 draws the numerator
                ' inline at 15 px per character. Neither case draws a bar.
                If tmp1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, (xx + a), (yy))
                    a = a + 15
                    b = b + 1
                ElseIf tmp2 = "1" Then
                    g.DrawString(tmp1, fonttype1, Brushes.Black, (xx + a), (yy))
                    a = a + tmp1.Length * 15
                    b = b + tmp1.ToString.Length
                ElseIf tmp1.ToString.Length < tmp2.ToString.Length Then
                    f = (tmp2.ToString.Length - tmp1.ToString.Length) * 7
                    h = xx + a + 5
                    i = 0
                    j = 0
                    l = 0
                    n = 0
                    m = 0
                    ' Each numerator character advances h: 17 px after √, 14 px for Æ and plain
                    ' characters, 10 px for ^. After a √, i = 6 widens the bar, n = 2 shifts the
                    ' denominator and j marks where the overline starts. In this branch w and x
                    ' also record the overline start and the number of characters it covers.
                    For k2 = 0 To tmp1.Length - 1
                        If tmp1.Substring(k2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, (h + f), (yy - 12))
                            j = h + 15 + 5
                            h = h + 15 + 2
                            i = 6
                            n = 2
                            w = h
                            ' x counts characters from the √ to the end of tmp1, and the overline
                            ' drawn after the loop is 15*x - 7 px long. For tmp1 = "√3", x = 2 and
                            ' the line is 23 px.
                            x = tmp1.Length - tmp1.IndexOf("√")
                        ElseIf tmp1.Substring(k2, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, (h + f), (yy - 14))
                            g.DrawString("-", fonttype1, Brushes.Black, (h + f), (yy - 4))
                            h = h + 14
                        ElseIf tmp1.Substring(k2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, (h + f + 4), (yy - 12))
                            h = h + 10
                        Else
                            If tmp1.Substring(k2, 1) >= "a" And tmp1.Substring(k2, 1) <= "z" Then
                                g.DrawString(tmp1.Substring(k2, 1), fonttype3, Brushes.Black, (h + f), (yy - 12 - 5 + 2))
                            Else
                                g.DrawString(tmp1.Substring(k2, 1), fonttype1, Brushes.Black, (h + f), (yy - 12))
                            End If
                            h = h + 14
                        End If
                        ' After a root, each + or - sets m to a point 5 px into that sign's cell,
                        ' and a later sign overwrites it. The longer-numerator branch ends the
                        ' overline at m.
                        If i = 6 Then
                            If tmp1.Substring(k2, 1) = "+" Or tmp1.Substring(k2, 1) = "-" Then
                                m = h + 5 - 14
                            End If
                        End If
                    Next
                    If tmp1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, w + f, yy - 11, w + f + 15 * x - 7, yy - 11)
                    End If
                    ' Denominator characters sit on a fixed 15 px grid starting at xx+a+5. Letters
                    ' use fonttype3 and ^ becomes a small 2. ß and á draw a root with a 10 px or
                    ' 25 px overline and set sq, which lowers the plain characters that follow.
                    For k3 = 0 To tmp2.Length - 1
                        If tmp2.Substring(k3, 1) >= "a" And tmp2.Substring(k3, 1) <= "z" Then
                            g.DrawString(tmp2.Substring(k3, 1), fonttype3, Brushes.Black, (xx + a + 5 + 15 * (k3)), (23 + yy - 12 - 5 + 2))
                        ElseIf tmp2.Substring(k3, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, (xx + a + 5 + 15 * k3), (23 + yy - 12 + 2))
                        ElseIf tmp2.Substring(k3, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, (xx + a + 5 + 15 * k3), (23 + yy - 8))
                            sq = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * ((k3 + 1)), 25 + yy - 9, xx + a + 15 + 15 * ((k3 + 1)) + 10, 25 + yy - 9)
                        ElseIf tmp2.Substring(k3, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, (xx + a + 5 + 15 * k3), (23 + yy - 8))
                            sq = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * ((k3 + 1)), 25 + yy - 9, xx + a + 15 + 15 * ((k3 + 1)) + 25, 25 + yy - 9)
                        Else
                            If Not (sq) Then
                                g.DrawString(tmp2.Substring(k3, 1), fonttype1, Brushes.Black, (xx + a + 5 + 15 * k3), (23 + yy - 12))
                            Else
                                g.DrawString(tmp2.Substring(k3, 1), fonttype1, Brushes.Black, (xx + a + 5 + 15 * k3), (23 + yy - 8))
                            End If

                        End If
                    Next
                    ' The bar is 13 px per denominator character plus 5, drawn from xx+a+5 to
                    ' xx+a+d+13. For a two-character denominator d = 31, so the bar is 39 px and
                    ' the cursor then moves 43 px. The unit count grows by the denominator length
                    ' plus 1.
                    d = tmp2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + d + 13, 25 + yy - 12)
                    a = a + d + 7 + 5
                    b = b + tmp2.ToString.Length + 1
                Else
                    f = (tmp1.ToString.Length - tmp2.ToString.Length) * 7
                    h = xx + a + 5
                    i = 0
                    j = 0
                    l = 0
                    n = 0
                    m = 0
                    For k2 = 0 To tmp1.Length - 1
                        If tmp1.Substring(k2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, h, (yy - 12))
                            j = h + 15 + 5
                            h = h + 15 + 2
                            i = 6
                            n = 2
                        ElseIf tmp1.Substring(k2, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, h, (yy - 14))
                            g.DrawString("-", fonttype1, Brushes.Black, h, (yy - 4))
                            h = h + 14
                        ElseIf tmp1.Substring(k2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, (h + 4), (yy - 12))
                            h = h + 10
                        Else
                            If tmp1.Substring(k2, 1) >= "a" And tmp1.Substring(k2, 1) <= "z" Then
                                g.DrawString(tmp1.Substring(k2, 1), fonttype3, Brushes.Black, h, (yy - 12 - 5))
                            Else
                                g.DrawString(tmp1.Substring(k2, 1), fonttype1, Brushes.Black, h, (yy - 12))
                            End If
                            h = h + 14
                        End If
                        If i = 6 Then
                            If tmp1.Substring(k2, 1) = "+" Or tmp1.Substring(k2, 1) = "-" Then
                                m = h + 5 - 14
                            End If
                        End If
                    Next
                    ' With a root, the overline runs from j, 3 px into the cell after the root
                    ' sign, to l, 5 px past the numerator's end. It stops at m instead when a + or
                    ' - followed the root.
                    If i = 6 Then
                        l = h + 5
                        If l > m And m > 0 Then
                            g.DrawLine(pen1b, j, yy - 11, m, yy - 11)
                        Else
                            g.DrawLine(pen1b, j, yy - 11, l, yy - 11)
                        End If
                    End If
                    For k3 = 0 To tmp2.Length - 1
                        If tmp2.Substring(k3, 1) >= "a" And tmp2.Substring(k3, 1) <= "z" Then
                            g.DrawString(tmp2.Substring(k3, 1), fonttype3, Brushes.Black, (xx + a + 5 + f + n + 15 * (k3)), (23 + yy - 12 - 5 + 2))
                        ElseIf tmp2.Substring(k3, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, (xx + a + 5 + f + n + 15 * k3), (23 + yy - 12 + 2))
                        ElseIf tmp2.Substring(k3, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, (xx + a + 5 + f + n + 15 * k3), (23 + yy - 8))
                            sq = True
                            g.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (k3 + 1), 25 + yy - 9, xx + a + 15 + f + n + 15 * (k3 + 1) + 10, 25 + yy - 9)
                        ElseIf tmp2.Substring(k3, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, (xx + a + 5 + f + n + 15 * k3), (23 + yy - 8))
                            sq = True
                            g.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (k3 + 1), 25 + yy - 9, xx + a + 15 + f + n + 15 * (k3 + 1) + 25, 25 + yy - 9)
                        Else
                            If Not (sq) Then
                                g.DrawString(tmp2.Substring(k3, 1), fonttype1, Brushes.Black, (xx + a + 5 + f + n + 15 * k3), (23 + yy - 12))
                            Else
                                g.DrawString(tmp2.Substring(k3, 1), fonttype1, Brushes.Black, (xx + a + 5 + f + n + 15 * k3), (23 + yy - 8))
                            End If

                        End If
                    Next
                    ' The bar length comes from the numerator: 14 px per character plus 5, plus i
                    ' when there is a root. For #√3/2#, d = 33, the bar runs from xx+a+5 to
                    ' xx+a+46, and a advances 33 + 7 + 5 + 6 - 5 = 46 px.
                    d = tmp1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + d + 7 + i, 25 + yy - 12)
                    a = a + d + 7 + 5 + i - 5
                    b = b + tmp1.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in fonttype1, and LenB decides its width.
                ' Half-width characters advance 14 px and count one unit. Full-width characters
                ' advance 28 px and count two units, except °, which is double-byte but advances
                ' only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, (xx + a), (yy))
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If
                    b = b + 2
                End If
            End If
            ' Wrap check, run after every token. If the next character, Mid(st, 2, 1), is 。 ， , or
            ' ｡, it is drawn at the end of the current line and dropped, so the next line does not
            ' begin with it; one appended space keeps the length unchanged. The cursor then
            ' returns to xx and moves 40 px down.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, (xx + a), (yy))
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            ' Consumes the character handled in this pass. For multi-character tokens this is the
            ' closing marker.
            st = st.Remove(0, 1)

        Next
        bg.Dispose()
        bmp.Dispose()

    End Sub

    ''' <summary>
    ''' Takes the same markup as gyou2 and draws on img3 through g3. There is no
    ''' "Þ"/"Ý" branch.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim s1 As String
        Dim s2 As String
        Dim tmp1 As String
        Dim tmp2 As String
        ' Scratch bitmap for the tall brackets. Here its full 50 by 100 area is cleared to white
        ' before each glyph.
        Dim bmp As New Bitmap(50, 100)
        Dim bg As Graphics = Graphics.FromImage(bmp)
        ' The line step, wrap rule and cursor bookkeeping are the same as in gyou2: a in pixels, b
        ' in half-width units, c = 40.
        c = 40
        yy = yy + 12
        a = 0
        b = 0
        For k1 = 1 To st.Length
            ' Letters are tested by the range a to z directly, then drawn in fonttype3 with the
            ' same 22 px and 15 px widths as in gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, (xx + a), (yy - 6 + 2))
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $text$ works as in gyou2: italic fnti, 32 px per character, with padding so the
                ' fixed pass count is not exceeded.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g3.DrawString(s1, fnti, Brushes.Black, (xx + a + 3), (yy))
                a = a + s1.Length * 32
                b = b + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, (xx + a + 3), (yy))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, (xx + a + 3), (yy))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                bg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, (xx + a + 5), yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                bg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, (xx + a + 3), yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                bg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, (xx + a + 5), yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                bg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                bg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, (xx + a + 3), yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g3.DrawString("√", fnt, Brushes.Black, (xx + a + 3), (yy))
                a = a + 19
                b = b + 1
                s2 = s1
                For k4 = 1 To s1.Length
                    ' Inside a root body, letters are drawn in fntcc and other characters in fnt,
                    ' not in the selected fonttype fonts, so the bold choice from Form51 does not
                    ' reach them here.
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, k1) < "{" Then
                        g3.DrawString(Strings.Left(s2, 1), fntcc, Brushes.Black, (xx + a), (yy - 6 + 3))
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, (xx + a), (yy))
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, (xx + a), (yy - 6 + 7))
                        a = a + 15
                        b = b + 1
                    Else
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, (xx + a), (yy - 6 + 7))
                        a = a + 23
                        b = b + 1
                    End If
                    s2 = s2.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + a - s1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g3.DrawString(s1, fonttype1, Brushes.Black, (xx + a + 3), (yy))
                a = a + s1.Length * 16
                b = b + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' The arc widths (24 px for two characters, 36 px otherwise) and the 16 px per
                ' character advance are the same as in gyou2.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                s1 = Strings.Left(st, e)
                tmp1 = ""
                For k = 1 To s1.Length + 2
                    tmp1 = tmp1 + " "
                Next
                st = st.Remove(0, e) + tmp1
                g3.DrawString(s1, fonttype1, Brushes.Black, (xx + a + 3), (yy))
                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + s1.Length * 16
                b = b + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, (xx + a + 3), (yy - 2))
                g3.DrawString("-", fonttype1, Brushes.Black, (xx + a + 3), (yy + 8))
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, (xx + a + 3), (yy))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, (xx + a + 3), (yy - 12))
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fractions are split and padded exactly as in gyou2: tmp1 before /, tmp2 before
                ' the closing #.
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")
                tmp1 = Strings.Left(st, e)
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")
                tmp2 = Strings.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                a = a + 2
                If tmp1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, (xx + a), (yy))
                    a = a + 15
                    b = b + 1
                ElseIf tmp2 = "1" Then
                    g3.DrawString(tmp1, fonttype1, Brushes.Black, (xx + a), (yy))
                    a = a + tmp1.Length * 15
                    b = b + tmp1.ToString.Length
                ElseIf tmp1.ToString.Length < tmp2.ToString.Length Then
                    f = (tmp2.ToString.Length - tmp1.ToString.Length) * 7
                    h = xx + a + 5
                    i = 0
                    j = 0
                    l = 0
                    n = 0
                    m = 0
                    For k2 = 0 To tmp1.Length - 1
                        ' The overline over a root in a shorter numerator is drawn here at once,
                        ' rather than after the loop. It starts just after the root sign and spans
                        ' 15 px per remaining character less 7; for "√3" that is 23 px.
                        If tmp1.Substring(k2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, (h + f), (yy - 12))
                            j = h + 15 + 5
                            h = h + 15 + 2
                            g3.DrawLine(pen1b, (h + f), (yy - 11), (h + f + 15 * (tmp1.Length - k2) - 7), (yy - 11))
                            i = 6
                            n = 2
                        ElseIf tmp1.Substring(k2, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, (h + f), (yy - 14))
                            g3.DrawString("-", fonttype1, Brushes.Black, (h + f), (yy - 4))
                            h = h + 14
                        ElseIf tmp1.Substring(k2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, (h + f + 4), (yy - 12))
                            h = h + 10
                        Else
                            If tmp1.Substring(k2, 1) >= "a" And tmp1.Substring(k2, 1) <= "z" Then
                                g3.DrawString(tmp1.Substring(k2, 1), fonttype3, Brushes.Black, (h + f), (yy - 12 - 5 + 2))
                            Else
                                g3.DrawString(tmp1.Substring(k2, 1), fonttype1, Brushes.Black, (h + f), (yy - 12))
                            End If
                            h = h + 14
                        End If
                        If i = 6 Then
                            If tmp1.Substring(k2, 1) = "+" Or tmp1.Substring(k2, 1) = "-" Then
                                m = h + 5 - 14
                            End If
                        End If
                    Next
                    ' Denominators here treat only a to z specially; ^, ß and á are drawn as plain
                    ' characters, and sq is never set.
                    For k3 = 0 To tmp2.Length - 1
                        If tmp2.Substring(k3, 1) >= "a" And tmp2.Substring(k3, 1) <= "z" Then
                            g3.DrawString(tmp2.Substring(k3, 1), fonttype3, Brushes.Black, (xx + a + 5 + 15 * (k3)), (23 + yy - 12 - 5 + 2))
                        Else

                            g3.DrawString(tmp2.Substring(k3, 1), fonttype1, Brushes.Black, (xx + a + 5 + 15 * k3), (23 + yy - 12))
                        End If
                    Next
                    ' Bar and advance are the same as in gyou2's shorter-numerator case: 13 px per
                    ' denominator character plus 5.
                    d = tmp2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + d + 13, 25 + yy - 12)
                    a = a + d + 7 + 5
                    b = b + tmp2.ToString.Length + 1
                Else
                    f = (tmp1.ToString.Length - tmp2.ToString.Length) * 7
                    h = xx + a + 5
                    i = 0
                    j = 0
                    l = 0
                    n = 0
                    m = 0
                    For k2 = 0 To tmp1.Length - 1
                        If tmp1.Substring(k2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, h, (yy - 12))
                            j = h + 15 + 5
                            h = h + 15 + 2
                            i = 6
                            n = 2

                        ElseIf tmp1.Substring(k2, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, h, (yy - 14))
                            g3.DrawString("-", fonttype1, Brushes.Black, h, (yy - 4))
                            h = h + 14
                        ElseIf tmp1.Substring(k2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, (h + 4), (yy - 12))
                            h = h + 10
                        Else
                            If tmp1.Substring(k2, 1) >= "a" And tmp1.Substring(k2, 1) <= "z" Then
                                g3.DrawString(tmp1.Substring(k2, 1), fonttype3, Brushes.Black, h, (yy - 12 - 5 + 2))
                            Else
                                g3.DrawString(tmp1.Substring(k2, 1), fonttype1, Brushes.Black, h, (yy - 12))
                            End If
                            h = h + 14
                        End If
                        If i = 6 Then
                            If tmp1.Substring(k2, 1) = "+" Or tmp1.Substring(k2, 1) = "-" Then
                                m = h + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline logic matches gyou2: from j to the numerator end, or to the
                    ' point before a trailing + or -.
                    If i = 6 Then
                        l = h + 5
                        If l > m And m > 0 Then
                            g3.DrawLine(pen1b, j, yy - 11, m, yy - 11)
                        Else
                            g3.DrawLine(pen1b, j, yy - 11, l, yy - 11)
                        End If
                    End If
                    For k3 = 0 To tmp2.Length - 1
                        If tmp2.Substring(k3, 1) >= "a" And tmp2.Substring(k3, 1) <= "z" Then
                            g3.DrawString(tmp2.Substring(k3, 1), fonttype3, Brushes.Black, (xx + a + 5 + f + n + 15 * (k3)), (23 + yy - 12 - 5 + 2))
                        Else
                            g3.DrawString(tmp2.Substring(k3, 1), fonttype1, Brushes.Black, (xx + a + 5 + f + n + 15 * (k3)), (23 + yy - 12))

                        End If
                    Next
                    d = tmp1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + d + 7 + i, 25 + yy - 12)
                    a = a + d + 7 + 5 + i - 5
                    b = b + tmp1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, (xx + a), (yy))
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If
                    b = b + 2
                End If
            End If
            ' Same wrap rule and punctuation handling as gyou2, drawn through g3.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, (xx + a), (yy))
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            st = st.Remove(0, 1)

        Next
        bg.Dispose()
        bmp.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the sheet once when the form loads. Form51 must already hold the data, because every
    ''' value here is read from its controls and public arrays.
    ''' </summary>
    Private Sub Form57_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim j As Integer
        Dim k, t, u(4) As Integer
        Dim a, b, pos, k3 As Integer
        Dim tmp1, tmp2, tmp3, s1 As String
        ' RadioButton1 selects the bold font set; otherwise the regular set is used.
        If My.Forms.Form51.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2

        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        ' Only indices 0 to 100 are copied. mondai has room for 121 entries, so entries 101 to 120
        ' stay Nothing.
        For k = 0 To 100
            mondai(k) = My.Forms.Form51.mondai(k)
            moniti(k) = My.Forms.Form51.moniti(k)
            monstkota(k) = My.Forms.Form51.monstkota(k)
            monkotas(k) = My.Forms.Form51.monkotas(k)
        Next
        ' u(1) to u(4) are the question numbers entered in Form51. The text is converted to
        ' Integer implicitly, so a non-numeric entry throws InvalidCastException. Each number
        ' indexes mondai and, with offsets, monstkota and monkotas.
        u(1) = My.Forms.Form51.TextBox3.Text
        u(2) = My.Forms.Form51.TextBox4.Text
        u(3) = My.Forms.Form51.TextBox5.Text
        u(4) = My.Forms.Form51.TextBox6.Text
        ' A new Bitmap starts fully transparent, so the whole sheet is painted white first.
        g.FillRectangle(System.Drawing.Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 draws the fixed prefix 小テスト followed by TextBox1 at x = 190. Otherwise
        ' TextBox2 is drawn at x = 100.
        If My.Forms.Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + My.Forms.Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(My.Forms.Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the grade, class, number and name field inside a 550 by 60 frame at
        ' the top right.
        If My.Forms.Form51.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' t = 1040 is the vertical offset of the answer half: the answer layout repeats the
        ' question layout shifted down by t. j is the indent of answer lines under each question.
        t = 1040
        j = 70
        If My.Forms.Form51.RadioButton40.Checked = True Then
            ' The answer title repeats the question title with 解答 appended.
            g.DrawString("小テスト" + My.Forms.Form51.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + t)
        Else
            g.DrawString(My.Forms.Form51.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + t)
        End If
        If My.Forms.Form51.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + t)
            g.DrawRectangle(pen1b, 740, 30 + t, 550, 60)
        End If
        ' Modes 2 and 22 are drawn with the mode-1 layout.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' Mode 1 question half: mondai(0) is the instruction at y = 90, then four questions go in
        ' a 2 by 2 grid, odd k at x = 0 and even k at x = 650. For k = 1 to 4 the y values come
        ' out as 180, 180, 560, 560, so questions 1 and 2 share a row and 3 and 4 share the next.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            k = 1
            Do
                If k Mod 2 = 0 Then
                    ' StrConv with 8 (wide) turns the number into full-width digits for the label.
                    gyou2(650, 190 * k - 200, "(" + StrConv(k.ToString, 8) + ")  " + mondai(u(k)), 30)
                Else
                    gyou2(0, 190 * k + 190 - 200, "(" + StrConv(k.ToString, 8) + ")  " + mondai(u(k)), 30)
                End If
                k = k + 1
            Loop Until k > 4
        End If
        ' Mode 1 answer half: the same grid shifted by t and wrapped at su = 35. Under each
        ' question come up to three answer lines, prefixed with =, from monstkota at u(k), u(k)+10
        ' and u(k)+20. They are placed 50, 100 and 150 px below the question and indented by j =
        ' 70. Empty strings are skipped, and u(k) must be at most 80 so u(k)+20 stays inside the
        ' array.
        If moniti(1) = 1 Then
            gyou2(0, 90 + t, mondai(0), 20)
            k = 1
            Do
                If k Mod 2 = 0 Then

                    gyou2(650, 190 * k + t - 200, "(" + StrConv(k.ToString, 8) + ")  " + mondai(u(k)), 35)

                    If monstkota(u(k)) <> "" Then
                        gyou2(j + 650, ((190 * k) + t - 200) + 50, "=" + monstkota(u(k)), 35)
                    End If
                    If monstkota(u(k) + 10) <> "" Then
                        gyou2(j + 650, ((190 * k) + t + 50 - 200) + 50, "=" + monstkota(u(k) + 10), 35)
                    End If
                    If monstkota(u(k) + 20) <> "" Then
                        gyou2(j + 650, ((190 * k) + t + 100 - 200) + 50, "=" + monstkota(u(k) + 20), 35)
                    End If
                Else

                    gyou2(0, 190 * k + 190 + t - 200, "(" + StrConv(k.ToString, 8) + ")  " + mondai(u(k)), 35)
                    If monstkota(u(k)) <> "" Then
                        gyou2(j, ((190 * k) + 190 + t - 200) + 50, "=" + monstkota(u(k)), 35)
                    End If
                    If monstkota(u(k) + 10) <> "" Then
                        gyou2(j, ((190 * k) + 190 + t + 50 - 200) + 50, "=" + monstkota(u(k) + 10), 35)
                    End If
                    If monstkota(u(k) + 20) <> "" Then
                        gyou2(j, ((190 * k) + 190 + t + 100 - 200) + 50, "=" + monstkota(u(k) + 20), 35)
                    End If

                End If
                k = k + 1
            Loop Until k > 4
        End If
        ' Mode 3 uses the same question half as mode 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            k = 1
            Do
                If k Mod 2 = 0 Then
                    gyou2(650, 190 * k - 200, "(" + StrConv(k.ToString, 8) + ")  " + mondai(u(k)), 30)
                Else
                    gyou2(0, 190 * k + 190 - 200, "(" + StrConv(k.ToString, 8) + ")  " + mondai(u(k)), 30)
                End If
                k = k + 1
            Loop Until k > 4
        End If
        ' Mode 3 answer half, with j = 300: monkotas(u(k)) is drawn at x + 400, followed by
        ' monstkota entries at offsets 40 to 80 stacked 30 px apart at staggered indents. Three 2
        ' px rules are drawn 40, 100 and 160 px below the row top. The answer = monkotas(u(k))
        ' goes 50 px below the question at x + 70. The offsets reach u(k)+80, so u(k) may be at
        ' most 20.
        If moniti(1) = 3 Then
            j = 300
            k = 1
            Do
                If k Mod 2 = 0 Then

                    gyou2(650, 190 * k + t - 200, "(" + StrConv(k.ToString, 8) + ")" + mondai(u(k)), 35)

                    gyou2(j + 650 + 100, 190 * k + t - 200, monkotas(u(k)), 35)
                    gyou2(j + 650 + 43, 190 * k + t - 200 + 30, monstkota(u(k) + 40), 35)
                    gyou2(j + 650 + 100, 190 * k + t - 200 + 60, monstkota(u(k) + 50), 35)

                    gyou2(j + 650 + 150, 190 * k + t - 200 + 90, monstkota(u(k) + 60), 35)

                    gyou2(j + 650 + 150, 190 * k + t - 200 + 120, monstkota(u(k) + 70), 35)

                    gyou2(j + 650 + 210, 190 * k + t - 200 + 150, monstkota(u(k) + 80), 35)
                    gyou2(j + 650 + 210, 190 * k + t - 200 + 180, monstkota(u(k) + 80), 35)
                    g.DrawLine(pen2b, j + 650 + 100 - 9, ((190 * k) + t - 200) + 40, j + 650 + 300, ((190 * k) + t - 200) + 40)
                    g.DrawLine(pen2b, j + 650 + 100 - 7, ((190 * k) + t - 200) + 100, j + 650 + 300, ((190 * k) + t - 200) + 100)
                    g.DrawLine(pen2b, j + 650 + 100 + 50, ((190 * k) + t - 200) + 160, j + 650 + 300, ((190 * k) + t - 200) + 160)
                    gyou2(720, ((190 * k) + t - 200) + 50, "=" + monkotas(u(k)), 35)

                Else

                    gyou2(0, 190 * k + 190 + t - 200, "(" + StrConv(k.ToString, 8) + ")" + mondai(u(k)), 35)
                    gyou2(j + 100, ((190 * k) + 190 + t - 200), monkotas(u(k)), 35)
                    gyou2(j + 43, ((190 * k) + 190 + t - 200) + 30, monstkota(u(k) + 40), 35)
                    gyou2(j + 100, ((190 * k) + 190 + t - 200) + 60, monstkota(u(k) + 50), 35)

                    gyou2(j + 150, ((190 * k) + 190 + t - 200) + 90, monstkota(u(k) + 60), 35)

                    gyou2(j + 150, ((190 * k) + 190 + t - 200) + 120, monstkota(u(k) + 70), 35)
                    gyou2(j + 210, ((190 * k) + 190 + t - 200) + 150, monstkota(u(k) + 80), 35)
                    gyou2(j + 210, ((190 * k) + 190 + t - 200) + 180, monstkota(u(k) + 80), 35)
                    g.DrawLine(pen2b, j + 100 - 9, ((190 * k) + 190 + t - 200) + 40, j + 300, ((190 * k) + 190 + t - 200) + 40)
                    g.DrawLine(pen2b, j + 100 - 9, ((190 * k) + 190 + t - 200) + 100, j + 300, ((190 * k) + 190 + t - 200) + 100)
                    g.DrawLine(pen2b, j + 100 + 50, ((190 * k) + 190 + t - 200) + 160, j + 300, ((190 * k) + 190 + t - 200) + 160)
                    gyou2(70, ((190 * k) + 190 + t - 200) + 50, "=" + monkotas(u(k)), 35)
                End If
                k = k + 1
            Loop Until k > 4
        End If
        ' a and b are reused as the vertical and horizontal offsets of the mode-4 grid; a = 0 for
        ' the question half.
        a = 0
        b = 0
        ' k3 lengthens the mode-4 rule by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            k3 = 30
        Else
            k3 = 0
        End If
        ' Mode 4: each question string is split at its first two backslashes. "x\y\z" gives tmp1 =
        ' "x", tmp2 = "y" and tmp3 = "z", and any later backslashes stay in tmp3. The string needs
        ' at least two backslashes, otherwise IndexOf returns -1 and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            k = 1
            Do
                tmp1 = ""
                tmp2 = ""
                tmp3 = ""
                s1 = mondai(u(k))
                pos = s1.IndexOf("\")
                tmp1 = s1.Substring(0, pos)
                s1 = s1.Substring(pos + 1)
                pos = s1.IndexOf("\")
                tmp2 = s1.Substring(0, pos)
                tmp3 = s1.Substring(pos + 1)
                If k Mod 2 = 0 Then
                    ' tmp1 goes on the top line at x + 140, tmp2 30 px lower at x + 100, and tmp3
                    ' beside it at x + 140. All three wrap at su = 15.
                    gyou2(650 + b, 190 * k + a - 200, "(" + StrConv(k.ToString, 8) + ")", 35)
                    gyou2(650 + b + 100, 190 * k + a - 200 + 30, tmp2, 15)
                    gyou2(650 + b + 100 + 40, 190 * k + a - 200, tmp1, 15)
                    gyou2(650 + b + 100 + 40, 190 * k + a - 200 + 30, tmp3, 15)
                    ' The rule sits 72 px below the question top and runs from x + 100 for 180 +
                    ' k3 px.
                    g.DrawLine(pen1b, 650 + b + 100, (190 * k) + a - 200 + 72, 650 + b + 100 + 180 + k3, (190 * k) + a - 200 + 72)

                Else
                    gyou2(0 + b, 190 * k + 190 + a - 200, "(" + StrConv(k.ToString, 8) + ")", 35)

                    gyou2(100 + b, 190 * k + 190 - 200 + a + 30, tmp2, 15)
                    gyou2(100 + b + 40, 190 * k + 190 - 200 + a, tmp1, 15)

                    gyou2(100 + b + 40, 190 * k + 190 - 200 + a + 30, tmp3, 15)
                    g.DrawLine(pen1b, 100 + b, (190 * k) + a + 190 - 200 + 72, 100 + b + 180 + k3, (190 * k) + a + 190 - 200 + 72)

                End If
                k = k + 1
            Loop Until k > 4
        End If
        ' The answer half of mode 4 repeats the same drawing moved down by a = 1040, equal to t.
        a = 1040
        b = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + a, mondai(0), 20)
            k = 1
            Do
                tmp1 = ""
                tmp2 = ""
                tmp3 = ""
                s1 = mondai(u(k))
                pos = s1.IndexOf("\")
                tmp1 = s1.Substring(0, pos)
                s1 = s1.Substring(pos + 1)
                pos = s1.IndexOf("\")
                tmp2 = s1.Substring(0, pos)
                tmp3 = s1.Substring(pos + 1)
                If k Mod 2 = 0 Then
                    gyou2(650 + b, 190 * k + a - 200, "(" + StrConv(k.ToString, 8) + ")", 35)
                    gyou2(650 + b + 100, 190 * k + a - 200 + 30, tmp2, 15)
                    gyou2(650 + b + 100 + 40, 190 * k + a - 200, tmp1, 15)
                    gyou2(650 + b + 100 + 40, 190 * k + a - 200 + 30, tmp3, 15)
                    g.DrawLine(pen1b, 650 + b + 100, (190 * k) + a - 200 + 72, 650 + b + 100 + 180 + k3, (190 * k) + a - 200 + 72)
                    ' The answer monkotas(u(k)) goes 60 px below the question top, aligned with
                    ' tmp1 at x + 140.
                    gyou2(650 + b + 100 + 40, 190 * k + a - 200 + 60, monkotas(u(k)), 15)

                Else
                    gyou2(0 + b, 190 * k + 190 + a - 200, "(" + StrConv(k.ToString, 8) + ")", 35)
                    gyou2(100 + b, 190 * k + 190 - 200 + a + 30, tmp2, 15)
                    gyou2(100 + b + 40, 190 * k + 190 - 200 + a, tmp1, 15)
                    gyou2(100 + b + 40, 190 * k + 190 - 200 + a + 30, tmp3, 15)
                    g.DrawLine(pen1b, 100 + b, (190 * k) + a + 190 - 200 + 72, 100 + b + 180 + k3, (190 * k) + a + 190 - 200 + 72)
                    gyou2(100 + b + 40, 190 * k + a + 190 - 200 + 60, monkotas(u(k)), 15)
                End If
                k = k + 1
            Loop Until k > 4
        End If

        ' Assigns img itself, so printing and clipboard copies read this same bitmap.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the current picture on the clipboard. Passing True to
    ''' SetDataObject keeps the data available after the application exits. If no image is set
    ''' nothing is copied, but the completion message is still shown.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim r As DialogResult =
MessageBox.Show("クリックボードにコピーしますか？", "",
MessageBoxButtons.YesNo,
MessageBoxIcon.Information)
        If r = DialogResult.Yes Then

            With Me.PictureBox1

                If Not .Image Is Nothing Then
                    System.Windows.Forms.Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub
End Class
