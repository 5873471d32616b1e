' Builds a worksheet image from item data held by Form21 and shows it in PictureBox1. On load it
' copies that form's arrays and options, fills the top half of a 1310×1950 bitmap with a title and
' ten numbered items in two columns, and repeats them 1040px lower with answers added. Each text
' item goes through gyou2, which reads marker characters in the string as fractions, roots,
' exponents, tall brackets and inline runs, and wraps long lines. gyou23 applies the same markup
' to the smaller img3 bitmap, and kakko and gkakko paint a stretched brace. Button1 prints the
' shown image scaled to the page margins, and clicking the picture copies it to the clipboard. The
' fonttype fields are Nothing until Form22_Load sets them, so that selection must run before gyou2
' or gyou23 draws any text.
Imports System.Drawing.Printing

Public Class Form22
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1950)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Page bitmap for the whole sheet. Items are drawn in the top part and the answer copy starts
    ''' at y = 1040. Form22_Load passes this object, not a copy, to PictureBox1.Image, and printing
    ''' and clipboard copying both read it from there.
    ''' </summary>
    Dim img As New Bitmap(1310, 1950)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller drawing surface that gyou23 draws on. kakko also draws here, through Me.g3, because
    ''' its own local g3 hides this field.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Form22_Load copies either the bold or the regular member of each pair into
    ''' fonttype1..fonttype4, which the renderers then use.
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
    ''' pen1b draws fraction bars, root overlines, arcs and the name frame. pen2b draws the heavier
    ''' rules in layout mode 3.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Layout options copied from Form21. moniti(1) picks one of the four item layouts, and
    ''' moniti(10) shifts the answer column and lengthens the mode-4 bars.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Per-item value (index 1..10), used as a lead line in mode 3 and as the "=" line and the
    ''' mode-4 answer.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Index 0 holds the heading line, and 1..10 hold the items. The array is sized to 120, but
    ''' Form22_Load fills only 0..100.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer lines per item i. Modes 1 and 2 read i, i+10 and i+20. Mode 3 reads i+40 through
    ''' i+70.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' fonttype1 is for body text, fonttype2 for small exponent digits, fonttype3 for lowercase
    ''' Latin letters and fonttype4 for the title.
    ''' </summary>
    Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font
    ''' <summary>
    ''' Returns the Shift_JIS byte count. The renderers compare it with the character count to tell
    ''' a one-byte character (1 = 1) from a two-byte one, such as a full-width kana that counts 2
    ''' bytes, and use that to pick the advance width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer. For
    ''' example, sRight("abcde", 2) gives "de" and sRight("abc", 5) gives "abc". A negative iLength
    ''' makes the start index pass the end, and Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    '文字列を左から指定した長さ取り出す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function

    ''' <summary>
    ''' Prints the current picture. The print dialog comes first, then page setup, and the job runs
    ''' only when both return OK. Cancelling either one skips printing, but the three objects are
    ''' disposed in every case.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'ここから印刷
        Dim docprint As New System.Drawing.Printing.PrintDocument
        ' pd_PrintPage is attached before any dialog opens, so Print() raises it for the single
        ' page.
        AddHandler docprint.PrintPage, AddressOf pd_PrintPage
        Dim dlgPrint As New PrintDialog
        dlgPrint.Document = docprint
        Dim dlgMySetup As New PageSetupDialog
        dlgMySetup.Document = docprint
        ' Margins are stored in hundredths of an inch, so 150 is one and a half inches on each
        ' side. EnableMetric lets the setup dialog show them in millimetres.
        dlgMySetup.EnableMetric = True
        dlgMySetup.PageSettings.Margins.Top = 150
        dlgMySetup.PageSettings.Margins.Bottom = 150
        dlgMySetup.PageSettings.Margins.Right = 150
        dlgMySetup.PageSettings.Margins.Left = 150

        If dlgPrint.ShowDialog = DialogResult.OK Then
            If dlgMySetup.ShowDialog = DialogResult.OK Then
                docprint.Print()
            End If
        End If
        dlgMySetup.Dispose()
        dlgPrint.Dispose()
        docprint.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the whole sheet into the margin rectangle. DrawImage stretches the 1310×1950 image to
    ''' that rectangle's width and height separately, so its aspect ratio follows the page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim Rect As System.Drawing.Rectangle
        Rect = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, Rect)
        ' Setting this to False ends the job after one page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" into a white 30×60 scratch bitmap, then stretches it onto img3 (via Me.g3) at
    ''' (xx - 10, yy - 13), 30 wide and bai tall. A larger bai gives a taller brace. The white fill
    ''' covers whatever lay under that area.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)

        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        Me.g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace as kakko, but the result goes onto the page bitmap img through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)

        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st on img from (xx, yy), handling one leading character per pass and wrapping when the
    ''' line fills. xs is the x offset from xx, gg counts half-width units on the line, and ho is
    ''' the 40px line pitch. Markers open inline constructs, and $…$, &amp;…&amp;, @…@, ¢…¢ and
    ''' #num/den# each consume their whole span in one pass. A 50×100 scratch bitmap holds the tall
    ''' brackets.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        Dim xs As Integer
        Dim xss As Integer
        Dim gg As Integer
        Dim lx As Integer
        Dim hx As Integer
        Dim bx As Integer
        Dim ho As Integer
        Dim cx As Integer
        Dim ee As Integer
        Dim fx As Integer
        Dim kx As Integer
        Dim jx As Integer
        Dim nx As Integer
        Dim ux As Integer
        Dim s11 As String
        Dim s12 As String
        Dim null As String
        Dim su75 As String
        ' Set by "Þ" and cleared by "Ý". While it is True, plain characters in a fraction's
        ' denominator sit 4px lower. A "ß" or "á" root in a denominator also sets it, and it then
        ' stays set for the rest of the call.
        Dim jval As Boolean
        jval = False
        ho = 40
        yy = 12 + yy
        xs = 0
        gg = 0
        ' The loop count is fixed from the starting length of st. Each span handler pads st with
        ' spaces, so a character is always left for the Remove at the end of the pass. The padding
        ' is drawn as blank advances.
        For i As Integer = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                jval = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                jval = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xs, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xs = xs + 22
                Else
                    xs = xs + 15
                End If
                gg = gg + 1
            Else
                ' Inline run between "$" marks, drawn in the italic body font. It advances 32px
                ' per character. For example, "$ab$" draws "ab" and moves xs on by 64 and gg by 2.
                If Strings.Left(st, 1) = "$" Then
                    ' Drops the opening "$" and pads three spaces, then cuts the run out up to the
                    ' closing "$". That mark stays at the front, so the Remove at the end of this
                    ' pass discards it.
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("$")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    ' Trims off the run and pads su75.Length + 2 spaces, so st stays long enough
                    ' for the loop's remaining passes.
                    st = st.Remove(0, lx) + null
                    g.DrawString(su75, fnti, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + su75.Length * 32
                    gg = gg + su75.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g.DrawString("2", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g.DrawString("3", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fonttype2, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    g.DrawString("4", fonttype2, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Í" Then
                    ' Only the top 35 rows are cleared before the next glyph. Rows below keep
                    ' whatever earlier brackets left in them.
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)

                    g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img3, xx + xs + 5, yy - 12, 50, 200)
                    xs = xs + 11
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)

                    g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img3, xx + xs + 3, yy - 12, 50, 200)
                    xs = xs + 14 - 5 + 3
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)

                    g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img3, xx + xs + 5, yy - 12, 50, 200)
                    xs = xs + 11
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)

                    g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img3, xx + xs + 3, yy - 12, 50, 200)
                    xs = xs + 14 - 5 + 3
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("&")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g.DrawString("√", fnt, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 19
                    gg = gg + 1

                    s12 = su75
                    ' Radicand advances are 18px for lowercase letters and 10px for "^", which
                    ' draws a small "2". Characters from "'" up to "9" get 15px and all others
                    ' 23px. For example, "12" adds 30 after the 19px sign.
                    For i2 = 1 To su75.Length
                        If Strings.Left(s12, 1) >= "a" And Strings.Left(s12, i) < "{" Then
                            g.DrawString(Strings.Left(s12, 1), fonttype3, Brushes.Black, xx + xs, yy - 6 + 3)

                            If Strings.Left(s12, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                xs = xs + 18
                            Else
                                xs = xs + 18
                            End If
                            gg = gg + 1
                        ElseIf Strings.Left(s12, 1) = "^" Then

                            g.DrawString("2", fntt, Brushes.Black, xx + xs, yy)
                            xs = xs + 10
                            gg = gg + 1

                        ElseIf Strings.Left(s12, 1) >= "'" And Strings.Left(s12, 1) < ":" Then
                            g.DrawString(Strings.Left(s12, 1), fonttype1, Brushes.Black, xx + xs, yy - 6 + 7)

                            xs = xs + 15
                            gg = gg + 1
                        Else

                            g.DrawString(Strings.Left(s12, 1), fonttype1, Brushes.Black, xx + xs, yy - 6 + 7)
                            xs = xs + 23
                            gg = gg + 1
                        End If

                        s12 = s12.Remove(0, 1)
                    Next
                    ' Overline over the radicand. It ends 5px past the last character and starts
                    ' su75.Length * 16 - 10 back from there. For "12" it starts 22px back.
                    g.DrawLine(pen1b, xx + xs - su75.Length * 16 + 10, yy + 1, xx + xs + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("@")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g.DrawString(su75, fonttype1, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + su75.Length * 16
                    gg = gg + su75.Length
                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("¢")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g.DrawString(su75, fonttype1, Brushes.Black, xx + xs + 3, yy)
                    If su75.Length = 2 Then
                        g.DrawArc(pen1b, xx + xs + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + xs + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    xs = xs + su75.Length * 16
                    gg = gg + su75.Length

                ElseIf Strings.Left(st, 1) = "Æ" Then

                    g.DrawString("+", fonttype1, Brushes.Black, xx + xs + 3, yy - 2)

                    g.DrawString("-", fonttype1, Brushes.Black, xx + xs + 3, yy + 8)
                    xs = xs + 17
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "^" Then

                    g.DrawString("2", fonttype2, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g.DrawString("2", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g.DrawString("3", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + "  "
                    lx = st.IndexOf("/")
                    s11 = Strings.Left(st, lx)
                    st = st.Remove(0, lx + 1) + "                   　  "
                    lx = st.IndexOf("#")
                    s12 = Strings.Left(st, lx)
                    st = st.Remove(0, lx) + "                    　 "
                    xs = xs + 2
                    ' A numerator of "0" draws just "0" and skips the denominator.
                    If s11 = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + xs, yy)
                        xs = xs + 15
                        gg = gg + 1
                        GoTo jump
                    End If
                    ' A denominator of "1" draws the numerator inline at 15px per character, with
                    ' no bar.
                    If s12 = "1" Then
                        g.DrawString(s11, fonttype1, Brushes.Black, xx + xs, yy)
                        xs = xs + s11.Length * 15
                        gg = gg + s11.ToString.Length
                        GoTo jump
                    End If
                    ' Shorter numerator: it is centred over the denominator by ee = 7px per extra
                    ' character, half of the 14px numerator advance. For example, "#3/12#" gives
                    ' ee = 7.
                    If s11.ToString.Length < s12.ToString.Length Then
                        ee = (s12.ToString.Length - s11.ToString.Length) * 7
                        fx = xx + xs + 5
                        jx = 0
                        kx = 0
                        lx = 0
                        ux = 0
                        nx = 0
                        ' The numerator sits 12px above the line. A "√" in it sets kx, jx = 6 and
                        ' ux = 2, and records bx and cx for the overline drawn after this loop.
                        For ii As Integer = 0 To s11.Length - 1
                            If s11.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, fx + ee, yy - 12)
                                kx = fx + 15 + 5
                                fx = fx + 15 + 2
                                jx = 6
                                ux = 2
                                bx = fx
                                cx = s11.Length - s11.IndexOf("√")
                            ElseIf s11.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, fx + ee, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, fx + ee, yy - 4)
                                fx = fx + 14
                            ElseIf s11.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, fx + ee + 4, yy - 12)
                                fx = fx + 10
                            Else
                                If s11.Substring(ii, 1) >= "a" And s11.Substring(ii, 1) <= "z" Then
                                    g.DrawString(s11.Substring(ii, 1), fonttype3, Brushes.Black, fx + ee, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(s11.Substring(ii, 1), fonttype1, Brushes.Black, fx + ee, yy - 12)
                                End If

                                fx = fx + 14
                            End If
                            ' After a root, each "+" or "-" records lx, 5px into that sign. Only
                            ' the branch for a longer numerator uses it.
                            If jx = 6 Then
                                If s11.Substring(ii, 1) = "+" Or s11.Substring(ii, 1) = "-" Then
                                    lx = fx + 5 - 14
                                End If
                            End If
                        Next

                        ' The overline is drawn whenever the numerator holds a root. cx counts the
                        ' characters from the root to the end, and the line spans 15 px for each
                        ' of them, less 7.
                        If s11.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, bx + ee, yy - 11, bx + ee + 15 * cx - 7, yy - 11)
                        End If
                        ' Denominator row, 23px below the numerator at a fixed 15px per character.
                        ' "ß" and "á" draw a root with a 10px or 25px overline and set jval.
                        For ii As Integer = 0 To s12.Length - 1

                            If s12.Substring(ii, 1) >= "a" And s12.Substring(ii, 1) <= "z" Then
                                g.DrawString(s12.Substring(ii, 1), fonttype3, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 12 - 5 + 2)
                            ElseIf s12.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 12 + 2)
                            ElseIf s12.Substring(ii, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 8)
                                jval = True
                                g.DrawLine(pen1b, xx + xs + 15 + 15 * (ii + 1), 25 + yy - 9, xx + xs + 15 + 15 * (ii + 1) + 10, 25 + yy - 9)
                            ElseIf s12.Substring(ii, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 8)
                                jval = True
                                g.DrawLine(pen1b, xx + xs + 15 + 15 * (ii + 1), 25 + yy - 9, xx + xs + 15 + 15 * (ii + 1) + 25, 25 + yy - 9)
                            Else
                                If jval = False Then

                                    g.DrawString(s12.Substring(ii, 1), fonttype1, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 12)
                                Else

                                    g.DrawString(s12.Substring(ii, 1), fonttype1, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length comes from the denominator. For "#3/12#", hx = 2*13 + 5 = 31,
                        ' the bar runs from xs+5 to xs+44, xs advances 43 and gg advances 3.
                        hx = s12.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + hx + 13, 25 + yy - 12)
                        xs = xs + hx + 7 + 5
                        gg = gg + s12.ToString.Length + 1
                    Else
                        ee = (s11.ToString.Length - s12.ToString.Length) * 7
                        fx = xx + xs + 5
                        jx = 0
                        kx = 0
                        lx = 0
                        ux = 0
                        nx = 0
                        For ii As Integer = 0 To s11.Length - 1
                            If s11.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, fx, yy - 12)
                                kx = fx + 15 + 5
                                fx = fx + 15 + 2
                                jx = 6
                                ux = 2
                            ElseIf s11.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, fx, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, fx, yy - 4)
                                fx = fx + 14
                            ElseIf s11.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, fx + 4, yy - 12)
                                fx = fx + 10
                            Else
                                If s11.Substring(ii, 1) >= "a" And s11.Substring(ii, 1) <= "z" Then
                                    g.DrawString(s11.Substring(ii, 1), fonttype3, Brushes.Black, fx, yy - 12 - 5)
                                Else
                                    g.DrawString(s11.Substring(ii, 1), fonttype1, Brushes.Black, fx, yy - 12)
                                End If
                                fx = fx + 14
                            End If
                            If jx = 6 Then
                                If s11.Substring(ii, 1) = "+" Or s11.Substring(ii, 1) = "-" Then
                                    lx = fx + 5 - 14
                                End If
                            End If
                        Next
                        ' Root overline from kx to the numerator's end (nx). If a "+" or "-"
                        ' followed the root, it stops at lx, at the last such sign.
                        If jx = 6 Then
                            nx = fx + 5
                            If nx > lx And lx > 0 Then
                                g.DrawLine(pen1b, kx, yy - 11, lx, yy - 11)
                            Else
                                g.DrawLine(pen1b, kx, yy - 11, nx, yy - 11)
                            End If
                        End If
                        For ii As Integer = 0 To s12.Length - 1
                            If s12.Substring(ii, 1) >= "a" And s12.Substring(ii, 1) <= "z" Then
                                g.DrawString(s12.Substring(ii, 1), fonttype3, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 12 - 5 + 2)
                            ElseIf s12.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 12 + 2)
                            ElseIf s12.Substring(ii, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 8)
                                jval = True
                                g.DrawLine(pen1b, xx + xs + 15 + ee + ux + 15 * (ii + 1), 25 + yy - 9, xx + xs + 15 + ee + ux + 15 * (ii + 1) + 10, 25 + yy - 9)
                            ElseIf s12.Substring(ii, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 8)
                                jval = True
                                g.DrawLine(pen1b, xx + xs + 15 + ee + ux + 15 * (ii + 1), 25 + yy - 9, xx + xs + 15 + ee + ux + 15 * (ii + 1) + 25, 25 + yy - 9)
                            Else
                                If jval = False Then
                                    g.DrawString(s12.Substring(ii, 1), fonttype1, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 12)
                                Else
                                    g.DrawString(s12.Substring(ii, 1), fonttype1, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length comes from the numerator, widened by jx (6) when the
                        ' numerator holds a root. For "#12/5#": ee = 7, hx = 33, the bar runs from
                        ' xs+5 to xs+40, and xs advances 40.
                        hx = s11.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + hx + 7 + jx, 25 + yy - 12)
                        xs = xs + hx + 7 + 5 + jx - 5
                        gg = gg + s11.ToString.Length + 1
                    End If

' Both shortcut cases jump here, so the wrap test below still runs for them.
jump:
                Else
                    ' Any other character is drawn in the body font at the baseline.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xs, yy)
                    ' A one-byte character advances 14px and counts 1 unit. A two-byte character
                    ' counts 2 units and advances 28px, except "°", which advances 12px.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        xs = xs + 14
                        gg = gg + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            xs = xs + 12
                        Else
                            xs = xs + 28
                        End If
                        gg = gg + 2
                    End If
                End If
            End If
            ' A line breaks after su*2 half-width units or past 27*su pixels. For su = 30 that is
            ' 60 units or 810px.
            If gg >= su * 2 Or xs > 27 * su Then
                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' front. A Japanese period or comma is drawn hanging at the end of this line, so a
                ' new line never opens with it.
                If Mid(st, 2, 1) = "。" Or
                    Mid(st, 2, 1) = "，" Or
                    Mid(st, 2, 1) = "," Or
                    Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xs, yy)
                    ' The added space keeps the length, and the Remove drops the current
                    ' character. The Remove at the end of the pass then consumes the punctuation
                    ' already drawn.
                    st = st + " "

                    st = st.Remove(0, 1)
                End If
                xss = xs
                gg = 0
                ' A new line moves down 40px and restarts at xx with zero units.
                yy = yy + ho
                xs = 0
            End If

            ' Consumes the character handled in this pass. Span handlers have already cut their
            ' body, so this removes their closing mark.
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup as gyou2, drawn on img3 through the field g3, with the 50×100 scratch bitmap g4
    ''' for brackets. It has no "Þ"/"Ý" switch. The radicand uses the fixed italic and body fonts,
    ''' and denominators treat only lowercase letters specially.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim xs As Integer
        Dim xss As Integer
        Dim gg As Integer
        Dim lx As Integer
        Dim hx As Integer
        Dim ho As Integer
        Dim ee As Integer
        Dim fx As Integer
        Dim kx As Integer
        Dim jx As Integer
        Dim nx As Integer
        Dim ux As Integer
        Dim s11 As String
        Dim s12 As String
        Dim null As String
        Dim su75 As String

        ho = 40
        yy = 12 + yy
        xs = 0
        gg = 0
        For i As Integer = 1 To st.Length

            ' Lowercase test here is a plain "a"…"z" range on the first character.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xs, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xs = xs + 22
                Else
                    xs = xs + 15
                End If
                gg = gg + 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("$")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g3.DrawString(su75, fnti, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + su75.Length * 32
                    gg = gg + su75.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Í" Then

                    ' The whole 50×100 scratch area is cleared, so no earlier bracket shows
                    ' through.
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)

                    g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img4, xx + xs + 5, yy - 12, 50, 200)
                    xs = xs + 11
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then

                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)

                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img4, xx + xs + 3, yy - 12, 50, 200)
                    xs = xs + 14 - 5 + 3
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then

                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)

                    g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img4, xx + xs + 5, yy - 12, 50, 200)
                    xs = xs + 11
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then

                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)

                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img4, xx + xs + 3, yy - 12, 50, 200)
                    xs = xs + 14 - 5 + 3
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("&")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g3.DrawString("√", fnt, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 19
                    gg = gg + 1

                    ' Radicand layout and overline match gyou2, with fntcc for letters and fnt for
                    ' other characters.
                    s12 = su75
                    For i2 = 1 To su75.Length
                        If Strings.Left(s12, 1) >= "a" And Strings.Left(s12, i) < "{" Then
                            g3.DrawString(Strings.Left(s12, 1), fntcc, Brushes.Black, xx + xs, yy - 6 + 3)

                            If Strings.Left(s12, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                xs = xs + 18
                            Else
                                xs = xs + 18
                            End If
                            gg = gg + 1
                        ElseIf Strings.Left(s12, 1) = "^" Then

                            g3.DrawString("2", fntt, Brushes.Black, xx + xs, yy)
                            xs = xs + 10
                            gg = gg + 1

                        ElseIf Strings.Left(s12, 1) >= "'" And Strings.Left(s12, 1) < ":" Then
                            g3.DrawString(Strings.Left(s12, 1), fnt, Brushes.Black, xx + xs, yy - 6 + 7)
                            xs = xs + 15
                            gg = gg + 1
                        Else

                            g3.DrawString(Strings.Left(s12, 1), fnt, Brushes.Black, xx + xs, yy - 6 + 7)
                            xs = xs + 23
                            gg = gg + 1
                        End If

                        s12 = s12.Remove(0, 1)
                    Next
                    g3.DrawLine(pen1b, xx + xs - su75.Length * 16 + 10, yy + 1, xx + xs + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("@")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g3.DrawString(su75, fonttype1, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + su75.Length * 16
                    gg = gg + su75.Length
                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) + "   "
                    lx = st.IndexOf("¢")
                    su75 = Strings.Left(st, lx)
                    null = ""
                    For n As Integer = 1 To su75.Length + 2
                        null = null + " "
                    Next
                    st = st.Remove(0, lx) + null
                    g3.DrawString(su75, fonttype1, Brushes.Black, xx + xs + 3, yy)
                    If su75.Length = 2 Then
                        g3.DrawArc(pen1b, xx + xs + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + xs + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    xs = xs + su75.Length * 16
                    gg = gg + su75.Length

                ElseIf Strings.Left(st, 1) = "Æ" Then

                    g3.DrawString("+", fonttype1, Brushes.Black, xx + xs + 3, yy - 2)

                    g3.DrawString("-", fonttype1, Brushes.Black, xx + xs + 3, yy + 8)
                    xs = xs + 17
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "^" Then

                    g3.DrawString("2", fonttype2, Brushes.Black, xx + xs + 3, yy)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + xs + 3, yy - 12)
                    xs = xs + 12
                    gg = gg + 1

                ElseIf Strings.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + "  "
                    lx = st.IndexOf("/")
                    s11 = Strings.Left(st, lx)
                    st = st.Remove(0, lx + 1) + "                   　  "
                    lx = st.IndexOf("#")
                    s12 = Strings.Left(st, lx)
                    st = st.Remove(0, lx) + "                    　 "
                    xs = xs + 2
                    If s11 = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + xs, yy)
                        xs = xs + 15
                        gg = gg + 1
                        GoTo jump
                    End If
                    If s12 = "1" Then
                        g3.DrawString(s11, fonttype1, Brushes.Black, xx + xs, yy)
                        xs = xs + s11.Length * 15
                        gg = gg + s11.ToString.Length
                        GoTo jump


                    End If
                    If s11.ToString.Length < s12.ToString.Length Then
                        ee = (s12.ToString.Length - s11.ToString.Length) * 7
                        fx = xx + xs + 5
                        jx = 0
                        kx = 0
                        lx = 0
                        ux = 0
                        nx = 0
                        For ii As Integer = 0 To s11.Length - 1
                            If s11.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, fx + ee, yy - 12)
                                kx = fx + 15 + 5
                                fx = fx + 15 + 2
                                ' Overline is drawn as soon as the root appears. It runs 15px per
                                ' remaining numerator character, less 7, from just after the sign.
                                g3.DrawLine(pen1b, fx + ee, yy - 11, fx + ee + 15 * (s11.Length - ii) - 7, yy - 11)
                                jx = 6
                                ux = 2
                            ElseIf s11.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, fx + ee, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, fx + ee, yy - 4)
                                fx = fx + 14
                            ElseIf s11.Substring(ii, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, fx + ee + 4, yy - 12)
                                fx = fx + 10
                            Else
                                If s11.Substring(ii, 1) >= "a" And s11.Substring(ii, 1) <= "z" Then
                                    g3.DrawString(s11.Substring(ii, 1), fonttype3, Brushes.Black, fx + ee, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(s11.Substring(ii, 1), fonttype1, Brushes.Black, fx + ee, yy - 12)
                                End If
                                fx = fx + 14
                            End If
                            If jx = 6 Then
                                If s11.Substring(ii, 1) = "+" Or s11.Substring(ii, 1) = "-" Then
                                    lx = fx + 5 - 14
                                End If
                            End If
                        Next
                        ' Denominator, 15px per character, 23px below. Lowercase letters use the
                        ' Latin font and everything else the body font.
                        For ii As Integer = 0 To s12.Length - 1
                            If s12.Substring(ii, 1) >= "a" And s12.Substring(ii, 1) <= "z" Then
                                g3.DrawString(s12.Substring(ii, 1), fonttype3, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 12 - 5 + 2)
                            Else

                                g3.DrawString(s12.Substring(ii, 1), fonttype1, Brushes.Black, xx + xs + 5 + 15 * ii, 23 + yy - 12)

                            End If
                        Next
                        hx = s12.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + hx + 13, 25 + yy - 12)
                        xs = xs + hx + 7 + 5
                        gg = gg + s12.ToString.Length + 1
                    Else
                        ee = (s11.ToString.Length - s12.ToString.Length) * 7
                        fx = xx + xs + 5
                        jx = 0
                        kx = 0
                        lx = 0
                        ux = 0
                        nx = 0
                        For ii As Integer = 0 To s11.Length - 1
                            If s11.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, fx, yy - 12)
                                kx = fx + 15 + 5
                                fx = fx + 15 + 2
                                jx = 6
                                ux = 2
                            ElseIf s11.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, fx, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, fx, yy - 4)
                                fx = fx + 14
                            ElseIf s11.Substring(ii, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, fx + 4, yy - 12)
                                fx = fx + 10
                            Else
                                If s11.Substring(ii, 1) >= "a" And s11.Substring(ii, 1) <= "z" Then
                                    g3.DrawString(s11.Substring(ii, 1), fonttype3, Brushes.Black, fx, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(s11.Substring(ii, 1), fonttype1, Brushes.Black, fx, yy - 12)
                                End If
                                fx = fx + 14
                            End If
                            If jx = 6 Then
                                If s11.Substring(ii, 1) = "+" Or s11.Substring(ii, 1) = "-" Then
                                    lx = fx + 5 - 14
                                End If
                            End If
                        Next
                        If jx = 6 Then
                            nx = fx + 5
                            If nx > lx And lx > 0 Then
                                g3.DrawLine(pen1b, kx, yy - 11, lx, yy - 11)
                            Else
                                g3.DrawLine(pen1b, kx, yy - 11, nx, yy - 11)
                            End If
                        End If

                        For ii As Integer = 0 To s12.Length - 1
                            If s12.Substring(ii, 1) >= "a" And s12.Substring(ii, 1) <= "z" Then
                                g3.DrawString(s12.Substring(ii, 1), fonttype3, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 12 - 5 + 2)
                            Else

                                g3.DrawString(s12.Substring(ii, 1), fonttype1, Brushes.Black, xx + xs + 5 + ee + ux + 15 * ii, 23 + yy - 12)

                            End If
                        Next
                        hx = s11.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + hx + 7 + jx, 25 + yy - 12)
                        xs = xs + hx + 7 + 5 + jx - 5
                        gg = gg + s11.ToString.Length + 1
                    End If

jump:

                Else
                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xs, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        xs = xs + 14
                        gg = gg + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            xs = xs + 12
                        Else
                            xs = xs + 28
                        End If
                        gg = gg + 2
                    End If
                End If
            End If
            ' Same wrap rule as gyou2: su*2 units or 27*su pixels, with a following Japanese
            ' period or comma kept on this line.
            If gg >= su * 2 Or xs > 27 * su Then
                If Mid(st, 2, 1) = "。" Or
                    Mid(st, 2, 1) = "，" Or
                    Mid(st, 2, 1) = "," Or
                    Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xs, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xss = xs
                gg = 0
                yy = yy + ho
                xs = 0
            End If

            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Picks the bold or regular font set, copies Form21's arrays, then draws the whole sheet into
    ''' img in one pass: the title and optional name box on both halves, then the items for layout
    ''' moniti(1). It finishes by showing img in PictureBox1.
    ''' </summary>
    Private Sub Form22_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 selects the bold member of every font pair.
        If Form21.RadioButton1.Checked = True Then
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
        Dim xkotaw, hosei As Integer

        Dim test1 As String
        Dim test2 As String
        Dim test3 As String
        Dim test4 As String


        Dim i, i2 As Integer

        ' Copies indices 0..100. mondai entries 101..120 stay Nothing.
        For i = 0 To 100
            mondai(i) = Form21.mondai(i)
            moniti(i) = Form21.moniti(i)
            monstkota(i) = Form21.monstkota(i)
            monkotas(i) = Form21.monkotas(i)
        Next

        ' Clears the full sheet to white, because a new Bitmap starts transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 gives a title built from a fixed prefix and TextBox1 at x = 190. Otherwise
        ' TextBox2 alone is drawn at x = 100.
        If Form21.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' Optional name-entry label and its 550×60 frame at the top right.
        If Form21.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 0 + 800, 45 + 5)
            g.DrawRectangle(pen1b, 0 + 740, 30, 550, 60)
        End If
        Dim aa, bb As Integer

        ' aa is the vertical offset of the answer copy. bb is the answer column's x offset, 350 by
        ' default, 400 when moniti(10) = 2 and 300 when 3. Modes 2 and 3 replace it later.
        aa = 1040
        bb = 350
        If moniti(10) = 2 Then
            bb = 400
        End If
        If moniti(10) = 3 Then
            bb = 300
        End If
        If Form21.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form21.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + aa)
        Else
            g.DrawString(Form21.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + aa)
        End If

        If Form21.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 0 + 800, 45 + 5 + aa)
            g.DrawRectangle(pen1b, 0 + 740, 30 + aa, 550, 60)
        End If

        ' Items sit in rows 75px apart. Odd i goes at x = 0, y = 75 + 75i, and even i at x = 650,
        ' y = 75i, so pairs share a row. For example, items 1 and 2 both sit at y = 150. mondai(0)
        ' is the heading at y = 90.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i, "(" + 10.ToString + ")" + "  " + mondai(10), 30)
                    Else
                        ' Item numbers 1–9 are turned into full-width digits by StrConv. 10 stays
                        ' half-width.
                        gyou2(0 + 650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 30)

                    End If

                Else
                    gyou2(0, 75 + 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If
        ' Answer copy of mode 1. It is the same grid shifted by aa, and it wraps at su = 35
        ' instead of 30, so lines run longer.
        If moniti(1) = 1 Then
            gyou2(0, 90 + aa, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i + aa, "(" + 10.ToString + ")" + "  " + mondai(10), 35)
                    Else
                        gyou2(0 + 650, 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 35)

                    End If

                    ' Up to three "=" answer lines at column bb, 50px apart. An empty entry is
                    ' skipped, and in VB a Nothing string also equals "", so unset entries are
                    ' skipped too.
                    If monstkota(i) <> "" Then
                        gyou2(bb + 650, 75 * i + aa, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(bb + 650, 75 * i + aa + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(bb + 650, 75 * i + aa + 100, "=" + monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 75 + 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(bb, 75 + 75 * i + aa, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(bb, 75 + 75 * i + aa + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(bb, 75 + 75 * i + aa + 100, "=" + monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If

        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i, "(" + 10.ToString + ")" + "  " + mondai(10), 30)

                    Else
                        gyou2(0 + 650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 30)

                    End If

                Else
                    gyou2(0, 75 + 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If


        If moniti(1) = 2 Then
            ' Mode 2 puts the answers at x offset 70, starting one line below the item (+50, then
            ' +100), instead of beside it.
            bb = 70
            gyou2(0, 90 + aa, mondai(0), 20)

            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i + aa, "(" + 10.ToString + ")" + "  " + mondai(10), 35)
                    Else
                        gyou2(0 + 650, 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 35)
                    End If


                    If monstkota(i) <> "" Then
                        gyou2(bb + 650, 75 * i + aa + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(bb + 650, 75 * i + aa + 100, "=" + monstkota(i + 10), 35)
                    End If
                Else
                    gyou2(0, 75 + 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(bb, 75 + 75 * i + aa + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(bb, 75 + 75 * i + aa + 100, "=" + monstkota(i + 10), 35)
                    End If
                End If
            Next
        End If


        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i, "(" + 10.ToString + ")" + "  " + mondai(10), 30)

                    Else
                        gyou2(0 + 650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 30)
                    End If

                Else
                    gyou2(0, 75 + 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If
        If moniti(1) = 3 Then
            ' Mode 3 answer copy at bb = 300. It has no heading line and no spaces after the item
            ' number.
            bb = 300
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i + aa, "(" + 10.ToString + ")" + mondai(10), 35)
                    Else
                        gyou2(0 + 650, 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")" + mondai(i), 35)
                    End If


                    ' monkotas(i) is drawn 100px into the answer column. Entries i+40 through i+70
                    ' follow at 30px steps with staggered x offsets (43, 100, 150, 150).
                    gyou2(0 + bb + 650 + 100, 75 * i + aa, monkotas(i), 35)

                    gyou2(0 + bb + 650 + 43, 75 * i + aa + 30, monstkota(i + 40), 35)
                    gyou2(0 + bb + 650 + 100, 75 * i + aa + 60, monstkota(i + 50), 35)
                    gyou2(0 + bb + 650 + 150, 75 * i + aa + 90, monstkota(i + 60), 35)
                    gyou2(0 + bb + 650 + 150, 75 * i + aa + 120, monstkota(i + 70), 35)
                    ' Two 2px rules across the answer column, 40px and 100px below the item's row.
                    g.DrawLine(pen2b, 0 + bb + 650 + 100 - 9, 75 * i + aa + 150 - 110, 0 + bb + 650 + 300, 75 * i + aa + 150 - 110)
                    g.DrawLine(pen2b, 0 + bb + 650 + 100 - 7, 75 * i + aa + 150 - 50, 0 + bb + 650 + 300, 75 * i + aa + 150 - 50)
                    ' Closing "=" line, at x = 720 for even items and x = 70 for odd ones, 50px
                    ' below the row.
                    gyou2(720, 75 * i + +aa + 50, "=" + monkotas(i), 35)
                Else
                    gyou2(0, 75 + 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")" + mondai(i), 35)
                    gyou2(0 + bb + 100, 75 + 75 * i + aa, monkotas(i), 35)

                    gyou2(0 + bb + 43, 75 + 75 * i + aa + 30, monstkota(i + 40), 35)
                    gyou2(0 + bb + 100, 75 + 75 * i + aa + 60, monstkota(i + 50), 35)
                    gyou2(0 + bb + 150, 75 + 75 * i + aa + 90, monstkota(i + 60), 35)
                    gyou2(0 + bb + 150, 75 + 75 * i + aa + 120, monstkota(i + 70), 35)

                    g.DrawLine(pen2b, 0 + bb + 100 - 9, 75 + 75 * i + aa + 150 - 110, 0 + bb + 300, 75 + 75 * i + aa + 150 - 110)
                    g.DrawLine(pen2b, 0 + bb + 100 - 9, 75 + 75 * i + aa + 150 - 50, 0 + bb + 300, 75 + 75 * i + aa + 150 - 50)
                    gyou2(70, 75 * i + 75 + aa + 50, "=" + monkotas(i), 35)
                End If
            Next
        End If

        '小テスト(分数の約分)
        If moniti(10) = 3 Then
            ' hosei lengthens the mode-4 rules by 30px when moniti(10) = 3.
            hosei = 30
        Else
            hosei = 0
        End If
        ' Mode 4 draws each item as three pieces placed around a rule, with no item text beside
        ' the number.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                test1 = ""
                test2 = ""
                test3 = ""
                test4 = mondai(i)
                ' mondai(i) must contain two backslashes. For example, "a\b\c" gives test1 "a",
                ' test2 "b" and test3 "c". With fewer, IndexOf returns -1 and Substring throws.
                i2 = test4.IndexOf("\")
                test1 = test4.Substring(0, i2)
                test4 = test4.Substring(i2 + 1)
                i2 = test4.IndexOf("\")
                test2 = test4.Substring(0, i2)
                test3 = test4.Substring(i2 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i, "(" + i.ToString + ")", 30)
                    Else
                        gyou2(0 + 650, 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    End If


                    ' test2 sits 30px below the row at the left, test1 sits on the row 40px
                    ' further right, and test3 sits below test1. The rule runs 72px below the row.
                    gyou2(0 + 750, 75 * i + 30, test2, 15)
                    gyou2(0 + 790, 75 * i, test1, 15)
                    gyou2(0 + 790, 75 * i + 30, test3, 15)
                    g.DrawLine(pen1b, 0 + 750, -3 + 75 * i + 75, 0 + 930 + hosei, -3 + 75 * i + 75)
                Else
                    gyou2(0, 75 + 75 * i, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    gyou2(0 + 100, 75 + 75 * i + 30, test2, 15)
                    gyou2(0 + 100 + 40, 75 + 75 * i, test1, 15)
                    gyou2(0 + 100 + 40, 75 + 75 * i + 30, test3, 15)
                    g.DrawLine(pen1b, 0 + 100, -3 + 75 * i + 75 + 75, 0 + 280 + hosei, -3 + 75 * i + 75 + 75)
                End If
            Next
        End If

        ' Horizontal shift for the answer copy of mode 4. It is 0, so the answers line up under
        ' the items.
        xkotaw = 0
        If moniti(1) = 4 Then


            gyou2(0, 90 + aa, mondai(0), 20)
            For i = 1 To 10
                test1 = ""
                test2 = ""
                test3 = ""
                test4 = mondai(i)
                i2 = test4.IndexOf("\")
                test1 = test4.Substring(0, i2)
                test4 = test4.Substring(i2 + 1)
                i2 = test4.IndexOf("\")
                test2 = test4.Substring(0, i2)
                test3 = test4.Substring(i2 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(0 + 650, 75 * i + aa, "(" + i.ToString + ")", 30)
                    Else
                        gyou2(0 + 650, 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)
                    End If

                    gyou2(0 + 750 + xkotaw, 75 * i + 30 + aa, test2, 15)
                    gyou2(0 + 750 + xkotaw + 40, 75 * i + aa, test1, 15)
                    gyou2(0 + 750 + xkotaw + 40, 75 * i + 30 + aa, test3, 15)
                    g.DrawLine(pen1b, 0 + 650 + xkotaw + 100, -3 + 75 * i + 75 + aa, 0 + 650 + xkotaw + 100 + 180 + hosei, -3 + 75 * i + 75 + aa)
                    ' monkotas(i) is added 60px below the row, under test3.
                    gyou2(0 + 750 + xkotaw + 40, 75 * i + 60 + aa, monkotas(i), 15)

                Else

                    gyou2(0 + xkotaw, 75 + 75 * i + aa, "(" + StrConv(i.ToString, vbWide, 0) + ")", 30)

                    gyou2(0 + 100 + xkotaw, 75 + 75 * i + 30 + aa, test2, 15)
                    gyou2(0 + 100 + xkotaw + 40, 75 + 75 * i + aa, test1, 15)
                    gyou2(0 + 100 + xkotaw + 40, 75 + 75 * i + 30 + aa, test3, 15)
                    g.DrawLine(pen1b, 0 + 100 + xkotaw, -3 + 75 * i + 75 + 75 + aa, 0 + 280 + xkotaw + hosei, -3 + 75 * i + 75 + 75 + aa)

                    gyou2(0 + 140 + xkotaw, 75 + 75 * i + 60 + aa, monkotas(i), 15)


                End If

            Next

        End If

        ' Assigns the bitmap itself. Nothing more is drawn into img afterwards.
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Asks for confirmation, then puts the picture's image on the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ts As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
        MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ts = DialogResult.Yes Then
            With PictureBox1
                If (Not .Image Is Nothing) Then
                    ' The True argument keeps the image on the clipboard after the program exits.
                    System.Windows.Forms.Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
