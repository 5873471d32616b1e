Imports System.Drawing.Printing
''' <summary>
''' Builds a printable quiz sheet with its answer key. Form72_Load copies the settings and text
''' arrays from Form71, then draws the question half and the answer half onto the img bitmap through
''' gyou2. At the end it hands img to PictureBox1. Button1 prints that picture as one page, and a
''' click on the picture copies it to the clipboard, so both depend on Load having run. gyou23
''' renders the same markup onto the separate img3 bitmap, and kakko draws a stretched brace there.
''' </summary>
Public Class Form72
    Private memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1950)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Both halves of the sheet are drawn on this bitmap; its size matches PictureBox1, so the
    ''' picture shows it unscaled.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1950)
    ''' <summary>
    ''' g is the Graphics bound to img for the life of the form. gyou2, gkakko and Form72_Load all
    ''' draw through it, so every mark on the sheet ends up in the one bitmap that Load assigns to
    ''' PictureBox1, which printing and copying later read.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' This is the target of gyou23 and kakko; anything drawn beyond 300 × 600 is cut off.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    ''' <summary>
    ''' g3 is bound to img3. gyou23 and kakko draw only through g3, so nothing they produce reaches
    ''' img, the picture box or the printed sheet.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    '-------------------
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt and fntb are the body-text pair that Form72_Load chooses between for fonttype1. gyou23's
    ''' root blocks use fnt directly, so text under a root there stays regular even when the bold
    ''' option is on.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' The two 40-point fonts become fonttype4, which is used only for the titles on both halves.
    ''' The bold one is chosen when Form71.RadioButton1 is checked.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti is used for '$' blocks in both gyou2 and gyou23 and does not follow the bold option.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the font of the brace that kakko and gkakko render into their 30 × 60 tile before
    ''' stretching it to the requested height.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb are the italic letter fonts, and one of them becomes fonttype3. gyou23 also
    ''' uses fntcc directly for letters inside root blocks.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt and fnttb are the small 12-point fonts for raised and lowered digits, and one of them
    ''' becomes fonttype2. Root blocks in both drawing methods use fntt directly, whatever the bold
    ''' setting.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    'フォームオープン時に初期化
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' pen2b draws only the 2-pixel rules in mode 3's answer half. All other lines, arcs and boxes
    ''' use the 1-pixel pen1b, including root overlines, fraction bars and the name box.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()

    ''' <summary>
    ''' Filled from Form71 at load. moniti(1) selects the layout mode and moniti(10) the answer
    ''' column offset; monstkota and monkotas hold the answer lines.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    ''' <summary>
    ''' Only slots 1 to 80 are read. Question i's answer lines sit at i plus a multiple of 10, so
    ''' the question number alone selects its group in every mode. For example, question 3 can use
    ''' slots 3, 13 and 23, and in mode 3 slots 43 to 73.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' These are set in Form72_Load from Form71.RadioButton1: fonttype1 for body text, fonttype2
    ''' for small digits, fonttype3 for italic letters, fonttype4 for titles. They stay Nothing
    ''' until Load runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font




    ''' <summary>
    ''' Returns the Shift_JIS byte count: 1 for a half-width character, 2 for a full-width one.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The count covers the whole string, so a longer argument sums the widths of its
        ' characters. gyou2 and gyou23 pass one character at a time and compare the result with
        ' Length: equal means a one-byte, half-width character, and larger means a double-byte
        ' one.
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
        Return LenB
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Example: sRight("abcdef", 2) takes Substring(4) and returns "ef". iLength 0 returns an
        ' empty string, and iLength 9 fails the test and returns all six characters unchanged.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Example: sLeft("abcdef", 2) returns "ab". An iLength equal to the length returns the
        ' whole string through Substring, and a larger one returns it through the Else branch,
        ' with the same result.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Each click builds its own PrintDocument, so the PrintPage handler added below is attached to
    ''' that document only. Both dialogs are given the same pd. That is how the printer picked in
    ''' the first dialog and the margins set in the second both reach Print.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The printer dialog comes first, then page setup; cancelling either one prints nothing.
        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'プリンタに関するダイアログを作成
        Dim pdi As New PrintDialog()
        'ダイアログにPrintDocumentを設定
        pdi.Document = pd

        'ページ設定ダイアログボックスを作成する
        Dim psd As New PageSetupDialog()
        ' Document must be set before PageSettings is touched: it makes PageSettings the
        ' document's DefaultPageSettings, so the margins below reach pd. Without a Document,
        ' PageSettings is Nothing.
        psd.Document = pd
        ' When the dialog shows margins in millimetres, EnableMetric makes it convert them to and
        ' from the hundredths of an inch that Margins holds. The 150 set below then appears as
        ' about 38.1 mm rather than being misread as millimetres.
        psd.EnableMetric = True
        ' Margins are in hundredths of an inch: 150 sets 1.5 inches on each side, which page setup
        ' then shows as its starting values.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        'ダイアログを表示する
        If pdi.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷の実行
                pd.Print()

            End If
        End If
        ' These Dispose calls run after Print has returned. Print raises PrintPage for every page
        ' before returning, so the single page has already been rendered by the time the document
        ' and dialogs are released.
        psd.Dispose()
        pdi.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the whole sheet into the margin rectangle as a single page. DrawImage with a rectangle
    ''' stretches the image to fill it, so the 1310 × 1950 proportion holds only when the margin
    ''' area has the same shape.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' MarginBounds is in hundredths of an inch, the default unit of the page Graphics. With
        ' 150 margins on a letter page (850 × 1100) it is 550 × 800, a shape of 0.69 against the
        ' sheet's 1310 / 1950 = 0.67. On A4 (827 × 1169) it is 527 × 869, a shape of 0.61, so the
        ' sheet prints visibly narrower there.
        Dim mb As Rectangle = e.MarginBounds
        ' PictureBox1.Image is assigned at the end of Form72_Load, so printing relies on Load
        ' having finished. The page is copied from the picture, not redrawn from the arrays.
        e.Graphics.DrawImage(Me.PictureBox1.Image, mb)
        'この後もページがある時はTrue、無い時はFalseを設定する
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a '{' stretched to bai pixels high onto g3, with its top-left at (xx - 10, yy - 13).
    ''' bai = 60 keeps the tile's own height; 120 doubles it. The white tile covers whatever lies
    ''' under the 30-pixel-wide box.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' The tile is created, used once and disposed on each call, so successive calls are
        ' independent and leave nothing behind but the pixels drawn on img3.
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height is scaled, and the width stays 30. bai = 90 stretches the 60-pixel tile
        ' by 1.5, covering y from yy - 13 to yy + 77 and x from xx - 10 to xx + 20.
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but drawn onto g, the sheet.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws one string of marked-up maths text onto g, the sheet, at (xx, yy), wrapping at su * 2
    ''' half-width columns or 27 * su pixels. '$', '&amp;', '@', '¢' and '#' open blocks closed by
    ''' the same marker ('#' also needs a '/'); single marker characters draw powers, tall brackets,
    ''' a tall root or a stacked plus and minus; anything else is drawn as text. Widths are fixed
    ''' per character class, not measured, and fonttype1 to fonttype3 must be set first.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' gx and b are the running pixel offset and half-width column count of the current wrapped
        ' line. st3 and st4 hold a block's body and the spaces that pad st for it.
        Dim gx As Integer
        Dim i As Integer
        Dim a As Integer
        Dim b As Integer
        Dim stpos As Integer
        Dim st3 As String
        Dim st4 As String
        ' img4 is one 50 × 100 scratch tile shared by every tall bracket and '¶' root in this
        ' call. Each use first paints at least the tile's top 35 rows white, so the previous glyph
        ' does not show through the next one.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim sflag1 As Boolean = False
        Dim sflag2 As Boolean = False
        ' sflag3 marks that a denominator in the long-numerator form held '√'. Its overline is
        ' drawn after that denominator loop and the flag is cleared there, so it never carries
        ' into the next fraction.
        Dim sflag3 As Boolean = False

        Dim stcount As Integer
        Dim yagou As Integer
        Dim kk1 As Integer
        Dim sx1 As Integer
        Dim sx12 As Integer
        Dim sxc As Integer
        Dim stgetu As String
        Dim hamifx As String
        Dim hamiabzx As String
        Dim ixx As Integer
        Dim nisen As Integer
        Dim fx As Integer
        Dim hfx As Integer
        Dim hx As Integer
        Dim hx1 As Integer
        Dim hx2 As Integer
        Dim hflag As Integer
        Dim h As Integer
        Dim k As Integer

        ' Each wrapped line moves down 40 pixels.
        yagou = 40
        ' yy moves 12 pixels down, so raised parts drawn at yy - 12 (powers, numerators) start at
        ' the y the caller passed.
        yy = 12 + yy
        ' gx and b restart at zero here and on every wrap. xx and the shifted yy stay the
        ' reference point for the whole string.
        gx = 0
        b = 0

        ' The pass count is taken before the loop because st grows as markers pad it. For
        ' evaluates its bound once anyway, so there are exactly as many passes as characters in
        ' the caller's string.
        stcount = st.Length
        ' The character handled on each pass is the current head of st, Strings.Left(st, 1), not
        ' the i-th character of the original string. i mainly counts passes.
        For i = 1 To stcount
            ' 'Þ' and 'Ý' draw nothing and take no width; they only switch sflag1, which lowers
            ' plain denominator characters by 4 pixels in the fractions that follow.
            If Strings.Left(st, 1) = "Þ" Then
                sflag1 = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    sflag1 = False
                Else
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                        ' Lowercase letters use the italic fonttype3; 'm' and 'w' get 22 pixels,
                        ' the rest 15.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + gx, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            gx = gx + 22
                        Else
                            gx = gx + 15
                        End If
                        b = b + 1
                    Else
                        If Strings.Left(st, 1) = "$" Then
                            ' The opening '$' is dropped and the block runs to the next '$';
                            ' without a closing '$', IndexOf returns -1 and Left throws. The
                            ' appended spaces make up for the characters this single pass
                            ' swallows, and since they sit after the real text they only draw
                            ' blanks once the text is done.
                            st = st.Remove(0, 1) & "   "


                            ' Example: st = '$ab$cd' becomes 'ab$cd   ' after the Remove. stpos =
                            ' 2 gives st3 = 'ab'. Removing 2 characters and adding four spaces
                            ' leaves '$cd' plus seven spaces, and the Remove at the end of the
                            ' pass drops that '$'.
                            stpos = st.IndexOf("$")
                            st3 = Strings.Left(st, stpos)
                            st4 = ""

                            For k = 1 To (st3.Length + 2)
                                st4 = st4 & " "
                            Next

                            ' Net effect: 1 + st3.Length characters are cut and 3 + st3.Length + 2
                            ' spaces are added, so st ends 4 characters longer. The block's
                            ' st3.Length + 2 original characters are handled in one pass, and the
                            ' spaces feed the passes that remain.
                            st = st.Remove(0, stpos) & st4

                            ' '$...$' blocks use fnti whatever the bold setting and advance 32
                            ' pixels per character.
                            g.DrawString(st3, fnti, Brushes.Black, xx + gx + 3, yy)

                            gx = gx + st3.Length * 32
                            b = b + st3.Length
                        Else
                            If Strings.Left(st, 1) = "Ò" Then
                                ' 'Ò' and 'Ó' draw a small 2 or 3 raised 12 pixels. In the main
                                ' text, '~', '¡' and '^' draw 3, 4 and 2 in the same small font at
                                ' yy, not raised.
                                g.DrawString("2", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                                ' Raised and lowered digits advance 12 pixels and one column, 2
                                ' pixels less than a half-width character's 14.
                                gx = gx + 12
                                b = b + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                                    gx = gx + 12
                                    b = b + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + gx + 3, yy)
                                        gx = gx + 12
                                        b = b + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + gx + 3, yy)
                                            gx = gx + 12
                                            b = b + 1
                                        Else
                                            ' The four tall brackets advance only 11 or 12 pixels,
                                            ' far less than their 50-pixel tile. Glyphs that
                                            ' follow are drawn later, so they land on top of the
                                            ' tile's white band to the right rather than under it.
                                            If Strings.Left(st, 1) = "Í" Then

                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                ' The glyph is drawn at tile x = -7. Only the height
                                                ' is scaled, from 100 to 200, while the width stays
                                                ' 50, so the bracket doubles in height but not in
                                                ' width.
                                                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                ' The tile is stretched from 100 to 200 pixels high,
                                                ' doubling the bracket so it can span a two-level
                                                ' fraction. The top 35 tile rows are filled white
                                                ' here; stretched, they cover a 50 × 70 band from yy
                                                ' - 12, hiding anything drawn there earlier.
                                                g.DrawImage(img4, xx + gx + 5, yy - 12, 50, 200)
                                                gx = gx + 11
                                                b = b + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then

                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img4, xx + gx + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 14 - 5 + 3 = 12 pixels,
                                                    ' one more than opening ones at 11.
                                                    gx = gx + 14 - 5 + 3
                                                    b = b + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then

                                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        ' 'Ú' and 'Ù' reuse the tile, offsets and advances
                                                        ' of 'Í' and 'Ì', with braces in place of
                                                        ' parentheses.
                                                        g.DrawImage(img4, xx + gx + 5, yy - 12, 50, 200)
                                                        gx = gx + 11
                                                        b = b + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then

                                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img4, xx + gx + 3, yy - 12, 50, 200)
                                                            gx = gx + 14 - 5 + 3
                                                            b = b + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) & "   "

                                                                stpos = st.IndexOf("&")
                                                                st3 = Strings.Left(st, stpos)
                                                                st4 = ""
                                                                For k = 1 To (st3.Length + 2)
                                                                    st4 = st4 & " "
                                                                Next
                                                                st = st.Remove(0, stpos) & st4
                                                                ' '&...&' draws '√' over the enclosed text; a
                                                                ' missing closing '&' makes Left throw. Inside,
                                                                ' letters take 18 pixels; '^', '~' and '¡' become
                                                                ' small 2, 3 and 4 at 10 pixels; characters from the
                                                                ' apostrophe to '9' (digits, brackets, signs, comma,
                                                                ' point, slash) take 15; anything else takes 23.
                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + gx + 3, yy)

                                                                ' The overline starts 22 pixels right of gx before
                                                                ' the sign, and at yy + 1 it runs to 5 pixels past
                                                                ' the last enclosed character.
                                                                hx1 = gx + 15 + 7

                                                                gx = gx + 19
                                                                b = b + 1
                                                                stgetu = st3
                                                                ' stgetu is a working copy of the body that loses
                                                                ' one character per inner pass, so each pass reads
                                                                ' its head. st is not touched inside this loop.
                                                                For kk1 = 1 To st3.Length
                                                                    If Strings.Left(stgetu, 1) >= "a" And Strings.Left(stgetu, i) < "{" Then

                                                                        g.DrawString(Strings.Left(stgetu, 1), fonttype3, Brushes.Black, xx + gx, yy - 6 + 3)
                                                                        If Strings.Left(stgetu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            gx = gx + 18
                                                                        Else
                                                                            gx = gx + 18
                                                                        End If
                                                                        b = b + 1
                                                                    Else
                                                                        If Strings.Left(stgetu, 1) = "^" Then

                                                                            ' Small digits inside the root use fntt directly,
                                                                            ' not fonttype2, so they stay regular under the bold
                                                                            ' option. They also advance 10 pixels instead of the
                                                                            ' main text's 12.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + gx + 4, yy)

                                                                            gx = gx + 10
                                                                            b = b + 1
                                                                        Else
                                                                            If Strings.Left(stgetu, 1) = "~" Then

                                                                                g.DrawString("3", fntt, Brushes.Black, xx + gx + 4, yy)

                                                                                gx = gx + 10
                                                                                b = b + 1
                                                                            Else
                                                                                If Strings.Left(stgetu, 1) = "¡" Then

                                                                                    g.DrawString("4", fntt, Brushes.Black, xx + gx + 4, yy)

                                                                                    gx = gx + 10
                                                                                    b = b + 1
                                                                                Else
                                                                                    If Strings.Left(stgetu, 1) >= "'" And Strings.Left(stgetu, 1) < ":" Then

                                                                                        ' This width class and the 23-pixel one both draw at
                                                                                        ' yy + 1, 4 pixels below the yy - 3 used for letters
                                                                                        ' in the root. Only the advance differs.
                                                                                        g.DrawString(Strings.Left(stgetu, 1), fonttype1, Brushes.Black, xx + gx, yy - 6 + 7)
                                                                                        gx = gx + 15
                                                                                        b = b + 1
                                                                                    Else

                                                                                        g.DrawString(Strings.Left(stgetu, 1), fonttype1, Brushes.Black, xx + gx, yy - 6 + 7)
                                                                                        gx = gx + 23
                                                                                        b = b + 1
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' The inner loop runs st3.Length times and removes
                                                                    ' one character each time, so it ends with stgetu
                                                                    ' empty without reading past its end.
                                                                    stgetu = stgetu.Remove(0, 1)

                                                                Next
                                                                ' Example '&3&': the sign goes at gx0 and hx1 = gx0
                                                                ' + 22. gx moves 19, then 15 more for the '3',
                                                                ' reaching gx0 + 34. The overline therefore runs
                                                                ' from xx + gx0 + 22 to xx + gx0 + 39, 17 pixels
                                                                ' over the digit.
                                                                g.DrawLine(pen1b, xx + hx1, yy + 1, xx + gx + 5, yy + 1)
                                                            Else
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) & "   "


                                                                    stpos = st.IndexOf("@")
                                                                    st3 = Strings.Left(st, stpos)
                                                                    st4 = ""
                                                                    For k = 1 To (st3.Length + 2)
                                                                        st4 = st4 & " "
                                                                    Next
                                                                    st = st.Remove(0, stpos) & st4

                                                                    ' '@...@' draws the enclosed text as one string at
                                                                    ' 16 pixels per character whatever the characters,
                                                                    ' and b counts one column each, full-width ones
                                                                    ' included.
                                                                    g.DrawString(st3, fonttype1, Brushes.Black, xx + gx + 3, yy)

                                                                    gx = gx + st3.Length * 16
                                                                    b = b + st3.Length

                                                                Else
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) & "   "


                                                                        stpos = st.IndexOf("¢")
                                                                        st3 = Strings.Left(st, stpos)
                                                                        st4 = ""
                                                                        For k = 1 To (st3.Length + 2)
                                                                            st4 = st4 & " "
                                                                        Next
                                                                        st = st.Remove(0, stpos) & st4

                                                                        ' '¢...¢' draws the enclosed text with an arc above
                                                                        ' it. A start of 185° and a sweep of 170°, measured
                                                                        ' clockwise from the x axis, give the upper half of
                                                                        ' a 10-pixel-high ellipse. The arc is 24 pixels wide
                                                                        ' for two characters and 36 for any other length.
                                                                        g.DrawString(st3, fonttype1, Brushes.Black, xx + gx + 3, yy)
                                                                        ' The arc box starts 5 pixels right of the text and
                                                                        ' spans 24 or 36 pixels, while the text advances 16
                                                                        ' per character. Two characters take 32 pixels under
                                                                        ' a 24-pixel arc, and three take 48 under a 36-pixel
                                                                        ' one.
                                                                        If st3.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + gx + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + gx + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If


                                                                        gx = gx + st3.Length * 16
                                                                        b = b + st3.Length
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            ' 'Æ' stacks '+' 10 pixels above '-' in one 17-pixel
                                                                            ' cell.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + gx + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + gx + 3, yy + 8)
                                                                            gx = gx + 17
                                                                            b = b + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + gx + 3, yy)
                                                                                gx = gx + 12
                                                                                b = b + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                                                                                    gx = gx + 12
                                                                                    b = b + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then

                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                                                                                        gx = gx + 12
                                                                                        b = b + 1
                                                                                    Else
                                                                                        ' '¶' draws a tall root: the sign is rendered into
                                                                                        ' the 50 × 100 tile and stretched to 180 pixels
                                                                                        ' high, then a 15 × 20 white box is painted over its
                                                                                        ' upper part, 12 pixels right of where the tile
                                                                                        ' starts. The overline is drawn later; sflag2 and
                                                                                        ' sx12 carry its start point until a pass reaches
                                                                                        ' the check below.
                                                                                        If Strings.Left(st, 1) = "¶" Then

                                                                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                                            g4.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                                                                                            g.DrawImage(img4, xx + gx + 5, yy - 12, 50, 180)
                                                                                            g.FillRectangle(Brushes.White, xx + gx + 17, yy - 12, 15, 20)
                                                                                            gx = gx + 13
                                                                                            b = b + 1
                                                                                            sflag2 = True
                                                                                            ' sx12 already includes xx, so the closing DrawLine
                                                                                            ' pairs it with gx + xx. It equals xx + gx0 + 16,
                                                                                            ' which is 11 pixels into the stretched tile, and
                                                                                            ' the line later runs along yy - 12, the tile's top
                                                                                            ' edge.
                                                                                            sx12 = xx + gx + 3

                                                                                        Else
                                                                                            If Strings.Left(st, 1) = "#" Then
                                                                                                ' '#numerator/denominator#' draws a fraction. hamifx
                                                                                                ' is the text up to '/', hamiabzx the text up to the
                                                                                                ' closing '#', which stays at the head of st for the
                                                                                                ' Remove at the end of the loop. Without a '/' or a
                                                                                                ' closing '#', IndexOf returns -1 and Left throws.
                                                                                                ' The long padding makes up for the characters taken
                                                                                                ' here.
                                                                                                st = st.Remove(0, 1) & "  "
                                                                                                ' Example '#12/5#': the first Remove leaves '12/5#
                                                                                                ' ', and stpos = 2 gives hamifx = '12'. Removing 3
                                                                                                ' characters leaves '5#' plus padding, and stpos = 1
                                                                                                ' gives hamiabzx = '5'. Removing 1 more leaves the
                                                                                                ' closing '#' at the head.
                                                                                                stpos = st.IndexOf("/")
                                                                                                hamifx = Strings.Left(st, stpos)

                                                                                                st = st.Remove(0, stpos + 1) & "                   　  "
                                                                                                stpos = st.IndexOf("#")
                                                                                                hamiabzx = Strings.Left(st, stpos)
                                                                                                st = st.Remove(0, stpos) & "                    　 "

                                                                                                ' The 2-pixel step applies to every fraction form,
                                                                                                ' so the '0' and whole-number shortcuts also start 2
                                                                                                ' pixels right of the current gx.
                                                                                                gx = gx + 2
                                                                                                ' A numerator of exactly '0' is drawn alone and the
                                                                                                ' denominator is ignored; a denominator of exactly
                                                                                                ' '1' prints only the numerator inline, 15 pixels
                                                                                                ' per character.
                                                                                                If hamifx = "0" Then

                                                                                                    g.DrawString("0", fonttype1, Brushes.Black, xx + gx, yy)
                                                                                                    gx = gx + 15
                                                                                                    b = b + 1
                                                                                                Else

                                                                                                    If hamiabzx = "1" Then

                                                                                                        g.DrawString(hamifx, fonttype1, Brushes.Black, xx + gx, yy)
                                                                                                        ' Example '6/1' draws '6' inline. After the 2-pixel
                                                                                                        ' step, gx moves 15 and b one column.
                                                                                                        gx = gx + hamifx.Length * 15
                                                                                                        b = b + hamifx.ToString.Length

                                                                                                    Else

                                                                                                        ' When the numerator is shorter than the
                                                                                                        ' denominator, the bar and denominator start at the
                                                                                                        ' left edge and the numerator moves right by fx, 7
                                                                                                        ' pixels (half a character) per missing character.
                                                                                                        ' Example '1/12': fx = 7.
                                                                                                        If hamifx.ToString.Length < hamiabzx.ToString.Length Then
                                                                                                            fx = (hamiabzx.ToString.Length - hamifx.ToString.Length) * 7
                                                                                                            ' ixx is the absolute x of the next numerator glyph,
                                                                                                            ' starting 5 pixels into the fraction. fx is added
                                                                                                            ' only when drawing, so ixx tracks the numerator's
                                                                                                            ' unshifted width.
                                                                                                            ixx = xx + gx + 5
                                                                                                            ' These trackers restart for every fraction, so root
                                                                                                            ' positions recorded in an earlier fraction of the
                                                                                                            ' same string cannot leak into this one.
                                                                                                            nisen = 0
                                                                                                            hfx = 0
                                                                                                            hx2 = 0
                                                                                                            hflag = 0
                                                                                                            hx = 0

                                                                                                            For kk1 = 0 To hamifx.Length - 1
                                                                                                                ' A '√' draws the sign at the shifted position and
                                                                                                                ' moves ixx 17. It records sxc, the x just after the
                                                                                                                ' sign, as the start of the overline drawn after
                                                                                                                ' this loop.
                                                                                                                If hamifx.Substring(kk1, 1) = "√" Then

                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, ixx + fx, yy - 12)
                                                                                                                    hfx = ixx + 15 + 5
                                                                                                                    ixx = ixx + 15 + 2
                                                                                                                    nisen = 6
                                                                                                                    hflag = 2
                                                                                                                    sxc = ixx
                                                                                                                    sx1 = hamifx.Length - hamifx.IndexOf("√")
                                                                                                                Else
                                                                                                                    ' 'Æ' in a numerator stacks '+' over '-' at yy - 14
                                                                                                                    ' and yy - 4, 12 pixels higher than the main-text
                                                                                                                    ' version, and takes 14 pixels.
                                                                                                                    If hamifx.Substring(kk1, 1) = "Æ" Then

                                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, ixx + fx, yy - 14)
                                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, ixx + fx, yy - 4)
                                                                                                                        ixx = ixx + 14
                                                                                                                    Else
                                                                                                                        ' Powers in a numerator sit at the numerator's
                                                                                                                        ' height, yy - 12, nudged 4 pixels right. They
                                                                                                                        ' advance 10 pixels instead of the main text's 12.
                                                                                                                        If hamifx.Substring(kk1, 1) = "^" Then
                                                                                                                            'bunsu1
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, ixx + fx + 4, yy - 12)
                                                                                                                            ixx = ixx + 10
                                                                                                                        Else
                                                                                                                            If hamifx.Substring(kk1, 1) = "~" Then
                                                                                                                                'bunsu1
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, ixx + fx + 4, yy - 12)
                                                                                                                                ixx = ixx + 10
                                                                                                                            Else
                                                                                                                                ' Numerator letters are drawn 3 pixels higher than
                                                                                                                                ' other numerator glyphs, at yy - 15. Both kinds
                                                                                                                                ' advance 14 pixels.
                                                                                                                                If hamifx.Substring(kk1, 1) >= "a" And hamifx.Substring(kk1, 1) <= "z" Then
                                                                                                                                    g.DrawString(hamifx.Substring(kk1, 1), fonttype3, Brushes.Black, ixx + fx, yy - 12 - 5 + 2)
                                                                                                                                Else

                                                                                                                                    g.DrawString(hamifx.Substring(kk1, 1), fonttype1, Brushes.Black, ixx + fx, yy - 12)
                                                                                                                                End If
                                                                                                                                ixx = ixx + 14
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' hx is recorded only once a root has been seen and
                                                                                                                ' a '+' or '-' follows it. ixx has already passed
                                                                                                                ' the sign, so ixx + 5 - 14 falls 5 pixels inside
                                                                                                                ' the sign's 14-pixel cell.
                                                                                                                If hflag = 2 Then
                                                                                                                    If hamifx.Substring(kk1, 1) = "+" Or hamifx.Substring(kk1, 1) = "-" Then
                                                                                                                        hx = ixx + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            If hamifx.IndexOf("√") >= 0 Then
                                                                                                                ' sx1 counts the characters from the '√' to the end
                                                                                                                ' of the numerator, and the overline covers 15
                                                                                                                ' pixels each less 7. Example '2√3': sx1 = 2, a
                                                                                                                ' 23-pixel line.
                                                                                                                g.DrawLine(pen1b, sxc + fx, yy - 11, sxc + fx + 15 * sx1 - 7, yy - 11)
                                                                                                            End If

                                                                                                            ' Denominator glyphs use a fixed 15-pixel pitch from
                                                                                                            ' xx + gx + 5, and in this form they start at the
                                                                                                            ' fraction's left edge. Letters sit at yy + 8 and
                                                                                                            ' other text at yy + 11, or yy + 15 once sflag1 is
                                                                                                            ' set. Powers sit at yy + 13 and root signs at yy +
                                                                                                            ' 15.
                                                                                                            For kk1 = 0 To hamiabzx.Length - 1
                                                                                                                If hamiabzx.Substring(kk1, 1) = "√" Then

                                                                                                                    g.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 8)
                                                                                                                    ' hx1 marks where the denominator root's overline
                                                                                                                    ' starts, 22 pixels right of where the sign was
                                                                                                                    ' drawn.
                                                                                                                    hx1 = xx + gx + 5 + 15 * kk1 + 22

                                                                                                                Else
                                                                                                                    If hamiabzx.Substring(kk1, 1) >= "a" And hamiabzx.Substring(kk1, 1) <= "z" Then

                                                                                                                        g.DrawString(hamiabzx.Substring(kk1, 1), fonttype3, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 12 - 5 + 2)
                                                                                                                    Else

                                                                                                                        If hamiabzx.Substring(kk1, 1) = "^" Then

                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 12 + 2)
                                                                                                                        Else
                                                                                                                            If hamiabzx.Substring(kk1, 1) = "~" Then

                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 12 + 2)
                                                                                                                            Else


                                                                                                                                ' 'ß' and 'á' in a denominator draw a root sign with
                                                                                                                                ' a fixed overline of 10 or 25 pixels and set
                                                                                                                                ' sflag1, so the plain characters after them drop 4
                                                                                                                                ' pixels to sit under it. sflag1 is not cleared when
                                                                                                                                ' the fraction ends; only 'Ý' clears it, so later
                                                                                                                                ' fractions in the same call keep the lower
                                                                                                                                ' placement.
                                                                                                                                If hamiabzx.Substring(kk1, 1) = "ß" Then

                                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 8)

                                                                                                                                    sflag1 = True
                                                                                                                                    ' The overline starts 25 pixels right of the sign
                                                                                                                                    ' (one 15-pixel cell plus 10) and runs 10 pixels at
                                                                                                                                    ' yy + 16, above the following character cell. 'á'
                                                                                                                                    ' below differs only in its 25-pixel length.
                                                                                                                                    g.DrawLine(pen1b, xx + gx + 15 + 15 * (kk1 + 1), 25 + yy - 9, xx + gx + 15 + 15 * (kk1 + 1) + 10, 25 + yy - 9)
                                                                                                                                Else

                                                                                                                                    If hamiabzx.Substring(kk1, 1) = "á" Then

                                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 8)

                                                                                                                                        sflag1 = True
                                                                                                                                        g.DrawLine(pen1b, xx + gx + 15 + 15 * (kk1 + 1), 25 + yy - 9, xx + gx + 15 + 15 * (kk1 + 1) + 25, 25 + yy - 9)
                                                                                                                                    Else
                                                                                                                                        If sflag1 = False Then
                                                                                                                                            g.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 12)
                                                                                                                                        Else
                                                                                                                                            g.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 8)
                                                                                                                                        End If
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' The bar length follows the denominator at 13
                                                                                                            ' pixels per character plus 5. For a two-character
                                                                                                            ' denominator h = 31: the bar runs 44 pixels from xx
                                                                                                            ' + gx + 5 at yy + 13, between numerator glyphs at
                                                                                                            ' yy - 12 and denominator glyphs at yy + 11, and gx
                                                                                                            ' then moves on by h + 17 = 48.
                                                                                                            h = hamiabzx.ToString.Length * 13 + 5



                                                                                                            ' As in the numerator, the denominator overline is
                                                                                                            ' drawn whenever it holds '√'. It runs from hx1 to
                                                                                                            ' the bar's right end less 5.
                                                                                                            If hamiabzx.IndexOf("√") >= 0 Then
                                                                                                                g.DrawLine(pen1b, hx1, 25 + yy - 9, xx + gx + h + 13, 25 + yy - 9)
                                                                                                            End If
                                                                                                            g.DrawLine(pen1b, xx + gx + 5, 25 + yy - 12, xx + gx + h + 13 + 5, 25 + yy - 12)
                                                                                                            gx = gx + h + 7 + 5 + 5

                                                                                                            ' The column count charges the longer part's length
                                                                                                            ' plus one. Here the denominator is the longer part,
                                                                                                            ' and the other form charges the numerator's length
                                                                                                            ' instead.
                                                                                                            b = b + hamiabzx.ToString.Length + 1
                                                                                                        Else


                                                                                                            ' When the numerator is at least as long, the
                                                                                                            ' denominator moves right by fx instead, 7 pixels
                                                                                                            ' per character of difference, and the bar follows
                                                                                                            ' the numerator at 14 pixels per character plus 5.
                                                                                                            fx = (hamifx.ToString.Length - hamiabzx.ToString.Length) * 7
                                                                                                            ixx = xx + gx + 5
                                                                                                            nisen = 0
                                                                                                            hfx = 0
                                                                                                            hx2 = 0
                                                                                                            hflag = 0
                                                                                                            hx = 0

                                                                                                            ' This loop mirrors the short-numerator one but
                                                                                                            ' draws without fx, since here the numerator sets
                                                                                                            ' the fraction's left edge. Its letters sit at yy -
                                                                                                            ' 17, 2 pixels higher than in that loop.
                                                                                                            For kk1 = 0 To hamifx.Length - 1
                                                                                                                If hamifx.Substring(kk1, 1) = "√" Then
                                                                                                                    ' hfx, where the overline starts, is 20 pixels right
                                                                                                                    ' of the sign's x. ixx moves only 17, so the first
                                                                                                                    ' radicand glyph starts 3 pixels before the line
                                                                                                                    ' does.
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, ixx, yy - 12)
                                                                                                                    hfx = ixx + 15 + 5
                                                                                                                    ixx = ixx + 15 + 2
                                                                                                                    ' nisen = 6 widens the bar and the advance by 6
                                                                                                                    ' pixels, and hflag = 2 marks a root in the
                                                                                                                    ' numerator. Both are reset at the start of each
                                                                                                                    ' fraction.
                                                                                                                    nisen = 6
                                                                                                                    hflag = 2
                                                                                                                Else
                                                                                                                    If hamifx.Substring(kk1, 1) = "Æ" Then
                                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, ixx, yy - 14)
                                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, ixx, yy - 4)
                                                                                                                        ixx = ixx + 14

                                                                                                                    Else
                                                                                                                        If hamifx.Substring(kk1, 1) = "^" Then
                                                                                                                            'bunsu2
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, ixx + 4, yy - 12)
                                                                                                                            ixx = ixx + 10

                                                                                                                        Else
                                                                                                                            If hamifx.Substring(kk1, 1) = "~" Then
                                                                                                                                'bunsu2
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, ixx + 4, yy - 12)
                                                                                                                                ixx = ixx + 10

                                                                                                                            Else
                                                                                                                                If hamifx.Substring(kk1, 1) >= "a" And hamifx.Substring(kk1, 1) <= "z" Then
                                                                                                                                    g.DrawString(hamifx.Substring(kk1, 1), fonttype3, Brushes.Black, ixx, yy - 12 - 5)
                                                                                                                                Else

                                                                                                                                    g.DrawString(hamifx.Substring(kk1, 1), fonttype1, Brushes.Black, ixx, yy - 12)
                                                                                                                                End If

                                                                                                                                ixx = ixx + 14
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If hflag = 2 Then
                                                                                                                    If hamifx.Substring(kk1, 1) = "+" Or hamifx.Substring(kk1, 1) = "-" Then
                                                                                                                        hx = ixx + 5 - 14
                                                                                                                    End If

                                                                                                                End If
                                                                                                            Next
                                                                                                            ' A root in the numerator gets its overline at yy -
                                                                                                            ' 11 from just after the '√' (hfx). If a '+' or '-'
                                                                                                            ' followed the root, hx sits just inside the left
                                                                                                            ' edge of the last such sign and the line stops
                                                                                                            ' there, covering only the radicand; otherwise it
                                                                                                            ' runs to the end of the numerator (hx2). Example:
                                                                                                            ' '√3+1' overlines only the 3.
                                                                                                            If hflag = 2 Then


                                                                                                                ' Example '√3': the sign moves ixx 17 and the '3'
                                                                                                                ' moves it 14 more, so hx2 = start + 36. The line
                                                                                                                ' runs from start + 20 to start + 36, 16 pixels over
                                                                                                                ' the digit.
                                                                                                                hx2 = ixx + 5

                                                                                                                ' hx stays 0 when no sign followed the root, and the
                                                                                                                ' hx > 0 test sends that case to the full-length
                                                                                                                ' line.
                                                                                                                If hx2 > hx And hx > 0 Then
                                                                                                                    g.DrawLine(pen1b, hfx, yy - 11, hx, yy - 11)
                                                                                                                Else
                                                                                                                    g.DrawLine(pen1b, hfx, yy - 11, hx2, yy - 11)
                                                                                                                End If
                                                                                                            End If

                                                                                                            For kk1 = 0 To hamiabzx.Length - 1
                                                                                                                If hamiabzx.Substring(kk1, 1) = "√" Then

                                                                                                                    ' hflag also serves as an offset: the denominator
                                                                                                                    ' sits 2 pixels further right when the numerator
                                                                                                                    ' holds a root.
                                                                                                                    g.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 8)
                                                                                                                    hx1 = xx + gx + 5 + fx + hflag + 15 * kk1 + 22
                                                                                                                    ' sflag3 defers the overline until this loop ends.
                                                                                                                    ' By then hx1 from the last '√' and the
                                                                                                                    ' denominator's length are both known.
                                                                                                                    sflag3 = True
                                                                                                                Else
                                                                                                                    If hamiabzx.Substring(kk1, 1) >= "a" And hamiabzx.Substring(kk1, 1) <= "z" Then
                                                                                                                        g.DrawString(hamiabzx.Substring(kk1, 1), fonttype3, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 12 - 5 + 2)
                                                                                                                    Else

                                                                                                                        If hamiabzx.Substring(kk1, 1) = "^" Then

                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 12 + 2)
                                                                                                                        ElseIf hamiabzx.Substring(kk1, 1) = "~" Then
                                                                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 12 + 2)
                                                                                                                        Else
                                                                                                                            If hamiabzx.Substring(kk1, 1) = "ß" Then

                                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 8)
                                                                                                                                sflag1 = True
                                                                                                                                g.DrawLine(pen1b, xx + gx + 15 + fx + hflag + 15 * (kk1 + 1), 25 + yy - 9, xx + gx + 15 + fx + hflag + 15 * (kk1 + 1) + 10, 25 + yy - 9)
                                                                                                                            Else

                                                                                                                                If hamiabzx.Substring(kk1, 1) = "á" Then

                                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 8)
                                                                                                                                    sflag1 = True
                                                                                                                                    g.DrawLine(pen1b, xx + gx + 15 + fx + hflag + 15 * (kk1 + 1), 25 + yy - 9, xx + gx + 15 + fx + hflag + 15 * (kk1 + 1) + 25, 25 + yy - 9)

                                                                                                                                Else
                                                                                                                                    If sflag1 = False Then

                                                                                                                                        g.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 12)
                                                                                                                                    Else

                                                                                                                                        g.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 8)
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' Example '12/5': fx = 7 and hflag = 0, so the '5'
                                                                                                            ' is drawn at xx + gx + 12. h = 33, so the bar runs
                                                                                                            ' from xx + gx + 5 to xx + gx + 40, and gx moves 40.
                                                                                                            h = hamifx.ToString.Length * 14 + 5
                                                                                                            If sflag3 = True Then
                                                                                                                ' The denominator root overline starts at hx1 and
                                                                                                                ' runs 8 pixels per denominator character.
                                                                                                                g.DrawLine(pen1b, hx1, 25 + yy - 9, hx1 + hamiabzx.Length * 8, 25 + yy - 9)
                                                                                                                sflag3 = False
                                                                                                            End If


                                                                                                            ' With a root in the numerator, nisen stretches both
                                                                                                            ' the bar and the advance by 6. For example, '√3/2'
                                                                                                            ' gives h = 33, a bar reaching xx + gx + 46, and a
                                                                                                            ' 46-pixel advance.
                                                                                                            g.DrawLine(pen1b, xx + gx + 5, 25 + yy - 12, xx + gx + h + 7 + nisen, 25 + yy - 12)
                                                                                                            gx = gx + h + 7 + 5 + nisen - 5
                                                                                                            b = b + hamifx.ToString.Length + 1
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            Else
                                                                                                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + gx, yy)
                                                                                                ' LenB tells half-width from full-width. One
                                                                                                ' Shift_JIS byte advances 14 pixels and one column,
                                                                                                ' two bytes 28 pixels and two columns. Example:
                                                                                                ' '(１)' takes 1 + 2 + 1 = 4 columns and 14 + 28 + 14
                                                                                                ' = 56 pixels.
                                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                    gx = gx + 14
                                                                                                    b = b + 1
                                                                                                Else
                                                                                                    ' '°' is two bytes in Shift_JIS but narrow when
                                                                                                    ' drawn, so it advances only 12 pixels while still
                                                                                                    ' counting two columns.
                                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                                        gx = gx + 12
                                                                                                    Else
                                                                                                        gx = gx + 28
                                                                                                    End If
                                                                                                    b = b + 2
                                                                                                End If

                                                                                            End If
                                                                                            ' Only the fraction and plain-character branches
                                                                                            ' reach this check, so the overline from a '¶' ends
                                                                                            ' at the right edge of the first such token after
                                                                                            ' it. Letters, powers, brackets and blocks in
                                                                                            ' between pass without closing it.
                                                                                            If sflag2 = True Then
                                                                                                g.DrawLine(pen1b, sx12, yy - 12, gx + xx, yy - 12)
                                                                                                sflag2 = False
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
            ' The wrap test runs after the token is drawn, so a long token can overrun the limit.
            ' b counts half-width columns and gx pixels: su = 30 breaks at 60 columns or past 810
            ' pixels, su = 35 at 70 or 945, su = 20 at 40 or 540, su = 15 at 30 or 405.
            If b >= su * 2 Or gx > 27 * su Then

                ' A comma or full stop that would open the next line is drawn at the end of this
                ' one instead. The extra space makes up for the extra Remove just below, so the
                ' fixed pass count still finds a character each time.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + gx, yy)
                    st = st & " "

                    st = st.Remove(0, 1)
                End If
                a = gx
                b = 0
                ' Line n of the string, counting from 0, draws at the caller's y + 12 + 40n.
                ' Callers choose their own row spacing, which ranges from 30 to 150 pixels in
                ' Form72_Load.
                yy = yy + yagou
                gx = 0
            End If
            ' Each pass consumes the character it just handled; a multi-character token has
            ' already removed its body and left its closing marker at the head for this Remove.
            ' The loop runs a fixed st.Length passes, so every branch that swallows extra
            ' characters appends at least as many spaces, keeping st longer than the passes left
            ' so Remove never meets an empty string.
            st = st.Remove(0, 1)
        Next
        ' The scratch tile is disposed only after the loop, because every tall bracket or root in
        ' the string reuses it.
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup as gyou2, but drawn onto g3, the 300 × 600 bitmap, so anything past that size is
    ''' cut off. 'Þ', 'Ý' and '¶' have no handling
    ''' here and are drawn as plain text, and fraction denominators take no root markers.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim gx As Integer
        Dim i As Integer
        Dim a As Integer
        Dim b As Integer
        Dim stpos As Integer
        Dim st3 As String
        Dim st4 As String
        ' As in gyou2, one scratch tile serves every tall bracket in the call and is disposed only
        ' once the loop has finished.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim stcount As Integer
        Dim yagou As Integer
        Dim kk1 As Integer
        Dim stgetu As String
        Dim hamifx As String
        Dim ixx As Integer
        Dim nisen As Integer
        Dim fx As Integer
        Dim hfx As Integer
        Dim hx As Integer
        Dim hx2 As Integer
        Dim hflag As Integer
        Dim hamiabzx As String
        Dim h As Integer
        Dim k As Integer

        ' yagou and the 12-pixel shift match gyou2's setup, so a string lands at the same offsets
        ' relative to xx and yy, only on img3 instead of the sheet.
        yagou = 40
        yy = 12 + yy
        gx = 0
        b = 0
        ' st grows as blocks pad it, so the pass count is fixed from the caller's length before
        ' the loop starts.
        stcount = st.Length
        For i = 1 To stcount
            ' Letters are the 'a' to 'z' range. Each takes 15 pixels, except 'm' and 'w' at 22,
            ' and is drawn 4 pixels above the plain-text y.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then


                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + gx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    gx = gx + 22
                Else
                    gx = gx + 15
                End If
                b = b + 1

            Else

                ' Example '$xy$': st3 = 'xy' is drawn in fnti as one string, gx moves 64 pixels
                ' and b two columns, and the closing '$' is left for the pass-end Remove.
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "


                    stpos = st.IndexOf("$")
                    st3 = Strings.Left(st, stpos)
                    st4 = ""

                    For k = 1 To (st3.Length + 2)
                        st4 = st4 & " "
                    Next


                    st = st.Remove(0, stpos) & st4


                    g3.DrawString(st3, fnti, Brushes.Black, xx + gx + 3, yy)
                    gx = gx + st3.Length * 32
                    b = b + st3.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then

                        g3.DrawString("2", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                        gx = gx + 12
                        b = b + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then

                            g3.DrawString("3", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                            gx = gx + 12
                            b = b + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + gx + 3, yy)
                                gx = gx + 12
                                b = b + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + gx + 3, yy)
                                    gx = gx + 12
                                    b = b + 1
                                Else

                                    If Strings.Left(st, 1) = "Í" Then


                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        ' Here the whole 50 × 100 tile is filled white, so the
                                        ' stretched bracket covers a 50 × 200 box from yy - 12.
                                        g3.DrawImage(img4, xx + gx + 5, yy - 12, 50, 200)
                                        gx = gx + 11
                                        b = b + 1

                                    Else

                                        ' Closing brackets place their tile 2 pixels further left
                                        ' than opening ones, at gx + 3, but draw the glyph 3
                                        ' pixels further right inside it (-4 against -7). They
                                        ' advance 12 pixels against 11.
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                                            g3.DrawImage(img4, xx + gx + 3, yy - 12, 50, 200)
                                            gx = gx + 14 - 5 + 3
                                            b = b + 1

                                        Else

                                            If Strings.Left(st, 1) = "Ú" Then


                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img4, xx + gx + 5, yy - 12, 50, 200)
                                                gx = gx + 11
                                                b = b + 1

                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then

                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img4, xx + gx + 3, yy - 12, 50, 200)
                                                    gx = gx + 14 - 5 + 3
                                                    b = b + 1

                                                Else
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) & "   "


                                                        stpos = st.IndexOf("&")
                                                        st3 = Strings.Left(st, stpos)
                                                        st4 = ""
                                                        For k = 1 To (st3.Length + 2)
                                                            st4 = st4 & " "
                                                        Next
                                                        st = st.Remove(0, stpos) & st4


                                                        ' The root sign uses fnt and the letters fntcc
                                                        ' regardless of the bold option.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + gx + 3, yy)

                                                        ' Example '&2&': the sign goes at gx0 + 3, and gx
                                                        ' moves 19, then 15 more for the '2', reaching gx0 +
                                                        ' 34. The overline therefore runs from xx + gx0 + 28
                                                        ' to xx + gx0 + 39 at yy + 1.
                                                        gx = gx + 19
                                                        b = b + 1
                                                        stgetu = st3
                                                        For kk1 = 1 To st3.Length
                                                            If Strings.Left(stgetu, 1) >= "a" And Strings.Left(stgetu, i) < "{" Then

                                                                ' Each enclosed letter takes 18 pixels at yy - 3.
                                                                ' Digits and signs from the apostrophe to '9' take
                                                                ' 15 pixels and anything else takes 23, both at yy +
                                                                ' 1.
                                                                g3.DrawString(Strings.Left(stgetu, 1), fntcc, Brushes.Black, xx + gx, yy - 6 + 3)
                                                                If Strings.Left(stgetu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    gx = gx + 18
                                                                Else
                                                                    gx = gx + 18
                                                                End If

                                                                b = b + 1
                                                            Else

                                                                If Strings.Left(stgetu, 1) = "^" Then

                                                                    ' The small '2' here is drawn at gx itself, with no
                                                                    ' 4-pixel nudge, and advances 10 pixels.
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + gx, yy)

                                                                    gx = gx + 10
                                                                    b = b + 1
                                                                Else
                                                                    If Strings.Left(stgetu, 1) >= "'" And Strings.Left(stgetu, 1) < ":" Then

                                                                        g3.DrawString(Strings.Left(stgetu, 1), fnt, Brushes.Black, xx + gx, yy - 6 + 7)

                                                                        gx = gx + 15
                                                                        b = b + 1
                                                                    Else

                                                                        g3.DrawString(Strings.Left(stgetu, 1), fnt, Brushes.Black, xx + gx, yy - 6 + 7)

                                                                        gx = gx + 23
                                                                        b = b + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            stgetu = stgetu.Remove(0, 1)

                                                        Next
                                                        ' The overline start is worked back from the end
                                                        ' position, 16 pixels per enclosed character less
                                                        ' 10, not taken from a stored start point.
                                                        g3.DrawLine(pen1b, xx + gx - st3.Length * 16 + 10, yy + 1, xx + gx + 5, yy + 1)
                                                    Else
                                                        ' The '@' and '¢' blocks work as in gyou2, drawn on
                                                        ' g3: 16 pixels a character, plus the arc for '¢'.
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) & "   "


                                                            stpos = st.IndexOf("@")
                                                            st3 = Strings.Left(st, stpos)
                                                            st4 = ""
                                                            For k = 1 To (st3.Length + 2)
                                                                st4 = st4 & " "
                                                            Next
                                                            st = st.Remove(0, stpos) & st4


                                                            g3.DrawString(st3, fonttype1, Brushes.Black, xx + gx + 3, yy)
                                                            gx = gx + st3.Length * 16
                                                            b = b + st3.Length

                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) & "   "


                                                                stpos = st.IndexOf("¢")
                                                                st3 = Strings.Left(st, stpos)
                                                                st4 = ""
                                                                For k = 1 To (st3.Length + 2)
                                                                    st4 = st4 & " "
                                                                Next
                                                                st = st.Remove(0, stpos) & st4


                                                                g3.DrawString(st3, fonttype1, Brushes.Black, xx + gx + 3, yy)
                                                                If st3.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + gx + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + gx + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                gx = gx + st3.Length * 16
                                                                b = b + st3.Length
                                                            Else
                                                                ' 'Æ' and '^' draw at the same offsets and advance
                                                                ' by the same amounts as in gyou2's main text.
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + gx + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + gx + 3, yy + 8)
                                                                    gx = gx + 17
                                                                    b = b + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + gx + 3, yy)
                                                                        gx = gx + 12
                                                                        b = b + 1
                                                                    Else

                                                                        If Strings.Left(st, 1) = "Ò" Then

                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)
                                                                            gx = gx + 12
                                                                            b = b + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + gx + 3, yy - 12)

                                                                                gx = gx + 12
                                                                                b = b + 1
                                                                            Else

                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    stpos = st.IndexOf("/")
                                                                                    hamifx = Strings.Left(st, stpos)

                                                                                    st = st.Remove(0, stpos + 1) & "                   　  "
                                                                                    stpos = st.IndexOf("#")
                                                                                    hamiabzx = Strings.Left(st, stpos)
                                                                                    st = st.Remove(0, stpos) & "                    　 "

                                                                                    gx = gx + 2
                                                                                    ' The '0' and denominator-'1' shortcuts match
                                                                                    ' gyou2's: a lone 0, or the numerator drawn inline
                                                                                    ' at 15 pixels a character.
                                                                                    If hamifx = "0" Then

                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + gx, yy)
                                                                                        gx = gx + 15
                                                                                        b = b + 1
                                                                                    Else

                                                                                        If hamiabzx = "1" Then

                                                                                            g3.DrawString(hamifx, fonttype1, Brushes.Black, xx + gx, yy)
                                                                                            gx = gx + hamifx.Length * 15
                                                                                            b = b + hamifx.ToString.Length

                                                                                        Else
                                                                                            ' Example '1/12': fx = 7, so the '1' is drawn at xx
                                                                                            ' + gx + 12 while the denominator starts at xx + gx
                                                                                            ' + 5.
                                                                                            If hamifx.ToString.Length < hamiabzx.ToString.Length Then
                                                                                                fx = (hamiabzx.ToString.Length - hamifx.ToString.Length) * 7
                                                                                                ixx = xx + gx + 5
                                                                                                nisen = 0
                                                                                                hfx = 0
                                                                                                hx2 = 0
                                                                                                hflag = 0
                                                                                                hx = 0

                                                                                                For kk1 = 0 To hamifx.Length - 1
                                                                                                    If hamifx.Substring(kk1, 1) = "√" Then

                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, ixx + fx, yy - 12)
                                                                                                        hfx = ixx + 15 + 5
                                                                                                        ixx = ixx + 15 + 2
                                                                                                        ' In this form the numerator's root overline is
                                                                                                        ' drawn at once. It starts after the sign and covers
                                                                                                        ' 15 pixels for each character from the sign to the
                                                                                                        ' end, less 7. Example: '2√3' with the sign at kk1 =
                                                                                                        ' 1 gives 15 × 2 - 7 = 23 pixels.
                                                                                                        g3.DrawLine(pen1b, ixx + fx, yy - 11, ixx + fx + 15 * (hamifx.Length - kk1) - 7, yy - 11)
                                                                                                        nisen = 6
                                                                                                        hflag = 2
                                                                                                    Else
                                                                                                        If hamifx.Substring(kk1, 1) = "Æ" Then

                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, ixx + fx, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, ixx + fx, yy - 4)
                                                                                                            ixx = ixx + 14
                                                                                                        Else
                                                                                                            ' Only '^' becomes a small digit in numerators here.
                                                                                                            ' A '~' takes the plain branch and is drawn as the
                                                                                                            ' character itself, 14 pixels wide.
                                                                                                            If hamifx.Substring(kk1, 1) = "^" Then
                                                                                                                'bunsu1
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, ixx + fx + 4, yy - 12)
                                                                                                                ixx = ixx + 10

                                                                                                            Else
                                                                                                                If hamifx.Substring(kk1, 1) >= "a" And hamifx.Substring(kk1, 1) <= "z" Then
                                                                                                                    'bunsu1
                                                                                                                    g3.DrawString(hamifx.Substring(kk1, 1), fonttype3, Brushes.Black, ixx + fx, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    'bunsu1
                                                                                                                    g3.DrawString(hamifx.Substring(kk1, 1), fonttype1, Brushes.Black, ixx + fx, yy - 12)
                                                                                                                End If


                                                                                                                ixx = ixx + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If hflag = 2 Then
                                                                                                        If hamifx.Substring(kk1, 1) = "+" Or hamifx.Substring(kk1, 1) = "-" Then
                                                                                                            hx = ixx + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next


                                                                                                ' Denominator glyphs take the 15-pixel pitch from xx
                                                                                                ' + gx + 5: letters in fonttype3 at yy + 8,
                                                                                                ' everything else in fonttype1 at yy + 11.
                                                                                                For kk1 = 0 To hamiabzx.Length - 1
                                                                                                    If hamiabzx.Substring(kk1, 1) >= "a" And hamiabzx.Substring(kk1, 1) <= "z" Then
                                                                                                        g3.DrawString(hamiabzx.Substring(kk1, 1), fonttype3, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 12 - 5 + 2)

                                                                                                    Else

                                                                                                        g3.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + 15 * kk1, 23 + yy - 12)

                                                                                                    End If
                                                                                                Next


                                                                                                ' Example '1/12': h = 31, the bar runs from xx + gx
                                                                                                ' + 5 to xx + gx + 44, and gx moves 43. gyou2 draws
                                                                                                ' the same fraction with the bar and the advance
                                                                                                ' each 5 pixels longer.
                                                                                                h = hamiabzx.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + gx + 5, 25 + yy - 12, xx + gx + h + 13, 25 + yy - 12)
                                                                                                gx = gx + h + 7 + 5
                                                                                                b = b + hamiabzx.ToString.Length + 1
                                                                                            Else
                                                                                                ' For a numerator at least as long as the
                                                                                                ' denominator, the denominator moves right by fx
                                                                                                ' plus hflag. The numerator's root overline is drawn
                                                                                                ' after the loop, cut at a following '+' or '-'.
                                                                                                fx = (hamifx.ToString.Length - hamiabzx.ToString.Length) * 7
                                                                                                ixx = xx + gx + 5
                                                                                                nisen = 0
                                                                                                hfx = 0
                                                                                                hx2 = 0
                                                                                                hflag = 0
                                                                                                hx = 0

                                                                                                For kk1 = 0 To hamifx.Length - 1
                                                                                                    If hamifx.Substring(kk1, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, ixx, yy - 12)

                                                                                                        hfx = ixx + 15 + 5
                                                                                                        ixx = ixx + 15 + 2
                                                                                                        nisen = 6
                                                                                                        hflag = 2
                                                                                                    Else
                                                                                                        If hamifx.Substring(kk1, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, ixx, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, ixx, yy - 4)
                                                                                                            ixx = ixx + 14
                                                                                                        Else
                                                                                                            If hamifx.Substring(kk1, 1) = "^" Then

                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, ixx + 4, yy - 12)

                                                                                                                ixx = ixx + 10
                                                                                                            Else
                                                                                                                If hamifx.Substring(kk1, 1) >= "a" And hamifx.Substring(kk1, 1) <= "z" Then
                                                                                                                    g3.DrawString(hamifx.Substring(kk1, 1), fonttype3, Brushes.Black, ixx, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(hamifx.Substring(kk1, 1), fonttype1, Brushes.Black, ixx, yy - 12)
                                                                                                                End If

                                                                                                                ixx = ixx + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If hflag = 2 Then
                                                                                                        If hamifx.Substring(kk1, 1) = "+" Or hamifx.Substring(kk1, 1) = "-" Then
                                                                                                            hx = ixx + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                If hflag = 2 Then
                                                                                                    hx2 = ixx + 5

                                                                                                    If hx2 > hx And hx > 0 Then
                                                                                                        g3.DrawLine(pen1b, hfx, yy - 11, hx, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, hfx, yy - 11, hx2, yy - 11)
                                                                                                    End If
                                                                                                End If

                                                                                                For kk1 = 0 To hamiabzx.Length - 1
                                                                                                    If hamiabzx.Substring(kk1, 1) >= "a" And hamiabzx.Substring(kk1, 1) <= "z" Then
                                                                                                        g3.DrawString(hamiabzx.Substring(kk1, 1), fonttype3, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 12 - 5 + 2)

                                                                                                    Else
                                                                                                        g3.DrawString(hamiabzx.Substring(kk1, 1), fonttype1, Brushes.Black, xx + gx + 5 + fx + hflag + 15 * kk1, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' Bar and advance match gyou2's form for a longer
                                                                                                ' numerator: '12/5' moves gx 40, and '√3/2' moves it
                                                                                                ' 46.
                                                                                                h = hamifx.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + gx + 5, 25 + yy - 12, xx + gx + h + 7 + nisen, 25 + yy - 12)
                                                                                                gx = gx + h + 7 + 5 + nisen - 5
                                                                                                b = b + hamifx.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                Else
                                                                                    ' Plain characters advance 14 or 28 pixels by
                                                                                    ' Shift_JIS width, with '°' at 12, as in gyou2. Here
                                                                                    ' no '¶' overline is pending to close afterwards.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + gx, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        gx = gx + 14
                                                                                        b = b + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            gx = gx + 12
                                                                                        Else
                                                                                            gx = gx + 28
                                                                                        End If
                                                                                        b = b + 2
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
            ' The wrap limit is the same as gyou2's, but img3 is only 300 pixels wide. For
            ' example, su = 10 allows 20 columns or 270 pixels from xx before a line wraps.
            If b >= su * 2 Or gx > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + gx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                a = gx
                b = 0
                yy = yy + yagou
                gx = 0
            End If
            st = st.Remove(0, 1)
        Next

        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet once, when the form loads: the question half from y = 0 and the
    ''' answer half from y = 1040, both on img. Settings are read from Form71's controls and arrays
    ''' at this moment, so later changes there do not reach this sheet. When moniti(1) is not 1, 2,
    ''' 22, 3 or 4, only the titles are drawn.
    ''' </summary>
    Private Sub Form72_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim k As Integer
        Dim a As Integer
        Dim b As Integer
        Dim st As String
        Dim stb As String
        Dim stc As String
        Dim ste As String
        Dim j As Integer

        ' fonttype1 to fonttype4 must be set before any gyou2 call below; RadioButton1 picks the
        ' bold set.
        If Form71.RadioButton1.Checked Then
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
        ' Indices 0 to 100 of each array are copied; mondai(101) to mondai(120) stay Nothing.
        ' mondai(0) is the heading and 1 to 10 are the questions; monstkota is read up to index 80
        ' in mode 3. A heading or monkotas entry that is Nothing makes gyou2 throw on st.Length.
        For i = 0 To 100
            mondai(i) = Form71.mondai(i)
            moniti(i) = Form71.moniti(i)
            monstkota(i) = Form71.monstkota(i)
            monkotas(i) = Form71.monkotas(i)
        Next
        ' A new Bitmap starts transparent; filling it white gives the printed and copied sheet a
        ' white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        '↓↓↓↓↓↓↓↓↓↓↓↓↓タイトル↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓↓

        If Form71.RadioButton40.Checked Then
            ' The title sits at x = 190 with the '小テスト' prefix and at x = 100 for text from
            ' TextBox2; the name box is 550 × 60, from x 740 to 1290, inside the 1310-pixel width.
            g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' The name box is drawn only when RadioButton3 is checked. Its label starts 60 pixels
        ' right of the box's left edge and 20 below its top, and the answer half repeats both 1040
        ' pixels lower.
        If Form71.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If




        ' a = 1040 is the y offset of the answer half; with img 1950 high that leaves it 910
        ' pixels. b is the x of the mode 1 answer column: 350, or 400 when moniti(10) = 2 and 300
        ' when it is 3. Modes 2, 22 and 3 set their own b below, and mode 4 resets it to 0.
        a = 1040
        b = 350
        If moniti(10) = 2 Then b = 400
        If moniti(10) = 3 Then b = 300


        If Form71.RadioButton40.Checked Then
            ' The answer title repeats the question title 1040 pixels lower, with '解答' appended.
            g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form71.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If
        '↑↑↑↑↑↑↑↑↑↑↑↑↑↑タイトル↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑↑

        '--------------------------------------------------
        'モード１（２行）
        '--------------------------------------------------
        If moniti(1) = 1 Then '問題１
            ' All modes share this layout. Odd questions sit in the left column at x = 0, y = 75 *
            ' i + 75, even ones at x = 650, y = 75 * i, so questions 1 and 2 share y = 150, 3 and
            ' 4 share y = 300, and so on up to 9 and 10 at 750. mondai(0) goes above them at y =
            ' 90 and wraps at 40 columns.
            gyou2(0, 90, mondai(0), 20)
            ' Concatenation treats Nothing as an empty string. An empty question therefore still
            ' gets its label and keeps its slot, so positions depend on i alone.
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        ' '(10)' keeps half-width digits: it spans the same 4 columns and 56
                        ' pixels as '(１)' to '(９)', where StrConv makes the single digit
                        ' full-width.
                        gyou2(650, 75 * i, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                    End If

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード１（２行）
        If moniti(1) = 1 Then '問題１
            ' The mode 1 answer half repeats the question text, wrapping at 35 instead of 30, with
            ' up to three answer lines from monstkota(i), (i + 10) and (i + 20) at x = b, 50
            ' pixels apart, so they fit before the next question row 150 pixels lower.
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i + a, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    End If

                    ' VB treats Nothing as equal to "", so an entry that is empty or Nothing draws
                    ' nothing and leaves its slot blank.
                    If monstkota(i) <> "" Then
                        ' Right-column answers start at b + 650: 1000 by default, 1050 with
                        ' moniti(10) = 2, and 950 with moniti(10) = 3.
                        gyou2(b + 650, 75 * i + a, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(b + 650, 75 * i + a + 50, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(b + 650, 75 * i + a + 100, "=" & monstkota(i + 20), 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        ' Left-column answers start at x = b on the question's own row. The second
                        ' and third answer lines go 50 and 100 pixels lower.
                        gyou2(b, 75 * i + 75 + a, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 50, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 100, "=" & monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If
        '--------------------------------------------------
        If moniti(1) = 2 Then '問題１
            ' Modes 2, 22 and 3 draw the question half exactly as mode 1 does. Only their answer
            ' halves differ.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                    End If

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード１（２行）
        If moniti(1) = 2 Then '問題１
            ' In mode 2, b = 70 places the answers under the question from x = 70 (left) or 720
            ' (right), starting 50 pixels below it so they don't share the question's row.
            b = 70
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i + a, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    End If

                    If monstkota(i) <> "" Then
                        ' Mode 2 answers sit 50 and 100 pixels below the question row. With
                        ' question rows 150 apart, the second answer line is 50 pixels above the
                        ' next question pair.
                        gyou2(b + 650, 75 * i + a + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(b + 650, 75 * i + a + 100, "=" & monstkota(i + 10), 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 100, "=" & monstkota(i + 10), 35)
                    End If
                End If
            Next
        End If
        If moniti(1) = 22 Then '問題１
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                    End If

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード１（２行）
        If moniti(1) = 22 Then '問題１
            b = 70
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i + a, "(10)  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    End If

                    If monstkota(i) <> "" Then
                        gyou2(b + 650, 75 * i + a + 50, "=" & monstkota(i), 35)
                    End If
                    ' Mode 22 shows two answer lines: monstkota(i), then monstkota(i + 20),
                    ' falling back to monstkota(i + 10) only when (i + 20) is empty.
                    If monstkota(i + 20) <> "" Then
                        gyou2(b + 650, 75 * i + a + 100, "=" & monstkota(i + 20), 35)
                    Else
                        If monstkota(i + 10) <> "" Then
                            gyou2(b + 650, 75 * i + a + 100, "=" & monstkota(i + 10), 35)
                        End If

                    End If

                Else
                    gyou2(0, 75 * i + 75 + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 35)
                    ' Mode 22's first answer line goes 50 pixels under the question at x = 70, and
                    ' the second 100 pixels under it.
                    If monstkota(i) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(b, 75 * i + 75 + a + 100, "=" & monstkota(i + 20), 35)
                    Else
                        If monstkota(i + 10) <> "" Then
                            gyou2(b, 75 * i + 75 + a + 100, "=" & monstkota(i + 10), 35)
                        End If

                    End If

                End If
            Next
        End If
        If moniti(1) = 3 Then '問題１
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)  " & mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                    End If

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(i), 30)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード１（２行）
        If moniti(1) = 3 Then '問題１
            ' Mode 3 stacks a worked answer beside each question from x = b. monkotas(i) goes on
            ' top at b + 100, then monstkota(i + 40) to (i + 70) follow 30 pixels apart, with
            ' 2-pixel rules under the first and third lines, and '=' & monkotas(i) goes under the
            ' question at x = 70 or 720. No mondai(0) heading is drawn on this half, and the
            ' labels have no spaces after ')'.
            b = 300
            For i = 1 To 10

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i + a, "(10)" & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")" & mondai(i), 35)
                    End If

                    ' Right-column positions add 650 to the left-column ones. monkotas(i) goes at
                    ' 1050, the i + 40 line at 993, i + 50 at 1050, and i + 60 and i + 70 at 1100,
                    ' each 30 pixels below the last.
                    gyou2(b + 650 + 100, 75 * i + a, monkotas(i), 35)
                    gyou2(b + 650 + 43, 75 * i + a + 30, monstkota(i + 40), 35)
                    gyou2(b + 650 + 100, 75 * i + a + 60, monstkota(i + 50), 35)
                    gyou2(b + 650 + 150, 75 * i + a + 90, monstkota(i + 60), 35)
                    gyou2(b + 650 + 150, 75 * i + a + 120, monstkota(i + 70), 35)
                    ' The rules lie 40 and 100 pixels below the row and end at 1250. On this side
                    ' they start at 1041 and 1043, which is 9 and 7 pixels left of the 1050
                    ' column.
                    g.DrawLine(pen2b, b + 650 + 100 - 9, 75 * i + a + 40, b + 650 + 300, 75 * i + a + 40)
                    g.DrawLine(pen2b, b + 650 + 100 - 7, 75 * i + a + 100, b + 650 + 300, 75 * i + a + 100)
                    gyou2(720, 75 * i + a + 50, "=" & monkotas(i), 35)
                Else
                    gyou2(0, 75 * i + 75 + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")" & mondai(i), 35)
                    ' Left column: monkotas(i) goes at 400, the i + 40 line at 343, i + 50 at 400,
                    ' and i + 60 and i + 70 at 450.
                    gyou2(b + 100, 75 * i + 75 + a, monkotas(i), 35)
                    gyou2(b + 43, 75 * i + 75 + a + 30, monstkota(i + 40), 35)
                    gyou2(b + 100, 75 * i + 75 + a + 60, monstkota(i + 50), 35)
                    gyou2(b + 150, 75 * i + 75 + a + 90, monstkota(i + 60), 35)
                    gyou2(b + 150, 75 * i + 75 + a + 120, monstkota(i + 70), 35)
                    ' Left-column rules run from 391 to 600, at 40 and 100 pixels below the
                    ' question row.
                    g.DrawLine(pen2b, b + 100 - 9, 75 * i + 75 + a + 40, b + 300, 75 * i + 75 + a + 40)
                    g.DrawLine(pen2b, b + 100 - 9, 75 * i + 75 + a + 100, b + 300, 75 * i + 75 + a + 100)
                    gyou2(70, 75 * i + 75 + a + 50, "=" & monkotas(i), 35)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード２（2行中央）
        If moniti(10) = 3 Then
            ' j lengthens the mode 4 rule by 30 pixels, from 180 to 210, when moniti(10) = 3.
            j = 30
        Else
            j = 0
        End If
        ' Mode 4 labels carry no question text. The question is split into its three parts below,
        ' and each part is drawn by its own gyou2 call.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                st = ""
                stb = ""
                stc = ""
                ' Mode 4 expects each question as three parts split by two '\'. The part before
                ' the first goes on the first row at x + 140, the middle part on the second row at
                ' x + 100, the rest on the second row at x + 140, with a rule at y + 72 under both
                ' rows. Example 'a\b\c' gives st = 'a', stb = 'b', stc = 'c'. With fewer than two
                ' '\', IndexOf returns -1 and Substring throws.
                ste = mondai(i)
                ' IndexOf finds the first '\', and the second search runs on the remainder after
                ' it. A third '\' therefore stays inside stc and is drawn as text.
                k = ste.IndexOf("\")
                st = ste.Substring(0, k)
                ste = ste.Substring(k + 1)
                k = ste.IndexOf("\")
                stb = ste.Substring(0, k)
                stc = ste.Substring(k + 1)

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i, "(" & i.ToString() & ")", 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")", 30)
                    End If

                    ' Right-column parts: the middle part goes at 750 and the outer parts at 790.
                    ' The rule runs from 750 to 930, or to 960 with j = 30, at 72 pixels below the
                    ' row.
                    gyou2(650 + 100, 75 * i + 30, stb, 15)
                    gyou2(650 + 140, 75 * i, st, 15)
                    gyou2(650 + 140, 75 * i + 30, stc, 15)
                    g.DrawLine(pen1b, 650 + 100, 75 * i + 72, 650 + 100 + 180 + j, 75 * i + 72)
                Else
                    ' Left column: the label goes at 0, the middle part at 100 and the outer parts
                    ' at 140. The rule runs from 100 to 280, or to 310 with j = 30.
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")", 30)
                    gyou2(100, 75 * i + 75 + 30, stb, 15)
                    gyou2(140, 75 * i + 75, st, 15)
                    gyou2(140, 75 * i + 75 + 30, stc, 15)
                    g.DrawLine(pen1b, 100, 75 * i + 75 + 72, 100 + 180 + j, 75 * i + 75 + 72)
                End If
            Next
        End If
        '--------------------------------------------------
        'モード２（2行中央）
        b = 0
        ' b was reset to 0 just above, so the mode 4 answer half lines up with its question half.
        ' Each answer monkotas(i) goes 60 pixels below its question start at x + 140, wrapping at
        ' 30 columns.
        If moniti(1) = 4 Then
            ' The answer half re-splits each question in the same way, because st, stb and stc
            ' were overwritten on every pass of the first loop.
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 10
                st = ""
                stb = ""
                stc = ""
                ste = mondai(i)
                k = ste.IndexOf("\")
                st = ste.Substring(0, k)
                ste = ste.Substring(k + 1)
                k = ste.IndexOf("\")
                stb = ste.Substring(0, k)
                stc = ste.Substring(k + 1)

                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i + a, "(" & i.ToString() & ")", 30)
                    Else
                        gyou2(650, 75 * i + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")", 30)
                    End If

                    ' With b = 0, 750 + b and 750 + b + 40 equal the question half's 650 + 100 and
                    ' 650 + 140. Each part therefore sits exactly 1040 pixels below its twin.
                    gyou2(750 + b, 75 * i + 30 + a, stb, 15)
                    gyou2(750 + b + 40, 75 * i + a, st, 15)
                    gyou2(750 + b + 40, 75 * i + 30 + a, stc, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 75 * i + 72 + a, 650 + b + 100 + 180 + j, 75 * i + 72 + a)
                    ' gyou2 moves its y down 12, so the answer text starts 72 pixels below the
                    ' row, at the y of the rule, and begins at the outer parts' x.
                    gyou2(750 + b + 40, 75 * i + 60 + a, monkotas(i), 15)
                Else
                    gyou2(0 + b, 75 * i + 75 + a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")", 30)
                    gyou2(100 + b, 75 * i + 75 + 30 + a, stb, 15)
                    gyou2(100 + b + 40, 75 * i + 75 + a, st, 15)
                    gyou2(100 + b + 40, 75 * i + 75 + 30 + a, stc, 15)
                    g.DrawLine(pen1b, 100 + b, 75 * i + 75 + 72 + a, 100 + b + 180 + j, 75 * i + 75 + 72 + a)
                    gyou2(100 + b + 40, 75 * i + 75 + 60 + a, monkotas(i), 15)
                End If
            Next
        End If
        ' Printing and the clipboard copy both read the sheet from PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation and, on Yes, puts the sheet bitmap shown in the picture on the
    ''' clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim answer As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If answer = DialogResult.Yes Then
            With Me.PictureBox1
                ' The Nothing test covers a click that arrives before Load has assigned the image.
                If Not .Image Is Nothing Then
                    ' True keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
