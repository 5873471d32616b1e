''' <summary>
''' Builds a printable two-part sheet on one 1310×1940 bitmap: questions in the top half and the
''' same questions with answers from y = 1040 down. The load handler copies problem data and
''' settings from Form41, then calls gyou2 for each text line. gyou2 reads its string one character
''' at a time and turns marker characters into superscripts, roots, fractions, tall brackets and
''' italic runs. The result is shown in PictureBox1. The print handler and the clipboard handler
''' both read PictureBox1.Image, so either one only has output once Load has set it.
''' </summary>
Public Class Form47

    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public canvas and its Graphics are the same size as img, but the load handler draws only
    ''' through g, so the sheet that is shown and printed comes from img.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main sheet. gyou2 and gkakko draw here through g. Load fills it white, draws both halves,
    ''' then hands it to PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Second target, 300×600, used only by gyou23 and kakko. Nothing in the load handler copies it
    ''' into img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Load copies four of these fonts into fonttype1–4: fnt/fntt/fntcc/fntTaitol1 for regular
    ''' output, or fntb/fnttb/fntccb/fntTaitol2 for bold. fnti, fntc and fntt are also used directly
    ''' by the drawing routines.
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
    ''' pen1b draws fraction bars, root overbars and answer lines. pen2b draws the thicker rules of
    ''' the mode 3 answer layout.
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
    ''' Filled from Form41 in Load for indices 0 to 100 only. mondai has room for 121 entries, so
    ''' indices 101–120 stay Nothing.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' These stay Nothing until Form47_Load assigns them. gyou2 and gyou23 pass them to DrawString,
    ''' so the two routines must not run before Load.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Shift_JIS byte count, used to tell half-width from full-width characters: "A" gives 1 and
    ''' "あ" gives 2. gyou2 compares this with the character count to choose the advance width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").
            GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Example: sRight("abcde", 2) gives "de", and sRight("ab", 5) gives "ab". A negative iLength
    ''' makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
                             ByVal iLength As Integer) As String
        '文字列の長さより大きい値を指定した場合、元の文字列を返します
        '元の文字列の長さから引いた位置から文字列を取り出します
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    'Left関数と同じことを行う
    Public Shared Function sLeft(ByVal stTarget As String,
                                 ByVal iLength As Integer) As String
        '文字列の長さより大きい値を指定した場合、元の文字列を返します
        '先頭から指定された位置までの文字列を取り出す
        If iLength <= stTarget.Length Then
            ' Example: sLeft("abcde", 2) gives "ab". A negative length throws, the same as in
            ' sRight.
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' Both dialogs share one PrintDocument, so the page settings chosen in the setup dialog apply
    ''' to the job that Print starts. Each page is drawn by pd_PrintPage.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument()
        AddHandler pd.PrintPage, New Printing.PrintPageEventHandler(AddressOf pd_PrintPage)
        Dim pdialog As New PrintDialog()
        pdialog.Document = pd
        Dim psdialog As New PageSetupDialog()
        psdialog.Document = pd
        psdialog.EnableMetric = True
        ' PageSettings margins are in hundredths of an inch, so 150 gives 1.5-inch margins on
        ' every side before the user edits them.
        psdialog.PageSettings.Margins.Top = 150
        psdialog.PageSettings.Margins.Bottom = 150
        psdialog.PageSettings.Margins.Right = 150
        psdialog.PageSettings.Margins.Left = 150
        ' The printer is chosen first and page setup second. Cancelling either dialog skips
        ' printing. The three Dispose calls run in every case.
        If pdialog.ShowDialog() = DialogResult.OK Then
            If psdialog.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        psdialog.Dispose()
        pdialog.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the whole PictureBox1 image into MarginBounds. A DrawImage call with a destination
    ''' rectangle stretches the image to fill it, so the sheet's aspect ratio follows the margins
    ''' and not the bitmap.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        '印刷するときのイベントハンドラ
        Dim pageMargin As Rectangle = e.MarginBounds

        'MarginBoundsで印刷領域全体を表すRectangleを取得できる
        '印刷
        e.Graphics.DrawImage(PictureBox1.Image, pageMargin)
        '次ページの有無を指定
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a brace that is stretched vertically onto g3. The glyph is rendered into a 30×60
    ''' scratch bitmap, then scaled to 30 wide by bai tall, placed 10 px left and 13 px above (xx,
    ''' yy).
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img22 As New Bitmap(30, 60)
        Dim g22 As Graphics = Graphics.FromImage(img22)

        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' With bai = 120, the 60-px-high scratch image is doubled in height, so one "{" spans two
        ' 40-px text lines.
        g3.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Identical to kakko except that the brace lands on the main sheet through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img22 As New Bitmap(30, 60)
        Dim g22 As Graphics = Graphics.FromImage(img22)

        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st starting at (xx, yy + 12) and wraps to a new line every 40 px. pagemax is the pen's
    ''' x offset in pixels. tatemax counts line width in half-width units, 1 per narrow character
    ''' and 2 per wide one. su sets the wrap limit for both counters. Each pass of the loop handles
    ''' the first character of st and then removes it. Paired markers ($…$, &amp;…&amp;, @…@, ¢…¢,
    ''' #num/den#) take their whole run in one pass.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim pagemax As Integer
        Dim tatemax As Integer
        Dim pitch As Integer
        Dim namai As Integer
        Dim nagasa1 As Integer
        Dim stlet As Integer
        Dim mstr1, mstr2, mstr3 As String
        Dim gsu As Integer
        Dim girl As Integer
        Dim hitu2 As Integer
        Dim sdot As Integer
        Dim jdot As Integer
        Dim bbdot, bdot As Integer
        Dim hitmax As Integer
        Dim hit As Integer
        Dim powerflg As Boolean
        Dim namisu As Integer
        Dim w, wi As Integer
        ' Scratch bitmap for bracket glyphs. Each glyph is drawn here and then stretched to twice
        ' its height on the sheet.
        Dim imgk As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(imgk)


        ' powerflg is set by "Þ" and cleared by "Ý". It only changes the vertical offset of plain
        ' denominator characters in the fraction branch.
        powerflg = False
        pitch = 40
        yy = 12 + yy
        pagemax = 0
        tatemax = 0
        ' The iteration count is fixed from the original length. Branches that consume several
        ' characters append spaces, so st never runs out before the loop ends. Without the
        ' padding, Remove(0, 1) on an empty string would throw.
        hit = st.Length
        For i = 1 To hit

            ' The "Þ" and "Ý" markers draw nothing and do not advance pagemax. They are removed at
            ' the end of the pass like any other character.
            If Strings.Left(st, 1) = "Þ" Then
                powerflg = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                powerflg = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + pagemax, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    pagemax = pagemax + 22
                Else
                    pagemax = pagemax + 15
                End If
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("$")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g.DrawString(mstr1, fnti, Brushes.Black, xx + pagemax + 3, yy)
                ' An italic run advances 32 px per character, about twice the plain rate, which
                ' leaves room for the wide italic font fnti.
                pagemax = pagemax + mstr1.Length * 32
                tatemax = tatemax + mstr1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" draw a small 2 or 3 raised 12 px, as a superscript.
                g.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                ' "~" and "¡" draw a small 3 or 4 on the baseline, without the raise used by "Ò"
                ' and "Ó". Each advances 12 px.
                g.DrawString("3", fonttype2, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Tall round bracket. The glyph is drawn at the top of imgk, which is 50×100, and
                ' the image is placed at 50×200, so the bracket is twice as tall as the text.
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgk, xx + pagemax + 5, yy - 12, 50, 200)
                pagemax = pagemax + 11
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgk, xx + pagemax + 3, yy - 12, 50, 200)
                ' The closing bracket advances 12 px (14 − 5 + 3), one pixel more than the 11 px
                ' of the opening one.
                pagemax = pagemax + 14 - 5 + 3
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgk, xx + pagemax + 5, yy - 12, 50, 200)
                pagemax = pagemax + 11
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgk, xx + pagemax + 3, yy - 12, 50, 200)
                pagemax = pagemax + 14 - 5 + 3
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "&" Then

                ' Square root &radicand&. "√" is drawn first (19 px), then each radicand character
                ' separately, then an overbar. The run is cut out and st is padded in the same way
                ' as in the "$" branch.
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("&")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g.DrawString("√", fnt, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 19
                tatemax = tatemax + 1
                mstr3 = mstr1
                For t = 1 To mstr1.Length
                    ' Radicand widths: letters 18 px in fonttype3; "^" a small "2", 10 px;
                    ' characters from "'" through "9" 15 px; anything else 23 px.
                    If Strings.Left(mstr3, 1) >= "a" And Strings.Left(mstr3, i) < "{" Then

                        g.DrawString(Strings.Left(mstr3, 1), fonttype3, Brushes.Black, xx + pagemax, yy - 6 + 3)
                        If Strings.Left(mstr3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            pagemax = pagemax + 18
                        Else
                            pagemax = pagemax + 18
                        End If
                        tatemax = tatemax + 1
                    ElseIf Strings.Left(mstr3, 1) = "^" Then

                        g.DrawString("2", fntt, Brushes.Black, xx + pagemax, yy)
                        pagemax = pagemax + 10
                        tatemax = tatemax + 1
                    ElseIf Strings.Left(mstr3, 1) >= "'" And Strings.Left(mstr3, 1) < ":" Then

                        g.DrawString(Strings.Left(mstr3, 1), fonttype1, Brushes.Black, xx + pagemax, yy - 6 + 7)
                        pagemax = pagemax + 15
                        tatemax = tatemax + 1
                    Else

                        g.DrawString(Strings.Left(mstr3, 1), fonttype1, Brushes.Black, xx + pagemax, yy - 6 + 7)
                        pagemax = pagemax + 23
                        tatemax = tatemax + 1
                    End If
                    mstr3 = mstr3.Remove(0, 1)
                Next
                ' The bar ends 5 px past the radicand and starts 16 px per radicand character back
                ' from there, plus 10. For "&x+1&" from pagemax P, the radicand ends at P + 67, so
                ' the bar runs from xx + P + 29 to xx + P + 72.
                g.DrawLine(pen1b, xx + pagemax - mstr1.Length * 16 + 10, yy + 1, xx + pagemax + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then

                ' Upright run @text@, drawn in one DrawString call in fonttype1 and advanced 16 px
                ' per character.
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("@")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g.DrawString(mstr1, fonttype1, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + mstr1.Length * 16
                tatemax = tatemax + mstr1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then

                ' Run ¢text¢ with an arc over it. The 185° start and 170° sweep give the upper
                ' half of a flat ellipse. The ellipse is 24 px wide when the run has exactly two
                ' characters and 36 px otherwise.
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("¢")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g.DrawString(mstr1, fonttype1, Brushes.Black, xx + pagemax + 3, yy)
                If mstr1.Length = 2 Then
                    g.DrawArc(pen1b, xx + pagemax + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + pagemax + 8, yy - 2, 36, 10, 185, 170)
                End If

                pagemax = pagemax + mstr1.Length * 16
                tatemax = tatemax + mstr1.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then

                ' "Æ" stacks a "+" over a "-", 10 px apart, and takes 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + pagemax + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + pagemax + 3, yy + 8)
                pagemax = pagemax + 17
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "^" Then

                ' "^" draws a small "2" on the baseline and advances 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                namai = st.IndexOf("/")
                mstr1 = Strings.Left(st, namai)
                ' These padding spaces, including one full-width space, keep the loop fed after
                ' the fraction's characters have been consumed, in the same way as the other
                ' paired markers.
                st = st.Remove(0, namai + 1) & "                   　  "
                namai = st.IndexOf("#")
                mstr2 = Strings.Left(st, namai)
                st = st.Remove(0, namai) & "                    　 "
                pagemax = pagemax + 2
                ' A numerator of "0" prints only "0". A denominator of "1" prints only the
                ' numerator, 15 px per character, with no bar.
                If mstr1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + pagemax, yy)
                    pagemax = pagemax + 15
                    tatemax = tatemax + 1
                ElseIf mstr2 = "1" Then
                    g.DrawString(mstr1, fonttype1, Brushes.Black, xx + pagemax, yy)
                    pagemax = pagemax + mstr1.Length * 15
                    tatemax = tatemax + mstr1.ToString.Length

                ElseIf mstr1.ToString.Length < mstr2.ToString.Length Then
                    ' Example "#3/12#": nagasa1 = (2 − 1) × 7 = 7, so "3" sits 7 px right of the
                    ' bar start and above the middle of "12".
                    nagasa1 = (mstr2.ToString.Length - mstr1.ToString.Length) * 7
                    stlet = xx + pagemax + 5
                    girl = 0
                    sdot = 0
                    jdot = 0
                    gsu = 0
                    hitu2 = 0
                    For j = 0 To mstr1.Length - 1
                        If mstr1.Substring(j, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, stlet + nagasa1, yy - 12)
                            ' sdot marks where a root overbar would begin. jdot is set further
                            ' down when a "+" or "-" follows the root. This branch draws its bar
                            ' from w and wi and does not use them.
                            sdot = stlet + 15 + 5
                            stlet = stlet + 15 + 2
                            girl = 6
                            gsu = 2
                            w = stlet
                            wi = mstr1.Length - mstr1.IndexOf("√")
                        ElseIf mstr1.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, stlet + nagasa1, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, stlet + nagasa1, yy - 4)
                            stlet = stlet + 14
                        ElseIf mstr1.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, stlet + nagasa1 + 4, yy - 12)
                            stlet = stlet + 10
                        ElseIf mstr1.Substring(j, 1) >= "a" And mstr1.Substring(j, 1) <= "z" Then
                            g.DrawString(mstr1.Substring(j, 1), fonttype3, Brushes.Black, stlet + nagasa1, yy - 12 - 5 + 2)
                            stlet = stlet + 14
                        Else
                            g.DrawString(mstr1.Substring(j, 1), fonttype1, Brushes.Black, stlet + nagasa1, yy - 12)
                            stlet = stlet + 14
                        End If
                        ' girl = 6 marks a numerator that contains a root. jdot records the x of
                        ' any "+" or "-" after it, so the other branch can end the bar before the
                        ' sign.
                        If girl = 6 Then
                            If mstr1.Substring(j, 1) = "+" Or mstr1.Substring(j, 1) = "-" Then
                                jdot = stlet + 5 - 14
                            End If
                        End If
                    Next
                    ' The root bar in this branch is drawn whenever the numerator contains √. It
                    ' runs 15 px per character from the root to the end, less
                    ' 7.
                    If mstr1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, w + nagasa1, yy - 11, w + nagasa1 + 15 * (wi) - 7, yy - 11)

                    End If
                    ' The denominator is drawn 23 px below the numerator row at a fixed 15 px per
                    ' character. Letters use fonttype3 and "^" a small "2".
                    hitmax = mstr2.Length - 1

                    For j = 0 To hitmax

                        If mstr2.Substring(j, 1) >= "a" And mstr2.Substring(j, 1) <= "z" Then
                            g.DrawString(mstr2.Substring(j, 1), fonttype3, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf mstr2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 12 + 2)
                        ElseIf mstr2.Substring(j, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 8)
                            powerflg = True
                            g.DrawLine(pen1b, xx + pagemax + 15 + 15 * (j + 1), 25 + yy - 9, xx + pagemax + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf mstr2.Substring(j, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 8)
                            powerflg = True
                            g.DrawLine(pen1b, xx + pagemax + 15 + 15 * (j + 1), 25 + yy - 9, xx + pagemax + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            ' While powerflg is on, plain denominator characters drop 4 px (yy − 8
                            ' instead of yy − 12) so they line up with the root glyph.
                            If Not powerflg Then
                                g.DrawString(mstr2.Substring(j, 1), fonttype1, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(mstr2.Substring(j, 1), fonttype1, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar spans the denominator. Example "#3/12#": bbdot = 2 × 13 + 5 = 31,
                    ' the bar runs from xx + P + 5 to xx + P + 44, and pagemax advances 43.
                    bbdot = mstr2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + pagemax + 5, 25 + yy - 12, xx + pagemax + bbdot + 13, 25 + yy - 12)
                    pagemax = pagemax + bbdot + 7 + 5
                    tatemax = tatemax + mstr2.ToString.Length + 1
                Else

                    ' Numerator as long as or longer than the denominator. The numerator starts at
                    ' the bar's left end, and the denominator is shifted right by nagasa1, plus
                    ' gsu = 2 when there is a root.
                    nagasa1 = (mstr1.ToString.Length - mstr2.ToString.Length) * 7
                    stlet = xx + pagemax + 5
                    girl = 0
                    sdot = 0
                    jdot = 0
                    gsu = 0
                    hitu2 = 0
                    For j = 0 To mstr1.Length - 1
                        If mstr1.Substring(j, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, stlet, yy - 12)
                            sdot = stlet + 15 + 5
                            stlet = stlet + 15 + 2
                            girl = 6
                            gsu = 2
                        ElseIf mstr1.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, stlet, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, stlet, yy - 4)
                            stlet = stlet + 14
                        ElseIf mstr1.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, stlet + 4, yy - 12)
                            stlet = stlet + 10
                        ElseIf mstr1.Substring(j, 1) >= "a" And mstr1.Substring(j, 1) <= "z" Then
                            g.DrawString(mstr1.Substring(j, 1), fonttype3, Brushes.Black, stlet, yy - 12 - 5)
                            stlet = stlet + 14
                        Else
                            g.DrawString(mstr1.Substring(j, 1), fonttype1, Brushes.Black, stlet, yy - 12)
                            stlet = stlet + 14
                        End If
                        If girl = 6 Then
                            If mstr1.Substring(j, 1) = "+" Or mstr1.Substring(j, 1) = "-" Then
                                jdot = stlet + 5 - 14
                            End If
                        End If
                    Next
                    ' The root overbar runs from sdot to the end of the numerator, or only up to a
                    ' "+" or "-" found after the root. Example "#√3/2#" from s0 = xx + P + 5: sdot
                    ' = s0 + 20 and stlet ends at s0 + 31, so the bar runs from s0 + 20 to s0 +
                    ' 36.
                    If girl = 6 Then
                        hitu2 = stlet + 5
                        If hitu2 > jdot And jdot > 0 Then
                            g.DrawLine(pen1b, sdot, yy - 11, jdot, yy - 11)
                        Else
                            g.DrawLine(pen1b, sdot, yy - 11, hitu2, yy - 11)
                        End If
                    End If
                    hitmax = mstr2.Length - 1

                    For j = 0 To hitmax

                        If mstr2.Substring(j, 1) >= "a" And mstr2.Substring(j, 1) <= "z" Then
                            ' Continuing "#√3/2#": nagasa1 = 7 and gsu = 2, so "2" is drawn at xx
                            ' + P + 14, under the middle of "√3".
                            g.DrawString(mstr2.Substring(j, 1), fonttype3, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf mstr2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 12 + 2)
                        ElseIf mstr2.Substring(j, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 8)
                            powerflg = True
                            g.DrawLine(pen1b, xx + pagemax + 15 + nagasa1 + gsu + 15 * (j + 1), 25 + yy - 9, xx + pagemax + 15 + nagasa1 + gsu + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf mstr2.Substring(j, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 8)
                            powerflg = True
                            g.DrawLine(pen1b, xx + pagemax + 15 + nagasa1 + gsu + 15 * (j + 1), 25 + yy - 9, xx + pagemax + 15 + nagasa1 + gsu + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            If Not powerflg Then
                                g.DrawString(mstr2.Substring(j, 1), fonttype1, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 12)

                            Else
                                g.DrawString(mstr2.Substring(j, 1), fonttype1, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next

                    ' The bar covers 14 px per numerator character plus 5, and extends girl px
                    ' more after a root. For "#√3/2#", bdot = 33, the bar ends at xx + P + 46, and
                    ' pagemax advances 46.
                    bdot = mstr1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + pagemax + 5, 25 + yy - 12, xx + pagemax + bdot + 7 + girl, 25 + yy - 12)
                    pagemax = pagemax + bdot + 7 + 5 + girl - 5
                    tatemax = tatemax + mstr1.ToString.Length + 1

                End If

            Else
                ' Any other character is drawn as plain text in fonttype1. Its advance depends on
                ' whether Shift_JIS encodes it in one byte or two.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + pagemax, yy)
                ' A single-byte character such as "A" takes 14 px and one width unit. A
                ' double-byte one such as "あ" takes 28 px and two units. "°" is also double-byte
                ' in Shift_JIS but advances only 12 px.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    pagemax = pagemax + 14
                    tatemax = tatemax + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        pagemax = pagemax + 12
                    Else
                        pagemax = pagemax + 28
                    End If
                    tatemax = tatemax + 2
                End If
            End If
            ' The line wraps on whichever limit is hit first. With su = 30 that is 60 width units
            ' or more than 810 px; with su = 20 it is 40 units or more than 540 px.
            If tatemax >= su * 2 Or pagemax > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + pagemax, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                namisu = pagemax
                tatemax = 0 : yy = yy + pitch : pagemax = 0
            End If
            ' Consumes the character handled in this pass. Multi-character branches left their
            ' closing marker at the front so that this single removal finishes them.
            st = st.Remove(0, 1)
        Next i
        gk.Dispose()
        imgk.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout rules as gyou2, but draws onto g3.
    ''' Þ, Ý, "ß" and "á" get no special handling here.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim pagemax As Integer
        Dim tatemax As Integer
        Dim pitch As Integer
        Dim namai As Integer
        Dim nagasa1 As Integer
        Dim stlet As Integer
        Dim mstr1, mstr2, mstr3 As String
        Dim gsu As Integer
        Dim girl As Integer
        Dim hitu2 As Integer
        Dim sdot As Integer
        Dim jdot As Integer
        Dim bbdot, bdot As Integer
        Dim hitmax As Integer
        Dim namisu As Integer
        Dim imgk As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(imgk)

        pitch = 40
        yy = 12 + yy
        pagemax = 0
        tatemax = 0


        ' A For bound is evaluated once in Visual Basic, so the count is fixed from the original
        ' length here too. The padded spaces keep Remove valid in the same way.
        For i = 1 To st.Length

            ' Lowercase letters are selected with a plain "a" to "z" range and advance 22 px for
            ' "m" and "w" and 15 px for every other letter, as in gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + pagemax, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    pagemax = pagemax + 22
                Else
                    pagemax = pagemax + 15
                End If
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Italic run, with the same cutting and padding as gyou2. It needs a closing "$".
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("$")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g3.DrawString(mstr1, fnti, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + mstr1.Length * 32
                tatemax = tatemax + mstr1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Unlike gyou2, the whole 50×100 scratch image is cleared to white before the
                ' glyph is drawn.
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgk, xx + pagemax + 5, yy - 12, 50, 200)
                pagemax = pagemax + 11
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgk, xx + pagemax + 3, yy - 12, 50, 200)
                pagemax = pagemax + 14 - 5 + 3
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgk, xx + pagemax + 5, yy - 12, 50, 200)
                pagemax = pagemax + 11
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgk, xx + pagemax + 3, yy - 12, 50, 200)
                pagemax = pagemax + 14 - 5 + 3
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "&" Then

                ' Root run. Letters in the radicand use fntcc and other characters fnt, so this
                ' radicand ignores the bold option chosen in Load.
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("&")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g3.DrawString("√", fnt, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 19
                tatemax = tatemax + 1
                mstr3 = mstr1
                For t = 1 To mstr1.Length
                    ' The radicand widths match gyou2: letters 18 px, "^" 10 px, "'" through "9"
                    ' 15 px, anything else 23 px.
                    If Strings.Left(mstr3, 1) >= "a" And Strings.Left(mstr3, i) < "{" Then

                        g3.DrawString(Strings.Left(mstr3, 1), fntcc, Brushes.Black, xx + pagemax, yy - 6 + 3)
                        If Strings.Left(mstr3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            pagemax = pagemax + 18
                        Else
                            pagemax = pagemax + 18
                        End If
                        tatemax = tatemax + 1
                    ElseIf Strings.Left(mstr3, 1) = "^" Then

                        g3.DrawString("2", fntt, Brushes.Black, xx + pagemax, yy)
                        pagemax = pagemax + 10
                        tatemax = tatemax + 1
                    ElseIf Strings.Left(mstr3, 1) >= "'" And Strings.Left(mstr3, 1) < ":" Then

                        g3.DrawString(Strings.Left(mstr3, 1), fnt, Brushes.Black, xx + pagemax, yy - 6 + 7)
                        pagemax = pagemax + 15
                        tatemax = tatemax + 1
                    Else

                        g3.DrawString(Strings.Left(mstr3, 1), fnt, Brushes.Black, xx + pagemax, yy - 6 + 7)
                        pagemax = pagemax + 23
                        tatemax = tatemax + 1
                    End If
                    mstr3 = mstr3.Remove(0, 1)
                Next
                ' The overbar uses the same formula as gyou2, so it starts 16 px per radicand
                ' character back from the end, plus 10.
                g3.DrawLine(pen1b, xx + pagemax - mstr1.Length * 16 + 10, yy + 1, xx + pagemax + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then

                ' Upright run, one DrawString call, 16 px per character.
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("@")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g3.DrawString(mstr1, fonttype1, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + mstr1.Length * 16
                tatemax = tatemax + mstr1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then

                ' Arc-over run. The arc is 24 px wide for two characters and 36 px otherwise.
                st = st.Remove(0, 1) & "   "
                namai = st.IndexOf("¢")
                mstr1 = Strings.Left(st, namai)
                mstr2 = ""
                For c = 1 To mstr1.Length + 2
                    mstr2 = mstr2 & " "
                Next
                st = st.Remove(0, namai) & mstr2
                g3.DrawString(mstr1, fonttype1, Brushes.Black, xx + pagemax + 3, yy)
                If mstr1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + pagemax + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + pagemax + 8, yy - 2, 36, 10, 185, 170)
                End If

                pagemax = pagemax + mstr1.Length * 16
                tatemax = tatemax + mstr1.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then

                ' "Æ" draws "+" over "-", 17 px wide.
                g3.DrawString("+", fonttype1, Brushes.Black, xx + pagemax + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + pagemax + 3, yy + 8)
                pagemax = pagemax + 17
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "^" Then

                g3.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 3, yy)
                pagemax = pagemax + 12
                tatemax = tatemax + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + pagemax + 3, yy - 12)
                pagemax = pagemax + 12
                tatemax = tatemax + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction parsing is the same as in gyou2. Input without "/" or a closing "#"
                ' throws.
                st = st.Remove(0, 1) & "  "
                namai = st.IndexOf("/")
                mstr1 = Strings.Left(st, namai)
                st = st.Remove(0, namai + 1) & "                   　  "
                namai = st.IndexOf("#")
                mstr2 = Strings.Left(st, namai)
                st = st.Remove(0, namai) & "                    　 "
                pagemax = pagemax + 2
                If mstr1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + pagemax, yy)
                    pagemax = pagemax + 15
                    tatemax = tatemax + 1
                ElseIf mstr2 = "1" Then
                    g3.DrawString(mstr1, fonttype1, Brushes.Black, xx + pagemax, yy)
                    pagemax = pagemax + mstr1.Length * 15
                    tatemax = tatemax + mstr1.ToString.Length

                ElseIf mstr1.ToString.Length < mstr2.ToString.Length Then
                    nagasa1 = (mstr2.ToString.Length - mstr1.ToString.Length) * 7
                    stlet = xx + pagemax + 5
                    girl = 0
                    sdot = 0
                    jdot = 0
                    gsu = 0
                    hitu2 = 0
                    ' The numerator is shorter than the denominator, so it is centred by nagasa1 =
                    ' 7 px per character of difference.
                    For j = 0 To mstr1.Length - 1
                        If mstr1.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, stlet + nagasa1, yy - 12)
                            sdot = stlet + 15 + 5
                            stlet = stlet + 15 + 2
                            ' The bar starts just after the root sign and covers 15 px for each
                            ' character from the "√" to the end of the numerator, less 7. Example
                            ' "√3" over "12" at j = 0: 15 × 2 − 7 = 23 px long.
                            g3.DrawLine(pen1b, stlet + nagasa1, yy - 11, stlet + nagasa1 + 15 * (mstr1.Length - j) - 7, yy - 11)
                            girl = 6
                            gsu = 2
                        ElseIf mstr1.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, stlet + nagasa1, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, stlet + nagasa1, yy - 4)
                            stlet = stlet + 14
                        ElseIf mstr1.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, stlet + nagasa1 + 4, yy - 12)
                            stlet = stlet + 10
                        ElseIf mstr1.Substring(j, 1) >= "a" And mstr1.Substring(j, 1) <= "z" Then
                            g3.DrawString(mstr1.Substring(j, 1), fonttype3, Brushes.Black, stlet + nagasa1, yy - 12 - 5 + 2)
                            stlet = stlet + 14
                        Else
                            g3.DrawString(mstr1.Substring(j, 1), fonttype1, Brushes.Black, stlet + nagasa1, yy - 12)
                            stlet = stlet + 14
                        End If
                        If girl = 6 Then
                            If mstr1.Substring(j, 1) = "+" Or mstr1.Substring(j, 1) = "-" Then
                                jdot = stlet + 5 - 14
                            End If
                        End If
                    Next

                    hitmax = mstr2.Length - 1

                    ' The denominator is drawn at 15 px per character, with letters in fonttype3
                    ' and everything else in fonttype1.
                    For j = 0 To hitmax


                        If mstr2.Substring(j, 1) >= "a" And mstr2.Substring(j, 1) <= "z" Then
                            g3.DrawString(mstr2.Substring(j, 1), fonttype3, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(mstr2.Substring(j, 1), fonttype1, Brushes.Black, xx + pagemax + 5 + 15 * j, 23 + yy - 12)
                        End If
                    Next
                    ' The bar width is len × 13 + 5, as in gyou2. A two-character denominator
                    ' gives 31 px and a pagemax advance of 43.
                    bbdot = mstr2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + pagemax + 5, 25 + yy - 12, xx + pagemax + bbdot + 13, 25 + yy - 12)
                    pagemax = pagemax + bbdot + 7 + 5
                    tatemax = tatemax + mstr2.ToString.Length + 1
                Else

                    ' The longer numerator starts at the bar's left end, and the denominator is
                    ' shifted by nagasa1 plus gsu.
                    nagasa1 = (mstr1.ToString.Length - mstr2.ToString.Length) * 7
                    stlet = xx + pagemax + 5
                    girl = 0
                    sdot = 0
                    jdot = 0
                    gsu = 0
                    hitu2 = 0
                    For j = 0 To mstr1.Length - 1
                        If mstr1.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, stlet, yy - 12)
                            sdot = stlet + 15 + 5
                            stlet = stlet + 15 + 2
                            girl = 6
                            gsu = 2
                        ElseIf mstr1.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, stlet, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, stlet, yy - 4)
                            stlet = stlet + 14
                        ElseIf mstr1.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, stlet + 4, yy - 12)
                            stlet = stlet + 10
                        ElseIf mstr1.Substring(j, 1) >= "a" And mstr1.Substring(j, 1) <= "z" Then
                            g3.DrawString(mstr1.Substring(j, 1), fonttype3, Brushes.Black, stlet, yy - 12 - 5 + 2)
                            stlet = stlet + 14
                        Else
                            g3.DrawString(mstr1.Substring(j, 1), fonttype1, Brushes.Black, stlet, yy - 12)
                            stlet = stlet + 14
                        End If
                        If girl = 6 Then
                            If mstr1.Substring(j, 1) = "+" Or mstr1.Substring(j, 1) = "-" Then
                                jdot = stlet + 5 - 14
                            End If
                        End If
                    Next
                    ' The overbar stops at a "+" or "-" after the root if one was seen, and
                    ' otherwise at the numerator end plus 5.
                    If girl = 6 Then
                        hitu2 = stlet + 5
                        If hitu2 > jdot And jdot > 0 Then
                            g3.DrawLine(pen1b, sdot, yy - 11, jdot, yy - 11)
                        Else
                            g3.DrawLine(pen1b, sdot, yy - 11, hitu2, yy - 11)
                        End If
                    End If
                    hitmax = mstr2.Length - 1

                    For j = 0 To hitmax

                        If mstr2.Substring(j, 1) >= "a" And mstr2.Substring(j, 1) <= "z" Then
                            ' The denominator offset matches gyou2: 7 px per character of length
                            ' difference, plus 2 when the numerator has a root.
                            g3.DrawString(mstr2.Substring(j, 1), fonttype3, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(mstr2.Substring(j, 1), fonttype1, Brushes.Black, xx + pagemax + 5 + nagasa1 + gsu + 15 * j, 23 + yy - 12)

                        End If
                    Next

                    ' The bar covers 14 px per numerator character plus 5, and extends 6 px more
                    ' after a root.
                    bdot = mstr1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + pagemax + 5, 25 + yy - 12, xx + pagemax + bdot + 7 + girl, 25 + yy - 12)
                    pagemax = pagemax + bdot + 7 + 5 + girl - 5
                    tatemax = tatemax + mstr1.ToString.Length + 1

                End If

            Else
                ' Plain character: 14 px and one unit for single-byte Shift_JIS, 28 px and two
                ' units otherwise, and 12 px for "°".
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + pagemax, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    pagemax = pagemax + 14
                    tatemax = tatemax + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        pagemax = pagemax + 12
                    Else
                        pagemax = pagemax + 28
                    End If
                    tatemax = tatemax + 2
                End If
            End If
            ' Same wrap rule as gyou2: su × 2 width units or more than 27 × su pixels, then a
            ' 40-px line step.
            If tatemax >= su * 2 Or pagemax > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + pagemax, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                namisu = pagemax
                tatemax = 0 : yy = yy + pitch : pagemax = 0
            End If
            ' Removes the character handled in this pass. Paired markers left their closer at the
            ' front for this removal.
            st = st.Remove(0, 1)
        Next
        gk.Dispose()
        imgk.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet. It first picks fonts, copies the data from Form41 and reads the four
    ''' problem numbers. Then it draws the question half at y = 0 and the answer half at y = 1040
    ''' with the layout that moniti(1) selects, and finally shows img.
    ''' </summary>
    Private Sub Form47_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ytop, xgap As Integer
        Dim monban(4) As Integer

        ' The bold option swaps all four selected fonts at once, so every gyou2 call afterwards is
        ' drawn in either bold or regular.
        If Form41.RadioButton1.Checked = True Then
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
        Dim bun1, bun3, bun2, mstr As String
        Dim py, linex As Integer
        ' Indices 0–100 are copied. mondai(0) is used as the heading line, and monban values pick
        ' the other entries.
        For c = 0 To 100
            mondai(c) = Form41.mondai(c)
            moniti(c) = Form41.moniti(c)
            monstkota(c) = Form41.monstkota(c)
            monkotas(c) = Form41.monkotas(c)
        Next
        ' CInt throws on empty or non-numeric text. In modes 1 and 3, a value plus the largest
        ' offset used (+20 and +80) must stay at or below 100, or the monstkota lookup goes out of
        ' range.
        monban(1) = CInt(Form41.TextBox3.Text)
        monban(2) = CInt(Form41.TextBox4.Text)
        monban(3) = CInt(Form41.TextBox5.Text)
        monban(4) = CInt(Form41.TextBox6.Text)
        ' The white fill is needed because a new Bitmap starts transparent, and the tall bracket
        ' images are pasted over it.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title is either the fixed prefix 小テスト followed by TextBox1, or the text of TextBox2
        ' alone. The answer half repeats it with 解答 appended.
        If Form41.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' Optional name box, a 550×60 rectangle at the top right, drawn in both halves.
        If Form41.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ytop = 1040
        xgap = 70
        If Form41.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form41.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + ytop)
        Else
            g.DrawString(Form41.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + ytop)
        End If
        If Form41.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + ytop)
            g.DrawRectangle(pen1b, 740, 30 + ytop, 550, 60)
        End If
        ' moniti(1) values 2 and 22 fall through to the mode 1 layout.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Problems 1–4 in two columns. Odd u goes at x = 0, y = 190u − 10, and even u at x = 650,
        ' y = 190u − 200. So 1 and 2 share y = 180, and 3 and 4 share y = 560.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For u = 1 To 4
                If u Mod 2 = 0 Then
                    gyou2(650, 190 * u - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")  " & mondai(monban(u)), 30)
                Else
                    gyou2(0, 190 * u + 190 - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")  " & mondai(monban(u)), 30)
                End If
            Next
        End If
        ' The answer half repeats each question with width 35 and adds up to three "=" lines from
        ' monstkota at offsets 0, +10 and +20, spaced 50 px apart starting 50 px below.
        If moniti(1) = 1 Then
            gyou2(0, 90 + ytop, mondai(0), 20)
            For u = 1 To 4
                If u Mod 2 = 0 Then
                    gyou2(650, 190 * u + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")  " & mondai(monban(u)), 35)
                    ' In Visual Basic, a Nothing string compares equal to "", so unfilled entries
                    ' are skipped here too.
                    If monstkota(monban(u)) <> "" Then
                        gyou2(xgap + 650, 190 * u + ytop - 200 + 50, "=" & monstkota(monban(u)), 35)
                    End If
                    If monstkota(monban(u) + 10) <> "" Then
                        gyou2(xgap + 650, 190 * u + ytop + 50 - 200 + 50, "=" & monstkota(monban(u) + 10), 35)
                    End If
                    If monstkota(monban(u) + 20) <> "" Then
                        gyou2(xgap + 650, 190 * u + ytop + 100 - 200 + 50, "=" & monstkota(monban(u) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * u + 190 + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")  " & mondai(monban(u)), 35)
                    If monstkota(monban(u)) <> "" Then
                        gyou2(xgap, 190 * u + 190 + ytop - 200 + 50, "=" & monstkota(monban(u)), 35)
                    End If
                    If monstkota(monban(u) + 10) <> "" Then
                        gyou2(xgap, 190 * u + 190 + ytop + 50 - 200 + 50, "=" & monstkota(monban(u) + 10), 35)
                    End If
                    If monstkota(monban(u) + 20) <> "" Then
                        gyou2(xgap, 190 * u + 190 + ytop + 100 - 200 + 50, "=" & monstkota(monban(u) + 20), 35)
                    End If
                End If
            Next
        End If
        ' Mode 3 draws the question half the same way as mode 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For u = 1 To 4
                If u Mod 2 = 0 Then
                    gyou2(650, 190 * u - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")  " & mondai(monban(u)), 30)
                Else
                    gyou2(0, 190 * u + 190 - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")  " & mondai(monban(u)), 30)
                End If
            Next
        End If
        ' The answer half for mode 3 is built with xgap = 300. Each question gets monkotas to its
        ' right, the monstkota entries at +40 to +80 stacked 30 px apart, three 2-px rules, and an
        ' "=" line with monkotas 50 px below the question.
        If moniti(1) = 3 Then
            xgap = 300
            For u = 1 To 4
                If u Mod 2 = 0 Then
                    gyou2(650, 190 * u + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")" & mondai(monban(u)), 35)
                    gyou2(xgap + 650 + 100, 190 * u + ytop - 200, monkotas(monban(u)), 35)
                    ' The x offsets (+43, +100, +150, +210) and y steps of 30 px are measured from
                    ' the question's top-left, so changing the question position moves this whole
                    ' block.
                    gyou2(xgap + 650 + 43, 190 * u + ytop - 200 + 30, monstkota(monban(u) + 40), 35)
                    gyou2(xgap + 650 + 100, 190 * u + ytop - 200 + 60, monstkota(monban(u) + 50), 35)
                    gyou2(xgap + 650 + 150, 190 * u + ytop - 200 + 90, monstkota(monban(u) + 60), 35)
                    gyou2(xgap + 650 + 150, 190 * u + ytop - 200 + 120, monstkota(monban(u) + 70), 35)
                    gyou2(xgap + 650 + 210, 190 * u + ytop - 200 + 150, monstkota(monban(u) + 80), 35)
                    gyou2(xgap + 650 + 210, 190 * u + ytop - 200 + 180, monstkota(monban(u) + 80), 35)
                    ' The rules sit at +40, +100 and +160 px below the question and all end at
                    ' xgap + 300 from the column origin.
                    g.DrawLine(pen2b, xgap + 650 + 100 - 9, 190 * u + ytop - 200 + 40, xgap + 650 + 300, 190 * u + ytop - 200 + 40)
                    g.DrawLine(pen2b, xgap + 650 + 100 - 7, 190 * u + ytop - 200 + 100, xgap + 650 + 300, 190 * u + ytop - 200 + 100)
                    g.DrawLine(pen2b, xgap + 650 + 100 + 50, 190 * u + ytop - 200 + 160, xgap + 650 + 300, 190 * u + ytop - 200 + 160)
                    ' The "=" result line is indented to x = 720 in the right column and x = 70 in
                    ' the left.
                    gyou2(720, 190 * u + ytop - 200 + 50, "=" & monkotas(monban(u)), 35)
                Else
                    gyou2(0, 190 * u + 190 + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")" & mondai(monban(u)), 35)
                    gyou2(xgap + 100, 190 * u + 190 + ytop - 200, monkotas(monban(u)), 35)
                    gyou2(xgap + 43, 190 * u + 190 + ytop - 200 + 30, monstkota(monban(u) + 40), 35)
                    gyou2(xgap + 100, 190 * u + 190 + ytop - 200 + 60, monstkota(monban(u) + 50), 35)
                    gyou2(xgap + 150, 190 * u + 190 + ytop - 200 + 90, monstkota(monban(u) + 60), 35)
                    gyou2(xgap + 150, 190 * u + 190 + ytop - 200 + 120, monstkota(monban(u) + 70), 35)
                    gyou2(xgap + 210, 190 * u + 190 + ytop - 200 + 150, monstkota(monban(u) + 80), 35)
                    gyou2(xgap + 210, 190 * u + 190 + ytop - 200 + 180, monstkota(monban(u) + 80), 35)
                    g.DrawLine(pen2b, xgap + 100 - 9, 190 * u + 190 + ytop - 200 + 40, xgap + 300, 190 * u + 190 + ytop - 200 + 40)
                    g.DrawLine(pen2b, xgap + 100 - 9, 190 * u + 190 + ytop - 200 + 100, xgap + 300, 190 * u + 190 + ytop - 200 + 100)
                    g.DrawLine(pen2b, xgap + 100 + 50, 190 * u + 190 + ytop - 200 + 160, xgap + 300, 190 * u + 190 + ytop - 200 + 160)
                    gyou2(70, 190 * u + 190 + ytop - 200 + 50, "=" & monkotas(monban(u)), 35)
                End If
            Next
        End If
        ' The offsets are reset before mode 4 because the mode 3 branch may have left xgap at 300.
        ytop = 0
        xgap = 0
        ' linex lengthens the mode 4 dividing line from 180 to 210 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            linex = 30
        Else
            linex = 0
        End If
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For u = 1 To 4
                bun1 = ""
                bun2 = ""
                bun3 = ""
                mstr = mondai(monban(u))
                ' Each mode 4 problem string needs two backslashes. Without one, IndexOf returns
                ' -1 and Substring throws.
                py = mstr.IndexOf("\")
                bun1 = mstr.Substring(0, py)
                mstr = mstr.Substring(py + 1)
                py = mstr.IndexOf("\")
                bun2 = mstr.Substring(0, py)
                bun3 = mstr.Substring(py + 1)
                ' The column positions match the other modes: even u at x = 650, odd u at x = 0
                ' with an extra 190 px down.
                If u Mod 2 = 0 Then
                    gyou2(650 + xgap, 190 * u + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(650 + xgap + 100, 190 * u + ytop - 200 + 30, bun2, 15)
                    gyou2(650 + xgap + 100 + 40, 190 * u + ytop - 200, bun1, 15)
                    gyou2(650 + xgap + 100 + 40, 190 * u + ytop - 200 + 30, bun3, 15)
                    ' This line spans from the bun2 column to 180 + linex px right, under the
                    ' stacked parts.
                    g.DrawLine(pen1b, 650 + xgap + 100, 190 * u + ytop - 200 + 72, 650 + xgap + 100 + 180 + linex, 190 * u + ytop - 200 + 72)
                Else
                    gyou2(0 + xgap, 190 * u + 190 + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(100 + xgap, 190 * u + 190 - 200 + ytop + 30, bun2, 15)
                    gyou2(100 + xgap + 40, 190 * u + 190 - 200 + ytop, bun1, 15)
                    gyou2(100 + xgap + 40, 190 * u + 190 - 200 + ytop + 30, bun3, 15)
                    g.DrawLine(pen1b, 100 + xgap, 190 * u + ytop + 190 - 200 + 72, 100 + xgap + 180 + linex, 190 * u + ytop + 190 - 200 + 72)
                End If
            Next
        End If
        ' The answer half repeats the mode 4 layout 1040 px lower and adds monkotas 60 px below
        ' the question top.
        ytop = 1040
        xgap = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + ytop, mondai(0), 20)
            For u = 1 To 4
                bun1 = ""
                bun2 = ""
                bun3 = ""
                mstr = mondai(monban(u))
                py = mstr.IndexOf("\")
                bun1 = mstr.Substring(0, py)
                mstr = mstr.Substring(py + 1)
                py = mstr.IndexOf("\")
                bun2 = mstr.Substring(0, py)
                bun3 = mstr.Substring(py + 1)
                If u Mod 2 = 0 Then
                    gyou2(650 + xgap, 190 * u + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(650 + xgap + 100, 190 * u + ytop - 200 + 30, bun2, 15)
                    gyou2(650 + xgap + 100 + 40, 190 * u + ytop - 200, bun1, 15)
                    gyou2(650 + xgap + 100 + 40, 190 * u + ytop - 200 + 30, bun3, 15)
                    g.DrawLine(pen1b, 650 + xgap + 100, 190 * u + ytop - 200 + 72, 650 + xgap + 100 + 180 + linex, 190 * u + ytop - 200 + 72)
                    ' Unlike the other gyou2 calls in mode 4, this one passes su = 15, which caps
                    ' the answer at 30 width units or 405 px per line.
                    gyou2(650 + xgap + 100 + 40, 190 * u + ytop - 200 + 60, monkotas(monban(u)), 15)
                Else
                    gyou2(0 + xgap, 190 * u + 190 + ytop - 200, "(" & StrConv(u.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(100 + xgap, 190 * u + 190 - 200 + ytop + 30, bun2, 15)
                    gyou2(100 + xgap + 40, 190 * u + 190 - 200 + ytop, bun1, 15)
                    gyou2(100 + xgap + 40, 190 * u + 190 - 200 + ytop + 30, bun3, 15)
                    g.DrawLine(pen1b, 100 + xgap, 190 * u + ytop + 190 - 200 + 72, 100 + xgap + 180 + linex, 190 * u + ytop + 190 - 200 + 72)
                    gyou2(100 + xgap + 40, 190 * u + ytop + 190 - 200 + 60, monkotas(monban(u)), 15)
                End If
            Next
        End If
        ' PictureBox1 shares img itself, so the print handler and the clipboard handler both read
        ' this same bitmap.
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Copies the sheet image to the clipboard after a yes/no prompt.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim btnclk As System.Windows.Forms.DialogResult
        btnclk = MessageBox.Show("クリックボードにコピーしますか？",
                                 "",
                                   MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Asterisk)
        If btnclk = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub


End Class
