Imports System.Drawing.Printing
Public Class Form66
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' canvas and gc are public, but drawing in this file goes through img and g.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Created by the field initialisers when the form instance is constructed, before Form66_Load
    ''' runs. It stays bound to canvas for the life of the form, so gc can be used as soon as the
    ''' form object exists.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The printed and displayed page: the question sheet from y = 0 and the answer sheet from y =
    ''' 1040. gyou2 and gkakko draw here through g.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Every page element passes through g: the titles and name boxes drawn in Load, gyou2 and
    ''' gkakko. It stays bound to img for the form's lifetime. Load ends by assigning img itself to
    ''' PictureBox1.Image, so the printout and the clipboard copy both read exactly the pixels drawn
    ''' here.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of gyou23 and kakko. It is 300x600, so drawing beyond that is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' Nothing in this class copies img3 onto img. Glyphs that gyou23 or kakko draw through g3
    ''' therefore do not appear in PictureBox1, in the printout or in the clipboard copy made from
    ''' it.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' Sizes given this way are in points, so their pixel height on img depends on the bitmap's
    ''' resolution. Every advance in gyou2 and gyou23, by contrast, is a fixed pixel count, so
    ''' changing a font means retuning those advances by hand. fnt is also used directly, whatever
    ''' the bold setting, for the √ that opens an &amp; run.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntb is the bold twin of fnt and becomes fonttype1 when Form61.RadioButton1 is checked.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40) '大見出し
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold) '大見出し
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti draws every $ run in gyou2 and gyou23, independent of the bold choice. Each run
    ''' character is allowed 32 px of advance, wider than any other token.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is used only for the brace glyph that kakko and gkakko render into their 30x60 scratch
    ''' bitmap before stretching it.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc becomes fonttype3, the letter font, for the regular setting. gyou23 also uses it
    ''' directly for letters inside &amp; radicands, so those letters keep the regular style even
    ''' when the bold set is chosen.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' fntccb is the letter font used as fonttype3 for the bold set. FontStyle flags combine with
    ''' Or, so this font is both bold and italic.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt is fonttype2 for the regular set. It is also used directly for the small 2 that ^ draws
    ''' inside an &amp; radicand, in both gyou2 and gyou23, so that digit never turns bold.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' fnttb replaces fntt as fonttype2, the small digit font, when the bold set is chosen.
    ''' </summary>
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws the thin lines the mark-up produces: fraction bars, root overlines and the arcs
    ''' over ¢ runs. It also draws the name box and the layout 4 rules in Load.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1I)
    ''' <summary>
    ''' In this class pen2b draws the step rules of layout 3, which are therefore twice as thick as
    ''' the fraction bars.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2I)
    Dim pen3b As New Pen(Color.Black, 3I)
    Dim pen4b As New Pen(Color.Black, 4I)

    Dim hpen As New Pen(Color.Black, 1I)
    Dim npen As New Pen(Color.Black, 1I)
    Dim pen1r As New Pen(Color.Red, 1I)

    Dim rnd As New Random()
    ''' <summary>
    ''' Filled from Form61 in Load, indices 0 to 100. moniti(1) selects the layout and moniti(10) =
    ''' 3 widens the fraction rules.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' monkotas is read at the question number. Layout 3 writes it beside each question and again
    ''' after "=". Layout 4 writes it as the answer on the answer sheet.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai holds the marked-up question strings. Entry 0 is a heading drawn at the top of the
    ''' question sheet, and also at the top of the answer sheet in layout 1. Entries are otherwise
    ''' picked through the TextBox3 to TextBox8 numbers. Load fills only indices 0 to 100 of its 121
    ''' slots.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' monstkota holds extra answer lines, looked up at an offset from the question number. Layout
    ''' 1 reads offsets +0, +10 and +20, and layout 3 reads offsets +40 to +80.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 to fonttype4 are the body, small digit, letter and title fonts. They are chosen in
    ''' Load from the bold or regular set above.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Byte count in Shift_JIS: 1 for a half-width character and 2 for a full-width one. gyou2 and
    ''' gyou23 use it to tell character width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' For example, LenB("A") is 1 and LenB("あ") is 2. The encoding is looked up on every call,
        ' and gyou2 and gyou23 call this once for each ordinary character they draw. Where the
        ' Shift_JIS code page is not available, GetEncoding throws, and that stops the drawing of
        ' any string containing ordinary characters.
        Return (System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget))
    End Function
    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length instead of throwing. A negative
    ''' iLength still makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' For example, sRight("abcde", 2) takes Substring(3) and returns "de", while sRight("ab",
        ' 5) returns "ab" unchanged. A Nothing stTarget throws NullReferenceException at .Length.
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function
    ''' <summary>
    ''' Same clamping as sRight, taken from the left end.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' For example, sLeft("abcde", 2) returns "ab" and sLeft("ab", 5) returns "ab". Unlike
        ' Strings.Left, which returns "" for Nothing, a Nothing argument here throws
        ' NullReferenceException.
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If

    End Function

    ''' <summary>
    ''' Both dialogs share pd. Printing happens only if the print dialog and then the page setup
    ''' dialog are both accepted; cancelling either prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A fresh PrintDocument is made on each click, so the AddHandler below never stacks a
        ' second handler on one document. Each job raises pd_PrintPage for its single page.
        Dim pd As New Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' Setting Document ties the print dialog to pd, so the printer and options chosen there
        ' are written into pd.PrinterSettings before Print runs.
        Dim pdialog As New PrintDialog()
        pdialog.Document = pd
        Dim ppdialog As New PageSetupDialog()
        ' Assigning Document makes the page setup dialog's PageSettings refer to
        ' pd.DefaultPageSettings. The margins set below, and anything the user changes in the
        ' dialog, therefore reach the MarginBounds that pd_PrintPage reads.
        ppdialog.Document = pd
        ' EnableMetric makes the dialog show the margins in millimetres where the system uses
        ' metric units. It converts them back to hundredths of an inch when the dialog closes, so
        ' the values below stay in that unit.
        ppdialog.EnableMetric = True
        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on every side. They are
        ' set before the page setup dialog opens so it shows them as the starting values.
        ppdialog.PageSettings.Margins.Top = 150
        ppdialog.PageSettings.Margins.Bottom = 150
        ppdialog.PageSettings.Margins.Right = 150
        ppdialog.PageSettings.Margins.Left = 150
        '印刷
        If pdialog.ShowDialog() = DialogResult.OK Then
            If ppdialog.ShowDialog() = DialogResult.OK Then
                ' Print runs the whole job, raising PrintPage for each page, before it returns.
                ' The document is therefore still alive while pd_PrintPage draws.
                pd.Print()
            End If
        End If
        ' Disposal follows the nested If rather than sitting inside it, so it runs on every path,
        ' including when either dialog is cancelled.
        ppdialog.Dispose()
        pdialog.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Attached with AddHandler in Button1_Click rather than through Handles, so it runs only for
    ''' documents created there. It reads PictureBox1.Image at print time, which is the img bitmap
    ''' that Load drew.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '印刷する絵を描く
        Dim printRect As System.Drawing.Rectangle = e.MarginBounds
        ' The whole page image is stretched to the margin rectangle, so its aspect ratio follows
        ' the paper rather than the 1310x1940 bitmap. Load always assigns PictureBox1.Image before
        ' the form is shown.
        e.Graphics.DrawImage(PictureBox1.Image, printRect)

        ' The sheet always prints as a single page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" rendered from fntc into a 30x60 bitmap and stretched to 30 px wide by bai px
    ''' tall on g3. For example, bai = 120 doubles the height. The bitmap is filled white, so the
    ''' brace covers whatever lies under its box.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        ' Each call makes and disposes its own 30x60 scratch bitmap, so no brace leaves pixels
        ' behind for the next call. A new bitmap starts transparent, and the white fill is what
        ' makes the stretched copy opaque.
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The image origin is pulled 10 px left and 13 px up from (xx, yy), and the 30x60 image is
        ' stretched to 30 by bai. For xx = 100, yy = 200 and bai = 60, the box runs from (90, 187)
        ' to (120, 247) at natural size.
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but draws onto the page through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Placement is identical to kakko. For example, bai = 180 triples the brace's height while
        ' its width stays 30 px.
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one marked-up string onto the page image through g, starting at (xx, yy) and wrapping
    ''' by su (see the wrap test at the bottom of the loop). Lower-case letters go in the italic
    ''' letter font. Markers such as $, &amp;, @, ¢, # and the single-character codes draw roots,
    ''' fractions, exponents, brackets and arcs. fonttype1 to fonttype3 must be set before this
    ''' runs, since DrawString throws on a Nothing font.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' jj is the horizontal pixel offset from xx within the current line. It resets to 0 on
        ' each wrap.
        Dim jj As Integer
        ' aa only counts passes. The character being handled is always the first one of st, never
        ' the character at position aa.
        Dim aa As Integer
        ' ii counts the current line in half-width units for the wrap test. Several tokens add 1
        ' whatever their pixel width, so ii and jj can disagree about how full a line is.
        Dim ii As Integer
        Dim moji As Integer

        ' sts1 holds the body of a delimited run, and sts2 is a copy that the & loop consumes.
        ' stsp1 is first the padding string of a run and, in fractions, the numerator text. stsp2
        ' is the denominator text.
        Dim sts1, sts2, stsp1, stsp2 As String
        Dim iii As Integer
        Dim startpos As Integer
        Dim hosei1 As Integer
        ' endst is an index into st taken after the opening marker has been removed. It therefore
        ' equals the length of the run body, or of the numerator or denominator.
        Dim endst As Integer
        Dim kk As Integer
        ' kk counts padding spaces, and ll counts the radicand characters of an & run.
        Dim ll As Integer


        ' One 50x100 scratch bitmap serves every bracket token in this call. Each bracket clears
        ' only the top band before drawing its glyph, and the bitmap is disposed when the loop
        ' ends.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)

        ' sentakkai starts False on every call. Once Þ, or a denominator ß or á, sets it, it stays
        ' True until a Ý, so it can carry over into later fractions in the same call.
        Dim sentakkai As Boolean = False
        ' startpos2 is where a numerator root's overline begins, startpos3 is where it stops at a
        ' sign, and startpos4 is where it stops otherwise. All of them, with hosei2 and hosei3,
        ' are zeroed at the start of each stacked fraction, so no fraction inherits another's root
        ' layout.
        Dim startpos2 As Integer
        Dim hosei2 As Integer
        ' hosei3 is 0 or 2. It shifts denominator characters only when the numerator is the longer
        ' part.
        Dim hosei3 As Integer
        Dim startpos3 As Integer
        Dim startpos4 As Integer
        ' rootpos and rootsu are set only in the branch where the numerator is the shorter part,
        ' and they feed that branch's single overline draw.
        Dim rootpos As Integer
        Dim rootsu As Integer
        ' bunhaba is the fraction bar length before the fixed margins are added. It follows the
        ' longer part, at 13 px per character when the denominator is longer and 14 px when the
        ' numerator is.
        Dim bunhaba As Integer
        Dim gyouhaba As Integer
        ' Pixels between wrapped lines.
        gyouhaba = 40
        ' All offsets below are relative to this shifted baseline. Fraction numerators are drawn
        ' at yy - 12 and denominators at yy + 11.
        yy = yy + 12
        jj = 0 '表示位置
        ii = 0 '1行の文字数

        ' The loop count is fixed at the starting length of st, because a VB For bound is
        ' evaluated only once. Each pass handles the first character and removes it at the bottom
        ' of the loop, so st acts as a queue. Tokens that swallow several characters must pad st
        ' with spaces so it never runs out before the last pass. The padding is drawn as blanks
        ' after the real text.
        For aa = 1 To st.Length

            ' Þ and Ý only switch sentakkai on and off. They draw nothing and do not advance jj or
            ' ii. sentakkai is read only when placing denominator characters of a fraction.
            If Strings.Left(st, 1) = "Þ" Then
                sentakkai = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    sentakkai = False
                Else
                    ' Lower-case letters are drawn 2 px higher in fonttype3. m and w get 22 px,
                    ' all others 15 px.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, aa) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + jj, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            jj = jj + 22
                        Else
                            jj = jj + 15
                        End If
                        ' A letter always adds one wrap unit, even though m and w take 22 px.
                        ii = ii + 1
                    Else
                        If Strings.Left(st, 1) = "$" Then
                            ' A $ run must have a closing $ later in st. Without one, IndexOf
                            ' returns -1 and Strings.Left throws ArgumentException. The same holds
                            ' for the &, @ and ¢ runs below.
                            st = st.Remove(0, 1) & "   "
                            ' Worked trace with st = "$ab$c". After the $ is removed and three
                            ' spaces are added, st is "ab$c   ", so endst = 2 and sts1 = "ab". The
                            ' Remove below leaves "$c   " plus four more spaces. The bottom of the
                            ' loop then drops the $, leaving "c" for the next pass.
                            endst = st.IndexOf("$")

                            ' An empty run "$$" gives endst = 0 and sts1 = "", which draws nothing
                            ' and advances neither jj nor ii.
                            sts1 = Strings.Left(st, endst)
                            stsp1 = ""
                            ' Counting the three spaces added on removal, a run of n body
                            ' characters appends n + 5 spaces while consuming n + 2 characters in
                            ' a single pass.
                            For kk = 1 To sts1.Length + 2
                                stsp1 = stsp1 & " "
                            Next
                            ' The body is removed here but the closing $ is left at the front for
                            ' the normal removal at the bottom of the loop. The appended spaces
                            ' (body length + 2, plus 3 above) exceed what the run consumed, which
                            ' keeps the fixed loop count satisfied.
                            st = st.Remove(0, endst) & stsp1
                            '行内スペースの追加

                            g.DrawString(sts1, fnti, Brushes.Black, xx + jj + 3, yy)

                            ' $ runs are drawn in the italic fnti font and advance a wide 32 px
                            ' per character.
                            jj = jj + sts1.Length * 32
                            ' Each run character counts one wrap unit, including full-width ones
                            ' that the ordinary-character branch would count as two.
                            ii = ii + sts1.Length

                        Else
                            ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent. ~ and ¡
                            ' draw a small 3 or 4 at text height.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                                ' Exponent digits take 12 px and one unit. For example, "xÒ"
                                ' advances 15 + 12 = 27 px in total over two units.
                                jj = jj + 12
                                ii = ii + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                                    jj = jj + 12
                                    ii = ii + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + jj + 3, yy)
                                        jj = jj + 12
                                        ii = ii + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + jj + 3, yy)
                                            jj = jj + 12
                                            ii = ii + 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' img4 is reused for every bracket in this call, so
                                                ' clearing its top 35 rows erases the previous
                                                ' glyph. Drawing the 50x100 bitmap into a 50x200 box
                                                ' doubles the height so the bracket spans a stacked
                                                ' fraction. The cleared band lands on the page as 70
                                                ' px of opaque white starting right of the bracket
                                                ' position, so it must be drawn before the glyphs
                                                ' that follow it.
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' Drawing the glyph at x = -7 inside img4 trims the
                                                ' blank left side of the character cell. Closing
                                                ' brackets use -4 instead.
                                                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                ' The opening bracket lands 5 px right of the pen
                                                ' and a closing one 3 px right. The source is
                                                ' stretched vertically by two from yy - 12, so the
                                                ' glyph reaches well below the current text row.
                                                g.DrawImage(img4, xx + jj + 5, yy - 12, 50, 200)
                                                ' An opening bracket advances 11 px and a closing
                                                ' one 12 px (14 - 5 + 3). Each counts one unit.
                                                jj = jj + 11
                                                ii = ii + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    ' Ì is the closing bracket. It gets the same
                                                    ' clearing and stretching as Í, but it is drawn at
                                                    ' -4 inside img4 and placed 3 px right of the pen.
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img4, xx + jj + 3, yy - 12, 50, 200)
                                                    jj = jj + 14 - 5 + 3
                                                    ii = ii + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        ' Ú and Ù are the curly counterparts of Í and Ì,
                                                        ' with the same offsets inside img4, the same
                                                        ' placement and the same advances.
                                                        g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img4, xx + jj + 5, yy - 12, 50, 200)
                                                        jj = jj + 11
                                                        ii = ii + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img4, xx + jj + 3, yy - 12, 50, 200)
                                                            jj = jj + 14 - 5 + 3
                                                            ii = ii + 1
                                                        Else


                                                            ' An & run draws √ followed by its radicand
                                                            ' character by character. The overline start assumes
                                                            ' about 16 px per radicand character.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                ' The extraction and padding are the same as for a $
                                                                ' run. The run body becomes the radicand.
                                                                st = st.Remove(0, 1) & "   "
                                                                endst = st.IndexOf("&")

                                                                sts1 = Strings.Left(st, endst)
                                                                stsp1 = ""
                                                                For kk = 1 To sts1.Length + 2
                                                                    stsp1 = stsp1 & " "
                                                                Next
                                                                st = st.Remove(0, endst) & stsp1
                                                                '行内スペースの追加

                                                                g.DrawString("√", fnt, Brushes.Black, xx + jj + 3, yy)
                                                                jj = jj + 19
                                                                ii = ii + 1
                                                                sts2 = sts1

                                                                ' sts2 is consumed one character per pass, so the
                                                                ' loop count is taken from sts1, which stays
                                                                ' unchanged.
                                                                For ll = 1 To sts1.Length

                                                                    ' Radicand letters use fonttype3, raised 3 px, and
                                                                    ' each advances 18 px, wider than the 15 px of an
                                                                    ' ordinary letter.
                                                                    If Strings.Left(sts2, 1) >= "a" And Strings.Left(sts2, aa) < "{" Then
                                                                        g.DrawString(Strings.Left(sts2, 1), fonttype3, Brushes.Black, xx + jj, yy - 6 + 3)
                                                                        If Strings.Left(sts2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            jj = jj + 18
                                                                        Else
                                                                            jj = jj + 18
                                                                        End If
                                                                        ii = ii + 1
                                                                    Else
                                                                        ' Inside a radicand, ^ draws its 2 in fntt at the
                                                                        ' fixed regular size and advances 10 px.
                                                                        If Strings.Left(sts2, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + jj, yy)
                                                                            jj = jj + 10
                                                                            ii = ii + 1
                                                                        Else
                                                                            ' The range "'" to "9" covers the ASCII digits and a
                                                                            ' few punctuation marks; these advance 15 px. Any
                                                                            ' other radicand character advances 23 px.
                                                                            If Strings.Left(sts2, 1) >= "'" And Strings.Left(sts2, 1) < ":" Then
                                                                                ' Radicand digits and other characters are drawn 1
                                                                                ' px below yy (yy - 6 + 7), in fonttype1.
                                                                                g.DrawString(Strings.Left(sts2, 1), fonttype1, Brushes.Black, xx + jj, yy - 6 + 7)
                                                                                jj = jj + 15
                                                                                ii = ii + 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(sts2, 1), fonttype1, Brushes.Black, xx + jj, yy - 6 + 7)
                                                                                ' Any other radicand character, including a
                                                                                ' full-width one, advances 23 px. Every radicand
                                                                                ' character adds exactly one unit.
                                                                                jj = jj + 23
                                                                                ii = ii + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' sts2 loses its first character on each pass, so
                                                                    ' Strings.Left(sts2, 1) always looks at the next
                                                                    ' radicand character.
                                                                    sts2 = sts2.Remove(0, 1)

                                                                Next

                                                                ' Worked example for the radicand "3" with the pen
                                                                ' at J. The √ moves jj to J + 19 and the 3 moves it
                                                                ' to J + 34, so the overline runs from J + 28 to J +
                                                                ' 39 at y = yy + 1.
                                                                g.DrawLine(pen1b, xx + jj - sts1.Length * 16 + 10, yy + 1, xx + jj + 5, yy + 1)

                                                            Else
                                                                ' An @ run is drawn as one string in the body font,
                                                                ' with 16 px allowed per character.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    ' The extraction and padding are the same as for a $
                                                                    ' run.
                                                                    st = st.Remove(0, 1) & "   "
                                                                    endst = st.IndexOf("@")

                                                                    sts1 = Strings.Left(st, endst)
                                                                    stsp1 = ""
                                                                    For kk = 1 To sts1.Length + 2
                                                                        stsp1 = stsp1 & " "
                                                                    Next
                                                                    st = st.Remove(0, endst) & stsp1
                                                                    '行内スペースの追加

                                                                    g.DrawString(sts1, fonttype1, Brushes.Black, xx + jj + 3, yy)

                                                                    ' With 16 px per character, a three-character @ run
                                                                    ' advances 48 px and three units.
                                                                    jj = jj + sts1.Length * 16
                                                                    ii = ii + sts1.Length
                                                                Else
                                                                    ' A ¢ run is drawn with an arc over it. The arc is
                                                                    ' 24 px wide for exactly two characters and 36 px
                                                                    ' for any other length. Start 185° with sweep 170°
                                                                    ' gives the upper half of the ellipse.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) & "   "
                                                                        endst = st.IndexOf("¢")

                                                                        sts1 = Strings.Left(st, endst)
                                                                        stsp1 = ""
                                                                        For kk = 1 To sts1.Length + 2
                                                                            stsp1 = stsp1 & " "
                                                                        Next
                                                                        st = st.Remove(0, endst) & stsp1
                                                                        '行内スペースの追加

                                                                        g.DrawString(sts1, fonttype1, Brushes.Black, xx + jj + 3, yy)

                                                                        If sts1.Length = 2 Then
                                                                            ' For "AB", the 24x10 arc covers x + 8 to x + 32
                                                                            ' while jj advances 32 px. For a three-character
                                                                            ' body, the 36 px arc spans x + 8 to x + 44 against
                                                                            ' a 48 px advance.
                                                                            g.DrawArc(pen1b, xx + jj + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + jj + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        ' The advance is 16 px per character, whichever arc
                                                                        ' width was chosen above.
                                                                        jj = jj + sts1.Length * 16
                                                                        ii = ii + sts1.Length
                                                                    Else
                                                                        ' ± is built from a + drawn 5 px above the baseline
                                                                        ' and a - drawn 5 px below it.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            ' The + and - share one x position so they stack
                                                                            ' into a single ± glyph. Together they take 17 px
                                                                            ' and one unit.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + jj + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + jj + 3, yy + 8)
                                                                            jj = jj + 17
                                                                            ii = ii + 1
                                                                        Else
                                                                            ' ^ draws a small 2 at text height; unlike Ò it is
                                                                            ' not raised.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + jj + 3, yy)
                                                                                jj = jj + 12
                                                                                ii = ii + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                                                                                    jj = jj + 12
                                                                                    ii = ii + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                                                                                        jj = jj + 12
                                                                                        ii = ii + 1
                                                                                    Else
                                                                                        '分数（約分）の表示
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            ' A fraction token has the form
                                                                                            ' #numerator/denominator#. It needs a "/" and then a
                                                                                            ' closing "#"; a missing "/" makes IndexOf return -1
                                                                                            ' and Strings.Left throw. The long space padding
                                                                                            ' covers the many characters the token consumes.
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            ' Worked trace with st = "#3/12#x". After the # is
                                                                                            ' removed and two spaces are added, "/" is at index
                                                                                            ' 1, so stsp1 = "3". Removing two characters leaves
                                                                                            ' "12#x" plus padding. The next "#" is at index 2,
                                                                                            ' so stsp2 = "12", and st becomes "#x" plus padding.
                                                                                            ' The bottom of the loop then drops that #.
                                                                                            endst = st.IndexOf("/")
                                                                                            stsp1 = Strings.Left(st, endst)
                                                                                            ' The padding strings include a full-width space.
                                                                                            ' When its pass comes, that space takes the
                                                                                            ' ordinary-character path and counts 28 px and two
                                                                                            ' units, which can move a later wrap.
                                                                                            st = st.Remove(0, endst + 1) & "                   　  "
                                                                                            endst = st.IndexOf("#")
                                                                                            stsp2 = Strings.Left(st, endst)
                                                                                            ' After this step st starts with the closing #,
                                                                                            ' which the bottom of the loop removes.
                                                                                            st = st.Remove(0, endst) & "                    　 "
                                                                                            ' Every fraction form, including the plain 0 and the
                                                                                            ' whole-number case, starts 2 px right of the pen.
                                                                                            jj = jj + 2

                                                                                            ' A numerator of "0" is drawn as a plain 0 with no
                                                                                            ' bar. A denominator of "1" is drawn as the
                                                                                            ' numerator alone. Only other values get the stacked
                                                                                            ' layout.
                                                                                            If stsp1 = "0" Then
                                                                                                ' Only the exact text "0" takes this path. A
                                                                                                ' numerator such as "00" falls through to the
                                                                                                ' stacked layout.
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + jj, yy)
                                                                                                jj = jj + 15
                                                                                                ii = ii + 1
                                                                                            Else
                                                                                                If stsp2 = "1" Then
                                                                                                    ' Example: "#5/1#" draws just 5, advancing 15 px and
                                                                                                    ' one unit, with no bar.
                                                                                                    g.DrawString(stsp1, fonttype1, Brushes.Black, xx + jj, yy)
                                                                                                    jj = jj + stsp1.Length * 15
                                                                                                    ii = ii + stsp1.ToString.Length
                                                                                                Else


                                                                                                    ' The shorter of numerator and denominator is
                                                                                                    ' shifted right by 7 px per character of difference
                                                                                                    ' so it sits centred over the other. For example,
                                                                                                    ' "3" over "12" gives hosei1 = (2 - 1) * 7 = 7. In
                                                                                                    ' this branch the numerator is the shorter part, so
                                                                                                    ' hosei1 moves the numerator.
                                                                                                    If stsp1.ToString.Length < stsp2.ToString.Length Then

                                                                                                        hosei1 = (stsp2.ToString.Length - stsp1.ToString.Length) * 7

                                                                                                        ' startpos is the numerator's pen and advances per
                                                                                                        ' character: 14 px for most, 10 for ^ and 17 for √.
                                                                                                        ' In this branch every numerator glyph is drawn at
                                                                                                        ' startpos + hosei1.
                                                                                                        startpos = xx + jj + 5

                                                                                                        hosei2 = 0
                                                                                                        startpos2 = 0
                                                                                                        startpos4 = 0
                                                                                                        hosei3 = 0
                                                                                                        startpos3 = 0
                                                                                                        ' Inside a numerator, only √, Æ, ^ and a to z get
                                                                                                        ' special handling. Every other character, including
                                                                                                        ' other marker characters, is drawn as a plain glyph
                                                                                                        ' and takes 14 px.
                                                                                                        For iii = 0 To stsp1.Length - 1 Step 1
                                                                                                            ' A √ in the numerator starts an overline at
                                                                                                            ' startpos2, 3 px right of the following character.
                                                                                                            ' It sets hosei2 = 6 to widen the fraction bar and
                                                                                                            ' the advance. It sets hosei3 = 2, which the other
                                                                                                            ' branch adds to the denominator's offset.
                                                                                                            If stsp1.Substring(iii, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, startpos + hosei1, yy - 12)
                                                                                                                startpos2 = startpos + 15 + 5
                                                                                                                startpos = startpos + 15 + 2
                                                                                                                hosei2 = 6
                                                                                                                hosei3 = 2
                                                                                                                ' rootpos records the pen 17 px past the √. The
                                                                                                                ' overline starts there once hosei1 is added.
                                                                                                                rootpos = startpos
                                                                                                                ' rootsu is the number of characters from the √ to
                                                                                                                ' the end of the numerator, counting the √ itself.
                                                                                                                ' For "1+√3", IndexOf is 2 and the length is 4, so
                                                                                                                ' rootsu = 2 and the overline is 15 * 2 - 7 = 23 px
                                                                                                                ' long.
                                                                                                                rootsu = stsp1.Length - stsp1.IndexOf("√")
                                                                                                            Else
                                                                                                                If stsp1.Substring(iii, 1) = "Æ" Then
                                                                                                                    ' Inside a numerator, Æ stacks + at yy - 14 and - at
                                                                                                                    ' yy - 4 around the numerator row at yy - 12.
                                                                                                                    ' Together they take 14 px.
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, startpos + hosei1, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, startpos + hosei1, yy - 4)
                                                                                                                    startpos = startpos + 14
                                                                                                                Else
                                                                                                                    If stsp1.Substring(iii, 1) = "^" Then
                                                                                                                        ' A numerator ^ draws its small 2 4 px right of the
                                                                                                                        ' pen at numerator height and takes 10 px.
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, startpos + hosei1 + 4, yy - 12)
                                                                                                                        startpos = startpos + 10
                                                                                                                    Else
                                                                                                                        If stsp1.Substring(iii, 1) >= "a" And stsp1.Substring(iii, 1) <= "z" Then
                                                                                                                            g.DrawString(stsp1.Substring(iii, 1), fonttype3, Brushes.Black, startpos + hosei1, yy - 12 - 5 + 2)

                                                                                                                        Else
                                                                                                                            ' Digits and other numerator characters use
                                                                                                                            ' fonttype1 at yy - 12, the top row of the stacked
                                                                                                                            ' fraction. Letters sit 3 px higher, and both
                                                                                                                            ' advance 14 px.
                                                                                                                            g.DrawString(stsp1.Substring(iii, 1), fonttype1, Brushes.Black, startpos + hosei1, yy - 12)
                                                                                                                        End If
                                                                                                                        startpos = startpos + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a √, a following + or - records in startpos3
                                                                                                            ' where the radicand ends. That lets the overline
                                                                                                            ' stop before the sign instead of running over the
                                                                                                            ' rest of the numerator.
                                                                                                            If hosei2 = 6 Then
                                                                                                                If stsp1.Substring(iii, 1) = "+" Or stsp1.Substring(iii, 1) = "-" Then
                                                                                                                    startpos3 = startpos + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline in this branch is drawn whenever the
                                                                                                        ' numerator holds √ (IndexOf >= 0).
                                                                                                        If stsp1.IndexOf("√") >= 0 Then
                                                                                                            ' The overline lies at yy - 11, 1 px below the draw
                                                                                                            ' origin of the numerator row at yy - 12.
                                                                                                            g.DrawLine(pen1b, rootpos + hosei1, yy - 11, rootpos + hosei1 + 15 * rootsu - 7, yy - 11)
                                                                                                        End If
                                                                                                        ' The denominator is the longer part here, so its
                                                                                                        ' characters get no shift. Each one occupies a fixed
                                                                                                        ' 15 px cell from xx + jj + 5, 23 px below the
                                                                                                        ' numerator's draw origin, whatever token it is.
                                                                                                        For iii = 0 To stsp2.Length - 1 Step 1
                                                                                                            If stsp2.Substring(iii, 1) >= "a" And stsp2.Substring(iii, 1) <= "z" Then
                                                                                                                g.DrawString(stsp2.Substring(iii, 1), fonttype3, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If stsp2.Substring(iii, 1) = "^" Then
                                                                                                                    ' A denominator ^ draws a small 2 at yy + 13, 2 px
                                                                                                                    ' below the other denominator characters at yy + 11.
                                                                                                                    ' Letters sit at yy + 8.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If stsp2.Substring(iii, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 8)
                                                                                                                        ' ß and á in the denominator draw a √ with a 10 px
                                                                                                                        ' or 25 px overline. They also set sentakkai, which
                                                                                                                        ' lowers every later denominator character in this
                                                                                                                        ' call by 4 px (yy - 8 instead of yy - 12) to clear
                                                                                                                        ' the root sign.
                                                                                                                        sentakkai = True
                                                                                                                        ' The overline begins 10 px into the cell after the
                                                                                                                        ' √ and lies at y = yy + 16. With iii = 0, a ß line
                                                                                                                        ' spans xx + jj + 30 to xx + jj + 40.
                                                                                                                        g.DrawLine(pen1b, xx + jj + 15 + 15 * (iii + 1), 25 + yy - 9, xx + jj + 15 + 15 * (iii + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If stsp2.Substring(iii, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 8)
                                                                                                                            sentakkai = True
                                                                                                                            ' á draws the same √ with a 25 px overline, reaching
                                                                                                                            ' xx + jj + 55 when it is the first denominator
                                                                                                                            ' character.
                                                                                                                            g.DrawLine(pen1b, xx + jj + 15 + 15 * (iii + 1), 25 + yy - 9, xx + jj + 15 + 15 * (iii + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            ' Until a ß or á has been seen, denominator
                                                                                                                            ' characters sit at the normal yy - 12 height.
                                                                                                                            If sentakkai = False Then
                                                                                                                                g.DrawString(stsp2.Substring(iii, 1), fonttype1, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(stsp2.Substring(iii, 1), fonttype1, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The bar width follows the longer part, here the
                                                                                                        ' denominator. For "12": bunhaba = 2 * 13 + 5 = 31,
                                                                                                        ' the bar runs from x + 5 to x + 44, and jj advances
                                                                                                        ' 43 px.
                                                                                                        bunhaba = stsp2.ToString.Length * 13 + 5
                                                                                                        ' The bar is drawn at y = yy + 13, after both rows.
                                                                                                        ' That is 25 px below the numerator's draw origin
                                                                                                        ' and 2 px below the denominator's, since DrawString
                                                                                                        ' positions mark the top-left of a text box that
                                                                                                        ' includes space above the glyphs.
                                                                                                        g.DrawLine(pen1b, xx + jj + 5, 25 + yy - 12, xx + jj + bunhaba + 13, 25 + yy - 12)
                                                                                                        jj = jj + bunhaba + 7 + 5
                                                                                                        ' A stacked fraction counts as its longer part plus
                                                                                                        ' one unit toward the wrap limit.
                                                                                                        ii = ii + stsp2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Equal lengths reach this branch with hosei1 = 0.
                                                                                                        ' For "12" over "5", hosei1 = (2 - 1) * 7 = 7, and
                                                                                                        ' here it shifts the denominator rather than the
                                                                                                        ' numerator.
                                                                                                        hosei1 = (stsp1.ToString.Length - stsp2.ToString.Length) * 7

                                                                                                        ' The pen starts 5 px right of xx + jj. Unlike the
                                                                                                        ' other branch, the numerator is drawn without
                                                                                                        ' hosei1.
                                                                                                        startpos = xx + jj + 5

                                                                                                        hosei2 = 0
                                                                                                        startpos2 = 0
                                                                                                        startpos4 = 0
                                                                                                        hosei3 = 0
                                                                                                        startpos3 = 0
                                                                                                        For iii = 0 To stsp1.Length - 1 Step 1
                                                                                                            If stsp1.Substring(iii, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, startpos, yy - 12)
                                                                                                                ' startpos2 is 3 px right of where the next
                                                                                                                ' numerator character starts (startpos + 17), so the
                                                                                                                ' overline begins over the radicand rather than over
                                                                                                                ' the √.
                                                                                                                startpos2 = startpos + 15 + 5
                                                                                                                startpos = startpos + 15 + 2
                                                                                                                hosei2 = 6
                                                                                                                hosei3 = 2
                                                                                                            Else
                                                                                                                If stsp1.Substring(iii, 1) = "Æ" Then
                                                                                                                    ' This is the same stacked ± as in the other branch,
                                                                                                                    ' without hosei1 because this numerator is the
                                                                                                                    ' longer part.
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, startpos, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, startpos, yy - 4)
                                                                                                                    startpos = startpos + 14
                                                                                                                Else
                                                                                                                    If stsp1.Substring(iii, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, startpos + 4, yy - 12)
                                                                                                                        startpos = startpos + 10
                                                                                                                    Else
                                                                                                                        If stsp1.Substring(iii, 1) >= "a" And stsp1.Substring(iii, 1) <= "z" Then
                                                                                                                            ' Numerator letters here sit 5 px above the other
                                                                                                                            ' numerator characters, 2 px more than in the
                                                                                                                            ' shorter-numerator branch.
                                                                                                                            g.DrawString(stsp1.Substring(iii, 1), fonttype3, Brushes.Black, startpos, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(stsp1.Substring(iii, 1), fonttype1, Brushes.Black, startpos, yy - 12)
                                                                                                                        End If

                                                                                                                        startpos = startpos + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If hosei2 = 6 Then
                                                                                                                If stsp1.Substring(iii, 1) = "+" Or stsp1.Substring(iii, 1) = "-" Then
                                                                                                                    ' Each + or - after the √ overwrites startpos3, so
                                                                                                                    ' the last sign decides where the overline stops.
                                                                                                                    ' The pen has already moved 14 px past the sign, so
                                                                                                                    ' startpos - 9 lies 5 px into the sign's cell. A
                                                                                                                    ' sign before the √ is ignored because hosei2 is
                                                                                                                    ' still 0 then.
                                                                                                                    startpos3 = startpos + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        If hosei2 = 6 Then
                                                                                                            ' startpos4 is 5 px past the final numerator pen,
                                                                                                            ' the default right end of the overline.
                                                                                                            startpos4 = startpos + 5

                                                                                                            ' With √ the overline normally stops at startpos4,
                                                                                                            ' just past the numerator. If a + or - was seen
                                                                                                            ' after the √, it stops at startpos3 instead. For a
                                                                                                            ' numerator of "√3+1" starting at S, the line runs
                                                                                                            ' from S + 20 to S + 36 and so covers only the 3.
                                                                                                            If startpos4 > startpos3 And startpos3 > 0 Then
                                                                                                                g.DrawLine(pen1b, startpos2, yy - 11, startpos3, yy - 11)
                                                                                                            Else
                                                                                                                ' Without a later sign the overline reaches
                                                                                                                ' startpos4. For a numerator "√3" starting at S, it
                                                                                                                ' runs from S + 20 to S + 36.
                                                                                                                g.DrawLine(pen1b, startpos2, yy - 11, startpos4, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' In this branch the denominator is the shorter
                                                                                                        ' part, so it takes the centring shift hosei1. It
                                                                                                        ' also takes hosei3 so it stays centred under a
                                                                                                        ' numerator widened by √.
                                                                                                        For iii = 0 To stsp2.Length - 1 Step 1
                                                                                                            If stsp2.Substring(iii, 1) >= "a" And stsp2.Substring(iii, 1) <= "z" Then
                                                                                                                g.DrawString(stsp2.Substring(iii, 1), fonttype3, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If stsp2.Substring(iii, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If stsp2.Substring(iii, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 8)
                                                                                                                        sentakkai = True
                                                                                                                        ' These are the same ß and á overlines as in the
                                                                                                                        ' other branch, moved right by hosei1 + hosei3
                                                                                                                        ' together with the characters.
                                                                                                                        g.DrawLine(pen1b, xx + jj + 15 + hosei1 + hosei3 + 15 * (iii + 1), 25 + yy - 9, xx + jj + 15 + hosei1 + hosei3 + 15 * (iii + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If stsp2.Substring(iii, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 8)
                                                                                                                            sentakkai = True
                                                                                                                            g.DrawLine(pen1b, xx + jj + 15 + hosei1 + hosei3 + 15 * (iii + 1), 25 + yy - 9, xx + jj + 15 + hosei1 + hosei3 + 15 * (iii + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If sentakkai = False Then
                                                                                                                                g.DrawString(stsp2.Substring(iii, 1), fonttype1, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(stsp2.Substring(iii, 1), fonttype1, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Here the numerator is the longer part. For "12"
                                                                                                        ' with no root: bunhaba = 2 * 14 + 5 = 33, the bar
                                                                                                        ' runs from x + 5 to x + 40, and jj advances 33 + 7
                                                                                                        ' + 5 + 0 - 5 = 40 px. A root in the numerator adds
                                                                                                        ' hosei2 = 6 to both.
                                                                                                        bunhaba = stsp1.ToString.Length * 14 + 5
                                                                                                        ' The bar runs from xx + jj + 5 to xx + jj + bunhaba
                                                                                                        ' + 7 + hosei2. For "√3", bunhaba is 2 * 14 + 5 = 33
                                                                                                        ' and hosei2 is 6, so the bar ends at x + 46.
                                                                                                        g.DrawLine(pen1b, xx + jj + 5, 25 + yy - 12, xx + jj + bunhaba + 7 + hosei2, 25 + yy - 12)
                                                                                                        ' jj moves by bunhaba + 7 + hosei2, which equals the
                                                                                                        ' bar's right end measured from the pen, so the next
                                                                                                        ' token starts exactly where the bar stops.
                                                                                                        jj = jj + bunhaba + 7 + 5 + hosei2 - 5
                                                                                                        ii = ii + stsp1.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If

                                                                                        Else
                                                                                            ' Any character that matches neither a marker nor
                                                                                            ' the letter test is drawn at yy in fonttype1. That
                                                                                            ' includes spaces, digits, upper-case letters and
                                                                                            ' full-width text.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + jj, yy)
                                                                                            ' LenB equal to Length means the character is one
                                                                                            ' byte in Shift_JIS, so it is treated as half-width:
                                                                                            ' 14 px and 1 unit. Otherwise it is full-width: 28
                                                                                            ' px and 2 units. "°" is two bytes in Shift_JIS but
                                                                                            ' narrow, so it advances only 12 px.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                ' Example: "AB" advances 28 px and two units, while
                                                                                                ' "あい" advances 56 px and four units.
                                                                                                jj = jj + 14
                                                                                                ii = ii + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    ' ° still adds two units, because ii follows the
                                                                                                    ' Shift_JIS byte count rather than the 12 px
                                                                                                    ' advance.
                                                                                                    jj = jj + 12
                                                                                                Else
                                                                                                    jj = jj + 28
                                                                                                End If

                                                                                                ii = ii + 2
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

            ' Line wrap. ii counts half-width units (full-width characters add 2) and jj counts
            ' pixels. With su = 35 the line breaks after 70 units or once jj passes 945 px. With
            ' su = 15 it breaks at 30 units or 405 px.
            If ii >= su * 2 Or jj > 27 * su Then
                ' Mid(st, 2, 1) is the next character, because the current one is still at
                ' position 1. A Japanese or ASCII full stop or comma is drawn at the end of this
                ' line and dropped from st, so punctuation never starts a new line. The space
                ' appended first keeps st long enough for the loop count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the pen without advancing jj, because jj is
                    ' reset a few lines below anyway.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + jj, yy)
                    st = st & " "
                    ' This removes the character already handled on this pass, so the punctuation
                    ' moves to the front. The removal at the bottom of the loop then drops it, and
                    ' the appended space balances the extra removal.
                    st = st.Remove(0, 1)
                End If
                moji = jj
                ii = 0
                ' xx is unchanged, so each wrapped line starts at the same left edge as the first,
                ' 40 px lower.
                yy = yy + gyouhaba
                ' Resetting both jj and ii restarts the pixel and unit measures for the new line.
                jj = 0
            End If
            ' Every pass removes exactly one character, including the closing marker of a run.
            st = st.Remove(0, 1)
        Next

        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same mark-up as gyou2 but with no Þ/Ý switching and no ß/á denominator roots. The
    ''' glyphs go to g3, which draws into the 300x600 img3, so anything beyond those bounds is
    ''' clipped.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' The counters mean the same as in gyou2: jj is pixels from xx and ii is wrap units.
        Dim jj As Integer
        Dim aa As Integer
        Dim ii As Integer
        Dim moji As Integer

        Dim sts1, sts2, stsp1, stsp2 As String
        Dim iii As Integer
        Dim startpos As Integer
        Dim hosei1 As Integer
        Dim endst As Integer
        Dim kk As Integer
        Dim ll As Integer


        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)


        Dim startpos2 As Integer
        Dim hosei2 As Integer
        Dim hosei3 As Integer
        Dim startpos3 As Integer
        Dim startpos4 As Integer
        Dim bunhaba As Integer
        Dim gyouhaba As Integer
        ' The line pitch is 40 px and the baseline shift 12 px, as in gyou2.
        gyouhaba = 40
        yy = yy + 12
        jj = 0 '表示位置
        ii = 0 '1行の文字数

        ' The same queue discipline as gyou2 applies. Each pass handles the front of st, and runs
        ' pad st with spaces so the fixed pass count never outruns it.
        For aa = 1 To st.Length

            ' The letter test here is a plain a-to-z range on the first character. Letters go to
            ' fonttype3, 2 px higher, with 22 px for m and w and 15 px for the rest.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + jj, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    jj = jj + 22
                Else
                    jj = jj + 15
                End If
                ii = ii + 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    ' As in gyou2, a run without its closing $ makes IndexOf return -1 and
                    ' Strings.Left throw.
                    endst = st.IndexOf("$")

                    sts1 = Strings.Left(st, endst)
                    stsp1 = ""
                    For kk = 1 To sts1.Length + 2
                        stsp1 = stsp1 & " "
                    Next
                    st = st.Remove(0, endst) & stsp1
                    '行内スペースの追加

                    g3.DrawString(sts1, fnti, Brushes.Black, xx + jj + 3, yy)

                    jj = jj + sts1.Length * 32
                    ii = ii + sts1.Length

                Else
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                        jj = jj + 12
                        ii = ii + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                            jj = jj + 12
                            ii = ii + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + jj + 3, yy)
                                jj = jj + 12
                                ii = ii + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + jj + 3, yy)
                                    jj = jj + 12
                                    ii = ii + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then
                                        ' Here the whole 50x100 img4 is cleared, so the stretched
                                        ' copy lays a 50x200 white block on g3.
                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img4, xx + jj + 5, yy - 12, 50, 200)
                                        jj = jj + 11
                                        ii = ii + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img4, xx + jj + 3, yy - 12, 50, 200)
                                            ' Closing brackets advance 12 px and opening ones 11
                                            ' px, as in gyou2.
                                            jj = jj + 14 - 5 + 3
                                            ii = ii + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img4, xx + jj + 5, yy - 12, 50, 200)
                                                jj = jj + 11
                                                ii = ii + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img4, xx + jj + 3, yy - 12, 50, 200)
                                                    jj = jj + 14 - 5 + 3
                                                    ii = ii + 1
                                                Else

                                                    ' Here & runs draw radicand letters in fntcc and
                                                    ' other radicand characters in fnt, along with the √
                                                    ' itself. The whole radicand therefore keeps the
                                                    ' regular style whatever the bold setting.
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        endst = st.IndexOf("&")

                                                        sts1 = Strings.Left(st, endst)
                                                        stsp1 = ""
                                                        For kk = 1 To sts1.Length + 2
                                                            stsp1 = stsp1 & " "
                                                        Next
                                                        st = st.Remove(0, endst) & stsp1
                                                        '行内スペースの追加

                                                        g3.DrawString("√", fnt, Brushes.Black, xx + jj + 3, yy)
                                                        jj = jj + 19
                                                        ii = ii + 1
                                                        sts2 = sts1

                                                        For ll = 1 To sts1.Length

                                                            If Strings.Left(sts2, 1) >= "a" And Strings.Left(sts2, aa) < "{" Then
                                                                g3.DrawString(Strings.Left(sts2, 1), fntcc, Brushes.Black, xx + jj, yy - 6 + 3)
                                                                If Strings.Left(sts2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    jj = jj + 18
                                                                Else
                                                                    jj = jj + 18
                                                                End If
                                                                ii = ii + 1
                                                            Else
                                                                If Strings.Left(sts2, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + jj, yy)
                                                                    jj = jj + 10
                                                                    ii = ii + 1
                                                                Else
                                                                    If Strings.Left(sts2, 1) >= "'" And Strings.Left(sts2, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(sts2, 1), fnt, Brushes.Black, xx + jj, yy - 6 + 7)
                                                                        jj = jj + 15
                                                                        ii = ii + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(sts2, 1), fnt, Brushes.Black, xx + jj, yy - 6 + 7)
                                                                        jj = jj + 23
                                                                        ii = ii + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            sts2 = sts2.Remove(0, 1)

                                                        Next

                                                        ' This is the same overline formula as in gyou2. The
                                                        ' line starts 16 px per radicand character back from
                                                        ' the pen, plus 10, and ends 5 px past it.
                                                        g3.DrawLine(pen1b, xx + jj - sts1.Length * 16 + 10, yy + 1, xx + jj + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) & "   "
                                                            endst = st.IndexOf("@")

                                                            sts1 = Strings.Left(st, endst)
                                                            stsp1 = ""
                                                            For kk = 1 To sts1.Length + 2
                                                                stsp1 = stsp1 & " "
                                                            Next
                                                            st = st.Remove(0, endst) & stsp1
                                                            '行内スペースの追加

                                                            g3.DrawString(sts1, fonttype1, Brushes.Black, xx + jj + 3, yy)

                                                            jj = jj + sts1.Length * 16
                                                            ii = ii + sts1.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                endst = st.IndexOf("¢")

                                                                sts1 = Strings.Left(st, endst)
                                                                stsp1 = ""
                                                                For kk = 1 To sts1.Length + 2
                                                                    stsp1 = stsp1 & " "
                                                                Next
                                                                st = st.Remove(0, endst) & stsp1
                                                                '行内スペースの追加

                                                                g3.DrawString(sts1, fonttype1, Brushes.Black, xx + jj + 3, yy)

                                                                If sts1.Length = 2 Then
                                                                    ' Arc sizes and angles match gyou2: 24 px wide for
                                                                    ' two characters, 36 px otherwise, upper half only.
                                                                    g3.DrawArc(pen1b, xx + jj + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + jj + 8, yy - 2, 36, 10, 185, 170)
                                                                End If

                                                                jj = jj + sts1.Length * 16
                                                                ii = ii + sts1.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + jj + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + jj + 3, yy + 8)
                                                                    jj = jj + 17
                                                                    ii = ii + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + jj + 3, yy)
                                                                        jj = jj + 12
                                                                        ii = ii + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                                                                            jj = jj + 12
                                                                            ii = ii + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + jj + 3, yy - 12)
                                                                                jj = jj + 12
                                                                                ii = ii + 1
                                                                            Else
                                                                                '分数（約分）の表示
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    ' The fraction token is parsed exactly as in gyou2
                                                                                    ' and needs both the "/" and the closing "#".
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    endst = st.IndexOf("/")
                                                                                    stsp1 = Strings.Left(st, endst)
                                                                                    st = st.Remove(0, endst + 1) & "                   　  "
                                                                                    endst = st.IndexOf("#")
                                                                                    stsp2 = Strings.Left(st, endst)
                                                                                    st = st.Remove(0, endst) & "                    　 "
                                                                                    jj = jj + 2

                                                                                    If stsp1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + jj, yy)
                                                                                        jj = jj + 15
                                                                                        ii = ii + 1
                                                                                    Else
                                                                                        If stsp2 = "1" Then
                                                                                            g3.DrawString(stsp1, fonttype1, Brushes.Black, xx + jj, yy)
                                                                                            jj = jj + stsp1.Length * 15
                                                                                            ii = ii + stsp1.ToString.Length
                                                                                        Else


                                                                                            If stsp1.ToString.Length < stsp2.ToString.Length Then

                                                                                                ' The centring shift is computed as in gyou2, 7 px
                                                                                                ' per character of length difference, and here it
                                                                                                ' moves the shorter numerator.
                                                                                                hosei1 = (stsp2.ToString.Length - stsp1.ToString.Length) * 7

                                                                                                startpos = xx + jj + 5

                                                                                                hosei2 = 0
                                                                                                startpos2 = 0
                                                                                                startpos4 = 0
                                                                                                hosei3 = 0
                                                                                                startpos3 = 0
                                                                                                For iii = 0 To stsp1.Length - 1 Step 1
                                                                                                    If stsp1.Substring(iii, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, startpos + hosei1, yy - 12)
                                                                                                        startpos2 = startpos + 15 + 5
                                                                                                        startpos = startpos + 15 + 2
                                                                                                        ' In this branch the overline is drawn as soon as
                                                                                                        ' the √ is met. It starts at the pen after the √ and
                                                                                                        ' runs 15 px per character left in the numerator,
                                                                                                        ' less 7. For "1+√3", iii = 2 and the line is 15 * 2
                                                                                                        ' - 7 = 23 px long.
                                                                                                        g3.DrawLine(pen1b, startpos + hosei1, yy - 11, startpos + hosei1 + 15 * (stsp1.Length - iii) - 7, yy - 11)
                                                                                                        hosei2 = 6
                                                                                                        hosei3 = 2
                                                                                                    Else
                                                                                                        If stsp1.Substring(iii, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, startpos + hosei1, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, startpos + hosei1, yy - 4)
                                                                                                            startpos = startpos + 14
                                                                                                        Else
                                                                                                            If stsp1.Substring(iii, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, startpos + hosei1 + 4, yy - 12)
                                                                                                                startpos = startpos + 10
                                                                                                            Else
                                                                                                                If stsp1.Substring(iii, 1) >= "a" And stsp1.Substring(iii, 1) <= "z" Then
                                                                                                                    g3.DrawString(stsp1.Substring(iii, 1), fonttype3, Brushes.Black, startpos + hosei1, yy - 12 - 5 + 2)

                                                                                                                Else
                                                                                                                    g3.DrawString(stsp1.Substring(iii, 1), fonttype1, Brushes.Black, startpos + hosei1, yy - 12)
                                                                                                                End If
                                                                                                                startpos = startpos + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If hosei2 = 6 Then
                                                                                                        If stsp1.Substring(iii, 1) = "+" Or stsp1.Substring(iii, 1) = "-" Then
                                                                                                            startpos3 = startpos + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' Denominators here recognise only letters. ^, ß and
                                                                                                ' á are drawn as ordinary glyphs in fixed 15 px
                                                                                                ' cells, and no sentakkai lowering applies.
                                                                                                For iii = 0 To stsp2.Length - 1 Step 1
                                                                                                    If stsp2.Substring(iii, 1) >= "a" And stsp2.Substring(iii, 1) <= "z" Then
                                                                                                        g3.DrawString(stsp2.Substring(iii, 1), fonttype3, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(stsp2.Substring(iii, 1), fonttype1, Brushes.Black, xx + jj + 5 + 15 * iii, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next


                                                                                                ' The bar and advance follow the gyou2 formulas. A
                                                                                                ' two-character denominator advances jj by 2 * 13 +
                                                                                                ' 5 + 12 = 43 px.
                                                                                                bunhaba = stsp2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + jj + 5, 25 + yy - 12, xx + jj + bunhaba + 13, 25 + yy - 12)
                                                                                                jj = jj + bunhaba + 7 + 5
                                                                                                ii = ii + stsp2.ToString.Length + 1
                                                                                            Else
                                                                                                hosei1 = (stsp1.ToString.Length - stsp2.ToString.Length) * 7

                                                                                                startpos = xx + jj + 5

                                                                                                hosei2 = 0
                                                                                                startpos2 = 0
                                                                                                startpos4 = 0
                                                                                                hosei3 = 0
                                                                                                startpos3 = 0
                                                                                                For iii = 0 To stsp1.Length - 1 Step 1
                                                                                                    If stsp1.Substring(iii, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, startpos, yy - 12)
                                                                                                        startpos2 = startpos + 15 + 5
                                                                                                        startpos = startpos + 15 + 2
                                                                                                        hosei2 = 6
                                                                                                        hosei3 = 2
                                                                                                    Else
                                                                                                        If stsp1.Substring(iii, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, startpos, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, startpos, yy - 4)
                                                                                                            startpos = startpos + 14
                                                                                                        Else
                                                                                                            If stsp1.Substring(iii, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, startpos + 4, yy - 12)
                                                                                                                startpos = startpos + 10
                                                                                                            Else
                                                                                                                If stsp1.Substring(iii, 1) >= "a" And stsp1.Substring(iii, 1) <= "z" Then
                                                                                                                    g3.DrawString(stsp1.Substring(iii, 1), fonttype3, Brushes.Black, startpos, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(stsp1.Substring(iii, 1), fonttype1, Brushes.Black, startpos, yy - 12)
                                                                                                                End If

                                                                                                                startpos = startpos + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If hosei2 = 6 Then
                                                                                                        If stsp1.Substring(iii, 1) = "+" Or stsp1.Substring(iii, 1) = "-" Then
                                                                                                            startpos3 = startpos + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If hosei2 = 6 Then
                                                                                                    startpos4 = startpos + 5

                                                                                                    ' The overline end is chosen as in gyou2: the last
                                                                                                    ' sign after the √ if there is one, otherwise 5 px
                                                                                                    ' past the numerator.
                                                                                                    If startpos4 > startpos3 And startpos3 > 0 Then
                                                                                                        g3.DrawLine(pen1b, startpos2, yy - 11, startpos3, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, startpos2, yy - 11, startpos4, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' Denominator characters shift by hosei1 + hosei3 so
                                                                                                ' they stay centred under the longer numerator.
                                                                                                For iii = 0 To stsp2.Length - 1 Step 1
                                                                                                    If stsp2.Substring(iii, 1) >= "a" And stsp2.Substring(iii, 1) <= "z" Then
                                                                                                        g3.DrawString(stsp2.Substring(iii, 1), fonttype3, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(stsp2.Substring(iii, 1), fonttype1, Brushes.Black, xx + jj + 5 + hosei1 + hosei3 + 15 * iii, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' For "123" over "45": hosei1 = 7, bunhaba = 3 * 14
                                                                                                ' + 5 = 47, and jj advances 47 + 7 + 5 - 5 = 54 px.
                                                                                                bunhaba = stsp1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + jj + 5, 25 + yy - 12, xx + jj + bunhaba + 7 + hosei2, 25 + yy - 12)
                                                                                                jj = jj + bunhaba + 7 + 5 + hosei2 - 5
                                                                                                ii = ii + stsp1.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                Else
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + jj, yy)
                                                                                    ' Shift_JIS byte count decides half-width (14 px, 1
                                                                                    ' unit) versus full-width (28 px, 2 units), as in
                                                                                    ' gyou2.
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        jj = jj + 14
                                                                                        ii = ii + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            jj = jj + 12
                                                                                        Else
                                                                                            jj = jj + 28
                                                                                        End If

                                                                                        ii = ii + 2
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

            ' Same wrap rule as gyou2: su * 2 half-width units or 27 * su pixels.
            If ii >= su * 2 Or jj > 27 * su Then
                ' Punctuation that would start a new line is kept at the end of the finished line,
                ' exactly as in gyou2.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + jj, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                moji = jj
                ii = 0
                yy = yy + gyouhaba
                jj = 0
            End If
            st = st.Remove(0, 1)
        Next

        g4.Dispose()
        img4.Dispose()
    End Sub


    ''' <summary>
    ''' Builds the whole page once, from the state of the default Form61 instance at the moment this
    ''' form loads. The question sheet is at the top and the answer sheet is the same layout shifted
    ''' down by goukei. Later changes on Form61 do not redraw this page.
    ''' </summary>
    Private Sub Form66_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The RadioButton1 choice selects the bold font set for body text, small digits, letters
        ' and titles.
        If Form61.RadioButton1.Checked Then
            ' The four font fields must be set before any gyou2 call below. gyou2 draws with
            ' fonttype1 to fonttype3, and the titles use fonttype4.
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            ' The regular set pairs fnt, fntt, fntcc and fntTaitol1, each the non-bold twin of the
            ' bold choice above.
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If
        ' Only indices 0 to 100 are copied, so mondai(101) to mondai(120) stay Nothing.
        Dim ii As Integer
        For ii = 0 To 100 Step 1
            ' Each element is copied into this form's own arrays, so moniti(1) can be rewritten
            ' below without touching Form61.moniti.
            mondai(ii) = Form61.mondai(ii)
            moniti(ii) = Form61.moniti(ii)
            monstkota(ii) = Form61.monstkota(ii)
            monkotas(ii) = Form61.monkotas(ii)


        Next
        ' tokuten(1) to tokuten(6) hold the question numbers for the six slots. Index 0 is not
        ' set.
        Dim tokuten(6) As Integer
        ' This local monnum is the one layout 4 reads below. The public field of the same name
        ' keeps its value.
        Dim monnum As Integer
        Dim mondai1, mondai2, mondai3, sts1 As String
        Dim startpos As Integer
        ' The text boxes are converted to Integer implicitly, so empty or non-numeric text throws
        ' InvalidCastException during load. Each number is used as an index into mondai and the
        ' answer arrays.
        tokuten(1) = Form61.TextBox3.Text
        tokuten(2) = Form61.TextBox4.Text
        tokuten(3) = Form61.TextBox5.Text
        tokuten(4) = Form61.TextBox6.Text
        tokuten(5) = Form61.TextBox7.Text
        tokuten(6) = Form61.TextBox8.Text

        ' A new Bitmap starts fully transparent. Filling it white keeps unpainted areas white when
        ' the image is printed or copied.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses a title of "小テスト" plus the TextBox1 text at x = 190. Otherwise
        ' TextBox2 is used as the whole title at x = 100.
        If Form61.RadioButton40.Checked Then
            ' Both title variants are drawn at y = 10 in fonttype4. The answer-sheet title below
            ' repeats them at y = 1050 with 解答 appended.
            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            ' TextBox2 text is drawn as it is, with no wrapping. A long title simply runs to the
            ' 1310 px bitmap edge.
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' The name box is optional and is repeated on the answer sheet below.
        If Form61.RadioButton3.Checked Then
            ' The name line starts at (800, 50) inside a 550x60 frame from (740, 30) to (1290,
            ' 90), so the frame ends 20 px before the page edge.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        Dim goukei As Integer
        ' Vertical offset of the answer sheet. With a 1940 px page it gets the lower 900 px.
        goukei = 1040
        Dim dem As Integer
        ' Indent of the "=" answer lines under each question in layout 1.
        dem = 70
        If Form61.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + goukei)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + goukei)
        End If
        If Form61.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + goukei)
            g.DrawRectangle(pen1b, 740, 30 + goukei, 550, 60)
        End If


        ' Layout codes 2 and 22 are drawn exactly as layout 1.
        If moniti(1) = 2 Then
            ' Rewriting moniti(1) to 1 lets the layout 1 blocks below handle codes 2 and 22. Any
            ' code other than 1, 2, 22, 3 or 4 draws only the titles and name boxes.
            moniti(1) = 1
        End If

        If moniti(1) = 22 Then
            moniti(1) = 1
        End If

        If moniti(1) = 1 Then
            ' mondai(0) is the sheet heading at y = 90. It wraps at su = 20, that is 40 units or
            ' 540 px.
            gyou2(0, 90, mondai(0), 20)
            ' Questions sit in two columns: odd numbers at x = 0, y = 125 * ii + 25, and even
            ' numbers at x = 650, y = 125 * ii - 100. Questions 1 and 2 share y = 150, 3 and 4
            ' share 400, and 5 and 6 share 650, giving a row pitch of 250 px.
            For ii = 1 To 6

                If ii Mod 2 = 0 Then
                    ' The question sheet wraps at su = 30 (60 units or 810 px). The answer sheet
                    ' uses 35.
                    gyou2(650, 125 * ii - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & "  " & mondai(tokuten(ii)), 30)
                Else
                    ' For ii = 1 the odd-column formula gives 125 + 125 - 100 = 150, matching the
                    ' 250 - 100 = 150 that ii = 2 gets in the even column.
                    gyou2(0, 125 * ii + 125 - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & "  " & mondai(tokuten(ii)), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            ' The answer-sheet heading and questions use the same y formulas plus goukei, so
            ' question 1 lands at y = 1190.
            gyou2(0 + 0, 90 + goukei, mondai(0), 20)
            For ii = 1 To 6

                If ii Mod 2 = 0 Then
                    ' On the answer sheet the questions wrap at su = 35, that is 70 units or 945
                    ' px, compared with su = 30 on the question sheet.
                    gyou2(650, 125 * ii + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & "  " & mondai(tokuten(ii)), 35)
                    ' Up to three answer lines come from monstkota at the question number, +10 and
                    ' +20, each 50 px lower. An empty entry skips its line. In VB, Nothing also
                    ' equals "", so uncopied entries are skipped too. With +20 as the largest
                    ' offset, numbers up to 80 stay inside the 0 to 100 array.
                    If monstkota(tokuten(ii)) <> "" Then
                        ' For ii = 2 the question is at y = 250 + 1040 - 100 = 1190. Its three
                        ' answer lines land at 1240, 1290 and 1340, all at x = 720.
                        gyou2(dem + 650, 125 * ii + goukei - 100 + 50, "=" & monstkota(tokuten(ii)), 35)
                    End If
                    If monstkota(tokuten(ii) + 10) <> "" Then
                        gyou2(dem + 650, 125 * ii + goukei + 50 - 100 + 50, "=" & monstkota(tokuten(ii) + 10), 35)
                    End If
                    If monstkota(tokuten(ii) + 20) <> "" Then
                        gyou2(dem + 650, 125 * ii + goukei + 100 - 100 + 50, "=" & monstkota(tokuten(ii) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * ii + 125 + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & "  " & mondai(tokuten(ii)), 35)
                    If monstkota(tokuten(ii)) <> "" Then
                        ' For ii = 1 the odd-column lines land at the same 1240, 1290 and 1340 as
                        ' question 2, but at x = 70.
                        gyou2(dem, 125 * ii + 125 + goukei - 100 + 50, "=" & monstkota(tokuten(ii)), 35)
                    End If
                    If monstkota(tokuten(ii) + 10) <> "" Then
                        gyou2(dem, 125 * ii + 125 + goukei + 50 - 100 + 50, "=" & monstkota(tokuten(ii) + 10), 35)
                    End If
                    If monstkota(tokuten(ii) + 20) <> "" Then
                        gyou2(dem, 125 * ii + 125 + goukei + 100 - 100 + 50, "=" & monstkota(tokuten(ii) + 20), 35)
                    End If
                End If

            Next
        End If
        ' Layout 3 reuses the question-sheet positions and wrap width of layout 1. Only its answer
        ' sheet differs.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For ii = 1 To 6
                If ii Mod 2 = 0 Then
                    gyou2(650, 125 * ii - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & "  " & mondai(tokuten(ii)), 30)
                Else
                    gyou2(0, 125 * ii + 125 - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & "  " & mondai(tokuten(ii)), 30)
                End If
            Next
        End If

        ' Layout 3 writes the working in steps under each answer. It uses monkotas, then monstkota
        ' at +40 to +80 on rows 30 px apart, each indented further right, with 2 px rules under
        ' every second row. Because +80 is the largest offset, the numbers must be 20 or less to
        ' stay within index 100.
        If moniti(1) = 3 Then
            ' With dem = 300, monkotas sits at x = 400 in the left column and 1050 in the right,
            ' and the step rows indent from 343 or 993 onward.
            dem = 300
            For ii = 1 To 6
                If ii Mod 2 = 0 Then
                    ' The layout 3 label has no two-space gap after the number, so it takes 56 px
                    ' and four units instead of 84 px and six.
                    gyou2(0 + 650, 125 * ii + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & mondai(tokuten(ii)), 35)
                    ' monkotas appears here beside the question, on the same line, and again after
                    ' "=" further down.
                    gyou2(100 + dem + 650, 125 * ii + goukei - 100, monkotas(tokuten(ii)), 35)
                    ' For ii = 1 the question row is at y = 1190. monstkota(n + 40) to monstkota(n
                    ' + 80) then fall at 1220, 1250, 1280, 1310, 1340 and 1370.
                    gyou2(43 + dem + 650, 125 * ii + goukei - 100 + 30, monstkota(tokuten(ii) + 40), 35)
                    gyou2(100 + dem + 650, 125 * ii + goukei - 100 + 60, monstkota(tokuten(ii) + 50), 35)
                    gyou2(150 + dem + 650, 125 * ii + goukei - 100 + 90, monstkota(tokuten(ii) + 60), 35)
                    gyou2(150 + dem + 650, 125 * ii + goukei - 100 + 120, monstkota(tokuten(ii) + 70), 35)
                    gyou2(210 + dem + 650, 125 * ii + goukei - 100 + 150, monstkota(tokuten(ii) + 80), 35)
                    gyou2(210 + dem + 650, 125 * ii + goukei - 100 + 180, monstkota(tokuten(ii) + 80), 35)

                    ' The rules sit 40, 100 and 160 px below the question line and end at dem +
                    ' 300 from the column start.
                    g.DrawLine(pen2b, 100 - 9 + dem + 650, 125 * ii + goukei - 100 + 40, dem + 650 + 300, 125 * ii + goukei - 100 + 40)
                    g.DrawLine(pen2b, 100 - 7 + dem + 650, 125 * ii + goukei - 100 + 100, dem + 650 + 300, 125 * ii + goukei - 100 + 100)
                    ' The third rule starts at 150 + dem, under the rows indented to 150 + dem and
                    ' 210 + dem, rather than near 100 + dem like the first two.
                    g.DrawLine(pen2b, 100 + 50 + dem + 650, 125 * ii + goukei - 100 + 160, dem + 650 + 300, 125 * ii + goukei - 100 + 160)
                    '答え
                    gyou2(720, 125 * ii + goukei - 100 + 50, "=" & monkotas(tokuten(ii)), 35)
                Else
                    gyou2(0, 125 * ii + 125 + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")" & mondai(tokuten(ii)), 35)
                    gyou2(100 + dem, 125 * ii + 125 + goukei - 100, monkotas(tokuten(ii)), 35)
                    gyou2(43 + dem, 125 * ii + 125 + goukei - 100 + 30, monstkota(tokuten(ii) + 40), 35)
                    gyou2(100 + dem, 125 * ii + 125 + goukei - 100 + 60, monstkota(tokuten(ii) + 50), 35)
                    gyou2(150 + dem, 125 * ii + 125 + goukei - 100 + 90, monstkota(tokuten(ii) + 60), 35)
                    gyou2(150 + dem, 125 * ii + 125 + goukei - 100 + 120, monstkota(tokuten(ii) + 70), 35)
                    gyou2(210 + dem, 125 * ii + 125 + goukei - 100 + 150, monstkota(tokuten(ii) + 80), 35)
                    gyou2(210 + dem, 125 * ii + 125 + goukei - 100 + 180, monstkota(tokuten(ii) + 80), 35)

                    ' For ii = 1 the rules fall at y = 1230, 1290 and 1350 and end at x = 600.
                    g.DrawLine(pen2b, 100 - 9 + dem, 125 * ii + 125 + goukei - 100 + 40, dem + 300, 125 * ii + 125 + goukei - 100 + 40)
                    g.DrawLine(pen2b, 100 - 9 + dem, 125 * ii + 125 + goukei - 100 + 100, dem + 300, 125 * ii + 125 + goukei - 100 + 100)
                    g.DrawLine(pen2b, 100 + 50 + dem, 125 * ii + 125 + goukei - 100 + 160, dem + 300, 125 * ii + 125 + goukei - 100 + 160)
                    '答え
                    gyou2(70, 125 * ii + 125 + goukei - 100 + 50, "=" & monkotas(tokuten(ii)), 35)
                End If
            Next
        End If

        ''3分割（分数）

        goukei = 0
        ' Width in pixels added to every fraction rule line in layout 4.
        If moniti(10) = 3 Then '分母の加算
            ' With monnum = 30, each left-column rule runs from x = 100 to 310 instead of ending
            ' at 280.
            monnum = 30 '分数5問の場合
        Else
            monnum = 0
        End If

        ' In layout 4 each question string must contain two "\" separators. A missing one gives
        ' IndexOf -1, and Substring then throws ArgumentOutOfRangeException.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)

            ' The six questions of layout 4 follow the same two-column row formula as layouts 1
            ' and 3.
            For ii = 1 To 6
                mondai1 = ""
                mondai2 = ""
                mondai3 = ""
                ' Entries 101 to 120 of mondai are Nothing, so a question number above 100 makes
                ' the IndexOf below throw NullReferenceException.
                sts1 = mondai(tokuten(ii))
                ' mondai1 is text before the first "\", mondai2 is text between the two, and
                ' mondai3 is the rest.
                startpos = sts1.IndexOf("\")
                ' A string that begins with "\" gives startpos = 0 and an empty mondai1.
                mondai1 = sts1.Substring(0, startpos)
                sts1 = sts1.Substring(startpos + 1)
                startpos = sts1.IndexOf("\")
                mondai2 = sts1.Substring(0, startpos)
                ' Example: "a\b\c" gives mondai1 = "a", mondai2 = "b" and mondai3 = "c". Any
                ' further "\" stays inside mondai3.
                mondai3 = sts1.Substring(startpos + 1)

                If ii Mod 2 = 0 Then
                    ' The part after the question number wraps at su = 15 (30 units or 405 px).
                    ' mondai2 sits 30 px down at the left, mondai1 on the upper right and mondai3
                    ' on the lower right, with the rule 72 px below the row top.
                    gyou2(0 + 650, 125 * ii + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + 650, 125 * ii + goukei - 100 + 30, mondai2, 15)
                    gyou2(100 + 650 + 40, 125 * ii + goukei - 100, mondai1, 15)
                    gyou2(100 + 650 + 40, 125 * ii + goukei - 100 + 30, mondai3, 15)
                    ' For ii = 2 the rule is at y = 250 - 100 + 72 = 222, from x = 750 to 930, or
                    ' to 960 with monnum = 30.
                    g.DrawLine(pen1b, 100 + 650, 125 * ii + goukei - 100 + 72, 100 + 650 + 180 + monnum, 125 * ii + goukei - 100 + 72)
                Else
                    gyou2(0, 125 * ii + 125 + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100, 125 * ii + 125 - 100 + goukei + 30, mondai2, 15)
                    ' For ii = 1 the number label sits at y = 150 and mondai1 at x = 140 on that
                    ' row. mondai2 at x = 100 and mondai3 at x = 140 both sit at y = 180.
                    gyou2(100 + 40, 125 * ii + 125 - 100 + goukei, mondai1, 15)
                    gyou2(100 + 40, 125 * ii + 125 - 100 + goukei + 30, mondai3, 15)
                    ' The left column's rule is at y = 125 * ii + 97. For ii = 1 that is 222, the
                    ' same height as the right column's rule for ii = 2.
                    g.DrawLine(pen1b, 100, 125 * ii + 125 - 100 + 72, 100 + 180 + monnum, 125 * ii + 125 - 100 + 72)
                End If

            Next
        End If
        ' The answer sheet repeats layout 4 at the answer-sheet offset and adds the monkotas
        ' answer 60 px down.
        dem = 0
        ' goukei goes back to 1040 so this pass lands on the answer sheet. With dem at 0, the
        ' column positions match the question sheet.
        goukei = 1040
        If moniti(1) = 4 Then

            For ii = 1 To 6
                mondai1 = ""
                mondai2 = ""
                mondai3 = ""
                sts1 = mondai(tokuten(ii))
                startpos = sts1.IndexOf("\")
                mondai1 = sts1.Substring(0, startpos)
                sts1 = sts1.Substring(startpos + 1)
                startpos = sts1.IndexOf("\")
                mondai2 = sts1.Substring(0, startpos)
                mondai3 = sts1.Substring(startpos + 1)

                If ii Mod 2 = 0 Then
                    gyou2(0 + 650 + dem, 125 * ii + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + 650 + dem, 125 * ii + goukei - 100 + 30, mondai2, 15)
                    gyou2(100 + 650 + dem + 40, 125 * ii + goukei - 100, mondai1, 15)
                    gyou2(100 + 650 + dem + 40, 125 * ii + goukei - 100 + 30, mondai3, 15)

                    g.DrawLine(pen1b, 100 + 650 + dem, 125 * ii + goukei - 100 + 72, 100 + 650 + dem + 180 + monnum, 125 * ii + goukei - 100 + 72)
                    '答え
                    gyou2(100 + 650 + dem + 40, 125 * ii + goukei - 100 + 60, monkotas(tokuten(ii)), 15)
                Else
                    gyou2(0 + dem, 125 * ii + 125 + goukei - 100, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + dem, 125 * ii + 125 - 100 + goukei + 30, mondai2, 15)
                    gyou2(100 + dem + 40, 125 * ii + 125 - 100 + goukei, mondai1, 15)
                    gyou2(100 + dem + 40, 125 * ii + 125 - 100 + goukei + 30, mondai3, 15)

                    ' For ii = 1 the answer-sheet rule is at y = 125 + 1040 + 125 - 100 + 72 =
                    ' 1262.
                    g.DrawLine(pen1b, 100 + dem, 125 * ii + goukei + 125 - 100 + 72, 100 + dem + 180 + monnum, 125 * ii + goukei + 125 - 100 + 72)
                    '答え
                    gyou2(100 + dem + 40, 125 * ii + goukei + 125 - 100 + 60, monkotas(tokuten(ii)), 15)
                End If

            Next
        End If

        ' The PictureBox shows img itself, the same bitmap g draws into. Any drawing to g after
        ' this point needs a refresh before it appears.
        PictureBox1.Image = img

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The Yes/No prompt gates the copy. Choosing No, or closing the box, leaves the clipboard
        ' untouched.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
