Imports System.Drawing.Printing

''' <summary>
''' Form that draws a question sheet and its answer sheet into one bitmap, using Form41's arrays and
''' options, then shows that bitmap in PictureBox1, prints it on one page and copies it to the
''' clipboard on request. Form42_Load does all the drawing through gyou2, which reads marker
''' characters inside each string. Button1_Click and PictureBox1_Click only reuse the finished
''' image.
''' </summary>
Public Class Form42
    Dim memoryImage As Bitmap

    ''' <summary>
    ''' Same size as img and as the page in PictureBox1, and Public, so it can be reached from
    ''' outside the form. The rendering in this class draws on img through g instead.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1950)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page bitmap, the same 1310×1950 as PictureBox1. The question sheet is drawn from y 0 and
    ''' the answer sheet from y 1040 (uu in Form42_Load).
    ''' </summary>
    Dim img As New Bitmap(1310, 1950)
    ''' <summary>
    ''' gyou2, gkakko and Form42_Load draw through this Graphics. PictureBox1.Image is set to img
    ''' itself, so whatever goes through g is what is shown, printed and copied.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' kakko and gkakko each declare a local img2 of 30×60 that hides this field inside them, so
    ''' their scratch drawing never lands on this 600×600 bitmap.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the 300×600 target of gyou23 and kakko.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' Unlike img, this bitmap is never assigned to PictureBox1 in this class, so drawing on it
    ''' through g3 does not change what is shown, printed or copied.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Point sizes are fixed when the form is created, and Form42_Load picks the working set from
    ''' these fields. Body text is 20 pt (fnt or fntb), small digits 12 pt (fntt or fnttb), italic
    ''' letters 22 pt (fntcc or fntccb) and titles 40 pt. The bold member of each pair is used when
    ''' Form41's RadioButton1 is checked.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Used directly by the $text$ group in gyou2 and gyou23, so that group stays in this regular
    ''' 20 pt italic even when the bold set is chosen.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Serves as fonttype3 in the regular set. gyou23 also uses it directly for letters under a √,
    ''' whichever set is chosen.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Serves as fonttype2 in the regular set. It is also the face of the small 2 that ^ draws
    ''' inside a √ group in both gyou2 and gyou23, whatever the bold choice.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' The 1 px pen draws every overline, fraction bar and arc, the class and name box, and the
    ''' mode 4 answer bars. pen2b draws the two rules under each mode 3 answer.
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
    ''' moniti(1) selects the layout (1, 2, 22, 3 or 4 in Form42_Load), and moniti(10) the answer
    ''' column offset. mondai(0) is the instruction line and mondai(1) to mondai(10) the questions.
    ''' monstkota holds the answers for question j at j, j + 10 and j + 20, and at j + 40 to j + 70;
    ''' monkotas(j) holds one answer per question. The numbers are upper bounds, so each array has
    ''' one more element than shown.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Chosen in Form42_Load: body text, small digits, italic letters, and title. All four are
    ''' Nothing until Load runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Returns the Shift_JIS byte count. gyou2 and gyou23 compare it with String.Length to tell
    ''' one-byte characters from multi-byte ones. A Nothing argument makes GetByteCount throw
    ''' ArgumentNullException.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        ' Example: "x" gives 1 byte for 1 character, so gyou2 treats it as narrow, while "あ" gives
        ' 2 bytes for 1 character and is treated as wide. The encoding is looked up again on every
        ' call.
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    'みぎからiLength分だけ切り出す SRight(abcdef,3)→def
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' When iLength exceeds the string's length the whole string comes back, so sRight("abc",
        ' 5) gives "abc", and an iLength of 0 gives "". A negative iLength passes this test, and
        ' Substring then throws ArgumentOutOfRangeException. A Nothing stTarget throws at .Length.
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    'ひだりからiLength分だけ切り出す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Mirrors sRight from the other end: sLeft("abcdef", 3) gives "abc" and sLeft("ab", 5)
        ' gives "ab". A negative iLength passes the test, and Substring then throws
        ' ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new PrintDocument is made on every click, so the margins set below and the printer
        ' picked in the dialog do not carry over from an earlier print.
        Dim pd As New PrintDocument()
        ' Print raises PrintPage once per page. Without this handler nothing would draw the bitmap
        ' onto the page.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' 印刷のダイアログを表示する
        Dim printDialog As New PrintDialog()
        ' With Document set, the printer and options chosen in the dialog are stored in pd's
        ' PrinterSettings, and Print uses those.
        printDialog.Document = pd

        '印刷ページ設定
        Dim pageSetUp As New PageSetupDialog
        pageSetUp.Document = pd
        ' EnableMetric makes the dialog show margins in millimetres where the system uses metric
        ' units. It converts them to and from the hundredths of an inch kept in Margins.
        pageSetUp.EnableMetric = True
        ' Once Document is assigned, PageSettings is the document's DefaultPageSettings. Setting
        ' the margins here makes the page setup dialog open with them. The unit is hundredths of
        ' an inch, so 150 is 1.5 inches on each side.
        pageSetUp.PageSettings.Margins.Top = 150
        pageSetUp.PageSettings.Margins.Bottom = 150
        pageSetUp.PageSettings.Margins.Right = 150
        pageSetUp.PageSettings.Margins.Left = 150

        ' The print dialog is shown first and the page setup second. Cancelling either one returns
        ' without printing.
        If printDialog.ShowDialog() <> DialogResult.OK Then
            ' Each early exit disposes all three objects itself, because the Dispose calls at the
            ' end of the method are never reached after Return.
            pageSetUp.Dispose()
            printDialog.Dispose()
            pd.Dispose()
            Return
        End If

        ' The margins chosen here live in pd's DefaultPageSettings. They therefore decide
        ' e.MarginBounds, the rectangle the whole bitmap is stretched into in pd_PrintPage.
        If pageSetUp.ShowDialog() <> DialogResult.OK Then
            pageSetUp.Dispose()
            printDialog.Dispose()
            pd.Dispose()
            Return
        End If
        ' 印刷する
        pd.Print()
        ' Print finishes raising PrintPage before it returns, so disposing pd and the dialogs here
        ' does not cut the page short.
        pageSetUp.Dispose()
        printDialog.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' The question and answer sheets are both in one 1310×1950 bitmap, with the answers starting
    ''' 1040 px down, so this single page carries both. DrawImage with a Rectangle stretches the
    ''' bitmap to fill MarginBounds without keeping its aspect ratio.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' 印刷ページの範囲を取得する
        Dim marginRect As Rectangle = e.MarginBounds

        ' PictureBox1.Image is assigned at the end of Form42_Load, before the form is shown, so it
        ' is set by the time the print button can be clicked.
        e.Graphics.DrawImage(Me.PictureBox1.Image, marginRect)
        ' 1ページで印刷を終える
        e.HasMorePages = False      ' False：終了、True：次のページあり
    End Sub


    ''' <summary>
    ''' Draws a "{" in fntc into a 30×60 scratch bitmap, then stretches it to 30 px wide and bai px
    ''' tall onto g3 (img3). The result is placed 10 px left and 13 px up from (xx, yy).
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' This local hides the 600×600 field of the same name. A fresh 30×60 scratch bitmap is
        ' made and disposed on every call.
        Dim img2 As New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(img2)
        ' A new bitmap starts transparent. Filling it white first means the stretched copy blanks
        ' the whole 30 × bai area on img3, not only the pixels of the glyph.
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Example: kakko(100, 50, 120) stretches the 60 scratch rows to 120, doubling the brace's
        ' height. The copy covers x 90 to 120 and y 37 to 157 of img3.
        g3.DrawImage(img2, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        img2.Dispose()

    End Sub
    ''' <summary>
    ''' Same drawing as kakko, but the result goes onto the page bitmap through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        ' This local g3 shadows the field g3 and draws only into the scratch bitmap, so img3 is
        ' not touched here.
        Dim g3 As Graphics = Graphics.FromImage(img2)
        ' Same white fill as in kakko, so the copy on img hides whatever was under its 30 × bai
        ' rectangle.
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Example: gkakko(0, 0, 90) stretches 60 rows to 90, one and a half times. The copy starts
        ' at (-10, -13), and the part above and left of img's edge is dropped.
        g.DrawImage(img2, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img2.Dispose()

    End Sub
    ''' <summary>
    ''' Lays out one marked-up string at (xx, yy) on the page bitmap through g, wrapping by su.
    ''' Marker characters in st choose how the characters after them are drawn, and anything
    ''' unmarked is drawn in fonttype1. fonttype1 to fonttype3 must already be set by Form42_Load,
    ''' because DrawString throws ArgumentNullException on a Nothing font.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer) '1行目を印刷

        Dim i As Integer
        Dim ai1 As Integer
        ' gyoukan is the line pitch. Every wrap moves yy down by this amount, while the x origin
        ' stays at xx.
        Dim gyoukan As Integer
        ' p is the pen's x offset from xx in pixels, and m counts columns on the current line.
        ' Both restart at 0 after each wrap.
        Dim p As Integer
        Dim h As Integer
        Dim k As Integer
        Dim m As Integer
        Dim m2 As Integer
        ' ka is the pixel shift that centres the shorter part of a fraction. Depending on which
        ' part is longer, it shifts either the numerator or the denominator.
        Dim ka As Integer
        ' pp is 0 until a √ appears in the current numerator, then 6. In the longer-numerator
        ' layout it also widens the bar and the pen advance.
        Dim pp As Integer
        ' targetStrLeft is the running x while numerator characters are drawn. targetStrRight is
        ' where the numerator's √ overline ends in the longer-numerator layout.
        Dim targetStrLeft As Integer
        Dim targetStrRight As Integer
        ' tss holds the text of the current group, or a fraction's numerator. tos holds the
        ' denominator, or in a √ group the radicand still waiting to be drawn.
        Dim tss As String
        Dim tos As String
        Dim tyss As String
        ' Scratch image for the stretched brackets, reused across the whole string.
        Dim img0 As New Bitmap(50, 100)
        Dim g0 As Graphics = Graphics.FromImage(img0)
        ' bmr starts False on each call, so lowering switched on in an earlier string never
        ' reaches the next call.
        Dim bmr As Boolean = False
        Dim p1 As Integer
        Dim p2 As Integer
        ' All lines of one call are 40 px apart. Form42_Load places answer rows 50 px apart, so a
        ' wrapped line from one answer sits 10 px above the next answer's row.
        gyoukan = 40
        ' Every offset below is relative to yy after this 12 px shift.
        yy = 12 + yy
        ' p and m are locals, so each call starts a fresh line at (xx, yy) and no pen position
        ' carries over from an earlier call.
        p = 0
        ' An empty st skips the loop and draws nothing. A Nothing st makes st.Length in the loop
        ' header throw NullReferenceException, so every caller must pass a string.
        m = 0
        ' The iteration count is fixed from the string's length on entry. Every group that
        ' swallows several characters pads st with spaces so it cannot run empty before the loop
        ' ends.
        For k = 1 To st.Length
            ' Þ sets bmr and Ý clears it; neither is drawn, and neither moves p or m. bmr is also
            ' set by ß or á in a fraction's denominator. While it is True, denominator characters
            ' are drawn 4 px lower (yy - 8 instead of yy - 12). It is not reset per fraction, so
            ' it carries on to later fractions in the same string.
            If Strings.Left(st, 1) = "Þ" Then
                bmr = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    bmr = False
                Else
                    ' Lower-case letters are drawn in the italic Latin face fonttype3, 4 px above
                    ' the baseline. m and w advance 22 px and other letters 15 px.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, k) < "{" Then

                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + p, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            p = p + 22
                        Else
                            p = p + 15
                        End If
                        ' Every letter counts one column, whether it moved the pen 15 or 22 px.
                        m = m + 1
                    Else
                        ' Format $text$. The text is drawn as one string in the italic Mincho font
                        ' fnti, and the pen advances 32 px per character.
                        If Strings.Left(st, 1) = "$" Then          '$1＋2$ 型
                            ' The opening $ is removed and three spaces are appended. Below,
                            ' tss.Length + 2 more spaces are appended. The string therefore grows
                            ' by more than this branch swallows, so the fixed loop count never
                            ' reaches a Remove on an empty string, which would throw
                            ' ArgumentOutOfRangeException. The padding falls through to the
                            ' default branch and is drawn as blanks that still move p and m.
                            ' Example: "$ab$" (4 characters) becomes "$" followed by 7 spaces, and
                            ' the Remove at the bottom of the loop then drops that $.
                            st = st.Remove(0, 1) & "   "
                            ' The closing $ must be present. Without it IndexOf returns -1 and
                            ' Strings.Left with a negative length throws ArgumentException.
                            ai1 = st.IndexOf("$")
                            ' Example: for "$ab$" the first Remove leaves "ab$   ", IndexOf gives
                            ' 2, and tss becomes "ab".
                            tss = Strings.Left(st, ai1)
                            ' tyss is reset here because the same local is reused by every group
                            ' in the string.
                            tyss = ""
                            For iii = 1 To tss.Length + 2
                                tyss = tyss & " "
                            Next iii
                            ' st now starts at the closing $, which the Remove at the bottom of
                            ' the loop discards. One iteration therefore consumes the whole $...$
                            ' group.
                            st = st.Remove(0, ai1) & tyss
                            ' The group text sits on the unshifted line yy, 3 px right of the pen,
                            ' like the other whole-string groups.
                            g.DrawString(tss, fnti, Brushes.Black, xx + p + 3, yy)
                            p = p + tss.Length * 32
                            ' Example "$ab$": this iteration moves p by 64 and m by 2. The three
                            ' iterations left over from the group's four characters then draw
                            ' padded spaces, adding 42 px and 3 columns, so the group moves p by
                            ' 106 in all.
                            m = m + tss.Length
                        Else
                            ' Drawn 12 px above the baseline in the small fonttype2 as a raised
                            ' digit. ^, ~ and ¡ draw their digit on the baseline instead.
                            If Strings.Left(st, 1) = "Ò" Then        '2乗
                                g.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                                ' A raised digit takes 12 px and one column, narrower than an
                                ' ordinary 14 px digit.
                                p = p + 12
                                m = m + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then        '3乗
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                                    p = p + 12
                                    m = m + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then        '  の3乗
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy)

                                        p = p + 12
                                        m = m + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then        '  の4乗
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + p + 3, yy)
                                            p = p + 12
                                            m = m + 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then        '左かっこ
                                                ' img0 is reused for every bracket, so its top 35
                                                ' rows are cleared to white before the glyph is
                                                ' redrawn. The 50×100 image is then stretched to
                                                ' 50×200, doubling the glyph's height. It starts 12
                                                ' px above the baseline, the same height as a
                                                ' fraction's numerator.
                                                g0.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' The opening glyph is drawn 7 px left of the
                                                ' scratch image's edge and later placed 5 px right
                                                ' of the pen. The closing glyphs use -4 and 3 px
                                                ' instead.
                                                g0.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                ' Example: with xx 0, p 0 and yy 102 after the
                                                ' shift, the copy covers x 5 to 55 and y 90 to 290,
                                                ' so a stretched bracket reaches down over the
                                                ' following lines. Only rows 0 to 34 of img0 are
                                                ' filled white, and they become the top 70 px of the
                                                ' copy.
                                                g.DrawImage(img0, xx + p + 5, yy - 12, 50, 200)
                                                ' An opening bracket moves the pen 11 px and counts
                                                ' one column.
                                                p = p + 11
                                                m = m + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g0.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    g0.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img0, xx + p + 3, yy - 12, 50, 200)
                                                    ' 14 - 5 + 3 is 12 px, one more than an opening
                                                    ' bracket.
                                                    p = p + 14 - 5 + 3
                                                    m = m + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then        '左中かっこ
                                                        ' Braces follow the bracket path with only the glyph
                                                        ' swapped. They share the same img0, which is why
                                                        ' every branch repaints its top rows before drawing.
                                                        g0.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        g0.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img0, xx + p + 5, yy - 12, 50, 200)
                                                        p = p + 11
                                                        m = m + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g0.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g0.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img0, xx + p + 3, yy - 12, 50, 200)
                                                            p = p + 14 - 5 + 3
                                                            m = m + 1
                                                        Else
                                                            ' Format &radicand&. The √ is drawn in fnt and
                                                            ' advances 19 px, then each radicand character is
                                                            ' placed on its own. Letters advance 18 px, ^ draws
                                                            ' a small 2 and advances 10 px, and characters from
                                                            ' ' to 9 (digits, brackets, + - , . / and *) advance
                                                            ' 15 px. Anything else advances 23 px. The overline
                                                            ' sits at yy + 1 and ends 5 px past the last
                                                            ' character.
                                                            If Strings.Left(st, 1) = "&" Then          ' &2& のルート
                                                                ' Example "&12&" (4 characters): after this Remove
                                                                ' st is "12&   ", IndexOf gives 2 and tss is "12".
                                                                ' As with the $ group, one iteration consumes the
                                                                ' whole group, and the three remaining iterations
                                                                ' draw padded spaces.
                                                                st = st.Remove(0, 1) & "   "
                                                                ai1 = st.IndexOf("&")
                                                                tss = Strings.Left(st, ai1)
                                                                tyss = ""
                                                                For iii = 1 To tss.Length + 2
                                                                    tyss = tyss & " "
                                                                Next iii
                                                                st = st.Remove(0, ai1) & tyss
                                                                ' The sign uses fnt, not fonttype1, so it keeps
                                                                ' regular weight under the bold set. It sits on the
                                                                ' line yy.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + p + 3, yy)
                                                                p = p + 19
                                                                ' The √ itself counts one column and 19 px.
                                                                m = m + 1
                                                                ' tos is a working copy that loses one character per
                                                                ' pass. tss stays whole, because the overline's
                                                                ' length is computed from it.
                                                                tos = tss
                                                                For j2 = 1 To tss.Length
                                                                    If Strings.Left(tos, 1) >= "a" And Strings.Left(tos, k) < "{" Then
                                                                        g.DrawString(Strings.Left(tos, 1), fonttype3, Brushes.Black, xx + p, yy - 6 + 3)
                                                                        If Strings.Left(tos, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            p = p + 18
                                                                        Else
                                                                            p = p + 18
                                                                        End If
                                                                        m = m + 1
                                                                    Else
                                                                        If Strings.Left(tos, 1) = "^" Then        '2乗
                                                                            ' The small 2 uses fntt, fixed at 12 pt whatever the
                                                                            ' bold choice. It is drawn at the line's top yy and
                                                                            ' moves the pen 10 px.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + p, yy)
                                                                            p = p + 10
                                                                            m = m + 1
                                                                        Else
                                                                            If Strings.Left(tos, 1) >= "'" And Strings.Left(tos, 1) < ":" Then
                                                                                ' yy - 6 + 7 is yy + 1, the same y as the overline,
                                                                                ' so radicand characters hang 1 px lower than the √.
                                                                                g.DrawString(Strings.Left(tos, 1), fonttype1, Brushes.Black, xx + p, yy - 6 + 7)
                                                                                p = p + 15
                                                                                m = m + 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(tos, 1), fonttype1, Brushes.Black, xx + p, yy - 6 + 7)
                                                                                ' Characters outside the ' to 9 range, such as
                                                                                ' full-width ones, move the pen 23 px each.
                                                                                p = p + 23
                                                                                m = m + 1
                                                                            End If

                                                                        End If
                                                                    End If
                                                                    ' Dropping tos's first character each pass lets
                                                                    ' Strings.Left(tos, 1) read the next radicand
                                                                    ' character.
                                                                    tos = tos.Remove(0, 1)
                                                                Next j2
                                                                ' Example radicand "12": the two characters move p
                                                                ' 30 px past the √. The line then runs from xx + p -
                                                                ' 22 to xx + p + 5, which is 27 px.
                                                                g.DrawLine(pen1b, xx + p - tss.Length * 16 + 10, yy + 1, xx + p + 5, yy + 1)
                                                            Else
                                                                ' Format @text@. The text is drawn as one string in
                                                                ' fonttype1, and the pen advances 16 px per
                                                                ' character.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) & "   "
                                                                    ai1 = st.IndexOf("@")
                                                                    tss = Strings.Left(st, ai1)
                                                                    tyss = ""
                                                                    For iii = 1 To tss.Length + 2
                                                                        tyss = tyss & " "
                                                                    Next iii
                                                                    st = st.Remove(0, ai1) & tyss
                                                                    g.DrawString(tss, fonttype1, Brushes.Black, xx + p + 3, yy)
                                                                    ' Example "@ab@": "ab" is drawn once, and p grows by
                                                                    ' 32 and m by 2. Three later iterations then draw
                                                                    ' padded spaces, adding 42 px and 3 columns.
                                                                    p = p + tss.Length * 16
                                                                    m = m + tss.Length
                                                                Else
                                                                    ' Format ¢text¢. The text is drawn whole with an
                                                                    ' upper-half arc over it, swept from 185° through
                                                                    ' 355°. The arc is 24 px wide for two characters and
                                                                    ' 36 px otherwise. The pen advances 16 px per
                                                                    ' character.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) & "   "
                                                                        ai1 = st.IndexOf("¢")
                                                                        tss = Strings.Left(st, ai1)
                                                                        tyss = ""
                                                                        For iii = 1 To tss.Length + 2
                                                                            tyss = tyss & " "
                                                                        Next iii
                                                                        st = st.Remove(0, ai1) & tyss
                                                                        g.DrawString(tss, fonttype1, Brushes.Black, xx + p + 3, yy)
                                                                        ' The arc's bounding box starts 8 px right of the
                                                                        ' pen and 2 px above yy, and it is 10 px tall.
                                                                        If tss.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + p + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            ' Example: three characters give a 36 px arc from xx
                                                                            ' + p + 8 to xx + p + 44, while the text moves the
                                                                            ' pen 48 px.
                                                                            g.DrawArc(pen1b, xx + p + 8, yy - 2, 36, 10, 185, 170)

                                                                        End If
                                                                        p = p + tss.Length * 16
                                                                        m = m + tss.Length
                                                                    Else
                                                                        ' A + drawn 10 px above a - forms a ± sign, 17 px
                                                                        ' wide.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            ' The + sits 2 px above yy and the - 8 px below it,
                                                                            ' and the pair counts one column.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + p + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + p + 3, yy + 8)
                                                                            p = p + 17
                                                                            m = m + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "^" Then        '2乗
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy)
                                                                                p = p + 12
                                                                                m = m + 1

                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then        '2乗
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                                                                                    p = p + 12
                                                                                    m = m + 1

                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then        '3乗
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                                                                                        p = p + 12
                                                                                        m = m + 1

                                                                                    Else

                                                                                        ' Format #numerator/denominator#. A numerator of
                                                                                        ' exactly "0" prints 0 alone, and a denominator of
                                                                                        ' exactly "1" prints the numerator inline. Otherwise
                                                                                        ' the numerator sits 12 px above the baseline, the
                                                                                        ' denominator 11 px below it and the bar 13 px below
                                                                                        ' it. Both the "/" and the closing # must be
                                                                                        ' present, or Strings.Left gets -1 and throws
                                                                                        ' ArgumentException.
                                                                                        If Strings.Left(st, 1) = "#" Then          '#2/-2# 型

                                                                                            ' Only two spaces are added here, because the later
                                                                                            ' Removes append longer padding. Example "#3/4#": st
                                                                                            ' becomes "3/4#  ", IndexOf("/") gives 1, and tss is
                                                                                            ' "3".
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            ' The numerator is everything up to the first "/",
                                                                                            ' so a "/" inside the numerator would split the
                                                                                            ' group early.
                                                                                            ai1 = st.IndexOf("/")
                                                                                            tss = Strings.Left(st, ai1)
                                                                                            ' The run of padding, including one full-width
                                                                                            ' space, keeps st long enough for the fixed loop
                                                                                            ' count. It is drawn as blanks after the fraction
                                                                                            ' and also adds to p and m, so it can trigger a
                                                                                            ' wrap.
                                                                                            st = st.Remove(0, ai1 + 1) & "                   　  "
                                                                                            ' Continuing "#3/4#": after the Remove through the
                                                                                            ' "/", st starts with "4#", IndexOf("#") gives 1,
                                                                                            ' and tos is "4".
                                                                                            ai1 = st.IndexOf("#")
                                                                                            tos = Strings.Left(st, ai1)
                                                                                            ' Example "#3/4#x" (6 characters): iteration 1 draws
                                                                                            ' the fraction and iteration 2 the x. Iterations 3
                                                                                            ' to 6 then take four half-width spaces from the
                                                                                            ' padding, adding 56 px and 4 columns after the x.
                                                                                            st = st.Remove(0, ai1) & "                    　 "

                                                                                            ' Every form of fraction first moves the pen 2 px,
                                                                                            ' including the 0 and denominator-1 shortcuts.
                                                                                            p = p + 2
                                                                                            ' A numerator of "0" ignores the denominator
                                                                                            ' completely. Example: "#0/5#" draws only 0, and no
                                                                                            ' bar.
                                                                                            If tss = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + p, yy)
                                                                                                p = p + 15
                                                                                                m = m + 1
                                                                                            Else
                                                                                                If tos = "1" Then        '分母が1のとき
                                                                                                    ' Example "#12/1#": "12" is drawn inline on yy, p
                                                                                                    ' moves 30 px and m 2 columns.
                                                                                                    g.DrawString(tss, fonttype1, Brushes.Black, xx + p, yy)
                                                                                                    p = p + tss.Length * 15
                                                                                                    m = m + tss.ToString.Length
                                                                                                Else

                                                                                                    ' A strictly shorter numerator is centred over the
                                                                                                    ' denominator. An equal or longer one uses the other
                                                                                                    ' layout, where ka shifts the denominator instead.
                                                                                                    If tss.ToString.Length < tos.ToString.Length Then
                                                                                                        ' Centres the shorter numerator over the longer
                                                                                                        ' denominator by 7 px per character of difference,
                                                                                                        ' which is half the 14 px step per character.
                                                                                                        ' Example "1/12": ka = 7, so the 1 shifts 7 px
                                                                                                        ' right.
                                                                                                        ka = (tos.ToString.Length - tss.ToString.Length) * 7
                                                                                                        ' The numerator starts 5 px right of the pen, the
                                                                                                        ' same x where the bar begins.
                                                                                                        targetStrLeft = xx + p + 5
                                                                                                        pp = 0
                                                                                                        ' These locals keep their values from any earlier
                                                                                                        ' fraction in the same string, so each fraction
                                                                                                        ' clears them before drawing.
                                                                                                        h = 0
                                                                                                        targetStrRight = 0
                                                                                                        ai1 = 0
                                                                                                        m2 = 0
                                                                                                        For i = 0 To tss.Length - 1
                                                                                                            ' A √ inside the numerator is drawn on the numerator
                                                                                                            ' row and shifted by ka, like every other numerator
                                                                                                            ' character.
                                                                                                            If tss.Substring(i, 1) = "√" Then         '0+x+1/-2x-1# 型
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, targetStrLeft + ka, yy - 12)
                                                                                                                h = targetStrLeft + 15 + 5
                                                                                                                ' The √ takes 17 px, 3 more than an ordinary
                                                                                                                ' numerator character.
                                                                                                                targetStrLeft = targetStrLeft + 15 + 2
                                                                                                                ' pp = 6 records that a √ has been seen. From then
                                                                                                                ' on, the check after each character tracks + and -
                                                                                                                ' signs.
                                                                                                                pp = 6
                                                                                                                ai1 = 2
                                                                                                                ' p1 keeps the x where the radicand starts, and p2
                                                                                                                ' the number of characters from the √ to the end of
                                                                                                                ' the numerator. The overline below spans 15 px per
                                                                                                                ' such character minus 7. Example "1+√3": p2 = 2, so
                                                                                                                ' the line is 23 px.
                                                                                                                p1 = targetStrLeft
                                                                                                                p2 = tss.Length - tss.IndexOf("√")
                                                                                                            Else
                                                                                                                If tss.Substring(i, 1) = "Æ" Then
                                                                                                                    ' The + is drawn 2 px above the numerator row and
                                                                                                                    ' the - 8 px below it, 10 px apart as in the inline
                                                                                                                    ' ±. The pair takes one 14 px step.
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, targetStrLeft + ka, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, targetStrLeft + ka, yy - 4)
                                                                                                                    targetStrLeft = targetStrLeft + 14
                                                                                                                Else
                                                                                                                    If tss.Substring(i, 1) = "^" Then        '2乗
                                                                                                                        ' The small 2 is placed 4 px into its slot on the
                                                                                                                        ' numerator row and takes only 10 px.
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, targetStrLeft + ka + 4, yy - 12)
                                                                                                                        targetStrLeft = targetStrLeft + 10
                                                                                                                    Else
                                                                                                                        If tss.Substring(i, 1) >= "a" And tss.Substring(i, 1) <= "z" Then
                                                                                                                            ' Letters use the italic face and are drawn 3 px
                                                                                                                            ' above the other numerator characters, at yy - 15
                                                                                                                            ' against yy - 12.
                                                                                                                            g.DrawString(tss.Substring(i, 1), fonttype3, Brushes.Black, targetStrLeft + ka, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(tss.Substring(i, 1), fonttype1, Brushes.Black, targetStrLeft + ka, yy - 12)
                                                                                                                        End If
                                                                                                                        ' Numerator characters step 14 px while denominator
                                                                                                                        ' characters step 15, so the two rows drift apart by
                                                                                                                        ' 1 px per character.
                                                                                                                        targetStrLeft = targetStrLeft + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' m2 keeps the x of the last + or - that follows a
                                                                                                            ' √, 5 px into that sign, so the root's overline can
                                                                                                            ' stop before the next term.
                                                                                                            If pp = 6 Then
                                                                                                                If tss.Substring(i, 1) = "+" Or tss.Substring(i, 1) = "-" Then
                                                                                                                    ' targetStrLeft has already moved past the sign, so
                                                                                                                    ' subtracting 14 returns to the sign's start and
                                                                                                                    ' adding 5 lands 5 px into it. Example: a + starting
                                                                                                                    ' at x 200 gives m2 = 205.
                                                                                                                    m2 = targetStrLeft + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        'ルートのところの線を引く
                                                                                                        If tss.IndexOf("√") >= 0 Then
                                                                                                            ' Drawn only when the numerator holds a √, because
                                                                                                            ' IndexOf returns -1 when it has none.
                                                                                                            g.DrawLine(pen1b, p1 + ka, yy - 11, p1 + ka + 15 * p2 - 7, yy - 11)
                                                                                                        End If
                                                                                                        'ここまで
                                                                                                        For j2 = 0 To tos.Length - 1
                                                                                                            ' Denominator characters start at xx + p + 5 and
                                                                                                            ' step 15 px with no ka, because in this layout the
                                                                                                            ' denominator is the wider part.
                                                                                                            If tos.Substring(j2, 1) >= "a" And tos.Substring(j2, 1) <= "z" Then
                                                                                                                ' 23 + yy - 12 - 5 + 2 is yy + 8, 3 px above the
                                                                                                                ' plain denominator row at yy + 11.
                                                                                                                g.DrawString(tos.Substring(j2, 1), fonttype3, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If tos.Substring(j2, 1) = "^" Then        '2乗
                                                                                                                    ' A ^ in the denominator draws a small 2 at yy + 13,
                                                                                                                    ' 2 px below the denominator row, and still takes a
                                                                                                                    ' full 15 px slot.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á draw a √ in the denominator and switch bmr
                                                                                                                    ' on, so the denominator characters after them are
                                                                                                                    ' lowered by 4 px. ß gets a 10 px overline and á a
                                                                                                                    ' 25 px one.
                                                                                                                    If tos.Substring(j2, 1) = "ß" Then ' 下段にルートをつけ上段は空白
                                                                                                                        ' This √ sits at yy + 15, the same row as the
                                                                                                                        ' lowered characters that follow it.
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 8)
                                                                                                                        bmr = True
                                                                                                                        ' Example j2 = 0: the √ is at xx + p + 5, and its 10
                                                                                                                        ' px overline runs from xx + p + 30 to xx + p + 40
                                                                                                                        ' at yy + 16.
                                                                                                                        g.DrawLine(pen1b, xx + p + 15 + 15 * (j2 + 1), 25 + yy - 9, xx + p + 15 + 15 * (j2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If tos.Substring(j2, 1) = "á" Then ' 下段にルートをつけ上段は空白
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 8)
                                                                                                                            bmr = True
                                                                                                                            ' Same start as for ß, but 25 px long. For j2 = 0 it
                                                                                                                            ' runs from xx + p + 30 to xx + p + 55.
                                                                                                                            g.DrawLine(pen1b, xx + p + 15 + 15 * (j2 + 1), 25 + yy - 9, xx + p + 15 + 15 * (j2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If bmr = False Then
                                                                                                                                g.DrawString(tos.Substring(j2, 1), fonttype1, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(tos.Substring(j2, 1), fonttype1, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Width when the denominator is longer. Example
                                                                                                        ' denominator "12": h = 31, the bar is 39 px long
                                                                                                        ' starting at xx + p + 5, the pen advances 43 px,
                                                                                                        ' and m grows by 3.
                                                                                                        h = tos.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + h + 13, 25 + yy - 12)
                                                                                                        p = p + h + 7 + 5
                                                                                                        m = m + tos.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Example "#12/3#": ka = 7, so the single
                                                                                                        ' denominator character is drawn 7 px to the right,
                                                                                                        ' centred under the two numerator characters.
                                                                                                        ka = (tss.ToString.Length - tos.ToString.Length) * 7
                                                                                                        targetStrLeft = xx + p + 5
                                                                                                        pp = 0
                                                                                                        h = 0
                                                                                                        targetStrRight = 0
                                                                                                        ai1 = 0
                                                                                                        m2 = 0
                                                                                                        For i = 0 To tss.Length - 1
                                                                                                            If tss.Substring(i, 1) = "√" Then         '1/-2x-1+x# 型
                                                                                                                ' In this layout the numerator starts at the left
                                                                                                                ' edge with no ka; only the denominator moves.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, targetStrLeft, yy - 12)
                                                                                                                ' h keeps the x 5 px past the √'s 15 px slot. The
                                                                                                                ' overline drawn after the loop starts there.
                                                                                                                h = targetStrLeft + 15 + 5
                                                                                                                targetStrLeft = targetStrLeft + 15 + 2
                                                                                                                ' Besides enabling the sign tracking, pp = 6 adds 6
                                                                                                                ' px to both the bar and the pen advance below.
                                                                                                                pp = 6
                                                                                                                ai1 = 2
                                                                                                            Else
                                                                                                                If tss.Substring(i, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, targetStrLeft, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, targetStrLeft, yy - 4)
                                                                                                                    targetStrLeft = targetStrLeft + 14
                                                                                                                Else
                                                                                                                    If tss.Substring(i, 1) = "^" Then        '2乗
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, targetStrLeft + 4, yy - 12)
                                                                                                                        targetStrLeft = targetStrLeft + 10
                                                                                                                    Else
                                                                                                                        If tss.Substring(i, 1) >= "a" And tss.Substring(i, 1) <= "z" Then
                                                                                                                            ' Letters here sit at yy - 17, 2 px higher than the
                                                                                                                            ' yy - 15 used for numerator letters in the
                                                                                                                            ' shorter-numerator layout.
                                                                                                                            g.DrawString(tss.Substring(i, 1), fonttype3, Brushes.Black, targetStrLeft, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(tss.Substring(i, 1), fonttype1, Brushes.Black, targetStrLeft, yy - 12)
                                                                                                                        End If
                                                                                                                        targetStrLeft = targetStrLeft + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If pp = 6 Then
                                                                                                                If tss.Substring(i, 1) = "+" Or tss.Substring(i, 1) = "-" Then
                                                                                                                    m2 = targetStrLeft + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        'ルートの線をここで書く
                                                                                                        If pp = 6 Then
                                                                                                            ' Without a sign after the √, the overline ends
                                                                                                            ' here, 5 px past the last numerator step.
                                                                                                            targetStrRight = targetStrLeft + 5
                                                                                                            ' The overline runs from just right of the √ (h) to
                                                                                                            ' the last sign after it when one was seen,
                                                                                                            ' otherwise to 5 px past the numerator. Example
                                                                                                            ' "√3+1" covers only the 3. Example "1+√3" covers
                                                                                                            ' the 3 as well, because that + comes before the √
                                                                                                            ' and leaves m2 at 0.
                                                                                                            If targetStrRight > m2 And m2 > 0 Then
                                                                                                                g.DrawLine(pen1b, h, yy - 11, m2, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, h, yy - 11, targetStrRight, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        For j2 = 0 To tos.Length - 1
                                                                                                            If tos.Substring(j2, 1) >= "a" And tos.Substring(j2, 1) <= "z" Then
                                                                                                                ' ai1 is reused here as an offset: it is 2 when the
                                                                                                                ' numerator holds a √, shifting every denominator
                                                                                                                ' character 2 px right, and 0 otherwise.
                                                                                                                g.DrawString(tos.Substring(j2, 1), fonttype3, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If tos.Substring(j2, 1) = "^" Then        '2乗
                                                                                                                    ' The same small 2 as in the other layout, moved
                                                                                                                    ' right by ka + ai1 along with the rest of the
                                                                                                                    ' denominator.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If tos.Substring(j2, 1) = "ß" Then  '' 下段にルートをつけ上段は空白
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 8)
                                                                                                                        bmr = True

                                                                                                                        ' Same 10 px overline as in the other layout,
                                                                                                                        ' shifted right by ka + ai1 so it stays over the
                                                                                                                        ' shifted √.
                                                                                                                        g.DrawLine(pen1b, xx + p + 15 + ka + ai1 + 15 * (j2 + 1), 25 + yy - 9, xx + p + 15 + ka + ai1 + 15 * (j2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If tos.Substring(j2, 1) = "á" Then '' 下段にルートをつけ上段は空白
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 8)
                                                                                                                            bmr = True
                                                                                                                            g.DrawLine(pen1b, xx + p + 15 + ka + ai1 + 15 * (j2 + 1), 25 + yy - 9, xx + p + 15 + ka + ai1 + 15 * (j2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If bmr = False Then
                                                                                                                                g.DrawString(tos.Substring(j2, 1), fonttype1, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(tos.Substring(j2, 1), fonttype1, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 8)

                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If

                                                                                                                End If

                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Width when the numerator is at least as long.
                                                                                                        ' Example "3/4": h = 19, the bar is 26 px, and p
                                                                                                        ' advances 26. A √ in the numerator adds pp = 6 to
                                                                                                        ' both.
                                                                                                        h = tss.ToString.Length * 14 + 5
                                                                                                        ' Example "#√3/2#": tss has 2 characters, so h = 33.
                                                                                                        ' The bar runs from xx + p + 5 to xx + p + 46, p
                                                                                                        ' moves 46 px including pp, and m grows by 3.
                                                                                                        g.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + h + 7 + pp, 25 + yy - 12)
                                                                                                        p = p + h + 7 + 5 + pp - 5
                                                                                                        m = m + tss.ToString.Length + 1

                                                                                                    End If

                                                                                                End If

                                                                                            End If
                                                                                        Else
                                                                                            ' Everything not claimed by a marker ends up here,
                                                                                            ' including the padding spaces that the group
                                                                                            ' branches append.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + p, yy)
                                                                                            ' LenB counts Shift_JIS bytes, so a character that
                                                                                            ' encodes to one byte advances 14 px and counts 1
                                                                                            ' column. Any other character advances 28 px and
                                                                                            ' counts 2 columns. ° takes that multi-byte path but
                                                                                            ' advances only 12 px, though it still counts 2.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                p = p + 14
                                                                                                m = m + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    p = p + 12
                                                                                                Else
                                                                                                    p = p + 28
                                                                                                End If
                                                                                                m = m + 2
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
            ' Either limit starts a new line, checked after the character is drawn, so the
            ' character that crosses the limit stays on the current line. Example su 30: a run of
            ' 15 px letters passes 810 px on its 55th letter, before m reaches 60. With su 15, as
            ' in mode 4, the limits are 30 columns and 405 px.
            If m >= (su * 2) Or p > (27 * su) Then             '行の長さを超えたら改行
                ' The current character is still at position 1 here, so position 2 is the next
                ' one. A following 。，,｡ is drawn at the end of this line instead of opening the
                ' next one. The appended space keeps the length needed by the fixed loop count,
                ' and the Remove drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then   'データが。,に来たら改行する
                    ' The punctuation is drawn at the already advanced p, right after the
                    ' character that triggered the wrap. p is not advanced for it, because p is
                    ' reset just below.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + p, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ' p2 receives the width of the line just ended. The fraction code reuses the same
                ' local for a character count.
                p2 = p
                ' xx is left unchanged, so continuation lines start at the call's left edge and
                ' not past a "(n)" label. Only m, p and yy change.
                m = 0
                yy = yy + gyoukan
                p = 0
            End If
            ' Every iteration drops exactly one leading character, so each branch above only has
            ' to look at Strings.Left(st, 1). Multi-character groups trim st beforehand so that
            ' this Remove lands on their closing marker.
            st = st.Remove(0, 1)
        Next
        ' The scratch bracket image and its Graphics belong to this call and are released here.
        g0.Dispose()
        img0.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup and wrapping as gyou2, but all drawing goes to g3, the 300×600 img3. There is
    ''' no Þ/Ý handling here, and denominators have no ß/á branch.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer) '2行目を印刷

        Dim i As Integer
        Dim ai1 As Integer
        Dim gyoukan As Integer
        Dim p As Integer
        Dim h As Integer
        Dim k As Integer
        Dim m As Integer
        Dim m2 As Integer
        Dim ka As Integer
        Dim pp As Integer
        Dim targetStrLeft As Integer
        Dim targetStrRight As Integer
        Dim tss As String
        Dim tos As String
        Dim tyss As String
        ' Scratch image for stretched brackets, made and disposed per call just as in gyou2.
        Dim img0 As New Bitmap(50, 100)
        Dim g0 As Graphics = Graphics.FromImage(img0)
        Dim p2 As Integer

        ' Offsets match gyou2: a 40 px line pitch and a 12 px downward shift of yy before anything
        ' is drawn.
        gyoukan = 40
        yy = 12 + yy
        p = 0

        m = 0
        ' img3 is 300 px wide and 600 px tall. Anything the wrap rule lets run past x 300, or any
        ' line below y 600, falls outside the bitmap and is not kept. Example: su 30 still allows
        ' 810 px per line.
        For k = 1 To st.Length
            ' This test reads only the first character, from a to z inclusive, so every lower-case
            ' letter is drawn in fonttype3 and moves the pen 15 or 22 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + p, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    p = p + 22
                Else
                    p = p + 15
                End If
                m = m + 1
            Else
                If Strings.Left(st, 1) = "$" Then          '$1＋2$ 型
                    st = st.Remove(0, 1) & "   "
                    ai1 = st.IndexOf("$")
                    tss = Strings.Left(st, ai1)
                    tyss = ""
                    For iii = 1 To tss.Length + 2
                        tyss = tyss & " "
                    Next iii
                    st = st.Remove(0, ai1) & tyss

                    ' Same $text$ handling as gyou2: the text is drawn whole in fnti, and the pen
                    ' moves 32 px per character.
                    g3.DrawString(tss, fnti, Brushes.Black, xx + p + 3, yy)
                    p = p + tss.Length * 32
                    m = m + tss.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then        '2乗
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                        p = p + 12
                        m = m + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then        '3乗
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                            p = p + 12
                            m = m + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then        '  の3乗
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy)
                                p = p + 12
                                m = m + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then        '  の4乗
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + p + 3, yy)
                                    p = p + 12
                                    m = m + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then        '左かっこ
                                        ' Here the whole 50×100 scratch image is cleared before
                                        ' each bracket, not only the top 35 rows.
                                        g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g0.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img0, xx + p + 5, yy - 12, 50, 200)
                                        p = p + 11
                                        m = m + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g0.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img0, xx + p + 3, yy - 12, 50, 200)
                                            p = p + 14 - 5 + 3
                                            m = m + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then        '左中かっこ
                                                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g0.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img0, xx + p + 5, yy - 12, 50, 200)
                                                p = p + 11
                                                m = m + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g0.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img0, xx + p + 3, yy - 12, 50, 200)
                                                    p = p + 14 - 5 + 3
                                                    m = m + 1
                                                Else
                                                    If Strings.Left(st, 1) = "&" Then          ' &2& のルート

                                                        ' Same parsing as gyou2's √ group. Example "&ab&"
                                                        ' leaves tss "ab" and consumes the group in one
                                                        ' iteration.
                                                        st = st.Remove(0, 1) & "   "
                                                        ai1 = st.IndexOf("&")
                                                        tss = Strings.Left(st, ai1)
                                                        tyss = ""
                                                        For iii = 1 To tss.Length + 2
                                                            tyss = tyss & " "
                                                        Next iii
                                                        st = st.Remove(0, ai1) & tyss
                                                        ' The sign uses fnt, so it keeps regular weight
                                                        ' whatever set Form42_Load chose.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + p + 3, yy)
                                                        p = p + 19
                                                        m = m + 1
                                                        tos = tss
                                                        For j2 = 1 To tss.Length
                                                            If Strings.Left(tos, 1) >= "a" And Strings.Left(tos, k) < "{" Then
                                                                ' Radicand letters use fntcc directly, so they stay
                                                                ' regular italic even under the bold set, where
                                                                ' gyou2 would use fonttype3.
                                                                g3.DrawString(Strings.Left(tos, 1), fntcc, Brushes.Black, xx + p, yy - 6 + 3)
                                                                If Strings.Left(tos, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    p = p + 18
                                                                Else
                                                                    p = p + 18
                                                                End If
                                                                m = m + 1
                                                            Else
                                                                If Strings.Left(tos, 1) = "^" Then        '2乗
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + p, yy)
                                                                    p = p + 10
                                                                    m = m + 1
                                                                Else
                                                                    If Strings.Left(tos, 1) >= "'" And Strings.Left(tos, 1) < ":" Then
                                                                        ' Radicand digits and other characters use fnt
                                                                        ' rather than fonttype1, so under the bold set they
                                                                        ' stay regular weight here.
                                                                        g3.DrawString(Strings.Left(tos, 1), fnt, Brushes.Black, xx + p, yy - 6 + 7)
                                                                        p = p + 15
                                                                        m = m + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(tos, 1), fnt, Brushes.Black, xx + p, yy - 6 + 7)
                                                                        p = p + 23
                                                                        m = m + 1
                                                                    End If

                                                                End If
                                                            End If
                                                            tos = tos.Remove(0, 1)
                                                        Next j2
                                                        ' Same overline rule as gyou2. Example: a
                                                        ' three-digit radicand moves p 45 px, and the line
                                                        ' runs from xx + p - 38 to xx + p + 5, 43 px.
                                                        g3.DrawLine(pen1b, xx + p - tss.Length * 16 + 10, yy + 1, xx + p + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) & "   "
                                                            ai1 = st.IndexOf("@")
                                                            tss = Strings.Left(st, ai1)
                                                            tyss = ""
                                                            For iii = 1 To tss.Length + 2
                                                                tyss = tyss & " "
                                                            Next iii
                                                            st = st.Remove(0, ai1) & tyss
                                                            g3.DrawString(tss, fonttype1, Brushes.Black, xx + p + 3, yy)
                                                            p = p + tss.Length * 16
                                                            m = m + tss.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                ai1 = st.IndexOf("¢")
                                                                tss = Strings.Left(st, ai1)
                                                                tyss = ""
                                                                For iii = 1 To tss.Length + 2
                                                                    tyss = tyss & " "
                                                                Next iii
                                                                st = st.Remove(0, ai1) & tyss
                                                                ' Same arc as gyou2: 24 px wide for two characters
                                                                ' and 36 px otherwise, 8 px right of the pen.
                                                                g3.DrawString(tss, fonttype1, Brushes.Black, xx + p + 3, yy)
                                                                If tss.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + p + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + p + 8, yy - 2, 36, 10, 185, 170)

                                                                End If
                                                                p = p + tss.Length * 16
                                                                m = m + tss.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    ' ± built from a + 2 px above yy and a - 8 px below
                                                                    ' it, 17 px wide.
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + p + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + p + 3, yy + 8)
                                                                    p = p + 17
                                                                    m = m + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then        '2乗
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy)
                                                                        p = p + 12
                                                                        m = m + 1

                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then        '2乗
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                                                                            p = p + 12
                                                                            m = m + 1

                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then        '3乗
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                                                                                p = p + 12
                                                                                m = m + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "#" Then          '1/-2x-1+x# 型
                                                                                    ' The fraction is parsed the same way as in gyou2,
                                                                                    ' with the same padding, so the fixed loop count
                                                                                    ' never runs st empty.
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    ai1 = st.IndexOf("/")
                                                                                    tss = Strings.Left(st, ai1)
                                                                                    st = st.Remove(0, ai1 + 1) & "                   　  "
                                                                                    ai1 = st.IndexOf("#")
                                                                                    tos = Strings.Left(st, ai1)
                                                                                    st = st.Remove(0, ai1) & "                    　 "

                                                                                    p = p + 2
                                                                                    ' A numerator of "0" draws only 0 and skips the
                                                                                    ' denominator, as in gyou2.
                                                                                    If tss = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + p, yy)
                                                                                        p = p + 15
                                                                                        m = m + 1
                                                                                    Else
                                                                                        If tos = "1" Then        '分母が1のとき
                                                                                            g3.DrawString(tss, fonttype1, Brushes.Black, xx + p, yy)
                                                                                            p = p + tss.Length * 15
                                                                                            m = m + tss.ToString.Length
                                                                                        Else

                                                                                            ' Same choice as gyou2: a strictly shorter numerator
                                                                                            ' is centred with ka, otherwise ka shifts the
                                                                                            ' denominator.
                                                                                            If tss.ToString.Length < tos.ToString.Length Then
                                                                                                ka = (tos.ToString.Length - tss.ToString.Length) * 7
                                                                                                targetStrLeft = xx + p + 5
                                                                                                pp = 0
                                                                                                h = 0
                                                                                                targetStrRight = 0
                                                                                                ai1 = 0
                                                                                                m2 = 0
                                                                                                For i = 0 To tss.Length - 1
                                                                                                    If tss.Substring(i, 1) = "√" Then         '0+x+1/-2x-1# 型
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, targetStrLeft + ka, yy - 12)
                                                                                                        h = targetStrLeft + 15 + 5
                                                                                                        targetStrLeft = targetStrLeft + 15 + 2
                                                                                                        ' Here the √ overline is drawn immediately, from
                                                                                                        ' just after the √ for 15 px per remaining numerator
                                                                                                        ' character, minus 7. Example "1+√3": i = 2, so the
                                                                                                        ' line is 15 × 2 - 7 = 23 px. A second √ would get
                                                                                                        ' its own line.
                                                                                                        g3.DrawLine(pen1b, targetStrLeft + ka, yy - 11, targetStrLeft + ka + 15 * (tss.Length - i) - 7, yy - 11)
                                                                                                        pp = 6
                                                                                                        ai1 = 2
                                                                                                    Else
                                                                                                        If tss.Substring(i, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, targetStrLeft + ka, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, targetStrLeft + ka, yy - 4)
                                                                                                            targetStrLeft = targetStrLeft + 14
                                                                                                        Else
                                                                                                            If tss.Substring(i, 1) = "^" Then        '2乗
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, targetStrLeft + ka + 4, yy - 12)
                                                                                                                targetStrLeft = targetStrLeft + 10
                                                                                                            Else
                                                                                                                If tss.Substring(i, 1) >= "a" And tss.Substring(i, 1) <= "z" Then
                                                                                                                    g3.DrawString(tss.Substring(i, 1), fonttype3, Brushes.Black, targetStrLeft + ka, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(tss.Substring(i, 1), fonttype1, Brushes.Black, targetStrLeft + ka, yy - 12)
                                                                                                                End If
                                                                                                                targetStrLeft = targetStrLeft + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If pp = 6 Then
                                                                                                        If tss.Substring(i, 1) = "+" Or tss.Substring(i, 1) = "-" Then
                                                                                                            m2 = targetStrLeft + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' Denominators here only separate letters from other
                                                                                                ' characters. ^, ß and á get no branch of their own
                                                                                                ' and are drawn as the characters themselves, and
                                                                                                ' nothing is lowered.
                                                                                                For j2 = 0 To tos.Length - 1
                                                                                                    If tos.Substring(j2, 1) >= "a" And tos.Substring(j2, 1) <= "z" Then
                                                                                                        g3.DrawString(tos.Substring(j2, 1), fonttype3, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(tos.Substring(j2, 1), fonttype1, Brushes.Black, xx + p + 5 + 15 * j2, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ' Same width as gyou2's shorter-numerator layout.
                                                                                                ' Example denominator "12": a 39 px bar and a 43 px
                                                                                                ' pen advance.
                                                                                                h = tos.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + h + 13, 25 + yy - 12)
                                                                                                p = p + h + 7 + 5
                                                                                                m = m + tos.ToString.Length + 1
                                                                                            Else
                                                                                                ' Example "#123/4#": ka = 14, so the single
                                                                                                ' denominator character moves 14 px right, under the
                                                                                                ' middle of the numerator.
                                                                                                ka = (tss.ToString.Length - tos.ToString.Length) * 7
                                                                                                targetStrLeft = xx + p + 5
                                                                                                pp = 0
                                                                                                h = 0
                                                                                                targetStrRight = 0
                                                                                                ai1 = 0
                                                                                                m2 = 0
                                                                                                For i = 0 To tss.Length - 1
                                                                                                    If tss.Substring(i, 1) = "√" Then         '1/-2x-1+x# 型
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, targetStrLeft, yy - 12)
                                                                                                        h = targetStrLeft + 15 + 5
                                                                                                        targetStrLeft = targetStrLeft + 15 + 2
                                                                                                        pp = 6
                                                                                                        ai1 = 2
                                                                                                    Else
                                                                                                        If tss.Substring(i, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, targetStrLeft, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, targetStrLeft, yy - 4)
                                                                                                            targetStrLeft = targetStrLeft + 14
                                                                                                        Else
                                                                                                            If tss.Substring(i, 1) = "^" Then        '2乗
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, targetStrLeft + 4, yy - 12)
                                                                                                                targetStrLeft = targetStrLeft + 10
                                                                                                            Else
                                                                                                                If tss.Substring(i, 1) >= "a" And tss.Substring(i, 1) <= "z" Then
                                                                                                                    g3.DrawString(tss.Substring(i, 1), fonttype3, Brushes.Black, targetStrLeft, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(tss.Substring(i, 1), fonttype1, Brushes.Black, targetStrLeft, yy - 12)
                                                                                                                End If
                                                                                                                targetStrLeft = targetStrLeft + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If pp = 6 Then
                                                                                                        If tss.Substring(i, 1) = "+" Or tss.Substring(i, 1) = "-" Then
                                                                                                            m2 = targetStrLeft + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If pp = 6 Then
                                                                                                    targetStrRight = targetStrLeft + 5
                                                                                                    ' The overline stops at the last + or - after the √
                                                                                                    ' when there is one, otherwise 5 px past the
                                                                                                    ' numerator, as in gyou2.
                                                                                                    If targetStrRight > m2 And m2 > 0 Then
                                                                                                        g3.DrawLine(pen1b, h, yy - 11, m2, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, h, yy - 11, targetStrRight, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' Denominator characters move right by ka, plus 2 px
                                                                                                ' when the numerator held a √.
                                                                                                For j2 = 0 To tos.Length - 1
                                                                                                    If tos.Substring(j2, 1) >= "a" And tos.Substring(j2, 1) <= "z" Then
                                                                                                        g3.DrawString(tos.Substring(j2, 1), fonttype3, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(tos.Substring(j2, 1), fonttype1, Brushes.Black, xx + p + 5 + ka + ai1 + 15 * j2, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ' Example "#3/4#": h = 19, the bar is 26 px, and p
                                                                                                ' moves 26 px, as in gyou2.
                                                                                                h = tss.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + h + 7 + pp, 25 + yy - 12)
                                                                                                p = p + h + 7 + 5 + pp - 5
                                                                                                m = m + tss.ToString.Length + 1

                                                                                            End If

                                                                                        End If

                                                                                    End If
                                                                                Else
                                                                                    ' Unmarked characters go through the same Shift_JIS
                                                                                    ' width test as in gyou2: 14 px and 1 column for
                                                                                    ' one-byte characters, 28 px and 2 columns
                                                                                    ' otherwise, and 12 px for °.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + p, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        p = p + 14
                                                                                        m = m + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            p = p + 12
                                                                                        Else
                                                                                            p = p + 28
                                                                                        End If
                                                                                        m = m + 2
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
            ' Same wrap limits as gyou2. With su 30 the pixel limit of 810 is already wider than
            ' img3.
            If m >= (su * 2) Or p > (27 * su) Then             '行の長さを超えたら改行
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then   'データが。,に来たら改行する
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + p, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ' Holds the width of the line just ended, as in gyou2.
                p2 = p

                m = 0
                yy = yy + gyoukan
                p = 0
            End If
            ' Dropping one leading character per iteration keeps every branch reading
            ' Strings.Left(st, 1).
            st = st.Remove(0, 1)
        Next
        g0.Dispose()
        img0.Dispose()
    End Sub


    ''' <summary>
    ''' Fills img with both sheets from Form41's data and settings, then shows it in PictureBox1.
    ''' </summary>
    Private Sub Form42_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 on Form41 selects the bold font set.
        If Form41.RadioButton1.Checked = True Then
            ' The fonts must be chosen before the first gyou2 call below, because gyou2 draws with
            ' fonttype1 to fonttype3 and the titles use fonttype4.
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
        ' ai1 later holds the extra length of the mode 4 bars. k, ts, tss, bb and cc split each
        ' mode 4 entry, and p offsets the mode 4 answer sheet.
        Dim ai1 As Integer
        Dim k As Integer
        Dim p As Integer

        Dim ts As String
        Dim tss As String
        Dim bb As String
        Dim cc As String
        ' Copies elements 0 to 100 one by one, so Form41's arrays need at least 101 elements.
        ' Changes made on Form41 afterwards do not reach this form, and mondai(101) to mondai(120)
        ' stay Nothing.
        For j = 0 To 100
            mondai(j) = Form41.mondai(j)
            ' moniti is copied as well, so the moniti(1) and moniti(10) read below are Form41's
            ' values at load time.
            moniti(j) = Form41.moniti(j)
            monstkota(j) = Form41.monstkota(j)
            monkotas(j) = Form41.monkotas(j)
        Next j
        ' A new Bitmap starts transparent. Filling it white gives both the printout and the
        ' clipboard copy a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The question title is either a fixed prefix plus TextBox1 at (190, 10) or TextBox2 alone
        ' at (100, 10), in the 40 pt title font.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the class and name box at the top right of both sheets.
        If Form41.RadioButton3.Checked = True Then
            ' The label uses fonttype1, so it follows the bold choice. The 550 × 60 box at (740,
            ' 30) ends at x 1290, 20 px inside the 1310 px page.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        '---------------------------------------------------
        Dim uu As Integer
        Dim xx As Integer
        ' Every answer-sheet coordinate is the question-sheet coordinate plus uu, so both sheets
        ' fit one under the other in the 1950 px bitmap.
        uu = 1040     'uu=1ページ目と2ページ目との行の差
        ' Distance from a question's start to its answer: 350 by default, 400 for moniti(10) = 2,
        ' 300 for moniti(10) = 3. Modes 2, 22 and 3 replace it further down.
        xx = 350
        ' Any moniti(10) other than 2 or 3 keeps the default of 350.
        If moniti(10) = 2 Then
            xx = 400
        End If
        If moniti(10) = 3 Then
            xx = 300
        End If

        ' Same title choice as on the question sheet, with a suffix added, drawn at y 1050 (10 +
        ' uu).
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + uu)
        Else
            g.DrawString(Form41.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + uu)
        End If
        ' The answer sheet's box sits at y 1070, 1040 px below the question sheet's.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + uu)
            g.DrawRectangle(pen1b, 740, 30 + uu, 550, 60)
        End If

        ' Odd questions go in the left column at x 0, y 75j + 75, and even ones in the right
        ' column at x 650, y 75j, so each pair shares a row. Example: (3) and (4) are both at y
        ' 300. Numbers 1 to 9 are widened to full-width digits by StrConv, while (10) stays
        ' half-width.
        If moniti(1) = 1 Then  '問題が１段ですべて2列
            ' mondai(0) wraps at su 20, that is 40 columns or 540 px.
            gyou2(0, 90, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            ' mondai(j) is joined with & to its label, and & treats Nothing as "", so a Nothing
            ' entry here still draws its label.
            For j = 1 To 10
                ' Even j goes to the right column and odd j to the left, so questions 1 and 2
                ' share the first row.
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j, "(10)  " & mondai(10), 30)
                    Else
                        ' Example j = 4: StrConv gives the full-width digit, so the label reads
                        ' "(４)  " at x 650, y 300.
                        gyou2(650, 75 * j, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)
                    End If
                Else
                    gyou2(0, 75 * j + 75, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)
                End If

            Next
        End If

        ' The answer sheet repeats the questions with wrap width 35 instead of 30. Up to three
        ' answers are placed 50 px apart, the first on the question's own line at xx. Empty answer
        ' strings are skipped.
        If moniti(1) = 1 Then  '問題が１段ですべて2列
            ' The instruction line repeats at y 1130 and is drawn at y 1142 after gyou2's 12 px
            ' shift.
            gyou2(0, 90 + uu, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        ' Answer-sheet questions wrap at su 35, which is 70 columns or 945 px.
                        gyou2(650, 75 * j + uu, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * j + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 35)
                    End If
                    ' VB's string <> treats Nothing as equal to "", so entries never set on Form41
                    ' are skipped along with empty ones.
                    If monstkota(j) <> "" Then
                        ' Example xx 350 and j = 2: the right-column answer starts at x 1000, y
                        ' 1190, on the question's own row.
                        gyou2(xx + 650, 75 * j + uu, "=" & monstkota(j), 35)
                    End If
                    If monstkota(j + 10) <> "" Then
                        ' Example j = 2: the three possible answers sit at y 1190, 1240 and 1290.
                        gyou2(xx + 650, 75 * j + uu + 50, "=" & monstkota(j + 10), 35)
                    End If
                    If monstkota(j + 20) <> "" Then
                        gyou2(xx + 650, 75 * j + uu + 100, "=" & monstkota(j + 20), 35)
                    End If
                Else
                    ' Example j = 1: the question starts at (0, 1190), level with question 2 in
                    ' the right column.
                    gyou2(0, 75 * j + 75 + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 35)
                    If monstkota(j) <> "" Then
                        ' Example xx 350: left-column answers start at x 350 on the question's
                        ' row.
                        gyou2(xx, 75 * j + 75 + uu, "=" & monstkota(j), 35)
                    End If
                    If monstkota(j + 10) <> "" Then
                        gyou2(xx, 75 * j + 75 + uu + 50, "=" & monstkota(j + 10), 35)
                    End If
                    If monstkota(j + 20) <> "" Then
                        gyou2(xx, 75 * j + 75 + uu + 100, "=" & monstkota(j + 20), 35)
                    End If
                End If

            Next
        End If

        '------------------------------
        If moniti(1) = 2 Then  '問題が２段ですべて2列
            ' The mode 2 question sheet is laid out exactly as in mode 1; only the answer block
            ' differs.
            gyou2(0, 90, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * j, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)
                    End If
                Else
                    gyou2(0, 75 * j + 75, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)

                End If
            Next

        End If

        ' Mode 2 starts the answers one line (50 px) below the question at x 70, with at most two
        ' of them.
        If moniti(1) = 2 Then  '問題が２段ですべて2列
            ' Setting xx to 70 here overrides whatever moniti(10) chose.
            xx = 70
            gyou2(0, 90 + uu, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j + uu, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * j + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 35)
                    End If
                    If monstkota(j) <> "" Then
                        ' Example j = 2: the answers start at x 720 (70 + 650), at y 1240 and
                        ' 1290.
                        gyou2(xx + 650, 75 * j + uu + 50, "=" & monstkota(j), 35)
                    End If
                    If monstkota(j + 10) <> "" Then
                        gyou2(xx + 650, 75 * j + uu + 100, "=" & monstkota(j + 10), 35)
                    End If
                Else
                    gyou2(0, 75 * j + 75 + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 35)
                    ' Example j = 1: the answers start at x 70, at y 1240 and 1290, below the
                    ' question at 1190.
                    If monstkota(j) <> "" Then
                        gyou2(xx, 75 * j + 75 + uu + 50, "=" & monstkota(j), 35)
                    End If
                    If monstkota(j + 10) <> "" Then
                        gyou2(xx, 75 * j + 75 + uu + 100, "=" & monstkota(j + 10), 35)
                    End If

                End If
            Next
        End If
        '------------------------------
        If moniti(1) = 22 Then  '問題が２段ですべて2列
            ' The mode 22 question sheet matches modes 1 and 2.
            gyou2(0, 90, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * j, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)
                    End If
                Else
                    gyou2(0, 75 * j + 75, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)

                End If
            Next
        End If

        ' In mode 22 the second answer line shows monstkota(j + 20) when it is filled, otherwise
        ' monstkota(j + 10).
        If moniti(1) = 22 Then  '問題が２段ですべて2列
            ' As in mode 2, answers start one line down at x 70 in the left column and 720 in the
            ' right.
            xx = 70
            gyou2(0, 90 + uu, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j + uu, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * j + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 35)
                    End If
                    If monstkota(j) <> "" Then
                        gyou2(xx + 650, 75 * j + uu + 50, "=" & monstkota(j), 35)
                    End If
                    ' Only one of monstkota(j + 20) and monstkota(j + 10) is drawn, so the second
                    ' answer line never stacks both.
                    If monstkota(j + 20) <> "" Then
                        gyou2(xx + 650, 75 * j + uu + 100, "=" & monstkota(j + 20), 35)
                    Else
                        If monstkota(j + 10) <> "" Then
                            gyou2(xx + 650, 75 * j + uu + 100, "=" & monstkota(j + 10), 35)
                        End If
                    End If
                Else
                    gyou2(0, 75 * j + 75 + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 35)
                    If monstkota(j) <> "" Then
                        gyou2(xx, 75 * j + 75 + uu + 50, "=" & monstkota(j), 35)
                    End If
                    If monstkota(j + 20) <> "" Then
                        gyou2(xx, 75 * j + 75 + uu + 100, "=" & monstkota(j + 20), 35)
                    Else
                        If monstkota(j + 10) <> "" Then
                            gyou2(xx, 75 * j + 75 + uu + 100, "=" & monstkota(j + 10), 35)
                        End If
                    End If


                End If
            Next
        End If
        '------------------------------
        If moniti(1) = 3 Then
            ' The mode 3 question sheet matches the other modes.
            gyou2(0, 90, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * j, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)
                    End If
                Else
                    gyou2(0, 75 * j + 75, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)

                End If
            Next
        End If

        ' Mode 3 draws monkotas(j) 100 px right of xx on the question line. It then draws
        ' monstkota(j + 40) to monstkota(j + 70) on rows 30 px apart, stepped to the right, with 2
        ' px rules 40 and 100 px below the question line. "=" & monkotas(j) goes 50 px down at x
        ' 70 (left column) or 720 (right column).
        If moniti(1) = 3 Then
            ' Mode 3 always uses 300 for xx, whatever moniti(10) set.
            xx = 300
            For j = 1 To 10
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        ' Labels on this sheet have no two-space gap, so the question text starts
                        ' right after the closing parenthesis.
                        gyou2(650, 75 * j + uu, "(10)" & mondai(10), 35)
                    Else
                        gyou2(650, 75 * j + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")" & mondai(j), 35)
                    End If

                    ' There is no emptiness test in mode 3. Each entry drawn here must be a
                    ' string, because a Nothing one makes st.Length throw NullReferenceException
                    ' inside gyou2. Example right column: monkotas(j) starts at x 1050.
                    gyou2(xx + 650 + 100, 75 * j + uu, monkotas(j), 35)

                    ' Right-column steps: x 993 at +30, 1050 at +60, 1100 at +90 and 1100 at +120.
                    ' j + 70 reaches at most 80, inside the 0 to 100 range copied from Form41.
                    gyou2(xx + 650 + 43, 75 * j + uu + 30, monstkota(j + 40), 35)
                    gyou2(xx + 650 + 100, 75 * j + uu + 60, monstkota(j + 50), 35)
                    gyou2(xx + 650 + 150, 75 * j + uu + 90, monstkota(j + 60), 35)
                    gyou2(xx + 650 + 150, 75 * j + uu + 120, monstkota(j + 70), 35)
                    ' Example right column: the rule runs from x 1041 to 1250 at 40 px, and the
                    ' next from x 1043 to 1250 at 100 px, below the question line.
                    g.DrawLine(pen2b, xx + 650 + 100 - 9, 75 * j + uu + 40, xx + 650 + 300, 75 * j + uu + 40)
                    g.DrawLine(pen2b, xx + 650 + 100 - 7, 75 * j + uu + 100, xx + 650 + 300, 75 * j + uu + 100)
                    ' For j = 10 the lowest stepped row, at +120, lands at y 1910, 40 px above the
                    ' bitmap's bottom edge.
                    gyou2(720, 75 * j + uu + 50, "=" & monkotas(j), 35)
                Else
                    gyou2(0, 75 * j + 75 + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")" & mondai(j), 35)

                    ' Left column: monkotas(j) starts at x 400, level with the question.
                    gyou2(xx + 100, 75 * j + 75 + uu, monkotas(j), 35)

                    ' Left-column steps: x 343 at +30, 400 at +60, and 450 at +90 and +120.
                    gyou2(xx + 43, 75 * j + 75 + uu + 30, monstkota(j + 40), 35)
                    gyou2(xx + 100, 75 * j + 75 + uu + 60, monstkota(j + 50), 35)
                    gyou2(xx + 150, 75 * j + 75 + uu + 90, monstkota(j + 60), 35)
                    gyou2(xx + 150, 75 * j + 75 + uu + 120, monstkota(j + 70), 35)
                    ' Both left-column rules run from x 391 to 600, at 40 and 100 px below the
                    ' question line.
                    g.DrawLine(pen2b, xx + 100 - 9, 75 * j + 75 + uu + 40, xx + 300, 75 * j + 75 + uu + 40)
                    g.DrawLine(pen2b, xx + 100 - 9, 75 * j + 75 + uu + 100, xx + 300, 75 * j + 75 + uu + 100)
                    ' The final answer sits at x 70, 50 px below the question line, between the
                    ' two rules.
                    gyou2(70, 75 * j + 75 + uu + 50, "=" & monkotas(j), 35)

                End If

            Next
        End If

        ' When moniti(10) = 3, the mode 4 bars are 30 px longer.
        If moniti(10) = 3 Then
            ' With ai1 = 30 the bars are 210 px long instead of 180.
            ai1 = 30
        Else
            ai1 = 0
        End If

        ' In mode 4 each mondai(j) must contain two backslashes; a VB string literal "\" is a
        ' single backslash. They split the entry into cc, tss and bb. If one is missing, IndexOf
        ' returns -1 and Substring throws ArgumentOutOfRangeException. tss is drawn at the left on
        ' the lower line; cc above and bb below sit 40 px further right. A 1 px bar goes 72 px
        ' under the question line.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                cc = ""
                tss = ""
                bb = ""
                ' A Nothing mondai(j) makes IndexOf throw NullReferenceException here, so every
                ' entry from 1 to 10 must be a string in mode 4.
                ts = mondai(j)
                ' Example "2\3\4": k = 1 and cc is "2". The rest, "3\4", splits into tss "3" and
                ' bb "4".
                k = ts.IndexOf("\")
                ' A backslash at the very start leaves cc empty, which gyou2 draws as nothing.
                cc = ts.Substring(0, k)
                ts = ts.Substring(k + 1)
                k = ts.IndexOf("\")
                tss = ts.Substring(0, k)
                bb = ts.Substring(k + 1)
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        ' Here "(10)" comes from j.ToString, and the other right-column labels use
                        ' full-width digits.
                        gyou2(650, 75 * j, "(" & j.ToString & ")", 30)
                    Else
                        gyou2(650, 75 * j, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 30)
                    End If
                    ' Right column: tss at x 750 on the lower line, and cc and bb at x 790, on the
                    ' question line and the lower line.
                    gyou2(750, 75 * j + 30, tss, 15)
                    gyou2(750 + 40, 75 * j, cc, 15)
                    gyou2(750 + 40, 75 * j + 30, bb, 15)
                    ' Example j = 2: the bar runs from x 750 to 930 (960 with ai1 30) at y 222.
                    g.DrawLine(pen1b, 750, 75 * j + 72, 930 + ai1, 75 * j + 72)

                Else
                    gyou2(0, 75 * j + 75, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 30)

                    ' Example j = 1: the label is at (0, 150), tss at (100, 180), cc at (140,
                    ' 150), bb at (140, 180), and the bar from x 100 to 280 at y 222.
                    gyou2(100, 75 * j + 75 + 30, tss, 15)
                    gyou2(100 + 40, 75 * j + 75, cc, 15)
                    gyou2(100 + 40, 75 * j + 75 + 30, bb, 15)
                    ' The left-column bar spans x 100 to 280 + ai1, 72 px below the question line.
                    g.DrawLine(pen1b, 100, 75 * j + 75 + 72, 280 + ai1, 75 * j + 75 + 72)

                End If
            Next
        End If
        ' p stays 0 through this block, so the + p terms below shift nothing.
        p = 0
        ' The answer sheet parses each entry again in the same way, so the same backslash rule
        ' applies.
        If moniti(1) = 4 Then
            ' The instruction line at y 1130 is drawn only on the answer sheet of mode 4 at this
            ' point, having already appeared on the question sheet above.
            gyou2(0, 90 + uu, mondai(0), 20)        '1行目のタイトルを書く　改行数１ 
            For j = 1 To 10
                cc = ""
                tss = ""
                bb = ""
                ts = mondai(j)
                k = ts.IndexOf("\")
                cc = ts.Substring(0, k)
                ts = ts.Substring(k + 1)
                k = ts.IndexOf("\")
                tss = ts.Substring(0, k)
                bb = ts.Substring(k + 1)
                If j Mod 2 = 0 Then
                    If j = 10 Then
                        gyou2(650, 75 * j + uu, "(" & j.ToString & ")", 30)
                    Else
                        gyou2(650, 75 * j + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 30)
                    End If

                    gyou2(750 + p, 75 * j + 30 + uu, tss, 15)
                    gyou2(750 + p + 40, 75 * j + uu, cc, 15)
                    gyou2(750 + p + 40, 75 * j + 30 + uu, bb, 15)
                    ' 650 + 100 is 750, so the answer-sheet bar starts where the question sheet's
                    ' does.
                    g.DrawLine(pen1b, 650 + p + 100, 75 * j + 72 + uu, 650 + p + 100 + 180 + ai1, 75 * j + 72 + uu)
                    ' The answer monkotas(j) goes 60 px below the question line, in line with cc
                    ' and bb.
                    gyou2(750 + p + 40, 75 * j + 60 + uu, monkotas(j), 15)

                Else
                    gyou2(0 + p, 75 * j + 75 + uu, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 30)

                    gyou2(100 + p, 75 * j + 75 + 30 + uu, tss, 15)
                    gyou2(100 + p + 40, 75 * j + 75 + uu, cc, 15)
                    gyou2(100 + p + 40, 75 * j + 75 + 30 + uu, bb, 15)
                    g.DrawLine(pen1b, 100 + p, 75 * j + 75 + 72 + uu, 280 + p + ai1, 75 * j + 75 + 72 + uu)
                    ' Example j = 1: the answer monkotas(1) sits at (140, 1250), under cc and bb
                    ' at x 140.
                    gyou2(140 + p, 75 * j + 75 + 60 + uu, monkotas(j), 15)

                End If
            Next
        End If
        ' PictureBox1 shows img itself, so anything drawn on g after this line does not appear
        ' until the box is invalidated.
        PictureBox1.Image = img       ''画像
    End Sub
    ''' <summary>
    ''' Copies the whole bitmap, both sheets together, to the clipboard when the user answers Yes.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The copy needs a Yes answer, and declining leaves the clipboard unchanged.
        Dim result As DialogResult = MessageBox.Show(
  "クリックボードにコピーしますか？",
  "",
  MessageBoxButtons.YesNo,
  MessageBoxIcon.Information)

        'DialogResultを調べる
        If result = DialogResult.Yes Then
            With PictureBox1
                'クリップボードにコピーする
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            ' The confirmation follows every Yes answer.
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
