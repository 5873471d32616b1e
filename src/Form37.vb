''' <summary>
''' Renders a two-part worksheet bitmap and lets the user print it or copy it to the clipboard. On
''' load the form copies question arrays and settings from Form31, picks a bold or regular font set,
''' and lays out four questions in a two-column grid at the top of img, then repeats them with
''' answers 1040 px lower. All text goes through gyou2, which reads marker characters in each string
''' to draw fractions, roots, exponents, tall brackets and wrapped lines onto the shared Graphics g;
''' gyou23 does the same onto img3. The fonttype fields are assigned only in Load, so the drawing
''' routines rely on Load having run first.
''' </summary>
Public Class Form37

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Page bitmap for every gyou2 and gkakko call and for the titles, rules and name boxes drawn
    ''' in Load. Its 1940 px height holds the question half at the top and the answer half from y =
    ''' 1040. Load assigns it to PictureBox1, so it is the image that gets printed and copied.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300×600 surface that gyou23 and kakko draw into through g3; anything placed beyond
    ''' 300 px across or 600 px down is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed font set. Load copies four of these into fonttype1 to fonttype4. gyou2 and gyou23 also
    ''' use fnti, fnt and fntt directly, and gyou23 uses fntcc, so those glyphs look the same
    ''' whatever the bold choice.
    ''' </summary>
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntb As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As Font = New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As Font = New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As Font = New Font("Times New Roman", 26)
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As Font = New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As Font = New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every fraction bar, root overline, arc and name box; pen2b draws the ruled
    ''' answer lines of mode 3.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)

    Dim rnd As New Random
    ''' <summary>
    ''' Copies of Form31's arrays, made in Load for indices 0 to 100; mondai has room to 120 but
    ''' only its first 101 slots are filled. moniti(1) selects the layout and moniti(10) the mode 4
    ''' bar length. mondai(0) is drawn as the heading line, and the other slots are picked by the
    ''' numbers in kota.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Active fonts: fonttype1 for normal text, fonttype2 for small digits and exponents, fonttype3
    ''' for italic Latin letters, fonttype4 for the title. They stay Nothing until Load assigns
    ''' them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in Shift_JIS. gyou2 and gyou23 compare this with the character count to tell a
    ''' one-byte character from a two-byte one: "A" gives 1 and "あ" gives 2. That decides whether
    ''' the cursor advances 14 or 28 px.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ' 文字列を後ろから指定された長さ分取得する関数 
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' 指定された文字列が切り出し文字数より大きい場合
        If (iLength <= stTarget.Length) Then
            ' 後ろから指定された文字数分文字列を返す
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            ' When the requested length exceeds the string, the whole string comes back unchanged,
            ' so sRight("abc", 5) returns "abc". A negative length passes the test and makes
            ' Substring throw.
            Return stTarget
        End If
    End Function

    ' 文字列を先頭から指定された長さ分取得する関数 
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' 指定された文字列が切り出し文字数より大きい場合
        If (iLength <= stTarget.Length) Then
            ' 先頭から指定された文字数分文字列を返す
            Return stTarget.Substring(0, iLength)
        Else
            ' Same rule as sRight: sLeft("abc", 2) returns "ab" and sLeft("abc", 5) returns "abc".
            ' A negative length reaches Substring and throws.
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Builds a one-page print job for the picture. The print dialog and the page setup dialog
    ''' share one PrintDocument, and printing starts only if both are closed with OK.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, New System.Drawing.Printing.PrintPageEventHandler(AddressOf pd_PrintPage)
        Dim printDialog1 As New PrintDialog()
        ' PrintDocumentの選択
        printDialog1.Document = pd

        ' Margins are set before the setup dialog opens, so it starts at 150 on each side.
        ' PageSettings margins are in hundredths of an inch, so this is 1.5 inches; EnableMetric
        ' lets the dialog show them in millimetres.
        Dim setDia As PageSetupDialog = New PageSetupDialog
        setDia.Document = pd
        setDia.EnableMetric = True

        setDia.PageSettings.Margins.Top = 150
        setDia.PageSettings.Margins.Bottom = 150
        setDia.PageSettings.Margins.Right = 150
        setDia.PageSettings.Margins.Left = 150

        '印刷確認
        If printDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            'ページ設定
            If setDia.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Print raises PrintPage, which pd_PrintPage handles by drawing the whole image on
                ' a single page.
                pd.Print()
            End If
        End If
        ' The dialogs and the document are released on every path, including Cancel, once Print
        ' has returned.
        setDia.Dispose()
        printDialog1.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Stretches PictureBox1.Image into the margin rectangle, so the 1310×1940 bitmap is scaled to
    ''' fit and takes the margins' proportions rather than its own. HasMorePages = False ends the
    ''' job after this page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rectangle1 As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rectangle1)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall "{" on g3. The glyph is rendered on a white 30×60 tile, then the tile is drawn
    ''' 30 wide and bai high at (xx−10, yy−13). With bai = 120 the brace is stretched to twice its
    ''' height, and the white tile covers whatever lies under it.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim aimg As Bitmap = New Bitmap(30, 60)
        Dim ag As Graphics = Graphics.FromImage(aimg)
        ag.FillRectangle(Brushes.White, 0, 0, 30, 60)
        ag.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(aimg, xx - 10, yy - 13, 30, bai)
        ag.Dispose()
        aimg.Dispose()
    End Sub

    ''' <summary>
    ''' Same tall brace as kakko, but drawn onto the page bitmap through g instead of g3.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim aimg As Bitmap = New Bitmap(30, 60)
        Dim ag As Graphics = Graphics.FromImage(aimg)
        ag.FillRectangle(Brushes.White, 0, 0, 30, 60)
        ag.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(aimg, xx - 10, yy - 13, 30, bai)
        ag.Dispose()
        aimg.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st from (xx, yy) on g, consuming it one character at a time from the front. xgap is
    ''' the cursor in pixels and xs counts half-width units. Markers that wrap a run ($…$,
    ''' &amp;…&amp;, @…@, ¢…¢, #num/den#) read up to the closing marker. They then pad st with
    ''' spaces, so the loop, whose count is fixed at the starting length, never runs past the end.
    ''' su sets the line width: a line breaks after 2·su units or beyond 27·su px.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Scratch tile for the tall bracket markers; a glyph is drawn on it and the tile is then
        ' stretched onto the page.
        Dim timg As Bitmap = New Bitmap(50, 100)
        Dim tg As Graphics = Graphics.FromImage(timg)

        ' When True, ordinary denominator characters are drawn 4 px lower (yy−8 instead of yy−12).
        ' Þ and Ý set and clear it, and a ß or á in a denominator sets it for the rest of this
        ' call.
        Dim root1 As Boolean = False

        Dim ygap As Integer
        ygap = 40
        ' Every vertical offset below is measured from this shifted line, so text requested at yy
        ' lands 12 px lower.
        yy = 12 + yy
        Dim xgap As Integer
        xgap = 0
        Dim xs As Integer
        xs = 0
        Dim sx As String
        Dim sy As String
        Dim wa As Integer
        Dim nm As Integer
        Dim suji As String
        Dim hojosuji As String
        Dim hojonmoji As String
        Dim x As Integer
        Dim xk As Integer
        Dim wx As Integer
        Dim wc As Integer
        Dim wx1 As Integer
        Dim wx2 As Integer
        Dim wy As Integer
        Dim wk1 As Integer
        Dim sai1 As Integer
        Dim sai2 As Integer

        For i As Integer = 1 To st.Length

            '-------（文字の処理ここから）-------'

            If Strings.Left(st, 1) = "Þ" Then
                root1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                root1 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xgap, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xgap = xgap + 22
                Else
                    xgap = xgap + 15
                End If
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("$")
                suji = Strings.Left(st, nm)
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g.DrawString(suji, fnti, Brushes.Black, xx + xgap + 3, yy)	'1文字目
                xgap = xgap + (suji.Length) * 32
                xs = xs + suji.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent; ~ and ¡ draw a small 3
                ' or 4 on the text line. Each advances 12 px and one unit.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xgap + 3, yy)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xgap + 3, yy)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Tall bracket: the glyph drawn on the 50×100 tile is placed 50 wide by 200 high,
                ' doubling its height. Only the top 35 rows of the tile are whitened before each
                ' glyph, and that band lands on the page as a 50×70 white block over what is
                ' already there. Í and Ú give "(" and "{"; Ì and Ù give ")" and "}" and advance 12
                ' px instead of 11.
                tg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(timg, xx + xgap + 5, yy - 12, 50, 200)
                xgap = xgap + 11
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                tg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(timg, xx + xgap + 3, yy - 12, 50, 200)
                xgap = xgap + 14 - 5 + 3
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                tg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(timg, xx + xgap + 5, yy - 12, 50, 200)
                xgap = xgap + 11
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                tg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                tg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(timg, xx + xgap + 3, yy - 12, 50, 200)
                xgap = xgap + 14 - 5 + 3
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("&")
                suji = Strings.Left(st, nm)
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g.DrawString("√", fnt, Brushes.Black, xx + xgap + 3, yy)	'1文字目
                xgap = xgap + 19
                xs = xs + 1
                hojonmoji = suji
                For m As Integer = 1 To suji.Length
                    If Strings.Left(hojonmoji, 1) >= "a" And Strings.Left(hojonmoji, i) < "{" Then
                        g.DrawString(Strings.Left(hojonmoji, 1), fonttype3, Brushes.Black, xx + xgap, yy - 6 + 3)
                        If Strings.Left(hojonmoji, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xgap = xgap + 18
                        Else
                            xgap = xgap + 18
                        End If
                        xs = xs + 1
                    ElseIf Strings.Left(hojonmoji, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + xgap, yy)
                        xgap = xgap + 10
                        xs = xs + 1
                    ElseIf Strings.Left(hojonmoji, 1) >= "'" And Strings.Left(hojonmoji, 1) < ":" Then
                        g.DrawString(Strings.Left(hojonmoji, 1), fonttype1, Brushes.Black, xx + xgap, yy - 6 + 7)
                        xgap = xgap + 15
                        xs = xs + 1
                    Else
                        g.DrawString(Strings.Left(hojonmoji, 1), fonttype1, Brushes.Black, xx + xgap, yy - 6 + 7)
                        xgap = xgap + 23
                        xs = xs + 1
                    End If
                    hojonmoji = hojonmoji.Remove(0, 1)
                Next
                ' The overline's start is estimated back from the cursor at 16 px per enclosed
                ' character plus 10, not taken from where the √ was drawn.
                g.DrawLine(pen1b, xx + xgap - (suji.Length * 16) + 10, yy + 1, xx + xgap + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("@")
                suji = Strings.Left(st, nm)
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g.DrawString(suji, fonttype1, Brushes.Black, xx + xgap + 3, yy)	'1文字目
                xgap = xgap + (suji.Length) * 16
                xs = xs + suji.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("¢")
                suji = Strings.Left(st, nm)                                             '2文字の場合そのまま
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next

                st = st.Remove(0, nm) & hojosuji
                g.DrawString(suji, fonttype1, Brushes.Black, xx + xgap + 3, yy)	'1文字目

                If suji.Length = 2 Then
                    g.DrawArc(pen1b, xx + xgap + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xgap + 8, yy - 2, 36, 10, 185, 170)
                End If
                xgap = xgap + (suji.Length) * 16
                xs = xs + suji.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks "+" over "-" 10 px apart to form a plus-minus sign 17 px wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + xgap + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xgap + 3, yy + 8)
                xgap = xgap + 17
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 3, yy)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1)
                st = st & "  "
                nm = st.IndexOf("/")
                sx = Strings.Left(st, nm)
                st = st.Remove(0, nm + 1) & "                   　  "
                nm = st.IndexOf("#")
                sy = Strings.Left(st, nm)
                st = st.Remove(0, nm) & "                    　 "
                xgap = xgap + 2
                If sx = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xgap, yy)
                    xgap = xgap + 15
                    xs = xs + 1
                ElseIf sy = "1" Then
                    g.DrawString(sx, fonttype1, Brushes.Black, xx + xgap, yy)
                    xgap = xgap + sx.Length * 15
                    xs = xs + sx.ToString.Length
                Else
                    ' Numerator shorter than denominator: wa shifts the numerator right by 7 px
                    ' per character of difference to centre it, so "1" over "12" gives wa = 7.
                    If sx.ToString.Length < sy.ToString.Length Then
                        wa = (sy.ToString.Length - sx.ToString.Length) * 7
                        wx = xx + xgap + 5
                        wc = 0
                        wx1 = 0
                        wx2 = 0
                        wy = 0
                        wk1 = 0

                        ' wx is the numerator's cursor, starting at xx+xgap+5. Every numerator
                        ' character is drawn shifted by wa, and a √ records sai1 and sai2 for the
                        ' overline drawn after the loop.
                        For s As Integer = 0 To sx.Length - 1
                            If sx.Substring(s, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, wx + wa, yy - 12)
                                wx1 = wx + 15 + 5
                                wx = wx + 15 + 2
                                wc = 6
                                wk1 = 2
                                sai1 = wx
                                sai2 = sx.Length - sx.IndexOf("√")
                            ElseIf sx.Substring(s, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, wx + wa, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, wx + wa, yy - 4)
                                wx = wx + 14
                            ElseIf sx.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, wx + wa + 4, yy - 12)
                                wx = wx + 10
                            ElseIf sx.Substring(s, 1) >= "a" And sx.Substring(s, 1) <= "z" Then
                                g.DrawString(sx.Substring(s, 1), fonttype3, Brushes.Black, wx + wa, yy - 12 - 5 + 2)
                                wx = wx + 14
                            Else
                                g.DrawString(sx.Substring(s, 1), fonttype1, Brushes.Black, wx + wa, yy - 12)
                                wx = wx + 14
                            End If
                            If wc = 6 Then
                                If sx.Substring(s, 1) = "+" Or sx.Substring(s, 1) = "-" Then
                                    wy = wx + 5 - 14
                                End If
                            End If
                        Next

                        ' This overline is drawn whenever the numerator holds a √. It spans 15 px
                        ' per character from the √ to the end, less 7.
                        If sx.IndexOf("√") >= 0 Then '	ルートがあればかける
                            g.DrawLine(pen1b, sai1 + wa, yy - 11, sai1 + wa + (15 * sai2) - 7, yy - 11)                                  '横棒
                        End If

                        ' Denominator characters sit on a 15 px grid starting at xx+xgap+5. ß and
                        ' á draw a √ followed by an overline 10 or 25 px long, beginning
                        ' 15·(s+1)+15 px in. At s = 0 a ß line runs from xx+xgap+30 to xx+xgap+40.
                        For s As Integer = 0 To sy.Length - 1
                            If sy.Substring(s, 1) >= "a" And sy.Substring(s, 1) <= "z" Then
                                g.DrawString(sy.Substring(s, 1), fonttype3, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 12 - 5 + 2)
                            ElseIf sy.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 12 + 2)
                            ElseIf sy.Substring(s, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 8)
                                root1 = True
                                g.DrawLine(pen1b, xx + xgap + 15 + 15 * (s + 1), 25 + yy - 9, xx + xgap + 15 + 15 * (s + 1) + 10, 25 + yy - 9)		'横棒
                            ElseIf sy.Substring(s, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 8)
                                root1 = True
                                g.DrawLine(pen1b, xx + xgap + 15 + 15 * (s + 1), 25 + yy - 9, xx + xgap + 15 + 15 * (s + 1) + 25, 25 + yy - 9) '横棒
                            Else
                                If root1 = False Then
                                    g.DrawString(sy.Substring(s, 1), fonttype1, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 12)
                                Else
                                    g.DrawString(sy.Substring(s, 1), fonttype1, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length follows the denominator. For "12", x = 2·13+5 = 31, so the
                        ' bar runs from xx+xgap+5 to xx+xgap+44, the cursor moves 43 px and xs
                        ' grows by 3 (the length plus one).
                        x = sy.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + xgap + 5, 25 + yy - 12, xx + xgap + x + 13, 25 + yy - 12)
                        xgap = xgap + x + 7 + 5
                        xs = xs + sy.ToString.Length + 1
                    Else
                        ' Numerator at least as long: the numerator starts unshifted, and the
                        ' denominator is moved right by wa plus wk1, the 2 px nudge set when the
                        ' numerator holds a √.
                        wa = (sx.ToString.Length - sy.ToString.Length) * 7
                        wx = xx + xgap + 5
                        wc = 0
                        wx1 = 0
                        wx2 = 0
                        wy = 0
                        wk1 = 0

                        For s As Integer = 0 To sx.Length - 1
                            If sx.Substring(s, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, wx, yy - 12)
                                wx1 = wx + 15 + 5
                                wx = wx + 15 + 2
                                wc = 6
                                wk1 = 2
                            ElseIf sx.Substring(s, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, wx, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, wx, yy - 4)
                                wx = wx + 14
                            ElseIf sx.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, wx + 4, yy - 12)
                                wx = wx + 10
                            ElseIf sx.Substring(s, 1) >= "a" And sx.Substring(s, 1) <= "z" Then
                                g.DrawString(sx.Substring(s, 1), fonttype3, Brushes.Black, wx, yy - 12 - 5)
                                wx = wx + 14
                            Else
                                g.DrawString(sx.Substring(s, 1), fonttype1, Brushes.Black, wx, yy - 12)
                                wx = wx + 14
                            End If

                            ' After a √, a "+" or "-" marks where the radicand ends. Because wx
                            ' has already moved 14 px past the sign, wy lands 5 px past the sign's
                            ' left edge.
                            If wc = 6 Then
                                If sx.Substring(s, 1) = "+" Or sx.Substring(s, 1) = "-" Then
                                    wy = wx + 5 - 14
                                End If
                            End If
                        Next

                        ' The root's overline runs from wx1 to wy when a sign followed the root,
                        ' or else to 5 px past the numerator's end. Trace "√2+3" with wx = 100 at
                        ' the √: wx1 = 120, and the cursor reaches 131, then 145 with wy = 136,
                        ' then 159. wx2 = 164, so the line runs from 120 to 136, over the 2 only.
                        If wc = 6 Then
                            wx2 = wx + 5
                            If wx2 > wy And wy > 0 Then
                                g.DrawLine(pen1b, wx1, yy - 11, wy, yy - 11)
                            Else
                                g.DrawLine(pen1b, wx1, yy - 11, wx2, yy - 11)
                            End If
                        End If

                        For s As Integer = 0 To sy.Length - 1
                            If sy.Substring(s, 1) >= "a" And sy.Substring(s, 1) <= "z" Then
                                g.DrawString(sy.Substring(s, 1), fonttype3, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 12 - 5 + 2)
                            ElseIf sy.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 12 + 2)
                            ElseIf sy.Substring(s, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 8)
                                root1 = True
                                g.DrawLine(pen1b, xx + xgap + 15 + wa + wk1 + (15 * (s + 1)), 25 + yy - 9, xx + xgap + 15 + wa + wk1 + (15 * (s + 1)) + 10, 25 + yy - 9)		'横棒
                            ElseIf sy.Substring(s, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 8)
                                root1 = True
                                g.DrawLine(pen1b, xx + xgap + 15 + wa + wk1 + (15 * (s + 1)), 25 + yy - 9, xx + xgap + 15 + wa + wk1 + (15 * (s + 1)) + 25, 25 + yy - 9)		'横棒
                            Else
                                If root1 = False Then
                                    g.DrawString(sy.Substring(s, 1), fonttype1, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 12)
                                Else
                                    g.DrawString(sy.Substring(s, 1), fonttype1, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length follows the numerator plus wc. "12" without a root gives x =
                        ' 33, a bar from xx+xgap+5 to xx+xgap+40, and a cursor move of 40 px (x +
                        ' 7 + wc). With a root, wc adds 6 to both the bar and the move.
                        x = sx.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + xgap + 5, 25 + yy - 12, xx + xgap + x + 7 + wc, 25 + yy - 12)
                        xgap = xgap + x + 7 + 5 + wc - 5
                        xs = xs + sx.ToString.Length + 1
                    End If
                End If

            Else
                ' Any other character is drawn in fonttype1. A one-byte Shift_JIS character counts
                ' 1 unit and 14 px, and a two-byte one counts 2 units and 28 px. "°" falls in the
                ' two-byte path but moves only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xgap, yy)	'1文字目
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xgap = xgap + 14
                    xs = xs + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xgap = xgap + 12
                    Else
                        xgap = xgap + 28
                    End If
                    xs = xs + 2
                End If
            End If

            '-------（ここまで）-------'


            If xs >= su * 2 Or xgap > 27 * su Then
                ' At a line break, if the next character is a Japanese or ASCII comma or full
                ' stop, it is drawn at the end of the current line rather than opening the next
                ' one. Appending a space and dropping one character, followed by the usual removal
                ' below, removes both the current character and the punctuation. The length still
                ' shrinks by only one per step, as the fixed loop needs.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xgap, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                xk = xgap
                xs = 0
                ' The next line starts 40 px lower at xx with the unit count reset. With su = 20,
                ' a break comes after 40 units or once the cursor passes 540 px.
                yy = yy + ygap
                xgap = 0
            End If

            ' Removes the character just handled; for $, &, @, ¢ and # this is the closing marker
            ' left at the front of st.
            st = st.Remove(0, 1)

        Next
        ' Only the scratch tile is freed here; g and img are fields and stay open for later calls.
        tg.Dispose()
        timg.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same marker language as gyou2, drawn onto img3 through g3, with these differences.
    ''' Þ, Ý and the ß/á denominator roots are not recognised, and letters are matched by a plain
    ''' a–z range. The whole bracket tile is cleared each time, and root contents use fntcc and fnt
    ''' whatever the bold setting. In the shorter-numerator fraction, the root overline moves right
    ''' by wa along with the numerator.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim timg As Bitmap = New Bitmap(50, 100)
        Dim tg As Graphics = Graphics.FromImage(timg)

        Dim ygap As Integer
        ygap = 40
        yy = 12 + yy
        Dim xgap As Integer
        xgap = 0
        Dim xs As Integer
        xs = 0
        Dim sx As String
        Dim sy As String
        Dim wa As Integer
        Dim nm As Integer
        Dim suji As String
        Dim hojosuji As String
        Dim hojonmoji As String
        Dim x As Integer
        Dim xk As Integer
        Dim wx As Integer
        Dim wc As Integer
        Dim wx1 As Integer
        Dim wx2 As Integer
        Dim wy As Integer
        Dim wk1 As Integer

        For i As Integer = 1 To st.Length

            '-------（文字の処理ここから）-------'

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xgap, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xgap = xgap + 22
                Else
                    xgap = xgap + 15
                End If
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("$")
                suji = Strings.Left(st, nm)
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g3.DrawString(suji, fnti, Brushes.Black, xx + xgap + 3, yy)	'1文字目
                xgap = xgap + (suji.Length) * 32
                xs = xs + suji.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xgap + 3, yy)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xgap + 3, yy)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Here the full 50×100 tile is whitened, so no part of an earlier glyph carries
                ' into the next bracket; the tile is still stretched to 50×200.
                tg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(timg, xx + xgap + 5, yy - 12, 50, 200)
                xgap = xgap + 11
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                tg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(timg, xx + xgap + 3, yy - 12, 50, 200)
                xgap = xgap + 14 - 5 + 3
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                tg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(timg, xx + xgap + 5, yy - 12, 50, 200)
                xgap = xgap + 11
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                tg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                tg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(timg, xx + xgap + 3, yy - 12, 50, 200)
                xgap = xgap + 14 - 5 + 3
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("&")
                suji = Strings.Left(st, nm)
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g3.DrawString("√", fnt, Brushes.Black, xx + xgap + 3, yy)	'1文字目
                xgap = xgap + 19
                xs = xs + 1
                hojonmoji = suji
                For m As Integer = 1 To suji.Length
                    If Strings.Left(hojonmoji, 1) >= "a" And Strings.Left(hojonmoji, i) < "{" Then
                        g3.DrawString(Strings.Left(hojonmoji, 1), fntcc, Brushes.Black, xx + xgap, yy - 6 + 3)
                        If Strings.Left(hojonmoji, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xgap = xgap + 18
                        Else
                            xgap = xgap + 18
                        End If
                        xs = xs + 1
                    ElseIf Strings.Left(hojonmoji, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + xgap, yy)
                        xgap = xgap + 10
                        xs = xs + 1
                    ElseIf Strings.Left(hojonmoji, 1) >= "'" And Strings.Left(hojonmoji, 1) < ":" Then
                        ' Inside a root, characters from ' through 9 advance 15 px and the others
                        ' 23 px, both drawn in fnt rather than fonttype1.
                        g3.DrawString(Strings.Left(hojonmoji, 1), fnt, Brushes.Black, xx + xgap, yy - 6 + 7)
                        xgap = xgap + 15
                        xs = xs + 1
                    Else
                        g3.DrawString(Strings.Left(hojonmoji, 1), fnt, Brushes.Black, xx + xgap, yy - 6 + 7)
                        xgap = xgap + 23
                        xs = xs + 1
                    End If
                    hojonmoji = hojonmoji.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + xgap - (suji.Length * 16) + 10, yy + 1, xx + xgap + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("@")
                suji = Strings.Left(st, nm)
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g3.DrawString(suji, fonttype1, Brushes.Black, xx + xgap + 3, yy)	'1文字目
                xgap = xgap + (suji.Length) * 16
                xs = xs + suji.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   "
                nm = st.IndexOf("¢")
                suji = Strings.Left(st, nm)                                             '2文字の場合そのまま
                hojosuji = ""
                For t As Integer = 1 To suji.Length + 2
                    hojosuji = hojosuji & " "
                Next
                st = st.Remove(0, nm) & hojosuji
                g3.DrawString(suji, fonttype1, Brushes.Black, xx + xgap + 3, yy)	'1文字目

                If suji.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xgap + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xgap + 8, yy - 2, 36, 10, 185, 170)
                End If
                xgap = xgap + (suji.Length) * 16
                xs = xs + suji.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xgap + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xgap + 3, yy + 8)
                xgap = xgap + 17
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 3, yy)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xgap + 3, yy - 12)
                xgap = xgap + 12
                xs = xs + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1)
                st = st & "  "
                nm = st.IndexOf("/")
                sx = Strings.Left(st, nm)
                st = st.Remove(0, nm + 1) & "                   　  "
                nm = st.IndexOf("#")
                sy = Strings.Left(st, nm)
                st = st.Remove(0, nm) & "                    　 "
                xgap = xgap + 2
                If sx = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xgap, yy)
                    xgap = xgap + 15
                    xs = xs + 1
                ElseIf sy = "1" Then
                    g3.DrawString(sx, fonttype1, Brushes.Black, xx + xgap, yy)
                    xgap = xgap + sx.Length * 15
                    xs = xs + sx.ToString.Length
                Else
                    If sx.ToString.Length < sy.ToString.Length Then
                        wa = (sy.ToString.Length - sx.ToString.Length) * 7
                        wx = xx + xgap + 5
                        wc = 0
                        wx1 = 0
                        wx2 = 0
                        wy = 0
                        wk1 = 0

                        For s As Integer = 0 To sx.Length - 1
                            If sx.Substring(s, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, wx + wa, yy - 12)
                                wx1 = wx + 15 + 5
                                wx = wx + 15 + 2
                                wc = 6
                                wk1 = 2
                            ElseIf sx.Substring(s, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, wx + wa, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, wx + wa, yy - 4)
                                wx = wx + 14
                            ElseIf sx.Substring(s, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, wx + wa + 4, yy - 12)
                                wx = wx + 10
                            ElseIf sx.Substring(s, 1) >= "a" And sx.Substring(s, 1) <= "z" Then
                                g3.DrawString(sx.Substring(s, 1), fonttype3, Brushes.Black, wx + wa, yy - 12 - 5 + 2)
                                wx = wx + 14
                            Else
                                g3.DrawString(sx.Substring(s, 1), fonttype1, Brushes.Black, wx + wa, yy - 12)
                                wx = wx + 14
                            End If

                            If wc = 6 Then
                                If sx.Substring(s, 1) = "+" Or sx.Substring(s, 1) = "-" Then
                                    wy = wx + 5 - 14
                                End If
                            End If
                        Next
                        ' With wc = 6 the overline is chosen as in the longer-numerator case, but
                        ' every end point is moved right by wa to follow the centred numerator.
                        If wc = 6 Then
                            wx2 = wx + 5 + wa
                            If wx2 > wy + wa And wy > 0 Then
                                g3.DrawLine(pen1b, wx1 + wa, yy - 11, wy + wa, yy - 11)
                            Else
                                g3.DrawLine(pen1b, wx1 + wa, yy - 11, wx2, yy - 11)
                            End If
                        End If
                        ' The denominator has no root markers here: letters use fonttype3 and
                        ' everything else fonttype1, on a 15 px grid.
                        For s As Integer = 0 To sy.Length - 1
                            If sy.Substring(s, 1) >= "a" And sy.Substring(s, 1) <= "z" Then
                                g3.DrawString(sy.Substring(s, 1), fonttype3, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sy.Substring(s, 1), fonttype1, Brushes.Black, xx + xgap + 5 + (15 * s), 23 + yy - 12)
                            End If
                        Next
                        x = sy.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xgap + 5, 25 + yy - 12, xx + xgap + x + 13, 25 + yy - 12)
                        xgap = xgap + x + 7 + 5
                        xs = xs + sy.ToString.Length + 1
                    Else
                        wa = (sx.ToString.Length - sy.ToString.Length) * 7
                        wx = xx + xgap + 5
                        wc = 0
                        wx1 = 0
                        wx2 = 0
                        wy = 0
                        wk1 = 0

                        For s As Integer = 0 To sx.Length - 1
                            If sx.Substring(s, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, wx, yy - 12)
                                wx1 = wx + 15 + 5
                                wx = wx + 15 + 2
                                wc = 6
                                wk1 = 2
                            ElseIf sx.Substring(s, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, wx, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, wx, yy - 4)
                                wx = wx + 14
                            ElseIf sx.Substring(s, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, wx + 4, yy - 12)
                                wx = wx + 10
                            ElseIf sx.Substring(s, 1) >= "a" And sx.Substring(s, 1) <= "z" Then
                                g3.DrawString(sx.Substring(s, 1), fonttype3, Brushes.Black, wx, yy - 12 - 5 + 2)
                                wx = wx + 14
                            Else
                                g3.DrawString(sx.Substring(s, 1), fonttype1, Brushes.Black, wx, yy - 12)
                                wx = wx + 14
                            End If

                            If wc = 6 Then
                                If sx.Substring(s, 1) = "+" Or sx.Substring(s, 1) = "-" Then
                                    wy = wx + 5 - 14
                                End If
                            End If
                        Next

                        If wc = 6 Then
                            wx2 = wx + 5
                            If wx2 > wy And wy > 0 Then
                                g3.DrawLine(pen1b, wx1, yy - 11, wy, yy - 11)
                            Else
                                g3.DrawLine(pen1b, wx1, yy - 11, wx2, yy - 11)
                            End If
                        End If

                        For s As Integer = 0 To sy.Length - 1
                            If sy.Substring(s, 1) >= "a" And sy.Substring(s, 1) <= "z" Then
                                g3.DrawString(sy.Substring(s, 1), fonttype3, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sy.Substring(s, 1), fonttype1, Brushes.Black, xx + xgap + 5 + wa + wk1 + (15 * s), 23 + yy - 12)
                            End If
                        Next

                        x = sx.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + xgap + 5, 25 + yy - 12, xx + xgap + x + 7 + wc, 25 + yy - 12)
                        xgap = xgap + x + 7 + 5 + wc - 5
                        xs = xs + sx.ToString.Length + 1
                    End If
                End If
            Else
                ' Plain characters use gyou2's widths: 14 px for one Shift_JIS byte, 28 px for
                ' two, and 12 px for "°".
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xgap, yy)	'1文字目
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xgap = xgap + 14
                    xs = xs + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xgap = xgap + 12
                    Else
                        xgap = xgap + 28
                    End If
                    xs = xs + 2
                End If
            End If

            '-------（ここまで）-------'


            If xs >= su * 2 Or xgap > 27 * su Then
                ' Same line-end handling as gyou2: a trailing comma or full stop is pulled onto
                ' the current line, then the cursor moves down 40 px.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xgap, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                xk = xgap
                xs = 0
                yy = yy + ygap
                xgap = 0
            End If

            st = st.Remove(0, 1)

        Next
        tg.Dispose()
        timg.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the whole sheet in img. It chooses fonts, copies data from Form31 and reads the four
    ''' question numbers. It then draws titles and name boxes for both halves, draws questions and
    ''' answers in the layout picked by moniti(1), and finally shows img.
    ''' </summary>
    Private Sub Form37_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim ir As Integer
        Dim kota(4) As Integer

        ' RadioButton1 selects the bold set for text, small digits, letters and the title;
        ' otherwise the regular set is used.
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


        ' Copies slots 0 to 100 of all four arrays, so Form31's arrays must have at least 101
        ' entries.
        For i = 0 To 100
            mondai(i) = Form31.mondai(i)
            moniti(i) = Form31.moniti(i)
            monstkota(i) = Form31.monstkota(i)
            monkotas(i) = Form31.monkotas(i)
        Next

        ' TextBox3 to TextBox6 hold the indices of the four questions, converted to Integer
        ' implicitly. Text that cannot be read as a number throws InvalidCastException. kota(0) is
        ' not used.
        kota(1) = Form31.TextBox3.Text
        kota(2) = Form31.TextBox4.Text
        kota(3) = Form31.TextBox5.Text
        kota(4) = Form31.TextBox6.Text

        ' A new Bitmap starts transparent, so the page is filled white first; otherwise the print
        ' and the clipboard copy would get a transparent background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 gives a fixed title followed by TextBox1's text at x = 190; otherwise
        ' TextBox2's text is the title at x = 100.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds the class and name box at the top right of the question half.
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        Dim kak As Integer
        Dim ka As Integer

        ' kak moves everything down to the answer half at y = 1040, and ka indents the "=" answer
        ' lines by 70 px.
        kak = 1040
        ka = 70

        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + kak)
        Else
            g.DrawString(Form31.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + kak)
        End If

        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + kak)
            g.DrawRectangle(pen1b, 740, 30 + kak, 550, 60)
        End If

        ' Modes 2 and 22 are drawn exactly as mode 1.
        If moniti(1) = 2 Then '括弧の用語演習
            moniti(1) = 1
        End If

        If moniti(1) = 22 Then '括弧の用語演習
            moniti(1) = 1
        End If

        ' Four questions in a two-column grid: odd numbers on the left at x = 0, even numbers on
        ' the right at x = 650. The rows start at y = 180 for questions 1 and 2 and at y = 560 for
        ' 3 and 4. Labels use full-width digits such as "(１)", and lines wrap at su = 30.
        If moniti(1) = 1 Then '問題の場合
            gyou2(0, 90, mondai(0), 20)
            For ir = 1 To 4
                If ir Mod 2 = 0 Then
                    gyou2(650, (190 * ir) - 200, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kota(ir)), 30)
                Else
                    gyou2(0, (190 * ir) + 190 - 200, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kota(ir)), 30)
                End If
            Next
        End If

        ' Answer half for mode 1: each question is repeated 1040 px lower at su = 35. Up to three
        ' "=" lines follow from monstkota at kota, kota+10 and kota+20, each 50 px further down
        ' and indented 70 px; empty entries are skipped. With kota(1) = 3, entries 3, 13 and 23
        ' are tried, so kota must stay at or below 80 to keep kota+20 in range.
        If moniti(1) = 1 Then '問題の場合
            gyou2(0, 90 + kak, mondai(0), 20)

            For i = 1 To 4

                If i Mod 2 = 0 Then
                    gyou2(650, (190 * i) + kak - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kota(i)), 35)
                    If monstkota(kota(i)) <> "" Then
                        gyou2(ka + 650, (190 * i) + kak - 200 + 50, "=" & monstkota(kota(i)), 35)
                    End If
                    If monstkota(kota(i) + 10) <> "" Then
                        gyou2(ka + 650, (190 * i) + kak + 50 - 200 + 50, "=" & monstkota(kota(i) + 10), 35)
                    End If
                    If monstkota(kota(i) + 20) <> "" Then
                        gyou2(ka + 650, (190 * i) + kak + 100 - 200 + 50, "=" & monstkota(kota(i) + 20), 35)
                    End If
                Else
                    gyou2(0, (190 * i) + 190 + kak - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kota(i)), 35)
                    If monstkota(kota(i)) <> "" Then gyou2(ka, (190 * i) + 190 + kak - 200 + 50, "=" & monstkota(kota(i)), 35)
                    If monstkota(kota(i) + 10) <> "" Then
                        gyou2(ka, (190 * i) + 190 + kak + 50 - 200 + 50, "=" & monstkota(kota(i) + 10), 35)
                    End If
                    If monstkota(kota(i) + 20) <> "" Then
                        gyou2(ka, (190 * i) + 190 + kak + 100 - 200 + 50, "=" & monstkota(kota(i) + 20), 35)
                    End If
                End If
            Next
        End If

        ' Mode 3 uses the same question layout as mode 1.
        If moniti(1) = 3 Then '問題の場合
            gyou2(0, 90, mondai(0), 20)
            For ir = 1 To 4
                If ir Mod 2 = 0 Then
                    gyou2(650, (190 * ir) - 200, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kota(ir)), 30)
                Else
                    gyou2(0, (190 * ir) + 190 - 200, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")  " & mondai(kota(ir)), 30)
                End If
            Next
        End If

        ' Mode 3 answer half: the question sits at the row's left. To its right (ka = 300, plus
        ' 100), monkotas is followed by monstkota entries kota+40 to kota+80, each 30 px lower and
        ' shifted right. Three 2 px rules are drawn at 40, 100 and 160 px below the row top. An
        ' "=" line with monkotas is added 50 px down near the column's left. kota+80 must stay
        ' within 100.
        If moniti(1) = 3 Then '問題の場合
            ka = 300

            Dim kai As Integer
            For kai = 1 To 4

                If kai Mod 2 = 0 Then
                    gyou2(650, (190 * kai) + kak - 200, "(" & StrConv(kai.ToString, VbStrConv.Wide, 0) & ")" & mondai(kota(kai)), 35)
                    gyou2(ka + 650 + 100, (190 * kai) + kak - 200, monkotas(kota(kai)), 35)
                    gyou2(ka + 650 + 43, (190 * kai) + kak - 200 + 30, monstkota(kota(kai) + 40), 35)
                    gyou2(ka + 650 + 100, (190 * kai) + kak - 200 + 60, monstkota(kota(kai) + 50), 35)
                    gyou2(ka + 650 + 150, (190 * kai) + kak - 200 + 90, monstkota(kota(kai) + 60), 35)
                    gyou2(ka + 650 + 150, (190 * kai) + kak - 200 + 120, monstkota(kota(kai) + 70), 35)
                    gyou2(ka + 650 + 210, (190 * kai) + kak - 200 + 150, monstkota(kota(kai) + 80), 35)
                    gyou2(ka + 650 + 210, (190 * kai) + kak - 200 + 180, monstkota(kota(kai) + 80), 35)
                    g.DrawLine(pen2b, ka + 650 + 100 - 9, (190 * kai) + kak - 200 + 40, ka + 650 + 300, (190 * kai) + kak - 200 + 40)
                    g.DrawLine(pen2b, ka + 650 + 100 - 7, (190 * kai) + kak - 200 + 100, ka + 650 + 300, (190 * kai) + kak - 200 + 100)
                    g.DrawLine(pen2b, ka + 650 + 100 + 50, (190 * kai) + kak - 200 + 160, ka + 650 + 300, (190 * kai) + kak - 200 + 160)
                    gyou2(720, (190 * kai) + kak - 200 + 50, "=" & monkotas(kota(kai)), 35)
                Else
                    gyou2(0, (190 * kai) + 190 + kak - 200, "(" & StrConv(kai.ToString, VbStrConv.Wide, 0) & ")" & mondai(kota(kai)), 35)
                    gyou2(ka + 100, (190 * kai) + 190 + kak - 200, monkotas(kota(kai)), 35)
                    gyou2(ka + 43, (190 * kai) + 190 + kak - 200 + 30, monstkota(kota(kai) + 40), 35)
                    gyou2(ka + 100, (190 * kai) + 190 + kak - 200 + 60, monstkota(kota(kai) + 50), 35)
                    gyou2(ka + 150, (190 * kai) + 190 + kak - 200 + 90, monstkota(kota(kai) + 60), 35)
                    gyou2(ka + 150, (190 * kai) + 190 + kak - 200 + 120, monstkota(kota(kai) + 70), 35)
                    gyou2(ka + 210, (190 * kai) + 190 + kak - 200 + 150, monstkota(kota(kai) + 80), 35)
                    gyou2(ka + 210, (190 * kai) + 190 + kak - 200 + 180, monstkota(kota(kai) + 80), 35)
                    g.DrawLine(pen2b, ka + 100 - 9, (190 * kai) + 190 + kak - 200 + 40, ka + 300, (190 * kai) + 190 + kak - 200 + 40)
                    g.DrawLine(pen2b, ka + 100 - 9, (190 * kai) + 190 + kak - 200 + 100, ka + 300, (190 * kai) + 190 + kak - 200 + 100)
                    g.DrawLine(pen2b, ka + 100 + 50, (190 * kai) + 190 + kak - 200 + 160, ka + 300, (190 * kai) + 190 + kak - 200 + 160)
                    gyou2(70, (190 * kai) + 190 + kak - 200 + 50, "=" & monkotas(kota(kai)), 35)
                End If
            Next
        End If


        ' Offsets are reset for mode 4's question half, which is drawn without them.
        kak = 0
        ka = 0

        ' When moniti(10) is 3, each mode 4 fraction bar is 30 px longer: 210 instead of 180.
        Dim ze As Integer = 0
        If moniti(10) = 3 Then
            ze = 30
        Else
            ze = 0
        End If

        ' Mode 4 splits each question at two backslashes, so "a\b\c" gives mo = "a", mo2 = "b",
        ' mo3 = "c". mo is drawn at the row top, 40 px right of the bar's start, and mo2 30 px
        ' lower at the start, with mo3 beside it. A bar runs 72 px below the row top. A question
        ' with fewer than two backslashes makes IndexOf return −1 and Substring throw.
        If moniti(1) = 4 Then '問題の場合
            gyou2(0, 90, mondai(0), 20)
            For ir = 1 To 4
                Dim mo As String = ""
                Dim mo2 As String = ""
                Dim mo3 As String = ""

                Dim mon As String = mondai(kota(ir))
                '\で切り出し
                Dim np As Integer = mon.IndexOf("\")
                mo = mon.Substring(0, np)
                '切り出し後の残りの文字列を格納
                mon = mon.Substring(np + 1)

                '\で切り出し
                np = mon.IndexOf("\")
                mo2 = mon.Substring(0, np)
                mo3 = mon.Substring(np + 1)

                If ir Mod 2 = 0 Then
                    '偶数のとき
                    gyou2(650 + ka, (190 * ir) - 200, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + ka + 100, (190 * ir) - 200 + 30, mo2, 15)
                    gyou2(650 + ka + 100 + 40, (190 * ir) - 200, mo, 15)
                    gyou2(650 + ka + 100 + 40, (190 * ir) - 200 + 30, mo3, 15)
                    g.DrawLine(pen1b, 650 + ka + 100, (190 * ir) - 200 + 72, 650 + ka + 100 + 180 + ze, (190 * ir) - 200 + 72)
                Else
                    '奇数のとき
                    gyou2(0 + ka, (190 * ir) + 190 - 200, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + ka, (190 * ir) + 190 - 200 + 30, mo2, 15)
                    gyou2(100 + ka + 40, (190 * ir) + 190 - 200, mo, 15)
                    gyou2(100 + ka + 40, (190 * ir) + 190 - 200 + 30, mo3, 15)
                    g.DrawLine(pen1b, 100 + ka, (190 * ir) + 190 - 200 + 72, 100 + ka + 180 + ze, (190 * ir) + 190 - 200 + 72)
                End If
            Next
        End If

        ' Answer half for mode 4: the same layout 1040 px lower, plus monkotas drawn 60 px below
        ' the row top in mo3's column.
        kak = 1040
        ka = 0

        If moniti(1) = 4 Then '問題の場合
            gyou2(0, 90 + kak, mondai(0), 20)
            For ir = 1 To 4
                Dim mo As String = ""
                Dim mo2 As String = ""
                Dim mo3 As String = ""

                Dim mon As String = mondai(kota(ir))
                '\で切り出し
                Dim np As Integer = mon.IndexOf("\")
                mo = mon.Substring(0, np)
                '切り出し後の残りの文字列を格納
                mon = mon.Substring(np + 1)

                '\で切り出し
                np = mon.IndexOf("\")
                mo2 = mon.Substring(0, np)
                mo3 = mon.Substring(np + 1)


                If ir Mod 2 = 0 Then
                    '偶数のとき
                    gyou2(650 + ka, (190 * ir) - 200 + kak, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + ka + 100, (190 * ir) - 200 + kak + 30, mo2, 15)
                    gyou2(650 + ka + 100 + 40, (190 * ir) - 200 + kak, mo, 15)
                    gyou2(650 + ka + 100 + 40, (190 * ir) - 200 + kak + 30, mo3, 15)

                    g.DrawLine(pen1b, 650 + ka + 100, (190 * ir) - 200 + kak + 72, 650 + ka + 100 + 180 + ze, (190 * ir) - 200 + kak + 72)

                    gyou2(650 + ka + 100 + 40, (190 * ir) - 200 + kak + 60, monkotas(kota(ir)), 15)
                Else
                    '奇数のとき
                    gyou2(0 + ka, (190 * ir) + 190 - 200 + kak, "(" & StrConv(ir.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + ka, (190 * ir) + 190 - 200 + kak + 30, mo2, 15)
                    gyou2(100 + ka + 40, (190 * ir) + 190 - 200 + kak, mo, 15)
                    gyou2(100 + ka + 40, (190 * ir) + 190 - 200 + kak + 30, mo3, 15)

                    g.DrawLine(pen1b, 100 + ka, (190 * ir) + kak + 190 - 200 + 72, 100 + ka + 180 + ze, (190 * ir) + kak + 190 - 200 + 72)
                    gyou2(100 + ka + 40, (190 * ir) + kak + 190 - 200 + 60, monkotas(kota(ir)), 15)
                End If
            Next
        End If

        ' The picture box shows img itself, and the print and clipboard handlers both read that
        ' bitmap through PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying; passing True to SetDataObject keeps the image on the clipboard after
    ''' the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim s1 As DialogResult
        s1 = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If s1 = DialogResult.Yes Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
