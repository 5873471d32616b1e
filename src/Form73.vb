' Builds a printable worksheet image from question data copied out of Form71 and shows it in
' PictureBox1. Form73_Load picks a regular or bold font set, clears the page bitmap, draws a
' header and items on the upper half and an answer copy 1040 pixels lower, and places every text
' by calling gyou2. gyou2 reads a one-character markup for fractions, radicals, small digits and
' tall brackets, advancing a pixel cursor and wrapping by width. Button1 prints the finished image
' on one page, and clicking the picture copies it to the clipboard. Load must run first, because
' it sets the fonts gyou2 uses and the image the other handlers read.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Media
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
''' <summary>
''' The drawing routines gyou2, gyou23, kakko and gkakko take only coordinates, text and a size, and
''' draw through the form-level g or g3 fields, reading the font roles that Form73_Load stores in
''' fonttype1 to fonttype4; their output stays in img and img3 between calls.
''' </summary>
Public Class Form73
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page bitmap is 1310 pixels wide and 1940 high. Form73_Load fills it white and draws
    ''' through g: the question sheet from y = 0 and its answer copy from y = 1040. This same object
    ''' becomes PictureBox1.Image, which the print and clipboard handlers read, so anything drawn on
    ''' g after Load also reaches the printout and the copy.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A smaller 300 by 600 surface that kakko and gyou23 draw on through g3. GDI+ clips anything
    ''' placed outside a bitmap's bounds, so text drawn here past 300 pixels across is cut off.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    '以降お約束の部分
    Dim fntcm As New Font("Times New Roman", 23)
    ''' <summary>
    ''' Font pool. The Japanese-capable faces carry Japanese text and digits, and the Times New
    ''' Roman faces carry Latin letters. Form73_Load copies one of two matching sets into fonttype1
    ''' to fonttype4: regular (fnt, fntt, fntcc, fntTaitol1) or bold (fntb, fnttb, fntccb,
    ''' fntTaitol2). The drawing routines also use fnti, fntt, fntcc, fnt and fntc directly,
    ''' whatever that choice is.
    ''' </summary>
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
    ''' pen1b draws every fraction bar, radical overline and ¢ arc in gyou2 and gyou23, plus the
    ''' name box and the mode-4 rules in Form73_Load. pen2b draws the thicker rule lines of the
    ''' mode-3 answer layout.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1) '細線
    Dim npen As New Pen(Color.Black, 1) '細線
    Dim pen1r As New Pen(Color.Red, 1) '細線
    '000.29追加
    Dim rnd As New Random() '乱数設定
    ''' <summary>
    ''' These hold copies of Form71's question data, filled for indices 0 to 100 in Form73_Load.
    ''' moniti(1) picks the layout mode, and moniti(10) = 3 lengthens the mode-4 rules. mondai(0) is
    ''' the heading and mondai(1) to mondai(6) are the six items. monkotas(1..6) hold per-item
    ''' answer text. monstkota holds extra answer lines, read at ixm, ixm + 10 and ixm + 20 in mode
    ''' 1 and at ixm + 40 to ixm + 80 in mode 3.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Font roles read by gyou2 and gyou23: fonttype1 for ordinary characters, brackets and radical
    ''' signs; fonttype2 for the small raised or lowered digits; fonttype3 for lower-case letters;
    ''' fonttype4 for the page titles. They stay Nothing until Form73_Load assigns them, so no
    ''' drawing routine may run before Load.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes stTarget would take in Shift_JIS, where half-width characters take one byte
    ''' and full-width characters take two. gyou2 and gyou23 compare this with the character count
    ''' to tell the widths apart. For "A" both values are 1, while for "あ" LenB gives 2 against a
    ''' length of 1.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or all of stTarget when iLength is larger than its
    ''' length. For example, sRight("abcdef", 2) gives "ef" and sRight("ab", 5) gives "ab". A
    ''' negative iLength pushes the start index past the end, so Substring throws
    ''' ArgumentOutOfRangeException, and a Nothing stTarget fails at .Length.
    ''' </summary>
    Public Shared Function sRight( _
ByVal stTarget As String, _
ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        End If

        Return stTarget.Substring( _
             stTarget.Length - iLength)

    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger than its
    ''' length. For example, sLeft("abcdef", 2) gives "ab" and sLeft("ab", 5) gives "ab". A negative
    ''' iLength makes Substring throw ArgumentOutOfRangeException, and a Nothing stTarget fails at
    ''' .Length.
    ''' </summary>
    Public Shared Function sLeft( _
        ByVal stTarget As String, _
        ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        End If

        Return stTarget.Substring(0, iLength)

    End Function
    ''' <summary>
    ''' Prints the sheet currently shown in PictureBox1. pd_PrintPage, attached below as the
    ''' PrintPage handler, stretches that image into the page's margin rectangle and reports no
    ''' further pages. The whole 1310 by 1940 sheet is therefore scaled onto a single page, filling
    ''' the margin area whatever its aspect ratio.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim docToPrint As New System.Drawing.Printing.PrintDocument

        '印刷するドキュメントのPrintPageイベントハンドラを追加
        AddHandler docToPrint.PrintPage, AddressOf pd_PrintPage

        'PrintDialogオブジェクトの作成
        Dim pdlg As New PrintDialog()
        ' The print dialog and the page-setup dialog share the one PrintDocument, so printer and
        ' page choices made in either one apply to the same Print call.
        pdlg.Document = docToPrint

        'PageSetupDialogオブジェクトの作成
        Dim psdlg As New PageSetupDialog()
        psdlg.Document = docToPrint
        ' PageSettings margins are counted in hundredths of an inch, and EnableMetric lets the
        ' dialog convert them to and from millimetres when it shows metric units. Because
        ' psdlg.Document is set first, the margins set below go into the document's page settings,
        ' and pd_PrintPage later receives them as MarginBounds.
        psdlg.EnableMetric = True
        '上、下、右、左の余白を1.5インチ（3.81cm）に設定する
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        'ダイアログを表示する
        If pdlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Both dialogs must return OK, the print dialog first and the page setup second.
            ' Cancelling either one skips printing entirely.
            If psdlg.ShowDialog() = DialogResult.OK Then
                'OKボタンがクリックされた時は、印刷を実行する
                docToPrint.Print()
            End If
        End If
        ' Disposal runs on every path, whether or not Print was called.
        psdlg.Dispose()
        pdlg.Dispose()
        docToPrint.Dispose()
    End Sub
    '印刷が実行されるとき
    Private Sub pd_PrintPage(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '印刷する領域を決定
        Dim rect As Rectangle = e.MarginBounds

        'ページに描画
        e.Graphics.DrawImage(PictureBox1.Image, rect)

        '全ページ印刷
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a stretched opening brace on g3. The brace is rendered in fntc onto a fresh 30 by 60
    ''' white bitmap, then scaled into a box 30 pixels wide and bai pixels high, whose top-left
    ''' corner sits 10 pixels left of and 13 above (xx, yy). bai = 60 keeps the natural size and bai
    ''' = 120 doubles the height. The white background is copied too, so the whole 30 by bai box is
    ''' painted over.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img6 As New Bitmap(30, 60)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        g6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g6.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height is scaled here. The width stays at the source's 30 pixels, so a larger
        ' bai makes the brace taller without making it wider.
        g3.DrawImage(img6, xx - 10, yy - 13, 30, bai)
        g6.Dispose()
        img6.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as kakko, with the same offsets and white box, but onto the
    ''' page graphics g, so the brace appears in PictureBox1 and in print.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img6 As New Bitmap(30, 60)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        g6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img6, xx - 10, yy - 13, 30, bai)
        g6.Dispose()
        img6.Dispose()
    End Sub
    '改行を行う関数
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '# #以外は1行に縦２種類の長さの式が必要なとき
        '          /  #分数 #分数
        '$～$ #下に小さい文字を表示
        '"～" #消しゴムで消してください と表示
        '& &には個数の文章を入れる。＊でスペースを設定可能
        ' @  @には根号つきのかっこを入れる。√だけ
        '   Â() Âは（） 小さいかっこを入れる
        '   Â[] Âは［］　で中ぐらい
        '   Â{} Âは｛｝　で一番大きいかっこ
        '′  で改行。改行する場合文末に’を入れる
        '^    かっこあり、指数を表す　例　ax^2
        '÷    分数を表す ÷ 　現在未対応
        ' ¢  文字の上に横線を書く
        ' 半角文字は、大文字にする
        Dim i, ii As Integer
        ' Lays out the markup string st on the page through g, starting at (xx, yy) and wrapping
        ' by su. A pixel cursor sl tracks the horizontal offset from xx, and a counter se tracks
        ' half-width units. Each loop pass reads the first character of st, draws that character
        ' or the construct it opens, advances sl and se, tests for a wrap, then removes one
        ' character from the front. A multi-character construct cuts its whole body out in the
        ' same pass and pads st with spaces.
        Dim stt As String
        ' A scratch image for glyphs that must be taller than the font draws them. Brackets are
        ' scaled from its 100 rows to 200 rows on the page, and the ¶ radical to 180 rows, while
        ' the width stays 50 pixels.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim sl As Integer
        ' f lowers plain denominator characters by 4 pixels; it is set by Þ or by a ß or á marker
        ' and stays set until Ý. ff marks an overline left pending by ¶, whose start is kept in
        ' s4. fff marks a pending denominator radical overline in the branch where the numerator
        ' is at least as long. All three start False on each call.
        Dim f = False
        Dim ff = False
        Dim fff = False
        ' ct is the 40-pixel step that moves the baseline down on each wrap.
        Dim ct As Integer
        Dim se, sy, ss As Integer
        '-9=8SS 10=9SS 8=7ES 9=8ES

        ct = 40
        ' Everything is drawn relative to yy + 12. Superscripts, numerators and brackets placed 12
        ' pixels above the baseline therefore start at the caller's yy rather than above it.
        yy = 12 + yy
        sl = 0
        se = 0
        ' The pass count is fixed from the original length. A span construct consumes its whole
        ' body in one pass, so the loop keeps running after the real characters are used up. The
        ' spaces each construct appends keep st from running empty, since Remove(0, 1) on an empty
        ' string throws. Those extra passes draw spaces, which still advance sl and se.
        i = st.Length
        For ix = 1 To i
            Dim s1 As Integer, s2 As Integer, s3 As Integer
            Dim s4 As Integer, s5 As Integer, s6 As Integer, subscript As Integer
            Dim s7 As Integer, s8 As Integer, s9 As Integer, s10 As Integer, s33 As Integer, s66 As Integer
            Dim us As String, x As String, p As String, q As String, r As String, s As String

            ' Þ and Ý only switch f on and off. They draw nothing and do not move the cursor, but
            ' the wrap test at the bottom still runs for their pass.
            If (Strings.Left(st, 1)) = "Þ" Then
                f = True
            Else
                If (Strings.Left(st, 1)) = "Ý" Then
                    f = False
                Else
                    ' Lower-case letters a to z are drawn in the italic Latin face, 4 pixels above
                    ' the baseline. m and w get a 22-pixel advance and all other letters 15, with
                    ' one width unit each.
                    If (Strings.Left(st, 1)) >= "a" And (Strings.Left(st, ix)) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + sl, yy - 6 + 2)
                        If (Strings.Left(st, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                            sl = sl + 22
                        Else
                            sl = sl + 15
                        End If
                        se = se + 1
                    Else
                        '末尾を"$"の後の文字を以降２文字下に表示 
                        If (Strings.Left(st, 1)) = "$" Then
                            ' A $...$ span, traced for "$ab$c". Dropping the opening $ and adding
                            ' three spaces gives "ab$c   ", so sy = 2 and r = "ab". Removing r and
                            ' appending r.Length + 2 spaces leaves "$c" followed by seven spaces,
                            ' and the bottom of the loop removes the closing $. Without a closing
                            ' $, IndexOf returns -1 and Left throws.
                            st = st.Remove(0, 1) + "   "
                            sy = st.IndexOf("$")
                            r = Strings.Left(st, sy)
                            s = ""
                            For ii = 1 To r.Length + 2
                                s = s + " "
                            Next
                            st = st.Remove(0, sy) + s
                            g.DrawString(r, fnti, Brushes.Black, xx + sl + 3, yy)
                            ' The span is drawn in the fixed italic face, and the cursor moves a
                            ' flat 32 pixels per character of r, so "ab" advances 64 pixels. se
                            ' counts one unit per character.
                            sl = sl + r.Length * 32
                            se = se + r.Length
                        Else
                            'Ò 乗下げ＆上上付線
                            If (Strings.Left(st, 1)) = "Ò" Then
                                ' Ò and Ó draw a small 2 or 3 raised 12 pixels, placed after the
                                ' character before it. Each advances 12 pixels and one width unit.
                                g.DrawString("2", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                                sl = sl + 12
                                se = se + 1
                            Else
                                'Ó 乗下げ＆上上付線
                                If (Strings.Left(st, 1)) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                                    sl = sl + 12
                                    se = se + 1
                                Else
                                    'Ò 下付き２を上下に小さく表示
                                    If (Strings.Left(st, 1)) = "~" Then
                                        ' ~ and ¡ draw a small 3 or 4 on the baseline instead of
                                        ' raised, with the same 12-pixel advance and one width
                                        ' unit.
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + sl + 3, yy)
                                        sl = sl + 12
                                        se = se + 1
                                    Else
                                        'Ó 下付き２を上下に小さく表示
                                        If (Strings.Left(st, 1)) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + sl + 3, yy)
                                            sl = sl + 12
                                            se = se + 1
                                        Else
                                            If (Strings.Left(st, 1)) = "Í" Then
                                                '(
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(img4, xx + sl + 5, yy - 12, 50, 200)
                                                sl = sl + 11
                                                se = se + 1
                                            Else
                                                If (Strings.Left(st, 1)) = "Ì" Then
                                                    ')
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img4, xx + sl + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 14 − 5 + 3 = 12 pixels,
                                                    ' one more than the 11 pixels used for opening
                                                    ' brackets.
                                                    sl = sl + 14 - 5 + 3
                                                    se = se + 1
                                                Else
                                                    If (Strings.Left(st, 1)) = "Ú" Then
                                                        '{
                                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                        g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img4, xx + sl + 5, yy - 12, 50, 200)
                                                        sl = sl + 11
                                                        se = se + 1
                                                    Else
                                                        If (Strings.Left(st, 1)) = "Ù" Then
                                                            '}
                                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                                                            g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img4, xx + sl + 3, yy - 12, 50, 200)
                                                            sl = sl + 14 - 5 + 3
                                                            se = se + 1
                                                        Else
                                                            If (Strings.Left(st, 1)) = "&" Then
                                                                ' An &...& span draws a radical sign with its body
                                                                ' under an overline. The body is cut out of st
                                                                ' exactly as for $, so it also needs a closing &, or
                                                                ' Left throws on the -1 index.
                                                                st = st.Remove(0, 1) + "   "
                                                                sy = st.IndexOf("&")
                                                                r = Strings.Left(st, sy)
                                                                s = ""
                                                                For ii = 1 To r.Length + 2
                                                                    s = s + " "
                                                                Next
                                                                st = st.Remove(0, sy) + s
                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + sl + 3, yy)
                                                                ' s6 records where the overline begins, 22 pixels
                                                                ' past the cursor position before the sign. The sign
                                                                ' itself moves the cursor only 19 pixels, so the
                                                                ' overline starts 3 pixels into the first body
                                                                ' character.
                                                                s6 = sl + 22
                                                                sl = sl + 19
                                                                se = se + 1
                                                                us = r
                                                                ' Each body character is taken from us, which loses
                                                                ' its first character on every pass. Letters use the
                                                                ' italic face, 3 pixels above the baseline. ^, ~ and
                                                                ' ¡ become a small 2, 3 or 4 in the fixed small
                                                                ' face. Everything else uses fonttype1, 1 pixel
                                                                ' below the baseline. Advances are 18 for letters,
                                                                ' 10 for the small digits, and 15 or 23 for the
                                                                ' rest.
                                                                For i2 = 1 To r.Length
                                                                    If (Strings.Left(us, 1)) >= "a" And (Strings.Left(us, ix)) < "{" Then
                                                                        g.DrawString(Strings.Left(us, 1), fonttype3, Brushes.Black, xx + sl, yy - 6 + 3)
                                                                        If (Strings.Left(us, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                                                                            sl = sl + 18
                                                                        Else
                                                                            sl = sl + 18
                                                                        End If
                                                                        se = se + 1
                                                                    Else
                                                                        'Ò 乗下げ＆上上付線
                                                                        If (Strings.Left(us, 1)) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + sl + 4, yy)
                                                                            sl = sl + 10
                                                                            se = se + 1
                                                                        Else
                                                                            'Ó 乗下げ＆上上付線
                                                                            If (Strings.Left(us, 1)) = "~" Then
                                                                                g.DrawString("3", fntt, Brushes.Black, xx + sl + 4, yy)
                                                                                sl = sl + 10
                                                                                se = se + 1
                                                                            Else
                                                                                'Ò 下付き２を上下に小さく表示
                                                                                If (Strings.Left(us, 1)) = "¡" Then
                                                                                    g.DrawString("4", fntt, Brushes.Black, xx + sl + 4, yy)
                                                                                    sl = sl + 10
                                                                                    se = se + 1
                                                                                Else
                                                                                    ' This range runs from the apostrophe up to, but not
                                                                                    ' including, the colon. It covers the digits and ( )
                                                                                    ' * + , - . / and these characters take 15 pixels;
                                                                                    ' any other character takes 23.
                                                                                    If (Strings.Left(us, 1)) >= "'" And (Strings.Left(us, 1)) < ":" Then

                                                                                        g.DrawString(Strings.Left(us, 1), fonttype1, Brushes.Black, xx + sl, yy - 6 + 7)
                                                                                        sl = sl + 15
                                                                                        se = se + 1
                                                                                    Else
                                                                                        g.DrawString(Strings.Left(us, 1), fonttype1, Brushes.Black, xx + sl, yy - 6 + 7)
                                                                                        sl = sl + 23
                                                                                        se = se + 1
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    us = us.Remove(0, 1)
                                                                Next
                                                                ' The overline is drawn at yy + 1. For "&x&"
                                                                ' starting from sl = 0: the sign sets s6 = 22 and
                                                                ' moves the cursor to 19, the x moves it to 37, and
                                                                ' the line runs from xx + 22 to xx + 42, 5 pixels
                                                                ' past the cursor.
                                                                g.DrawLine(pen1b, xx + s6, yy + 1, xx + sl + 5, yy + 1)

                                                            Else

                                                                '変数"@"を消しゴムで消してくださいと表示
                                                                If (Strings.Left(st, 1)) = "@" Then
                                                                    ' An @...@ span draws its body unchanged in
                                                                    ' fonttype1 and moves the cursor a flat 16 pixels
                                                                    ' per character. The body is extracted the same way
                                                                    ' as for $ and needs the closing @.
                                                                    st = st.Remove(0, 1) + "   "
                                                                    sy = st.IndexOf("@")
                                                                    r = Strings.Left(st, sy)
                                                                    s = ""
                                                                    For ii = 1 To r.Length + 2
                                                                        s = s + " "
                                                                    Next
                                                                    st = st.Remove(0, sy) + s
                                                                    g.DrawString(r, fonttype1, Brushes.Black, xx + sl + 3, yy)
                                                                    sl = sl + r.Length * 16
                                                                    se = se + r.Length
                                                                Else
                                                                    '変数"¢"を文字の上に横線を書く ¢AB¢と囲う
                                                                    If (Strings.Left(st, 1)) = "¢" Then
                                                                        ' A ¢...¢ span draws its body and then an arc above
                                                                        ' it. It uses the same extraction and the same
                                                                        ' closing-marker rule as $.
                                                                        st = st.Remove(0, 1) + "   "
                                                                        sy = st.IndexOf("¢")
                                                                        r = Strings.Left(st, sy)
                                                                        s = ""
                                                                        For ii = 1 To r.Length + 2
                                                                            s = s + " "
                                                                        Next
                                                                        st = st.Remove(0, sy) + s
                                                                        g.DrawString(r, fonttype1, Brushes.Black, xx + sl + 3, yy)
                                                                        If r.Length = 2 Then
                                                                            ' GDI+ measures arc angles clockwise from the
                                                                            ' positive x axis, so starting at 185 degrees and
                                                                            ' sweeping 170 traces the upper edge of a
                                                                            ' 10-pixel-high ellipse: a shallow cap over the
                                                                            ' text. The cap is 24 pixels wide for a
                                                                            ' two-character body and 36 for any other length.
                                                                            g.DrawArc(pen1b, xx + sl + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + sl + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        sl = sl + r.Length * 16
                                                                        se = se + r.Length
                                                                    Else

                                                                        '＋－を表す
                                                                        If (Strings.Left(st, 1)) = "Æ" Then
                                                                            ' Æ draws + 2 pixels up and - 8 pixels down at the
                                                                            ' same x, stacking them into a plus-minus sign that
                                                                            ' advances 17 pixels.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + sl + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + sl + 3, yy + 8)
                                                                            sl = sl + 17
                                                                            se = se + 1
                                                                        Else
                                                                            '変数"^"を上付き"2"にする
                                                                            If (Strings.Left(st, 1)) = "^" Then
                                                                                ' ^ outside a span draws a small 2 on the baseline,
                                                                                ' not raised, and advances 12 pixels.
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + sl + 3, yy)
                                                                                sl = sl + 12
                                                                                se = se + 1
                                                                            Else
                                                                                'Ò 乗下げ＆上上付線
                                                                                If (Strings.Left(st, 1)) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                                                                                    sl = sl + 12
                                                                                    se = se + 1
                                                                                Else
                                                                                    'Ó 乗下げ＆上上付線
                                                                                    If (Strings.Left(st, 1)) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                                                                                        sl = sl + 12
                                                                                        se = se + 1

                                                                                    Else

                                                                                        '変数"¶"を文字の上に根号を書く ¶A¶と囲う
                                                                                        If (Strings.Left(st, 1)) = "¶" Then
                                                                                            ' ¶ fully clears the scratch image, draws a radical
                                                                                            ' sign in it, and stretches it to 180 rows on the
                                                                                            ' page, so the sign reaches well below the following
                                                                                            ' character.
                                                                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                                            g4.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                                                                                            g.DrawImage(img4, xx + sl + 5, yy - 12, 50, 180)
                                                                                            ' Blanks a 15 by 20 area on the page at the top of
                                                                                            ' the stretched sign, starting 12 pixels in from the
                                                                                            ' sign image's left edge.
                                                                                            g.FillRectangle(Brushes.White, xx + sl + 17, yy - 12, 15, 20)
                                                                                            sl = sl + 13
                                                                                            se = se + 1
                                                                                            ' No closing marker is read. ff together with s4
                                                                                            ' (the new cursor + 3) leaves an overline pending,
                                                                                            ' drawn after the next character or fraction handled
                                                                                            ' in the #-or-plain branch. For "¶5" from sl = 0:
                                                                                            ' the sign moves sl to 13 so s4 = xx + 16, the 5
                                                                                            ' moves sl to 27, and the line runs from xx + 16 to
                                                                                            ' xx + 27 at yy − 12.
                                                                                            ff = True
                                                                                            s4 = xx + sl + 3
                                                                                        Else
                                                                                            '変数"#"分数
                                                                                            If (Strings.Left(st, 1)) = "#" Then
                                                                                                ' A #p/q# fraction, traced for "#12/5#x". Dropping #
                                                                                                ' and padding gives "12/5#x" plus spaces, so sy = 2
                                                                                                ' and p = "12". Removing through the slash leaves
                                                                                                ' "5#x…", so sy = 1 and q = "5". Removing q leaves
                                                                                                ' "#x…", and the loop bottom drops that closing #.
                                                                                                ' The first / and the next # ahead are used; if
                                                                                                ' either is missing, Left throws.
                                                                                                st = st.Remove(0, 1) + "  "
                                                                                                sy = st.IndexOf("/")
                                                                                                p = Strings.Left(st, sy)
                                                                                                st = st.Remove(0, sy + 1) + "                   　  "
                                                                                                sy = st.IndexOf("#")
                                                                                                q = Strings.Left(st, sy)
                                                                                                st = st.Remove(0, sy) + "                    　 "
                                                                                                ' Two pixels of lead-in, then one of three layouts.
                                                                                                ' A numerator of "0" prints a lone 0 whatever q is.
                                                                                                ' A denominator of "1" prints p inline at 15 pixels
                                                                                                ' per character. Anything else is stacked over a
                                                                                                ' bar.
                                                                                                sl = sl + 2
                                                                                                If p = "0" Then '分子が０の場合
                                                                                                    g.DrawString("0", fonttype1, Brushes.Black, xx + sl, yy)
                                                                                                    sl = sl + 15
                                                                                                    se = se + 1
                                                                                                Else
                                                                                                    If q = "1" Then '分母が１の場合
                                                                                                        g.DrawString(p, fonttype1, Brushes.Black, xx + sl, yy)
                                                                                                        sl = sl + p.Length * 15
                                                                                                        se = se + p.ToString.Length
                                                                                                    Else '分母と分子両方がある場合　2四角

                                                                                                        ' Denominator longer than numerator. The numerator
                                                                                                        ' is centred by s1 = 7 pixels per character of
                                                                                                        ' difference and sits 12 pixels above the baseline.
                                                                                                        ' The denominator is laid at a fixed 15-pixel pitch
                                                                                                        ' 11 pixels below it. s33 is the numerator's running
                                                                                                        ' x; s2 and s66 become 6 and 2 once a radical is
                                                                                                        ' seen.
                                                                                                        If p.ToString.Length < q.ToString.Length Then
                                                                                                            '分子の根号と指数の処理      分母 < 分子
                                                                                                            s1 = (q.ToString.Length - p.ToString.Length) * 7
                                                                                                            s33 = xx + sl + 5
                                                                                                            s2 = 0
                                                                                                            s3 = 0
                                                                                                            s5 = 0
                                                                                                            s66 = 0
                                                                                                            s7 = 0
                                                                                                            For mx = 0 To p.Length - 1
                                                                                                                ' A √ in the numerator sets s8 to the x just after
                                                                                                                ' the sign and s9 to the number of characters from
                                                                                                                ' the first √ in p to its end. Together they set the
                                                                                                                ' overline length drawn after the loop.
                                                                                                                If p.Substring(mx, 1) = "√" Then
                                                                                                                    '分子の根号
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, s33 + s1, yy - 12)
                                                                                                                    s3 = s33 + 15 + 5
                                                                                                                    s33 = s33 + 15 + 2
                                                                                                                    s2 = 6
                                                                                                                    s66 = 2
                                                                                                                    s8 = s33
                                                                                                                    s9 = p.Length - p.IndexOf("√")
                                                                                                                Else
                                                                                                                    If p.Substring(mx, 1) = "Æ" Then
                                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, s33 + s1, yy - 14)
                                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, s33 + s1, yy - 4)
                                                                                                                        s33 = s33 + 14
                                                                                                                    Else
                                                                                                                        If p.Substring(mx, 1) = "^" Then
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, s33 + s1 + 4, yy - 12)
                                                                                                                            s33 = s33 + 10
                                                                                                                        Else
                                                                                                                            'Ò 下付き２を上下に小さく表示
                                                                                                                            If p.Substring(mx, 1) = "~" Then
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, s33 + s1 + 4, yy - 12)
                                                                                                                                s33 = s33 + 10
                                                                                                                            Else
                                                                                                                                ' Letters use the italic face, 3 pixels higher than
                                                                                                                                ' the other numerator characters. Ordinary
                                                                                                                                ' characters advance 14, the small 2 and 3 advance
                                                                                                                                ' 10, and ± advances 14.
                                                                                                                                If p.Substring(mx, 1) >= "a" And p.Substring(mx, 1) <= "z" Then
                                                                                                                                    g.DrawString(p.Substring(mx, 1), fonttype3, Brushes.Black, s33 + s1, yy - 12 - 5 + 2)
                                                                                                                                Else
                                                                                                                                    g.DrawString(p.Substring(mx, 1), fonttype1, Brushes.Black, s33 + s1, yy - 12)
                                                                                                                                End If
                                                                                                                                s33 = s33 + 14
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If s2 = 6 Then '+−
                                                                                                                    If p.Substring(mx, 1) = "+" Or p.Substring(mx, 1) = "-" Then
                                                                                                                        s7 = s33 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' Overline for a numerator radical, traced for p =
                                                                                                            ' "√3" over q = "123". Here s1 = 7, and s33 starts
                                                                                                            ' at x0 = xx + sl + 5 and becomes x0 + 17 after the
                                                                                                            ' sign, so s8 = x0 + 17 and s9 = 2. The line runs
                                                                                                            ' from x0 + 24 to x0 + 24 + 30 − 7 = x0 + 47, 11
                                                                                                            ' pixels above the baseline.
                                                                                                            If p.IndexOf("√") >= 0 Then
                                                                                                                g.DrawLine(pen1b, s8 + s1, yy - 11, s8 + s1 + 15 * s9 - 7, yy - 11)
                                                                                                            End If
                                                                                                            ' Denominator characters sit at xx + sl + 5 + 15 ×
                                                                                                            ' index. Letters are raised 3 pixels, ^ and ~ become
                                                                                                            ' a small 2 or 3 placed 2 pixels lower, and a plain
                                                                                                            ' √ is drawn 4 pixels lower, with s6 marking where
                                                                                                            ' its overline begins.
                                                                                                            For mm = 0 To q.Length - 1
                                                                                                                '分母を根号付きのとき
                                                                                                                If q.Substring(mm, 1) = "√" Then
                                                                                                                    g.DrawString(q.Substring(mm, 1), fonttype1, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 8)
                                                                                                                    ' s6 = the sign's x + 22. Only the last plain √ in q
                                                                                                                    ' keeps its value, because each one overwrites it.
                                                                                                                    s6 = xx + sl + 5 + 15 * mm + 22
                                                                                                                Else
                                                                                                                    '分母に変更があるとき
                                                                                                                    If q.Substring(mm, 1) >= "a" And q.Substring(mm, 1) <= "z" Then
                                                                                                                        g.DrawString(q.Substring(mm, 1), fonttype3, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 12 - 5 + 2)
                                                                                                                    Else
                                                                                                                        If q.Substring(mm, 1) = "^" Then
                                                                                                                            '上乗
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 12 + 2)
                                                                                                                        Else
                                                                                                                            If q.Substring(mm, 1) = "~" Then
                                                                                                                                '上小
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 12 + 2)
                                                                                                                            Else
                                                                                                                                If q.Substring(mm, 1) = "ß" Then
                                                                                                                                    '分母を根号付きのとき
                                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 8)
                                                                                                                                    f = True
                                                                                                                                    g.DrawLine(pen1b, xx + sl + 15 + 15 * (mm + 1), 25 + yy - 9, xx + sl + 15 + 15 * (mm + 1) + 10, 25 + yy - 9)
                                                                                                                                Else
                                                                                                                                    If q.Substring(mm, 1) = "á" Then
                                                                                                                                        '分母を根号付きのとき
                                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 8)
                                                                                                                                        f = True
                                                                                                                                        g.DrawLine(pen1b, xx + sl + 15 + 15 * (mm + 1), 25 + yy - 9, xx + sl + 15 + 15 * (mm + 1) + 25, 25 + yy - 9)
                                                                                                                                    Else
                                                                                                                                        ' With f False a plain denominator character sits 11
                                                                                                                                        ' pixels below the baseline; with f True it sits 15
                                                                                                                                        ' pixels below, level with the radical signs.
                                                                                                                                        If f = False Then
                                                                                                                                            g.DrawString(q.Substring(mm, 1), fonttype1, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 12)
                                                                                                                                        Else
                                                                                                                                            g.DrawString(q.Substring(mm, 1), fonttype1, Brushes.Black, xx + sl + 5 + 15 * mm, 23 + yy - 8)
                                                                                                                                        End If
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next

                                                                                                            ' The bar length comes from the denominator: s10 =
                                                                                                            ' 13 pixels per character + 5. For p = "1", q =
                                                                                                            ' "12": s1 = 7 puts the 1 at xx + sl + 12, s10 = 31,
                                                                                                            ' and the bar runs from xx + sl + 5 to xx + sl + 49
                                                                                                            ' at yy + 13.
                                                                                                            s10 = q.ToString.Length * 13 + 5
                                                                                                            '分子用****分母用************
                                                                                                            If q.IndexOf("√") >= 0 Then
                                                                                                                ' A denominator radical's overline runs from s6 at
                                                                                                                ' yy + 16, 3 pixels below the bar, and stops 5
                                                                                                                ' pixels short of the bar's right end.
                                                                                                                g.DrawLine(pen1b, s6, 25 + yy - 9, xx + sl + s10 + 13, 25 + yy - 9)
                                                                                                            End If
                                                                                                            g.DrawLine(pen1b, xx + sl + 5, 25 + yy - 12, xx + sl + s10 + 13 + 5, 25 + yy - 12)
                                                                                                            ' The cursor moves s10 + 17 pixels, 48 in the
                                                                                                            ' example above, one pixel short of the bar's end.
                                                                                                            ' se grows by the denominator length + 1, so "12"
                                                                                                            ' adds 3 units.
                                                                                                            sl = sl + s10 + 7 + 5 + 5
                                                                                                            se = se + q.ToString.Length + 1
                                                                                                        Else
                                                                                                            'p,q分子分母 p>qの時
                                                                                                            '2四角,根号あり
                                                                                                            s1 = (p.ToString.Length - q.ToString.Length) * 7
                                                                                                            s33 = xx + sl + 5
                                                                                                            s2 = 0
                                                                                                            s3 = 0
                                                                                                            s5 = 0
                                                                                                            s66 = 0
                                                                                                            s7 = 0
                                                                                                            For mx = 0 To p.Length - 1
                                                                                                                If p.Substring(mx, 1) = "√" Then
                                                                                                                    '分子の根号
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, s33, yy - 12)
                                                                                                                    s3 = s33 + 15 + 5
                                                                                                                    s33 = s33 + 15 + 2
                                                                                                                    s2 = 6
                                                                                                                    s66 = 2
                                                                                                                Else
                                                                                                                    If p.Substring(mx, 1) = "Æ" Then
                                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, s33, yy - 14)
                                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, s33, yy - 4)
                                                                                                                        s33 = s33 + 14
                                                                                                                    Else
                                                                                                                        If p.Substring(mx, 1) = "^" Then
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, s33 + 4, yy - 12)
                                                                                                                            s33 = s33 + 10
                                                                                                                        Else
                                                                                                                            'Ò 下付き２を上下に小さく表示
                                                                                                                            If p.Substring(mx, 1) = "~" Then
                                                                                                                                g.DrawString("3", fonttype2, Brushes.Black, s33 + 4, yy - 12)
                                                                                                                                s33 = s33 + 10
                                                                                                                            Else
                                                                                                                                If p.Substring(mx, 1) >= "a" And p.Substring(mx, 1) <= "z" Then
                                                                                                                                    g.DrawString(p.Substring(mx, 1), fonttype3, Brushes.Black, s33, yy - 12 - 5)
                                                                                                                                Else
                                                                                                                                    g.DrawString(p.Substring(mx, 1), fonttype1, Brushes.Black, s33, yy - 12)
                                                                                                                                End If
                                                                                                                                s33 = s33 + 14
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' Once a radical has been seen, each + or - records
                                                                                                                ' s7 as 5 pixels past that sign's left edge. The
                                                                                                                ' last such sign therefore marks where the radical's
                                                                                                                ' overline stops.
                                                                                                                If s2 = 6 Then '+−
                                                                                                                    If p.Substring(mx, 1) = "+" Or p.Substring(mx, 1) = "-" Then
                                                                                                                        s7 = s33 + 5 - 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                            Next
                                                                                                            ' Overline for a numerator radical, traced for p =
                                                                                                            ' "√3+1" from x0 = xx + sl + 5. The sign sets s3 =
                                                                                                            ' x0 + 20 and s33 = x0 + 17, the 3 takes s33 to x0 +
                                                                                                            ' 31, the + takes it to x0 + 45 with s7 = x0 + 36,
                                                                                                            ' and the 1 takes it to x0 + 59. So s5 = x0 + 64,
                                                                                                            ' and the line covers x0 + 20 to x0 + 36, the
                                                                                                            ' radicand only. Without a later sign, the line runs
                                                                                                            ' to s5.
                                                                                                            If s2 = 6 Then
                                                                                                                s5 = s33 + 5
                                                                                                                If s5 > s7 And s7 > 0 Then
                                                                                                                    g.DrawLine(pen1b, s3, yy - 11, s7, yy - 11)
                                                                                                                Else
                                                                                                                    g.DrawLine(pen1b, s3, yy - 11, s5, yy - 11)
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' The denominator's x adds s1 for centring and s66,
                                                                                                            ' which shifts it 2 pixels right when the numerator
                                                                                                            ' has a radical. The marker handling matches the
                                                                                                            ' other branch, except that a plain √ sets fff so
                                                                                                            ' its overline is drawn once after the loop.
                                                                                                            For mm2 = 0 To q.Length - 1
                                                                                                                '分母を根号付きのとき
                                                                                                                If q.Substring(mm2, 1) = "√" Then
                                                                                                                    g.DrawString(q.Substring(mm2, 1), fonttype1, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 8)
                                                                                                                    s6 = xx + sl + 5 + s1 + s66 + 15 * mm2 + 22
                                                                                                                    fff = True
                                                                                                                Else
                                                                                                                    '分母に変更があるとき
                                                                                                                    If q.Substring(mm2, 1) >= "a" And q.Substring(mm2, 1) <= "z" Then
                                                                                                                        g.DrawString(q.Substring(mm2, 1), fonttype3, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 12 - 5 + 2)
                                                                                                                    Else
                                                                                                                        If q.Substring(mm2, 1) = "^" Then
                                                                                                                            '上乗
                                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 12 + 2)
                                                                                                                        ElseIf q.Substring(mm2, 1) = "~" Then
                                                                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 12 + 2)
                                                                                                                        Else
                                                                                                                            If q.Substring(mm2, 1) = "ß" Then
                                                                                                                                '分母を根号付きのとき
                                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 8)
                                                                                                                                f = True
                                                                                                                                g.DrawLine(pen1b, xx + sl + 15 + s1 + s66 + 15 * (mm2 + 1), 25 + yy - 9, xx + sl + 15 + s1 + s66 + 15 * (mm2 + 1) + 10, 25 + yy - 9)
                                                                                                                            Else
                                                                                                                                If q.Substring(mm2, 1) = "á" Then
                                                                                                                                    '分母を根号付きのとき
                                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 8)
                                                                                                                                    f = True
                                                                                                                                    g.DrawLine(pen1b, xx + sl + 15 + s1 + s66 + 15 * (mm2 + 1), 25 + yy - 9, xx + sl + 15 + s1 + s66 + 15 * (mm2 + 1) + 25, 25 + yy - 9)
                                                                                                                                Else
                                                                                                                                    If f = False Then
                                                                                                                                        g.DrawString(q.Substring(mm2, 1), fonttype1, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 12)
                                                                                                                                    Else
                                                                                                                                        g.DrawString(q.Substring(mm2, 1), fonttype1, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mm2, 23 + yy - 8)
                                                                                                                                    End If
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            s10 = p.ToString.Length * 14 + 5
                                                                                                            '分子用****分母用************
                                                                                                            If fff = True Then
                                                                                                                ' The denominator radical's overline is a fixed 8
                                                                                                                ' pixels per denominator character from s6, 3 pixels
                                                                                                                ' below the bar. Clearing fff keeps a later fraction
                                                                                                                ' from redrawing it.
                                                                                                                g.DrawLine(pen1b, s6, 25 + yy - 9, s6 + q.Length * 8, 25 + yy - 9)
                                                                                                                fff = False
                                                                                                            End If
                                                                                                            ' The bar runs from xx + sl + 5 to s10 + 7 + s2 past
                                                                                                            ' sl, with s10 = 14 pixels per numerator character +
                                                                                                            ' 5, and s2 adds 6 pixels when the numerator has a
                                                                                                            ' radical. For p = "12", q = "3": s1 = 7 places the
                                                                                                            ' 3 at xx + sl + 12, s10 = 33, and the bar ends at
                                                                                                            ' xx + sl + 40.
                                                                                                            g.DrawLine(pen1b, xx + sl + 5, 25 + yy - 12, xx + sl + s10 + 7 + s2, 25 + yy - 12)
                                                                                                            ' The + 5 − 5 cancel, so the cursor lands exactly on
                                                                                                            ' the bar's right end, 40 pixels on in the example
                                                                                                            ' above. se grows by the numerator length + 1.
                                                                                                            sl = sl + s10 + 7 + 5 + s2 - 5
                                                                                                            se = se + p.ToString.Length + 1
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                                '分数処理終わり

                                                                                            Else
                                                                                                '通常文字
                                                                                                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + sl, yy)
                                                                                                ' Plain characters: a half-width character (one
                                                                                                ' Shift_JIS byte, see LenB) advances 14 pixels and
                                                                                                ' one unit, and a full-width one advances 28 pixels
                                                                                                ' and two units. se therefore counts half-width
                                                                                                ' units, which the wrap test compares with su × 2.
                                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                    '半角文字の時
                                                                                                    sl = sl + 14
                                                                                                    se = se + 1
                                                                                                Else
                                                                                                    ' The degree sign is double-byte in Shift_JIS, so it
                                                                                                    ' counts two width units, but it is narrow on the
                                                                                                    ' page and moves the cursor only 12 pixels.
                                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                                        sl = sl + 12
                                                                                                    Else
                                                                                                        sl = sl + 28
                                                                                                    End If
                                                                                                    se = se + 2
                                                                                                End If

                                                                                            End If
                                                                                            ' Draws the overline left pending by ¶, once the
                                                                                            ' next character or fraction has moved the cursor.
                                                                                            ' It runs from s4 to the cursor's new position, 12
                                                                                            ' pixels above the baseline.
                                                                                            If ff = True Then
                                                                                                g.DrawLine(pen1b, s4, yy - 12, sl + xx, yy - 12)
                                                                                                ff = False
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
            ' Wrap test: su × 2 width units or 27 × su pixels. With su = 20 the limits are 40
            ' units or 540 pixels. Twenty full-width characters (560 pixels) end a line, while
            ' plain half-width characters end one after the 39th, since 39 × 14 = 546 exceeds 540.
            If se >= su * 2 Or sl > 27 * su Then
                ' Keeps a period or comma that follows the wrapping character off the start of the
                ' next line. It is drawn at the end of the current line, and st gains one space to
                ' keep the pass budget. Dropping the current character here lets the removal at
                ' the bottom of the loop take the punctuation too.
                If (Mid(st, 2, 1)) = "。" Or (Mid(st, 2, 1)) = "，" Or (Mid(st, 2, 1)) = "," Or (Mid(st, 2, 1)) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + sl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ss = sl
                se = 0
                yy = yy + ct
                sl = 0
            End If
            ' Drops the character just handled. Span constructs have left their closing marker at
            ' the front so that this removal takes it.
            st = st.Remove(0, 1)
        Next
        ' The scratch image is created per call and released here. The form-level g and img remain
        ' in use.
        g4.Dispose()
        img4.Dispose()
    End Sub
    '×タイプ
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '# #以外は1行に縦２種類の長さの式が必要なとき
        '          /  #分数 #分数
        '$～$ #下に小さい文字を表示
        '"～" #消しゴムで消してください と表示
        '& &には個数の文章を入れる。＊でスペースを設定可能
        ' @  @には根号つきのかっこを入れる。√だけ
        '   Â() Âは（） 小さいかっこを入れる
        '   Â[] Âは［］　で中ぐらい
        '   Â{} Âは｛｝　で一番大きいかっこ
        '′  で改行。改行する場合文末に’を入れる
        '^    かっこあり、指数を表す　例　ax^2
        '÷    分数を表す ÷ 　現在未対応
        ' ¢  文字の上に横線を書く
        ' 半角文字は、大文字にする
        Dim i, ii As Integer
        ' Counterpart of gyou2 that draws through g3. It has the same fixed-count walk,
        ' span handling and wrap test, but no Þ/Ý switch, no ¶ radical and no radical markers in
        ' denominators. The & radical uses the fixed fnt, fntcc and fntt faces instead of the
        ' fonttype set.
        Dim stt As String
        ' Everything here lands on g3, the 300-pixel-wide surface. A line that has not yet reached
        ' the 27 × su pixel wrap limit can still run past the right edge and be clipped.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim sl As Integer
        Dim ct As Integer
        Dim se, sy, ss As Integer
        '-9=8SS 10=9SS 8=7ES 9=8ES
        Dim p As String, q As String
        ct = 40
        yy = 12 + yy
        sl = 0
        se = 0
        i = st.Length
        ' As in gyou2, the loop count is the starting length, so each span construct must find its
        ' closing marker, and the appended spaces keep Remove(0, 1) from meeting an empty string.
        For ix = 1 To i
            Dim s1 As Integer, s2 As Integer, s3 As Integer
            Dim s4 As Integer, s5 As Integer, s6 As Integer, subscript As Integer
            Dim s7 As Integer, s10 As Integer, s33 As Integer, s66 As Integer
            Dim us As String, x As String, r As String, s As String

            ' The letter test checks the first character against an explicit a-to-z range. m and w
            ' advance 22 pixels and other letters 15, drawn 4 pixels above the baseline.
            If (Strings.Left(st, 1)) >= "a" And (Strings.Left(st, 1)) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + sl, yy - 6 + 2)
                If (Strings.Left(st, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                    sl = sl + 22
                Else
                    sl = sl + 15
                End If
                se = se + 1
            Else
                '末尾を"$"の後の文字を以降２文字下に表示 
                If (Strings.Left(st, 1)) = "$" Then
                    ' The $ span is extracted and measured exactly as in gyou2: italic body, 32
                    ' pixels and one unit per character.
                    st = st.Remove(0, 1) + "   "
                    sy = st.IndexOf("$")
                    r = Strings.Left(st, sy)
                    s = ""
                    For ii = 1 To r.Length + 2
                        s = s + " "
                    Next
                    st = st.Remove(0, sy) + s
                    g3.DrawString(r, fnti, Brushes.Black, xx + sl + 3, yy)
                    sl = sl + r.Length * 32
                    se = se + r.Length
                Else
                    'Ò 乗下げ＆上上付線
                    If (Strings.Left(st, 1)) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                        sl = sl + 12
                        se = se + 1
                    Else
                        'Ó 乗下げ＆上上付線
                        If (Strings.Left(st, 1)) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                            sl = sl + 12
                            se = se + 1
                        Else
                            'Ò 下付き２を上下に小さく表示
                            If (Strings.Left(st, 1)) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + sl + 3, yy)
                                sl = sl + 12
                                se = se + 1
                            Else
                                'Ó 下付き２を上下に小さく表示
                                If (Strings.Left(st, 1)) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + sl + 3, yy)
                                    sl = sl + 12
                                    se = se + 1
                                Else
                                    ' The scratch image is refilled white over all 100 rows here,
                                    ' so each bracket paints a full 50 by 200 white block on g3
                                    ' behind its glyph.
                                    If (Strings.Left(st, 1)) = "Í" Then
                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img4, xx + sl + 5, yy - 12, 50, 200)
                                        sl = sl + 11
                                        se = se + 1
                                    Else
                                        If (Strings.Left(st, 1)) = "Ì" Then
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img4, xx + sl + 3, yy - 12, 50, 200)
                                            sl = sl + 14 - 5 + 3
                                            se = se + 1
                                        Else
                                            If (Strings.Left(st, 1)) = "Ú" Then
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img4, xx + sl + 5, yy - 12, 50, 200)
                                                sl = sl + 11
                                                se = se + 1
                                            Else
                                                If (Strings.Left(st, 1)) = "Ù" Then
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img4, xx + sl + 3, yy - 12, 50, 200)
                                                    sl = sl + 14 - 5 + 3
                                                    se = se + 1
                                                Else
                                                    If (Strings.Left(st, 1)) = "&" Then
                                                        st = st.Remove(0, 1) + "   "
                                                        sy = st.IndexOf("&")
                                                        r = Strings.Left(st, sy)
                                                        s = ""
                                                        For ii = 1 To r.Length + 2
                                                            s = s + " "
                                                        Next
                                                        st = st.Remove(0, sy) + s
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + sl + 3, yy)
                                                        sl = sl + 19
                                                        se = se + 1
                                                        us = r
                                                        For i2 = 1 To r.Length
                                                            ' Inside this span, ~ and ¡ have no small-digit
                                                            ' case, so they are drawn as themselves and take the
                                                            ' 23-pixel path.
                                                            If (Strings.Left(us, 1)) >= "a" And (Strings.Left(us, ix)) < "{" Then
                                                                g3.DrawString(Strings.Left(us, 1), fntcc, Brushes.Black, xx + sl, yy - 6 + 3)
                                                                If (Strings.Left(us, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                                                                    sl = sl + 18
                                                                Else
                                                                    sl = sl + 18
                                                                End If
                                                                se = se + 1
                                                            Else
                                                                'Ò 乗下げ＆上上付線
                                                                If (Strings.Left(us, 1)) = "^" Then
                                                                    ' The small 2 for ^ is placed at the cursor itself,
                                                                    ' without the 4-pixel offset gyou2 uses.
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + sl, yy)
                                                                    sl = sl + 10
                                                                    se = se + 1
                                                                Else
                                                                    If (Strings.Left(us, 1)) >= "'" And (Strings.Left(us, 1)) < ":" Then

                                                                        g3.DrawString(Strings.Left(us, 1), fnt, Brushes.Black, xx + sl, yy - 6 + 7)
                                                                        sl = sl + 15
                                                                        se = se + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(us, 1), fnt, Brushes.Black, xx + sl, yy - 6 + 7)
                                                                        sl = sl + 23
                                                                        se = se + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            us = us.Remove(0, 1)
                                                        Next

                                                        ' The overline's start is estimated from the body
                                                        ' length rather than recorded. For "&x&" from sl = 0
                                                        ' the cursor ends at 37, so the line runs from xx +
                                                        ' 37 − 16 + 10 = xx + 31 to xx + 42.
                                                        g3.DrawLine(pen1b, xx + sl - r.Length * 16 + 10, yy + 1, xx + sl + 5, yy + 1)

                                                    Else

                                                        '変数"@"を消しゴムで消してくださいと表示
                                                        If (Strings.Left(st, 1)) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            sy = st.IndexOf("@")
                                                            r = Strings.Left(st, sy)
                                                            s = ""
                                                            For ii = 1 To r.Length + 2
                                                                s = s + " "
                                                            Next
                                                            st = st.Remove(0, sy) + s
                                                            ' @ and ¢ spans draw and advance as in gyou2: 16
                                                            ' pixels and one unit per body character, with the
                                                            ' arc width set by whether the body has two
                                                            ' characters.
                                                            g3.DrawString(r, fonttype1, Brushes.Black, xx + sl + 3, yy)
                                                            sl = sl + r.Length * 16
                                                            se = se + r.Length
                                                        Else
                                                            '変数"¢"を文字の上に横線を書く ¢AB¢と囲う
                                                            If (Strings.Left(st, 1)) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                sy = st.IndexOf("¢")
                                                                r = Strings.Left(st, sy)
                                                                s = ""
                                                                For ii = 1 To r.Length + 2
                                                                    s = s + " "
                                                                Next
                                                                st = st.Remove(0, sy) + s
                                                                g3.DrawString(r, fonttype1, Brushes.Black, xx + sl + 3, yy)
                                                                If r.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + sl + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + sl + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                sl = sl + r.Length * 16
                                                                se = se + r.Length
                                                            Else

                                                                '＋－を表す
                                                                If (Strings.Left(st, 1)) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + sl + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + sl + 3, yy + 8)
                                                                    sl = sl + 17
                                                                    se = se + 1
                                                                Else
                                                                    '変数"^"を上付き"2"にする
                                                                    If (Strings.Left(st, 1)) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + sl + 3, yy)
                                                                        sl = sl + 12
                                                                        se = se + 1
                                                                    Else
                                                                        'Ò 乗下げ＆上上付線
                                                                        If (Strings.Left(st, 1)) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                                                                            sl = sl + 12
                                                                            se = se + 1
                                                                        Else
                                                                            'Ó 乗下げ＆上上付線
                                                                            If (Strings.Left(st, 1)) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + sl + 3, yy - 12)
                                                                                sl = sl + 12
                                                                                se = se + 1
                                                                            Else
                                                                                '変数"#"分数
                                                                                If (Strings.Left(st, 1)) = "#" Then
                                                                                    ' The fraction is parsed exactly as in gyou2, with
                                                                                    ' the first / and the next # after it delimiting p
                                                                                    ' and q, and padding appended after each cut.
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    sy = st.IndexOf("/")
                                                                                    p = Strings.Left(st, sy)
                                                                                    st = st.Remove(0, sy + 1) + "                   　  "
                                                                                    sy = st.IndexOf("#")
                                                                                    q = Strings.Left(st, sy)
                                                                                    st = st.Remove(0, sy) + "                    　 "
                                                                                    sl = sl + 2
                                                                                    If p = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + sl, yy)
                                                                                        sl = sl + 15
                                                                                        se = se + 1
                                                                                    Else
                                                                                        If q = "1" Then '分母が１の場合
                                                                                            g3.DrawString(p, fonttype1, Brushes.Black, xx + sl, yy)
                                                                                            sl = sl + p.Length * 15
                                                                                            se = se + p.ToString.Length
                                                                                        Else '分母と分子両方がある場合　2四角

                                                                                            ' The denominator is longer here. The numerator is
                                                                                            ' centred by s1 and raised 12 pixels, and ~ has no
                                                                                            ' small-digit case in this numerator, so it is drawn
                                                                                            ' as itself with a 14-pixel advance.
                                                                                            If p.ToString.Length < q.ToString.Length Then
                                                                                                '分子の根号と指数の処理
                                                                                                '分母 < 分子
                                                                                                s1 = (q.ToString.Length - p.ToString.Length) * 7
                                                                                                s33 = xx + sl + 5
                                                                                                s2 = 0
                                                                                                s3 = 0
                                                                                                s5 = 0
                                                                                                s66 = 0
                                                                                                s7 = 0
                                                                                                For mx = 0 To p.Length - 1
                                                                                                    If p.Substring(mx, 1) = "√" Then
                                                                                                        '分子の根号
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, s33 + s1, yy - 12)
                                                                                                        s3 = s33 + 15 + 5
                                                                                                        s33 = s33 + 15 + 2
                                                                                                        ' A numerator radical's overline is drawn at once,
                                                                                                        ' from just after the sign for 15 pixels per
                                                                                                        ' remaining character of p, minus 7, and each √
                                                                                                        ' draws its own line. For p = "√3" over "123" it
                                                                                                        ' runs from x0 + 24 to x0 + 47, the same as the
                                                                                                        ' traced gyou2 case.
                                                                                                        g3.DrawLine(pen1b, s33 + s1, yy - 11, s33 + s1 + 15 * (p.Length - mx) - 7, yy - 11)
                                                                                                        s2 = 6
                                                                                                        s66 = 2
                                                                                                    Else
                                                                                                        If p.Substring(mx, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, s33 + s1, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, s33 + s1, yy - 4)
                                                                                                            s33 = s33 + 14
                                                                                                        Else
                                                                                                            If p.Substring(mx, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, s33 + s1 + 4, yy - 12)
                                                                                                                s33 = s33 + 10
                                                                                                            Else
                                                                                                                If p.Substring(mx, 1) >= "a" And p.Substring(mx, 1) <= "z" Then
                                                                                                                    g3.DrawString(p.Substring(mx, 1), fonttype3, Brushes.Black, s33 + s1, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(p.Substring(mx, 1), fonttype1, Brushes.Black, s33 + s1, yy - 12)
                                                                                                                End If
                                                                                                                s33 = s33 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If s2 = 6 Then '+−
                                                                                                        If p.Substring(mx, 1) = "+" Or p.Substring(mx, 1) = "-" Then
                                                                                                            s7 = s33 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' Denominator characters are split only into letters
                                                                                                ' and everything else. ^ and ~ therefore print as
                                                                                                ' themselves too, and every non-letter sits 11
                                                                                                ' pixels below the baseline because this routine has
                                                                                                ' no f shift.
                                                                                                For mx = 0 To q.Length - 1
                                                                                                    '分母に変更があるとき
                                                                                                    If q.Substring(mx, 1) >= "a" And q.Substring(mx, 1) <= "z" Then
                                                                                                        g3.DrawString(q.Substring(mx, 1), fonttype3, Brushes.Black, xx + sl + 5 + 15 * mx, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(q.Substring(mx, 1), fonttype1, Brushes.Black, xx + sl + 5 + 15 * mx, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' s10 = 13 pixels per denominator character + 5. For
                                                                                                ' p = "1", q = "12": s10 = 31, and the bar drawn
                                                                                                ' next spans xx + sl + 5 to xx + sl + 44.
                                                                                                s10 = q.ToString.Length * 13 + 5 '＊１２から１３に変
                                                                                                '分子用****分母用************
                                                                                                g3.DrawLine(pen1b, xx + sl + 5, 25 + yy - 12, xx + sl + s10 + 13, 25 + yy - 12)
                                                                                                ' The cursor moves s10 + 12 pixels, landing 1 pixel
                                                                                                ' short of the bar's end (43 in the example). se
                                                                                                ' grows by the denominator length + 1.
                                                                                                sl = sl + s10 + 7 + 5
                                                                                                se = se + q.ToString.Length + 1
                                                                                            Else
                                                                                                'p,q分子分母 p>qの時 
                                                                                                '2四角,根号あり
                                                                                                s1 = (p.ToString.Length - q.ToString.Length) * 7
                                                                                                s33 = xx + sl + 5
                                                                                                s2 = 0
                                                                                                s3 = 0
                                                                                                s5 = 0
                                                                                                s66 = 0
                                                                                                s7 = 0
                                                                                                For mx = 0 To p.Length - 1
                                                                                                    If p.Substring(mx, 1) = "√" Then
                                                                                                        '分子の根号
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, s33, yy - 12)
                                                                                                        s3 = s33 + 15 + 5
                                                                                                        s33 = s33 + 15 + 2
                                                                                                        s2 = 6
                                                                                                        s66 = 2
                                                                                                    Else
                                                                                                        If p.Substring(mx, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, s33, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, s33, yy - 4)
                                                                                                            s33 = s33 + 14
                                                                                                        Else
                                                                                                            If p.Substring(mx, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, s33 + 4, yy - 12)
                                                                                                                s33 = s33 + 10
                                                                                                            Else
                                                                                                                If p.Substring(mx, 1) >= "a" And p.Substring(mx, 1) <= "z" Then
                                                                                                                    g3.DrawString(p.Substring(mx, 1), fonttype3, Brushes.Black, s33, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(p.Substring(mx, 1), fonttype1, Brushes.Black, s33, yy - 12)
                                                                                                                End If
                                                                                                                s33 = s33 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If s2 = 6 Then '+−
                                                                                                        If p.Substring(mx, 1) = "+" Or p.Substring(mx, 1) = "-" Then
                                                                                                            s7 = s33 + 5 - 14
                                                                                                        End If
                                                                                                    End If

                                                                                                Next
                                                                                                If s2 = 6 Then
                                                                                                    s5 = s33 + 5
                                                                                                    If s5 > s7 And s7 > 0 Then
                                                                                                        g3.DrawLine(pen1b, s3, yy - 11, s7, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, s3, yy - 11, s5, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                For mx = 0 To q.Length - 1
                                                                                                    '分母に変更があるとき
                                                                                                    If q.Substring(mx, 1) >= "a" And q.Substring(mx, 1) <= "z" Then
                                                                                                        g3.DrawString(q.Substring(mx, 1), fonttype3, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mx, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(q.Substring(mx, 1), fonttype1, Brushes.Black, xx + sl + 5 + s1 + s66 + 15 * mx, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                s10 = p.ToString.Length * 14 + 5 '＊１３から１４に修正
                                                                                                '分子用****分母用************
                                                                                                g3.DrawLine(pen1b, xx + sl + 5, 25 + yy - 12, xx + sl + s10 + 7 + s2, 25 + yy - 12)
                                                                                                sl = sl + s10 + 7 + 5 + s2 - 5
                                                                                                se = se + p.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    '分数処理終わり

                                                                                Else
                                                                                    '通常文字
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + sl, yy)
                                                                                    ' Plain-character widths match gyou2: 14 pixels and
                                                                                    ' one unit for half-width, 28 and two units for
                                                                                    ' full-width, and 12 pixels with two units for the
                                                                                    ' degree sign.
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        '半角文字の時
                                                                                        sl = sl + 14
                                                                                        se = se + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            sl = sl + 12
                                                                                        Else
                                                                                            sl = sl + 28
                                                                                        End If
                                                                                        se = se + 2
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
            ' On g3, su = 10 gives a 270-pixel limit, so with xx = 0 a line wraps inside the
            ' 300-pixel width unless its final character runs past the remaining 30 pixels.
            If se >= su * 2 Or sl > 27 * su Then
                If (Mid(st, 2, 1)) = "。" Or (Mid(st, 2, 1)) = "，" Or (Mid(st, 2, 1)) = "," Or (Mid(st, 2, 1)) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + sl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ss = sl
                se = 0
                yy = yy + ct
                sl = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet when the form opens. It depends on Form71 already holding its
    ''' radio-button choices, text boxes and arrays. After copying the data, it draws the headers
    ''' for both halves, then the items for layout mode moniti(1), and finally hands img to
    ''' PictureBox1. Modes other than 1, 3 and 4, after 2 and 22 are folded into 1, leave only the
    ''' headers.
    ''' </summary>
    Private Sub Form73_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 selects the bold set for all four font roles; otherwise the regular faces
        ' are used. This assignment has to come before any gyou2 call below.
        If Form71.RadioButton1.Checked = True Then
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
        Dim ns, ne, nq, nj, nk, ni, nd, nt, aa As String
        Dim na, nb As Integer
        Dim xfg As Integer, xfg2 As Integer

        Dim nn As Integer
        ' Element-wise copy of indices 0 to 100, so each of Form71's four arrays needs at least
        ' 101 elements. Later changes made here, such as remapping moniti(1), do not touch
        ' Form71's values.
        For nn = 0 To 100
            mondai(nn) = Form71.mondai(nn)
            moniti(nn) = Form71.moniti(nn)
            monstkota(nn) = Form71.monstkota(nn)
            monkotas(nn) = Form71.monkotas(nn)
        Next
        ' Clears the whole 1310 by 1940 page to white before anything is drawn, so the shown,
        ' printed and copied image has an opaque white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title: with RadioButton40, a fixed prefix followed by TextBox1's text at (190, 10);
        ' otherwise TextBox2's text alone at (100, 10). Both use the title font.
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form71.TextBox1.Text, fonttype4, Brushes.Black, 10 + 180, 0 + 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 0 + 100, 0 + 10)
        End If
        ' RadioButton3 adds the name line and a 550 by 60 box around it at (740, 30).
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 0 + 800, 0 + 50)
            g.DrawRectangle(pen1b, 0 + 740, 0 + 30, 550, 60)
        End If
        ' xfg = 1040 is the vertical offset of the answer half. xfg2 = 70 is the indent of the
        ' mode-1 answer lines.
        xfg = 1040
        xfg2 = 70
        '多肢選択の処理
        If Form71.RadioButton40.Checked = True Then
            ' The answer-half header is the same title with a fixed suffix, placed 1040 pixels
            ' lower, along with its own name box when RadioButton3 is set.
            g.DrawString("小テスト" + Form71.TextBox1.Text + "解答", fonttype4, Brushes.Black, 10 + 180, 0 + xfg + 10)
        Else
            g.DrawString(Form71.TextBox2.Text + "解答", fonttype4, Brushes.Black, 0 + 100, 0 + xfg + 10)
        End If
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 0 + 800, 0 + xfg + 50)
            g.DrawRectangle(pen1b, 0 + 740, 0 + xfg + 30, 550, 60)
        End If
        ' Modes 2 and 22 are drawn exactly like mode 1.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Mode 1 question half: the heading mondai(0) at y = 90, wrapping at su = 20, then six
        ' items in two columns at 125-pixel steps. Odd items go left at y = 125 × ixm + 25, and
        ' even items go right at x = 650, y = 125 × ixm − 100. Items 1 and 2 share y = 150, items
        ' 3 and 4 y = 400, and items 5 and 6 y = 650. Each item starts with its number in
        ' full-width digits, e.g. (１).
        If moniti(1) = 1 Then
            gyou2(0, 0 + 90, mondai(0), 20)
            For ixm = 1 To 6
                If ixm Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * ixm - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")  " + mondai(ixm), 30)
                Else
                    gyou2(0, 125 * ixm + 125 - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")  " + mondai(ixm), 30)
                End If
            Next
        End If
        ' Mode 1 answer half: the heading and items again, 1040 pixels lower and wrapping at su =
        ' 35. Each item is followed by up to three answer lines, "=" plus monstkota(ixm), (ixm +
        ' 10) or (ixm + 20), at 60, 120 and 180 pixels below the item and indented 70 pixels.
        If moniti(1) = 1 Then
            gyou2(0, 0 + 90 + xfg, mondai(0), 20)
            For ixm = 1 To 6
                If ixm Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * ixm + xfg - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")  " + mondai(ixm), 35)
                    ' VB string comparison treats Nothing as equal to "", so an unset entry is
                    ' skipped just like an empty one.
                    If monstkota(ixm) <> "" Then
                        gyou2(xfg2 + 0 + 650, 125 * ixm + xfg - 100 + 60, "=" + monstkota(ixm), 35)
                    End If
                    If monstkota(ixm + 10) <> "" Then
                        gyou2(xfg2 + 0 + 650, 125 * ixm + xfg - 100 + 120, "=" + monstkota(ixm + 10), 35)
                    End If
                    If monstkota(ixm + 20) <> "" Then
                        gyou2(xfg2 + 0 + 650, 125 * ixm + xfg - 100 + 180, "=" + monstkota(ixm + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * ixm + 125 + xfg - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")  " + mondai(ixm), 35)
                    If monstkota(ixm) <> "" Then
                        gyou2(xfg2, 125 * ixm + 125 + xfg - 100 + 60, "=" + monstkota(ixm), 35)
                    End If
                    If monstkota(ixm + 10) <> "" Then
                        gyou2(xfg2, 125 * ixm + 125 + xfg - 100 + 120, "=" + monstkota(ixm + 10), 35)
                    End If
                    If monstkota(ixm + 20) <> "" Then
                        gyou2(xfg2, 125 * ixm + 125 + xfg - 100 + 180, "=" + monstkota(ixm + 20), 35)
                    End If
                End If
            Next
        End If

        ' The mode 3 question half is laid out exactly like mode 1's.
        If moniti(1) = 3 Then
            gyou2(0, 0 + 90, mondai(0), 20)
            For ixm = 1 To 6
                If ixm Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * ixm - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")  " + mondai(ixm), 30)
                Else
                    gyou2(0, 125 * ixm + 125 - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")  " + mondai(ixm), 30)
                End If
            Next
        End If
        ' Mode 3 answer half, with no heading. Each item sits in its column with its number. From
        ' 300 pixels to its right, monkotas(ixm) and monstkota(ixm + 40) to (ixm + 80) step down
        ' 30 pixels at a time, shifting right as they go. These calls have no emptiness guard, so
        ' every referenced entry must be a string, since a Nothing one fails at st.Length in
        ' gyou2.
        If moniti(1) = 3 Then
            xfg2 = 300
            For ixm = 1 To 6
                If ixm Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * ixm + xfg - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")" + mondai(ixm), 35)
                    gyou2(xfg2 + 0 + 650 + 100, 125 * ixm + xfg - 100, monkotas(ixm), 35)
                    gyou2(xfg2 + 0 + 650 + 43, 125 * ixm + xfg - 100 + 30, monstkota(ixm + 40), 35)
                    gyou2(xfg2 + 0 + 650 + 100, 125 * ixm + xfg - 100 + 60, monstkota(ixm + 50), 35)
                    gyou2(xfg2 + 0 + 650 + 150, 125 * ixm + xfg - 100 + 90, monstkota(ixm + 60), 35)
                    gyou2(xfg2 + 0 + 650 + 150, 125 * ixm + xfg - 100 + 120, monstkota(ixm + 70), 35)
                    gyou2(xfg2 + 0 + 650 + 210, 125 * ixm + xfg - 100 + 150, monstkota(ixm + 80), 35)
                    gyou2(xfg2 + 0 + 650 + 210, 125 * ixm + xfg - 100 + 180, monstkota(ixm + 80), 35)
                    ' Three 2-pixel rules cross the stack at 40, 100 and 160 pixels below the
                    ' item. For item 1 in the left column, the first two span x = 391 to 600 and
                    ' the third starts at 450.
                    g.DrawLine(pen2b, xfg2 + 0 + 650 + 100 - 9, 125 * ixm + xfg - 100 + 40, xfg2 + 0 + 650 + 300, 125 * ixm + xfg - 100 + 40)
                    g.DrawLine(pen2b, xfg2 + 0 + 650 + 100 - 7, 125 * ixm + xfg - 100 + 100, xfg2 + 0 + 650 + 300, 125 * ixm + xfg - 100 + 100)
                    g.DrawLine(pen2b, xfg2 + 0 + 650 + 100 + 50, 125 * ixm + xfg - 100 + 160, xfg2 + 0 + 650 + 300, 125 * ixm + xfg - 100 + 160)
                    ' Finally "=" plus monkotas(ixm) goes 50 pixels below the item near the
                    ' column's left edge, at x = 720 on the right and x = 70 on the left.
                    gyou2(720, 125 * ixm + xfg - 100 + 50, "=" + monkotas(ixm), 35)
                Else
                    gyou2(0, 125 * ixm + 125 + xfg - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")" + mondai(ixm), 35)
                    gyou2(0 + xfg2 + 100, 125 * ixm + 125 + xfg - 100, monkotas(ixm), 35)
                    gyou2(0 + xfg2 + 43, 125 * ixm + 125 + xfg - 100 + 30, monstkota(ixm + 40), 35)
                    gyou2(0 + xfg2 + 100, 125 * ixm + 125 + xfg - 100 + 60, monstkota(ixm + 50), 35)
                    gyou2(0 + xfg2 + 150, 125 * ixm + 125 + xfg - 100 + 90, monstkota(ixm + 60), 35)
                    gyou2(0 + xfg2 + 150, 125 * ixm + 125 + xfg - 100 + 120, monstkota(ixm + 70), 35)
                    gyou2(0 + xfg2 + 210, 125 * ixm + 125 + xfg - 100 + 150, monstkota(ixm + 80), 35)
                    gyou2(0 + xfg2 + 210, 125 * ixm + 125 + xfg - 100 + 180, monstkota(ixm + 80), 35)
                    g.DrawLine(pen2b, xfg2 + 0 + 100 - 9, 125 * ixm + 125 + xfg - 100 + 40, xfg2 + 0 + 300, 125 * ixm + 125 + xfg - 100 + 40)
                    g.DrawLine(pen2b, xfg2 + 0 + 100 - 9, 125 * ixm + 125 + xfg - 100 + 100, xfg2 + 0 + 300, 125 * ixm + 125 + xfg - 100 + 100)
                    g.DrawLine(pen2b, xfg2 + 0 + 100 + 50, 125 * ixm + 125 + xfg - 100 + 160, xfg2 + 0 + 300, 125 * ixm + 125 + xfg - 100 + 160)
                    gyou2(70, 125 * ixm + 125 + xfg - 100 + 50, "=" + monkotas(ixm), 35)
                End If
            Next
        End If
        ' Mode-4 rules get 30 extra pixels when moniti(10) is 3. xfg goes back to 0 here, so the
        ' mode-4 question half uses the same item positions as mode 1.
        xfg = 0
        If moniti(10) = 3 Then
            nn = 30
        Else
            nn = 0
        End If
        If moniti(1) = 4 Then
            gyou2(0, 0 + 90, mondai(0), 20)
            For ixm = 1 To 6
                ns = ""
                ne = ""
                nd = ""
                aa = mondai(ixm)
                ' Each mode-4 item must contain two backslashes, which split it into ns before the
                ' first, ne between them and nd after the second. For example, "A\B\C" gives ns =
                ' "A", ne = "B", nd = "C". A missing backslash gives IndexOf = -1, and Substring
                ' throws ArgumentOutOfRangeException.
                na = aa.IndexOf("\")
                ns = aa.Substring(0, na)
                aa = aa.Substring(na + 1)
                nb = aa.IndexOf("\")
                ne = aa.Substring(0, nb)
                nd = aa.Substring(nb + 1)
                ' Layout relative to the item point (x, y): the number at (x, y), ne at (x + 100,
                ' y + 30), ns at (x + 140, y) and nd at (x + 140, y + 30), each wrapping at su =
                ' 15. A rule runs at y + 72 from x + 100 to x + 280 + nn, so item 1's rule lies at
                ' y = 222 from 100 to 280.
                If ixm Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * ixm + xfg - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 650 + 100, 125 * ixm + xfg - 100 + 30, ne, 15)
                    gyou2(0 + 650 + 100 + 40, 125 * ixm + xfg - 100, ns, 15)
                    gyou2(0 + 650 + 100 + 40, 125 * ixm + xfg - 100 + 30, nd, 15)
                    g.DrawLine(pen1b, 0 + 650 + 100, 125 * ixm + xfg - 100 + 72, 0 + 650 + 180 + 100 + nn, 125 * ixm + xfg - 100 + 72)
                Else
                    gyou2(0, 125 * ixm + 125 + xfg - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 100, 125 * ixm + 125 - 100 + xfg + 30, ne, 15)
                    gyou2(0 + 100 + 40, 125 * ixm + 125 - 100 + xfg, ns, 15)
                    gyou2(0 + 100 + 40, 125 * ixm + 125 - 100 + xfg + 30, nd, 15)
                    g.DrawLine(pen1b, 0 + 100, 125 * ixm + 125 - 100 + 72, 0 + 100 + 180 + nn, 125 * ixm + 125 - 100 + 72)
                End If
            Next
        End If
        ' For the mode-4 answer half the roles swap: xfg stays 0 as a horizontal offset, and xfg2
        ' = 1040 becomes the vertical one.
        xfg = 0
        xfg2 = 1040
        If moniti(1) = 4 Then
            For ixm = 1 To 6
                ns = ""
                ne = ""
                nd = ""
                aa = mondai(ixm)
                na = aa.IndexOf("\")
                ns = aa.Substring(0, na)
                aa = aa.Substring(na + 1)
                nb = aa.IndexOf("\")
                ne = aa.Substring(0, nb)
                nd = aa.Substring(nb + 1)
                If ixm Mod 2 = 0 Then
                    gyou2(0 + 650 + xfg, 125 * ixm + xfg2 - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 650 + xfg + 100, 125 * ixm + xfg2 - 100 + 30, ne, 15)
                    gyou2(0 + 650 + xfg + 100 + 40, 125 * ixm + xfg2 - 100, ns, 15)
                    gyou2(0 + 650 + xfg + 100 + 40, 125 * ixm + xfg2 - 100 + 30, nd, 15)
                    g.DrawLine(pen1b, 0 + 650 + xfg + 100, 125 * ixm + xfg2 - 100 + 72, 0 + 650 + xfg + 100 + 180 + nn, 125 * ixm + xfg2 - 100 + 72)
                    ' The answer copy adds monkotas(ixm) 60 pixels below the item, lined up with
                    ' ns and nd at x + 140.
                    gyou2(0 + 650 + xfg + 100 + 40, 125 * ixm + xfg2 - 100 + 60, monkotas(ixm), 15)
                Else
                    gyou2(0 + xfg, 125 * ixm + 125 + xfg2 - 100, "(" + StrConv(ixm.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 100 + xfg, 125 * ixm + 125 - 100 + xfg2 + 30, ne, 15)
                    gyou2(0 + 100 + xfg + 40, 125 * ixm + 125 - 100 + xfg2, ns, 15)
                    gyou2(0 + 100 + xfg + 40, 125 * ixm + 125 - 100 + xfg2 + 30, nd, 15)
                    g.DrawLine(pen1b, 0 + 100 + xfg, 125 * ixm + xfg2 + 125 - 100 + 72, 0 + 100 + xfg + 180 + nn, 125 * ixm + xfg2 + 125 - 100 + 72)
                    gyou2(0 + 100 + xfg + 40, 125 * ixm + xfg2 + 125 - 100 + 60, monkotas(ixm), 15)
                End If
            Next
        End If

        ' PictureBox1 receives the img object itself, which Button1's printing and the
        ' click-to-copy handler read back.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks with a Yes/No box before copying. Either answer ends the handler.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim azz As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If azz = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The True argument keeps the image on the clipboard after this application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
End Class
