Imports System.Text

''' <summary>
''' Builds a one-page worksheet image. Form76_Load reads problem data and settings from Form71's
''' default instance. It draws a question half and an answer half 1040 px lower on img, then hands
''' img to PictureBox1. gyou2 turns each marked-up string into text, fractions, roots and brackets
''' on img through g, wrapping as it goes. gyou23 does the same onto img3 through g3. Both depend on
''' fonttype1 to fonttype3, which only Form76_Load assigns. Button1 prints PictureBox1's image
''' scaled into the page margins. Clicking the picture copies it to the clipboard.
''' </summary>
Public Class Form76
    Private memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Field initialisers such as this one run when the form instance is constructed, before
    ''' Form76_Load. Every Graphics object below therefore already exists by the time any drawing
    ''' method runs.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Both halves of the sheet share this 1310x1940 bitmap. The question half starts at y 0 and
    ''' the answer half at y 1040, which leaves 900 px for answers before the bottom edge. A new
    ''' Bitmap starts out transparent, so Form76_Load whitens it before anything is drawn.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940) 'PictureBox1表示用

    ''' <summary>
    ''' g draws on img, the sheet shown in PictureBox1. The headers, every gyou2 call and gkakko go
    ''' here.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)

    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img3 As New Bitmap(300, 600)

    ''' <summary>
    ''' g3 is the target of gyou23 and kakko, on a separate 300x600 image.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font objects are built once per form and shared by every drawing call. Form76_Load copies
    ''' one of two sets into fonttype1 to fonttype4. The others are passed to DrawString directly:
    ''' fntc by kakko and gkakko, fnti by the exponent token, fntt inside radicands, and fnt with
    ''' fntcc in gyou23's radical.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23) 'cm用
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' The two 40 pt title fonts reach the sheet only through fonttype4. Which one is used depends
    ''' on the RadioButton1 test in Form76_Load.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb differ only by weight. Form76_Load gives one of them to fonttype3, which
    ''' draws the a to z variable letters in italic in both gyou2 and gyou23, including inside
    ''' fractions.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)

    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt is used directly by the radicand branches of gyou2 and gyou23, not through fonttype2. A
    ''' small 2, 3 or 4 inside a root therefore stays regular weight even when the bold set is
    ''' chosen.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12) '上付き用
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold) '上付き用
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    'Pen
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' pen1b draws the name box, every fraction bar, root bar and arc in gyou2 and gyou23, and the
    ''' mode 4 bars. pen2b draws the 2 px bars of the mode 3 answer layout.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random
    ''' <summary>
    ''' Arrays hold slots 0 to 100, and mondai holds 0 to 120. Form76_Load fills slots 0 to 100 of
    ''' each from Form71.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' monkotas(k) is the final answer for problem k. Mode 3 draws it at the head of the step
    ''' column and again after "=" under the problem. Mode 4 draws it below the bar on the answer
    ''' half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) is the instruction line drawn above the six problems. mondai(k), for each k taken
    ''' from kotaiti, is the problem text, and mode 4 splits it into three parts separated by
    ''' backslashes.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' monstkota holds working steps in slots offset from the problem index. Mode 1 reads k, k+10
    ''' and k+20, and mode 3 reads k+40 through k+80 in steps of ten.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Assigned in Form76_Load. They stay Nothing until then, so gyou2 and gyou23 cannot draw
    ''' before the form loads.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    ''' <summary>
    ''' fonttype4 is used only for the two titles drawn in Form76_Load.
    ''' </summary>
    Dim fonttype4 As Font

    ''' <summary>
    ''' Width test for gyou2 and gyou23. Shift_JIS gives one byte for a half-width character and two
    ''' bytes for a full-width one. Characters Shift_JIS cannot encode are replaced by a one-byte
    ''' "?", so they count as half-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' GetByteCount measures the whole string, so comparing the result with Length tells
        ' whether every character is single-byte. gyou2 and gyou23 only ever pass one character,
        ' Strings.Left(st, 1). For "A" it returns 1, and for "Aあ" it returns 3 against a length of
        ' 2.
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' For sRight("abcde", 2), 2 <= 5, so Substring(3) returns "de". sRight("ab", 5) returns
        ' "ab" unchanged, and an iLength of 0 gives an empty string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' sLeft("abcde", 2) returns "ab". sLeft("ab", 5) returns "ab" unchanged, and an iLength of
        ' 0 gives an empty string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' Builds a fresh PrintDocument on every click. The page itself is drawn by pd_PrintPage.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Each click creates a new PrintDocument, so the AddHandler below attaches to a fresh
        ' object every time. pd_PrintPage therefore runs once per printed page and does not pile
        ' up handlers from earlier clicks.
        Dim pd As New System.Drawing.Printing.PrintDocument

        'PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログ
        Dim dg As New PrintDialog() With {.Document = pd}

        'ページ設定ダイアログ
        Dim pg As New PageSetupDialog() With {.Document = pd}
        ' With EnableMetric on, the dialog shows margins in millimetres and converts them back to
        ' hundredths of an inch when storing them. The 150 values below therefore appear as about
        ' 38.1 mm.
        pg.EnableMetric = True

        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. The page-setup
        ' dialog works on pd's default page settings, so these values reach pd_PrintPage. Setting
        ' them before ShowDialog makes them the dialog's starting values.
        pg.PageSettings.Margins.Top = 150
        pg.PageSettings.Margins.Bottom = 150
        pg.PageSettings.Margins.Right = 150
        pg.PageSettings.Margins.Left = 150
        ' The printer is chosen first and page setup comes second. Cancelling either dialog prints
        ' nothing.
        If dg.ShowDialog() = DialogResult.OK Then
            If pg.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage once per page until HasMorePages is False. pd_PrintPage
                ' always sets it to False, so exactly one page is produced per print.
                pd.Print()
            End If
        End If
        ' The dialogs and the document are disposed whether the user printed or cancelled, as long
        ' as nothing above throws.
        pg.Dispose()
        dg.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the whole sheet on a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' MarginBounds is the area inside the margins, in hundredths of an inch, taken from the
        ' page settings the dialogs left on pd. DrawImage with a destination rectangle stretches
        ' the image to fill it, scaling width and height separately. For an 850x1100 page with 150
        ' margins, the box is 550x800. That is proportionally a little wider than 1310x1940, so
        ' the sheet stretches slightly more across than down.
        Dim rectHeader As Rectangle = e.MarginBounds
        '枠内に画像を収めて描画
        e.Graphics.DrawImage(PictureBox1.Image, rectHeader)
        ' Quiz and answer sheet share one image, so everything is printed on a single page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' bai is the drawn height in pixels. The 30x60 brace tile is stretched to it, so 120 doubles
    ''' the brace. The tile's white background covers the area it is drawn over on img3.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' A new 30x60 tile is built and disposed on every call, so nothing carries over between
        ' calls. The brace is drawn in fntc at the tile's top-left corner over a white fill.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The tile's top-left corner goes 10 px left of and 13 px above (xx, yy). For xx = 100, yy
        ' = 200 and bai = 120, the brace fills x 90 to 120 and y 187 to 307, with its 60 px tile
        ' stretched to twice its height.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai) '倍
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but drawn onto the main sheet through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim gb As Graphics = Graphics.FromImage(img)
        gb.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gb.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Placement matches kakko. For bai = 60 the tile is copied 1:1 with its top-left corner at
        ' (xx - 10, yy - 13), and its white fill hides whatever was on img under those 30x60
        ' pixels.
        g.DrawImage(img, xx - 10, yy - 13, 30, bai) '倍
        gb.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a marked-up string onto the sheet through g, starting at (xx, yy), wrapping at su
    ''' full-width characters. Single marker characters and delimited tokens select fractions,
    ''' roots, exponents, arcs and brackets. han is the pixel offset within the current line, and
    ''' zen is the width used so far in half-width units. fonttype1 to fonttype3 must be set before
    ''' the first call.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' gyou is the line pitch and ruiji only counts passes. ii is reused within one fraction:
        ' first as the centring offset, then as the bar length.
        Dim han, zen, gyou, ruiji, ii As Integer
        Dim hoo As Integer
        Dim ii2 As Integer
        ' ii3 holds the end x of a numerator radical bar. ii4 is a 2 px shift applied to the
        ' denominator when the numerator held a √.
        Dim ii3, ii4 As Integer
        Dim stf, sts, stu As String
        Dim itetsu As Integer
        ' itetsu is the start x of a bar. It is relative to xx in the root token and absolute in
        ' fractions. itetsux and itetsusu place the numerator radical bar when the numerator is
        ' the shorter part. itetsu2 carries the ¶ bar start from one pass to the next.
        Dim itetsux, itetsusu, itetsu2 As Integer
        Dim kz As Integer
        Dim ik As Integer
        ' imojisu is the x where a numerator radical bar stops at a following "+" or "-". It is
        ' reset to 0 for each fraction, and 0 means no sign was seen.
        Dim imojisu As Integer
        ' pointyy is 6 once a √ has been seen in the numerator and 0 otherwise. In the
        ' longer-numerator branch it lengthens both the fraction bar and the advance by 6 px.
        Dim pointyy As Integer
        ' itetsulen is the x where the numerator radical bar starts, 20 px past the position of
        ' the √.
        Dim itetsulen As Integer
        ' bmp is a 50x100 scratch tile for brackets and the ¶ radical. It is created per call and
        ' starts transparent. Rows that a later token does not whiten keep what earlier tokens in
        ' the same call drew there.
        Dim bmp As New Bitmap(50, 100)
        Dim gb As Graphics = Graphics.FromImage(bmp)
        Dim flg As Boolean = False '根号が長いよう用 flg
        Dim flg2 As Boolean = False  '上の根号
        ' flg3 is set when a √ appears in the denominator of the longer-numerator branch, and
        ' cleared as soon as that √'s bar is drawn.
        Dim flg3 As Boolean = False
        ' Each wrapped line starts 40 px below the previous one.
        gyou = 40
        ' Text is drawn 12 px below the yy passed in. Fraction numerators are drawn 12 px above
        ' that, so a fraction's top reaches the caller's yy.
        yy = 12 + yy '7行目までの座標
        han = 0
        zen = 0
        ' The loop bound is read once, from st's length at entry. Each pass consumes at least the
        ' first character (the Remove at the end of the pass), and a multi-character token
        ' consumes its whole body in one pass. The padding spaces appended after each token keep
        ' enough characters in st for the remaining fixed number of passes. Those trailing spaces
        ' are then drawn as half-width blanks and still count toward the line width.
        For ruiji = 1 To st.Length
            ' "Þ" and "Ý" turn flg on and off. They draw nothing and advance neither han nor zen.
            ' flg only affects how plain denominator characters are placed inside later fractions.
            If Strings.Left(st, 1) = "Þ" Then
                flg = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    flg = False

                Else
                    ' Only a to z reach this branch, because "{" comes right after "z" in
                    ' character order. Lowercase letters are variables and use fonttype3.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, ruiji) < "{" Then
                        ' Letters are drawn at yy - 4, 4 px higher than plain characters, which
                        ' are drawn at yy.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + han, yy - 6 + 2)
                        ' "m" and "w" get 22 px instead of 15 px because they are wider in the
                        ' italic font.
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            han = han + 22
                        Else
                            han = han + 15
                        End If

                        ' zen counts one unit per letter whatever its pixel advance. The pixel
                        ' limit and the unit limit can therefore be reached at different times.
                        zen = zen + 1
                    Else
                        ' Exponent token, written as "$text$". The whole body is drawn as one
                        ' italic string and advances 32 px per character.
                        If Strings.Left(st, 1) = "$" Then '累乗の値を取得
                            st = st.Remove(0, 1)
                            ' The token body is whatever lies between this marker and the next
                            ' "$". The closing "$" must be present: without it IndexOf returns -1.
                            ' The spaces added here and the sts.Length + 2 spaces added below
                            ' replace what the token removes, so st never runs short before the
                            ' loop ends.
                            st = st & "   " '小さい文字の幅を取得する都合
                            ' kz is measured after the opening $ has been removed, so it equals
                            ' the body length. For "$ab$xyz", st becomes "ab$xyz   ", kz = 2 and
                            ' sts = "ab".
                            kz = st.IndexOf("$")
                            sts = Strings.Left(st, kz)
                            stu = ""
                            For ik = 1 To sts.Length + 2
                                stu = stu & " "
                            Next
                            ' st now starts with the closing $, which the Remove at the end of the
                            ' pass drops. In the example, st becomes "$xyz   " plus four spaces
                            ' from stu.
                            st = st.Remove(0, kz)
                            st = st & stu
                            ' The body is drawn in fnti in either font set, so the font choice
                            ' made in Form76_Load does not affect exponents.
                            g.DrawString(sts, fnti, Brushes.Black, xx + han + 3, yy)
                            han = han + sts.Length * 32
                            zen = zen + sts.Length
                        Else
                            ' "Ò" and "Ó" draw a small 2 or 3 raised 12 px above the row.
                            If Strings.Left(st, 1) = "Ò" Then '学年
                                g.DrawString("2", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                                han = han + 12
                                zen = zen + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then '学期
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                                    han = han + 12
                                    zen = zen + 1
                                Else
                                    ' "~" and "¡" draw a small 3 or 4 at the row's own top offset,
                                    ' not raised.
                                    If Strings.Left(st, 1) = "~" Then '下付き文字9 進数の3
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + han + 3, yy + 0)
                                        han = han + 12
                                        zen = zen + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then '下付き文字　学期番号
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + han + 3, yy + 0)
                                            han = han + 12
                                            zen = zen + 1
                                        Else
                                            ' A bracket is drawn into the top of the scratch tile.
                                            ' The tile is placed at twice its height, so the
                                            ' bracket spans the two rows of a fraction. The tile's
                                            ' whitened area covers whatever was already drawn
                                            ' below it on the sheet.
                                            If Strings.Left(st, 1) = "Í" Then '（掛
                                                ' The tile is stretched from 100 px to 200 px high,
                                                ' so its 35 whitened rows cover 70 px of the sheet,
                                                ' from yy - 12 to yy + 58. Rows below row 35 keep
                                                ' whatever was in the tile: transparent on a fresh
                                                ' tile, or white after a ¶ token earlier in the same
                                                ' call.
                                                gb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                gb.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(bmp, xx + han + 5, yy - 12, 50, 200)

                                                ' An opening bracket advances 11 px. The closing
                                                ' bracket advances 14 - 5 + 3 = 12 px.
                                                han = han + 11
                                                zen = zen + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then '/）掛
                                                    gb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    gb.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    ' The closing bracket's tile goes 2 px further left
                                                    ' than the opening one (han + 3 against han + 5).
                                                    ' Its glyph sits at -4 inside the tile instead of
                                                    ' -7.
                                                    g.DrawImage(bmp, xx + han + 3, yy - 12, 50, 200)
                                                    han = han + 14 - 5 + 3
                                                    zen = zen + 1
                                                Else
                                                    ' "Ú" and "Ù" are brace counterparts of "Í" and "Ì",
                                                    ' with the same offsets and advances.
                                                    If Strings.Left(st, 1) = "Ú" Then '分子合併
                                                        gb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        gb.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(bmp, xx + han + 5, yy - 12, 50, 200)

                                                        han = han + 11
                                                        zen = zen + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then '分母合併
                                                            gb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            gb.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(bmp, xx + han + 3, yy - 12, 50, 200)
                                                            han = han + 14 - 5 + 3
                                                            zen = zen + 1
                                                        Else
                                                            ' Root token, written as "&radicand&". The √ and
                                                            ' each radicand character are drawn one at a time,
                                                            ' then a bar is drawn over them at yy + 1.
                                                            If Strings.Left(st, 1) = "&" Then '根号
                                                                st = st.Remove(0, 1)
                                                                st = st & "   "
                                                                ' The body is cut like the exponent token. For
                                                                ' "&2x&", sts = "2x", and the closing & stays at
                                                                ' position 0 for the Remove at the end of the pass.
                                                                kz = st.IndexOf("&")
                                                                sts = Strings.Left(st, kz)
                                                                stu = ""
                                                                For ik = 1 To sts.Length + 2
                                                                    stu = stu & " "
                                                                Next
                                                                st = st.Remove(0, kz)
                                                                st = st & stu
                                                                ' The √ is drawn at row height yy, not raised. The
                                                                ' radicand begins 19 px right of where han stood
                                                                ' before the sign.
                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + han + 3, yy)
                                                                ' The bar starts 22 px past the position where the √
                                                                ' is drawn, that is, 3 px into the radicand. For
                                                                ' "&12&" starting at han = h, the digits take 15 px
                                                                ' each, so the bar runs from xx+h+22 to xx+h+54.
                                                                itetsu = han + 19 + 3
                                                                han = han + 19
                                                                zen = zen + 1

                                                                ' stf is a working copy that the inner loop shortens
                                                                ' by one character per step. st itself is left
                                                                ' untouched while the radicand is drawn.
                                                                stf = sts
                                                                For ik = 1 To sts.Length
                                                                    If Strings.Left(stf, 1) >= "a" And Strings.Left(stf, ruiji) < "{" Then
                                                                        ' Radicand letters are drawn at yy - 3 and advance
                                                                        ' 18 px each, against 15 or 22 px outside a root.
                                                                        g.DrawString(Strings.Left(stf, 1), fonttype3, Brushes.Black, xx + han, yy - 6 + 3)
                                                                        If Strings.Left(stf, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            han = han + 18
                                                                        Else
                                                                            han = han + 18
                                                                        End If

                                                                        zen = zen + 1
                                                                    Else
                                                                        ' Inside a radicand, "^", "~" and "¡" become small
                                                                        ' 2, 3 and 4, each 10 px wide.
                                                                        If Strings.Left(stf, 1) = "^" Then
                                                                            ' The small digit goes 4 px right of han at yy, 1 px
                                                                            ' above the radicand digits, which are drawn at yy +
                                                                            ' 1.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + han + 4, yy)
                                                                            han = han + 10
                                                                            zen = zen + 1
                                                                        Else
                                                                            If Strings.Left(stf, 1) = "~" Then
                                                                                g.DrawString("3", fntt, Brushes.Black, xx + han + 4, yy)
                                                                                han = han + 10
                                                                                zen = zen + 1
                                                                            Else
                                                                                If Strings.Left(stf, 1) = "¡" Then
                                                                                    g.DrawString("4", fntt, Brushes.Black, xx + han + 4, yy)
                                                                                    han = han + 10
                                                                                    zen = zen + 1
                                                                                Else
                                                                                    ' The range ' to 9 covers the ASCII digits and the
                                                                                    ' punctuation ' ( ) * + , - . /. These advance 15
                                                                                    ' px. Every other character advances 23 px.
                                                                                    If Strings.Left(stf, 1) >= "'" And Strings.Left(stf, 1) < ":" Then
                                                                                        g.DrawString(Strings.Left(stf, 1), fonttype1, Brushes.Black, xx + han, yy - 6 + 7)  '\のところでいれる
                                                                                        han = han + 15
                                                                                        zen = zen + 1
                                                                                    Else
                                                                                        g.DrawString(Strings.Left(stf, 1), fonttype1, Brushes.Black, xx + han, yy - 6 + 7)  '\のところではいらないから
                                                                                        han = han + 23
                                                                                        zen = zen + 1
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' The inner loop runs sts.Length times, and each
                                                                    ' step drops the character it drew. Left(stf, 1) is
                                                                    ' therefore always the next radicand character.
                                                                    stf = stf.Remove(0, 1)
                                                                Next
                                                                ' The bar's y, yy + 1, is the same y the radicand
                                                                ' digits are drawn at (yy - 6 + 7). The bar ends 5
                                                                ' px past the final advance.
                                                                g.DrawLine(pen1b, xx + itetsu, yy + 1, xx + han + 5, yy + 1)
                                                            Else
                                                                ' Body between "@" markers is drawn as a single
                                                                ' string, so its characters keep the font's own
                                                                ' spacing. It advances 16 px and one zen unit per
                                                                ' character.
                                                                If Strings.Left(st, 1) = "@" Then '合併させる文字
                                                                    st = st.Remove(0, 1)
                                                                    st = st & "   "
                                                                    kz = st.IndexOf("@")
                                                                    sts = Strings.Left(st, kz)
                                                                    stu = ""
                                                                    For ik = 1 To sts.Length + 2
                                                                        stu = stu & " "
                                                                    Next
                                                                    st = st.Remove(0, kz)
                                                                    st = st & stu
                                                                    g.DrawString(sts, fonttype1, Brushes.Black, xx + han + 3, yy)
                                                                    han = han + sts.Length * 16
                                                                    zen = zen + sts.Length
                                                                Else
                                                                    ' Arc token, written as "¢text¢". An arc from 185°
                                                                    ' sweeping 170° is the upper half of a 10 px-high
                                                                    ' ellipse, drawn just above the text. It is 24 px
                                                                    ' wide for two characters and 36 px otherwise.
                                                                    If Strings.Left(st, 1) = "¢" Then '弧
                                                                        st = st.Remove(0, 1)
                                                                        st = st & "   "
                                                                        kz = st.IndexOf("¢")
                                                                        sts = Strings.Left(st, kz)
                                                                        stu = ""
                                                                        For ik = 1 To sts.Length + 2
                                                                            stu = stu & " "
                                                                        Next
                                                                        st = st.Remove(0, kz)
                                                                        st = st & stu
                                                                        g.DrawString(sts, fonttype1, Brushes.Black, xx + han + 3, yy)
                                                                        ' Only a two-character body gets the 24 px arc; one,
                                                                        ' three or more characters get 36 px. The arc's left
                                                                        ' edge is 5 px right of the text origin (han + 8
                                                                        ' against han + 3).
                                                                        If sts.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + han + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + han + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        ' The advance is 16 px per character, independent of
                                                                        ' the arc width. For example, "AB" moves han 32 px
                                                                        ' under a 24 px arc.
                                                                        han = han + sts.Length * 16
                                                                        zen = zen + sts.Length
                                                                    Else
                                                                        ' ± is built from a "+" and a "-" drawn 10 px apart,
                                                                        ' in a slot 17 px wide.
                                                                        If Strings.Left(st, 1) = "Æ" Then '±
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + han + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + han + 3, yy + 8)
                                                                            han = han + 17
                                                                            zen = zen + 1
                                                                        Else

                                                                            ' "^" outside a root or fraction is a small 2 at the
                                                                            ' row's top offset, 12 px wide.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + han + 3, yy + 0)
                                                                                han = han + 12
                                                                                zen = zen + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then '学年
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                                                                                    han = han + 12
                                                                                    zen = zen + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then '学期
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                                                                                        han = han + 12
                                                                                        zen = zen + 1
                                                                                    Else
                                                                                        ' "¶" starts a radical that covers only the next
                                                                                        ' token. The √ is drawn from a 50x100 tile stretched
                                                                                        ' to 180 px high, so it reaches below the row. flg2
                                                                                        ' and itetsu2 carry the bar's start into the next
                                                                                        ' pass.
                                                                                        If Strings.Left(st, 1) = "¶" Then '根号  横書きの下付き
                                                                                            gb.FillRectangle(Brushes.White, 0, 0, 50, 100)

                                                                                            gb.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                                                                                            ' Here the whole 100 px tile is whitened and
                                                                                            ' stretched to 180 px, 1.8 times its height. Its
                                                                                            ' white area covers the sheet from yy - 12 to yy +
                                                                                            ' 168 across 50 px. This also leaves the tile white
                                                                                            ' for any bracket drawn later in the same call.
                                                                                            g.DrawImage(bmp, xx + han + 5, yy - 12, 50, 180) '高さ
                                                                                            ' Whitens a 15x20 patch at the top of the row, 17 px
                                                                                            ' right of han, over part of the stretched glyph,
                                                                                            ' before the covered term is drawn.
                                                                                            g.FillRectangle(Brushes.White, xx + han + 12 + 5, yy - 12, 15, 20) '消してまた描く

                                                                                            ' han moves only 13 px past the sign, so the covered
                                                                                            ' token is drawn inside the stretched tile's area.
                                                                                            ' itetsu2 then lands 16 px past the value han had
                                                                                            ' before the sign.
                                                                                            han = han + 13
                                                                                            zen = zen + 1
                                                                                            flg2 = True       '下の根号
                                                                                            ' itetsu2 is an absolute sheet x, because it already
                                                                                            ' includes xx. itetsu in the "&" branch is relative
                                                                                            ' and gets xx added when the bar is drawn.
                                                                                            itetsu2 = xx + han + 3
                                                                                        Else
                                                                                            ' Fraction token, written as
                                                                                            ' "#numerator/denominator#". The numerator is cut at
                                                                                            ' the first "/" and the denominator at the next "#".
                                                                                            ' The closing "#" is left in st for the Remove at
                                                                                            ' the end of the pass. Both parts go into this one
                                                                                            ' pass, so the long padding appended twice keeps the
                                                                                            ' fixed loop count fed.
                                                                                            If Strings.Left(st, 1) = "#" Then '分数
                                                                                                st = st.Remove(0, 1)
                                                                                                st = st & "  "
                                                                                                ' For "#3/12#x", removing the opening # and padding
                                                                                                ' gives kz = 1 and sts = "3". Remove(0, 2) then
                                                                                                ' leaves "12#x" plus padding, giving kz = 2 and stu
                                                                                                ' = "12", and st is left starting with "#x". Both
                                                                                                ' the "/" and the closing "#" must be present,
                                                                                                ' because Strings.Left throws on the -1 that IndexOf
                                                                                                ' returns when one is missing.
                                                                                                kz = st.IndexOf("/")
                                                                                                sts = Strings.Left(st, kz)
                                                                                                st = st.Remove(0, kz + 1)
                                                                                                st = st & "                   　  "  '幅が足らない場合があるため添加
                                                                                                kz = st.IndexOf("#")
                                                                                                stu = Strings.Left(st, kz)
                                                                                                st = st.Remove(0, kz)
                                                                                                st = st & "                    　 "
                                                                                                ' The 2 px gap is added before every fraction form,
                                                                                                ' including the bare 0 and the whole-number form.
                                                                                                han = han + 2
                                                                                                ' A zero numerator is drawn as a bare "0", whatever
                                                                                                ' the denominator is.
                                                                                                If sts = "0" Then
                                                                                                    g.DrawString("0", fonttype1, Brushes.Black, xx + han, yy + 0)
                                                                                                    han = han + 15
                                                                                                    zen = zen + 1

                                                                                                Else

                                                                                                    ' A denominator of exactly "1" draws only the
                                                                                                    ' numerator, with no bar. The width is 15 px per
                                                                                                    ' numerator character.
                                                                                                    If stu = "1" Then


                                                                                                        g.DrawString(sts, fonttype1, Brushes.Black, xx + han, yy + 0)
                                                                                                        han = han + sts.Length * 15
                                                                                                        zen = zen + sts.ToString.Length


                                                                                                    Else

                                                                                                        ' The shorter part is centred over the longer one at
                                                                                                        ' 7 px per character of length difference, half of
                                                                                                        ' the 14 px pitch used for numerator characters. For
                                                                                                        ' "#3/12#", ii = (2 - 1) * 7 = 7, so the "3" starts
                                                                                                        ' 7 px right of the first denominator digit.
                                                                                                        If sts.ToString.Length < stu.ToString.Length Then
                                                                                                            ' In this branch the numerator is shifted by ii, and
                                                                                                            ' the denominator starts at xx + han + 5.
                                                                                                            ii = (stu.ToString.Length - sts.ToString.Length) * 7
                                                                                                            ii2 = xx + han + 5
                                                                                                            pointyy = 0 '根号行数に

                                                                                                            itetsulen = 0
                                                                                                            ii3 = 0
                                                                                                            ii4 = 0
                                                                                                            imojisu = 0

                                                                                                            ' Numerator characters are placed by an accumulating
                                                                                                            ' ii2: 14 px per ordinary character, 10 px for a
                                                                                                            ' small 2 or 3, and 17 px for a √. All are drawn at
                                                                                                            ' about yy - 12, plus the centring offset ii.
                                                                                                            For ik = 0 To sts.Length - 1
                                                                                                                If sts.Substring(ik, 1) = "√" Then
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, ii2 + ii, yy - 12)
                                                                                                                    itetsulen = ii2 + 15 + 5
                                                                                                                    ii2 = ii2 + 15 + 2
                                                                                                                    ' pointyy = 6 marks that a √ has been seen. From
                                                                                                                    ' then on, each "+" or "-" in the numerator updates
                                                                                                                    ' imojisu.
                                                                                                                    pointyy = 6
                                                                                                                    ii4 = 2
                                                                                                                    ' itetsux is the x just after the √, before ii is
                                                                                                                    ' added. The numerator bar drawn after the loop
                                                                                                                    ' starts at itetsux + ii.
                                                                                                                    itetsux = ii2
                                                                                                                    ' itetsusu counts the characters from the √ to the
                                                                                                                    ' end of the numerator, including the √ itself. The
                                                                                                                    ' bar below spans 15 px for each of them, minus 7
                                                                                                                    ' px.
                                                                                                                    itetsusu = sts.Length - sts.IndexOf("√")
                                                                                                                Else
                                                                                                                    If sts.Substring(ik, 1) = "Æ" Then
                                                                                                                        ' A ± inside the numerator is raised 2 px above the
                                                                                                                        ' numerator row, with the same 10 px gap between "+"
                                                                                                                        ' and "-" as outside a fraction, and it takes 14 px.
                                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, ii2 + ii, yy - 14)
                                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, ii2 + ii, yy - 4)
                                                                                                                        ii2 = ii2 + 14
                                                                                                                    Else
                                                                                                                        If sts.Substring(ik, 1) = "^" Then
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, ii2 + ii + 4, yy - 12)
                                                                                                                            ii2 = ii2 + 10
                                                                                                                        Else
                                                                                                                            If sts.Substring(ik, 1) = "~" Then
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, ii2 + ii + 4, yy - 12)
                                                                                                                                ii2 = ii2 + 10
                                                                                                                            Else
                                                                                                                                If sts.Substring(ik, 1) >= "a" And sts.Substring(ik, 1) <= "z" Then
                                                                                                                                    ' Numerator letters sit at yy - 15, 3 px above the
                                                                                                                                    ' numerator digits.
                                                                                                                                    g.DrawString(sts.Substring(ik, 1), fonttype3, Brushes.Black, ii2 + ii, yy - 12 - 5 + 2)
                                                                                                                                Else
                                                                                                                                    g.DrawString(sts.Substring(ik, 1), fonttype1, Brushes.Black, ii2 + ii, yy - 12) 'パーセント表示のため
                                                                                                                                End If

                                                                                                                                ii2 = ii2 + 14

                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                    ' imojisu is recorded in this branch as well, but
                                                                                                                    ' this branch's radical bar is drawn from itetsux
                                                                                                                    ' and itetsusu below.
                                                                                                                    If pointyy = 6 Then
                                                                                                                        If sts.Substring(ik, 1) = "+" Or sts.Substring(ik, 1) = "-" Then
                                                                                                                            imojisu = ii2 + 5 - 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next


                                                                                                            ' Example with "#√3/123#": ii = (3 - 2) * 7 = 7 and
                                                                                                            ' the √ is drawn at xx + han + 12. itetsux = xx +
                                                                                                            ' han + 22 and itetsusu = 2, so the bar runs at yy -
                                                                                                            ' 11 from xx + han + 29 to xx + han + 52, a length
                                                                                                            ' of 15 * 2 - 7 = 23 px.
                                                                                                            If sts.IndexOf("√") >= 0 Then g.DrawLine(pen1b, itetsux + ii, yy - 11, itetsux + ii + 15 * itetsusu - 7, yy - 11)

                                                                                                            For ik = 0 To stu.Length - 1
                                                                                                                If stu.Substring(ik, 1) = "√" Then
                                                                                                                    ' A denominator √ is drawn 4 px lower than plain
                                                                                                                    ' denominator characters (yy + 15 against yy + 11).
                                                                                                                    ' itetsu records the point 22 px past it as the
                                                                                                                    ' start of its bar.
                                                                                                                    g.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 8)

                                                                                                                    itetsu = xx + han + 5 + 15 * ik + 22

                                                                                                                Else

                                                                                                                    If stu.Substring(ik, 1) >= "a" And stu.Substring(ik, 1) <= "z" Then
                                                                                                                        ' Denominator letters sit at yy + 8, 3 px above the
                                                                                                                        ' denominator digits. A small 2 or 3 sits at yy +
                                                                                                                        ' 13, 2 px below them.
                                                                                                                        g.DrawString(stu.Substring(ik, 1), fonttype3, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 12 - 5 + 2)
                                                                                                                    Else

                                                                                                                        If stu.Substring(ik, 1) = "^" Then
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 12 + 2)
                                                                                                                        Else
                                                                                                                            If stu.Substring(ik, 1) = "~" Then
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 12 + 2)
                                                                                                                            Else


                                                                                                                                ' "ß" and "á" draw a √ in the denominator with a
                                                                                                                                ' short bar: 10 px for "ß" and 25 px for "á". They
                                                                                                                                ' also set flg. flg is a method-level variable, so
                                                                                                                                ' every later plain denominator character in this
                                                                                                                                ' call is drawn 4 px lower (yy-8 instead of yy-12)
                                                                                                                                ' to sit under such a bar. Only "Ý" clears it.
                                                                                                                                If stu.Substring(ik, 1) = "ß" Then '横書きの下の根号
                                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 8)
                                                                                                                                    flg = True
                                                                                                                                    ' For "ß" at index 0, the short bar runs at yy + 16
                                                                                                                                    ' from xx + han + 30 to xx + han + 40. The "á"
                                                                                                                                    ' branch starts at the same point and draws a 25 px
                                                                                                                                    ' bar.
                                                                                                                                    g.DrawLine(pen1b, xx + han + 15 + 15 * (ik + 1), 25 + yy - 9, xx + han + 15 + 15 * (ik + 1) + 10, 25 + yy - 9)
                                                                                                                                Else
                                                                                                                                    If stu.Substring(ik, 1) = "á" Then '横書きの下の根号
                                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 8)
                                                                                                                                        flg = True
                                                                                                                                        g.DrawLine(pen1b, xx + han + 15 + 15 * (ik + 1), 25 + yy - 9, xx + han + 15 + 15 * (ik + 1) + 25, 25 + yy - 9)
                                                                                                                                    Else
                                                                                                                                        If flg = False Then
                                                                                                                                            ' Denominator positions come from the index alone,
                                                                                                                                            ' 15 px per character, so a √, small digit or marker
                                                                                                                                            ' still takes a full 15 px slot. Without flg the
                                                                                                                                            ' character is drawn at yy + 11, and with flg at yy
                                                                                                                                            ' + 15.
                                                                                                                                            g.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 12) 'パーセント表示のため
                                                                                                                                        Else


                                                                                                                                            g.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 8)
                                                                                                                                        End If
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' Bar length grows 13 px per denominator character.
                                                                                                            ' For a two-character denominator, ii = 2*13 + 5 =
                                                                                                            ' 31. The bar then runs from xx+han+5 to xx+han+49,
                                                                                                            ' and han advances by 31 + 17 = 48.
                                                                                                            ii = stu.ToString.Length * 13 + 5
                                                                                                            ' A denominator √ gets a bar at yy + 16 running from
                                                                                                            ' itetsu to xx + han + ii + 13, which is 5 px short
                                                                                                            ' of the fraction bar's right end.
                                                                                                            If stu.IndexOf("√") >= 0 Then g.DrawLine(pen1b, itetsu, 25 + yy - 9, xx + han + ii + 13, 25 + yy - 9)
                                                                                                            ' The fraction bar sits at yy + 13. The numerator
                                                                                                            ' row is drawn at yy - 12 and the denominator row at
                                                                                                            ' yy + 11, so the bar falls between them.
                                                                                                            g.DrawLine(pen1b, xx + han + 5, 25 + yy - 12, xx + han + ii + 13 + 5, 25 + yy - 12)
                                                                                                            han = han + ii + 7 + 5 + 5
                                                                                                            ' In this branch the denominator is the longer part,
                                                                                                            ' so zen grows by its length plus 1.
                                                                                                            zen = zen + stu.ToString.Length + 1

                                                                                                        Else '以下同じ

                                                                                                            ' Same layout with the roles swapped: the
                                                                                                            ' denominator is shifted right by ii and the
                                                                                                            ' numerator starts unshifted. For "#12/5#", ii = (2
                                                                                                            ' - 1) * 7 = 7.
                                                                                                            ii = (sts.ToString.Length - stu.ToString.Length) * 7
                                                                                                            ii2 = xx + han + 5
                                                                                                            pointyy = 0 '根号行数に
                                                                                                            itetsulen = 0
                                                                                                            ii3 = 0
                                                                                                            ii4 = 0
                                                                                                            imojisu = 0

                                                                                                            For ik = 0 To sts.Length - 1
                                                                                                                If sts.Substring(ik, 1) = "√" Then
                                                                                                                    ' When the numerator is the longer part, the √ goes
                                                                                                                    ' at ii2 with no centring offset. itetsulen lies 3
                                                                                                                    ' px past where the next numerator character starts.
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, ii2, yy - 12)
                                                                                                                    itetsulen = ii2 + 15 + 5
                                                                                                                    ii2 = ii2 + 15 + 2
                                                                                                                    pointyy = 6 '根号の時
                                                                                                                    ' ii4 shifts every denominator character 2 px right
                                                                                                                    ' when the numerator holds a radical, to line up
                                                                                                                    ' with the numerator shifted by the √ glyph.
                                                                                                                    ii4 = 2 '下の根号用 +2

                                                                                                                Else
                                                                                                                    If sts.Substring(ik, 1) = "Æ" Then '±
                                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, ii2, yy - 14)
                                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, ii2, yy - 4)
                                                                                                                        ii2 = ii2 + 14
                                                                                                                    Else
                                                                                                                        If sts.Substring(ik, 1) = "^" Then
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, ii2 + 4, yy - 12)
                                                                                                                            ii2 = ii2 + 10
                                                                                                                        Else
                                                                                                                            If sts.Substring(ik, 1) = "~" Then
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, ii2 + 4, yy - 12)
                                                                                                                                ii2 = ii2 + 10

                                                                                                                            Else
                                                                                                                                If sts.Substring(ik, 1) >= "a" And sts.Substring(ik, 1) <= "z" Then
                                                                                                                                    ' Numerator letters in this branch sit at yy - 17, 2
                                                                                                                                    ' px higher than in the shorter-numerator branch.
                                                                                                                                    g.DrawString(sts.Substring(ik, 1), fonttype3, Brushes.Black, ii2, yy - 12 - 5)
                                                                                                                                Else
                                                                                                                                    g.DrawString(sts.Substring(ik, 1), fonttype1, Brushes.Black, ii2, yy - 12)
                                                                                                                                End If

                                                                                                                                ii2 = ii2 + 14
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                    ' While a radical is open in the numerator, this
                                                                                                                    ' records the x just before a later "+" or "-". The
                                                                                                                    ' radical bar can then stop at that sign, so that in
                                                                                                                    ' "√3+1" only the 3 is covered.
                                                                                                                    If pointyy = 6 Then
                                                                                                                        If sts.Substring(ik, 1) = "+" Or sts.Substring(ik, 1) = "-" Then
                                                                                                                            imojisu = ii2 + 5 - 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' The radical bar over the numerator is drawn only
                                                                                                            ' when a √ was seen (pointyy = 6). It ends at the
                                                                                                            ' sign recorded in imojisu if one was found, and
                                                                                                            ' otherwise at the end of the numerator.
                                                                                                            If pointyy = 6 Then '根号の時
                                                                                                                ii3 = ii2 + 5
                                                                                                                ' Example with numerator "√3+1" starting at X:
                                                                                                                ' itetsulen = X + 20. "3" moves ii2 to X + 31, and
                                                                                                                ' "+" moves it to X + 45 and sets imojisu = X + 36.
                                                                                                                ' "1" moves ii2 to X + 59, so ii3 = X + 64 and the
                                                                                                                ' bar runs from X + 20 to X + 36 only.
                                                                                                                If ii3 > imojisu And imojisu > 0 Then
                                                                                                                    g.DrawLine(pen1b, itetsulen, yy - 11, imojisu, yy - 11) '-12
                                                                                                                Else
                                                                                                                    g.DrawLine(pen1b, itetsulen, yy - 11, ii3, yy - 11)
                                                                                                                End If

                                                                                                            End If

                                                                                                            For ik = 0 To stu.Length - 1
                                                                                                                If stu.Substring(ik, 1) = "√" Then
                                                                                                                    ' Denominator characters are shifted by ii
                                                                                                                    ' (centring) and by ii4 (2 px after a numerator √),
                                                                                                                    ' and are still placed 15 px per index.
                                                                                                                    g.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 8)
                                                                                                                    itetsu = xx + han + 5 + ii + ii4 + 15 * ik + 22
                                                                                                                    ' The bar for this √ is held back until after the
                                                                                                                    ' loop, when its length can be taken from stu's
                                                                                                                    ' length.
                                                                                                                    flg3 = True
                                                                                                                Else

                                                                                                                    If stu.Substring(ik, 1) >= "a" And stu.Substring(ik, 1) <= "z" Then
                                                                                                                        g.DrawString(stu.Substring(ik, 1), fonttype3, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 12 - 5 + 2)
                                                                                                                    Else
                                                                                                                        If stu.Substring(ik, 1) = "^" Then
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 12 + 2)
                                                                                                                        ElseIf stu.Substring(ik, 1) = "~" Then
                                                                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 12 + 2)
                                                                                                                        Else

                                                                                                                            If stu.Substring(ik, 1) = "ß" Then '横書きの下根号
                                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 8)
                                                                                                                                flg = True
                                                                                                                                g.DrawLine(pen1b, xx + han + 15 + ii + ii4 + 15 * (ik + 1), 25 + yy - 9, xx + han + 15 + ii + ii4 + 15 * (ik + 1) + 10, 25 + yy - 9)
                                                                                                                            Else
                                                                                                                                If stu.Substring(ik, 1) = "á" Then '横書きの下根号
                                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 8)
                                                                                                                                    flg = True
                                                                                                                                    g.DrawLine(pen1b, xx + han + 15 + ii + ii4 + 15 * (ik + 1), 25 + yy - 9, xx + han + 15 + ii + ii4 + 15 * (ik + 1) + 25, 25 + yy - 9)
                                                                                                                                Else
                                                                                                                                    If flg = False Then
                                                                                                                                        g.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 12)
                                                                                                                                    Else
                                                                                                                                        g.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 8)

                                                                                                                                    End If

                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next

                                                                                                            ' Bar length grows 14 px per numerator character.
                                                                                                            ' For "#12/5#", ii = 2*14 + 5 = 33, so the bar ends
                                                                                                            ' at xx+han+40 and han advances 40. pointyy adds 6
                                                                                                            ' px to both the bar and the advance when the
                                                                                                            ' numerator holds a radical.
                                                                                                            ii = sts.ToString.Length * 14 + 5
                                                                                                            If flg3 = True Then
                                                                                                                ' This bar runs at yy + 16, starting at itetsu and 8
                                                                                                                ' px long per denominator character. For a
                                                                                                                ' denominator of "√5" it is 16 px.
                                                                                                                g.DrawLine(pen1b, itetsu, 25 + yy - 9, itetsu + stu.Length * 8, 25 + yy - 9)
                                                                                                                flg3 = False
                                                                                                            End If
                                                                                                            g.DrawLine(pen1b, xx + han + 5, 25 + yy - 12, xx + han + ii + 7 + pointyy, 25 + yy - 12)
                                                                                                            han = han + ii + 7 + 5 + pointyy - 5
                                                                                                            ' In this branch the numerator is the longer part,
                                                                                                            ' so zen grows by its length plus 1.
                                                                                                            zen = zen + sts.ToString.Length + 1

                                                                                                        End If

                                                                                                    End If

                                                                                                End If


                                                                                            Else  '分数でない

                                                                                                ' Plain character. Its advance depends on half- or
                                                                                                ' full-width, as tested below.
                                                                                                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + han, yy)

                                                                                                ' A character whose Shift_JIS byte count equals its
                                                                                                ' length is treated as half-width: 14 px and one
                                                                                                ' unit of zen. Anything else is full-width: 28 px
                                                                                                ' and two units. For example, "A" is one byte and
                                                                                                ' "あ" is two.
                                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  ' 半角である？
                                                                                                    han = han + 14
                                                                                                    zen = zen + 1

                                                                                                Else
                                                                                                    ' "°" counts as full-width for wrapping, since it
                                                                                                    ' takes two Shift_JIS bytes, but it advances only 12
                                                                                                    ' px.
                                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                                        han = han + 12
                                                                                                    Else
                                                                                                        han = han + 28
                                                                                                    End If

                                                                                                    zen = zen + 2

                                                                                                End If

                                                                                            End If  '分数
                                                                                            ' This runs in the pass after "¶", once the covered
                                                                                            ' character or fraction has moved han. The bar is
                                                                                            ' drawn at the top of the row, from 3 px past the
                                                                                            ' sign to the end of that token. flg2 is then
                                                                                            ' cleared, so the bar never reaches a second token.
                                                                                            If flg2 = True Then
                                                                                                g.DrawLine(pen1b, itetsu2, yy - 12, han + xx, yy - 12)
                                                                                                flg2 = False

                                                                                            End If

                                                                                        End If '¶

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

            ' Wraps once zen reaches su*2 half-width units or han passes 27*su pixels, whichever
            ' comes first. For su = 30 that is 60 units (30 full-width characters) or 810 px. For
            ' su = 15 it is 30 units or 405 px. The test runs only after a whole token is drawn,
            ' so a fraction, root or arc is never split across lines, but it can run past the
            ' limit.
            If zen >= su * 2 Or han > 27 * su Then
                ' The current character is still at position 1 of st, so position 2 is the next
                ' one. A following period or comma is drawn at the end of this line instead of
                ' starting the next one. Appending a space and removing the current character
                ' keeps st's length balanced. The Remove below then consumes the punctuation mark
                ' itself.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The mark is drawn at the current han, past the point where the limit was
                    ' reached, so it stays on the line it belongs to.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + han, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                hoo = han

                zen = 0
                ' Only yy, zen and han reset, and xx stays the same. Every wrapped line therefore
                ' starts at the same left edge, 40 px below the previous one.
                yy = yy + gyou
                han = 0
            End If
            ' This Remove runs on every pass. After a token it drops the closing delimiter left at
            ' position 0. After a plain character, marker or flag character it drops that
            ' character.
            st = st.Remove(0, 1)
        Next

        ' The scratch Graphics is disposed before the bitmap it draws on.
        gb.Dispose()
        bmp.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup and wrapping as gyou2, drawn through g3 onto img3. It has no handling for
    ''' "Þ", "Ý", "¶", "ß" or "á". Those characters fall through to the plain-character branch.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' These locals mirror gyou2's, but without flg, flg2, flg3, itetsu, itetsux, itetsusu and
        ' itetsu2, since nothing here draws ¶, ß, á or denominator roots.
        Dim han, zen, gyou, ruiji, ii As Integer
        Dim hoo As Integer
        Dim ii2 As Integer
        Dim ii3, ii4 As Integer
        Dim stf, sts, stu As String
        Dim kz As Integer
        Dim ik As Integer
        Dim imojisu As Integer
        Dim pointyy As Integer
        Dim itetsulen As Integer
        Dim bmp As New Bitmap(50, 100)
        Dim gb As Graphics = Graphics.FromImage(bmp)

        gyou = 40
        yy = 12 + yy '7行目までの座標
        han = 0
        zen = 0

        ' The pass count is fixed at st's length on entry. Tokens cut and pad st exactly as in
        ' gyou2, so the same number of passes consumes the padded string.
        For ruiji = 1 To st.Length

            ' The letter test here checks the first character against "a" to "z" inclusive.
            ' Letters are drawn at yy - 4 in fonttype3.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + han, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    han = han + 22
                Else
                    han = han + 15
                End If

                zen = zen + 1
            Else
                If Strings.Left(st, 1) = "$" Then '累乗の値を取得
                    st = st.Remove(0, 1)
                    st = st & "   " '小さい文字の幅を取得する都合
                    kz = st.IndexOf("$")
                    sts = Strings.Left(st, kz)
                    stu = ""
                    For ik = 1 To sts.Length + 2
                        stu = stu & " "
                    Next
                    st = st.Remove(0, kz)
                    st = st & stu
                    ' The exponent body is drawn on img3 in fnti and advances 32 px per character,
                    ' the same as in gyou2.
                    g3.DrawString(sts, fnti, Brushes.Black, xx + han + 3, yy)
                    han = han + sts.Length * 32
                    zen = zen + sts.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then '学年
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                        han = han + 12
                        zen = zen + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then '学期
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                            han = han + 12
                            zen = zen + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then '下付き文字9 進数の3
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + han + 3, yy + 0)
                                han = han + 12
                                zen = zen + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then '下付き文字4 学期番号
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + han + 3, yy + 0)
                                    han = han + 12
                                    zen = zen + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then '（掛
                                        ' Each bracket branch here whitens the whole 100 px tile.
                                        ' The 200 px stretched copy therefore paints white from yy
                                        ' - 12 to yy + 188 across 50 px, except where the bracket
                                        ' itself is drawn.
                                        gb.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        gb.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(bmp, xx + han + 5, yy - 12, 50, 200)

                                        han = han + 11
                                        zen = zen + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then '/）掛
                                            gb.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            gb.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(bmp, xx + han + 3, yy - 12, 50, 200)
                                            han = han + 14 - 5 + 3
                                            zen = zen + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then '分子合併
                                                gb.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                gb.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(bmp, xx + han + 5, yy - 12, 50, 200)

                                                han = han + 11
                                                zen = zen + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then '分母合併
                                                    gb.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    gb.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(bmp, xx + han + 3, yy - 12, 50, 200)
                                                    han = han + 14 - 5 + 3
                                                    zen = zen + 1
                                                Else
                                                    If Strings.Left(st, 1) = "&" Then '根号
                                                        st = st.Remove(0, 1)
                                                        st = st & "   "
                                                        kz = st.IndexOf("&")
                                                        sts = Strings.Left(st, kz)
                                                        stu = ""
                                                        For ik = 1 To sts.Length + 2
                                                            stu = stu & " "
                                                        Next
                                                        st = st.Remove(0, kz)
                                                        st = st & stu
                                                        ' This radical always uses fnt and fntcc, not the
                                                        ' fonttype choice made in Form76_Load.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + han + 3, yy)
                                                        ' han moves 19 px past the √. The bar's start is
                                                        ' worked out later from the radicand's end, not
                                                        ' stored here.
                                                        han = han + 19
                                                        zen = zen + 1
                                                        stf = sts
                                                        For ik = 1 To sts.Length
                                                            ' Radicand letters use fntcc, are drawn at yy - 3,
                                                            ' and advance 18 px each.
                                                            If Strings.Left(stf, 1) >= "a" And Strings.Left(stf, ruiji) < "{" Then
                                                                g3.DrawString(Strings.Left(stf, 1), fntcc, Brushes.Black, xx + han, yy - 6 + 3)
                                                                If Strings.Left(stf, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    han = han + 18
                                                                Else
                                                                    han = han + 18
                                                                End If

                                                                zen = zen + 1
                                                            Else
                                                                If Strings.Left(stf, 1) = "^" Then
                                                                    ' The small 2 goes at han itself, without gyou2's 4
                                                                    ' px shift. Only "^" gets special handling inside
                                                                    ' this radicand; "~" and "¡" fall through to the
                                                                    ' width test below.
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + han, yy)
                                                                    han = han + 10
                                                                    zen = zen + 1
                                                                Else
                                                                    ' Characters in the ' to 9 range advance 15 px, and
                                                                    ' anything else advances 23 px. Both are drawn in
                                                                    ' fnt at yy + 1.
                                                                    If Strings.Left(stf, 1) >= "'" And Strings.Left(stf, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(stf, 1), fnt, Brushes.Black, xx + han, yy - 6 + 7)  '\のところでいれる
                                                                        han = han + 15
                                                                        zen = zen + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(stf, 1), fnt, Brushes.Black, xx + han, yy - 6 + 7)  '\のところではいらないから
                                                                        han = han + 23
                                                                        zen = zen + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            stf = stf.Remove(0, 1)
                                                        Next
                                                        ' The bar start is measured back from the radicand's
                                                        ' end at 16 px per character. For "&12&" starting at
                                                        ' han = h, han ends at h+49, and the bar runs from
                                                        ' xx+h+27 to xx+h+54.
                                                        g3.DrawLine(pen1b, xx + han - sts.Length * 16 + 10, yy + 1, xx + han + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then '合併させる文字
                                                            st = st.Remove(0, 1)
                                                            st = st & "   "
                                                            kz = st.IndexOf("@")
                                                            sts = Strings.Left(st, kz)
                                                            stu = ""
                                                            For ik = 1 To sts.Length + 2
                                                                stu = stu & " "
                                                            Next
                                                            st = st.Remove(0, kz)
                                                            st = st & stu
                                                            g3.DrawString(sts, fonttype1, Brushes.Black, xx + han + 3, yy)
                                                            han = han + sts.Length * 16
                                                            zen = zen + sts.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then '弧
                                                                st = st.Remove(0, 1)
                                                                st = st & "   "
                                                                kz = st.IndexOf("¢")
                                                                sts = Strings.Left(st, kz)
                                                                stu = ""
                                                                For ik = 1 To sts.Length + 2
                                                                    stu = stu & " "
                                                                Next
                                                                st = st.Remove(0, kz)
                                                                st = st & stu
                                                                g3.DrawString(sts, fonttype1, Brushes.Black, xx + han + 3, yy)
                                                                ' The arc follows the same rule as gyou2: 24 px wide
                                                                ' for a two-character body, 36 px for any other
                                                                ' length, starting 5 px right of the text.
                                                                If sts.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + han + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + han + 8, yy - 2, 36, 10, 185, 170)
                                                                End If

                                                                han = han + sts.Length * 16
                                                                zen = zen + sts.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then '±
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + han + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + han + 3, yy + 8)
                                                                    han = han + 17
                                                                    zen = zen + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then '上付き文字
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + han + 3, yy + 0)
                                                                        han = han + 12
                                                                        zen = zen + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then '学年
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                                                                            han = han + 12
                                                                            zen = zen + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then '学期
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + han + 3, yy - 12)
                                                                                han = han + 12
                                                                                zen = zen + 1


                                                                            Else
                                                                                ' The fraction token is cut and padded exactly as in
                                                                                ' gyou2, leaving the closing # for the Remove at the
                                                                                ' end of the pass.
                                                                                If Strings.Left(st, 1) = "#" Then '分数
                                                                                    st = st.Remove(0, 1)
                                                                                    st = st & "  "
                                                                                    kz = st.IndexOf("/")
                                                                                    sts = Strings.Left(st, kz)
                                                                                    st = st.Remove(0, kz + 1)
                                                                                    st = st & "                   　  "  '幅が足らない場合があるため添加
                                                                                    kz = st.IndexOf("#")
                                                                                    stu = Strings.Left(st, kz)
                                                                                    st = st.Remove(0, kz)
                                                                                    st = st & "                    　 "
                                                                                    han = han + 2
                                                                                    If sts = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + han, yy + 0)
                                                                                        han = han + 15
                                                                                        zen = zen + 1
                                                                                    Else
                                                                                        If stu = "1" Then
                                                                                            g3.DrawString(sts, fonttype1, Brushes.Black, xx + han, yy + 0)
                                                                                            han = han + sts.Length * 15
                                                                                            zen = zen + sts.ToString.Length
                                                                                        Else

                                                                                            If sts.ToString.Length < stu.ToString.Length Then
                                                                                                ii = (stu.ToString.Length - sts.ToString.Length) * 7
                                                                                                ii2 = xx + han + 5
                                                                                                pointyy = 0 '根号行数に

                                                                                                itetsulen = 0
                                                                                                ii3 = 0
                                                                                                ii4 = 0
                                                                                                imojisu = 0

                                                                                                For ik = 0 To sts.Length - 1
                                                                                                    If sts.Substring(ik, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, ii2 + ii, yy - 12)
                                                                                                        itetsulen = ii2 + 15 + 5
                                                                                                        ii2 = ii2 + 15 + 2
                                                                                                        ' Here the numerator radical bar is drawn as soon as
                                                                                                        ' the √ is met. It starts at the new ii2 + ii and
                                                                                                        ' spans 15 px per character from the √ to the
                                                                                                        ' numerator's end, minus 7. For "√3" that gives 15 *
                                                                                                        ' 2 - 7 = 23 px at yy - 11.
                                                                                                        g3.DrawLine(pen1b, ii2 + ii, yy - 11, ii2 + ii + 15 * (sts.Length - ik) - 7, yy - 11)
                                                                                                        pointyy = 6
                                                                                                        ii4 = 2
                                                                                                    Else
                                                                                                        If sts.Substring(ik, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, ii2 + ii, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, ii2 + ii, yy - 4)
                                                                                                            ii2 = ii2 + 14
                                                                                                        Else
                                                                                                            If sts.Substring(ik, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, ii2 + ii + 4, yy - 12)
                                                                                                                ii2 = ii2 + 10
                                                                                                            Else
                                                                                                                If sts.Substring(ik, 1) >= "a" And sts.Substring(ik, 1) <= "z" Then
                                                                                                                    g3.DrawString(sts.Substring(ik, 1), fonttype3, Brushes.Black, ii2 + ii, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(sts.Substring(ik, 1), fonttype1, Brushes.Black, ii2 + ii, yy - 12) 'パーセント表示のため
                                                                                                                End If

                                                                                                                ii2 = ii2 + 14

                                                                                                            End If
                                                                                                        End If
                                                                                                        If pointyy = 6 Then
                                                                                                            If sts.Substring(ik, 1) = "+" Or sts.Substring(ik, 1) = "-" Then
                                                                                                                imojisu = ii2 + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' Each denominator character is either a letter,
                                                                                                ' drawn in fonttype3 at yy + 8, or drawn as it is in
                                                                                                ' fonttype1 at yy + 11, at 15 px per index. A √, "^"
                                                                                                ' or "~" gets no special handling here.
                                                                                                For ik = 0 To stu.Length - 1

                                                                                                    If stu.Substring(ik, 1) >= "a" And stu.Substring(ik, 1) <= "z" Then
                                                                                                        g3.DrawString(stu.Substring(ik, 1), fonttype3, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 12 - 5 + 2)
                                                                                                    Else

                                                                                                        g3.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + 15 * ik, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ii = stu.ToString.Length * 13 + 5
                                                                                                ' The bar ends at xx + han + ii + 13. For a
                                                                                                ' two-character denominator ii = 31, so the bar runs
                                                                                                ' from xx + han + 5 to xx + han + 44 and han
                                                                                                ' advances 43.
                                                                                                g3.DrawLine(pen1b, xx + han + 5, 25 + yy - 12, xx + han + ii + 13, 25 + yy - 12)
                                                                                                han = han + ii + 7 + 5
                                                                                                zen = zen + stu.ToString.Length + 1

                                                                                            Else '以下同じ

                                                                                                ii = (sts.ToString.Length - stu.ToString.Length) * 7
                                                                                                ii2 = xx + han + 5
                                                                                                pointyy = 0 '根号行数に
                                                                                                itetsulen = 0
                                                                                                ii3 = 0
                                                                                                ii4 = 0
                                                                                                imojisu = 0

                                                                                                For ik = 0 To sts.Length - 1
                                                                                                    If sts.Substring(ik, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, ii2, yy - 12)
                                                                                                        itetsulen = ii2 + 15 + 5
                                                                                                        ii2 = ii2 + 15 + 2
                                                                                                        pointyy = 6 '根号の時
                                                                                                        ii4 = 2 '下の根号 +2

                                                                                                    Else
                                                                                                        If sts.Substring(ik, 1) = "Æ" Then '±
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, ii2, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, ii2, yy - 4)
                                                                                                            ii2 = ii2 + 14
                                                                                                        Else
                                                                                                            If sts.Substring(ik, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, ii2 + 4, yy - 12)
                                                                                                                ii2 = ii2 + 10
                                                                                                            Else
                                                                                                                If sts.Substring(ik, 1) >= "a" And sts.Substring(ik, 1) <= "z" Then
                                                                                                                    g3.DrawString(sts.Substring(ik, 1), fonttype3, Brushes.Black, ii2, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(sts.Substring(ik, 1), fonttype1, Brushes.Black, ii2, yy - 12)
                                                                                                                End If

                                                                                                                ii2 = ii2 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If pointyy = 6 Then
                                                                                                            If sts.Substring(ik, 1) = "+" Or sts.Substring(ik, 1) = "-" Then
                                                                                                                imojisu = ii2 + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The numerator radical bar stops at a recorded sign
                                                                                                ' exactly as in gyou2. If no sign was recorded, it
                                                                                                ' runs to 5 px past the last numerator character.
                                                                                                If pointyy = 6 Then '根号の時
                                                                                                    ii3 = ii2 + 5
                                                                                                    If ii3 > imojisu And imojisu > 0 Then
                                                                                                        g3.DrawLine(pen1b, itetsulen, yy - 11, imojisu, yy - 11) '-12
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, itetsulen, yy - 11, ii3, yy - 11)
                                                                                                    End If

                                                                                                End If

                                                                                                ' Denominator characters are shifted by ii and ii4
                                                                                                ' and use the same letter test as the
                                                                                                ' shorter-numerator branch, with no √ or small-digit
                                                                                                ' handling.
                                                                                                For ik = 0 To stu.Length - 1

                                                                                                    If stu.Substring(ik, 1) >= "a" And stu.Substring(ik, 1) <= "z" Then
                                                                                                        g3.DrawString(stu.Substring(ik, 1), fonttype3, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(stu.Substring(ik, 1), fonttype1, Brushes.Black, xx + han + 5 + ii + ii4 + 15 * ik, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ii = sts.ToString.Length * 14 + 5
                                                                                                ' Example with "#√3/2#": pointyy = 6 and ii = 2 * 14
                                                                                                ' + 5 = 33. The bar runs to xx + han + 46, and han
                                                                                                ' advances 33 + 7 + 5 + 6 - 5 = 46.
                                                                                                g3.DrawLine(pen1b, xx + han + 5, 25 + yy - 12, xx + han + ii + 7 + pointyy, 25 + yy - 12)
                                                                                                han = han + ii + 7 + 5 + pointyy - 5
                                                                                                zen = zen + sts.ToString.Length + 1

                                                                                            End If

                                                                                        End If

                                                                                    End If
                                                                                Else

                                                                                    ' For a plain character, a single Shift_JIS byte
                                                                                    ' gives 14 px and one unit. Anything else gives 28
                                                                                    ' px and two units, except "°", which advances only
                                                                                    ' 12 px.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + han, yy)

                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  ' 半角である？
                                                                                        han = han + 14
                                                                                        zen = zen + 1


                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            han = han + 12
                                                                                        Else
                                                                                            han = han + 28
                                                                                        End If
                                                                                        zen = zen + 2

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

            ' The wrap limits match gyou2: su * 2 units or 27 * su px. A following period or comma
            ' is likewise drawn at the end of the current line.
            If zen >= su * 2 Or han > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + han, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                hoo = han

                zen = 0
                yy = yy + gyou
                han = 0
            End If
            st = st.Remove(0, 1)
        Next

        ' The scratch Graphics is disposed before its bitmap.
        gb.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet in a single pass when the form loads: font set, data copy, problem
    ''' indices, white fill, titles, then the layout blocks. Each block tests moniti(1) itself, so a
    ''' value of 1 runs the two mode 1 blocks, 3 the two mode 3 blocks and 4 the two mode 4 blocks.
    ''' Any other value leaves only the titles and name boxes. The image reaches PictureBox1 only at
    ''' the very end.
    ''' </summary>
    Private Sub Form76_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim han As Integer
        Dim i, gh As Integer
        Dim gw As Integer
        ' kotaiti(1) to kotaiti(6) hold the problem index for problems (1) to (6). Slot 0 is not
        ' read.
        Dim kotaiti(6) As Integer

        ' All four fonttypes must be set before the first gyou2 call. fonttype1 is the body text,
        ' fonttype2 the small raised or lowered digits, fonttype3 the variable letters and
        ' fonttype4 the title. RadioButton1 selects the bold set.
        If Form71.RadioButton1.Checked = True Then '標準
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

        ' Copies slots 0 to 100 from Form71's default instance into this form's own arrays.
        ' Changes made in Form71 after this load are not seen here. mondai slots 101 to 120 stay
        ' Nothing.
        For i = 0 To 100

            mondai(i) = Form71.mondai(i)
            moniti(i) = Form71.moniti(i)
            monstkota(i) = Form71.monstkota(i)
            monkotas(i) = Form71.monkotas(i)

        Next
        ' The text boxes are converted to Integer on assignment. Empty or non-numeric text throws.
        ' Each value indexes mondai and monstkota, so it must lie in 0 to 100. Mode 1 also reads
        ' index + 20, which requires a value of 80 or less. Mode 3 reads index + 80, which
        ' requires 20 or less.
        kotaiti(1) = Form71.TextBox3.Text
        kotaiti(2) = Form71.TextBox4.Text
        kotaiti(3) = Form71.TextBox5.Text
        kotaiti(4) = Form71.TextBox6.Text
        kotaiti(5) = Form71.TextBox7.Text
        kotaiti(6) = Form71.TextBox8.Text

        ' Clears the whole sheet to white first. The question half uses y from 0, and the answer
        ' half is offset by gh = 1040.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        If Form71.RadioButton40.Checked = True Then
            ' The title is drawn at y 10 in fonttype4. One form joins a fixed prefix with TextBox1
            ' and starts at x 190; the other uses TextBox2 as it is and starts at x 100.
            g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' Optional name box, repeated on the answer half at the same x.
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            ' The 550x60 rectangle starting at (740, 30) encloses the label drawn at (800, 50).
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' gh moves the answer sheet 1040 px down the same image, so quiz and answers are drawn
        ' with the same coordinates plus this offset.
        gh = 1040
        ' han is used here as the column indent for answer steps. It is 70 for mode 1, replaced by
        ' 300 in mode 3, and set to 0 before the mode 4 answers.
        han = 70

        If Form71.RadioButton40.Checked = True Then
            ' The same title is drawn with a fixed suffix appended, 1040 px lower.
            g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + gh)
        Else
            g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + gh)

        End If
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + gh)
            g.DrawRectangle(pen1b, 740, 30 + gh, 550, 60)
        End If

        ' Modes 2 and 22 are laid out exactly like mode 1.
        If moniti(1) = 2 Then moniti(1) = 1
        ' The change is made to this form's own copy of moniti, so Form71.moniti(1) keeps its
        ' original value.
        If moniti(1) = 22 Then moniti(1) = 1

        ' This block draws the question half for mode 1. With su = 30 a problem wraps at 60 units
        ' or 810 px, and the right column starts at x 650.
        If moniti(1) = 1 Then '2段枠なし
            ' mondai(0) is the instruction line above the problems, wrapped at 20 full-width
            ' characters.
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6
                ' Problems come in pairs across two columns, 250 px apart vertically. Even numbers
                ' go at x = 650 and odd ones at x = 0. Rows are 125*i+25 for odd i and 125*i-100
                ' for even i. That puts (1) and (2) at y 150, (3) and (4) at 400, and (5) and (6)
                ' at 650.
                If i Mod 2 = 0 Then
                    ' StrConv with Wide turns the number into its full-width form. Problem 2 is
                    ' therefore labelled "(", a full-width 2 and ")", followed by two half-width
                    ' spaces and the problem text.
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kotaiti(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kotaiti(i)), 30)
                End If
            Next
        End If

        ' This block draws the answer half for mode 1. Each problem is repeated with su = 35,
        ' which is 70 units or 945 px, so its wrapping can differ from the question half.
        If moniti(1) = 1 Then '"2"段　枠なし
            gyou2(0, 90 + gh, mondai(0), 20)

            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kotaiti(i)), 35)
                    ' Solution steps for problem k are read from monstkota(k), k+10 and k+20.
                    ' Empty steps are skipped. Each step goes on its own row, 60 px apart,
                    ' indented 70 px. The three rows fit within the 250 px pair spacing.
                    If monstkota(kotaiti(i)) <> "" Then gyou2(han + 650, 125 * i + gh - 100 + 60, "=" & monstkota(kotaiti(i)), 35)
                    If monstkota(kotaiti(i) + 10) <> "" Then gyou2(han + 650, 125 * i + gh - 100 + 120, "=" & monstkota(kotaiti(i) + 10), 35)
                    If monstkota(kotaiti(i) + 20) <> "" Then gyou2(han + 650, 125 * i + gh - 100 + 180, "=" & monstkota(kotaiti(i) + 20), 35)

                Else
                    gyou2(0, 125 * i + 125 + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kotaiti(i)), 35)
                    ' For i = 1 the problem also sits at y 1190, with its steps at x 70 on the
                    ' same 60 px spacing.
                    If monstkota(kotaiti(i)) <> "" Then gyou2(han, 125 * i + 125 + gh - 100 + 60, "=" & monstkota(kotaiti(i)), 35)
                    If monstkota(kotaiti(i) + 10) <> "" Then gyou2(han, 125 * i + 125 + gh - 100 + 120, "=" & monstkota(kotaiti(i) + 10), 35)
                    If monstkota(kotaiti(i) + 20) <> "" Then gyou2(han, 125 * i + 125 + gh - 100 + 180, "=" & monstkota(kotaiti(i) + 20), 35)

                End If
            Next
        End If

        ' The question half for mode 3 is drawn exactly as for mode 1, with the same positions and
        ' su = 30.
        If moniti(1) = 3 Then '2段枠なし
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kotaiti(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kotaiti(i)), 30)
                End If
            Next
        End If

        ' Mode 3 answers put monkotas and monstkota(k+40) to (k+80) in a staggered column 300 px
        ' to the right of the problem, with three 2-px bars. The final answer is then repeated
        ' with "=" 50 px below the problem.
        If moniti(1) = 3 Then '2段
            ' han = 300 moves the mode 3 step column 300 px right of each column's start. The
            ' per-row offsets below are added on top.
            han = 300
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    ' Unlike the other modes, there is no spacing between the problem number and
                    ' the problem text here.
                    gyou2(650, 125 * i + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & mondai(kotaiti(i)), 35)

                    ' The final answer heads the step column at x 1050 on the problem's row. The
                    ' steps then descend 30 px at a time, from +30 to +180, at x offsets of 43,
                    ' 100, 150, 150, 210 and 210 past the column start of 950.
                    gyou2(han + 650 + 100, 125 * i + gh - 100, monkotas(kotaiti(i)), 35)

                    gyou2(han + 650 + 43, 125 * i + gh - 100 + 30, monstkota(kotaiti(i) + 40), 35) '横棒
                    gyou2(han + 650 + 100, 125 * i + gh - 100 + 60, monstkota(kotaiti(i) + 50), 35)
                    gyou2(han + 650 + 150, 125 * i + gh - 100 + 90, monstkota(kotaiti(i) + 60), 35)
                    gyou2(han + 650 + 150, 125 * i + gh - 100 + 120, monstkota(kotaiti(i) + 70), 35)
                    gyou2(han + 650 + 210, 125 * i + gh - 100 + 150, monstkota(kotaiti(i) + 80), 35)
                    gyou2(han + 650 + 210, 125 * i + gh - 100 + 180, monstkota(kotaiti(i) + 80), 35)

                    ' All three bars, at row + 40, + 100 and + 160, end at column start + 300. The
                    ' first two start 7 or 9 px left of the answer's x, and the third starts 50 px
                    ' right of it.
                    g.DrawLine(pen2b, han + 650 + 100 - 9, 125 * i + gh - 100 + 40, han + 650 + 300, 125 * i + gh - 100 + 40) '横棒
                    g.DrawLine(pen2b, han + 650 + 100 - 7, 125 * i + gh - 100 + 100, han + 650 + 300, 125 * i + gh - 100 + 100) '横棒
                    g.DrawLine(pen2b, han + 650 + 100 + 50, 125 * i + gh - 100 + 160, han + 650 + 300, 125 * i + gh - 100 + 160) '横棒

                    ' The answer is repeated after "=" 50 px below the problem row, at x 720 in
                    ' the right column and x 70 in the left.
                    gyou2(720, 125 * i + gh - 100 + 50, "=" & monkotas(kotaiti(i)), 35)

                Else
                    gyou2(0, 125 * i + 125 + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & mondai(kotaiti(i)), 35)
                    gyou2(han + 100, 125 * i + 125 + gh - 100, monkotas(kotaiti(i)), 35)
                    gyou2(han + 43, 125 * i + 125 + gh - 100 + 30, monstkota(kotaiti(i) + 40), 35)
                    gyou2(han + 100, 125 * i + 125 + gh - 100 + 60, monstkota(kotaiti(i) + 50), 35)
                    gyou2(han + 150, 125 * i + 125 + gh - 100 + 90, monstkota(kotaiti(i) + 60), 35)
                    gyou2(han + 150, 125 * i + 125 + gh - 100 + 120, monstkota(kotaiti(i) + 70), 35)
                    gyou2(han + 210, 125 * i + 125 + gh - 100 + 150, monstkota(kotaiti(i) + 80), 35)
                    gyou2(han + 210, 125 * i + 125 + gh - 100 + 180, monstkota(kotaiti(i) + 80), 35)

                    g.DrawLine(pen2b, han + 100 - 9, 125 * i + 125 + gh - 100 + 40, han + 300, 125 * i + 125 + gh - 100 + 40) '横棒
                    g.DrawLine(pen2b, han + 100 - 9, 125 * i + 125 + gh - 100 + 100, han + 300, 125 * i + 125 + gh - 100 + 100) '横棒
                    g.DrawLine(pen2b, han + 100 + 50, 125 * i + 125 + gh - 100 + 160, han + 300, 125 * i + 125 + gh - 100 + 160) '横棒
                    gyou2(70, 125 * i + 125 + gh - 100 + 50, "=" & monkotas(kotaiti(i)), 35)

                End If
            Next
        End If

        ' gh is zeroed so the mode 4 block below lands on the question half. It is set back to
        ' 1040 before the answer block.
        gh = 0
        ' gw adds 30 px to the length of the mode 4 bars.
        If moniti(10) = 3 Then
            ' With gw = 30 each mode 4 bar grows 30 px. On the left column it then runs from x 100
            ' to 310 instead of 280.
            gw = 30 'ちいさい ABC
        Else
            gw = 0
        End If

        ' Mode 4 draws each problem as three separately placed parts with a bar below them, and no
        ' step rows.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6
                ' A VB local declared inside a loop keeps its value between iterations. Each of
                ' these is therefore assigned before use on every pass.
                Dim hoo As Integer
                Dim ss As String
                Dim s As String
                Dim sz As String
                Dim sm As String

                s = ""
                sz = ""
                sm = ""

                ss = mondai(kotaiti(i))
                ' Mode 4 problems hold three parts separated by backslashes, "s\sz\sm". For
                ' "a\b\c", s = "a", sz = "b" and sm = "c". With fewer than two backslashes IndexOf
                ' returns -1, and Substring throws.
                hoo = ss.IndexOf("\")
                ' s takes everything before the first backslash, and ss keeps the rest after it.
                s = ss.Substring(0, hoo)
                ss = ss.Substring(hoo + 1)

                hoo = ss.IndexOf("\")
                sz = ss.Substring(0, hoo)
                ss = ss.Substring(hoo + 1)

                ' sm is the remainder after the second backslash. Any further backslash stays
                ' inside sm and is drawn as a plain character.
                sm = ss

                ' sz goes one row down at the left, s goes on the top row 40 px further right, and
                ' sm goes under s. The bar is drawn 72 px below the row top.
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    ' Each part wraps at su = 15 and continues 40 px below its own start, so a
                    ' long part can run into the part placed beneath it.
                    gyou2(750, 125 * i + gh - 100 + 30, sz, 15)
                    gyou2(790, 125 * i + gh - 100, s, 15)
                    gyou2(790, 125 * i + gh - 100 + 30, sm, 15)
                    ' For i = 2 the bar is at y 125 * 2 - 100 + 72 = 222 and runs from x 750 to
                    ' 930, or to 960 when gw is 30.
                    g.DrawLine(pen1b, 750, 125 * i + gh - 100 + 72, 930 + gw, 125 * i + gh - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + gh + 30, sz, 15)
                    gyou2(140, 125 * i + 125 - 100 + gh, s, 15)
                    gyou2(140, 125 * i + 125 - 100 + gh + 30, sm, 15)
                    ' For i = 1 the bar is also at y 222 and runs from x 100 to 280, or to 310
                    ' with gw.
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + gw, 125 * i + 125 - 100 + 72)
                End If
            Next
        End If

        ' han was set to 70 or 300 by the earlier modes, so it is zeroed here. The mode 4 answer
        ' block is offset only by gh.
        han = 0
        gh = 1040
        ' This block draws the mode 4 answer half: the same three-part layout 1040 px lower, with
        ' the answer added under the parts.
        If moniti(1) = 4 Then

            For i = 1 To 6
                Dim hoo As Integer
                Dim ss As String
                Dim s As String
                Dim sz As String
                Dim sm As String

                s = ""
                sz = ""
                sm = ""

                ss = mondai(kotaiti(i))
                hoo = ss.IndexOf("\")
                s = ss.Substring(0, hoo)
                ss = ss.Substring(hoo + 1)

                hoo = ss.IndexOf("\")
                sz = ss.Substring(0, hoo)
                ss = ss.Substring(hoo + 1)

                sm = ss

                If i Mod 2 = 0 Then

                    ' With han = 0, the right column's number goes at x 650, sz at 750, and s and
                    ' sm at 790, the same x positions as on the question half.
                    gyou2(650 + han, 125 * i + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + han + 100, 125 * i + gh - 100 + 30, sz, 15)
                    gyou2(650 + han + 100 + 40, 125 * i + gh - 100, s, 15)
                    gyou2(650 + han + 100 + 40, 125 * i + gh - 100 + 30, sm, 15)
                    ' The answer below is passed row + 60, and gyou2 draws text 12 px lower than
                    ' the y it is given. The answer's text therefore starts at row + 72, the same
                    ' y as this bar.
                    g.DrawLine(pen1b, 650 + han + 100, 125 * i + gh - 100 + 72, 650 + han + 100 + 180 + gw, 125 * i + gh - 100 + 72)
                    ' The answer monkotas is drawn under s and sm, 60 px below the row top.
                    gyou2(650 + han + 100 + 40, 125 * i + gh - 100 + 60, monkotas(kotaiti(i)), 15)

                Else
                    gyou2(0 + han, 125 * i + 125 + gh - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + han, 125 * i + 125 - 100 + gh + 30, sz, 15)
                    gyou2(100 + han + 40, 125 * i + 125 - 100 + gh, s, 15)
                    gyou2(100 + han + 40, 125 * i + 125 - 100 + gh + 30, sm, 15)
                    g.DrawLine(pen1b, 100 + han, 125 * i + gh + 125 - 100 + 72, 100 + han + 180 + gw, 125 * i + gh + 125 - 100 + 72)
                    gyou2(100 + han + 40, 125 * i + gh + 125 - 100 + 60, monkotas(kotaiti(i)), 15)
                End If
            Next
        End If

        ' PictureBox1 shows the finished sheet. Printing and copying both read this Image, so they
        ' reflect only what was drawn by this point.
        PictureBox1.Image = img    'pictureboz1に画像を描画
    End Sub

    ''' <summary>
    ''' Clicking the sheet offers to copy it to the clipboard as an image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The copy happens only when the user answers Yes. Answering No closes the prompt with no
        ' other effect.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If result = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                ' With the second argument True, the image stays on the clipboard after the
                ' application exits.
                If .Image IsNot Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
