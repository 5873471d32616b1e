' Builds a printable worksheet image and a matching answer image on one 1310x1940 bitmap, shows it
' in PictureBox1, and lets the user print it or copy it to the clipboard. On load the form copies
' problem text, answers and layout codes from Form71, chooses a normal or bold font set, and lays
' out four problems in a two-column grid: first the question half, then the answer half 1040
' pixels lower. gyou2 does all the text drawing. It reads a small markup language one character at
' a time and draws fractions, roots, exponents, brackets and wrapped lines onto img through g. The
' fonttype fields must be set before any call to gyou2 or gyou23, because both draw with them.
' gyou23 and kakko use the same technique but draw on the separate img3 surface.
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class Form77
    Dim memoryImage As Bitmap '画面イメージの保存
    ''' <summary>
    ''' A public surface with its own Graphics; anything drawn through gc lands in canvas, not in
    ''' the sheet that is displayed.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The sheet that is displayed and printed. Rows 0 to about 1000 hold the questions, and rows
    ''' from 1040 (px in Load) to 1940 hold the answer copy.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940) '算数用
    Dim g As Graphics = Graphics.FromImage(img) '算数用
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A narrower 300x600 surface. gyou23 and kakko draw here, never on img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16) '英単語

    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold) '算数用
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic) '英語基本会話用
    ''' <summary>
    ''' pen1b draws fraction bars, root overlines and arcs; pen2b draws the heavier rules in the
    ''' moniti(1) = 3 answer layout.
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
    ''' Holds 101 layout codes copied from Form71 in Load. Index 1 selects the layout (1, 3 or 4; 2
    ''' and 22 are treated as 1), and index 10 = 3 lengthens the rule in layout 4 by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Per-problem answer text, indexed by the same problem number as mondai; it is drawn on the
    ''' answer half in layouts 3 and 4.
    ''' </summary>
    Public monkotas(100) As String

    ''' <summary>
    ''' Entry 0 is the heading line and entries picked by p(1..4) are the problems. Load copies only
    ''' indices 0 to 100, so 101 to 120 stay Nothing.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Extra answer lines stored at fixed offsets from a problem number: +0, +10 and +20 in layout
    ''' 1, and +40 to +80 in layout 3. An empty string here means the line is not drawn.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Load sets these four from the bold or normal font set: 1 is body text, 2 is small exponent
    ''' digits, 3 is italic lowercase letters and 4 is the title. Until Load runs they are Nothing.
    ''' </summary>
    Dim fonttype1 As Font 'テストテキスト用
    Dim fonttype2 As Font 'テストテキスト用
    Dim fonttype3 As Font 'テストテキスト用
    Dim fonttype4 As Font 'テストテキスト用


    ''' <summary>
    ''' Counts bytes in Shift_JIS, where half-width characters take 1 byte and full-width ones take
    ''' 2. For example "A" gives 1 and "あ" gives 2, so comparing LenB with Length tells the two
    ''' widths apart.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Dim iLen As Integer
        Dim Target As System.Text.Encoding

        'バイト数取得
        Target = System.Text.Encoding.GetEncoding("Shift_JIS")
        iLen = Target.GetByteCount(stTarget)

        Return iLen

    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter; for example
    ''' sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' The mirror of sRight: returns the first iLength characters, or the whole string when iLength
    ''' exceeds its length; for example sLeft("abcde", 2) is "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' The user must accept the printer dialog and then the page-setup dialog before anything
    ''' prints; cancelling either one skips printing. Both dialogs share pd, so the printer choice
    ''' and the margins end up on the same document.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '新しい印刷ドキュメントを作成する
        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログの作成
        Dim pdlg As New PrintDialog()
        'PrintDocumentの指定
        pdlg.Document = pd

        'PageSetupDialogオブジェクトを作成する
        Dim psdlg As New PageSetupDialog()
        '印刷ドキュメントを指定する
        psdlg.Document = pd
        ' PageSettings margins are in hundredths of an inch, so 150 gives 1.5 inches on each side.
        ' EnableMetric lets the dialog show those values in millimetres.
        psdlg.EnableMetric = True
        '余白の初期値を使わないようにする
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        '印刷ダイアログを表示する
        If pdlg.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する
            If psdlg.ShowDialog() = DialogResult.OK Then

                '印刷する
                pd.Print()
            End If
        End If
        ' Print runs the PrintPage handler before it returns, so these objects are disposed only
        ' after the page has been rendered.
        psdlg.Dispose()
        pdlg.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Stretches the displayed image into the margin rectangle without keeping its shape. The
    ''' 1310x1940 image is about 0.675 wide per unit of height, so on a page whose margin box has a
    ''' different ratio it comes out slightly stretched on one axis.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
ByVal e As Printing.PrintPageEventArgs)
        '余白内に描画する
        Dim rc As Rectangle = e.MarginBounds
        'PictureBoxの内容を印刷する
        e.Graphics.DrawImage(PictureBox1.Image, rc)
        '複数ページは印刷しない
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" into a 30x60 scratch bitmap and stretches it to height bai on g3, so one brace
    ''' can span several rows; for example bai = 120 doubles its height. The -10 and -13 offsets
    ''' move the glyph's padding off the target point.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim imgk As New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(imgk)
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(imgk, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        imgk.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but the stretched brace goes onto the main sheet through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim imgk As New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(imgk)
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(imgk, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        imgk.Dispose()
    End Sub

    ''' <summary>
    ''' Draws markup string st at (xx, yy) on the sheet, taking one character off the front on every
    ''' pass. x1 is the pixel offset within the current line and x2 counts half-width units, and
    ''' both decide where the line wraps. su is the line width in full-width characters. Marker
    ''' characters switch to special drawing: fractions #a/b#, roots &amp;..&amp; and ¶, italic
    ''' $..$, plain @..@, arcs ¢..¢, raised or small digits, tall brackets and ±.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x1, x2, x4, x5, ex, ax, hx, hx2, mx, mx2, msx As Integer
        Dim ba As String
        Dim bb As String
        Dim sas As String
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' beki is set by Þ and cleared by Ý, and a ß or á in a denominator also sets it. It only
        ' lowers later denominator characters by 4 px, and it stays set for the rest of the call.
        Dim beki As Boolean = False
        Dim sqr As Boolean = False
        Dim sqrs As Boolean = False
        Dim syf As Integer
        Dim rootx, numx, syx, sqrx As Integer
        x4 = 40 '行間
        yy = 12 + yy
        x1 = 0
        x2 = 0

        ' The loop bound is read once, at the first pass. Tokens that swallow several characters
        ' in one pass are replaced by spaces, so the later passes still find a character to
        ' remove.
        For i = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                beki = True '累乗開始
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                beki = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                ' Lowercase letters are drawn in the italic font. m and w get 22 px because they
                ' are wider; other letters get 15 px.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + x1, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x1 += 22
                Else
                    x1 += 15
                End If
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' Tracing "$ab$rest": after the first character is dropped and padding added, ex =
                ' 2 and ba = "ab". The text becomes "$rest" plus spaces, and the closing $ is
                ' removed at the bottom of the loop. Without the padding, the last passes would
                ' call Remove on an empty string and throw.
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("$")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                g.DrawString(ba, fnti, Brushes.Black, xx + x1 + 3, yy)
                ' The advance is 32 px per character, wider than body text, because this text is
                ' drawn in the 20-point italic font.
                x1 += ba.Length * 32
                x2 += ba.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2
                ' Ò and Ó draw a raised 2 or 3 (12 px up) in the small font. The ~ and ¡ branches
                ' below draw 3 and 4 at the baseline instead.
                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then '3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then '(
                ' Each bracket is drawn into the 50x100 scratch image and stretched to 50x200,
                ' doubling its height so it can enclose a fraction. Only the top 35 rows are
                ' cleared, which is enough for the glyph because the scratch image is reused.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + x1 + 5, yy - 12, 50, 200)
                x1 += 11
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then ')
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + x1 + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives a 12 px advance after a closing bracket, 1 px more than after
                ' an opening one.
                x1 += 14 - 5 + 3
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then '{
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + x1 + 5, yy - 12, 50, 200)
                x1 += 11
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then '}
                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + x1 + 3, yy - 12, 50, 200)
                x1 += 14 - 5 + 3
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then '√
                ' The root body between the & markers is cut out with the same padding trick as
                ' $..$. rootx records where the overline starts, 22 px right of the √.
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("&")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 3, yy)
                rootx = x1 + 22
                x1 += 19
                x2 += 1

                sas = ba
                ' Advances inside the root depend on the character class: letters 18 px, small
                ' exponent digits 10 px, digits and punctuation that sort between "'" and ":" 15
                ' px, and anything else 23 px.
                For i2 = 1 To ba.Length
                    If Microsoft.VisualBasic.Left(sas, 1) >= "a" And Microsoft.VisualBasic.Left(sas, i) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(sas, 1), fonttype3, Brushes.Black, xx + x1, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(sas, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            x1 += 18
                        Else
                            x1 += 18
                        End If
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sas, 1) = "^" Then '2
                        g.DrawString("2", fntt, Brushes.Black, xx + x1 + 4, yy)
                        x1 += 10
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sas, 1) = "~" Then '3
                        g.DrawString("3", fntt, Brushes.Black, xx + x1 + 4, yy)
                        x1 += 10
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sas, 1) = "¡" Then '4
                        g.DrawString("4", fntt, Brushes.Black, xx + x1 + 4, yy)
                        x1 += 10
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sas, 1) >= "'" And Microsoft.VisualBasic.Left(sas, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(sas, 1), fonttype1, Brushes.Black, xx + x1, yy - 6 + 7)
                        x1 += 15
                        x2 += 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(sas, 1), fonttype1, Brushes.Black, xx + x1, yy - 6 + 7)
                        x1 += 23
                        x2 += 1
                    End If
                    sas = sas.Remove(0, 1)
                Next
                ' Tracing "&x2&" with x1 = 0: the √ moves x1 to 19, x moves it to 37 and 2 to 52.
                ' The overline runs from xx + 22 to xx + 57, 1 px below the text baseline offset.
                g.DrawLine(pen1b, xx + rootx, yy + 1, xx + x1 + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("@")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                ' Text between @ markers is drawn in the body font as one string. It advances a
                ' flat 16 px per character, whatever the characters' widths.
                g.DrawString(ba, fonttype1, Brushes.Black, xx + x1 + 3, yy)
                x1 += ba.Length * 16
                x2 += ba.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then '弧
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("¢")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                g.DrawString(ba, fonttype1, Brushes.Black, xx + x1 + 3, yy)
                ' The arc spans the top half of an ellipse: it starts at 185 degrees and sweeps
                ' 170 through 270, which is up in screen coordinates. Two-character labels get a
                ' 24 px arc and any other length gets 36 px.
                If ba.Length = 2 Then
                    g.DrawArc(pen1b, xx + x1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                x1 += ba.Length * 16
                x2 += ba.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '+-
                ' ± is built by stacking + and - 10 px apart in the same slot.
                g.DrawString("+", fonttype1, Brushes.Black, xx + x1 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x1 + 3, yy + 8)
                x1 += 17
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12) '2
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12) '3
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¶" Then '√
                ' A tall root drawn from the scratch image and stretched to 180 px. The white
                ' rectangle then hides part of the enlarged glyph.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + x1 + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + x1 + 17, yy - 12, 15, 20)
                x1 += 13
                x2 += 1
                ' sqr holds an overline in waiting. It is drawn from sqrx to the end of the next
                ' plain character or fraction, in the check after that token is drawn, and then
                ' cleared.
                sqr = True
                sqrx = xx + x1 + 3
            Else
                ' Fraction syntax is #numerator/denominator#, for example "#1/12#" gives ba = "1"
                ' and bb = "12". Padding is added after each cut so the pass count still holds; it
                ' includes a full-width space that draws 28 px wide if it is reached.
                If Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数
                    st = st.Remove(0, 1) & "  "
                    ex = st.IndexOf("/") : ba = Microsoft.VisualBasic.Left(st, ex) '分子
                    st = st.Remove(0, ex + 1) & "                   　  "
                    ex = st.IndexOf("#") : bb = Microsoft.VisualBasic.Left(st, ex) '分母
                    st = st.Remove(0, ex) & "                    　 "
                    x1 += 2
                    ' A zero numerator is drawn as a bare 0, and a denominator of 1 draws only the
                    ' numerator as a whole number; neither case draws a bar.
                    If ba = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + x1, yy)
                        x1 += 15
                        x2 += 1
                    ElseIf bb = "1" Then
                        g.DrawString(ba, fonttype1, Brushes.Black, xx + x1, yy)
                        x1 += ba.Length * 15
                        x2 += ba.ToString.Length
                    Else
                        ' When the denominator is longer, the numerator is shifted right by ax = 7
                        ' px per extra character to centre it. For example "#1/12#" gives ax = 7.
                        If ba.ToString.Length < bb.ToString.Length Then
                            ax = (bb.ToString.Length - ba.ToString.Length) * 7
                            hx = xx + x1 + 5
                            hx2 = 0
                            mx = 0
                            msx = 0
                            syf = 0
                            mx2 = 0
                            For s = 0 To ba.Length - 1
                                If ba.Substring(s, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, hx + ax, yy - 12)
                                    mx = hx + 15 + 5
                                    hx = hx + 15 + 2
                                    hx2 = 6
                                    syf = 2
                                    numx = hx
                                    ' numx marks where the numerator root's overline starts, and
                                    ' syx counts the characters from the √ to the end of the
                                    ' numerator, which sets the overline's length.
                                    syx = ba.Length - ba.IndexOf("√")
                                ElseIf ba.Substring(s, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, hx + ax, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, hx + ax, yy - 4)
                                    hx = hx + 14
                                ElseIf ba.Substring(s, 1) = "^" Then '^:powers
                                    g.DrawString("2", fonttype2, Brushes.Black, hx + ax + 4, yy - 12)
                                    hx = hx + 10
                                ElseIf ba.Substring(s, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, hx + ax + 4, yy - 12)
                                    hx = hx + 10
                                ElseIf ba.Substring(s, 1) >= "a" And ba.Substring(s, 1) <= "z" Then
                                    g.DrawString(ba.Substring(s, 1), fonttype3, Brushes.Black, hx + ax, yy - 12 - 5 + 2)
                                    hx = hx + 14
                                Else
                                    g.DrawString(ba.Substring(s, 1), fonttype1, Brushes.Black, hx + ax, yy - 12)
                                    hx = hx + 14
                                End If
                                ' mx2 is overwritten at every + or - after a root, so it ends up
                                ' at the last sign.
                                If hx2 = 6 Then
                                    If ba.Substring(s, 1) = "+" Or ba.Substring(s, 1) = "-" Then
                                        mx2 = hx + 5 - 14
                                    End If
                                End If
                            Next
                            If ba.IndexOf("√") >= 0 Then
                                ' The overline length is 15 px per character after the √, minus 7;
                                ' for example 2 characters give 23 px.
                                g.DrawLine(pen1b, numx + ax, yy - 11, numx + ax + 15 * syx - 7, yy - 11)
                            End If
                            ' Denominator characters sit on a fixed 15 px grid, 11 px below the
                            ' line's baseline (23 - 12), and are not centred.
                            For s = 0 To bb.Length - 1
                                If bb.Substring(s, 1) = "√" Then
                                    g.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 8)
                                    rootx = xx + x1 + 5 + 15 * s + 22
                                ElseIf bb.Substring(s, 1) >= "a" And bb.Substring(s, 1) <= "z" Then
                                    g.DrawString(bb.Substring(s, 1), fonttype3, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 12 - 5 + 2)
                                ElseIf bb.Substring(s, 1) = "^" Then '指数
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 12 + 2)
                                ElseIf bb.Substring(s, 1) = "~" Then '指数
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 12 + 2)
                                ElseIf bb.Substring(s, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 8)
                                    beki = True
                                    g.DrawLine(pen1b, xx + x1 + 15 + 15 * (1 + s), 25 + yy - 9, xx + x1 + 15 + 15 * (1 + s) + 10, 25 + yy - 9)
                                ElseIf bb.Substring(s, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 8)
                                    beki = True
                                    g.DrawLine(pen1b, xx + x1 + 15 + 15 * (1 + s), 25 + yy - 9, xx + x1 + 15 + 15 * (1 + s) + 25, 25 + yy - 9)
                                Else
                                    If beki = False Then
                                        g.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 12)
                                    Else
                                        g.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' The bar length comes from the denominator: 13 px per character plus
                            ' 5. For "#1/12#" that is 31, so the bar runs from xx + x1 + 5 to xx +
                            ' x1 + 49.
                            mx = bb.ToString.Length * 13 + 5
                            If bb.IndexOf("√") >= 0 Then
                                g.DrawLine(pen1b, rootx, 25 + yy - 9, xx + x1 + mx + 13, 25 + yy - 9)
                            End If
                            g.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + mx + 13 + 5, 25 + yy - 12)
                            ' The line advances 17 px beyond the bar length, so "#1/12#" moves x1
                            ' by 48. x2 counts the longer part plus 1.
                            x1 += mx + 7 + 5 + 5
                            x2 += bb.ToString.Length + 1
                        Else
                            ' Numerator at least as long: the numerator is drawn flush and the
                            ' denominator is shifted right by ax, plus syf = 2 when the numerator
                            ' holds a root.
                            ax = (ba.ToString.Length - bb.ToString.Length) * 7
                            hx = xx + x1 + 5
                            hx2 = 0
                            mx = 0
                            msx = 0
                            syf = 0
                            mx2 = 0
                            For s = 0 To ba.Length - 1
                                If ba.Substring(s, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, hx, yy - 12)
                                    mx = hx + 15 + 5
                                    hx = hx + 15 + 2
                                    hx2 = 6
                                    syf = 2
                                ElseIf ba.Substring(s, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, hx, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, hx, yy - 4)
                                    hx = hx + 14
                                ElseIf ba.Substring(s, 1) = "^" Then '^:powers
                                    g.DrawString("2", fonttype2, Brushes.Black, hx + 4, yy - 12)
                                    hx = hx + 10
                                ElseIf ba.Substring(s, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, hx + 4, yy - 12)
                                    hx = hx + 10
                                ElseIf ba.Substring(s, 1) >= "a" And ba.Substring(s, 1) <= "z" Then
                                    g.DrawString(ba.Substring(s, 1), fonttype3, Brushes.Black, hx, yy - 12 - 5)
                                    hx = hx + 14
                                Else
                                    g.DrawString(ba.Substring(s, 1), fonttype1, Brushes.Black, hx, yy - 12)
                                    hx = hx + 14
                                End If
                                If hx2 = 6 Then
                                    If ba.Substring(s, 1) = "+" Or ba.Substring(s, 1) = "-" Then
                                        mx2 = hx + 5 - 14
                                    End If
                                End If
                            Next
                            ' If a + or - came after the numerator's root, the overline stops
                            ' there (mx2). Otherwise it runs to 5 px past the last character.
                            If hx2 = 6 Then
                                msx = hx + 5
                                If msx > mx2 And mx2 > 0 Then
                                    g.DrawLine(pen1b, mx, yy - 11, mx2, yy - 11)
                                Else
                                    g.DrawLine(pen1b, mx, yy - 11, msx, yy - 11)
                                End If
                            End If
                            For s = 0 To bb.Length - 1
                                If bb.Substring(s, 1) = "√" Then
                                    g.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 8)
                                    rootx = xx + x1 + 5 + ax + syf + 15 * s + 22
                                    sqrs = True
                                ElseIf bb.Substring(s, 1) >= "a" And bb.Substring(s, 1) <= "z" Then
                                    g.DrawString(bb.Substring(s, 1), fonttype3, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 12 - 5 + 2)
                                ElseIf bb.Substring(s, 1) = "^" Then '指数
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 12 + 2)
                                ElseIf bb.Substring(s, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 12 + 2)
                                ElseIf bb.Substring(s, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 8)
                                    beki = True
                                    g.DrawLine(pen1b, xx + x1 + 15 + ax + syf + 15 * (1 + s), 25 + yy - 9, xx + x1 + 15 + ax + syf + 15 * (1 + s) + 10, 25 + yy - 9)
                                ElseIf bb.Substring(s, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 8)
                                    beki = True
                                    g.DrawLine(pen1b, xx + x1 + 15 + ax + syf + 15 * (1 + s), 25 + yy - 9, xx + x1 + 15 + ax + syf + 15 * (1 + s) + 25, 25 + yy - 9)
                                Else
                                    If beki = False Then
                                        g.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 12)
                                    Else
                                        g.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            mx = ba.ToString.Length * 14 + 5
                            If sqrs = True Then
                                ' A denominator root gets an overline 8 px per denominator
                                ' character; sqrs is then cleared so the next fraction does not
                                ' redraw it.
                                g.DrawLine(pen1b, rootx, 25 + yy - 9, rootx + bb.Length * 8, 25 + yy - 9)
                                sqrs = False
                            End If
                            ' hx2 is 6 when the numerator holds a root, so the bar and the advance
                            ' grow by 6 px to cover the √.
                            g.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + mx + 7 + hx2, 25 + yy - 12)
                            x1 += mx + 7 + 5 + hx2 - 5
                            x2 += ba.ToString.Length + 1
                        End If
                    End If
                Else
                    ' Any other character is drawn as is. Half-width characters (LenB equals
                    ' Length) advance 14 px and count 1; full-width ones advance 28 px and count
                    ' 2.
                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + x1, yy)
                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then '半角
                        x1 += 14
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        x1 += 12
                        x2 += 2
                    Else
                        x1 += 28
                        x2 += 2
                    End If
                End If
                ' Closes the overline started by ¶ at the current right edge. This check runs only
                ' after a plain character or a fraction.
                If sqr = True Then
                    g.DrawLine(pen1b, sqrx, yy - 12, x1 + xx, yy - 12)
                    sqr = False
                End If
            End If

            '改行
            If x2 >= su * 2 Or x1 > 27 * su Then
                '句読点は行末に付ける
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    ' A line wraps when x2 reaches 2*su units or x1 passes 27*su px, for example
                    ' 60 units or 810 px when su = 30. If the next character is a full-width or
                    ' half-width comma or full stop, it is drawn at the end of this line so that
                    ' it does not start the next one.
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x1, yy)
                    ' One space is added and the current character removed here, and the
                    ' punctuation mark is removed at the bottom of the loop, so the string still
                    ' has as many characters as the remaining passes.
                    st += " "
                    st = st.Remove(0, 1)
                End If
                ' Wrapped lines move down 40 px (x4) and start again at xx with no indent.
                x5 = x1
                x2 = 0
                yy = yy + x4
                x1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Handles the same markup as gyou2 but draws onto g3, with fewer markers: there is no Þ, Ý or
    ''' ¶, denominators have no roots, and roots from &amp;..&amp; always use the fixed 20-point
    ''' fonts. It also clears the whole 50x100 scratch image before each bracket.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x1, x2, x4, x5, ex, ax, hx, hx2, mx, mx2, msx As Integer
        Dim syf As Integer
        Dim ba As String
        Dim bb As String
        Dim sas As String
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        x4 = 40 '行間
        yy = 12 + yy
        x1 = 0
        x2 = 0

        For i = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + x1, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x1 += 22
                Else
                    x1 += 15
                End If
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("$")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                g3.DrawString(ba, fnti, Brushes.Black, xx + x1 + 3, yy)
                x1 += ba.Length * 32
                x2 += ba.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then '3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then '(
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + x1 + 5, yy - 12, 50, 200)
                x1 += 11
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then ')
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + x1 + 3, yy - 12, 50, 200)
                x1 += 14 - 5 + 3
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then '{
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + x1 + 5, yy - 12, 50, 200)
                x1 += 11
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then '}
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + x1 + 3, yy - 12, 50, 200)
                x1 += 14 - 5 + 3
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then '√
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("&")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                ' Root bodies here use the fixed fnt and fntcc fonts, so the bold option in Load
                ' does not affect them.
                g3.DrawString("√", fnt, Brushes.Black, xx + x1 + 3, yy)
                x1 += 19
                x2 += 1
                sas = ba
                For i2 = 1 To ba.Length
                    If Microsoft.VisualBasic.Left(sas, 1) >= "a" And Microsoft.VisualBasic.Left(sas, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(sas, 1), fntcc, Brushes.Black, xx + x1, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(sas, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            x1 += 18
                        Else
                            x1 += 18
                        End If
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sas, 1) = "^" Then '2
                        g3.DrawString("2", fntt, Brushes.Black, xx + x1, yy)
                        x1 += 10
                        x2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sas, 1) >= "'" And Microsoft.VisualBasic.Left(sas, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(sas, 1), fnt, Brushes.Black, xx + x1, yy - 6 + 7)
                        x1 += 15
                        x2 += 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(sas, 1), fnt, Brushes.Black, xx + x1, yy - 6 + 7)
                        x1 += 23
                        x2 += 1
                    End If
                    sas = sas.Remove(0, 1)
                Next
                ' The overline start is estimated from the body length rather than recorded. For
                ' "&x2&" from x1 = 0, x1 ends at 52, and the line runs from xx + 30 (52 - 32 + 10)
                ' to xx + 57.
                g3.DrawLine(pen1b, xx + x1 - (ba.Length * 16) + 10, yy + 1, xx + x1 + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("@")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                g3.DrawString(ba, fonttype1, Brushes.Black, xx + x1 + 3, yy)
                x1 += ba.Length * 16
                x2 += ba.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then '弧
                st = st.Remove(0, 1) & "   "
                ex = st.IndexOf("¢")
                ba = Microsoft.VisualBasic.Left(st, ex)
                bb = ""
                For i4 = 1 To ba.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, ex) & bb
                g3.DrawString(ba, fonttype1, Brushes.Black, xx + x1 + 3, yy)
                If ba.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                x1 += ba.Length * 16
                x2 += ba.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '+-
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x1 + 3, yy + 8)
                x1 += 17
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12) '2
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12) '3
                x1 += 12
                x2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数
                st = st.Remove(0, 1) & "  "
                ex = st.IndexOf("/") : ba = Microsoft.VisualBasic.Left(st, ex) '分子
                st = st.Remove(0, ex + 1) & "                   　  "
                ex = st.IndexOf("#") : bb = Microsoft.VisualBasic.Left(st, ex) '分母
                st = st.Remove(0, ex) & "                    　 "
                x1 += 2
                If ba = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x1, yy)
                    x1 += 15
                    x2 += 1
                ElseIf bb = "1" Then
                    g3.DrawString(ba, fonttype1, Brushes.Black, xx + x1, yy)
                    x1 += ba.Length * 15
                    x2 += ba.ToString.Length
                Else
                    If ba.ToString.Length < bb.ToString.Length Then
                        ax = (bb.ToString.Length - ba.ToString.Length) * 7
                        hx = xx + x1 + 5
                        hx2 = 0
                        mx = 0
                        msx = 0
                        syf = 0
                        mx2 = 0
                        For s = 0 To ba.Length - 1
                            If ba.Substring(s, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, hx + ax, yy - 12)
                                mx = hx + 15 + 5
                                hx = hx + 15 + 2
                                ' The numerator root's overline is drawn at once, spanning 15 px
                                ' per character from the √ to the end of the numerator, minus 7.
                                g3.DrawLine(pen1b, hx + ax, yy - 11, hx + ax + 15 * (ba.Length - s) - 7, yy - 11)
                                hx2 = 6
                                syf = 2
                            ElseIf ba.Substring(s, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, hx + ax, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, hx + ax, yy - 4)
                                hx = hx + 14
                            ElseIf ba.Substring(s, 1) = "^" Then '^:powers
                                g3.DrawString("2", fonttype2, Brushes.Black, hx + ax + 4, yy - 12)
                                hx = hx + 10
                            ElseIf ba.Substring(s, 1) >= "a" And ba.Substring(s, 1) <= "z" Then
                                g3.DrawString(ba.Substring(s, 1), fonttype3, Brushes.Black, hx + ax, yy - 12 - 5 + 2)
                                hx = hx + 14
                            Else
                                g3.DrawString(ba.Substring(s, 1), fonttype1, Brushes.Black, hx + ax, yy - 12)
                                hx = hx + 14
                            End If
                            If hx2 = 6 Then
                                If ba.Substring(s, 1) = "+" Or ba.Substring(s, 1) = "-" Then
                                    mx2 = hx + 5 - 14
                                End If
                            End If
                        Next

                        For s = 0 To bb.Length - 1
                            If bb.Substring(s, 1) >= "a" And bb.Substring(s, 1) <= "z" Then
                                g3.DrawString(bb.Substring(s, 1), fonttype3, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * s, 23 + yy - 12)
                            End If
                        Next
                        ' The bar length is 13 px per denominator character plus 5, as in gyou2.
                        ' The advance, though, is 5 px shorter than gyou2's for the same fraction.
                        mx = bb.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + mx + 13, 25 + yy - 12)
                        x1 += mx + 7 + 5

                        x2 += bb.ToString.Length + 1

                    Else
                        ax = (ba.ToString.Length - bb.ToString.Length) * 7
                        hx = xx + x1 + 5
                        hx2 = 0
                        mx = 0
                        msx = 0
                        syf = 0
                        mx2 = 0
                        For s = 0 To ba.Length - 1
                            If ba.Substring(s, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, hx, yy - 12)
                                mx = hx + 15 + 5
                                hx = hx + 15 + 2
                                hx2 = 6
                                syf = 2

                            ElseIf ba.Substring(s, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, hx, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, hx, yy - 4)
                                hx = hx + 14
                            ElseIf ba.Substring(s, 1) = "^" Then '^:powers
                                g3.DrawString("2", fonttype2, Brushes.Black, hx + 4, yy - 12)
                                hx = hx + 10
                            ElseIf ba.Substring(s, 1) >= "a" And ba.Substring(s, 1) <= "z" Then
                                g3.DrawString(ba.Substring(s, 1), fonttype3, Brushes.Black, hx, yy - 12 - 5 + 2)
                                hx = hx + 14
                            Else
                                g3.DrawString(ba.Substring(s, 1), fonttype1, Brushes.Black, hx, yy - 12)
                                hx = hx + 14
                            End If
                            If hx2 = 6 Then
                                If ba.Substring(s, 1) = "+" Or ba.Substring(s, 1) = "-" Then
                                    mx2 = hx + 5 - 14
                                End If
                            End If
                        Next
                        If hx2 = 6 Then
                            msx = hx + 5
                            If msx > mx2 And mx2 > 0 Then
                                g3.DrawLine(pen1b, mx, yy - 11, mx2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, mx, yy - 11, msx, yy - 11)
                            End If
                        End If
                        For s = 0 To bb.Length - 1
                            If bb.Substring(s, 1) >= "a" And bb.Substring(s, 1) <= "z" Then
                                g3.DrawString(bb.Substring(s, 1), fonttype3, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bb.Substring(s, 1), fonttype1, Brushes.Black, xx + x1 + 5 + ax + syf + 15 * s, 23 + yy - 12)
                            End If
                        Next
                        mx = ba.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + mx + 7 + hx2, 25 + yy - 12)
                        x1 += mx + 7 + 5 + hx2 - 5
                        x2 += ba.ToString.Length + 1

                    End If
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + x1, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then '半角
                    x1 += 14
                    x2 += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    x1 += 12
                    x2 += 2
                Else
                    x1 += 28
                    x2 += 2
                End If
            End If

            '改行
            If x2 >= su * 2 Or x1 > 27 * su Then
                '句読点は行末に付ける
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x1, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                x5 = x1
                x2 = 0
                yy = yy + x4
                x1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet in one pass: fonts, copies of the data, titles, the question half,
    ''' the answer half at px = 1040, and finally the image in the PictureBox. Every gyou2 call
    ''' relies on the fonttype fields set first.
    ''' </summary>
    Private Sub Form77_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim px, py As Integer
        Dim p(4) As Integer
        ' Picks the bold or normal font set for body text, exponents, italic letters and titles.
        ' The fonttype fields then carry this choice into every later drawing call.
        If Form71.RadioButton1.Checked = True Then '太字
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
        Dim st1, st2, st3, st4 As String
        Dim mx As Integer = 0
        ' Copies indices 0 to 100 of the four arrays from Form71, 101 entries each, so later
        ' lookups such as p(x) + 80 stay inside the copied range only while p(x) is at most 20.
        Do Until mx > 100
            mondai(mx) = Form71.mondai(mx)
            moniti(mx) = Form71.moniti(mx)

            monstkota(mx) = Form71.monstkota(mx)
            monkotas(mx) = Form71.monkotas(mx)
            mx += 1
        Loop
        ' The four problem numbers come from text boxes through an implicit conversion. Text that
        ' is not a whole number makes this conversion throw, and a number outside the arrays makes
        ' the later lookups fail.
        p(1) = Form71.TextBox3.Text
        p(2) = Form71.TextBox4.Text
        p(3) = Form71.TextBox5.Text
        p(4) = Form71.TextBox6.Text
        ' The whole sheet is painted white first, so the answer half starts from a blank
        ' background too.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title is either "小テスト" followed by the number in TextBox1 or free text from
        ' TextBox2. The answer half repeats it 1040 px lower with "解答" appended.
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 140 + 30 + 20, 10)
        Else
            g.DrawString(Form71.TextBox2.Text & "", fonttype4, Brushes.Black, 90 + 10, 10)
        End If
        ' When RadioButton3 is checked, a 550x60 box for class, seat number and name is drawn at
        ' the top right of both halves.
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 600 + 140 + 60, 50)
            g.DrawRectangle(pen1b, 600 + 140, 30, 550, 60)
        End If
        '解答
        px = 1040
        py = 70
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 140 + 30 + 20, 10 + px)
        Else
            g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 90 + 10, 10 + px)
        End If
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 600 + 140 + 60, 50 + px)
            g.DrawRectangle(pen1b, 600 + 140, 30 + px, 550, 60)
        End If
        ' Codes 2 and 22 are turned into 1 before the checks below, so they share layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' Layout 1, questions: the heading line wraps at 20 full-width characters. Problems 1 and
        ' 3 go in the left column at x = 0 and problems 2 and 4 at x = 650. Rows land at y = 180
        ' (problems 1 and 2) and y = 560 (problems 3 and 4), from 190*x - 10 for odd x and 190*x -
        ' 200 for even x.
        If moniti(1) = 1 Then
            gyou2(100 - 100, 90, mondai(0), 30 - 10)
            For x = 1 To 4
                If x Mod 2 = 0 Then
                    gyou2(100 + 550, 190 * x - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(p(x)), 30)
                Else
                    gyou2(100 - 100, 190 * x + 190 - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(p(x)), 30)
                End If
            Next
        End If
        ' Layout 1, answers: the same grid shifted down by 1040, with lines up to 35 characters
        ' wide. Each problem is followed by up to three lines "=" plus monstkota at offsets +0,
        ' +10 and +20, indented 70 px and spaced 60 px apart.
        If moniti(1) = 1 Then
            gyou2(100 - 100, 90 + px, mondai(0), 30 - 10)
            For x = 1 To 4
                If x Mod 2 = 0 Then
                    gyou2(100 + 550, 190 * x + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(p(x)), 30 + 5)
                    ' Empty entries are skipped, but the following lines keep their fixed 60 px
                    ' slots, so a blank +10 line leaves a gap above the +20 line.
                    If monstkota(p(x)) <> "" Then
                        gyou2(py + 550 + 100, 190 * x + px - 200 + 60, "=" & monstkota(p(x)), 30 + 5)
                    End If
                    If monstkota(p(x) + 10) <> "" Then
                        gyou2(py + 550 + 100, 190 * x + px - 200 + 60 + 60, "=" & monstkota(p(x) + 10), 30 + 5)
                    End If
                    If monstkota(p(x) + 20) <> "" Then
                        gyou2(py + 550 + 100, 190 * x + px - 200 + 60 + 60 + 60, "=" & monstkota(p(x) + 20), 30 + 5)
                    End If
                Else
                    gyou2(100 - 100, 190 * x + 190 + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(p(x)), 30 + 5)
                    If monstkota(p(x)) <> "" Then
                        gyou2(py, 190 * x + 190 + px - 200 + 60, "=" & monstkota(p(x)), 30 + 5)
                    End If
                    If monstkota(p(x) + 10) <> "" Then
                        gyou2(py, 190 * x + 190 + px - 200 + 60 + 60, "=" & monstkota(p(x) + 10), 30 + 5)
                    End If
                    If monstkota(p(x) + 20) <> "" Then
                        gyou2(py, 190 * x + 190 + px - 200 + 60 + 60 + 60, "=" & monstkota(p(x) + 20), 30 + 5)
                    End If
                End If
            Next
        End If

        ' Layout 3 draws its questions exactly as layout 1 does.
        If moniti(1) = 3 Then
            gyou2(100 - 100, 90, mondai(0), 30 - 10)
            For x = 1 To 4
                If x Mod 2 = 0 Then
                    gyou2(100 + 550, 190 * x - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(p(x)), 30)
                Else
                    gyou2(100 - 100, 190 * x + 190 - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & "  " & mondai(p(x)), 30)
                End If
            Next
        End If
        ' Layout 3, answers: py = 300 moves the worked lines right. monkotas sits at the top,
        ' monstkota entries +40 to +80 step down 30 px each with growing indents, and three 2-px
        ' rules go under rows 1, 3 and 5. The final "=" answer goes below the problem text.
        If moniti(1) = 3 Then
            py = 300
            For x = 1 To 4
                If x Mod 2 = 0 Then
                    gyou2(100 + 550, 190 * x + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & mondai(p(x)), 30 + 5)
                    gyou2(py + 550 + 100 + 100, 190 * x + px - 200, monkotas(p(x)), 30 + 5)
                    gyou2(py + 550 + 100 + 43, 190 * x + px - 200 + 30, monstkota(p(x) + 40), 30 + 5)
                    gyou2(py + 550 + 100 + 50 + 50, 190 * x + px - 200 + 30 + 30, monstkota(p(x) + 50), 30 + 5)
                    gyou2(py + 550 + 100 + 50 + 50 + 50, 190 * x + px - 200 + 30 + 30 + 30, monstkota(p(x) + 60), 30 + 5)
                    gyou2(py + 550 + 100 + 50 + 50 + 50, 190 * x + px - 200 + 30 + 30 + 30 + 30, monstkota(p(x) + 70), 30 + 5)
                    gyou2(py + 550 + 100 + 50 + 50 + 50 + 60, 190 * x + px - 200 + 30 + 30 + 30 + 30 + 30, monstkota(p(x) + 80), 30 + 5)
                    gyou2(py + 550 + 100 + 50 + 50 + 50 + 60, 190 * x + px - 200 + 30 + 30 + 30 + 30 + 30 + 30, monstkota(p(x) + 80), 30 + 5)
                    ' The rule positions repeat the offsets of the text rows they underline, so
                    ' changing a text offset above means moving the matching rule as well.
                    g.DrawLine(pen2b, py + 550 + 100 + 100 - 9, 190 * x + px - 200 + 30 + 10, py + 550 + 100 + 100 + 200, 190 * x + px - 200 + 30 + 10)
                    g.DrawLine(pen2b, py + 550 + 100 + 100 - 7, 190 * x + px - 200 + 100, py + 550 + 100 + 100 + 200, 190 * x + px - 200 + 100)
                    g.DrawLine(pen2b, py + 550 + 100 + 100 + 50, 190 * x + px - 200 + 160, py + 550 + 100 + 100 + 200, 190 * x + px - 200 + 160)
                    gyou2(550 + 100 + 70, 190 * x + px - 200 + 60 - 10, "=" & monkotas(p(x)), 30 + 5)
                Else
                    gyou2(100 - 100, 190 * x + 190 + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")" & mondai(p(x)), 30 + 5)
                    gyou2(py + 100, 190 * x + 190 + px - 200, monkotas(p(x)), 30 + 5)
                    gyou2(py + 43, 190 * x + 190 + px - 200 + 30, monstkota(p(x) + 40), 30 + 5)
                    gyou2(py + 50 + 50, 190 * x + 190 + px - 200 + 30 + 30, monstkota(p(x) + 50), 30 + 5)
                    gyou2(py + 50 + 50 + 50, 190 * x + 190 + px - 200 + 30 + 30 + 30, monstkota(p(x) + 60), 30 + 5)
                    gyou2(py + 50 + 50 + 50, 190 * x + 190 + px - 200 + 30 + 30 + 30 + 30, monstkota(p(x) + 70), 30 + 5)
                    gyou2(py + 50 + 50 + 50 + 60, 190 * x + 190 + px - 200 + 30 + 30 + 30 + 30 + 30, monstkota(p(x) + 80), 30 + 5)
                    gyou2(py + 50 + 50 + 50 + 60, 190 * x + 190 + px - 200 + 30 + 30 + 30 + 30 + 30 + 30, monstkota(p(x) + 80), 30 + 5)

                    g.DrawLine(pen2b, py + 100 - 9, 190 * x + 190 + px - 200 + 30 + 10, py + 100 + 200, 190 * x + 190 + px - 200 + 30 + 10)
                    g.DrawLine(pen2b, py + 100 - 9, 190 * x + 190 + px - 200 + 100, py + 100 + 200, 190 * x + 190 + px - 200 + 100)
                    g.DrawLine(pen2b, py + 100 + 50, 190 * x + 190 + px - 200 + 160, py + 100 + 200, 190 * x + 190 + px - 200 + 160)
                    gyou2(70, 190 * x + 190 + px - 200 + 60 - 10, "=" & monkotas(p(x)), 30 + 5)
                End If
            Next
        End If

        px = 0
        py = 0
        Dim z1, z3 As Integer

        ' z3 lengthens the dividing rule in layout 4 from 180 to 210 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            z3 = 30
        Else
            z3 = 0
        End If
        ' Layout 4, questions: each problem string holds three parts separated by backslashes. st2
        ' is drawn to the left, 30 px down; st1 at the top, 40 px further right; st3 under st1;
        ' and a rule sits at row offset 72.
        If moniti(1) = 4 Then '分数
            gyou2(100 - 100, 90, mondai(0), 30 - 10)
            For x = 1 To 4
                st1 = ""
                st2 = ""
                st3 = ""
                st4 = mondai(p(x))
                ' For "a\b\c", st1 = "a", st2 = "b" and st3 = "c". A string with fewer than two
                ' backslashes makes IndexOf return -1, and Substring then throws.
                z1 = st4.IndexOf("\")
                st1 = st4.Substring(0, z1)
                st4 = st4.Substring(z1 + 1)
                z1 = st4.IndexOf("\")
                st2 = st4.Substring(0, z1)
                st3 = st4.Substring(z1 + 1)
                If x Mod 2 = 0 Then
                    gyou2(100 + 550 + py, 190 * x + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")", 30 + 5)
                    gyou2(100 + 550 + py + 100, 190 * x + px - 200 + 30, st2, 15)
                    gyou2(100 + 550 + py + 100 + 40, 190 * x + px - 200, st1, 15)
                    gyou2(100 + 550 + py + 100 + 40, 190 * x + px - 200 + 30, st3, 15)
                    ' The rule starts at the left part's x, 100 px into the column, and is 180 +
                    ' z3 px long.
                    g.DrawLine(pen1b, 100 + 550 + py + 100, 190 * x + px - 200 + 70 + 2, 100 + 550 + py + 100 + 180 + z3, 190 * x + px - 200 + 70 + 2)
                Else
                    gyou2(100 - 100 + py, 190 * x + 190 + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")", 30 + 5)
                    gyou2(100 + py, 190 * x + 190 - 200 + px + 30, st2, 15)
                    gyou2(100 + py + 40, 190 * x + 190 - 200 + px, st1, 15)
                    gyou2(100 + py + 40, 190 * x + 190 - 200 + px + 30, st3, 15)
                    g.DrawLine(pen1b, 100 + py, 190 * x + px + 190 - 200 + 70 + 2, 100 + py + 180 + z3, 190 * x + px + 190 - 200 + 70 + 2)
                End If
            Next
        End If
        ' Resets the offsets for the answer half: 1040 px down and no extra horizontal shift.
        px = 1040
        py = 0
        If moniti(1) = 4 Then '分数の解答
            gyou2(100 - 100, 90 + px, mondai(0), 30 - 10)
            For x = 1 To 4
                st1 = ""
                st2 = ""
                st3 = ""
                st4 = mondai(p(x))
                z1 = st4.IndexOf("\")
                st1 = st4.Substring(0, z1)
                st4 = st4.Substring(z1 + 1)
                z1 = st4.IndexOf("\")
                st2 = st4.Substring(0, z1)
                st3 = st4.Substring(z1 + 1)
                If x Mod 2 = 0 Then
                    gyou2(100 + 550 + py, 190 * x + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")", 30 + 5)
                    gyou2(100 + 550 + py + 100, 190 * x + px - 200 + 30, st2, 15)
                    gyou2(100 + 550 + py + 100 + 40, 190 * x + px - 200, st1, 15)
                    gyou2(100 + 550 + py + 100 + 40, 190 * x + px - 200 + 30, st3, 15)
                    g.DrawLine(pen1b, 100 + 550 + py + 100, 190 * x + px - 200 + 70 + 2, 100 + 550 + py + 100 + 180 + z3, 190 * x + px - 200 + 70 + 2)
                    ' The answer half repeats the layout-4 drawing and adds the answer text under
                    ' st3, 60 px below the problem row.
                    gyou2(100 + 550 + py + 100 + 40, 190 * x + px - 200 + 60, monkotas(p(x)), 15)

                Else
                    gyou2(100 - 100 + py, 190 * x + 190 + px - 200, "(" & StrConv(x.ToString, VbStrConv.Wide, 0) & ")", 30 + 5)
                    gyou2(100 + py, 190 * x + 190 - 200 + px + 30, st2, 15)
                    gyou2(100 + py + 40, 190 * x + 190 - 200 + px, st1, 15)
                    gyou2(100 + py + 40, 190 * x + 190 - 200 + px + 30, st3, 15)
                    g.DrawLine(pen1b, 100 + py, 190 * x + px + 190 - 200 + 70 + 2, 100 + py + 180 + z3, 190 * x + px + 190 - 200 + 70 + 2)
                    gyou2(100 + py + 40, 190 * x + px + 190 - 200 + 60, monkotas(p(x)), 15)
                End If
            Next
        End If

        ' The image is assigned only after all drawing, so the PictureBox first appears with the
        ' finished sheet. Printing and clipboard copying both read it from here.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation before replacing the clipboard contents with the displayed sheet.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'PictureBoxに表示されているイメージをクリップボードにコピーする
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", _
    MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If ret = DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' The True argument keeps the image on the clipboard after this application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
