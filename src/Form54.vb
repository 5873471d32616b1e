' Builds a printable worksheet image. Form54_Load reads question data and options from Form51,
' draws a question sheet in the upper part of the 1310x1940 bitmap img, draws the matching answer
' sheet 1040 pixels lower, and shows img in PictureBox1. Every text item passes through gyou2,
' which lays a string out character by character, wraps it, and turns marker characters into
' fractions, roots, superscripts, tall brackets and arcs. gyou23 and kakko do the same kind of
' drawing onto the smaller img3. Button1 prints the shown image and clicking the picture copies it
' to the clipboard. Load must set the fonttype fields before its first gyou2 call, because gyou2
' reads them.
Imports System.Drawing.Printing

Public Class Form54


    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)

    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Sheet bitmap that gyou2 and gkakko draw on through g, and that PictureBox1 shows. Rows 0 to
    ''' 1039 hold the question sheet and rows from 1040 down hold the answer sheet, so both end up
    ''' on the same printed page.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller drawing surface used by gyou23 and kakko through g3. Anything drawn past its
    ''' 300-pixel width is clipped by GDI+.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws fraction bars, root overbars, arcs and the layout-4 rule. pen2b draws the
    ''' thicker ruled lines of the layout-3 answer block.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()

    ''' <summary>
    ''' Copied from Form51 in Load, indices 0 to 100 only. moniti(1) selects the sheet layout (1, 3
    ''' or 4, with 2 and 22 treated as 1). moniti(10) = 3 lengthens the layout-4 rule by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer strings. Layout 3 reads entries 1 to 4 and layout 4 reads entries 7 to 10.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Declared with 121 slots, but Load fills only 0 to 100. Entry 0 is the heading, 1 to 4 are
    ''' the layout-3 items, and 7 to 10 are the layout-1 and layout-4 items.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Extra answer lines. Layout 1 reads i+6, i+16 and i+26. Layout 3 reads i+40 through i+80 for
    ''' i = 1 to 4.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Load chooses fonttype1 to fonttype4 from either the bold set or the regular set. fonttype1
    ''' is the body font, fonttype2 the small font for superscript and inline digits, fonttype3 the
    ''' italic Latin font for letters, and fonttype4 the title font.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font
    ''' <summary>
    ''' Counts bytes in Shift_JIS, which gives 1 for a half-width character and 2 for a full-width
    ''' one (for example "A" gives 1 and "あ" gives 2). gyou2 compares this with Length to choose a
    ''' 14-pixel or 28-pixel advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' ("abcdef", 3) gives "def" and ("ab", 3) gives "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If stTarget.Length >= iLength Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. For example,
    ''' ("abcdef", 3) gives "abc".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If stTarget.Length >= iLength Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If

    End Function

    ''' <summary>
    ''' Prints PictureBox1's image as a single page. pd_PrintPage is attached before any dialog
    ''' opens, so it is in place when Print runs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument

        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)

        Dim pr As New PrintDialog
        pr.Document = pd

        ' The page setup dialog works on the same document as the print dialog, so margins set
        ' here apply to the page that pd_PrintPage receives.
        Dim psD As New PageSetupDialog()
        psD.Document = pd
        ' Margins are stored in hundredths of an inch, so 150 means 1.5 inches on each side.
        ' EnableMetric affects only the units the dialog displays.
        psD.EnableMetric = True
        psD.PageSettings.Margins.Top = 150
        psD.PageSettings.Margins.Bottom = 150
        psD.PageSettings.Margins.Right = 150
        psD.PageSettings.Margins.Left = 150


        ' The print dialog comes first and the page setup dialog second. Cancelling either one
        ' prints nothing. The three objects are disposed on every path.
        If pr.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If psD.ShowDialog = DialogResult.OK Then
                pd.Print()
            End If
        End If
        psD.Dispose()
        pr.Dispose()
        pd.Dispose()
    End Sub


    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)


        Dim r As Rectangle
        r = e.MarginBounds
        ' The whole sheet is stretched to fill the margin rectangle, with no aspect correction.
        ' For example, 1310x1940 drawn into 550x800 scales width by about 0.42 and height by about
        ' 0.41.
        e.Graphics.DrawImage(Me.PictureBox1.Image, r)
        ' img holds both question and answer sheets in one bitmap, so a single page is always the
        ' whole job.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a stretched "{" onto g3. The glyph is drawn on a 30x60 white tile, then scaled to 30
    ''' wide and bai pixels tall, with its corner 10 px left of and 13 px above (xx, yy). The white
    ''' tile covers whatever is under that box.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim tempimg As New Bitmap(30, 60)
        Dim tempg As Graphics = Graphics.FromImage(tempimg)
        tempg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        tempg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(tempimg, xx - 10, yy - 13, 30, bai)
        tempg.Dispose()
        tempimg.Dispose()

    End Sub

    ''' <summary>
    ''' Same stretched "{" as kakko, but drawn onto the sheet bitmap through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim tempimg As New Bitmap(30, 60)
        Dim tempg As Graphics = Graphics.FromImage(tempimg)
        tempg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        tempg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(tempimg, xx - 10, yy - 13, 30, bai)
        tempg.Dispose()
        tempimg.Dispose()

    End Sub

    Sub gyou2(xx As Integer, yy As Integer, ByVal st As String, su As Integer)

        Dim xt As Integer
        Dim xtt As Integer
        Dim gyou As Integer
        Dim xtmae As Integer
        Dim wt2 As Integer
        Dim xs As Integer
        Dim seisuu As Integer
        Dim rutostart As Integer
        Dim gyoutotal As Integer
        Dim gyoucheck As Integer
        Dim tempimg As New Bitmap(50, 100)
        Dim tempg As Graphics = Graphics.FromImage(tempimg)
        ' Set by Þ, cleared by Ý, and also set by ß or á inside a stacked denominator. While it is
        ' True, plain denominator characters are drawn 4 px lower. It stays set for the rest of
        ' the string.
        Dim fukuso As Boolean
        fukuso = False

        Dim hitotu As String
        Dim start As Integer

        Dim temp As String

        ' gyou is the line pitch. The 12 px shift lets callers pass the top of the text band as
        ' yy.
        gyou = 40
        yy = 12 + yy
        xt = 0
        xtt = 0

        Dim wt As Integer
        Dim fuhyou As Integer
        Dim rutox As Integer
        Dim rutosu As Integer
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and take no width. They only toggle fukuso.
            If Strings.Left(st, 1) = "Þ" Then
                fukuso = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fukuso = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xt, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xt = xt + 22
                Else
                    xt = xt + 15
                End If
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("$")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g.DrawString(hitotu, fnti, Brushes.Black, xx + xt + 3, yy)
                xt = xt + hitotu.Length * 32
                xtt = xtt + hitotu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tempg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(tempimg, xx + xt + 5, yy - 12, 50, 200)
                xt = xt + 11
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tempg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(tempimg, xx + xt + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px, opening ones 11 px.
                xt = xt + 14 - 5 + 3
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tempg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(tempimg, xx + xt + 5, yy - 12, 50, 200)
                xt = xt + 11
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tempg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(tempimg, xx + xt + 3, yy - 12, 50, 200)
                xt = xt + 14 - 5 + 3
                xtt = xtt + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("&")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g.DrawString("√", fnt, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 19
                xtt = xtt + 1
                Dim bunsu As String = hitotu

                ' Inside a root, "^" is a small "2" (10 px). Characters from "'" to "9", which
                ' covers digits and common operators, take 15 px. Anything else takes 23 px.
                For k = 1 To hitotu.Length
                    If Strings.Left(bunsu, 1) >= "a" And Strings.Left(bunsu, i) < "{" Then
                        g.DrawString(Strings.Left(bunsu, 1), fonttype3, Brushes.Black, xx + xt, yy - 6 + 3)
                        If Strings.Left(bunsu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xt = xt + 18
                        Else
                            xt = xt + 18
                        End If
                        xtt = xtt + 1
                    ElseIf Strings.Left(bunsu, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + xt, yy)
                        xt = xt + 10
                        xtt = xtt + 1
                    ElseIf Strings.Left(bunsu, 1) >= "'" And Strings.Left(bunsu, 1) < ":" Then
                        g.DrawString(Strings.Left(bunsu, 1), fonttype1, Brushes.Black, xx + xt, yy - 6 + 7)
                        xt = xt + 15
                        xtt = xtt + 1
                    Else

                        g.DrawString(Strings.Left(bunsu, 1), fonttype1, Brushes.Black, xx + xt, yy - 6 + 7)
                        xt = xt + 23
                        xtt = xtt + 1
                    End If
                    bunsu = bunsu.Remove(0, 1)
                Next

                ' The bar's start is estimated as 16 px per body character back from the end, so
                ' it spans the body rather than the root sign.
                g.DrawLine(pen1b, xx + xt - hitotu.Length * 16 + 10, yy + 1, xx + xt + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("@")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g.DrawString(hitotu, fonttype1, Brushes.Black, xx + xt + 3, yy)
                xt = xt + hitotu.Length * 16
                xtt = xtt + hitotu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("¢")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g.DrawString(hitotu, fonttype1, Brushes.Black, xx + xt + 3, yy)
                If hitotu.Length = 2 Then
                    g.DrawArc(pen1b, xx + xt + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xt + 8, yy - 2, 36, 10, 185, 170)
                End If

                xt = xt + hitotu.Length * 16
                xtt = xtt + hitotu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + xt + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xt + 3, yy + 8)
                xt = xt + 17
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                start = st.IndexOf("/")
                Dim usiro1 = Strings.Left(st, start)
                st = st.Remove(0, start + 1) + "                   　  "
                start = st.IndexOf("#")
                Dim usiro2 = Strings.Left(st, start)
                st = st.Remove(0, start) + "                    　 "
                xt = xt + 2
                ' A zero numerator draws a plain "0" and a denominator of "1" draws the numerator
                ' inline. Neither draws a fraction bar.
                If usiro1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xt, yy)
                    xt = xt + 15
                    xtt = xtt + 1
                ElseIf usiro2 = "1" Then
                    g.DrawString(usiro1, fonttype1, Brushes.Black, xx + xt, yy)
                    xt = xt + usiro1.Length * 15
                    xtt = xtt + usiro1.ToString.Length
                Else
                    ' Shorter numerator: it is shifted right to centre it over the denominator.
                    ' The denominator starts at the left edge of the bar.
                    If usiro1.ToString.Length < usiro2.ToString.Length Then
                        ' 7 px per missing character. For numerator "1" over "123", wt = (3 - 1) *
                        ' 7 = 14.
                        wt = (usiro2.ToString.Length - usiro1.ToString.Length) * 7
                        xs = xx + xt + 5
                        seisuu = 0
                        rutostart = 0
                        gyoutotal = 0
                        fuhyou = 0
                        gyoucheck = 0
                        ' The numerator row sits 12 px above the line and xs walks across it.
                        ' After a root sign, seisuu = 6 widens the bar and fuhyou = 2 is recorded.
                        For l = 0 To usiro1.Length - 1
                            If usiro1.Substring(l, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xs + wt, yy - 12)
                                rutostart = xs + 15 + 5
                                xs = xs + 15 + 2
                                seisuu = 6
                                fuhyou = 2
                                rutox = xs
                                ' rutosu counts characters from the root sign to the end of the
                                ' numerator, so "2√3" gives 3 - 1 = 2.
                                rutosu = usiro1.Length - usiro1.IndexOf("√")
                            ElseIf usiro1.Substring(l, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xs + wt, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xs + wt, yy - 4)
                                xs = xs + 14
                            ElseIf usiro1.Substring(l, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xs + wt + 4, yy - 12)
                                xs = xs + 10
                            ElseIf usiro1.Substring(l, 1) >= "a" And usiro1.Substring(l, 1) <= "z" Then
                                g.DrawString(usiro1.Substring(l, 1), fonttype3, Brushes.Black, xs + wt, yy - 12 - 5 + 2)
                                xs = xs + 14
                            Else
                                g.DrawString(usiro1.Substring(l, 1), fonttype1, Brushes.Black, xs + wt, yy - 12)
                                xs = xs + 14
                            End If

                            ' After a root, gyoucheck remembers the position of the last "+" or
                            ' "-". In this branch the overbar does not use it.
                            If seisuu = 6 Then
                                If usiro1.Substring(l, 1) = "+" Or usiro1.Substring(l, 1) = "-" Then
                                    gyoucheck = xs + 5 - 14
                                End If
                            End If
                        Next

                        ' The root overbar sits at yy - 11, starting where the radicand begins.
                        ' For rutosu = 2 it is 15 * 2 - 7 = 23 px long.
                        If usiro1.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, rutox + wt, yy - 11, rutox + wt + 15 * rutosu - 7, yy - 11)
                        End If

                        ' Denominator characters are placed on a fixed 15-px grid from xx + xt +
                        ' 5, 11 px below the line.
                        For l = 0 To usiro2.Length - 1
                            If usiro2.Substring(l, 1) >= "a" And usiro2.Substring(l, 1) <= "z" Then

                                g.DrawString(usiro2.Substring(l, 1), fonttype3, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 12 - 5 + 2)
                            Else

                                If usiro2.Substring(l, 1) = "^" Then

                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 12 + 2)
                                Else
                                    ' ß and á draw a root sign in the denominator with a short
                                    ' overbar (10 px for ß, 25 px for á) and turn on fukuso, which
                                    ' lowers the plain characters after them.
                                    If usiro2.Substring(l, 1) = "ß" Then

                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 8)
                                        fukuso = True
                                        g.DrawLine(pen1b, xx + xt + 15 + 15 * (l + 1), 25 + yy - 9, xx + xt + 15 + 15 * (l + 1) + 10, 25 + yy - 9)
                                    Else
                                        If usiro2.Substring(l, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 8)
                                            fukuso = True
                                            g.DrawLine(pen1b, xx + xt + 15 + 15 * (l + 1), 25 + yy - 9, xx + xt + 15 + 15 * (l + 1) + 25, 25 + yy - 9)
                                        Else
                                            If fukuso = False Then
                                                g.DrawString(usiro2.Substring(l, 1), fonttype1, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 12)
                                            Else
                                                g.DrawString(usiro2.Substring(l, 1), fonttype1, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 8)
                                            End If
                                        End If


                                    End If
                                End If

                            End If
                        Next

                        ' The bar length follows the denominator. With "123", wt2 = 44, so the bar
                        ' runs from xx + xt + 5 to xx + xt + 57, xt advances 56, and xtt grows by
                        ' 4.
                        wt2 = usiro2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + xt + 5, 25 + yy - 12, xx + xt + wt2 + 13, 25 + yy - 12)
                        xt = xt + wt2 + 7 + 5
                        xtt = xtt + usiro2.ToString.Length + 1
                    Else
                        ' The numerator is at least as long as the denominator, so the denominator
                        ' is shifted by wt, plus fuhyou when the numerator has a root. For "√3+1"
                        ' over "2", the shift is (4 - 1) * 7 + 2 = 23 px.
                        wt = (usiro1.ToString.Length - usiro2.ToString.Length) * 7
                        xs = xx + xt + 5
                        seisuu = 0
                        rutostart = 0
                        gyoutotal = 0
                        fuhyou = 0
                        gyoucheck = 0
                        For l = 0 To usiro1.Length - 1
                            If usiro1.Substring(l, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xs, yy - 12)
                                rutostart = xs + 15 + 5
                                xs = xs + 15 + 2
                                seisuu = 6
                                fuhyou = 2
                            ElseIf usiro1.Substring(l, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xs, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xs, yy - 4)
                                xs = xs + 14
                            ElseIf usiro1.Substring(l, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xs + 4, yy - 12)
                                xs = xs + 10
                            ElseIf usiro1.Substring(l, 1) >= "a" And usiro1.Substring(l, 1) <= "z" Then
                                g.DrawString(usiro1.Substring(l, 1), fonttype3, Brushes.Black, xs, yy - 12 - 5)
                                xs = xs + 14
                            Else
                                g.DrawString(usiro1.Substring(l, 1), fonttype1, Brushes.Black, xs, yy - 12)
                                xs = xs + 14
                            End If

                            If seisuu = 6 Then
                                If usiro1.Substring(l, 1) = "+" Or usiro1.Substring(l, 1) = "-" Then
                                    gyoucheck = xs + 5 - 14
                                End If
                            End If
                        Next
                        ' The overbar stops before a "+" or "-" that follows the root. For "√3+1"
                        ' starting at xs0, rutostart = xs0 + 20 and gyoucheck = xs0 + 36 while
                        ' gyoutotal = xs0 + 64, so the bar covers only "3". With no sign after the
                        ' root, it runs to gyoutotal.
                        If seisuu = 6 Then
                            gyoutotal = xs + 5
                            If gyoutotal > gyoucheck And gyoucheck > 0 Then
                                g.DrawLine(pen1b, rutostart, yy - 11, gyoucheck, yy - 11)
                            Else
                                g.DrawLine(pen1b, rutostart, yy - 11, gyoutotal, yy - 11)
                            End If
                        End If


                        For l = 0 To usiro2.Length - 1
                            If usiro2.Substring(l, 1) >= "a" And usiro2.Substring(l, 1) <= "z" Then
                                g.DrawString(usiro2.Substring(l, 1), fonttype3, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 12 - 5 + 2)
                            Else

                                If usiro2.Substring(l, 1) = "^" Then

                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 12 + 2)
                                Else
                                    If usiro2.Substring(l, 1) = "ß" Then

                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 8)
                                        fukuso = True
                                        g.DrawLine(pen1b, xx + xt + 15 + wt + fuhyou + 15 * (l + 1), 25 + yy - 9, xx + xt + 15 + wt + fuhyou + 15 * (l + 1) + 10, 25 + yy - 9)
                                    Else
                                        If usiro2.Substring(l, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 8)
                                            fukuso = True
                                            g.DrawLine(pen1b, xx + xt + 15 + wt + fuhyou + 15 * (l + 1), 25 + yy - 9, xx + xt + 15 + wt + fuhyou + 15 * (l + 1) + 25, 25 + yy - 9)
                                        Else
                                            If fukuso = False Then
                                                g.DrawString(usiro2.Substring(l, 1), fonttype1, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 12)
                                            Else

                                                g.DrawString(usiro2.Substring(l, 1), fonttype1, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 8)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' The bar length follows the numerator, plus 6 px when a root is present.
                        ' For "√3+1", wt2 = 61, the bar ends at xx + xt + 74, and xt advances 74.
                        wt2 = usiro1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + xt + 5, 25 + yy - 12, xx + xt + wt2 + 7 + seisuu, 25 + yy - 12)
                        xt = xt + wt2 + 7 + 5 + seisuu - 5
                        xtt = xtt + usiro1.ToString.Length + 1
                    End If


                End If
            Else
                ' Ordinary characters use the body font. Single-byte ones advance 14 px and count
                ' 1 unit, double-byte ones advance 28 px and count 2, and "°" advances only 12 px
                ' but still counts 2.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xt, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xt = xt + 14
                    xtt = xtt + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xt = xt + 12
                    Else
                        xt = xt + 28
                    End If
                    xtt = xtt + 2
                End If
            End If


            ' With su = 20, a line wraps once xtt reaches 40 units or xt passes 540 px. With su =
            ' 35, it wraps at 70 units or 945 px.
            If xtt >= su * 2 Or xt > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xt, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xtmae = xt
                xtt = 0
                yy = yy + gyou
                xt = 0
            End If
            st = st.Remove(0, 1)

        Next
        ' The scratch tile lives for the whole call and is released only after the last character.
        tempg.Dispose()
        tempimg.Dispose()

    End Sub

    ''' <summary>
    ''' Same marker layout as gyou2, drawn to g3, the 300x600 img3. This version has no Þ/Ý
    ''' switches, and its denominators handle only letters and plain characters. Root contents use
    ''' fntcc and fnt rather than the selected fonttype fonts.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, ByVal st As String, su As Integer)


        Dim xt As Integer
        Dim xtt As Integer
        Dim gyou As Integer
        Dim xtmae As Integer
        Dim wt2 As Integer
        Dim xs As Integer
        Dim seisuu As Integer
        Dim rutostart As Integer
        Dim gyoutotal As Integer
        Dim gyoucheck As Integer
        Dim tempimg As New Bitmap(50, 100)
        Dim tempg As Graphics = Graphics.FromImage(tempimg)

        Dim hitotu As String
        Dim start As Integer
        Dim temp As String


        gyou = 40
        yy = 12 + yy
        xt = 0
        xtt = 0
        Dim wt As Integer
        Dim fuhyou As Integer

        ' As in gyou2, the pass count is fixed by the starting length and the marker branches pad
        ' st with spaces so it never runs short.
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xt, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xt = xt + 22
                Else
                    xt = xt + 15
                End If
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("$")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g3.DrawString(hitotu, fnti, Brushes.Black, xx + xt + 3, yy)
                xt = xt + hitotu.Length * 32
                xtt = xtt + hitotu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Here the whole 50x100 tile is cleared before each bracket, not just the top
                ' rows.
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tempg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(tempimg, xx + xt + 5, yy - 12, 50, 200)
                xt = xt + 11
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tempg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(tempimg, xx + xt + 3, yy - 12, 50, 200)
                xt = xt + 14 - 5 + 3
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tempg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(tempimg, xx + xt + 5, yy - 12, 50, 200)
                xt = xt + 11
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                tempg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tempg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(tempimg, xx + xt + 3, yy - 12, 50, 200)
                xt = xt + 14 - 5 + 3
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("&")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g3.DrawString("√", fnt, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 19
                xtt = xtt + 1
                Dim bunsu As String = hitotu
                For k = 1 To hitotu.Length
                    If Strings.Left(bunsu, 1) >= "a" And Strings.Left(bunsu, i) < "{" Then
                        g3.DrawString(Strings.Left(bunsu, 1), fntcc, Brushes.Black, xx + xt, yy - 6 + 3)
                        If Strings.Left(bunsu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xt = xt + 18
                        Else
                            xt = xt + 18
                        End If
                        xtt = xtt + 1
                    ElseIf Strings.Left(bunsu, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + xt, yy)
                        xt = xt + 10
                        xtt = xtt + 1
                    ElseIf Strings.Left(bunsu, 1) >= "'" And Strings.Left(bunsu, 1) < ":" Then
                        g3.DrawString(Strings.Left(bunsu, 1), fnt, Brushes.Black, xx + xt, yy - 6 + 7)
                        xt = xt + 15
                        xtt = xtt + 1
                    Else
                        g3.DrawString(Strings.Left(bunsu, 1), fnt, Brushes.Black, xx + xt, yy - 6 + 7)
                        xt = xt + 23
                        xtt = xtt + 1
                    End If
                    bunsu = bunsu.Remove(0, 1)
                Next

                g3.DrawLine(pen1b, xx + xt - hitotu.Length * 16 + 10, yy + 1, xx + xt + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("@")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g3.DrawString(hitotu, fonttype1, Brushes.Black, xx + xt + 3, yy)
                xt = xt + hitotu.Length * 16
                xtt = xtt + hitotu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                start = st.IndexOf("¢")
                hitotu = Strings.Left(st, start)
                temp = ""
                For l = 1 To hitotu.Length + 2
                    temp = temp + " "
                Next
                st = st.Remove(0, start) + temp

                g3.DrawString(hitotu, fonttype1, Brushes.Black, xx + xt + 3, yy)
                If hitotu.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xt + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xt + 8, yy - 2, 36, 10, 185, 170)
                End If

                xt = xt + hitotu.Length * 16
                xtt = xtt + hitotu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xt + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xt + 3, yy + 8)
                xt = xt + 17
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xt + 3, yy)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xt + 3, yy - 12)
                xt = xt + 12
                xtt = xtt + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                start = st.IndexOf("/")
                Dim usiro1 = Strings.Left(st, start)
                st = st.Remove(0, start + 1) + "                   　  "
                start = st.IndexOf("#")
                Dim usiro2 = Strings.Left(st, start)
                st = st.Remove(0, start) + "                    　 "
                xt = xt + 2
                If usiro1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xt, yy)
                    xt = xt + 15
                    xtt = xtt + 1
                ElseIf usiro2 = "1" Then
                    g3.DrawString(usiro1, fonttype1, Brushes.Black, xx + xt, yy)
                    xt = xt + usiro1.Length * 15
                    xtt = xtt + usiro1.ToString.Length
                Else
                    If usiro1.ToString.Length < usiro2.ToString.Length Then
                        wt = (usiro2.ToString.Length - usiro1.ToString.Length) * 7
                        xs = xx + xt + 5
                        seisuu = 0
                        rutostart = 0
                        gyoutotal = 0
                        fuhyou = 0
                        gyoucheck = 0
                        For l = 0 To usiro1.Length - 1
                            If usiro1.Substring(l, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xs + wt, yy - 12)
                                rutostart = xs + 15 + 5
                                xs = xs + 15 + 2
                                ' Here each root's overbar is drawn as soon as the root sign is
                                ' met. Its length is 15 px per character from the root sign to the
                                ' end, minus 7, so root "√3" at the start of "√3" gives 15 * 2 - 7
                                ' = 23 px.
                                g3.DrawLine(pen1b, xs + wt, yy - 11, xs + wt + 15 * (usiro1.Length - l) - 7, yy - 11)
                                seisuu = 6
                                fuhyou = 2

                            ElseIf usiro1.Substring(l, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xs + wt, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xs + wt, yy - 4)
                                xs = xs + 14
                            ElseIf usiro1.Substring(l, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, xs + wt + 4, yy - 12)
                                xs = xs + 10
                            ElseIf usiro1.Substring(l, 1) >= "a" And usiro1.Substring(l, 1) <= "z" Then
                                g3.DrawString(usiro1.Substring(l, 1), fonttype3, Brushes.Black, xs + wt, yy - 12 - 5 + 2)
                                xs = xs + 14
                            Else
                                g3.DrawString(usiro1.Substring(l, 1), fonttype1, Brushes.Black, xs + wt, yy - 12)
                                xs = xs + 14
                            End If

                            If seisuu = 6 Then
                                If usiro1.Substring(l, 1) = "+" Or usiro1.Substring(l, 1) = "-" Then
                                    gyoucheck = xs + 5 - 14
                                End If
                            End If
                        Next

                        For l = 0 To usiro2.Length - 1
                            If usiro2.Substring(l, 1) >= "a" And usiro2.Substring(l, 1) <= "z" Then
                                g3.DrawString(usiro2.Substring(l, 1), fonttype3, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 12 - 5 + 2)
                            Else

                                g3.DrawString(usiro2.Substring(l, 1), fonttype1, Brushes.Black, xx + xt + 5 + 15 * l, 23 + yy - 12)
                            End If
                        Next

                        wt2 = usiro2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xt + 5, 25 + yy - 12, xx + xt + wt2 + 13, 25 + yy - 12)
                        xt = xt + wt2 + 7 + 5
                        xtt = xtt + usiro2.ToString.Length + 1
                    Else
                        wt = (usiro1.ToString.Length - usiro2.ToString.Length) * 7
                        xs = xx + xt + 5
                        seisuu = 0
                        rutostart = 0
                        gyoutotal = 0
                        fuhyou = 0
                        gyoucheck = 0
                        For l = 0 To usiro1.Length - 1
                            If usiro1.Substring(l, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xs, yy - 12)
                                rutostart = xs + 15 + 5
                                xs = xs + 15 + 2
                                seisuu = 6
                                fuhyou = 2

                            ElseIf usiro1.Substring(l, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xs, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xs, yy - 4)
                                xs = xs + 14
                            ElseIf usiro1.Substring(l, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, xs + 4, yy - 12)
                                xs = xs + 10
                            ElseIf usiro1.Substring(l, 1) >= "a" And usiro1.Substring(l, 1) <= "z" Then
                                g3.DrawString(usiro1.Substring(l, 1), fonttype3, Brushes.Black, xs, yy - 12 - 5 + 2)
                                xs = xs + 14
                            Else
                                g3.DrawString(usiro1.Substring(l, 1), fonttype1, Brushes.Black, xs, yy - 12)
                                xs = xs + 14
                            End If
                            If seisuu = 6 Then
                                If usiro1.Substring(l, 1) = "+" Or usiro1.Substring(l, 1) = "-" Then
                                    gyoucheck = xs + 5 - 14
                                End If
                            End If
                        Next

                        ' The same rule as gyou2 applies: the overbar ends before the last "+" or
                        ' "-" after the root, or at the numerator's end when there is none.
                        If seisuu = 6 Then
                            gyoutotal = xs + 5
                            If gyoutotal > gyoucheck And gyoucheck > 0 Then
                                g3.DrawLine(pen1b, rutostart, yy - 11, gyoucheck, yy - 11)
                            Else
                                g3.DrawLine(pen1b, rutostart, yy - 11, gyoutotal, yy - 11)
                            End If

                        End If

                        For l = 0 To usiro2.Length - 1
                            If usiro2.Substring(l, 1) >= "a" And usiro2.Substring(l, 1) <= "z" Then
                                g3.DrawString(usiro2.Substring(l, 1), fonttype3, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(usiro2.Substring(l, 1), fonttype1, Brushes.Black, xx + xt + 5 + wt + fuhyou + 15 * l, 23 + yy - 12)
                            End If
                        Next

                        wt2 = usiro1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + xt + 5, 25 + yy - 12, xx + xt + wt2 + 7 + seisuu, 25 + yy - 12)
                        xt = xt + wt2 + 7 + 5 + seisuu - 5
                        xtt = xtt + usiro1.ToString.Length + 1
                    End If


                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xt, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xt = xt + 14
                    xtt = xtt + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xt = xt + 12
                    Else
                        xt = xt + 28
                    End If
                    xtt = xtt + 2
                End If
            End If


            ' Same wrap rule as gyou2. Text laid out past img3's 300-px width is clipped rather
            ' than wrapped.
            If xtt >= su * 2 Or xt > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xt, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xtmae = xt
                xtt = 0
                yy = yy + gyou
                xt = 0
            End If
            st = st.Remove(0, 1)

        Next
        tempg.Dispose()
        tempimg.Dispose()

    End Sub

    ''' <summary>
    ''' Composes the whole sheet into img before the form shows it. Form51's options and arrays must
    ''' already be filled, because they are read here directly.
    ''' </summary>
    Private Sub Form54_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A bold or regular font set is chosen once. It affects every gyou2 call below, including
        ' the answer half.
        If Form51.RadioButton1.Checked = True Then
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

        Dim xx As Integer
        Dim yy As Integer

        ' Only indices 0 to 100 are copied, so mondai's upper slots stay Nothing.
        For i = 0 To 100
            mondai(i) = Form51.mondai(i)
            moniti(i) = Form51.moniti(i)
            monstkota(i) = Form51.monstkota(i)
            monkotas(i) = Form51.monkotas(i)
        Next

        ' img is cleared to white so the 1310x1940 sheet prints on a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' Two title forms: the first prefixes the text of Form51.TextBox1 and is drawn at x 190,
        ' the second is Form51.TextBox2 drawn at x 100.
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' Optional name box in the top-right corner, 550x60 at (740, 30).
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If


        Dim hshu As String
        Dim nshu As String
        Dim shu As String
        Dim num As String
        Dim start As Integer
        Dim fuhyou As Integer

        ' In this method xx acts as the vertical offset of the answer sheet (1040 px down) and yy
        ' as a horizontal indent. The answer header repeats the question header with "解答"
        ' appended.
        xx = 1040
        yy = 70

        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form51.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + xx)
        Else
            g.DrawString(Form51.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + xx)
        End If

        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + xx)
            g.DrawRectangle(pen1b, 740, 30 + xx, 550, 60)
        End If


        ' Values 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If


        ' Layout 1 places items mondai(7) to mondai(10) in two columns, odd i at x 0 and even i at
        ' x 650, so items 1 and 2 share y 180 and items 3 and 4 share y 560. gyou2 adds 12 to each
        ' y.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 200, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i + 6), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i + 6), 30)
                End If
            Next
        End If

        If moniti(1) = 1 Then
            gyou2(0, xx + 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(yy + 650, 190 * i + xx - 200 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(yy + 650, 190 * i + xx + 50 - 200 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(yy + 650, 190 * i + xx + 100 - 200 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If

                Else
                    gyou2(0, 190 * i + 190 + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(yy, 190 * i + 190 + xx - 200 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(yy, 190 * i + 190 + xx + 50 - 200 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(yy, 190 * i + 190 + xx + 100 - 200 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        ' Layout 3 uses items mondai(1) to mondai(4) in the same two-column grid as layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 200, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 30)
                End If
            Next
        End If


        ' The layout-3 answer block is placed at column offset 300 (plus 650 for even i). It holds
        ' monkotas(i) and monstkota(i+40) to (i+80) at fixed offsets 30 px apart, three 2-px rules
        ' at +40, +100 and +160, and "=" plus monkotas(i) at x 70 (or 720), 50 px below the item.
        If moniti(1) = 3 Then

            yy = 300

            For i = 1 To 4

                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")" + mondai(i), 35)
                    gyou2(yy + 650 + 100, 190 * i + xx - 200, monkotas(i), 35)
                    gyou2(yy + 650 + 43, 190 * i + xx - 200 + 30, monstkota(i + 40), 35)
                    gyou2(yy + 650 + 100, 190 * i + xx - 200 + 60, monstkota(i + 50), 35)
                    gyou2(yy + 650 + 150, 190 * i + xx - 200 + 90, monstkota(i + 60), 35)
                    gyou2(yy + 650 + 150, 190 * i + xx - 200 + 120, monstkota(i + 70), 35)
                    gyou2(yy + 650 + 210, 190 * i + xx - 200 + 150, monstkota(i + 80), 35)
                    gyou2(yy + 650 + 210, 190 * i + xx - 200 + 180, monstkota(i + 80), 35)

                    ' The rules end at column offset + 300 and start a few pixels left of the
                    ' entries they sit under.
                    g.DrawLine(pen2b, yy + 650 + 100 - 9, 190 * i + xx - 200 + 40, yy + 650 + 300, 190 * i + xx - 200 + 40)
                    g.DrawLine(pen2b, yy + 650 + 100 - 7, 190 * i + xx - 200 + 100, yy + 650 + 300, 190 * i + xx - 200 + 100)
                    g.DrawLine(pen2b, yy + 650 + 100 + 50, 190 * i + xx - 200 + 160, yy + 650 + 300, 190 * i + xx - 200 + 160)


                    gyou2(650 + 70, 190 * i + xx - 200 + 50, "=" + monkotas(i), 35)

                Else
                    gyou2(0, 190 * i + 190 + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")" + mondai(i), 35)
                    gyou2(yy + 100, 190 * i + 190 + xx - 200, monkotas(i), 35)
                    gyou2(yy + 43, 190 * i + 190 + xx - 200 + 30, monstkota(i + 40), 35)
                    gyou2(yy + 100, 190 * i + 190 + xx - 200 + 60, monstkota(i + 50), 35)
                    gyou2(yy + 150, 190 * i + 190 + xx - 200 + 90, monstkota(i + 60), 35)
                    gyou2(yy + 150, 190 * i + 190 + xx - 200 + 120, monstkota(i + 70), 35)
                    gyou2(yy + 210, 190 * i + 190 + xx - 200 + 150, monstkota(i + 80), 35)
                    gyou2(yy + 210, 190 * i + 190 + xx - 200 + 180, monstkota(i + 80), 35)

                    g.DrawLine(pen2b, yy + 100 - 9, 190 * i + 190 + xx - 200 + 40, yy + 300, 190 * i + 190 + xx - 200 + 40)
                    g.DrawLine(pen2b, yy + 100 - 9, 190 * i + 190 + xx - 200 + 100, yy + 300, 190 * i + 190 + xx - 200 + 100)
                    g.DrawLine(pen2b, yy + 100 + 50, 190 * i + 190 + xx - 200 + 160, yy + 300, 190 * i + 190 + xx - 200 + 160)


                    gyou2(70, 190 * i + 190 + xx - 200 + 50, "=" + monkotas(i), 35)
                End If

            Next
        End If


        ' From here xx is 0 for the question half, and fuhyou means the extra rule length, not the
        ' fraction offset used in gyou2.
        xx = 0
        yy = 0

        If moniti(10) = 3 Then
            fuhyou = 30
        Else
            fuhyou = 0
        End If

        ' Layout 4 splits each mondai(i+6) at its first two "\": "a\b\c" gives hshu "a", nshu "b"
        ' and shu "c". A string with fewer than two "\" makes Substring throw. Each part wraps at
        ' su = 15.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                hshu = ""
                nshu = ""
                shu = ""
                num = mondai(i + 6)
                start = num.IndexOf("\")
                hshu = num.Substring(0, start)
                num = num.Substring(start + 1)
                start = num.IndexOf("\")
                nshu = num.Substring(0, start)
                shu = num.Substring(start + 1)

                ' Relative to the label, nshu is drawn 100 px right and 30 px down, hshu 140 px
                ' right on the label's row, and shu 140 px right and 30 px down. A 180-px rule
                ' (210 px when moniti(10) = 3) sits 72 px down.
                If i Mod 2 = 0 Then
                    gyou2(650 + yy, 190 * i + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(650 + yy + 100, 190 * i + xx - 200 + 30, nshu, 15)
                    gyou2(650 + yy + 100 + 40, 190 * i + xx - 200, hshu, 15)
                    gyou2(650 + yy + 100 + 40, 190 * i + xx - 200 + 30, shu, 15)
                    g.DrawLine(pen1b, 650 + yy + 100, 190 * i + xx - 200 + 72, 650 + yy + 100 + 180 + fuhyou, 190 * i + xx - 200 + 72)
                Else
                    gyou2(0 + yy, 190 * i + 190 + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(100 + yy, 190 * i + 190 - 200 + xx + 30, nshu, 15)
                    gyou2(100 + yy + 40, 190 * i + 190 - 200 + xx, hshu, 15)
                    gyou2(100 + yy + 40, 190 * i + 190 - 200 + xx + 30, shu, 15)
                    g.DrawLine(pen1b, 100 + yy, 190 * i + xx + 190 - 200 + 72, 100 + yy + 180 + fuhyou, 190 * i + xx + 190 - 200 + 72)
                End If
            Next
        End If


        ' The same layout-4 drawing is repeated 1040 px lower for the answer sheet, adding
        ' monkotas(i+6) 60 px below hshu.
        xx = 1040
        yy = 0

        If moniti(1) = 4 Then

            gyou2(0, xx + 90, mondai(0), 20)
            For i = 1 To 4
                hshu = ""
                nshu = ""
                shu = ""
                num = mondai(i + 6)
                start = num.IndexOf("\")
                hshu = num.Substring(0, start)
                num = num.Substring(start + 1)
                start = num.IndexOf("\")
                nshu = num.Substring(0, start)
                shu = num.Substring(start + 1)

                If i Mod 2 = 0 Then
                    gyou2(650 + yy, 190 * i + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(650 + yy + 100, 190 * i + xx - 200 + 30, nshu, 15)
                    gyou2(650 + yy + 100 + 40, 190 * i + xx - 200, hshu, 15)
                    gyou2(650 + yy + 100 + 40, 190 * i + xx - 200 + 30, shu, 15)
                    g.DrawLine(pen1b, 650 + yy + 100, 190 * i + xx - 200 + 72, 650 + yy + 100 + 180 + fuhyou, 190 * i + xx - 200 + 72)
                    gyou2(650 + yy + 100 + 40, 190 * i + xx - 200 + 60, monkotas(i + 6), 15)

                Else
                    gyou2(0 + yy, 190 * i + 190 + xx - 200, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(100 + yy, 190 * i + 190 - 200 + xx + 30, nshu, 15)
                    gyou2(100 + yy + 40, 190 * i + 190 - 200 + xx, hshu, 15)
                    gyou2(100 + yy + 40, 190 * i + 190 - 200 + xx + 30, shu, 15)
                    g.DrawLine(pen1b, 100 + yy, 190 * i + xx + 190 - 200 + 72, 100 + yy + 180 + fuhyou, 190 * i + xx + 190 - 200 + 72)
                    gyou2(100 + yy + 40, 190 * i + xx + 190 - 200 + 60, monkotas(i + 6), 15)

                End If


            Next
        End If

        ' The picture box shows the live bitmap, which is also what printing and the clipboard
        ' copy use.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks whether to copy the sheet image to the clipboard and copies it on Yes.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim ms As DialogResult
        ms = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If ms = DialogResult.Yes Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub
End Class
