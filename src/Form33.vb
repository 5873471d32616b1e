' Lays out a test sheet and its answer sheet as one 1310 x 1940 bitmap, with the question half at
' the top and the answer half from y = 1040, and shows it in PictureBox1. Form33_Load copies
' problem strings and layout codes from Form31 and picks the regular or bold font set into
' fonttype1 to fonttype4. It then calls gyou2 repeatedly, with positions computed from the item
' number. gyou2 reads a line one character at a time, treats certain characters as markers for
' exponents, brackets, radicals, fractions and spans, and draws onto the shared Graphics g,
' wrapping every 40 pixels. The fonttype fields must be set before any gyou2 or gyou23 call, which
' Form33_Load does first, and the finished image is what the print button and the clipboard copy
' read.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class Form33


    Private memoryImage As Bitmap
    Public canvas As New System.Drawing.Bitmap(1310, 1940)
    Public gc As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(canvas)

    ''' <summary>
    ''' Sheet bitmap that Form33_Load fills and finally assigns to PictureBox1.Image. Its 1940-pixel
    ''' height holds the question half above y = 1040 and the answer half below it. g is the surface
    ''' that gyou2, gkakko and the Load code all draw on, so everything they draw accumulates in
    ''' this one image.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Separate 300 x 600 surface. kakko and gyou23 draw onto g3 rather than g, so their output
    ''' lands in img3 and not in the sheet image shown in PictureBox1.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font pool, with sizes in points. Form33_Load points fonttype1 to fonttype4 at either the
    ''' bold or the regular members of this set. A few are used directly: fnti for $ spans, fnt for
    ''' the radical sign in &amp; spans, fntt for the small 2 inside them, and fntc for the brace
    ''' drawn by kakko and gkakko.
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
    ''' Black pens of widths 1 to 4 and a red one. pen1b draws fraction bars, radical overlines, the
    ''' arc of ¢ spans and the name frame; pen2b draws the ruled lines in the layout-3 answer work.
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
    ''' Problem data copied from Form31 in Form33_Load, indexes 0 to 100. moniti(1) picks the sheet
    ''' layout, and moniti(10) = 3 lengthens the layout-4 rules. mondai(0) is the heading line and
    ''' mondai(1) to mondai(6) are the six items. monkotas(i) and the monstkota entries at offsets
    ''' of 0 up to 80 from the item number hold answer lines. mondai has room for 121 entries, but
    ''' only the first 101 are filled.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Active fonts chosen in Form33_Load: fonttype1 for ordinary characters, fonttype2 for small
    ''' exponent digits, fonttype3 for italic Latin letters and fonttype4 for the title. They start
    ''' as Nothing, so drawing with gyou2 before Load assigns them makes DrawString throw.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font


    ''' <summary>
    ''' Byte length of the text in Shift_JIS, where single-byte characters take one byte and
    ''' full-width Japanese characters take two. gyou2 compares this with the character count to
    ''' tell a half-width character (1 = 1) from a full-width one (1 &lt; 2).
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters: for example, sRight("abcdef", 2) gives "ef". A length
    ''' of zero gives an empty string. A negative length passes the test but makes Substring start
    ''' past the end, so it throws.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        '文字数がiLength以内ならそのまま返す（sRightの処理が不要）
        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter: for example,
    ''' sLeft("abcdef", 2) gives "ab". A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Printing needs both dialogs to return OK, print settings first and page setup second. Both
    ''' edit the same PrintDocument, so choices made in one carry over to the other, and cancelling
    ''' either one skips Print. The dialogs and the document are disposed afterwards, whichever way
    ''' the user answers.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'PrintDocumentインスタンス
        Dim pd As New System.Drawing.Printing.PrintDocument()
        '印刷イベントハンドラpd_PrintPageの登録
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim PrintDialog1 As New PrintDialog()
        PrintDialog1.Document = pd
        Dim pdp As New PageSetupDialog() '印刷ページダイアログ
        pdp.Document = pd
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on every side. EnableMetric
        ' only makes the page setup dialog show and accept millimetres, converting them back to
        ' these units.
        pdp.EnableMetric = True
        pdp.PageSettings.Margins.Top = 150  'マージン
        pdp.PageSettings.Margins.Bottom = 150
        pdp.PageSettings.Margins.Right = 150
        pdp.PageSettings.Margins.Left = 150
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            If pdp.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage, which pd_PrintPage handles by drawing the whole sheet on
                ' one page.
                pd.Print()
            End If
        End If
        pdp.Dispose()
        PrintDialog1.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Draws PictureBox1.Image stretched to fill the margin rectangle. The 1310 x 1940 sheet is
    ''' therefore scaled to the margin box, and its proportions change unless that box has the same
    ''' ratio. Setting HasMorePages to False ends the job after this page. The image is assigned in
    ''' Form33_Load, so printing relies on Load having run.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall opening brace onto g3. The brace is rendered into a white 30 x 60 tile, then
    ''' the tile is drawn at (xx - 10, yy - 13), scaled to 30 wide and bai high, so bai sets the
    ''' brace height; for example, bai = 120 doubles it. The white tile background covers whatever
    ''' was under that rectangle, and the tile and its Graphics are disposed on each call.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '弧
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko, but onto g, so the brace lands on the sheet image.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '弧
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one marked-up line st on g, starting at (xx, yy) and wrapping when the line gets too
    ''' long for the width setting su. x is the pixel offset from xx, and xx1 counts character
    ''' cells, with full-width characters counting two; both reset on a wrap. Each pass looks at the
    ''' first character of st and draws it, or the span it opens. At the end of the pass that
    ''' character is removed, so st always starts at the next unread character. The ElseIf chain is
    ''' checked in order, and the first match wins.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, xx1, yln, sy, eno, und, R As Integer
        Dim xs, x1, flg, xn, x3, x4 As Integer
        Dim lnto1, lnto2, st22 As String
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim under As Boolean = False
        ' sy is the line pitch, so a wrap moves yy down 40 pixels. The 12-pixel shift on yy leaves
        ' room above the line for raised exponents and numerators, which are drawn 12 pixels
        ' higher.
        sy = 40
        yy = 12 + yy
        x = 0
        xx1 = 0
        ' xr and rootlen remember where a √ in a fraction numerator starts and how many characters
        ' follow it, so the overline can be drawn after the whole numerator is placed.
        Dim xr As Integer = 0
        Dim rootlen As Integer = 0

        ' The pass count is fixed from st's starting length, but span markers consume several
        ' characters in one pass. Those branches pad st with spaces so it never runs empty before
        ' the loop ends, and the padding is later drawn as blank space.
        For i = 1 To st.Length
            ' Þ and Ý are not drawn. They switch under on and off, and under only affects
            ' denominators in a # fraction, where it lowers ordinary characters by 4 pixels.
            If Strings.Left(st, 1) = "Þ" Then
                under = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                under = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x += 22
                Else
                    x += 15
                End If
                xx1 += 1

            ElseIf Strings.Left(st, 1) = "$" Then '解
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("$")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For j = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g.DrawString(lnto1, fnti, Brushes.Black, xx + x + 3, yy)
                ' Advances 32 pixels per character of the span, a wider step than for plain
                ' characters, and counts one cell each.
                x += lnto1.Length * 32
                xx1 += lnto1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then ''指数2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '''指数3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Í" Then '弧左開始
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)
                ' Opening brackets advance 11 pixels and closing ones 12 (14 - 5 + 3). Both are
                ' narrower than a plain 14-pixel character because the glyph is offset inside the
                ' tile.
                x += 11
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then '弧右
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '縦左開始
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)
                x += 11
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '縦右
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "&" Then   '囲み根号
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("&")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For k = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x += 19
                xx1 += 1

                st22 = lnto1

                ' Each radicand character is drawn, then removed from the copy st22. Letters step
                ' 18 pixels; ^ is a small 2 stepping 10 pixels. Characters from the apostrophe up
                ' to the digit 9 (brackets, signs, punctuation and digits) step 15, and anything
                ' else steps 23.
                For m = 1 To lnto1.Length
                    If Strings.Left(st22, 1) >= "a" And Strings.Left(st22, i) < "{" Then
                        g.DrawString(Strings.Left(st22, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(st22, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x += 18
                        Else
                            x += 18
                        End If
                        xx1 += 1
                    ElseIf Strings.Left(st22, 1) = "^" Then  '指数
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x += 10
                        xx1 += 1
                    ElseIf Strings.Left(st22, 1) >= "'" And Strings.Left(st22, 1) < ":" Then 'ルート
                        g.DrawString(Strings.Left(st22, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 15
                        xx1 += 1
                    Else
                        g.DrawString(Strings.Left(st22, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 23
                        xx1 += 1
                    End If
                    st22 = st22.Remove(0, 1)
                Next

                ' The overline sits at yy + 1 and ends 5 pixels past the last character; its start
                ' is estimated as 16 pixels per radicand character back from there. Example for
                ' &12&, with x0 as x before the span: the √ adds 19 and each digit adds 15, so the
                ' digits sit at x0 + 19 and x0 + 34, and the line runs from x0 + 27 to x0 + 54.
                g.DrawLine(pen1b, xx + x - lnto1.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '囲み
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("@")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For j = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g.DrawString(lnto1, fonttype1, Brushes.Black, xx + x + 3, yy)
                x += lnto1.Length * 16
                xx1 += lnto1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then '$複数行
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("¢")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For j = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g.DrawString(lnto1, fonttype1, Brushes.Black, xx + x + 3, yy)

                If lnto1.Length = 2 Then
                    ' DrawArc angles run clockwise from the positive x axis. Starting at 185
                    ' degrees and sweeping 170 therefore traces the upper half of the ellipse,
                    ' leaving 5 degrees clear at each end.
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x += lnto1.Length * 16
                xx1 += lnto1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '±
                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x += 17
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "^" Then '指数2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then  '指数2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '指数3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1

            ElseIf Strings.Left(st, 1) = "#" Then  '分数
                st = st.Remove(0, 1) + "  "
                eno = st.IndexOf("/")
                lnto1 = Strings.Left(st, eno)
                st = st.Remove(0, eno + 1) + "                   　  "
                eno = st.IndexOf("#")
                lnto2 = Strings.Left(st, eno)
                st = st.Remove(0, eno) + "                    　 "
                ' Every fraction form gets 2 pixels of space before it.
                x += 2
                If lnto1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x += 15
                    xx1 += 1
                Else
                    If lnto2 = "1" Then
                        g.DrawString(lnto1, fonttype1, Brushes.Black, xx + x, yy)
                        x += lnto1.Length * 15
                        xx1 += lnto1.ToString().Length
                    Else
                        ' When the denominator is longer, the numerator is shifted right by xs, 7
                        ' pixels per extra denominator character, to centre it over the
                        ' denominator; for example, #1/12# gives xs = 7.
                        If lnto1.ToString().Length < lnto2.ToString().Length Then
                            xs = (lnto2.ToString().Length - lnto1.ToString().Length) * 7
                            x1 = xx + x + 5
                            flg = 0
                            xn = 0
                            x4 = 0
                            und = 0
                            x3 = 0
                            For i2 = 0 To lnto1.Length - 1
                                ' A √ in the numerator advances 17 pixels. xr records where its
                                ' radicand starts, and rootlen counts the characters from the √ to
                                ' the end of the numerator, including the √.
                                If lnto1.Substring(i2, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, x1 + xs, yy - 12)
                                    xn = x1 + 15 + 5
                                    x1 = x1 + 15 + 2
                                    flg = 6
                                    und = 2
                                    xr = x1
                                    rootlen = lnto1.Length - lnto1.IndexOf("√")
                                ElseIf lnto1.Substring(i2, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, x1 + xs, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, x1 + xs, yy - 4)
                                    x1 = x1 + 14
                                ElseIf lnto1.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, x1 + xs + 4, yy - 12)
                                    x1 = x1 + 10
                                ElseIf lnto1.Substring(i2, 1) >= "a" And lnto1.Substring(i2, 1) <= "z" Then
                                    g.DrawString(lnto1.Substring(i2, 1), fonttype3, Brushes.Black, x1 + xs, yy - 12 - 5 + 2)
                                    x1 = x1 + 14
                                Else
                                    g.DrawString(lnto1.Substring(i2, 1), fonttype1, Brushes.Black, x1 + xs, yy - 12)
                                    x1 = x1 + 14
                                End If
                                If flg = 6 Then
                                    If lnto1.Substring(i2, 1) = "+" Or lnto1.Substring(i2, 1) = "-" Then
                                        x3 = x1 + 5 - 14
                                    End If
                                End If
                            Next
                            ' The overline is drawn 11 pixels above yy, starting at the radicand
                            ' start plus xs. Its length is 15 pixels per counted character minus
                            ' 7, so a numerator √3 with rootlen = 2 gets a 23-pixel line.
                            If lnto1.IndexOf("√") >= 0 Then
                                g.DrawLine(pen1b, xr + xs, yy - 11, xr + xs + 15 * rootlen - 7, yy - 11)
                            End If
                            ' Denominator characters sit on a 15-pixel grid from the fraction's
                            ' left edge. Letters are italic, ^ is a small 2, and ordinary
                            ' characters drop 4 pixels lower once under is on.
                            For i2 = 0 To lnto2.Length - 1
                                If lnto2.Substring(i2, 1) >= "a" And lnto2.Substring(i2, 1) <= "z" Then
                                    g.DrawString(lnto2.Substring(i2, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                Else
                                    If lnto2.Substring(i2, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 12 + 2)
                                    Else
                                        ' ß and á draw a √ in the denominator with a short
                                        ' overline, 10 pixels for ß and 25 for á, starting one
                                        ' grid cell further on. Both switch under on, and it stays
                                        ' on for later characters and later fractions in this line
                                        ' until a Ý is read.
                                        If lnto2.Substring(i2, 1) = "ß" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 8)
                                            under = True
                                            g.DrawLine(pen1b, xx + x + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + x + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                        Else
                                            If lnto2.Substring(i2, 1) = "á" Then
                                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 8)
                                                under = True
                                                g.DrawLine(pen1b, xx + x + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + x + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                            Else
                                                If under = False Then
                                                    g.DrawString(lnto2.Substring(i2, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 12)

                                                Else
                                                    g.DrawString(lnto2.Substring(i2, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 8)
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' R sizes the bar from the denominator, at 13 pixels per character
                            ' plus 5. Example #1/12#: R = 31, the bar runs from x + 5 to x + 44, x
                            ' then advances 43, and the two characters plus one count as 3 cells.
                            R = lnto2.ToString().Length * 13 + 5
                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + R + 13, 25 + yy - 12)
                            x += R + 7 + 5
                            xx1 += lnto2.ToString().Length + 1
                        Else '分母大
                            xs = (lnto1.ToString().Length - lnto2.ToString().Length) * 7
                            x1 = xx + x + 5
                            flg = 0
                            xn = 0
                            x4 = 0
                            und = 0
                            x3 = 0
                            For i2 = 0 To lnto1.Length - 1
                                If lnto1.Substring(i2, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, x1, yy - 12)
                                    xn = x1 + 15 + 5
                                    x1 = x1 + 15 + 2
                                    flg = 6
                                    und = 2
                                ElseIf lnto1.Substring(i2, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, x1, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, x1, yy - 4)
                                    x1 = x1 + 14
                                ElseIf lnto1.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, x1 + 4, yy - 12)
                                    x1 = x1 + 10
                                ElseIf lnto1.Substring(i2, 1) >= "a" And lnto1.Substring(i2, 1) <= "z" Then
                                    g.DrawString(lnto1.Substring(i2, 1), fonttype3, Brushes.Black, x1, yy - 12 - 5)
                                    x1 = x1 + 14
                                Else
                                    g.DrawString(lnto1.Substring(i2, 1), fonttype1, Brushes.Black, x1, yy - 12)
                                    x1 = x1 + 14
                                End If

                                ' x3 records where the last + or - after a √ sits, 5 pixels into
                                ' that sign's cell, so the overline can stop there instead of
                                ' covering the whole numerator.
                                If flg = 6 Then
                                    If lnto1.Substring(i2, 1) = "+" Or lnto1.Substring(i2, 1) = "-" Then
                                        x3 = x1 + 5 - 14
                                    End If
                                End If
                            Next
                            ' The overline runs from 20 pixels past the √ to x3 if a sign followed
                            ' the √, or otherwise to 5 pixels past the numerator. Example √2+1:
                            ' relative to the √, the 2 is at 17, the + at 31 and the 1 at 45, so
                            ' the line covers 20 to 36, over the 2 and stopping at the +.
                            If flg = 6 Then
                                x4 = x1 + 5
                                If x4 > x3 And x3 > 0 Then
                                    g.DrawLine(pen1b, xn, yy - 11, x3, yy - 11)
                                Else
                                    g.DrawLine(pen1b, xn, yy - 11, x4, yy - 11)
                                End If
                            End If
                            ' The denominator starts xs pixels further right, to centre it under
                            ' the numerator, plus und = 2 when the numerator had a √.
                            For i2 = 0 To lnto2.Length - 1
                                If lnto2.Substring(i2, 1) >= "a" And lnto2.Substring(i2, 1) <= "z" Then
                                    g.DrawString(lnto2.Substring(i2, 1), fonttype3, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 12 - 5 + 2)
                                Else
                                    If lnto2.Substring(i2, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 12 + 2)
                                    Else
                                        If lnto2.Substring(i2, 1) = "ß" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 8)
                                            under = True
                                            g.DrawLine(pen1b, xx + x + 15 + xs + und + 15 * (i2 + 1), 25 + yy - 9, xx + x + 15 + xs + und + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                        Else
                                            If lnto2.Substring(i2, 1) = "á" Then
                                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 8)
                                                under = True
                                                g.DrawLine(pen1b, xx + x + 15 + xs + und + 15 * (i2 + 1), 25 + yy - 9, xx + x + 15 + xs + und + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                            Else
                                                If under = False Then
                                                    g.DrawString(lnto2.Substring(i2, 1), fonttype1, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 12)
                                                Else
                                                    g.DrawString(lnto2.Substring(i2, 1), fonttype1, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 8)
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' R is 14 pixels per numerator character plus 5, and a √ (flg = 6)
                            ' lengthens both the bar and the advance by 6. Example #12/3#: xs = 7,
                            ' R = 33, the bar runs from x + 5 to x + 40, and x advances 40.
                            R = lnto1.ToString().Length * 14 + 5
                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + R + 7 + flg, 25 + yy - 12)
                            x += R + 7 + 5 + flg - 5
                            xx1 += lnto1.ToString().Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character is drawn as is, in fonttype1. A single-byte character in
                ' Shift_JIS steps 14 pixels and one cell. A double-byte one steps 28 pixels and
                ' two cells, except ° which steps only 12.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x += 14
                    xx1 += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x += 12
                    Else
                        x += 28
                    End If
                    xx1 += 2
                End If
            End If

            ' Wraps after su * 2 cells or more than 27 * su pixels, whichever comes first; with su
            ' = 35, that is 70 cells or more than 945 pixels.
            If xx1 >= su * 2 Or x > 27 * su Then
                ' If the next character is a Japanese or ASCII comma or a full stop, it is drawn
                ' at the end of this line rather than opening the next one. The current character
                ' is removed here, and the end-of-pass removal then drops the punctuation. The
                ' appended space keeps st long enough for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ' Starting a new line resets both counters and moves down one pitch, so the next
                ' line starts back at xx.
                yln = x
                xx1 = 0
                yy = yy + sy
                x = 0
            End If
            ' Keeps Strings.Left(st, 1) pointing at the next unread character.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()

    End Sub


    ''' <summary>
    ''' Reads the same markup as gyou2 and draws its markers onto g3 instead of g. It has no Þ/Ý
    ''' switch and no ß/á handling in denominators, and it sets text inside a &amp; radical in fntcc
    ''' and fnt.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x, xx1, yln, sy, eno, und, R As Integer
        Dim xs, x1, flg, xn, x3, x4 As Integer
        Dim lnto1, lnto2, st22 As String
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        sy = 40
        yy = 12 + yy
        x = 0
        xx1 = 0

        For i = 1 To st.Length
            ' Lowercase letters are tested directly against a to z here.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x += 22
                Else
                    x += 15
                End If
                xx1 += 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("$")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For j = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g3.DrawString(lnto1, fnti, Brushes.Black, xx + x + 3, yy)
                x += lnto1.Length * 32
                xx1 += lnto1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then '指数2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12

                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Í" Then '弧左開始
                ' Clears the whole 100-row tile to white, so each stretched bracket leaves a white
                ' band 200 pixels tall on g3.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)
                x += 11
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then '弧右
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '縦左開始
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)
                x += 11
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '縦右
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "&" Then   '囲み根号
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("&")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For k = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x += 19
                xx1 += 1

                st22 = lnto1

                For m = 1 To lnto1.Length
                    ' Because these fonts are fixed, radicand text here does not follow the bold
                    ' setting chosen in Form33_Load.
                    If Strings.Left(st22, 1) >= "a" And Strings.Left(st22, i) < "{" Then
                        g3.DrawString(Strings.Left(st22, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(st22, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x += 18
                        Else
                            x += 18
                        End If
                        xx1 += 1
                    ElseIf Strings.Left(st22, 1) = "^" Then  '指数
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x += 10
                        xx1 += 1
                    ElseIf Strings.Left(st22, 1) >= "'" And Strings.Left(st22, 1) < ":" Then 'ルート
                        g3.DrawString(Strings.Left(st22, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 15
                        xx1 += 1
                    Else
                        g3.DrawString(Strings.Left(st22, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 23
                        xx1 += 1
                    End If
                    st22 = st22.Remove(0, 1)
                Next

                g3.DrawLine(pen1b, xx + x - lnto1.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '囲み
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("@")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For j = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g3.DrawString(lnto1, fonttype1, Brushes.Black, xx + x + 3, yy)
                x += lnto1.Length * 16
                xx1 += lnto1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then '$複数行
                st = st.Remove(0, 1) + "   "
                eno = st.IndexOf("¢")
                lnto1 = Strings.Left(st, eno)
                lnto2 = ""
                For j = 1 To lnto1.Length + 2
                    lnto2 = lnto2 + " "
                Next
                st = st.Remove(0, eno) + lnto2
                g3.DrawString(lnto1, fonttype1, Brushes.Black, xx + x + 3, yy)

                If lnto1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x += lnto1.Length * 16
                xx1 += lnto1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '±
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x += 17
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "^" Then '指数2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '指数3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                xx1 += 1

            ElseIf Strings.Left(st, 1) = "#" Then  '分数
                st = st.Remove(0, 1) + "  "
                eno = st.IndexOf("/")
                lnto1 = Strings.Left(st, eno)
                st = st.Remove(0, eno + 1) + "                   　  "
                eno = st.IndexOf("#")
                lnto2 = Strings.Left(st, eno)
                st = st.Remove(0, eno) + "                    　 "
                x += 2
                If lnto1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x += 15
                    xx1 += 1
                Else
                    If lnto2 = "1" Then
                        g3.DrawString(lnto1, fonttype1, Brushes.Black, xx + x, yy)
                        x += lnto1.Length * 15
                        xx1 += lnto1.ToString().Length
                    Else
                        If lnto1.ToString().Length < lnto2.ToString().Length Then
                            xs = (lnto2.ToString().Length - lnto1.ToString().Length) * 7
                            x1 = xx + x + 5
                            flg = 0
                            xn = 0
                            x4 = 0
                            und = 0
                            x3 = 0
                            For i2 = 0 To lnto1.Length - 1
                                If lnto1.Substring(i2, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, x1 + xs, yy - 12)
                                    xn = x1 + 15 + 5
                                    x1 = x1 + 15 + 2
                                    flg = 6
                                    und = 2
                                ElseIf lnto1.Substring(i2, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, x1 + xs, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, x1 + xs, yy - 4)
                                    x1 = x1 + 14
                                ElseIf lnto1.Substring(i2, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, x1 + xs + 4, yy - 12)
                                    x1 = x1 + 10
                                ElseIf lnto1.Substring(i2, 1) >= "a" And lnto1.Substring(i2, 1) <= "z" Then
                                    g3.DrawString(lnto1.Substring(i2, 1), fonttype3, Brushes.Black, x1 + xs, yy - 12 - 5 + 2)
                                    x1 = x1 + 14
                                Else
                                    g3.DrawString(lnto1.Substring(i2, 1), fonttype1, Brushes.Black, x1 + xs, yy - 12)
                                    x1 = x1 + 14
                                End If
                                If flg = 6 Then
                                    If lnto1.Substring(i2, 1) = "+" Or lnto1.Substring(i2, 1) = "-" Then
                                        x3 = x1 + 5 - 14
                                    End If
                                End If
                            Next
                            ' In this branch the overline is placed from xn, x3 and x4 shifted by
                            ' xs, matching the numerator's centring, rather than from a recorded
                            ' start and character count.
                            If flg = 6 Then
                                x4 = x1 + 5 + xs
                                If x4 > x3 + xs And x3 > 0 Then
                                    g3.DrawLine(pen1b, xn + xs, yy - 11, x3 + xs, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, xn + xs, yy - 11, x4, yy - 11)
                                End If
                            End If
                            ' Denominator characters are only split into letters and the rest, so
                            ' a ^ in a denominator is drawn as a literal caret.
                            For i2 = 0 To lnto2.Length - 1
                                If lnto2.Substring(i2, 1) >= "a" And lnto2.Substring(i2, 1) <= "z" Then
                                    g3.DrawString(lnto2.Substring(i2, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(lnto2.Substring(i2, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i2, 23 + yy - 12)
                                End If
                            Next
                            R = lnto2.ToString().Length * 13 + 5
                            g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + R + 13, 25 + yy - 12)
                            x += R + 7 + 5
                            xx1 += lnto2.ToString().Length + 1
                        Else '分母大
                            xs = (lnto1.ToString().Length - lnto2.ToString().Length) * 7
                            x1 = xx + x + 5
                            flg = 0
                            xn = 0
                            x4 = 0
                            und = 0
                            x3 = 0
                            For i2 = 0 To lnto1.Length - 1
                                If lnto1.Substring(i2, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, x1, yy - 12)
                                    xn = x1 + 15 + 5
                                    x1 = x1 + 15 + 2
                                    flg = 6
                                    und = 2
                                ElseIf lnto1.Substring(i2, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, x1, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, x1, yy - 4)
                                    x1 = x1 + 14
                                ElseIf lnto1.Substring(i2, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, x1 + 4, yy - 12)
                                    x1 = x1 + 10
                                ElseIf lnto1.Substring(i2, 1) >= "a" And lnto1.Substring(i2, 1) <= "z" Then
                                    g3.DrawString(lnto1.Substring(i2, 1), fonttype3, Brushes.Black, x1, yy - 12 - 5 + 2)
                                    x1 = x1 + 14
                                Else
                                    g3.DrawString(lnto1.Substring(i2, 1), fonttype1, Brushes.Black, x1, yy - 12)
                                    x1 = x1 + 14
                                End If

                                If flg = 6 Then
                                    If lnto1.Substring(i2, 1) = "+" Or lnto1.Substring(i2, 1) = "-" Then
                                        x3 = x1 + 5 - 14
                                    End If
                                End If
                            Next
                            If flg = 6 Then
                                x4 = x1 + 5
                                If x4 > x3 And x3 > 0 Then
                                    g3.DrawLine(pen1b, xn, yy - 11, x3, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, xn, yy - 11, x4, yy - 11)
                                End If
                            End If
                            For i2 = 0 To lnto2.Length - 1
                                If lnto2.Substring(i2, 1) >= "a" And lnto2.Substring(i2, 1) <= "z" Then
                                    g3.DrawString(lnto2.Substring(i2, 1), fonttype3, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(lnto2.Substring(i2, 1), fonttype1, Brushes.Black, xx + x + 5 + xs + und + 15 * i2, 23 + yy - 12)
                                End If
                            Next
                            R = lnto1.ToString().Length * 14 + 5
                            g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + R + 7 + flg, 25 + yy - 12)
                            x += R + 7 + 5 + flg - 5
                            xx1 += lnto1.ToString().Length + 1
                        End If
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x += 14
                    xx1 += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x += 12
                    Else
                        x += 28
                    End If
                    xx1 += 2
                End If
            End If

            If xx1 >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                yln = x
                xx1 = 0
                yy = yy + sy
                x = 0
            End If
            ' Drops the character just handled, as in gyou2.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the whole sheet when the form loads, and the order matters. Fonts come first, since
    ''' every gyou2 call uses them; then the data copy, the white fill, and the titles and name
    ''' frames for both halves; and finally the items and answers for the layout in moniti(1). up is
    ''' the vertical offset of the half being drawn, 0 or 1040, and yoko is a horizontal indent for
    ''' answer lines.
    ''' </summary>
    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' RadioButton1 on Form31 selects the bold set; otherwise the regular fonts of the same
        ' sizes are used.
        If Form31.RadioButton1.Checked = True Then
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

        Dim up, yoko As Integer
        Dim kota1, kota2, kota3, gkota As String
        Dim pos, os As Integer
        ' Copies the first 101 entries from Form31, whose arrays must be at least that long. The
        ' drawing below reads these copies, and moniti(1) is rewritten here.
        For i = 0 To 100
            mondai(i) = Form31.mondai(i)
            moniti(i) = Form31.moniti(i)
            monstkota(i) = Form31.monstkota(i)
            monkotas(i) = Form31.monkotas(i)
        Next
        ' A new Bitmap starts transparent, so filling it white gives the shown, printed and copied
        ' image a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        '上部
        If Form31.RadioButton40.Checked = True Then
            ' With RadioButton40, the title is a fixed prefix plus TextBox1's text at x = 190;
            ' otherwise it is TextBox2's text at x = 100. The answer half repeats the title 1040
            ' pixels lower, with 解答 appended.
            g.DrawString("小テスト" + Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds the name line and a 550 x 60 frame at the top right of each half.
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' up = 1040 places everything in the answer half, and yoko = 70 indents the = answer lines
        ' in layout 1.
        up = 1040
        yoko = 70
        '上部
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form31.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + up)
        Else
            g.DrawString(Form31.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + up)
        End If


        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + up)
            g.DrawRectangle(pen1b, 740, 30 + up, 550, 60)
        End If

        ' Codes 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Layout 1 question half: the heading wraps at su = 20, and the six items sit in two
        ' columns, odd items at x = 0 and even items at x = 650. Each pair shares a row, and rows
        ' are 250 pixels apart: items 1 and 2 at y = 150, 3 and 4 at 400, and 5 and 6 at 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i4 = 1 To 6

                If i4 Mod 2 = 0 Then
                    ' The label is the item number, converted to full-width digits by StrConv with
                    ' vbWide, inside ASCII brackets.
                    gyou2(650, 125 * i4 - 100, "(" + StrConv(i4.ToString(), vbWide) + ")  " + mondai(i4), 30)
                Else
                    gyou2(0, 125 * i4 + 125 - 100, "(" + StrConv(i4.ToString(), vbWide) + ")  " + mondai(i4), 30)
                End If
            Next
        End If

        ' Layout 1 answer half: the items go on the same rows shifted by up and wrap at su = 35.
        ' Each is followed by up to three = lines from monstkota at offsets 0, 10 and 20, placed
        ' 50, 100 and 150 pixels below the item and indented by yoko. Example: item 1 is at y =
        ' 1190, with its answer lines at 1240, 1290 and 1340.
        If moniti(1) = 1 Then
            gyou2(0, 90 + up, mondai(0), 20)

            For i4 = 1 To 6
                If i4 Mod 2 = 0 Then
                    gyou2(650, 125 * i4 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")  " + mondai(i4), 35)
                    ' An empty entry is skipped. VB string comparison treats Nothing as empty, so
                    ' a Nothing entry is skipped as well.
                    If monstkota(i4) <> "" Then
                        gyou2(yoko + 650, 125 * i4 + up - 100 + 50, "=" + monstkota(i4), 35)
                    End If
                    If monstkota(i4 + 10) <> "" Then
                        gyou2(yoko + 650, 125 * i4 + up + 50 - 100 + 50, "=" + monstkota(i4 + 10), 35)
                    End If
                    If monstkota(i4 + 20) <> "" Then
                        gyou2(yoko + 650, 125 * i4 + up + 100 - 100 + 50, "=" + monstkota(i4 + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i4 + 125 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")  " + mondai(i4), 35)
                    If monstkota(i4) <> "" Then
                        gyou2(yoko, 125 * i4 + 125 + up - 100 + 50, "=" + monstkota(i4), 35)
                    End If

                    If monstkota(i4 + 10) <> "" Then
                        gyou2(yoko, 125 * i4 + 125 + up + 50 - 100 + 50, "=" + monstkota(i4 + 10), 35)
                    End If
                    If monstkota(i4 + 20) <> "" Then
                        gyou2(yoko, 125 * i4 + 125 + up + 100 - 100 + 50, "=" + monstkota(i4 + 20), 35)
                    End If
                End If
            Next
        End If

        ' Layout 3 uses the same question half as layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i4 = 1 To 6

                If i4 Mod 2 = 0 Then
                    gyou2(650, 125 * i4 - 100, "(" + StrConv(i4.ToString(), vbWide) + ")  " + mondai(i4), 30)
                Else
                    gyou2(0, 125 * i4 + 125 - 100, "(" + StrConv(i4.ToString(), vbWide) + ")  " + mondai(i4), 30)
                End If
            Next
        End If


        ' Layout 3 answer half: beside each item, starting yoko = 300 further right, monkotas(i4)
        ' and the monstkota entries at offsets 40 to 80 are stacked 30 pixels apart with growing
        ' indents, with three 2-pixel rules under them. = monkotas(i4) goes 50 pixels below the
        ' item. These calls pass entries straight to gyou2, which reads st.Length, so each entry
        ' must be a string, possibly empty.
        If moniti(1) = 3 Then
            yoko = 300
            For i4 = 1 To 6

                If i4 Mod 2 = 0 Then
                    gyou2(650, 125 * i4 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")" + mondai(i4), 35)
                    gyou2(yoko + 650 + 100, 125 * i4 + up - 100, monkotas(i4), 35)
                    gyou2(yoko + 650 + 43, 125 * i4 + up - 100 + 30, monstkota(i4 + 40), 35)
                    gyou2(yoko + 650 + 100, 125 * i4 + up - 100 + 60, monstkota(i4 + 50), 35)
                    gyou2(yoko + 650 + 150, 125 * i4 + up - 100 + 90, monstkota(i4 + 60), 35)
                    gyou2(yoko + 650 + 150, 125 * i4 + up - 100 + 120, monstkota(i4 + 70), 35)
                    gyou2(yoko + 650 + 210, 125 * i4 + up - 100 + 150, monstkota(i4 + 80), 35)
                    gyou2(yoko + 650 + 210, 125 * i4 + up - 100 + 180, monstkota(i4 + 80), 35)
                    ' The rules sit 40, 100 and 160 pixels below the item top and run to yoko +
                    ' 300 within the column.
                    g.DrawLine(pen2b, yoko + 650 + 100 - 9, 125 * i4 + up - 100 + 40, yoko + 650 + 300, 125 * i4 + up - 100 + 40)
                    g.DrawLine(pen2b, yoko + 650 + 100 - 7, 125 * i4 + up - 100 + 100, yoko + 650 + 300, 125 * i4 + up - 100 + 100)
                    g.DrawLine(pen2b, yoko + 650 + 100 + 50, 125 * i4 + up - 100 + 160, yoko + 650 + 300, 125 * i4 + up - 100 + 160)
                    gyou2(720, 125 * i4 + up - 100 + 50, "=" + monkotas(i4), 35)
                Else
                    gyou2(0, 125 * i4 + 125 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")" + mondai(i4), 35)
                    gyou2(yoko + 100, 125 * i4 + 125 + up - 100, monkotas(i4), 35)
                    gyou2(yoko + 43, 125 * i4 + 125 + up - 100 + 30, monstkota(i4 + 40), 35)
                    gyou2(yoko + 100, 125 * i4 + 125 + up - 100 + 60, monstkota(i4 + 50), 35)
                    gyou2(yoko + 150, 125 * i4 + 125 + up - 100 + 90, monstkota(i4 + 60), 35)
                    gyou2(yoko + 150, 125 * i4 + 125 + up - 100 + 120, monstkota(i4 + 70), 35)
                    gyou2(yoko + 210, 125 * i4 + 125 + up - 100 + 150, monstkota(i4 + 80), 35)
                    gyou2(yoko + 210, 125 * i4 + 125 + up - 100 + 180, monstkota(i4 + 80), 35)
                    g.DrawLine(pen2b, yoko + 100 - 9, 125 * i4 + 125 + up - 100 + 40, yoko + 300, 125 * i4 + 125 + up - 100 + 40)
                    g.DrawLine(pen2b, yoko + 100 - 9, 125 * i4 + 125 + up - 100 + 100, yoko + 300, 125 * i4 + 125 + up - 100 + 100)
                    g.DrawLine(pen2b, yoko + 100 + 50, 125 * i4 + 125 + up - 100 + 160, yoko + 300, 125 * i4 + 125 + up - 100 + 160)

                    gyou2(70, 125 * i4 + 125 + up - 100 + 50, "=" + monkotas(i4), 35)
                End If

            Next
        End If

        ' up is reset so the layout-4 question half is drawn at the top; it is set to 1040 again
        ' before the answer half.
        up = 0
        ' os lengthens each layout-4 rule by 30 pixels when moniti(10) is 3.
        If moniti(10) = 3 Then
            os = 30
        Else
            os = 0
        End If

        ' Layout 4: each item string holds three parts separated by backslashes, split into kota1,
        ' kota2 and kota3. kota2 goes 30 pixels down at the left, kota1 goes at the top 40 pixels
        ' further right, and kota3 goes below kota1. A rule 72 pixels below the item top spans 180
        ' pixels plus os.
        If moniti(1) = 4 Then   '4大門6全体
            gyou2(0, 90, mondai(0), 20)
            For i4 = 1 To 6
                kota1 = ""
                kota2 = ""
                kota3 = ""
                ' Example: a\b\c splits into kota1 = a, kota2 = b and kota3 = c. With fewer than
                ' two backslashes, IndexOf returns -1 and Substring throws; a third backslash
                ' stays inside kota3.
                gkota = mondai(i4)
                pos = gkota.IndexOf("\")
                kota1 = gkota.Substring(0, pos)
                gkota = gkota.Substring(pos + 1)
                pos = gkota.IndexOf("\")
                kota2 = gkota.Substring(0, pos)
                kota3 = gkota.Substring(pos + 1)
                If i4 Mod 2 = 0 Then

                    gyou2(650, 125 * i4 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")", 35)

                    gyou2(750, 125 * i4 + up - 100 + 30, kota2, 15)
                    gyou2(790, 125 * i4 + up - 100, kota1, 15)
                    gyou2(790, 125 * i4 + up - 100 + 30, kota3, 15)
                    g.DrawLine(pen1b, 750, 125 * i4 + up - 100 + 72, 930 + os, 125 * i4 + up - 100 + 72)
                Else
                    gyou2(0, 125 * i4 + 125 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")", 35)

                    gyou2(100, 125 * i4 + 125 - 100 + up + 30, kota2, 15)
                    gyou2(140, 125 * i4 + 125 - 100 + up, kota1, 15)
                    gyou2(140, 125 * i4 + 125 - 100 + up + 30, kota3, 15)
                    g.DrawLine(pen1b, 100, 125 * i4 + 125 - 100 + 72, 280 + os, 125 * i4 + 125 - 100 + 72)
                End If

            Next
        End If

        ' Back to the answer half, with no extra indent.
        yoko = 0
        up = 1040

        ' Layout 4 answer half: the same three-part layout at up = 1040, plus monkotas(i4) in the
        ' kota1 column, starting at the rule's height.
        If moniti(1) = 4 Then
            '4 大問６で中２まで
            For i4 = 1 To 6
                kota1 = ""
                kota2 = ""
                kota3 = ""
                gkota = mondai(i4)
                pos = gkota.IndexOf("\")
                kota1 = gkota.Substring(0, pos)
                gkota = gkota.Substring(pos + 1)
                pos = gkota.IndexOf("\")
                kota2 = gkota.Substring(0, pos)
                kota3 = gkota.Substring(pos + 1)
                If i4 Mod 2 = 0 Then
                    gyou2(650 + yoko, 125 * i4 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")", 35)

                    gyou2(650 + yoko + 100, 125 * i4 + up - 100 + 30, kota2, 15)
                    gyou2(650 + yoko + 100 + 40, 125 * i4 + up - 100, kota1, 15)
                    gyou2(650 + yoko + 100 + 40, 125 * i4 + up - 100 + 30, kota3, 15)

                    g.DrawLine(pen1b, 650 + yoko + 100, 125 * i4 + up - 100 + 72, 650 + yoko + 100 + 180 + os, 125 * i4 + up - 100 + 72)
                    gyou2(650 + yoko + 100 + 40, 125 * i4 + up - 100 + 60, monkotas(i4), 15)

                Else

                    gyou2(0 + yoko, 125 * i4 + 125 + up - 100, "(" + StrConv(i4.ToString(), vbWide) + ")", 35)

                    gyou2(100 + yoko, 125 * i4 + 125 - 100 + up + 30, kota2, 15)
                    gyou2(100 + yoko + 40, 125 * i4 + 125 - 100 + up, kota1, 15)
                    gyou2(100 + yoko + 40, 125 * i4 + 125 - 100 + up + 30, kota3, 15)

                    g.DrawLine(pen1b, 100 + yoko, 125 * i4 + up + 125 - 100 + 72, 100 + yoko + 180 + os, 125 * i4 + up + 125 - 100 + 72)
                    gyou2(100 + yoko + 40, 125 * i4 + up + 125 - 100 + 60, monkotas(i4), 15)
                End If

            Next
        End If

        ' The sheet becomes visible only here, after every part is drawn. Printing and the
        ' clipboard copy both read PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying, and copies only on Yes.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show(
               "クリックボードにコピーしますか？",
               "",
               MessageBoxButtons.YesNo,
               MessageBoxIcon.Asterisk)
        If result = DialogResult.Yes Then
            '「はい」が選択された時
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The True argument keeps the image on the clipboard after the application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub


End Class
