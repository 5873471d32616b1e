' Builds a tall worksheet image and lets the user view, print or copy it: the upper half holds six
' problems, and a second copy starting 1040 pixels lower repeats them with extra result lines. The
' Load handler picks a font set, copies the problem arrays from Form51, paints the page white,
' draws titles and an optional name box, and then places the problems in two columns according to
' the layout code in moniti(1). Every problem and result string goes through gyou2, which reads an
' inline markup of marker characters for fractions, roots, powers, tall brackets and italic
' letters, and wraps lines itself. The fonttype fields it relies on are set only in Load, so the
' drawing routines depend on Load running first. Button1 prints the picture-box image scaled into
' the page margins, and clicking the picture copies it to the clipboard.
Imports System.Drawing.Printing

Public Class Form53
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main page bitmap, 1310 by 1940 pixels, drawn through g by gyou2, gkakko and the Load
    ''' handler; the upper half uses y offsets from 0, the lower copy the same layout shifted down
    ''' by 1040, and Load finally hands this same object to PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Side bitmap, 300 by 600, that gyou23 and kakko draw onto through g3 instead of the main
    ''' page.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Font pool; Load copies either the plain or the bold set into fonttype1 to fonttype4, and the
    ''' drawing routines mostly go through those fields, though the italic-group and root-group
    ''' branches use fnt, fnti, fntt and fntcc directly.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, Drawing.FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, Drawing.FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, Drawing.FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, Drawing.FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, Drawing.FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, Drawing.FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, Drawing.FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, Drawing.FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, Drawing.FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, Drawing.FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws the thin fraction bars, root overbars and arcs; pen2b draws the 2-pixel rules of
    ''' layout 3.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random
    ''' <summary>
    ''' Problem data copied from Form51 in Load for indices 0 to 100: mondai holds the heading at 0
    ''' and the problem texts, monkotas and monstkota hold the extra lines drawn on the lower copy,
    ''' moniti(1) selects the layout and moniti(10) widens the layout-4 rule. mondai has room for
    ''' 121 entries but only the first 101 are filled.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Active fonts chosen in Load: fonttype1 for body text, fonttype2 for small digits, fonttype3
    ''' for Latin letters, fonttype4 for titles. They stay Nothing until Load runs, so gyou2 and
    ''' gyou23 must not be called earlier.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS, so a half-width character gives 1 and a
    ''' full-width one 2; gyou2 and gyou23 compare this with the character count to choose a
    ''' 14-pixel or a 28-pixel advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it;
    ''' sRight("abcde", 2) gives "de". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If

    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer than it;
    ''' sLeft("abcde", 2) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If

    End Function

    ''' <summary>
    ''' Runs the print flow: the print dialog picks the printer, then the page-setup dialog adjusts
    ''' the page, and printing starts only when both return OK in that order; the dialogs and the
    ''' document are disposed however the user leaves.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim PRDocument = New PrintDocument()
        AddHandler PRDocument.PrintPage, AddressOf pd_PrintPage

        Dim pdl = New PrintDialog()
        pdl.Document = PRDocument

        Dim pdpgs = New PageSetupDialog()
        pdpgs.Document = PRDocument
        ' With EnableMetric the dialog shows margins in millimetres, while the values set below
        ' are in hundredths of an inch, so 150 means 1.5 inches.
        pdpgs.EnableMetric = True

        ' Margins are set before the dialog opens, so they are the starting values the user sees
        ' and may change there.
        pdpgs.PageSettings.Margins.Top = 150
        pdpgs.PageSettings.Margins.Bottom = 150
        pdpgs.PageSettings.Margins.Right = 150
        pdpgs.PageSettings.Margins.Left = 150


        If pdl.ShowDialog() = DialogResult.OK Then
            If pdpgs.ShowDialog() = DialogResult.OK Then
                PRDocument.Print()
            End If
        End If
        ' Disposal comes after Print, which returns only once the page handler has produced the
        ' pages, so the document is not torn down mid-print.
        pdpgs.Dispose()
        pdl.Dispose()
        PRDocument.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the whole picture-box image stretched into the margin rectangle, so its proportions
    ''' follow the margins rather than the 1310 by 1940 bitmap, and ends after one page by clearing
    ''' HasMorePages.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim r As Rectangle
        r = e.MarginBounds

        'PictureBox1のイメージを描画
        e.Graphics.DrawImage(PictureBox1.Image, r)
        e.HasMorePages = False


    End Sub
    ''' <summary>
    ''' Draws a brace in fntc on a white 30 by 60 scratch bitmap and stretches it onto g3 at 30
    ''' pixels wide and bai pixels tall, shifted 10 left and 13 up from (xx, yy); with bai 120 the
    ''' brace is twice its drawn height. The white background covers whatever lay under that area.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace as kakko, but drawn onto the main page through g.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the markup string st onto g starting at (xx, yy): ii is the pen's x offset in pixels
    ''' and jj a width count in half-width columns, and a line breaks once jj reaches 2 * su or ii
    ''' passes 27 * su, moving down li = 40 pixels. The loop runs once per character of the original
    ''' st and removes the first character at the end of every pass; multi-character groups cut
    ''' their content out and pad st with spaces so those later removals still have characters to
    ''' take.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim ii As Integer
        Dim li As Integer
        Dim jj As Integer
        Dim ndx As Integer
        Dim jus As Integer
        Dim wid As Integer
        Dim ival As Integer
        Dim ival1 As Integer
        Dim ival2 As Integer
        Dim xmem3 As Integer
        Dim wstr As String
        Dim wstr1 As String
        Dim wstr2 As String
        Dim wstr3 As String
        Dim wstr4 As String

        ' Scratch bitmap for tall brackets: the glyph is drawn near its top and the whole 50 by
        ' 100 image is then stretched to 50 by 200 on the page.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' m_sol, once true, lowers later plain denominator characters by 4 pixels; the Þ marker
        ' and a root marker inside a denominator set it, and the Ý marker clears it.
        Dim m_sol As Boolean = False
        li = 40
        ' Text is drawn 12 pixels below the given y; raised digits and fraction numerators draw
        ' back above this line.
        yy = yy + 12
        ii = 0
        jj = 0
        Dim xmem1 As Integer
        Dim xmem2 As Integer
        Dim xroot As Integer
        Dim rootlen As Integer
        For i = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ' 英字
                m_sol = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                ' 英字日本語
                m_sol = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                ' Latin letters go in fonttype3, slightly raised; m and w take 22 pixels, other
                ' letters 15, and each counts as one column.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + ii, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    ii = ii + 22
                Else
                    ii = ii + 15
                End If
                jj = jj + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' Italic group $text$: after dropping the opening $, ndx is the closing $, the
                ' text is drawn in fnti and counted at 32 pixels per character. st is then cut to
                ' start at the closing $, removed at the end of this pass, and padded with spaces;
                ' with "$ab$cd" the text is "ab" and st becomes "$cd" followed by spaces.
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("$")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next
                st = st.Remove(0, ndx) & wstr1
                g.DrawString(wstr, fnti, Brushes.Black, xx + ii + 3, yy)
                ii = ii + wstr.Length * 32
                jj = jj + wstr.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels as an exponent; ~ and ¡ draw a
                ' small 3 or 4 on the text line.
                g.DrawString("2", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' Tall brackets: Í and Ì give parentheses, Ú and Ù braces. Only the top 35 rows of
                ' the scratch bitmap are whitened before the glyph is drawn, then the whole image
                ' is stretched to double height at the pen position.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + ii + 5, yy - 12, 50, 200)

                ii = ii + 11
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + ii + 3, yy - 12, 50, 200)
                ii = ii + 14 - 5 + 3
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + ii + 5, yy - 12, 50, 200)

                ii = ii + 11
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + ii + 3, yy - 12, 50, 200)
                ii = ii + 14 - 5 + 3
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Root group &text&: the group is cut out the same way as $text$, a √ is drawn,
                ' and the radicand follows character by character, letters taking 18 pixels, ^ a
                ' small 2 taking 10, characters from the apostrophe up to 9 in code order taking
                ' 15, and others 23.
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("&")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next j
                st = st.Remove(0, ndx) & wstr1
                g.DrawString("√", fnt, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 19
                jj = jj + 1
                wstr2 = wstr
                For j = 1 To wstr.Length
                    If Microsoft.VisualBasic.Left(wstr2, 1) >= "a" And Microsoft.VisualBasic.Left(wstr2, i) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(wstr2, 1), fonttype3, Brushes.Black, xx + ii, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(wstr2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            ii = ii + 18
                        Else
                            ii = ii + 18
                        End If
                        jj = jj + 1
                    ElseIf Microsoft.VisualBasic.Left(wstr2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + ii, yy)
                        ii = ii + 10
                        jj = jj + 1
                    ElseIf Microsoft.VisualBasic.Left(wstr2, 1) >= "'" And Microsoft.VisualBasic.Left(wstr2, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(wstr2, 1), fonttype1, Brushes.Black, xx + ii, yy - 6 + 7)
                        ii = ii + 15
                        jj = jj + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(wstr2, 1), fonttype1, Brushes.Black, xx + ii, yy - 6 + 7)
                        ii = ii + 23
                        jj = jj + 1
                    End If
                    wstr2 = wstr2.Remove(0, 1)
                Next
                ' Overbar at yy + 1, ending 5 pixels past the pen and starting wstr.Length * 16 -
                ' 10 pixels before it; with two digits the radicand spans 30 pixels and the bar
                ' starts 22 back, about 8 pixels into it.
                g.DrawLine(pen1b, xx + ii - wstr.Length * 16 + 10, yy + 1, xx + ii + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' Plain group @text@ draws its content in one call, counted at 16 pixels per
                ' character, so the line-break check cannot split it.
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("@")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next
                st = st.Remove(0, ndx) & wstr1
                g.DrawString(wstr, fonttype1, Brushes.Black, xx + ii + 3, yy)
                ii = ii + wstr.Length * 16
                jj = jj + wstr.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' Arc group ¢text¢ draws the text and an arc above it, 24 pixels wide for two
                ' characters and 36 for any other length, sweeping 170 degrees from 185.
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("¢")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next
                st = st.Remove(0, ndx) & wstr1
                g.DrawString(wstr, fonttype1, Brushes.Black, xx + ii + 3, yy)
                If wstr.Length = 2 Then
                    g.DrawArc(pen1b, xx + ii + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + ii + 8, yy - 2, 36, 10, 185, 170)
                End If
                ii = ii + wstr.Length * 16
                jj = jj + wstr.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' Æ stacks a + over a - ten pixels lower, giving a plus-minus sign 17 pixels wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + ii + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + ii + 3, yy + 8)
                ii = ii + 17
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' ^ is a small 2 on the text line, 12 pixels wide.
                g.DrawString("2", fonttype2, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then

                ' Fraction #num/den#: the text up to / becomes wstr3 and the text up to the
                ' closing # becomes wstr4, and st is left starting at that # and padded, the
                ' padding including a full-width space among the half-width ones. With "#1/3#"
                ' wstr3 is "1" and wstr4 is "3".
                st = st.Remove(0, 1) & "  "
                ndx = st.IndexOf("/")
                wstr3 = Microsoft.VisualBasic.Left(st, ndx)
                st = st.Remove(0, ndx + 1) & "                   　  "
                ndx = st.IndexOf("#")
                wstr4 = Microsoft.VisualBasic.Left(st, ndx)
                st = st.Remove(0, ndx) & "                    　 "

                ii = ii + 2
                ' A numerator of 0 prints just 0 and a denominator of 1 prints the numerator alone
                ' at 15 pixels per character, so whole numbers never get a bar.
                If wstr3 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + ii, yy)
                    ii = ii + 15
                    jj = jj + 1
                ElseIf wstr4 = "1" Then
                    g.DrawString(wstr3, fonttype1, Brushes.Black, xx + ii, yy)
                    ii = ii + wstr3.Length * 15
                    jj = jj + wstr3.ToString.Length
                Else
                    ' Numerator shorter than denominator: the numerator is shifted right by ival =
                    ' 7 pixels per extra denominator character to centre it, while the denominator
                    ' starts at the bar's left edge. With "#1/12#" ival is 7, so the 1 lands 12
                    ' pixels past the pen.
                    If wstr3.ToString.Length < wstr4.ToString.Length Then

                        ival = (wstr4.ToString.Length - wstr3.ToString.Length) * 7
                        xmem1 = xx + ii + 5
                        jus = 0
                        xmem2 = 0
                        xmem3 = 0
                        ival1 = 0
                        wid = 0

                        For mm = 0 To wstr3.Length - 1
                            ' A √ in the numerator sets jus to 6 and ival1 to 2, and records in
                            ' xroot and rootlen where the overbar starts and how many characters
                            ' it spans, from the √ to the end of the numerator.
                            If wstr3.Substring(mm, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xmem1 + ival, yy - 12)
                                xmem2 = xmem1 + 15 + 5
                                xmem1 = xmem1 + 15 + 2
                                jus = 6
                                ival1 = 2
                                xroot = xmem1
                                rootlen = wstr3.Length - wstr3.IndexOf("√")
                            ElseIf wstr3.Substring(mm, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xmem1 + ival, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xmem1 + ival, yy - 4)
                                xmem1 = xmem1 + 14
                            ElseIf wstr3.Substring(mm, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xmem1 + ival + 4, yy - 12)
                                xmem1 = xmem1 + 10

                            ElseIf wstr3.Substring(mm, 1) >= "a" And wstr3.Substring(mm, 1) <= "z" Then
                                g.DrawString(wstr3.Substring(mm, 1), fonttype3, Brushes.Black, xmem1 + ival, yy - 12 - 5 + 2)
                                xmem1 = xmem1 + 14
                            Else
                                g.DrawString(wstr3.Substring(mm, 1), fonttype1, Brushes.Black, xmem1 + ival, yy - 12)
                                xmem1 = xmem1 + 14
                            End If
                            If jus = 6 Then
                                If wstr3.Substring(mm, 1) = "+" Or wstr3.Substring(mm, 1) = "-" Then
                                    wid = xmem1 + 5 - 14
                                End If
                            End If
                        Next
                        ' Overbar 11 pixels above the text line from the root's start across
                        ' rootlen * 15 - 7 pixels; with "√3" rootlen is 2 and the bar is 23 pixels
                        ' long.
                        If wstr3.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, xroot + ival, yy - 11, xroot + ival + 15 * rootlen - 7, yy - 11)
                        End If

                        ' Denominator one row lower, 23 pixels under the numerator, at 15 pixels
                        ' per character from the bar's left edge; ß and á draw a root with a 10-
                        ' or 25-pixel overbar beside it and switch m_sol on, which drops the
                        ' following plain characters 4 pixels.
                        For mm = 0 To wstr4.Length - 1
                            If wstr4.Substring(mm, 1) >= "a" And wstr4.Substring(mm, 1) <= "z" Then
                                g.DrawString(wstr4.Substring(mm, 1), fonttype3, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 12 - 5 + 2)
                            ElseIf wstr4.Substring(mm, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 12 + 2)
                            ElseIf wstr4.Substring(mm, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 8)
                                m_sol = True
                                g.DrawLine(pen1b, xx + ii + 15 + 15 * (mm + 1), 25 + yy - 9, xx + ii + 15 + 15 * (mm + 1) + 10, 25 + yy - 9)

                            ElseIf wstr4.Substring(mm, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 8)
                                m_sol = True
                                g.DrawLine(pen1b, xx + ii + 15 + 15 * (mm + 1), 25 + yy - 9, xx + ii + 15 + 15 * (mm + 1) + 25, 25 + yy - 9)
                            Else
                                If m_sol = False Then
                                    g.DrawString(wstr4.Substring(mm, 1), fonttype1, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 12)
                                Else
                                    g.DrawString(wstr4.Substring(mm, 1), fonttype1, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length from the denominator, 13 pixels per character plus 5; with
                        ' "#1/12#" ival2 is 31, the bar runs from 5 to 44 pixels past the pen, ii
                        ' then advances 43, and jj counts the denominator plus one.
                        ival2 = wstr4.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + ii + 5, 25 + yy - 12, xx + ii + ival2 + 13, 25 + yy - 12)
                        ii = ii + ival2 + 7 + 5
                        jj = jj + wstr4.ToString.Length + 1
                    Else

                        ' Numerator at least as long as the denominator: the numerator starts at
                        ' the bar's left edge and the denominator is shifted right by ival = 7
                        ' pixels per missing character, plus ival1 = 2 more when the numerator
                        ' holds a root.
                        ival = (wstr3.ToString.Length - wstr4.ToString.Length) * 7
                        xmem1 = xx + ii + 5
                        jus = 0
                        xmem2 = 0
                        xmem3 = 0
                        ival1 = 0
                        wid = 0

                        For mm = 0 To wstr3.Length - 1
                            If wstr3.Substring(mm, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xmem1, yy - 12)
                                xmem2 = xmem1 + 15 + 5
                                xmem1 = xmem1 + 15 + 2
                                jus = 6
                                ival1 = 2
                            ElseIf wstr3.Substring(mm, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xmem1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xmem1, yy - 4)
                                xmem1 = xmem1 + 14
                            ElseIf wstr3.Substring(mm, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xmem1 + 4, yy - 12)
                                xmem1 = xmem1 + 10
                            ElseIf wstr3.Substring(mm, 1) >= "a" And wstr3.Substring(mm, 1) <= "z" Then
                                g.DrawString(wstr3.Substring(mm, 1), fonttype3, Brushes.Black, xmem1, yy - 12 - 5)
                                xmem1 = xmem1 + 14
                            Else
                                g.DrawString(wstr3.Substring(mm, 1), fonttype1, Brushes.Black, xmem1, yy - 12)
                                xmem1 = xmem1 + 14
                            End If
                            ' After a root, each + or - moves wid to just left of that sign, so
                            ' the overbar below can stop before it.
                            If jus = 6 Then
                                If wstr3.Substring(mm, 1) = "+" Or wstr3.Substring(mm, 1) = "-" Then
                                    wid = xmem1 + 5 - 14
                                End If
                            End If
                        Next
                        ' The root overbar runs from 20 pixels past the √ start to 5 pixels past
                        ' the numerator end, or stops at wid when a + or - followed the root; in
                        ' "√5+1" it runs from 20 to 36 past the √ start and covers only the 5.
                        If jus = 6 Then
                            xmem3 = xmem1 + 5
                            If xmem3 > wid And wid > 0 Then
                                g.DrawLine(pen1b, xmem2, yy - 11, wid, yy - 11)
                            Else
                                g.DrawLine(pen1b, xmem2, yy - 11, xmem3, yy - 11)
                            End If
                        End If

                        For mm = 0 To wstr4.Length - 1
                            If wstr4.Substring(mm, 1) >= "a" And wstr4.Substring(mm, 1) <= "z" Then
                                g.DrawString(wstr4.Substring(mm, 1), fonttype3, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 12 - 5 + 2)
                            ElseIf wstr4.Substring(mm, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 12 + 2)
                            ElseIf wstr4.Substring(mm, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 8)
                                m_sol = True
                                g.DrawLine(pen1b, xx + ii + 15 + ival + ival1 + 15 * (mm + 1), 25 + yy - 9, xx + ii + 15 + ival + ival1 + 15 * (mm + 1) + 10, 25 + yy - 9)

                            ElseIf wstr4.Substring(mm, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 8)
                                m_sol = True
                                g.DrawLine(pen1b, xx + ii + 15 + ival + ival1 + 15 * (mm + 1), 25 + yy - 9, xx + ii + 15 + ival + ival1 + 15 * (mm + 1) + 25, 25 + yy - 9)

                            Else
                                If m_sol = False Then
                                    g.DrawString(wstr4.Substring(mm, 1), fonttype1, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 12)
                                Else
                                    g.DrawString(wstr4.Substring(mm, 1), fonttype1, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 8)
                                End If
                            End If
                        Next

                        ' Bar length from the numerator, 14 pixels per character plus 5, extended
                        ' by jus when a root is present; ii advances by ival2 + 7 + jus and jj by
                        ' the numerator length plus one. With "#12/5#" ival2 is 33 and ii grows by
                        ' 40.
                        ival2 = wstr3.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + ii + 5, 25 + yy - 12, xx + ii + ival2 + 7 + jus, 25 + yy - 12)

                        ii = ii + ival2 + 7 + 5 + jus - 5
                        jj = jj + wstr3.ToString.Length + 1

                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1; a half-width one advances 14 pixels
                ' and one column, a full-width one 28 pixels and two columns, except the degree
                ' sign, which advances 12.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + ii, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    ii = ii + 14
                    jj = jj + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        ii = ii + 12
                    Else
                        ii = ii + 28
                    End If
                    jj = jj + 2
                End If
            End If
            ' Line break: with su 20 it fires at 40 columns or past 540 pixels. The current
            ' character is still at position 1 of st, so Mid(st, 2, 1) is the next one; if it is a
            ' full stop or comma it is drawn at the end of this line and dropped, with a space
            ' appended to keep the length, so no line starts with that punctuation.
            If jj >= su * 2 Or ii > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ii, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                xmem2 = ii
                jj = 0
                yy = yy + li
                ii = 0
            End If
            ' This removal is what moves st forward each pass; after a group it takes away the
            ' closing marker.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()


    End Sub
    ''' <summary>
    ''' This is the same markup engine as gyou2, drawing onto g3 (img3). In this version, the
    ''' fraction denominator only distinguishes letters from other characters.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim ii As Integer
        Dim li As Integer
        Dim jj As Integer
        Dim ndx As Integer
        Dim jus As Integer
        Dim wid As Integer
        Dim ival As Integer
        Dim ival1 As Integer
        Dim ival2 As Integer
        Dim xmem3 As Integer
        Dim wstr As String
        Dim wstr1 As String
        Dim wstr2 As String
        Dim wstr3 As String
        Dim wstr4 As String
        ' Same layout state as gyou2 but drawn onto g3; this routine has no m_sol switch and no
        ' branches for the Þ or Ý markers.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        li = 40
        yy = yy + 12
        ii = 0
        jj = 0
        Dim xmem1 As Integer
        Dim xmem2 As Integer
        For i = 1 To st.Length
            ' Only a to z count as letters here, drawn in fonttype3 with the same 22- or 15-pixel
            ' advance as gyou2.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + ii, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    ii = ii + 22
                Else
                    ii = ii + 15
                End If
                jj = jj + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' The $, &, @ and ¢ groups are cut out and padded exactly as in gyou2.
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("$")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next
                st = st.Remove(0, ndx) & wstr1
                g3.DrawString(wstr, fnti, Brushes.Black, xx + ii + 3, yy)
                ii = ii + wstr.Length * 32
                jj = jj + wstr.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The whole 50 by 100 scratch bitmap is whitened before each bracket, then
                ' stretched to 50 by 200.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + ii + 5, yy - 12, 50, 200)
                ii = ii + 11
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + ii + 3, yy - 12, 50, 200)
                ii = ii + 14 - 5 + 3
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + ii + 5, yy - 12, 50, 200)
                ii = ii + 11
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + ii + 3, yy - 12, 50, 200)
                ii = ii + 14 - 5 + 3
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("&")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next j
                st = st.Remove(0, ndx) & wstr1
                g3.DrawString("√", fnt, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 19
                jj = jj + 1
                wstr2 = wstr
                For j = 1 To wstr.Length

                    ' Inside a root group, letters use fntcc and other characters fnt, so the
                    ' radicand does not follow the bold set chosen in Load.
                    If Microsoft.VisualBasic.Left(wstr2, 1) >= "a" And Microsoft.VisualBasic.Left(wstr2, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(wstr2, 1), fntcc, Brushes.Black, xx + ii, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(wstr2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            ii = ii + 18
                        Else
                            ii = ii + 18
                        End If
                        jj = jj + 1
                    ElseIf Microsoft.VisualBasic.Left(wstr2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + ii, yy)
                        ii = ii + 10
                        jj = jj + 1
                    ElseIf Microsoft.VisualBasic.Left(wstr2, 1) >= "'" And Microsoft.VisualBasic.Left(wstr2, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(wstr2, 1), fnt, Brushes.Black, xx + ii, yy - 6 + 7)
                        ii = ii + 15
                        jj = jj + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(wstr2, 1), fnt, Brushes.Black, xx + ii, yy - 6 + 7)
                        ii = ii + 23
                        jj = jj + 1
                    End If
                    wstr2 = wstr2.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + ii - wstr.Length * 16 + 10, yy + 1, xx + ii + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("@")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next
                st = st.Remove(0, ndx) & wstr1
                g3.DrawString(wstr, fonttype1, Brushes.Black, xx + ii + 3, yy)
                ii = ii + wstr.Length * 16
                jj = jj + wstr.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                ndx = st.IndexOf("¢")
                wstr = Microsoft.VisualBasic.Left(st, ndx)
                wstr1 = ""
                For j = 1 To wstr.Length + 2
                    wstr1 = wstr1 & " "
                Next
                st = st.Remove(0, ndx) & wstr1
                g3.DrawString(wstr, fonttype1, Brushes.Black, xx + ii + 3, yy)
                If wstr.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ii + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + ii + 8, yy - 2, 36, 10, 185, 170)
                End If
                ii = ii + wstr.Length * 16
                jj = jj + wstr.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + ii + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + ii + 3, yy + 8)
                ii = ii + 17
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ii + 3, yy)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ii + 3, yy - 12)
                ii = ii + 12
                jj = jj + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then

                ' Fraction parsing and its shortcuts for a numerator of 0 and a denominator of 1
                ' match gyou2.
                st = st.Remove(0, 1) & "  "
                ndx = st.IndexOf("/")
                wstr3 = Microsoft.VisualBasic.Left(st, ndx)
                st = st.Remove(0, ndx + 1) & "                   　  "
                ndx = st.IndexOf("#")
                wstr4 = Microsoft.VisualBasic.Left(st, ndx)
                st = st.Remove(0, ndx) & "                    　 "

                ii = ii + 2
                If wstr3 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ii, yy)
                    ii = ii + 15
                    jj = jj + 1
                ElseIf wstr4 = "1" Then
                    g3.DrawString(wstr3, fonttype1, Brushes.Black, xx + ii, yy)
                    ii = ii + wstr3.Length * 15
                    jj = jj + wstr3.ToString.Length
                Else
                    If wstr3.ToString.Length < wstr4.ToString.Length Then
                        ival = (wstr4.ToString.Length - wstr3.ToString.Length) * 7
                        xmem1 = xx + ii + 5
                        jus = 0
                        xmem2 = 0
                        xmem3 = 0
                        ival1 = 0
                        wid = 0

                        For mm = 0 To wstr3.Length - 1
                            ' Here the numerator's overbar is drawn as soon as the √ is met, from
                            ' just past the sign across 15 pixels per remaining character less 7;
                            ' with "√3" that is 23 pixels.
                            If wstr3.Substring(mm, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xmem1 + ival, yy - 12)
                                xmem2 = xmem1 + 15 + 5
                                xmem1 = xmem1 + 15 + 2
                                g3.DrawLine(pen1b, xmem1 + ival, yy - 11, xmem1 + ival + 15 * (wstr3.Length - mm) - 7, yy - 11)
                                jus = 6
                                ival1 = 2
                            ElseIf wstr3.Substring(mm, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xmem1 + ival, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xmem1 + ival, yy - 4)
                                xmem1 = xmem1 + 14
                            ElseIf wstr3.Substring(mm, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, xmem1 + ival + 4, yy - 12)
                                xmem1 = xmem1 + 10
                            ElseIf wstr3.Substring(mm, 1) >= "a" And wstr3.Substring(mm, 1) <= "z" Then
                                g3.DrawString(wstr3.Substring(mm, 1), fonttype3, Brushes.Black, xmem1 + ival, yy - 12 - 5 + 2)
                                xmem1 = xmem1 + 14
                            Else
                                g3.DrawString(wstr3.Substring(mm, 1), fonttype1, Brushes.Black, xmem1 + ival, yy - 12)
                                xmem1 = xmem1 + 14
                            End If
                            If jus = 6 Then
                                If wstr3.Substring(mm, 1) = "+" Or wstr3.Substring(mm, 1) = "-" Then
                                    wid = xmem1 + 5 - 14
                                End If
                            End If
                        Next

                        For mm = 0 To wstr4.Length - 1
                            If wstr4.Substring(mm, 1) >= "a" And wstr4.Substring(mm, 1) <= "z" Then
                                g3.DrawString(wstr4.Substring(mm, 1), fonttype3, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(wstr4.Substring(mm, 1), fonttype1, Brushes.Black, xx + ii + 5 + 15 * mm, 23 + yy - 12)

                            End If
                        Next
                        ' Same bar length and pen advance as gyou2: 13 pixels per denominator
                        ' character plus 5.
                        ival2 = wstr4.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + ii + 5, 25 + yy - 12, xx + ii + ival2 + 13, 25 + yy - 12)
                        ii = ii + ival2 + 7 + 5
                        jj = jj + wstr4.ToString.Length + 1
                    Else
                        ival = (wstr3.ToString.Length - wstr4.ToString.Length) * 7
                        xmem1 = xx + ii + 5
                        jus = 0
                        xmem2 = 0
                        xmem3 = 0
                        ival1 = 0
                        wid = 0

                        For mm = 0 To wstr3.Length - 1
                            If wstr3.Substring(mm, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xmem1, yy - 12)
                                xmem2 = xmem1 + 15 + 5
                                xmem1 = xmem1 + 15 + 2
                                jus = 6
                                ival1 = 2
                            ElseIf wstr3.Substring(mm, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xmem1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xmem1, yy - 4)
                                xmem1 = xmem1 + 14
                            ElseIf wstr3.Substring(mm, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, xmem1 + 4, yy - 12)
                                xmem1 = xmem1 + 10
                            ElseIf wstr3.Substring(mm, 1) >= "a" And wstr3.Substring(mm, 1) <= "z" Then
                                g3.DrawString(wstr3.Substring(mm, 1), fonttype3, Brushes.Black, xmem1, yy - 12 - 5 + 2)
                                xmem1 = xmem1 + 14
                            Else
                                g3.DrawString(wstr3.Substring(mm, 1), fonttype1, Brushes.Black, xmem1, yy - 12)
                                xmem1 = xmem1 + 14
                            End If
                            If jus = 6 Then
                                If wstr3.Substring(mm, 1) = "+" Or wstr3.Substring(mm, 1) = "-" Then
                                    wid = xmem1 + 5 - 14
                                End If
                            End If
                        Next
                        ' Root overbar over the numerator, cut at wid when a + or - follows the
                        ' root, as in gyou2.
                        If jus = 6 Then
                            xmem3 = xmem1 + 5
                            If xmem3 > wid And wid > 0 Then
                                g3.DrawLine(pen1b, xmem2, yy - 11, wid, yy - 11)
                            Else
                                g3.DrawLine(pen1b, xmem2, yy - 11, xmem3, yy - 11)
                            End If
                        End If

                        For mm = 0 To wstr4.Length - 1
                            If wstr4.Substring(mm, 1) >= "a" And wstr4.Substring(mm, 1) <= "z" Then
                                g3.DrawString(wstr4.Substring(mm, 1), fonttype3, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(wstr4.Substring(mm, 1), fonttype1, Brushes.Black, xx + ii + 5 + ival + ival1 + 15 * mm, 23 + yy - 12)
                            End If
                        Next

                        ival2 = wstr3.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + ii + 5, 25 + yy - 12, xx + ii + ival2 + 7 + jus, 25 + yy - 12)

                        ii = ii + ival2 + 7 + 5 + jus - 5
                        jj = jj + wstr3.ToString.Length + 1

                    End If
                End If
            Else
                ' Plain characters advance as in gyou2, with LenB deciding between half-width and
                ' full-width.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + ii, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    ii = ii + 14
                    jj = jj + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        ii = ii + 12
                    Else
                        ii = ii + 28
                    End If
                    jj = jj + 2
                End If
            End If
            ' Same line-break and punctuation rule as gyou2.
            If jj >= su * 2 Or ii > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ii, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                xmem2 = ii
                jj = 0
                yy = yy + li
                ii = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()


    End Sub

    ''' <summary>
    ''' Composes the page in a fixed order: choose fonts, copy data, clear to white, draw titles,
    ''' then draw problems by layout code; the upper half uses offsets from 0 and the lower copy
    ''' mataa = 1040.
    ''' </summary>
    Private Sub Form53_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mataa As Integer
        Dim i As String
        Dim j As String
        Dim g1 As String
        Dim g2 As String
        Dim mm As Integer
        Dim rr As Integer
        Dim haba As Integer
        ' RadioButton1 on Form51 selects the bold font set; otherwise the plain one is used.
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


        ' Copies indices 0 to 100, so Form51's arrays must hold at least 101 entries or the copy
        ' throws.
        For ii = 0 To 100
            mondai(ii) = Form51.mondai(ii)
            moniti(ii) = Form51.moniti(ii)
            monstkota(ii) = Form51.monstkota(ii)
            monkotas(ii) = Form51.monkotas(ii)
        Next
        ' White background over the whole page, since a new Bitmap starts transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title: with RadioButton40 a fixed prefix plus TextBox1 at x 190, otherwise TextBox2 at x
        ' 100; RadioButton3 adds a name line in a 550 by 60 box at the top right.
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)

        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' mataa moves drawing onto the lower copy, which repeats the title with an extra suffix;
        ' rr is the indent of the result lines in layout 1.
        mataa = 1040
        rr = 70
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form51.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + mataa)

        Else
            g.DrawString(Form51.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + mataa)
        End If

        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + mataa)
            g.DrawRectangle(pen1b, 740, 30 + mataa, 550, 60)
        End If

        ' Codes 2 and 22 are drawn exactly like layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' Upper half for layout 1: heading mondai(0) at y 90 wrapping at 20, then six problems
        ' with full-width numbers in two columns. Odd problems sit at x 0, y = 125 * ii + 25, even
        ' ones at x 650, y = 125 * ii - 100, so problems 1 and 2 share y 150, 3 and 4 y 400, and 5
        ' and 6 y 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)

            For ii = 1 To 6
                If ii Mod 2 = 0 Then
                    gyou2(650, 125 * ii - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")  " & mondai(ii), 30)
                Else
                    gyou2(0, 125 * ii + 125 - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")  " & mondai(ii), 30)
                End If
            Next
        End If

        ' Lower copy for layout 1: each problem is repeated wrapping at 35, and up to three lines
        ' monstkota(ii), monstkota(ii + 10) and monstkota(ii + 20) follow 50, 100 and 150 pixels
        ' lower, indented 70 and prefixed with =; empty entries are skipped.
        If moniti(1) = 1 Then
            gyou2(0, 90 + mataa, mondai(0), 20)

            For ii = 1 To 6
                If ii Mod 2 = 0 Then
                    gyou2(650, 125 * ii + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")  " & mondai(ii), 35)
                    If monstkota(ii) <> "" Then
                        gyou2(rr + 650, 125 * ii + mataa - 100 + 50, "=" & monstkota(ii), 35)
                    End If
                    If monstkota(ii + 10) <> "" Then
                        gyou2(rr + 650, 125 * ii + mataa + 50 - 100 + 50, "=" & monstkota(ii + 10), 35)
                    End If
                    If monstkota(ii + 20) <> "" Then
                        gyou2(rr + 650, 125 * ii + mataa + 100 - 100 + 50, "=" & monstkota(ii + 20), 35)
                    End If


                Else
                    gyou2(0, 125 * ii + 125 + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")  " & mondai(ii), 35)
                    If monstkota(ii) <> "" Then
                        gyou2(rr, 125 * ii + 125 + mataa - 100 + 50, "=" & monstkota(ii), 35)
                    End If
                    If monstkota(ii + 10) <> "" Then
                        gyou2(rr, 125 * ii + 125 + mataa + 50 - 100 + 50, "=" & monstkota(ii + 10), 35)
                    End If
                    If monstkota(ii + 20) <> "" Then
                        gyou2(rr, 125 * ii + 125 + mataa + 100 - 100 + 50, "=" & monstkota(ii + 20), 35)
                    End If
                End If
            Next
        End If

        ' Layout 3 draws the same upper half as layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)

            For ii = 1 To 6
                If ii Mod 2 = 0 Then
                    gyou2(650, 125 * ii - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")  " & mondai(ii), 30)
                Else
                    gyou2(0, 125 * ii + 125 - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")  " & mondai(ii), 30)
                End If
            Next
        End If

        ' Lower copy for layout 3: rr 300 places a block to the right of each problem, with
        ' monkotas(ii) on top, monstkota(ii + 40) to monstkota(ii + 80) stacked 30 pixels apart at
        ' growing x offsets, three 2-pixel rules at 40, 100 and 160 below the problem line, and =
        ' monkotas(ii) 50 below near the left. An empty entry draws nothing, because gyou2's loop
        ' then runs zero times.
        If moniti(1) = 3 Then
            rr = 300

            For ii = 1 To 6
                If ii Mod 2 = 0 Then
                    gyou2(650, 125 * ii + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & mondai(ii), 35)
                    gyou2(rr + 650 + 100, 125 * ii + mataa - 100, monkotas(ii), 35)

                    gyou2(rr + 650 + 43, 125 * ii + mataa - 100 + 30, monstkota(ii + 40), 35)
                    gyou2(rr + 650 + 100, 125 * ii + mataa - 100 + 60, monstkota(ii + 50), 35)
                    gyou2(rr + 650 + 150, 125 * ii + mataa - 100 + 90, monstkota(ii + 60), 35)
                    gyou2(rr + 650 + 150, 125 * ii + mataa - 100 + 120, monstkota(ii + 70), 35)
                    gyou2(rr + 650 + 210, 125 * ii + mataa - 100 + 150, monstkota(ii + 80), 35)
                    gyou2(rr + 650 + 210, 125 * ii + mataa - 100 + 180, monstkota(ii + 80), 35)
                    g.DrawLine(pen2b, rr + 650 + 100 - 9, 125 * ii + mataa - 100 + 40, rr + 650 + 300, 125 * ii + mataa - 100 + 40)
                    g.DrawLine(pen2b, rr + 650 + 100 - 7, 125 * ii + mataa - 100 + 100, rr + 650 + 300, 125 * ii + mataa - 100 + 100)
                    g.DrawLine(pen2b, rr + 650 + 100 + 50, 125 * ii + mataa - 100 + 160, rr + 650 + 300, 125 * ii + mataa - 100 + 160)
                    gyou2(720, 125 * ii + mataa - 100 + 50, "=" & monkotas(ii), 35)

                Else
                    gyou2(0, 125 * ii + 125 + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & mondai(ii), 35)
                    gyou2(rr + 100, 125 * ii + 125 + mataa - 100, monkotas(ii), 35)
                    gyou2(rr + 43, 125 * ii + 125 + mataa - 100 + 30, monstkota(ii + 40), 35)
                    gyou2(rr + 100, 125 * ii + 125 + mataa - 100 + 60, monstkota(ii + 50), 35)
                    gyou2(rr + 150, 125 * ii + 125 + mataa - 100 + 90, monstkota(ii + 60), 35)
                    gyou2(rr + 150, 125 * ii + 125 + mataa - 100 + 120, monstkota(ii + 70), 35)
                    gyou2(rr + 210, 125 * ii + 125 + mataa - 100 + 150, monstkota(ii + 80), 35)
                    gyou2(rr + 210, 125 * ii + 125 + mataa - 100 + 180, monstkota(ii + 80), 35)
                    g.DrawLine(pen2b, rr + 100 - 9, 125 * ii + 125 + mataa - 100 + 40, rr + 300, 125 * ii + 125 + mataa - 100 + 40)
                    g.DrawLine(pen2b, rr + 100 - 9, 125 * ii + 125 + mataa - 100 + 100, rr + 300, 125 * ii + 125 + mataa - 100 + 100)
                    g.DrawLine(pen2b, rr + 100 + 50, 125 * ii + 125 + mataa - 100 + 160, rr + 300, 125 * ii + 125 + mataa - 100 + 160)
                    gyou2(70, 125 * ii + 125 + mataa - 100 + 50, "=" & monkotas(ii), 35)
                End If
            Next
        End If
        ' The upper half of layout 4 is drawn with mataa 0; haba lengthens its rule by 30 pixels
        ' when moniti(10) is 3.
        mataa = 0
        If moniti(10) = 3 Then
            haba = 30
        Else
            haba = 0
        End If
        ' Layout 4: each mondai(ii) must hold three fields split by backslashes; with "a\b\c", i
        ' is a, j is b and g1 is c. A missing backslash makes IndexOf return -1 and Substring
        ' throw.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)

            For ii = 1 To 6

                i = ""
                j = ""
                g1 = ""
                g2 = mondai(ii)
                mm = g2.IndexOf("\")
                i = g2.Substring(0, mm)
                g2 = g2.Substring(mm + 1)
                mm = g2.IndexOf("\")
                j = g2.Substring(0, mm)
                g1 = g2.Substring(mm + 1)
                ' j sits on the lower row at the left, i on the upper row 40 pixels further right
                ' and g1 below i, with a rule 72 pixels under the row spanning 180 pixels plus
                ' haba.
                If ii Mod 2 = 0 Then
                    gyou2(650, 125 * ii + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(750, 125 * ii + mataa - 100 + 30, j, 15)
                    gyou2(790, 125 * ii + mataa - 100, i, 15)
                    gyou2(790, 125 * ii + mataa - 100 + 30, g1, 15)
                    g.DrawLine(pen1b, 750, 125 * ii + mataa - 100 + 72, 930 + haba, 125 * ii + mataa - 100 + 72)
                Else
                    gyou2(0, 125 * ii + 125 + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100, 125 * ii + 125 - 100 + mataa + 30, j, 15)
                    gyou2(140, 125 * ii + 125 - 100 + mataa, i, 15)
                    gyou2(140, 125 * ii + 125 - 100 + mataa + 30, g1, 15)
                    g.DrawLine(pen1b, 100, 125 * ii + 125 - 100 + 72, 280 + haba, 125 * ii + 125 - 100 + 72)
                End If

            Next
        End If
        ' The lower copy of layout 4 uses the same positions shifted by mataa 1040 and adds
        ' monkotas(ii) 60 pixels below i.
        rr = 0
        mataa = 1040
        If moniti(1) = 4 Then
            For ii = 1 To 6

                i = ""
                j = ""
                g1 = ""
                g2 = mondai(ii)
                mm = g2.IndexOf("\")
                i = g2.Substring(0, mm)
                g2 = g2.Substring(mm + 1)
                mm = g2.IndexOf("\")
                j = g2.Substring(0, mm)
                g1 = g2.Substring(mm + 1)
                If ii Mod 2 = 0 Then
                    gyou2(650 + rr, 125 * ii + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + rr + 100, 125 * ii + mataa - 100 + 30, j, 15)
                    gyou2(650 + rr + 100 + 40, 125 * ii + mataa - 100, i, 15)
                    gyou2(650 + rr + 100 + 40, 125 * ii + mataa - 100 + 30, g1, 15)
                    g.DrawLine(pen1b, 650 + rr + 100, 125 * ii + mataa - 100 + 72, 650 + rr + 100 + 180 + haba, 125 * ii + mataa - 100 + 72)
                    gyou2(650 + rr + 100 + 40, 125 * ii + mataa - 100 + 60, monkotas(ii), 15)
                Else
                    gyou2(0 + rr, 125 * ii + 125 + mataa - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + rr, 125 * ii + 125 - 100 + mataa + 30, j, 15)
                    gyou2(100 + rr + 40, 125 * ii + 125 - 100 + mataa, i, 15)
                    gyou2(100 + rr + 40, 125 * ii + 125 - 100 + mataa + 30, g1, 15)
                    g.DrawLine(pen1b, 100 + rr, 125 * ii + mataa + 125 - 100 + 72, 100 + rr + 180 + haba, 125 * ii + mataa + 125 - 100 + 72)
                    gyou2(100 + rr + 40, 125 * ii + mataa + 125 - 100 + 60, monkotas(ii), 15)
                End If

            Next
        End If
        ' The picture box gets the img object itself, so printing and the clipboard copy both use
        ' this bitmap.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then places the image on the clipboard; the True argument keeps it
    ''' there after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim dr As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If dr = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If

            End With


            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
