''' <summary>
''' Builds a printable worksheet image: on load it copies question data and options from Form61,
''' lays out a problem sheet in the top part of a 1310×1940 bitmap and the matching answer sheet
''' from y = 1040 down, then shows the bitmap in PictureBox1. All text goes through gyou2, which
''' walks an inline markup one character at a time (delimited runs for roots, fractions, arcs and
''' plain runs, plus single marker characters for small digits, tall brackets and ±), moves a pixel
''' cursor for each glyph and wraps lines against a column budget; gyou23 does the same onto img3.
''' The fields fonttype1–fonttype4 are set by the Load handler and must be set before either walker
''' runs. Button1 prints the picture box image scaled to the page margins, and clicking the image
''' offers to copy it to the clipboard.
''' </summary>
Public Class Form67
    '図紙をセットする
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main page surface: gyou2, gkakko and the Load handler draw here through g, and Load assigns
    ''' it to PictureBox1.Image, which the print and clipboard handlers read back. The 1940 px
    ''' height holds the problem sheet above y = 1040 and the answer sheet from 1040 down.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)   '描画先と同じサイズのImageオブジェクト
    Dim g As Graphics = Graphics.FromImage(img)   'ImageオブジェクトのGraphicsオブジェクト
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Secondary 300×600 surface, written through g3 by kakko and gyou23; it is not the bitmap that
    ''' Load places in PictureBox1.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Two font sets are declared: Load copies either the bold set (fntb, fnttb, fntccb,
    ''' fntTaitol2) or the regular set (fnt, fntt, fntcc, fntTaitol1) into fonttype1–4. fnt, fntt,
    ''' fnti, fntcc and fntc are also used directly by some branches, so those glyphs keep their
    ''' style whichever set is chosen.
    ''' </summary>
    Dim fntcm As Font = New Font("Times New Roman", 23) '文字のフォントとスタイルを指定 '
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16) '文字のフォントとスタイルを指定 '
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntb As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As Font = New Font("ＭＳ 明朝", 40) '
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
    ''' pen1b draws root overlines, fraction bars, arcs and the mode-4 rules; pen2b draws the
    ''' thicker mode-3 rules.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1) '黒色の幅1のペンを作成   
    Dim pen2b As Pen = New Pen(Color.Black, 2)  '黒の実線の幅2のペン
    Dim pen3b As Pen = New Pen(Color.Black, 3)  '黒の実線の幅3のペン
    Dim pen4b As Pen = New Pen(Color.Black, 4)  '黒の実線の幅4のペン
    Dim hpen As New Pen(Color.Black, 1) '黒色の幅1のペンを作成   
    Dim npen As New Pen(Color.Black, 1) '黒色の幅1のペンを作成   
    Dim pen1r As Pen = New Pen(Color.Red, 1)  '赤の実線の幅1のペン
    Dim rnd As New Random()
    ''' <summary>
    ''' Question data copied from Form61 in Load, slots 0 to 100. mondai(0) is drawn as the heading,
    ''' and mondai, monkotas and monstkota entries are picked by the four indices read from Form61's
    ''' text boxes plus fixed offsets. moniti(1) selects the layout mode, and moniti(10) = 3
    ''' lengthens the mode-4 rule.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Active fonts for the walkers: fonttype1 for ordinary text, fonttype2 for small digits,
    ''' fonttype3 for letters and fonttype4 for titles. They stay Nothing until Load assigns them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes a string takes in Shift_JIS. The walkers call it on one character to tell
    ''' half-width characters (1 byte, such as "A") from full-width ones (2 bytes, such as "あ" or
    ''' "°"), and that choice sets both the pixel advance and the column count.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) _
  As Integer
        Return System.Text.Encoding.GetEncoding( _
          "Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter, so "abcde" with
    ''' 2 gives "de". A negative iLength makes Substring throw, and a Nothing target throws on
    ''' .Length.
    ''' </summary>
    Shared Function sRight(ByVal stTarget As String, _
                     ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring( _
                stTarget.Length - iLength, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Leading counterpart of sRight: "abcde" with 2 gives "ab", and a length past the end returns
    ''' the whole string. A negative length makes Substring throw.
    ''' </summary>
    Shared Function sLeft(stTarget As String, iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Printing runs in three steps: pick a printer, adjust the page setup, then print. Cancelling
    ''' either dialog skips printing, and the dialogs and the document are disposed on both paths.
    ''' pd_PrintPage supplies the single page.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' プリンタ選択ダイアログの作成.
        Dim pdg As New PrintDialog()
        pdg.Document = pd
        ' 印刷マージンダイアログ作成.
        Dim psg As New PageSetupDialog()
        psg.Document = pd
        psg.EnableMetric = True
        ' 各種指定 印刷マージン標準は1インチ
        'プリントボタンがクリックされた時の処理 
        psg.PageSettings.Margins.Top = 150        '  印刷範囲上 (1/100インチ単位)
        psg.PageSettings.Margins.Bottom = 150     '  印刷範囲下
        psg.PageSettings.Margins.Right = 150      '  印刷範囲右
        psg.PageSettings.Margins.Left = 150        '  印刷範囲左
        ' プリント実行 
        If (pdg.ShowDialog() = DialogResult.OK) Then
            'ページ設定
            If (psg.ShowDialog() = DialogResult.OK) Then
                pd.Print()
            End If
        End If
        psg.Dispose()
        pdg.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the current PictureBox1 image stretched to the margin rectangle, so the 1310×1940
    ''' bitmap fills the printable area whatever that area's aspect ratio. HasMorePages is set to
    ''' False, so one page prints.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As Printing.PrintPageEventArgs)

        ' 印刷可能範囲を取得.
        Dim rect As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rect)

        ' 印刷終了.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a brace whose height is set by bai: the "{" glyph is rendered into a white 30×60 tile,
    ''' and the tile is stretched to 30×bai on g3, offset 10 px left and 13 px up from (xx, yy).
    ''' With bai = 120 the glyph is drawn at twice its tile height, and the white background covers
    ''' whatever lies under it.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim kakkoBmp As Bitmap = New Bitmap(30, 60)   '描画先
        Dim gk As Graphics = Graphics.FromImage(kakkoBmp)   'ImageオブジェクトのGraphicsオブジェクト
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(kakkoBmp, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        kakkoBmp.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace as kakko, but drawn onto the main page through g, so it appears in PictureBox1
    ''' and on the printout.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim kakko As Bitmap = New Bitmap(30, 60)   '描画先
        Dim gk As Graphics = Graphics.FromImage(kakko)   'ImageオブジェクトのGraphicsオブジェクト
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(kakko, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        kakko.Dispose()
    End Sub
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim kazu As Integer
        Dim w As Integer
        Dim kao As Integer
        Dim hani As Integer
        Dim no4 As String
        Dim no5 As String
        Dim sem As Integer
        Dim bun As String
        Dim spa As String
        Dim s1 As Integer
        Dim s2 As Integer
        Dim s8 As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim no6 As Integer
        Dim saito As Integer
        Dim hnpen As Integer
        Dim space As Integer
        Dim kakko2 As Bitmap = New Bitmap(50, 100)   '描画先
        Dim gk As Graphics = Graphics.FromImage(kakko2)   'ImageオブジェクトのGraphicsオブジェクト
        Dim fl As Boolean
        Dim kurai As Integer
        Dim k As Integer
        Dim x As Integer
        Dim bunp As Integer
        Dim mf As Integer
        Dim m11 As String
        ' kurai is the line step in pixels applied at each wrap.
        kurai = 40
        ' The 12 px shift moves the first line's text top down; raised and lowered glyphs below
        ' are positioned by offsets from this adjusted value.
        yy = 12 + yy
        kao = 0
        no6 = 0  '半角が２文字となった時のため
        ' The pass count is fixed at the starting length because VB evaluates the For bounds once.
        ' Each pass drops the front character at the loop end, so branches that swallow a whole
        ' run pad st with spaces to keep it long enough for the later Remove calls; the leftover
        ' passes then draw those spaces through the default branch.
        For kazu = 1 To st.Length
            ' Þ sets fl and Ý clears it, without drawing anything or moving the cursor. While fl
            ' is set, the non-letter characters of a fraction's denominator are drawn 4 px lower.
            If Strings.Left(st, 1) = "Þ" Then
                fl = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fl = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, kazu) < "{" Then '
                ' Letters are drawn in fonttype3, 4 px above the line top. They advance 22 px for
                ' m and w, 15 px otherwise, and count one column each.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + kao, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then     'あたり
                    kao = kao + 22
                Else
                    kao = kao + 15
                End If
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $ run: the text up to the next $ is drawn as one string in the italic fnti font.
                ' For "$ab$x", bun becomes "ab", st becomes "$x" plus padding, and the closing $
                ' is removed at the loop end.
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("$")
                bun = Strings.Left(st, s1)
                spa = ""
                ' spa adds bun.Length + 2 spaces. That is at least the number of extra characters
                ' this pass consumes (the run and its two delimiters, less the one normally
                ' dropped), so the fixed pass count never outruns st.
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s1) + spa
                g.DrawString(bun, fnti, Brushes.Black, xx + kao + 3, yy)
                ' The $ run advances 32 px and one column per character, whatever the characters'
                ' actual widths.
                kao = kao + bun.Length * 32
                no6 = no6 + bun.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px above the line, while ~ and ¡ draw a
                ' small 3 or 4 at line level. Each of these advances 12 px and counts one column.
                g.DrawString("2", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Bracket markers (Í, Ì, Ú, Ù) draw the glyph into the 50×100 kakko2 tile after
                ' whitening its top 35 rows. The tile is then stretched to 50×200, so the bracket
                ' is drawn at twice its normal height and reaches below the current line, and the
                ' whitened band covers what lies under it.
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(kakko2, xx + kao + 5, yy - 12, 50, 200)
                kao = kao + 11
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(kakko2, xx + kao + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px (14 − 5 + 3), while opening ones advance 11 px.
                ' Their glyph also sits 3 px further right in the tile (offset −4 instead of −7).
                kao = kao + 14 - 5 + 3
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(kakko2, xx + kao + 5, yy - 12, 50, 200)
                kao = kao + 11
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(kakko2, xx + kao + 3, yy - 12, 50, 200)
                kao = kao + 14 - 5 + 3
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' & run: draws a root sign, then places each character of the radicand one at a
                ' time with its own advance, then draws an overline.
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s8 = st.IndexOf("&")
                bun = Strings.Left(st, s8)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s8) + spa
                ' The root sign uses fnt, the fixed regular 20 pt font, even when the bold set is
                ' active. It takes 19 px and one column.
                g.DrawString("√", fnt, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 19
                no6 = no6 + 1
                m11 = bun
                ' Advances inside the root: letters take 18 px; ^ draws a small 2 and takes 10 px;
                ' characters from ' to 9 in character order (punctuation such as ( ) + − . / and
                ' the digits) take 15 px; anything else takes 23 px. Each counts one column.
                For k = 1 To bun.Length
                    If Strings.Left(m11, 1) >= "a" And Strings.Left(m11, kazu) < "{" Then '
                        g.DrawString(Strings.Left(m11, 1), fonttype3, Brushes.Black, xx + kao, yy - 6 + 3)
                        If Strings.Left(m11, 1) = "m" Or Strings.Left(st, 1) = "w" Then     'あたり
                            kao = kao + 18
                        Else
                            kao = kao + 18
                        End If
                        no6 = no6 + 1
                    ElseIf Strings.Left(m11, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + kao, yy)
                        kao = kao + 10
                        no6 = no6 + 1
                    ElseIf Strings.Left(m11, 1) >= "'" And Strings.Left(m11, 1) < ":" Then
                        g.DrawString(Strings.Left(m11, 1), fonttype1, Brushes.Black, xx + kao, yy - 6 + 7)
                        kao = kao + 15
                        no6 = no6 + 1
                    Else
                        g.DrawString(Strings.Left(m11, 1), fonttype1, Brushes.Black, xx + kao, yy - 6 + 7)
                        kao = kao + 23
                        no6 = no6 + 1
                    End If
                    m11 = m11.Remove(0, 1)
                Next
                ' The overline's start is estimated at 16 px per radicand character rather than
                ' taken from the advances summed above. For &3& starting at kao = 0: the √ moves
                ' kao to 19, the digit moves it to 34, and the line runs from xx + 28 to xx + 39
                ' at yy + 1.
                g.DrawLine(pen1b, xx + kao - bun.Length * 16 + 10, yy + 1, xx + kao + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @ run: the text between the @ marks is drawn as one string in fonttype1,
                ' advancing 16 px and one column per character.
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("@")
                bun = Strings.Left(st, s1)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s1) + spa
                g.DrawString(bun, fonttype1, Brushes.Black, xx + kao + 3, yy)
                kao = kao + bun.Length * 16
                no6 = no6 + bun.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢ run: draws the enclosed text like an @ run and adds an arc above it. The arc
                ' is the upper part of an ellipse 10 px tall, 24 px wide for two characters and 36
                ' px for any other length, swept from 185° through 170° so that it stays on the
                ' upper side.
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("¢")
                bun = Strings.Left(st, s1)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s1) + spa
                g.DrawString(bun, fonttype1, Brushes.Black, xx + kao + 3, yy)
                If bun.Length = 2 Then
                    g.DrawArc(pen1b, xx + kao + 8, yy - 2, 24 - 12 + 12, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + kao + 8, yy - 2, 36 - 12 + 12, 10, 185, 170)
                End If
                kao = kao + bun.Length * 16
                no6 = no6 + bun.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                '+-
                g.DrawString("+", fonttype1, Brushes.Black, xx + kao + 3, yy - 2)
                ' ± is built from a + and a − drawn 10 px apart at the same x. The pair takes 17
                ' px and one column.
                g.DrawString("-", fonttype1, Brushes.Black, xx + kao + 3, yy + 8)
                kao = kao + 17
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' A plain ^ draws a small 2 at line level rather than raised like Ò, taking 12 px
                ' and one column.
                g.DrawString("2", fonttype2, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' # run is a fraction written #numerator/denominator#. no4 gets the text before
                ' the /, and no5 gets the text up to the closing #. st keeps that # (it is removed
                ' at the loop end) plus padding. Both the / and the closing # must be present,
                ' because IndexOf returning −1 makes Strings.Left throw.
                st = st.Remove(0, 1) + "  " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("/")
                no4 = Strings.Left(st, s1)
                st = st.Remove(0, s1 + 1) + "                   　  "
                s1 = st.IndexOf("#")
                no5 = Strings.Left(st, s1)
                st = st.Remove(0, s1) + "                    　 "
                kao = kao + 2
                ' Special cases: a numerator of "0" draws a bare 0, and a denominator of "1" draws
                ' only the numerator inline. So #0/5# shows 0, and #7/1# shows 7 with no bar.
                If no4 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + kao, yy)
                    kao = kao + 15
                    no6 = no6 + 1
                ElseIf no5 = "1" Then
                    g.DrawString(no4, fonttype1, Brushes.Black, xx + kao, yy)
                    kao = kao + no4.Length * 15
                    no6 = no6 + no4.ToString.Length
                ElseIf no4.ToString.Length < no5.ToString.Length Then
                    ' Numerator shorter than the denominator: mf shifts the numerator right by 7
                    ' px per missing character to centre it, so for #1/12# mf is 7. The numerator
                    ' sits 12 px above the line top, and the denominator 23 px lower than the
                    ' numerator.
                    mf = (no5.ToString.Length - no4.ToString.Length) * 7
                    bunp = xx + kao + 5
                    hani = 0
                    sem = 0
                    p2 = 0
                    space = 0
                    hnpen = 0
                    For p1 = 0 To no4.Length - 1
                        ' A √ in the numerator takes 17 px. It stores in w the x just after the
                        ' sign and in x the number of characters from the √ to the end; together
                        ' these size the overline drawn after the loop.
                        If no4.Substring(p1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, bunp + mf, yy - 12)
                            sem = bunp + 15 + 5
                            bunp = bunp + 15 + 2
                            hani = 6
                            hnpen = 2
                            w = bunp
                            x = no4.Length - no4.IndexOf("√")
                        ElseIf no4.Substring(p1, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, bunp + mf, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, bunp + mf, yy - 4)
                            bunp = bunp + 14
                        ElseIf no4.Substring(p1, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, bunp + mf + 4, yy - 12)
                            bunp = bunp + 10
                        Else
                            If no4.Substring(p1, 1) >= "a" And no4.Substring(p1, 1) <= "z" Then
                                g.DrawString(no4.Substring(p1, 1), fonttype3, Brushes.Black, bunp + mf, yy - 12 - 5 + 2)
                            Else
                                g.DrawString(no4.Substring(p1, 1), fonttype1, Brushes.Black, bunp + mf, yy - 12)
                            End If
                            bunp = bunp + 14
                        End If
                        ' After a √, the x of each following + or − (5 px into the sign) is kept
                        ' in space, and each later sign overwrites it. The branch for a numerator
                        ' that is not shorter uses this value to stop the overline at the sign.
                        If hani = 6 Then

                            If no4.Substring(p1, 1) = "+" Or no4.Substring(p1, 1) = "-" Then
                                space = bunp + 5 - 14
                            End If
                        End If
                    Next
                    ' The root overline here is drawn whenever the numerator holds √.
                    If no4.IndexOf("√") >= 0 Then
                        ' For #√2/345#: mf = 7, w = start + 17 and x = 2, so the overline spans 15
                        ' × 2 − 7 = 23 px from w + 7, 1 px below the numerator's top.
                        g.DrawLine(pen1b, w + mf, yy - 11, w + mf + 15 * x - 7, yy - 11) '始めの線
                    End If

                    ' Denominator characters sit on a fixed 15 px grid. Letters go 3 px higher in
                    ' fonttype3, ^ becomes a small 2 placed 2 px lower, and ß and á become a root
                    ' sign 4 px lower. Other characters are drawn in fonttype1, 4 px lower once fl
                    ' has been set.
                    For p1 = 0 To no5.Length - 1
                        '1、指数、定数の区別をし、プリントする
                        If no5.Substring(p1, 1) >= "a" And no5.Substring(p1, 1) <= "z" Then
                            g.DrawString(no5.Substring(p1, 1), fonttype3, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 12 - 5 + 2)
                        ElseIf no5.Substring(p1, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 12 + 2)
                        ElseIf no5.Substring(p1, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 8)
                            fl = True
                            ' The root's overline starts at xx + kao + 15 × (p1 + 2), 25 px right
                            ' of where the sign is drawn. It is 10 px long for ß and 25 px long
                            ' for á.
                            g.DrawLine(pen1b, xx + kao + 15 + 15 * (p1 + 1), 25 + yy - 9, xx + kao + 15 + 15 * (p1 + 1) + 10, 25 + yy - 9)
                        ElseIf no5.Substring(p1, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 8)
                            fl = True
                            g.DrawLine(pen1b, xx + kao + 15 + 15 * (p1 + 1), 25 + yy - 9, xx + kao + 15 + 15 * (p1 + 1) + 25, 25 + yy - 9)
                        Else
                            If fl = False Then
                                g.DrawString(no5.Substring(p1, 1), fonttype1, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 12)
                            Else
                                g.DrawString(no5.Substring(p1, 1), fonttype1, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 8)
                            End If
                        End If

                    Next
                    ' When the numerator is shorter, the bar length follows the denominator: saito
                    ' = 13 px per character + 5. For #1/12#, saito = 31, the bar runs from kao + 5
                    ' to kao + 44 at 13 px below the line top, and kao then moves by 43. The
                    ' fraction counts as the denominator's length plus one column.
                    saito = no5.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + kao + 5, 25 + yy - 12, xx + kao + saito + 13, 25 + yy - 12)

                    kao = kao + saito + 7 + 5
                    no6 = no6 + no5.ToString.Length + 1
                Else
                    ' Numerator not shorter: now the denominator is the part centred, shifted by
                    ' mf = 7 px per character of difference, so for #123/4# mf is 14. The
                    ' numerator starts at kao + 5 with no shift.
                    mf = (no4.ToString.Length - no5.ToString.Length) * 7
                    bunp = xx + kao + 5
                    hani = 0
                    sem = 0
                    p2 = 0
                    space = 0
                    hnpen = 0
                    For p1 = 0 To no4.Length - 1
                        ' sem, where the overline starts, is 3 px right of where the next
                        ' numerator character goes (bunp + 17). hani = 6 widens the bar, and hnpen
                        ' = 2 nudges the denominator right whenever a root is present.
                        If no4.Substring(p1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, bunp, yy - 12)
                            sem = bunp + 15 + 5
                            bunp = bunp + 15 + 2
                            hani = 6
                            hnpen = 2
                        ElseIf no4.Substring(p1, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, bunp, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, bunp, yy - 4)
                            bunp = bunp + 14
                        ElseIf no4.Substring(p1, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, bunp + 4, yy - 12)
                            bunp = bunp + 10
                        Else
                            If no4.Substring(p1, 1) >= "a" And no4.Substring(p1, 1) <= "z" Then
                                g.DrawString(no4.Substring(p1, 1), fonttype3, Brushes.Black, bunp, yy - 12 - 5)
                            Else
                                g.DrawString(no4.Substring(p1, 1), fonttype1, Brushes.Black, bunp, yy - 12)
                            End If
                            bunp = bunp + 14
                        End If
                        If hani = 6 Then

                            If no4.Substring(p1, 1) = "+" Or no4.Substring(p1, 1) = "-" Then
                                space = bunp + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline ends at the last + or − recorded after the root, or otherwise 5
                    ' px past the numerator's end. For #√2+1/3# with the numerator starting at b:
                    ' sem = b + 20, the + is drawn at b + 31 so space = b + 36, and p2 = b + 64.
                    ' The line therefore covers only b + 20 to b + 36, leaving +1 outside the
                    ' root.
                    If hani = 6 Then
                        p2 = bunp + 5
                        If p2 > space And space > 0 Then
                            g.DrawLine(pen1b, sem, yy - 11, space, yy - 11) '始めの線
                        Else
                            g.DrawLine(pen1b, sem, yy - 11, p2, yy - 11) '始めの線
                        End If
                    End If

                    For p1 = 0 To no5.Length - 1
                        '1、指数、定数の区別をし、プリントする
                        If no5.Substring(p1, 1) >= "a" And no5.Substring(p1, 1) <= "z" Then
                            g.DrawString(no5.Substring(p1, 1), fonttype3, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 12 - 5 + 2)
                        ElseIf no5.Substring(p1, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 12 + 2)
                        ElseIf no5.Substring(p1, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 8)
                            fl = True
                            g.DrawLine(pen1b, xx + kao + 15 + mf + hnpen + 15 * (p1 + 1), 25 + yy - 9, xx + kao + 15 + mf + hnpen + 15 * (p1 + 1) + 10, 25 + yy - 9)
                        ElseIf no5.Substring(p1, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 8)
                            fl = True
                            g.DrawLine(pen1b, xx + kao + 15 + mf + hnpen + 15 * (p1 + 1), 25 + yy - 9, xx + kao + 15 + mf + hnpen + 15 * (p1 + 1) + 25, 25 + yy - 9)
                        Else
                            If fl = False Then
                                g.DrawString(no5.Substring(p1, 1), fonttype1, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 12)
                            Else
                                g.DrawString(no5.Substring(p1, 1), fonttype1, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 8)
                            End If
                        End If

                    Next
                    ' Here the bar follows the numerator: saito = 14 px per character + 5,
                    ' extended by hani (6 when there is a root). For #123/4#, saito = 47, the bar
                    ' runs from kao + 5 to kao + 54, and kao advances 54.
                    saito = no4.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + kao + 5, 25 + yy - 12, xx + kao + saito + 7 + hani, 25 + yy - 12)

                    kao = kao + saito + 7 + 5 + hani - 5
                    no6 = no6 + no4.ToString.Length + 1
                End If

            Else
                ' Any other character is drawn in fonttype1 at the cursor. Half-width characters
                ' (1 Shift_JIS byte) advance 14 px and count one column. Full-width ones advance
                ' 28 px and count two columns, except °, which takes 2 bytes in Shift_JIS yet
                ' advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + kao, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    kao = kao + 14
                    no6 = no6 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        kao = kao + 12
                    Else
                        kao = kao + 28
                    End If
                    no6 = no6 + 2
                End If
            End If
            ' Wrap test: with su = 20 a line ends after 40 columns (20 full-width characters) or
            ' once kao passes 540 px; with su = 35 the limits are 70 columns or 945 px. The test
            ' runs after the token has been drawn, so a wide token or a fraction can overshoot the
            ' limit.
            If no6 >= su * 2 Or kao > 27 * su Then
                ' If the next character is a closing punctuation mark (。，,｡), it is drawn at the
                ' end of the finished line and skipped, so it never opens the new line. The
                ' appended space keeps st long enough for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kao, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                hani = kao
                no6 = 0
                yy = yy + kurai
                kao = 0
            End If

            ' Drops the character handled in this pass; after a run, this removes the closing
            ' delimiter that was left at the front.
            st = st.Remove(0, 1)
        Next
        ' The bracket tile is created for each call and released here together with its Graphics.
        gk.Dispose()
        kakko2.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the same markup as gyou2 but draws into img3 through g3.
    ''' It has no Þ/Ý toggles and no ß/á denominators, and matches letters
    ''' only from a to z. Parsing changes made in one walker need mirroring in the other.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim kazu As Integer
        Dim kao As Integer
        Dim hani As Integer
        Dim no4 As String
        Dim no5 As String
        Dim sem As Integer
        Dim bun As String
        Dim spa As String
        Dim s1 As Integer
        Dim s2 As Integer
        Dim s8 As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim no6 As Integer
        Dim saito As Integer
        Dim hnpen As Integer
        Dim space As Integer
        Dim kakko2 As Bitmap = New Bitmap(50, 100)   '描画先
        Dim gk As Graphics = Graphics.FromImage(kakko2)   'ImageオブジェクトのGraphicsオブジェクト
        Dim kurai As Integer
        Dim k As Integer
        Dim bunp As Integer
        Dim mf As Integer
        Dim m11 As String
        kurai = 40
        yy = 12 + yy
        kao = 0
        no6 = 0  '半角が２文字となった時のため
        For kazu = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + kao, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then     'あたり
                    kao = kao + 22
                Else
                    kao = kao + 15
                End If
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("$")
                bun = Strings.Left(st, s1)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s1) + spa
                g3.DrawString(bun, fnti, Brushes.Black, xx + kao + 3, yy)
                kao = kao + bun.Length * 32
                no6 = no6 + bun.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The whole 50×100 tile is whitened before each bracket glyph, so the stretched
                ' bracket carries a fully white 50×200 background.
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(kakko2, xx + kao + 5, yy - 12, 50, 200)
                kao = kao + 11
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(kakko2, xx + kao + 3, yy - 12, 50, 200)
                kao = kao + 14 - 5 + 3
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(kakko2, xx + kao + 5, yy - 12, 50, 200)
                kao = kao + 11
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(kakko2, xx + kao + 3, yy - 12, 50, 200)
                kao = kao + 14 - 5 + 3
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s8 = st.IndexOf("&")
                bun = Strings.Left(st, s8)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s8) + spa
                ' The root sign and its radicand use the fixed fonts fnt and fntcc rather than
                ' fonttype1 and fonttype3, so the bold option does not change them in this walker.
                g3.DrawString("√", fnt, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 19
                no6 = no6 + 1
                m11 = bun
                For k = 1 To bun.Length
                    If Strings.Left(m11, 1) >= "a" And Strings.Left(m11, kazu) < "{" Then '
                        g3.DrawString(Strings.Left(m11, 1), fntcc, Brushes.Black, xx + kao, yy - 6 + 3)
                        If Strings.Left(m11, 1) = "m" Or Strings.Left(st, 1) = "w" Then     'あたり
                            kao = kao + 18
                        Else
                            kao = kao + 18
                        End If
                        no6 = no6 + 1
                    ElseIf Strings.Left(m11, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + kao, yy)
                        kao = kao + 10
                        no6 = no6 + 1
                    ElseIf Strings.Left(m11, 1) >= "'" And Strings.Left(m11, 1) < ":" Then
                        g3.DrawString(Strings.Left(m11, 1), fnt, Brushes.Black, xx + kao, yy - 6 + 7)
                        kao = kao + 15
                        no6 = no6 + 1
                    Else
                        g3.DrawString(Strings.Left(m11, 1), fnt, Brushes.Black, xx + kao, yy - 6 + 7)
                        kao = kao + 23
                        no6 = no6 + 1
                    End If
                    m11 = m11.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + kao - bun.Length * 16 + 10, yy + 1, xx + kao + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("@")
                bun = Strings.Left(st, s1)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s1) + spa
                g3.DrawString(bun, fonttype1, Brushes.Black, xx + kao + 3, yy)
                kao = kao + bun.Length * 16
                no6 = no6 + bun.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("¢")
                bun = Strings.Left(st, s1)
                spa = ""
                For s2 = 1 To bun.Length + 2
                    spa = spa + " "
                Next
                st = st.Remove(0, s1) + spa
                g3.DrawString(bun, fonttype1, Brushes.Black, xx + kao + 3, yy)
                If bun.Length = 2 Then
                    g3.DrawArc(pen1b, xx + kao + 8, yy - 2, 24 - 12 + 12, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + kao + 8, yy - 2, 36 - 12 + 12, 10, 185, 170)
                End If
                kao = kao + bun.Length * 16
                no6 = no6 + bun.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                '+-
                g3.DrawString("+", fonttype1, Brushes.Black, xx + kao + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + kao + 3, yy + 8)
                kao = kao + 17
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kao + 3, yy)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kao + 3, yy - 12)
                kao = kao + 12
                no6 = no6 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  " 'アンダーバーの右の文字の指定
                s1 = st.IndexOf("/")
                no4 = Strings.Left(st, s1)
                st = st.Remove(0, s1 + 1) + "                   　  "
                s1 = st.IndexOf("#")
                no5 = Strings.Left(st, s1)
                st = st.Remove(0, s1) + "                    　 "
                kao = kao + 2
                If no4 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + kao, yy)
                    kao = kao + 15
                    no6 = no6 + 1
                ElseIf no5 = "1" Then
                    g3.DrawString(no4, fonttype1, Brushes.Black, xx + kao, yy)
                    kao = kao + no4.Length * 15
                    no6 = no6 + no4.ToString.Length
                ElseIf no4.ToString.Length < no5.ToString.Length Then
                    mf = (no5.ToString.Length - no4.ToString.Length) * 7
                    bunp = xx + kao + 5
                    hani = 0
                    sem = 0
                    p2 = 0
                    space = 0
                    hnpen = 0
                    For p1 = 0 To no4.Length - 1
                        If no4.Substring(p1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, bunp + mf, yy - 12)
                            sem = bunp + 15 + 5
                            bunp = bunp + 15 + 2
                            ' The numerator overline is drawn as soon as the √ is met: it starts
                            ' mf px right of the new bunp and runs 15 px per character from the √
                            ' to the end, minus 7. For #√2/345# at p1 = 0, that is 15 × 2 − 7 = 23
                            ' px.
                            g3.DrawLine(pen1b, bunp + mf, yy - 11, bunp + mf + 15 * (no4.Length - p1) - 7, yy - 11)
                            hani = 6
                            hnpen = 2
                        ElseIf no4.Substring(p1, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, bunp + mf, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, bunp + mf, yy - 4)
                            bunp = bunp + 14
                        ElseIf no4.Substring(p1, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, bunp + mf + 4, yy - 12)
                            bunp = bunp + 10
                        Else
                            If no4.Substring(p1, 1) >= "a" And no4.Substring(p1, 1) <= "z" Then
                                g3.DrawString(no4.Substring(p1, 1), fonttype3, Brushes.Black, bunp + mf, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(no4.Substring(p1, 1), fonttype1, Brushes.Black, bunp + mf, yy - 12)
                            End If
                            bunp = bunp + 14
                        End If
                        If hani = 6 Then

                            If no4.Substring(p1, 1) = "+" Or no4.Substring(p1, 1) = "-" Then
                                space = bunp + 5 - 14
                            End If
                        End If
                    Next

                    ' Denominator letters are drawn 3 px higher in fonttype3, and every other
                    ' character, ^ included, is drawn as itself in fonttype1.
                    For p1 = 0 To no5.Length - 1
                        '1、指数、定数の区別をし、プリントする
                        If no5.Substring(p1, 1) >= "a" And no5.Substring(p1, 1) <= "z" Then
                            g3.DrawString(no5.Substring(p1, 1), fonttype3, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(no5.Substring(p1, 1), fonttype1, Brushes.Black, xx + kao + 5 + 15 * p1, 23 + yy - 12)
                        End If

                    Next
                    saito = no5.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + kao + 5, 25 + yy - 12, xx + kao + saito + 13, 25 + yy - 12)

                    kao = kao + saito + 7 + 5
                    no6 = no6 + no5.ToString.Length + 1
                Else
                    mf = (no4.ToString.Length - no5.ToString.Length) * 7
                    bunp = xx + kao + 5
                    hani = 0
                    sem = 0
                    p2 = 0
                    space = 0
                    hnpen = 0
                    For p1 = 0 To no4.Length - 1
                        If no4.Substring(p1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, bunp, yy - 12)
                            sem = bunp + 15 + 5
                            bunp = bunp + 15 + 2
                            hani = 6
                            hnpen = 2
                        ElseIf no4.Substring(p1, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, bunp, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, bunp, yy - 4)
                            bunp = bunp + 14
                        ElseIf no4.Substring(p1, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, bunp + 4, yy - 12)
                            bunp = bunp + 10
                        Else
                            If no4.Substring(p1, 1) >= "a" And no4.Substring(p1, 1) <= "z" Then
                                g3.DrawString(no4.Substring(p1, 1), fonttype3, Brushes.Black, bunp, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(no4.Substring(p1, 1), fonttype1, Brushes.Black, bunp, yy - 12)
                            End If
                            bunp = bunp + 14
                        End If
                        If hani = 6 Then

                            If no4.Substring(p1, 1) = "+" Or no4.Substring(p1, 1) = "-" Then
                                space = bunp + 5 - 14
                            End If
                        End If
                    Next
                    If hani = 6 Then
                        p2 = bunp + 5
                        If p2 > space And space > 0 Then
                            g3.DrawLine(pen1b, sem, yy - 11, space, yy - 11) '始めの線
                        Else
                            g3.DrawLine(pen1b, sem, yy - 11, p2, yy - 11) '始めの線
                        End If
                    End If

                    For p1 = 0 To no5.Length - 1
                        '1、指数、定数の区別をし、プリントする
                        If no5.Substring(p1, 1) >= "a" And no5.Substring(p1, 1) <= "z" Then
                            g3.DrawString(no5.Substring(p1, 1), fonttype3, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(no5.Substring(p1, 1), fonttype1, Brushes.Black, xx + kao + 5 + mf + hnpen + 15 * p1, 23 + yy - 12)
                        End If

                    Next
                    saito = no4.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + kao + 5, 25 + yy - 12, xx + kao + saito + 7 + hani, 25 + yy - 12)

                    kao = kao + saito + 7 + 5 + hani - 5
                    no6 = no6 + no4.ToString.Length + 1
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + kao, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    kao = kao + 14
                    no6 = no6 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        kao = kao + 12
                    Else
                        kao = kao + 28
                    End If
                    no6 = no6 + 2
                End If
            End If
            ' Same wrap limits as gyou2 (2 × su columns or 27 × su pixels), with closing
            ' punctuation pulled onto the finished line.
            If no6 >= su * 2 Or kao > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kao, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                hani = kao
                no6 = 0
                yy = yy + kurai
                kao = 0
            End If

            st = st.Remove(0, 1)
        Next
        gk.Dispose()
        kakko2.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet when the form opens: it chooses fonts, copies data from Form61, draws
    ''' the titles of both halves, runs the layout for the mode in moniti(1), and finally shows img.
    ''' Form61's arrays and controls must already hold their values, and the text boxes read into x
    ''' must hold integers, or CInt throws.
    ''' </summary>
    Private Sub Form67_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim kakaz As Integer
        Dim tugi As Integer
        Dim i As Integer
        Dim x(4) As Integer
        Dim temp As String
        Dim n As Integer

        ' RadioButton1 selects the bold font set. This must happen before any gyou2 call, because
        ' gyou2 draws with the fonttype fields.
        If Form61.RadioButton1.Checked = True Then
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
        Dim s1 As Integer
        Dim hani4 As Integer
        Dim no1 As String
        Dim no2 As String
        Dim no3f As String
        ' Copies slots 0 to 100 of the four arrays; mondai has room up to 120, but only this range
        ' is copied here.
        For n = 0 To 100
            mondai(n) = Form61.mondai(n)
            moniti(n) = Form61.moniti(n)
            monstkota(n) = Form61.monstkota(n)
            monkotas(n) = Form61.monkotas(n)
        Next
        ' x(1) to x(4) are the indices of the four questions. Mode 3 reads monstkota(x(i) + 80),
        ' so an index above 20 there runs past the 100-slot array; mode 1 adds at most 20.
        x(1) = CInt(Form61.TextBox3.Text)
        x(2) = CInt(Form61.TextBox4.Text)
        x(3) = CInt(Form61.TextBox5.Text)
        x(4) = CInt(Form61.TextBox6.Text)
        ' Whitens the full page first, because the pixels of a new bitmap start out transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Problem-sheet title: with RadioButton40 it is "小テスト" plus TextBox1 at x = 190, otherwise
        ' TextBox2 alone at x = 100.
        If Form61.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 10 + 180, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 10 + 90, 10)
        End If
        ' RadioButton3 adds a 550×60 name box at the top right of the page, spanning x = 740 to
        ' 1290.
        If Form61.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 40 + 10 + 750, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' kakaz is the answer sheet's vertical offset: its title, name box and content are drawn
        ' 1040 px below the matching problem-sheet items. tugi is the indent for answer lines.
        kakaz = 1040 '問題間
        tugi = 70
        If Form61.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 10 + 180, 10 + kakaz)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 10 + 90, 10 + kakaz)
        End If
        If Form61.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 40 + 10 + 750, 50 + kakaz)
            g.DrawRectangle(pen1b, 740, 30 + kakaz, 550, 60)
        End If
        ' Modes 2 and 22 are folded into mode 1 before any layout, so they share its problem and
        ' answer layout.
        If moniti(1) = 2 Then '括弧のある変数の選択
            moniti(1) = 1
        End If

        If moniti(1) = 22 Then  '括弧のある変数の選択
            moniti(1) = 1
        End If
        ' Mode 1 problem sheet: the heading mondai(0) goes at y = 90, wrapped at su = 20, followed
        ' by four problems in a 2×2 grid. Odd i go in the left column at y = 190 × i − 10 (180,
        ' 560), and even i in the right column at x = 650 and y = 190 × i − 200 (180, 560). Each
        ' problem is labelled with a full-width number such as (１).
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 0 + 190 * i - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")  " + mondai(x(i)), 30)
                Else
                    gyou2(0, 190 + 0 + 190 * i - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")  " + mondai(x(i)), 30)
                End If
            Next
        End If
        ' Mode 1 answer sheet: the same grid shifted down by kakaz and wrapped at su = 35. Below
        ' each problem go up to three steps from monstkota(x(i)), x(i) + 10 and x(i) + 20, each
        ' prefixed with =, placed 50, 100 and 150 px down and indented by tugi = 70. An empty or
        ' Nothing entry is skipped, because Nothing compares equal to "" in VB.
        If moniti(1) = 1 Then
            gyou2(0, 90 + kakaz, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 0 + 190 * i + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")  " + mondai(x(i)), 35)
                    If monstkota(x(i)) <> "" Then
                        gyou2(650 + tugi, 0 + 190 * i + kakaz - 200 + 50, "=" + monstkota(x(i)), 35)
                    End If
                    If monstkota(x(i) + 10) <> "" Then
                        gyou2(650 + tugi, 0 + 190 * i + kakaz - 200 + 50 + 50, "=" + monstkota(x(i) + 10), 35)
                    End If
                    If monstkota(x(i) + 20) <> "" Then
                        gyou2(650 + tugi, 0 + 190 * i + kakaz - 200 + 100 + 50, "=" + monstkota(x(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 + 0 + 190 * i + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")  " + mondai(x(i)), 35)
                    If monstkota(x(i)) <> "" Then
                        gyou2(tugi, 0 + 190 * i + 190 + kakaz - 200 + 50, "=" + monstkota(x(i)), 35)
                    End If
                    If monstkota(x(i) + 10) <> "" Then
                        gyou2(tugi, 0 + 190 * i + 190 + kakaz - 200 + 50 + 50, "=" + monstkota(x(i) + 10), 35)
                    End If
                    If monstkota(x(i) + 20) <> "" Then
                        gyou2(tugi, 0 + 190 * i + 190 + kakaz - 200 + 100 + 50, "=" + monstkota(x(i) + 20), 35)
                    End If
                End If
            Next
        End If

        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 0 + 190 * i - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")  " + mondai(x(i)), 30)
                Else
                    gyou2(0, 190 + 0 + 190 * i - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")  " + mondai(x(i)), 30)
                End If
            Next
        End If
        ' Mode 3 answer sheet: tugi = 300 puts a worked layout to the right of each problem.
        ' monkotas(x(i)) goes on the problem's row 100 px past that indent, and monstkota(x(i) +
        ' 40) to (x(i) + 80) fill rows 30 px apart at 43, 100, 150 and 210 px past it. These
        ' entries skip the emptiness check, so each must be a string; an empty one draws nothing.
        If moniti(1) = 3 Then
            tugi = 300
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 0 + 190 * i + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")" + mondai(x(i)), 35)
                    gyou2(650 + tugi + 100, 0 + 190 * i + kakaz - 200, (monkotas(x(i))), 35)
                    gyou2(650 + tugi + 43, 0 + 190 * i + kakaz - 200 + 30, (monstkota(x(i) + 40)), 35)
                    gyou2(650 + tugi + 100, 0 + 190 * i + kakaz - 200 + 60, (monstkota(x(i) + 50)), 35)
                    gyou2(650 + tugi + 150, 0 + 190 * i + kakaz - 200 + 90, monstkota(x(i) + 60), 35)
                    gyou2(650 + tugi + 150, 0 + 190 * i + kakaz - 200 + 120, monstkota(x(i) + 70), 35)
                    gyou2(650 + tugi + 210, 0 + 190 * i + kakaz - 200 + 150, monstkota(x(i) + 80), 35)
                    gyou2(650 + tugi + 210, 0 + 190 * i + kakaz - 200 + 180, monstkota(x(i) + 80), 35)
                    ' Three 2 px rules run to 300 px past the tugi indent, at 40, 100 and 160 px
                    ' below the problem row.
                    g.DrawLine(pen2b, 650 + tugi + 100 - 9, 0 + 190 * i + kakaz - 200 + 40, 650 + tugi + 300, 0 + 190 * i + kakaz - 200 + 40)
                    g.DrawLine(pen2b, 650 + tugi + 100 - 7, 0 + 190 * i + kakaz - 200 + 100, 650 + tugi + 300, 0 + 190 * i + kakaz - 200 + 100)
                    g.DrawLine(pen2b, 650 + tugi + 100 + 50, 0 + 190 * i + kakaz - 200 + 160, 650 + tugi + 300, 0 + 190 * i + kakaz - 200 + 160)
                    ' The answer, = followed by monkotas(x(i)), goes at x = 720 in the right
                    ' column (70 in the left), 50 px below the row.
                    gyou2(720, 0 + 190 * i + kakaz - 200 + 50, "=" + (monkotas(x(i))), 35)
                Else
                    gyou2(0, 0 + 190 * i + 190 + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")" + mondai(x(i)), 35)
                    gyou2(tugi + 100, 0 + 190 * i + 190 + kakaz - 200, (monkotas(x(i))), 35)
                    gyou2(tugi + 43, 0 + 190 * i + 190 + kakaz - 200 + 30, (monstkota(x(i) + 40)), 35)
                    gyou2(tugi + 100, 0 + 190 * i + 190 + kakaz - 200 + 60, (monstkota(x(i) + 50)), 35)
                    gyou2(tugi + 150, 0 + 190 * i + 190 + kakaz - 200 + 90, monstkota(x(i) + 60), 35)
                    gyou2(tugi + 150, 0 + 190 * i + 190 + kakaz - 200 + 120, monstkota(x(i) + 70), 35)
                    gyou2(tugi + 210, 0 + 190 * i + 190 + kakaz - 200 + 150, monstkota(x(i) + 80), 35)
                    gyou2(tugi + 210, 0 + 190 * i + 190 + kakaz - 200 + 180, monstkota(x(i) + 80), 35)
                    g.DrawLine(pen2b, tugi + 100 - 9, 0 + 190 * i + 190 + kakaz - 200 + 40, tugi + 300, 0 + 190 * i + 190 + kakaz - 200 + 40)
                    g.DrawLine(pen2b, tugi + 100 - 9, 0 + 190 * i + 190 + kakaz - 200 + 100, tugi + 300, 0 + 190 * i + 190 + kakaz - 200 + 100)
                    g.DrawLine(pen2b, tugi + 100 + 50, 0 + 190 * i + 190 + kakaz - 200 + 160, tugi + 300, 0 + 190 * i + 190 + kakaz - 200 + 160)
                    gyou2(0 + 70, 0 + 190 * i + 190 + kakaz - 200 + 50, "=" + (monkotas(x(i))), 35)
                End If
            Next
        End If
        ' Mode 4 problem sheet uses kakaz = 0 and no indent. hani4 adds 30 px to each rule when
        ' moniti(10) = 3.
        kakaz = 0
        tugi = 0
        If moniti(10) = 3 Then
            hani4 = 30
        Else
            hani4 = 0
        End If
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                no1 = ""
                no2 = ""
                no3f = ""
                temp = mondai(x(i))
                ' Mode 4 questions hold three parts separated by backslashes, split here into no1,
                ' no2 and no3f, so "a\b\c" gives "a", "b" and "c", and any further backslashes
                ' stay in no3f. A question with fewer than two backslashes makes Substring throw,
                ' because IndexOf returns −1.
                s1 = temp.IndexOf("\")
                no1 = temp.Substring(0, s1)
                temp = temp.Substring(s1 + 1)
                s1 = temp.IndexOf("\")
                no2 = temp.Substring(0, s1)
                no3f = temp.Substring(s1 + 1)
                ' The parts are placed around a 1 px rule 72 px below the row: no1 on the row and
                ' no3f 30 px down, both 140 px in, and no2 30 px down at 100 px in. The rule runs
                ' from 100 px in to 280 px in (310 px with hani4), and the parts wrap at su = 15.
                If i Mod 2 = 0 Then
                    gyou2(650 + tugi, 0 + 190 * i + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")", 35)
                    gyou2(650 + tugi + 100, 0 + 190 * i + kakaz - 200 + 30, no2, 15)
                    gyou2(650 + tugi + 100 + 40, 0 + 190 * i + kakaz - 200, no1, 15)
                    gyou2(650 + tugi + 100 + 40, 0 + 190 * i + kakaz - 200 + 30, no3f, 15)
                    g.DrawLine(pen1b, 650 + tugi + 100, 0 + 190 * i + kakaz - 200 + 72, 650 + tugi + 100 + 180 + hani4, 0 + 190 * i + kakaz - 200 + 72)
                Else
                    gyou2(0 + tugi, 0 + 190 * i + 190 + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")", 35)
                    gyou2(100 + tugi, 0 + 190 * i + 190 - 200 + kakaz + 30, no2, 15)
                    gyou2(100 + tugi + 40, 0 + 190 * i + 190 - 200 + kakaz, no1, 15)
                    gyou2(100 + tugi + 40, 0 + 190 * i + 190 - 200 + kakaz + 30, no3f, 15)
                    g.DrawLine(pen1b, 100 + tugi, 0 + 190 * i + kakaz + 190 - 200 + 72, 100 + tugi + 180 + hani4, 0 + 190 * i + kakaz + 190 - 200 + 72)
                End If
            Next
        End If
        ' The mode-4 answer sheet repeats the same layout 1040 px lower and adds monkotas(x(i)) 60
        ' px below the row at the 140 px indent.
        kakaz = 1040
        tugi = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + kakaz, mondai(0), 20)
            For i = 1 To 4
                no1 = ""
                no2 = ""
                no3f = ""
                temp = mondai(x(i))
                s1 = temp.IndexOf("\")
                no1 = temp.Substring(0, s1)
                temp = temp.Substring(s1 + 1)
                s1 = temp.IndexOf("\")
                no2 = temp.Substring(0, s1)
                no3f = temp.Substring(s1 + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + tugi, 0 + 190 * i + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")", 35)
                    gyou2(650 + tugi + 100, 0 + 190 * i + kakaz - 200 + 30, no2, 15)
                    gyou2(650 + tugi + 100 + 40, 0 + 190 * i + kakaz - 200, no1, 15)
                    gyou2(650 + tugi + 100 + 40, 0 + 190 * i + kakaz - 200 + 30, no3f, 15)
                    g.DrawLine(pen1b, 650 + tugi + 100, 0 + 190 * i + kakaz - 200 + 72, 650 + tugi + 100 + 180 + hani4, 0 + 190 * i + kakaz - 200 + 72)
                    gyou2(650 + tugi + 100 + 40, 0 + 190 * i + kakaz - 200 + 60, (monkotas(x(i))), 15)
                Else
                    gyou2(0 + tugi, 0 + 190 * i + 190 + kakaz - 200, "(" + StrConv(i.ToString, Microsoft.VisualBasic.VbStrConv.Wide) + ")", 35)
                    gyou2(100 + tugi, 0 + 190 * i + 190 - 200 + kakaz + 30, no2, 15)
                    gyou2(100 + tugi + 40, 0 + 190 * i + 190 - 200 + kakaz, no1, 15)
                    gyou2(100 + tugi + 40, 0 + 190 * i + 190 - 200 + kakaz + 30, no3f, 15)
                    g.DrawLine(pen1b, 100 + tugi, 0 + 190 * i + kakaz + 190 - 200 + 72, 100 + tugi + 180 + hani4, 0 + 190 * i + kakaz + 190 - 200 + 72)
                    gyou2(100 + tugi + 40, 0 + 190 * i + kakaz + 190 - 200 + 60, (monkotas(x(i))), 15)
                End If
            Next
        End If


        ' The picture box holds img, the bitmap g draws on, and the print and clipboard handlers
        ' read it back from PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying the displayed image to the clipboard; answering No does nothing.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = _
       MessageBox.Show("クリックボードにコピーしますか？", _
                       "", _
                       MessageBoxButtons.YesNo, _
                       MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            With PictureBox1
                'クリップボードにコピーする
                If Not (.Image Is Nothing) Then
                    ' The True argument keeps the image on the clipboard after the application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
