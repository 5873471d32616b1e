' Draws a worksheet of six problems, and the same problems with their answers, onto one 1310 by
' 1940 bitmap, then lets the user print it or copy it to the clipboard. Form23_Load copies the
' data arrays and settings from Form21 and picks the font set. It then places every text item by
' calling gyou2, which reads a string of one-character markup codes and draws it on the shared
' Graphics g, wrapping lines itself. gyou23 renders the same markup onto the smaller img3. Both
' renderers read the fonttype fields that Form23_Load sets, so it must run before them.
Imports System.Text

Public Class Form23
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The worksheet bitmap. Form23_Load fills it white, draws the problem half from the top and
    ''' the answer half from y = 1040, and hands it to PictureBox1. Printing and the clipboard copy
    ''' both take that image. It is 1310 by 1940 pixels, the same size as canvas.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    ''' <summary>
    ''' The drawing surface that gyou2, gkakko and Form23_Load all share. Everything drawn through
    ''' it lands on img, so later calls paint over earlier ones wherever they overlap. There is no
    ''' erasing apart from the white fill at load and the white bracket and brace tiles.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A smaller 300 by 600 bitmap whose Graphics g3 is the target of gyou23 and kakko. gyou2 and
    ''' gkakko declare locals with the same names, which hide this pair, so those two methods never
    ''' draw on it.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Form23_Load copies four of them into fonttype1 to fonttype4 according to the
    ''' bold setting. The markup renderers also use fnt, fnti, fntcc and fntt directly, and those do
    ''' not follow that setting.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' The Times New Roman faces are the Latin ones: fntc draws the brace glyph in kakko and
    ''' gkakko, fntcc and fntccb are the regular and bold italic choices for lowercase letters, and
    ''' the others are not read by the drawing code shown.
    ''' </summary>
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
    ''' pen1b draws fraction bars, root bars, the arcs of the ¢ construct, the name box and the
    ''' layout 4 rules. pen2b draws the thicker rules of the layout 3 answer block.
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
    ''' Layout selectors copied from Form21 on load. moniti(1) picks the problem layout (1 or 2, 3,
    ''' or 4), and moniti(10) = 3 lengthens the layout 4 bars by 30 px. Only indices 0 to 100 are
    ''' copied, which covers the whole array.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer strings indexed by problem number 1 to 6. Layout 3 draws them both inside its worked
    ''' block and after an equals sign; layout 4 draws them under each problem on the answer half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Problem strings. Index 0 is the heading line drawn at y = 90, and 1 to 6 are the problems.
    ''' The array has 121 slots, but Form23_Load fills only 0 to 100 from Form21.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Extra answer lines, addressed as the problem number plus an offset: +0, +10 and +20 in
    ''' layout 1, and +40 through +80 in layout 3. All of these indices stay below 101.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Font choices made in Form23_Load from the bold or the regular set. fonttype1 is for ordinary
    ''' text, fonttype2 for small digits such as exponents, fonttype3 for lowercase Latin letters
    ''' and fonttype4 for the title. They are Nothing until the load handler runs, and DrawString
    ''' rejects a Nothing font, so gyou2 and gyou23 must not be called before it.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes a string takes in Shift_JIS. The renderers compare this with the character
    ''' count: a half-width character gives 1 byte and a full-width kana or kanji gives 2, which
    ''' decides between a 14 px and a 28 px advance. For example, LenB("a") is 1 and LenB of a
    ''' single kanji is 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return (System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget))
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than that.
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative length makes
    ''' Substring start past the end and throw ArgumentOutOfRangeException, and a Nothing string
    ''' throws at .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        Dim stRSt As String
        If iLength <= stTarget.Length Then
            stRSt = stTarget.Substring(stTarget.Length - iLength)
        Else
            stRSt = stTarget
        End If
        Return (stRSt)

    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. sLeft("abcde",
    ''' 2) gives "ab" and a length of 0 gives an empty string. A negative length throws from
    ''' Substring, as in sRight.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        Dim stRSt As String
        If iLength <= stTarget.Length Then
            stRSt = stTarget.Substring(0, iLength)
        Else
            stRSt = stTarget
        End If
        Return (stRSt)

    End Function

    ''' <summary>
    ''' Prints the worksheet through two dialogs in turn, the printer dialog and then the page-setup
    ''' dialog. Print runs only when both return OK. Both dialogs are bound to the same
    ''' PrintDocument, so the printer and the margins chosen both end up on it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        Dim pd As New System.Drawing.Printing.PrintDocument()
        ' pd_PrintPage is the only page handler and it always ends the job after one page, so a
        ' print run produces a single sheet.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage


        ' プリンタの選択
        Dim pdi As New PrintDialog()
        pdi.Document = pd
        Dim psd As New PageSetupDialog()
        psd.Document = pd
        ' With EnableMetric the page-setup dialog can show its margin fields in millimetres on
        ' metric systems. The PageSettings values themselves stay in hundredths of an inch.
        psd.EnableMetric = True

        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. They are set
        ' before the page-setup dialog opens, so they appear as its starting values and the user
        ' can still change them.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        ' Cancelling either dialog skips printing. Control falls through to the Dispose calls
        ' either way, so the three objects are released on every path.
        If pdi.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        ' PrintDocument.Print raises the page events before it returns, so the document is no
        ' longer in use when it is disposed here.
        psd.Dispose()
        pdi.Dispose()
        pd.Dispose()


    End Sub

    ''' <summary>
    ''' Scales PictureBox1's image to fill MarginBounds exactly, so the sheet is stretched rather
    ''' than letterboxed when the shapes differ. For example, an 850 by 1100 page with 150 margins
    ''' gives a 550 by 800 area, an aspect ratio of 0.6875 against the image's 0.675, so the image
    ''' is widened slightly. DrawImage throws if the picture box holds no image.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        ' 表示しそうなレイアウト
        Dim b As Rectangle = e.MarginBounds

        ' 描画
        e.Graphics.DrawImage(Me.PictureBox1.Image, b)


        ' アクティブページーを変更するかを指示する
        ' True : e.Graphics で示される Graphics オブジェクトが示す新しいページでの描画操作が期待される
        ' False : e.Graphics で示される Graphics オブジェクトが示すページでの描画操作が期待される
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a tall brace on g3. The glyph is rendered into a 30 by 60 white tile, and that tile is
    ''' stretched to bai pixels high, so bai is the brace height; bai = 120 doubles it. The tile
    ''' lands at xx - 10, yy - 13 so the glyph lines up with the point given, and its white
    ''' background covers whatever lies under that 30 px wide strip.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)

        ' The tile exists only for this call. The Graphics is disposed before the Bitmap it draws
        ' on.
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the same brace as kakko, but onto g, the worksheet. Its tile variables are locals
    ''' named img3 and g3, which hide the fields of those names, so the field bitmap img3 is left
    ''' untouched.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As Bitmap = New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)

        g3.Dispose()
        img3.Dispose()
    End Sub


    ''' <summary>
    ''' Draws one markup string on the worksheet through g, starting at xx, yy + 12. It makes one
    ''' pass per character of the string as passed, always reading the first character of st and
    ''' dropping it at the end of the pass. Delimited constructs consume their whole body in one
    ''' pass and pad st with spaces, so the fixed pass count never runs past the end. kks is the
    ''' pen's x offset in pixels, bunsu the line width in half-width units, and su sets the wrap
    ''' limit. An empty string draws nothing; Nothing throws at st.Length.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim kk, st1, x1, x2, y1, y2, token, tokens, tokenp As Integer
        Dim sp, bun, top2, stop2 As String
        Dim ss, stt, teami, bun2 As Integer
        Dim bunsu As Integer
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        ' While f is true, fraction denominators are drawn 4 px lower. Þ sets it and Ý clears it,
        ' and a ß or á inside a denominator also sets it. Once set, the lowering lasts for the
        ' rest of the call until a Ý.
        Dim f As Boolean = False
        Dim ta As Integer
        ' kk is the line pitch: each wrap moves yy down 40 px.
        kk = 40
        Dim kks, siii, suu, sii As Integer
        ' The 12 px shift leaves room above the point passed in for the raised exponents and the
        ' numerators, which are drawn at yy - 12.
        yy = 12 + yy
        kks = 0
        bunsu = 0
        ' The loop bound is fixed from the length on entry. Later padding of st adds characters
        ' that are never reached, apart from the blank spaces that fill the passes a construct
        ' skipped.
        For siii = 1 To st.Length
            ' Þ and Ý draw nothing and do not move the pen; they only toggle f. The wrap test
            ' below still runs for them.
            If Strings.Left(st, 1) = "Þ" Then
                f = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    f = False
                Else
                    ' Lowercase a to z is drawn in fonttype3 at yy - 4. The letters m and w take
                    ' 22 px and every other letter 15 px, and each counts as one unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, siii) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + kks, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            kks = kks + 22
                        Else
                            kks = kks + 15
                        End If
                        bunsu = bunsu + 1
                    Else
                        ' $...$ draws the enclosed text in the italic face fnti and advances 32 px
                        ' per character. The closing $ must be present: without it IndexOf returns
                        ' -1 and Strings.Left throws on the negative length.
                        If Strings.Left(st, 1) = "$" Then
                            ' Consumption trace for st = "$ab$c": after this line st is "ab$c"
                            ' plus 3 spaces, ss = 2, bun = "ab" and top2 holds 4 spaces. The next
                            ' Remove leaves "$c" followed by 7 spaces, and the end of the pass
                            ' drops the closing $. So c comes next, and the padding fills the
                            ' passes the body would have used, each drawn as a blank 14 px step.
                            st = st.Remove(0, 1) + "   "
                            ss = st.IndexOf("$")
                            bun = Strings.Left(st, ss)
                            top2 = ""
                            For sii = 1 To bun.Length + 2
                                top2 = top2 + " "
                            Next
                            st = st.Remove(0, ss) + top2
                            ' The whole body is drawn with one DrawString call. The advance is
                            ' counted per character rather than measured, so wide kanji and narrow
                            ' digits get the same 32 px.
                            g.DrawString(bun, fnti, Brushes.Black, xx + kks + 3, yy)
                            kks = kks + bun.Length * 32
                            bunsu = bunsu + bun.Length
                        Else
                            ' Ò and Ó draw a small 2 or 3 in fonttype2, raised 12 px. Each takes
                            ' 12 px and one unit.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                                kks = kks + 12
                                bunsu = bunsu + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                                    kks = kks + 12
                                    bunsu = bunsu + 1
                                Else
                                    ' ~ and ¡ draw a small 3 or 4 on the baseline rather than
                                    ' raised. Each takes 12 px and one unit.
                                    If Strings.Left(st, 1) = "~" Then

                                        g.DrawString("3", fonttype2, Brushes.Black, xx + kks + 3, yy)
                                        kks = kks + 12
                                        bunsu = bunsu + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + kks + 3, yy)
                                            kks = kks + 12
                                            bunsu = bunsu + 1
                                        Else
                                            ' Í, Ì, Ú and Ù draw a bracket or brace at double
                                            ' height: the glyph goes into the 50 by 100 tile,
                                            ' which DrawImage stretches to 50 by 200. Only the top
                                            ' 35 rows of the tile are cleared to white, which
                                            ' covers a 50 by 70 band on the sheet. The lower rows
                                            ' keep whatever the tile already holds, and a new
                                            ' Bitmap starts out transparent.
                                            If Strings.Left(st, 1) = "Í" Then
                                                g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' Openers are placed at x = -7 in the tile and
                                                ' closers at -4. Openers advance 11 px and closers
                                                ' 12 (14 - 5 + 3), so a pair sits close around the
                                                ' text it encloses.
                                                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(img3, xx + kks + 5, yy - 12, 50, 200)
                                                kks = kks + 11
                                                bunsu = bunsu + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)

                                                    g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img3, xx + kks + 3, yy - 12, 50, 200)
                                                    kks = kks + 14 - 5 + 3
                                                    bunsu = bunsu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img3, xx + kks + 5, yy - 12, 50, 200)
                                                        kks = kks + 11
                                                        bunsu = bunsu + 1

                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img3, xx + kks + 3, yy - 12, 50, 200)
                                                            kks = kks + 14 - 5 + 3
                                                            bunsu = bunsu + 1
                                                        Else
                                                            ' &...& draws a radical over the enclosed text. The
                                                            ' √ takes 19 px, then each body character is handled
                                                            ' on its own. Letters take 18 px and ^ draws a small
                                                            ' 2 in 10 px. Characters from ' through 9, which
                                                            ' covers digits, parentheses, signs, comma, point
                                                            ' and slash, take 15 px, and anything else 23 px.
                                                            ' The root and every body character each add one
                                                            ' unit.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                ss = st.IndexOf("&")
                                                                bun = Strings.Left(st, ss)
                                                                top2 = ""
                                                                For sii = 1 To bun.Length + 2
                                                                    top2 = top2 + " "
                                                                Next
                                                                st = st.Remove(0, ss) + top2
                                                                ' The radical sign uses fnt, the regular face,
                                                                ' whatever bold choice was made at load.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + kks + 3, yy)
                                                                kks = kks + 19
                                                                bunsu = bunsu + 1
                                                                stop2 = bun
                                                                ' stop2 is a working copy that loses one character
                                                                ' per step. st has already been advanced past the
                                                                ' body, so the inner loop reads only stop2.
                                                                For suu = 1 To bun.Length
                                                                    If Strings.Left(stop2, 1) >= "a" And Strings.Left(stop2, siii) < "{" Then
                                                                        g.DrawString(Strings.Left(stop2, 1), fonttype3, Brushes.Black, xx + kks, yy - 6 + 3)
                                                                        If Strings.Left(stop2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            kks = kks + 18
                                                                        Else
                                                                            kks = kks + 18
                                                                        End If
                                                                        bunsu = bunsu + 1
                                                                    Else
                                                                        If Strings.Left(stop2, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + kks, yy)
                                                                            kks = kks + 10
                                                                            bunsu = bunsu + 1
                                                                        Else
                                                                            ' This range test works on the string order of
                                                                            ' single characters, so the narrow 15 px step
                                                                            ' applies from the apostrophe up to the digit 9.
                                                                            If Strings.Left(stop2, 1) >= "'" And Strings.Left(stop2, 1) < ":" Then
                                                                                g.DrawString(Strings.Left(stop2, 1), fonttype1, Brushes.Black, xx + kks, yy - 6 + 7)
                                                                                kks = kks + 15
                                                                                bunsu = bunsu + 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(stop2, 1), fonttype1, Brushes.Black, xx + kks, yy - 6 + 7)
                                                                                kks = kks + 23
                                                                                bunsu = bunsu + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    stop2 = stop2.Remove(0, 1)
                                                                Next
                                                                ' The left end of the bar comes from the body length
                                                                ' at 16 px per character, not from where the √ was
                                                                ' drawn. For "x+1" starting at kks = K, the body
                                                                ' ends at K + 67, so the bar runs from K + 29 to K +
                                                                ' 72 at yy + 1.
                                                                g.DrawLine(pen1b, xx + kks - (bun.Length * 16) + 10, yy + 1, xx + kks + 5, yy + 1)
                                                            Else
                                                                ' @...@ draws its body in fonttype1 with one
                                                                ' DrawString call and advances 16 px per character,
                                                                ' with no decoration.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    ss = st.IndexOf("@")
                                                                    bun = Strings.Left(st, ss)
                                                                    top2 = ""
                                                                    For sii = 1 To bun.Length + 2
                                                                        top2 = top2 + " "
                                                                    Next
                                                                    st = st.Remove(0, ss) + top2
                                                                    g.DrawString(bun, fonttype1, Brushes.Black, xx + kks + 3, yy)
                                                                    kks = kks + bun.Length * 16
                                                                    bunsu = bunsu + bun.Length
                                                                Else
                                                                    ' ¢...¢ draws the body with an arc over it. DrawArc
                                                                    ' starts at 185 degrees and sweeps 170, and since
                                                                    ' GDI+ measures angles clockwise this traces the top
                                                                    ' of a 10 px high ellipse. The arc is 24 px wide for
                                                                    ' a two-character body and 36 px for any other
                                                                    ' length.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        ss = st.IndexOf("¢")
                                                                        bun = Strings.Left(st, ss)
                                                                        top2 = ""
                                                                        For sii = 1 To bun.Length + 2
                                                                            top2 = top2 + " "
                                                                        Next
                                                                        st = st.Remove(0, ss) + top2
                                                                        g.DrawString(bun, fonttype1, Brushes.Black, xx + kks + 3, yy)
                                                                        If bun.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + kks + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + kks + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        kks = kks + bun.Length * 16
                                                                        bunsu = bunsu + bun.Length
                                                                    Else
                                                                        ' Æ stacks a + over a -, the minus drawn 10 px
                                                                        ' lower, in one 17 px step that counts as one unit.
                                                                        If Strings.Left(st, 1) = "Æ" Then

                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + kks + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + kks + 3, yy + 8)
                                                                            kks = kks + 17
                                                                            bunsu = bunsu + 1
                                                                        Else
                                                                            ' ^ outside a fraction or radical draws a small 2 on
                                                                            ' the baseline, not raised the way Ò is.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + kks + 3, yy)
                                                                                kks = kks + 12
                                                                                bunsu = bunsu + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                                                                                    kks = kks + 12
                                                                                    bunsu = bunsu + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                                                                                        kks = kks + 12
                                                                                        bunsu = bunsu + 1
                                                                                    Else
                                                                                        ' #num/den# draws a fraction. A / must come before
                                                                                        ' the closing #, or IndexOf returns -1 and
                                                                                        ' Strings.Left throws. After the three Removes st
                                                                                        ' starts at the closing #, which the end of the pass
                                                                                        ' drops. The padding appended, which includes one
                                                                                        ' full-width space, keeps the fixed pass count
                                                                                        ' inside the string.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            ss = st.IndexOf("/")
                                                                                            bun = Strings.Left(st, ss)
                                                                                            st = st.Remove(0, ss + 1) + "                   　  "
                                                                                            ss = st.IndexOf("#")
                                                                                            sp = Strings.Left(st, ss)
                                                                                            st = st.Remove(0, ss) + "                    　 "
                                                                                            ' Every fraction, including the short cases below,
                                                                                            ' starts 2 px to the right of the current pen.
                                                                                            kks = kks + 2
                                                                                            ' A numerator of exactly "0" draws just 0 and
                                                                                            ' ignores the denominator, taking 15 px and one
                                                                                            ' unit. Other numerators fall through to the
                                                                                            ' denominator tests.
                                                                                            If bun = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + kks, yy)
                                                                                                kks = kks + 15
                                                                                                bunsu = bunsu + 1
                                                                                            Else
                                                                                                ' A denominator of exactly "1" draws only the
                                                                                                ' numerator, with no bar, at 15 px and one unit per
                                                                                                ' character.
                                                                                                If sp = "1" Then
                                                                                                    g.DrawString(bun, fonttype1, Brushes.Black, xx + kks, yy)
                                                                                                    kks = kks + bun.Length * 15
                                                                                                    bunsu = bunsu + bun.ToString.Length
                                                                                                Else
                                                                                                    ' Numerator shorter than the denominator: the
                                                                                                    ' numerator is shifted right by ta, 7 px per
                                                                                                    ' character of difference, to centre it over the
                                                                                                    ' denominator, and the bar's length follows the
                                                                                                    ' denominator. For #1/12#, ta = 7 and bun2 = 31, the
                                                                                                    ' bar runs from xx + kks + 5 to xx + kks + 44, and
                                                                                                    ' kks grows by 43.
                                                                                                    If bun.ToString.Length < sp.ToString.Length Then
                                                                                                        ta = (sp.ToString.Length - bun.ToString.Length) * 7
                                                                                                        tokens = xx + kks + 5
                                                                                                        token = 0
                                                                                                        tokenp = 0
                                                                                                        y1 = 0
                                                                                                        x2 = 0
                                                                                                        teami = 0

                                                                                                        ' The local pen tokens advances by fixed steps: 17
                                                                                                        ' px for √, 14 for Æ and ordinary characters, and 10
                                                                                                        ' for ^. token = 6 marks that a root was seen, y2
                                                                                                        ' keeps the pen just past the √, and x1 counts the
                                                                                                        ' characters from the √ to the end, which sizes the
                                                                                                        ' root bar drawn after the loop.
                                                                                                        For stt = 0 To bun.Length - 1
                                                                                                            If bun.Substring(stt, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, tokens + ta, yy - 12)
                                                                                                                tokenp = tokens + 15 + 5
                                                                                                                tokens = tokens + 15 + 2
                                                                                                                token = 6
                                                                                                                x2 = 2
                                                                                                                y2 = tokens
                                                                                                                ' x1 is taken from IndexOf, so with two roots in one
                                                                                                                ' numerator it still measures from the first one.
                                                                                                                x1 = bun.Length - bun.IndexOf("√")
                                                                                                            Else
                                                                                                                If bun.Substring(stt, 1) = "Æ" Then

                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, tokens + ta, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, tokens + ta, yy - 4)
                                                                                                                    tokens = tokens + 14
                                                                                                                Else
                                                                                                                    If bun.Substring(stt, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, tokens + ta + 4, yy - 12)
                                                                                                                        tokens = tokens + 10
                                                                                                                    Else
                                                                                                                        If bun.Substring(stt, 1) >= "a" And bun.Substring(stt, 1) <= "z" Then
                                                                                                                            ' Letters in a numerator sit 3 px higher than other
                                                                                                                            ' characters, so their baseline matches the larger
                                                                                                                            ' fonttype1 digits.
                                                                                                                            g.DrawString(bun.Substring(stt, 1), fonttype3, Brushes.Black, tokens + ta, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(bun.Substring(stt, 1), fonttype1, Brushes.Black, tokens + ta, yy - 12)
                                                                                                                        End If
                                                                                                                        tokens = tokens + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If token = 6 Then
                                                                                                                If bun.Substring(stt, 1) = "+" Or bun.Substring(stt, 1) = "-" Then
                                                                                                                    teami = tokens + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Here the root's bar length comes from the
                                                                                                        ' character count: 15 px for each character from √
                                                                                                        ' to the end, less 7. For "2√3", x1 = 2 and the bar
                                                                                                        ' is 23 px long. The bar is drawn whenever the
                                                                                                        ' numerator holds a √.
                                                                                                        If bun.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, y2 + ta, yy - 11, y2 + ta + 15 * x1 - 7, yy - 11)
                                                                                                        End If
                                                                                                        ' Denominator characters sit on a fixed 15 px grid
                                                                                                        ' starting at xx + kks + 5, at yy + 11, or at yy +
                                                                                                        ' 15 while f is set. Lowercase letters use fonttype3
                                                                                                        ' and ^ draws a small 2.
                                                                                                        For stt = 0 To sp.Length - 1
                                                                                                            If sp.Substring(stt, 1) >= "a" And sp.Substring(stt, 1) <= "z" Then
                                                                                                                g.DrawString(sp.Substring(stt, 1), fonttype3, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If sp.Substring(stt, 1) = "^" Then

                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á draw a √ in the denominator with a bar 10
                                                                                                                    ' or 25 px long, starting 25 px to the right of the
                                                                                                                    ' √'s own x. Both set f, which lowers the rest of
                                                                                                                    ' this denominator and every later one in the call.
                                                                                                                    If sp.Substring(stt, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 8)
                                                                                                                        f = True
                                                                                                                        g.DrawLine(pen1b, xx + kks + 15 + (15 * (stt + 1)), 25 + yy - 9, xx + kks + 15 + (15 * (stt + 1)) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If sp.Substring(stt, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 8)
                                                                                                                            f = True
                                                                                                                            g.DrawLine(pen1b, xx + kks + 15 + (15 * (stt + 1)), 25 + yy - 9, xx + kks + 15 + (15 * (stt + 1)) + 25, 25 + yy - 9)
                                                                                                                        Else

                                                                                                                            If f = False Then
                                                                                                                                g.DrawString(sp.Substring(stt, 1), fonttype1, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 12)
                                                                                                                            Else

                                                                                                                                g.DrawString(sp.Substring(stt, 1), fonttype1, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' bun2 is the bar width taken from the denominator:
                                                                                                        ' 13 px per character plus 5. kks then moves past
                                                                                                        ' the bar, and the fraction counts as the
                                                                                                        ' denominator's length plus one unit.
                                                                                                        bun2 = sp.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + kks + 5, 25 + yy - 12, xx + kks + bun2 + 13, 25 + yy - 12)
                                                                                                        kks = kks + bun2 + 7 + 5
                                                                                                        bunsu = bunsu + sp.ToString.Length + 1
                                                                                                    Else

                                                                                                        ' Numerator at least as long as the denominator: now
                                                                                                        ' the denominator is the part centred with ta, the
                                                                                                        ' numerator starts flush at xx + kks + 5, and the
                                                                                                        ' bar follows the numerator's length.
                                                                                                        ta = (bun.ToString.Length - sp.ToString.Length) * 7
                                                                                                        tokens = xx + kks + 5
                                                                                                        token = 0
                                                                                                        tokenp = 0
                                                                                                        y1 = 0
                                                                                                        x2 = 0
                                                                                                        teami = 0

                                                                                                        ' The numerator is laid out as in the other branch
                                                                                                        ' but without the ta shift, and letters here are
                                                                                                        ' raised 3 px more, to yy - 17.
                                                                                                        For stt = 0 To bun.Length - 1
                                                                                                            If bun.Substring(stt, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, tokens, yy - 12)
                                                                                                                tokenp = tokens + 15 + 5
                                                                                                                tokens = tokens + 15 + 2
                                                                                                                token = 6
                                                                                                                x2 = 2
                                                                                                            Else
                                                                                                                If bun.Substring(stt, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, tokens, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, tokens, yy - 4)
                                                                                                                    tokens = tokens + 14
                                                                                                                Else
                                                                                                                    If bun.Substring(stt, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, tokens + 4, yy - 12)
                                                                                                                        tokens = tokens + 10
                                                                                                                    Else
                                                                                                                        If bun.Substring(stt, 1) >= "a" And bun.Substring(stt, 1) <= "z" Then
                                                                                                                            g.DrawString(bun.Substring(stt, 1), fonttype3, Brushes.Black, tokens, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(bun.Substring(stt, 1), fonttype1, Brushes.Black, tokens, yy - 12)
                                                                                                                        End If
                                                                                                                        tokens = tokens + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a √, each + or - sets teami to 9 px left of
                                                                                                            ' the pen after that sign, so the root bar can stop
                                                                                                            ' before it. With several signs, the last one sets
                                                                                                            ' the stop.
                                                                                                            If token = 6 Then
                                                                                                                If bun.Substring(stt, 1) = "+" Or bun.Substring(stt, 1) = "-" Then
                                                                                                                    teami = tokens + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The root bar runs from tokenp to teami when a sign
                                                                                                        ' followed the root, and otherwise to 5 px past the
                                                                                                        ' numerator. For "√3+1" from pen T: tokenp = T + 20,
                                                                                                        ' the + sets teami = T + 36, and the numerator ends
                                                                                                        ' at T + 59, so y1 = T + 64. The bar therefore
                                                                                                        ' covers T + 20 to T + 36, over the 3 only.
                                                                                                        If token = 6 Then
                                                                                                            y1 = tokens + 5

                                                                                                            If y1 > teami And teami > 0 Then
                                                                                                                g.DrawLine(pen1b, tokenp, yy - 11, teami, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, tokenp, yy - 11, y1, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' The denominator is shifted right by ta to centre
                                                                                                        ' it, and by x2, which adds 2 px when the numerator
                                                                                                        ' holds a root.
                                                                                                        For stt = 0 To sp.Length - 1
                                                                                                            If sp.Substring(stt, 1) >= "a" And sp.Substring(stt, 1) <= "z" Then
                                                                                                                g.DrawString(sp.Substring(stt, 1), fonttype3, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 12 - 5 + 2)

                                                                                                            Else
                                                                                                                If sp.Substring(stt, 1) = "^" Then

                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If sp.Substring(stt, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 8)
                                                                                                                        f = True
                                                                                                                        g.DrawLine(pen1b, xx + kks + 15 + ta + x2 + (15 * (stt + 1)), 25 + yy - 9, xx + kks + 15 + ta + x2 + (15 * (stt + 1)) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If sp.Substring(stt, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 8)
                                                                                                                            f = True
                                                                                                                            g.DrawLine(pen1b, xx + kks + 15 + ta + x2 + (15 * (stt + 1)), 25 + yy - 9, xx + kks + 15 + ta + x2 + (15 * (stt + 1)) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If f = False Then
                                                                                                                                g.DrawString(sp.Substring(stt, 1), fonttype1, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 12)
                                                                                                                            Else

                                                                                                                                g.DrawString(sp.Substring(stt, 1), fonttype1, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The bar and the advance follow the numerator: 14
                                                                                                        ' px per character plus 5, with token adding 6 px
                                                                                                        ' when there is a root. For #12/5#, bun2 = 33 and ta
                                                                                                        ' = 7, the bar spans xx + kks + 5 to xx + kks + 40,
                                                                                                        ' and kks grows by 40.
                                                                                                        bun2 = bun.ToString.Length * 14 + 5

                                                                                                        g.DrawLine(pen1b, xx + kks + 5, 25 + yy - 12, xx + kks + bun2 + 7 + token, 25 + yy - 12)
                                                                                                        kks = kks + bun2 + 7 + 5 + token - 5
                                                                                                        bunsu = bunsu + bun.ToString.Length + 1

                                                                                                    End If

                                                                                                End If

                                                                                            End If

                                                                                        Else
                                                                                            ' Any other character is drawn in fonttype1, and its
                                                                                            ' Shift_JIS width decides the step. A one-byte
                                                                                            ' character moves 14 px and counts 1. A two-byte one
                                                                                            ' moves 28 px and counts 2, except ° which moves
                                                                                            ' only 12 px while still counting 2.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + kks, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                kks = kks + 14
                                                                                                bunsu = bunsu + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    kks = kks + 12
                                                                                                Else
                                                                                                    kks = kks + 28
                                                                                                End If
                                                                                                bunsu = bunsu + 2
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

            ' The wrap test runs after every token: it fires when bunsu reaches twice su or kks
            ' passes 27 px times su. With su = 35 that is 70 units or more than 945 px. Because
            ' the test follows a whole construct, a fraction or radical is never split, but the
            ' line can overshoot the limit by that construct's width.
            If bunsu >= su * 2 Or kks > 27 * su Then
                ' If the next character is a full stop or a comma, it is drawn at the end of this
                ' line so that no line starts with punctuation. The Remove here and the one at the
                ' end of the pass together drop both the current character and the punctuation,
                ' and the appended space keeps st long enough for the fixed count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kks, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                st1 = kks
                bunsu = 0
                ' The new line starts at the same xx, 40 px lower. yy is a by-value parameter, so
                ' the caller's coordinates are not changed.
                yy = yy + kk
                kks = 0

            End If

            ' Each pass drops exactly one character here. Constructs have already moved their
            ' closing delimiter to the front, so for them this is the delimiter.
            st = st.Remove(0, 1)

        Next
        ' Frees the local bracket tile created for this call.
        g3.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Takes the same markup as gyou2, but without Þ/Ý and without the ß/á denominator roots. Its
    ''' output, $, Ò and Ó included, goes to g3, the 300x600 field bitmap img3, not to the sheet.
    ''' The bracket tile is cleared in full here, so each bracket paints a 50x200 white block.
    ''' Wrapping and string consumption follow the same rules as gyou2.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim kk, st1, x2, y1, token, tokens, tokenp As Integer

        Dim sp, bun, top2, stop2 As String
        Dim ss, stt, teami, bun2 As Integer
        Dim bunsu As Integer
        ' The bracket tile is named img4 and g4 here, so the field g3 stays in scope and all
        ' output goes there.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim ta As Integer
        kk = 40
        Dim kks, siii, suu, sii As Integer
        yy = 12 + yy
        kks = 0
        bunsu = 0
        For siii = 1 To st.Length
            ' Letters are tested directly against a and z here. There is no flag for lowering
            ' denominators, since this method has no f.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + kks, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    kks = kks + 22
                Else
                    kks = kks + 15
                End If
                bunsu = bunsu + 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) + "   "
                    ss = st.IndexOf("$")
                    bun = Strings.Left(st, ss)
                    top2 = ""
                    For sii = 1 To bun.Length + 2
                        top2 = top2 + " "
                    Next
                    st = st.Remove(0, ss) + top2
                    g3.DrawString(bun, fnti, Brushes.Black, xx + kks + 3, yy)
                    kks = kks + bun.Length * 32
                    bunsu = bunsu + bun.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                        kks = kks + 12
                        bunsu = bunsu + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                            kks = kks + 12
                            bunsu = bunsu + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then

                                g3.DrawString("3", fonttype2, Brushes.Black, xx + kks + 3, yy)
                                kks = kks + 12
                                bunsu = bunsu + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + kks + 3, yy)
                                    kks = kks + 12
                                    bunsu = bunsu + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then
                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img4, xx + kks + 5, yy - 12, 50, 200)
                                        kks = kks + 11
                                        bunsu = bunsu + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)

                                            g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img4, xx + kks + 3, yy - 12, 50, 200)
                                            kks = kks + 14 - 5 + 3
                                            bunsu = bunsu + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img4, xx + kks + 5, yy - 12, 50, 200)
                                                kks = kks + 11
                                                bunsu = bunsu + 1

                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img4, xx + kks + 3, yy - 12, 50, 200)
                                                    kks = kks + 14 - 5 + 3
                                                    bunsu = bunsu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) + "   "
                                                        ss = st.IndexOf("&")
                                                        bun = Strings.Left(st, ss)
                                                        top2 = ""
                                                        For sii = 1 To bun.Length + 2
                                                            top2 = top2 + " "
                                                        Next
                                                        st = st.Remove(0, ss) + top2
                                                        ' Inside a radical this method uses fixed faces, fnt
                                                        ' for the √ and non-letters and fntcc for letters,
                                                        ' so the bold choice from load does not reach
                                                        ' radical bodies here as it does in gyou2.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + kks + 3, yy)
                                                        kks = kks + 19
                                                        bunsu = bunsu + 1
                                                        stop2 = bun
                                                        For suu = 1 To bun.Length
                                                            If Strings.Left(stop2, 1) >= "a" And Strings.Left(stop2, siii) < "{" Then
                                                                g3.DrawString(Strings.Left(stop2, 1), fntcc, Brushes.Black, xx + kks, yy - 6 + 3)
                                                                If Strings.Left(stop2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    kks = kks + 18

                                                                Else
                                                                    kks = kks + 18

                                                                End If
                                                                bunsu = bunsu + 1
                                                            Else
                                                                If Strings.Left(stop2, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + kks, yy)
                                                                    kks = kks + 10
                                                                    bunsu = bunsu + 1
                                                                Else
                                                                    If Strings.Left(stop2, 1) >= "'" And Strings.Left(stop2, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(stop2, 1), fnt, Brushes.Black, xx + kks, yy - 6 + 7)
                                                                        kks = kks + 15
                                                                        bunsu = bunsu + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(stop2, 1), fnt, Brushes.Black, xx + kks, yy - 6 + 7)
                                                                        kks = kks + 23
                                                                        bunsu = bunsu + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            stop2 = stop2.Remove(0, 1)
                                                        Next

                                                        ' The bar follows the same rule as in gyou2: its
                                                        ' left end is derived from 16 px per body character
                                                        ' back from the pen, and its right end is 5 px past
                                                        ' the pen.
                                                        g3.DrawLine(pen1b, xx + kks - (bun.Length * 16) + 10, yy + 1, xx + kks + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            ss = st.IndexOf("@")
                                                            bun = Strings.Left(st, ss)
                                                            top2 = ""
                                                            For sii = 1 To bun.Length + 2
                                                                ' The padding follows the same rule as every
                                                                ' delimited construct: body length plus two spaces,
                                                                ' on top of the three added when the opening mark
                                                                ' was removed.
                                                                top2 = top2 + " "
                                                            Next
                                                            st = st.Remove(0, ss) + top2
                                                            g3.DrawString(bun, fonttype1, Brushes.Black, xx + kks + 3, yy)
                                                            kks = kks + bun.Length * 16
                                                            bunsu = bunsu + bun.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                ss = st.IndexOf("¢")
                                                                bun = Strings.Left(st, ss)
                                                                top2 = ""
                                                                For sii = 1 To bun.Length + 2
                                                                    top2 = top2 + " "
                                                                Next
                                                                st = st.Remove(0, ss) + top2
                                                                g3.DrawString(bun, fonttype1, Brushes.Black, xx + kks + 3, yy)
                                                                If bun.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + kks + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + kks + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                kks = kks + bun.Length * 16
                                                                bunsu = bunsu + bun.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then

                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + kks + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + kks + 3, yy + 8)
                                                                    kks = kks + 17
                                                                    bunsu = bunsu + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + kks + 3, yy)
                                                                        kks = kks + 12
                                                                        bunsu = bunsu + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                                                                            kks = kks + 12
                                                                            bunsu = bunsu + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + kks + 3, yy - 12)
                                                                                kks = kks + 12
                                                                                bunsu = bunsu + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    ' The fraction markup is consumed the same way as in
                                                                                    ' gyou2. A missing / or closing # throws from
                                                                                    ' Strings.Left.
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    ss = st.IndexOf("/")
                                                                                    bun = Strings.Left(st, ss)
                                                                                    st = st.Remove(0, ss + 1) + "                   　  "
                                                                                    ss = st.IndexOf("#")
                                                                                    sp = Strings.Left(st, ss)
                                                                                    st = st.Remove(0, ss) + "                    　 "
                                                                                    kks = kks + 2
                                                                                    If bun = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + kks, yy)
                                                                                        kks = kks + 15
                                                                                        bunsu = bunsu + 1
                                                                                    Else
                                                                                        If sp = "1" Then
                                                                                            g3.DrawString(bun, fonttype1, Brushes.Black, xx + kks, yy)
                                                                                            kks = kks + bun.Length * 15
                                                                                            bunsu = bunsu + bun.ToString.Length
                                                                                        Else
                                                                                            If bun.ToString.Length < sp.ToString.Length Then
                                                                                                ta = (sp.ToString.Length - bun.ToString.Length) * 7
                                                                                                tokens = xx + kks + 5
                                                                                                token = 0
                                                                                                tokenp = 0
                                                                                                y1 = 0
                                                                                                x2 = 0
                                                                                                teami = 0

                                                                                                For stt = 0 To bun.Length - 1
                                                                                                    If bun.Substring(stt, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, tokens + ta, yy - 12)
                                                                                                        tokenp = tokens + 15 + 5
                                                                                                        tokens = tokens + 15 + 2
                                                                                                        ' Here the root bar is drawn as soon as the √ is
                                                                                                        ' met: 15 px for each character from the √ to the
                                                                                                        ' end of the numerator, less 7. For the numerator
                                                                                                        ' "√3+1", the √ is at stt = 0 of four characters, so
                                                                                                        ' the bar is 53 px long and starts at the pen just
                                                                                                        ' past the √, shifted by ta.
                                                                                                        g3.DrawLine(pen1b, tokens + ta, yy - 11, tokens + ta + 15 * (bun.Length - stt) - 7, yy - 11)
                                                                                                        token = 6
                                                                                                        x2 = 2
                                                                                                    Else
                                                                                                        If bun.Substring(stt, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, tokens + ta, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, tokens + ta, yy - 4)
                                                                                                            tokens = tokens + 14
                                                                                                        Else
                                                                                                            If bun.Substring(stt, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, tokens + ta + 4, yy - 12)
                                                                                                                tokens = tokens + 10
                                                                                                            Else
                                                                                                                If bun.Substring(stt, 1) >= "a" And bun.Substring(stt, 1) <= "z" Then
                                                                                                                    g3.DrawString(bun.Substring(stt, 1), fonttype3, Brushes.Black, tokens + ta, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(bun.Substring(stt, 1), fonttype1, Brushes.Black, tokens + ta, yy - 12)
                                                                                                                End If
                                                                                                                tokens = tokens + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If

                                                                                                    If token = 6 Then
                                                                                                        If bun.Substring(stt, 1) = "+" Or bun.Substring(stt, 1) = "-" Then
                                                                                                            teami = tokens + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The denominator here has no handling for ^, ß or
                                                                                                ' á. Every non-letter is drawn in fonttype1 on the
                                                                                                ' 15 px grid at yy + 11.
                                                                                                For stt = 0 To sp.Length - 1
                                                                                                    If sp.Substring(stt, 1) >= "a" And sp.Substring(stt, 1) <= "z" Then
                                                                                                        g3.DrawString(sp.Substring(stt, 1), fonttype3, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 12 - 5 + 2)
                                                                                                    Else

                                                                                                        g3.DrawString(sp.Substring(stt, 1), fonttype1, Brushes.Black, xx + kks + 5 + (15 * stt), 23 + yy - 12)

                                                                                                    End If
                                                                                                Next
                                                                                                ' As in gyou2, the bar width comes from the
                                                                                                ' denominator at 13 px per character plus 5, and kks
                                                                                                ' moves past it by that width plus 12.
                                                                                                bun2 = sp.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + kks + 5, 25 + yy - 12, xx + kks + bun2 + 13, 25 + yy - 12)
                                                                                                kks = kks + bun2 + 7 + 5
                                                                                                bunsu = bunsu + sp.ToString.Length + 1

                                                                                            Else

                                                                                                ta = (bun.ToString.Length - sp.ToString.Length) * 7
                                                                                                tokens = xx + kks + 5
                                                                                                token = 0
                                                                                                tokenp = 0
                                                                                                y1 = 0
                                                                                                x2 = 0
                                                                                                teami = 0

                                                                                                For stt = 0 To bun.Length - 1
                                                                                                    If bun.Substring(stt, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, tokens, yy - 12)
                                                                                                        tokenp = tokens + 15 + 5
                                                                                                        tokens = tokens + 15 + 2
                                                                                                        token = 6
                                                                                                        x2 = 2
                                                                                                    Else
                                                                                                        If bun.Substring(stt, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, tokens, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, tokens, yy - 4)
                                                                                                            tokens = tokens + 14
                                                                                                        Else
                                                                                                            If bun.Substring(stt, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, tokens + 4, yy - 12)
                                                                                                                tokens = tokens + 10
                                                                                                            Else
                                                                                                                If bun.Substring(stt, 1) >= "a" And bun.Substring(stt, 1) <= "z" Then
                                                                                                                    g3.DrawString(bun.Substring(stt, 1), fonttype3, Brushes.Black, tokens, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(bun.Substring(stt, 1), fonttype1, Brushes.Black, tokens, yy - 12)
                                                                                                                End If
                                                                                                                tokens = tokens + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If token = 6 Then
                                                                                                        If bun.Substring(stt, 1) = "+" Or bun.Substring(stt, 1) = "-" Then
                                                                                                            teami = tokens + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The root bar is drawn after the loop in this
                                                                                                ' branch, stopping at the last + or - after the
                                                                                                ' root, or else 5 px past the numerator, exactly as
                                                                                                ' in gyou2.
                                                                                                If token = 6 Then
                                                                                                    y1 = tokens + 5

                                                                                                    If y1 > teami And teami > 0 Then
                                                                                                        g3.DrawLine(pen1b, tokenp, yy - 11, teami, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, tokenp, yy - 11, y1, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' The denominator is centred by ta and nudged 2 px
                                                                                                ' right by x2 when the numerator had a root.
                                                                                                For stt = 0 To sp.Length - 1
                                                                                                    If sp.Substring(stt, 1) >= "a" And sp.Substring(stt, 1) <= "z" Then
                                                                                                        g3.DrawString(sp.Substring(stt, 1), fonttype3, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 12 - 5 + 2)

                                                                                                    Else

                                                                                                        g3.DrawString(sp.Substring(stt, 1), fonttype1, Brushes.Black, xx + kks + 5 + ta + x2 + (15 * stt), 23 + yy - 12)

                                                                                                    End If
                                                                                                Next
                                                                                                bun2 = bun.ToString.Length * 14 + 5

                                                                                                g3.DrawLine(pen1b, xx + kks + 5, 25 + yy - 12, xx + kks + bun2 + 7 + token, 25 + yy - 12)
                                                                                                kks = kks + bun2 + 7 + 5 + token - 5
                                                                                                bunsu = bunsu + bun.ToString.Length + 1

                                                                                            End If

                                                                                        End If

                                                                                    End If

                                                                                Else
                                                                                    ' Other characters take 14, 28 or 12 px according to
                                                                                    ' their Shift_JIS width, as in gyou2.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + kks, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        kks = kks + 14
                                                                                        bunsu = bunsu + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            kks = kks + 12
                                                                                        Else
                                                                                            kks = kks + 28
                                                                                        End If
                                                                                        bunsu = bunsu + 2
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

            ' Lines wrap on the same thresholds as gyou2: 2 × su units or 27 × su pixels, with
            ' trailing punctuation pulled back onto the line.
            If bunsu >= su * 2 Or kks > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kks, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                st1 = kks
                bunsu = 0
                yy = yy + kk
                kks = 0

            End If

            st = st.Remove(0, 1)

        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the worksheet once, when the form loads. It sets the fonts, copies the data, paints
    ''' the background white, draws titles and name boxes for both halves, then draws the problem
    ''' layout chosen by moniti(1), and finally shows the bitmap in PictureBox1. Each problem and
    ''' answer is a separate gyou2 call at fixed coordinates; the upper half starts at y = 90 and
    ''' the answer half adds yyy2 = 1040.
    ''' </summary>
    Private Sub Form23_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form21 selects the bold font set, and otherwise the regular set is used.
        ' This has to come before any gyou2 call below.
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

        Dim i As Integer

        Dim yyy2, yyyy2 As Integer
        Dim gyou23ta1, gyou23t2, gyou23t3, gyou23t4 As String
        Dim gyou23x As Integer
        ' Copies indices 0 to 100 of Form21's four arrays into this form's arrays. The layout
        ' reads only these copies, so changes made to Form21's arrays after load do not reach it.
        For i = 0 To 100
            mondai(i) = Form21.mondai(i)
            moniti(i) = Form21.moniti(i)
            monstkota(i) = Form21.monstkota(i)
            monkotas(i) = Form21.monkotas(i)
        Next

        ' Paints the whole sheet white before anything else, so every later item is drawn on an
        ' opaque background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses the title: either a fixed label followed by TextBox1's text at x =
        ' 190, or TextBox2's text alone at x = 100, in the large title font.
        If Form21.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If


        ' RadioButton3 adds the name box: the label at (800, 50) inside a 550 by 60 rectangle at
        ' (740, 30).
        If Form21.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' yyy2 = 1040 is the y where the answer half starts, a little past the middle of the 1940
        ' px sheet. yyyy2 = 70 is the indent of the answer lines in layout 1.
        yyy2 = 1040
        yyyy2 = 70


        ' The answer half repeats the title with a fixed suffix and repeats the name box, each
        ' shifted down by 1040.
        If Form21.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form21.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + yyy2)
        Else
            g.DrawString(Form21.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + yyy2)
        End If
        If Form21.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + yyy2)
            g.DrawRectangle(pen1b, 740, 30 + yyy2, 550, 60)
        End If


        ' Layout 2 is folded into layout 1 by rewriting moniti(1), so every test below sees 1.
        ' Only this form's copy is changed.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        ' Layout 1, problem half: the heading at y = 90 with wrap width 20, then six problems in
        ' two columns. Odd i goes at x = 0, y = 125i + 25 and even i at x = 650, y = 125i - 100,
        ' so problems 1 and 2 share y = 150, 3 and 4 share 400, and 5 and 6 share 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6

                If i Mod 2 = 0 Then

                    ' The label is an opening parenthesis, the full-width form of i made by
                    ' StrConv, a closing parenthesis and two spaces, joined to the problem text so
                    ' it wraps as one string with wrap width 30.
                    gyou2(650, (125 * i) - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(i), 30)
                Else
                    gyou2(0, (125 * i) + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(i), 30)
                End If
            Next
        End If

        ' Layout 1, answer half: the same problems with wrap width 35, plus up to three lines of
        ' "=" and monstkota(i), (i + 10) and (i + 20), indented 70 px and spaced 50 px apart. For
        ' i = 1 the problem is at y = 1190 and the lines at 1240, 1290 and 1340.
        If moniti(1) = 1 Then
            gyou2(0, 90 + yyy2, mondai(0), 20)

            For i = 1 To 6

                If i Mod 2 = 0 Then

                    gyou2(650, (125 * i) + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(i), 35)
                    ' Empty entries are skipped. VB's <> treats Nothing as equal to an empty
                    ' string, so entries that were never set are skipped as well.
                    If monstkota(i) <> "" Then
                        gyou2(yyyy2 + 650, (125 * i) + yyy2 - 100 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(yyyy2 + 650, (125 * i) + yyy2 + 50 - 100 + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(yyyy2 + 650, (125 * i) + yyy2 + 100 - 100 + 50, "=" + monstkota(i + 20), 35)
                    End If

                Else
                    gyou2(0, (125 * i) + 125 + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(yyyy2, (125 * i) + 125 + yyy2 - 100 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(yyyy2, (125 * i) + 125 + yyy2 + 50 - 100 + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(yyyy2, (125 * i) + 125 + yyy2 + 100 - 100 + 50, "=" + monstkota(i + 20), 35)
                    End If
                End If

            Next
        End If


        ' The problem half of layout 3 is identical to layout 1's.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6

                If i Mod 2 = 0 Then

                    gyou2(650, (125 * i) - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(i), 30)
                Else
                    gyou2(0, (125 * i) + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(i), 30)
                End If
            Next
        End If

        ' Layout 3, answer half: yyyy2 = 290 is the x of a worked block beside each problem.
        ' monkotas(i) sits 100 px in on the problem's row, and monstkota(i + 40) to (i + 80)
        ' follow at 30 px steps with growing indents. These entries are passed without a check, so
        ' each must be a string, empty if unused, because Nothing throws in gyou2.
        If moniti(1) = 3 Then

            yyyy2 = 290

            For i = 1 To 6

                If i Mod 2 = 0 Then

                    ' In this layout the label has no trailing spaces, so the problem text follows
                    ' the closing parenthesis directly.
                    gyou2(650, (125 * i) + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")" + mondai(i), 35)
                    gyou2(yyyy2 + 650 + 100, (125 * i) + yyy2 - 100, monkotas(i), 35)
                    gyou2(yyyy2 + 650 + 43, (125 * i) + yyy2 - 100 + 30, monstkota(i + 40), 35)
                    gyou2(yyyy2 + 650 + 100, (125 * i) + yyy2 - 100 + 60, monstkota(i + 50), 35)
                    gyou2(yyyy2 + 650 + 150, (125 * i) + yyy2 - 100 + 90, monstkota(i + 60), 35)
                    gyou2(yyyy2 + 650 + 150, (125 * i) + yyy2 - 100 + 120, monstkota(i + 70), 35)
                    gyou2(yyyy2 + 650 + 210, (125 * i) + yyy2 - 100 + 150, monstkota(i + 80), 35)
                    gyou2(yyyy2 + 650 + 210, (125 * i) + yyy2 - 100 + 180, monstkota(i + 80), 35)

                    ' Three 2 px rules run under the block at rows +40, +100 and +160. For even i
                    ' the block base is 940, so the rules end at 1240, inside the 1310 px sheet.
                    g.DrawLine(pen2b, yyyy2 + 650 + 100 - 9, (125 * i) + yyy2 - 100 + 40, yyyy2 + 650 + 300, (125 * i) + yyy2 - 100 + 40)
                    g.DrawLine(pen2b, yyyy2 + 650 + 100 - 7, (125 * i) + yyy2 - 100 + 100, yyyy2 + 650 + 300, (125 * i) + yyy2 - 100 + 100)
                    g.DrawLine(pen2b, yyyy2 + 650 + 100 + 50, (125 * i) + yyy2 - 100 + 160, yyyy2 + 650 + 300, (125 * i) + yyy2 - 100 + 160)

                    ' The = line for even problems goes at x = 720, 70 px into the right column
                    ' and 50 px below the problem row.
                    gyou2(70 + 650, (125 * i) + yyy2 - 100 + 50, "=" + monkotas(i), 35)

                Else

                    gyou2(0, (125 * i) + 125 + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")" + mondai(i), 35)
                    gyou2(yyyy2 + 100, (125 * i) + 125 + yyy2 - 100, monkotas(i), 35)
                    gyou2(yyyy2 + 43, (125 * i) + 125 + yyy2 - 100 + 30, monstkota(i + 40), 35)
                    gyou2(yyyy2 + 100, (125 * i) + 125 + yyy2 - 100 + 60, monstkota(i + 50), 35)
                    gyou2(yyyy2 + 150, (125 * i) + 125 + yyy2 - 100 + 90, monstkota(i + 60), 35)
                    gyou2(yyyy2 + 150, (125 * i) + 125 + yyy2 - 100 + 120, monstkota(i + 70), 35)
                    gyou2(yyyy2 + 210, (125 * i) + 125 + yyy2 - 100 + 150, monstkota(i + 80), 35)
                    gyou2(yyyy2 + 210, (125 * i) + 125 + yyy2 - 100 + 180, monstkota(i + 80), 35)

                    ' For odd i the base is 290, so the first two rules start at 381 and the third
                    ' at 440, all ending at 590.
                    g.DrawLine(pen2b, yyyy2 + 100 - 9, (125 * i) + 125 + yyy2 - 100 + 40, yyyy2 + 300, (125 * i) + 125 + yyy2 - 100 + 40)
                    g.DrawLine(pen2b, yyyy2 + 100 - 9, (125 * i) + 125 + yyy2 - 100 + 100, yyyy2 + 300, (125 * i) + 125 + yyy2 - 100 + 100)
                    g.DrawLine(pen2b, yyyy2 + 100 + 50, (125 * i) + 125 + yyy2 - 100 + 160, yyyy2 + 300, (125 * i) + 125 + yyy2 - 100 + 160)

                    ' yyyy2 - 220 places the = line at x = 70, the same indent the answer lines
                    ' use in layout 1.
                    gyou2(yyyy2 - 220, (125 * i) + 125 + yyy2 - 100 + 50, "=" + monkotas(i), 35)

                End If


            Next
        End If

        '4４
        yyy2 = 0
        Dim bunsu4 As Integer

        Dim sk As Integer

        ' moniti(10) = 3 makes every layout 4 rule 30 px longer, 210 instead of 180.
        If moniti(10) = 3 Then
            sk = 30
        Else
            sk = 0
        End If

        ' Layout 4: each problem string must contain two backslashes, which split it into three
        ' parts: the text before the first, the text between them, and the text after the second.
        ' With fewer than two, IndexOf returns -1 and Substring throws
        ' ArgumentOutOfRangeException. For example, "a\b\c" gives the parts a, b and c.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                gyou23ta1 = ""
                gyou23t2 = ""
                gyou23t3 = ""

                gyou23t4 = mondai(i)
                gyou23x = gyou23t4.IndexOf("\")
                gyou23ta1 = gyou23t4.Substring(0, gyou23x)
                gyou23t4 = gyou23t4.Substring(gyou23x + 1)
                gyou23x = gyou23t4.IndexOf("\")
                gyou23t2 = gyou23t4.Substring(0, gyou23x)
                gyou23t3 = gyou23t4.Substring(gyou23x + 1)


                ' Layout 4 puts the label on the problem row, the middle part 100 px right of it
                ' and 30 px down, the first part 40 px further right on the label's row, and the
                ' last part under the first. A rule is drawn at +72 from x + 100, 180 px long plus
                ' sk. Wrap width 15 means 30 units or 405 px.
                If i Mod 2 = 0 Then
                    gyou2(650, (125 * i) + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(750, (125 * i) + yyy2 - 100 + 30, gyou23t2, 15)
                    gyou2(750 + 40, (125 * i) + yyy2 - 100, gyou23ta1, 15)
                    gyou2(750 + 40, (125 * i) + yyy2 - 100 + 30, gyou23t3, 15)
                    g.DrawLine(pen1b, 650 + 100, (125 * i) + yyy2 - 100 + 72, 650 + 100 + 180 + sk, (125 * i) + yyy2 - 100 + 72)

                Else
                    gyou2(0, (125 * i) + 125 + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 100, (125 * i) + 125 - 100 + yyy2 + 30, gyou23t2, 15)
                    gyou2(0 + 100 + 40, (125 * i) + 125 - 100 + yyy2, gyou23ta1, 15)
                    gyou2(0 + 100 + 40, (125 * i) + 125 - 100 + yyy2 + 30, gyou23t3, 15)
                    g.DrawLine(pen1b, 100, (125 * i) + 125 - 100 + 72, 100 + 180 + sk, (125 * i) + 125 - 100 + 72)
                End If

            Next
        End If

        bunsu4 = 0
        ' The answer half of layout 4 repeats the problem half shifted down by 1040, and adds
        ' monkotas(i) 60 px below the first part's row.
        yyy2 = 1040

        If moniti(1) = 4 Then
            For i = 1 To 6
                gyou23ta1 = ""
                gyou23t2 = ""
                gyou23t3 = ""

                gyou23t4 = mondai(i)

                ' The same two-backslash split as above, so the same rule holds: fewer than two
                ' backslashes throws here.
                gyou23x = gyou23t4.IndexOf("\")
                gyou23ta1 = gyou23t4.Substring(0, gyou23x)
                gyou23t4 = gyou23t4.Substring(gyou23x + 1)
                gyou23x = gyou23t4.IndexOf("\")
                gyou23t2 = gyou23t4.Substring(0, gyou23x)
                gyou23t3 = gyou23t4.Substring(gyou23x + 1)

                If i Mod 2 = 0 Then
                    gyou2(650 + bunsu4, (125 * i) + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + bunsu4 + 100, (125 * i) + yyy2 - 100 + 30, gyou23t2, 15)
                    gyou2(650 + bunsu4 + 100 + 40, (125 * i) + yyy2 - 100, gyou23ta1, 15)
                    gyou2(650 + bunsu4 + 100 + 40, (125 * i) + yyy2 - 100 + 30, gyou23t3, 15)
                    g.DrawLine(pen1b, 650 + bunsu4 + 100, (125 * i) + yyy2 - 100 + 72, 650 + bunsu4 + 100 + 180 + sk, (125 * i) + yyy2 - 100 + 72)
                    gyou2(650 + bunsu4 + 100 + 40, (125 * i) + yyy2 - 100 + 60, monkotas(i), 15)
                Else

                    gyou2(0 + bunsu4, (125 * i) + 125 + yyy2 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + bunsu4 + 100, (125 * i) + 125 - 100 + yyy2 + 30, gyou23t2, 15)
                    gyou2(0 + bunsu4 + 100 + 40, (125 * i) + 125 - 100 + yyy2, gyou23ta1, 15)
                    gyou2(0 + bunsu4 + 100 + 40, (125 * i) + 125 - 100 + yyy2 + 30, gyou23t3, 15)
                    g.DrawLine(pen1b, 0 + bunsu4 + 100, (125 * i) + yyy2 + 125 - 100 + 72, 0 + bunsu4 + 100 + 180 + sk, (125 * i) + yyy2 + 125 - 100 + 72)
                    gyou2(0 + bunsu4 + 100 + 40, (125 * i) + yyy2 + 125 - 100 + 60, monkotas(i), 15)
                End If

            Next

        End If


        ' Shows the finished sheet. pd_PrintPage and PictureBox1_Click read it back from here, so
        ' both work on this same bitmap.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation before copying. With copy set to True, SetDataObject leaves the image
    ''' on the clipboard after the application exits. Nothing is copied when the picture box holds
    ''' no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim ans As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ans = DialogResult.Yes Then
            With Me.PictureBox1
                If Not (.Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
