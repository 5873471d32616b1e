' Builds a printable worksheet image when the form loads. Problem text and answer strings are
' copied from Form51 and laid out as ten problems in two columns, twice on one 1310 x 1950 bitmap:
' the upper half without answers, and the lower half (1040 px down) with them. The bitmap is then
' shown in PictureBox1. All text goes through gyou2, which draws a string one character at a time,
' turns marker characters into superscripts, tall brackets, radicals and stacked fractions, and
' wraps by byte count and pixel width. The fonttype fields must be set in Load before any gyou2
' call. Button1 prints the shown image, and clicking the image copies it to the clipboard.
Imports System.Drawing.Printing

Public Class Form52
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1950)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The whole sheet is drawn here. Question text goes into the rows above y 1040 and the answer
    ''' copy into the rows from 1040 down. Load assigns this same bitmap to PictureBox1, so printing
    ''' and clipboard copy both read what was drawn into it.
    ''' </summary>
    Dim img As New Bitmap(1310, 1950) '解答
    ''' <summary>
    ''' gyou2 and gkakko draw through this Graphics, so every call in Load lands on img.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600) '図
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img3 As New Bitmap(300, 600) '図
    ''' <summary>
    ''' kakko and gyou23 draw through this Graphics. Load never places img3 in PictureBox1, so
    ''' anything drawn here is not printed by this form.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    'フォント指定
    Dim fntcm As New Font("Times New Roman", 23) '中見出し用

    ''' <summary>
    ''' Load chooses between the regular and bold sets of faces below and copies the choice into
    ''' fonttype1 to fonttype4. The renderers read those four fields, not these fonts directly.
    ''' </summary>
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntb is the bold body face picked for fonttype1 when Form51.RadioButton1 is checked.
    ''' Otherwise fnt is picked.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    ''' <summary>
    ''' The 40-point pair is used only for the sheet titles, through fonttype4.
    ''' </summary>
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Text between a pair of "$" markers is drawn in this italic face, whatever the bold setting
    ''' is.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' kakko and gkakko draw "{" in this face on a small scratch bitmap before stretching it to the
    ''' height they need.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26) 'のぞき文字{
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' fntcc and fntccb feed fonttype3, the italic face used for lowercase letters. The letters are
    ''' drawn a few pixels higher than other characters to line up with the Mincho text.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)

    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' fntt and fnttb feed fonttype2, the small face for superscript and inline digits. The radical
    ''' branch also uses fntt directly for its "^".
    ''' </summary>
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    'ペン指定
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' pen1b draws fraction bars, radical overlines, the arcs of the "¢" marker, the name box and
    ''' blank-answer rules. pen2b draws the two rules in layout mode 3.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1) '、べた塗り用
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random
    ''' <summary>
    ''' After Load copies Form51's values, element 1 selects the layout mode (1, 2, 22, 3 or 4).
    ''' Element 10 picks the answer column offset, and a value of 3 also lengthens the blank rules
    ''' in mode 4.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Holds one answer string per problem, used by modes 3 and 4.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Element 0 is drawn above the numbered problems in both halves, and elements 1 to 10 are the
    ''' problems. In mode 4 each problem must contain two backslashes separating three parts.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Holds the answer lines. In modes 1, 2 and 22, slots i, i+10 and i+20 are successive "="
    ''' lines for problem i. In mode 3, slots i+40 to i+70 are drawn as stacked working rows.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' The four fonttype fields stay Nothing until Load sets them. fonttype1 is the body face,
    ''' fonttype2 the small digit face, fonttype3 the lowercase italic face and fonttype4 the title
    ''' face. DrawString throws when given a Nothing font, so the renderers must not run before Load
    ''' sets them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font

    Dim fonttype3 As Font
    Dim fonttype4 As Font
    '引数から入力された文字列のバイト数を返す関数
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        'バイト数を返す
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    '文字列を右から指定文字数返す
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        'パラメータのチェック
        If stTarget.Length < iLength Then

            'パラメータが文字列長より長かったらそのまま返す
            Return stTarget

        End If

        '指定文字数にして返す
        Return stTarget.Substring(stTarget.Length - iLength)

    End Function
    '文字列を左から指定文字数返す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        'パラメータのチェック
        If stTarget.Length < iLength Then

            'パラメータが文字列長より長かったらそのまま返す
            Return stTarget

        End If

        '指定文字数にして返す
        Return stTarget.Substring(0, iLength)

    End Function

    '印刷
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The print path needs two confirmations. The print dialog chooses the printer and the
        ' page setup dialog sets margins, and printing happens only if both return OK. Either
        ' cancel skips printing, but the dialogs and document are still disposed below.
        Dim pd As New System.Drawing.Printing.PrintDocument()
        '印刷ページの描画処理のイベントハンドラの追加
        '（描画処理は後述）
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdialog As New PrintDialog
        pdialog.Document = pd

        Dim psdialog As New PageSetupDialog()
        psdialog.Document = pd
        ' With EnableMetric the dialog shows margins in millimetres. PageSettings.Margins is still
        ' stored in hundredths of an inch, so 150 sets 1.5 inch margins on each side.
        psdialog.EnableMetric = True
        psdialog.PageSettings.Margins.Top = 150
        psdialog.PageSettings.Margins.Right = 150

        psdialog.PageSettings.Margins.Bottom = 150
        psdialog.PageSettings.Margins.Left = 150

        ' The page setup dialog opens only after the print dialog is accepted. Both share pd, so
        ' the printer chosen first determines the paper that page setup offers.
        If pdialog.ShowDialog() = DialogResult.OK Then
            If psdialog.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If

        End If
        ' These disposals run whether or not printing happened. Print has already finished
        ' rendering by this point, because PrintDocument.Print returns after raising PrintPage for
        ' each page.
        psdialog.Dispose()
        pdialog.Dispose()
        pd.Dispose()

    End Sub
    '　印刷ページの描画処理(ページにピクチャボックスの画像を出力)
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '余白を考慮した印刷可能範囲を取得する
        Dim prArea As Rectangle = e.MarginBounds

        ' DrawImage with a Rectangle stretches the 1310 x 1950 image to fill the margin box
        ' exactly. The sheet's aspect ratio is not preserved when the printable area has a
        ' different ratio. PictureBox1.Image must be set, which Load does.
        e.Graphics.DrawImage(PictureBox1.Image, prArea)
        ' Both halves of the sheet are on one image, so one page is always enough.
        e.HasMorePages = False
    End Sub
    'カッコ
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' Draws a "{" in fntc onto a white 30 x 60 scratch bitmap, then stretches it onto g3. Its
        ' top-left is at (xx-10, yy-13) and it is 30 px wide and bai px tall, so bai sets the
        ' brace height. For example, bai = 120 makes the brace twice the scratch height. The white
        ' background covers whatever lies under the stretched area.
        Dim imgc As New Bitmap(30, 60)
        Dim gc As Graphics = Graphics.FromImage(imgc)

        gc.FillRectangle(Brushes.White, 0, 0, 30, 60)

        gc.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' The 30-wide, bai-tall target rectangle only scales vertically. The offsets of -10 and
        ' -13 move the glyph so that (xx, yy) sits near the brace's visible top-left rather than
        ' the bitmap corner.
        g3.DrawImage(imgc, xx - 10, yy - 13, 30, bai)
        gc.Dispose()
        imgc.Dispose()
    End Sub

    'カッコ
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' Same brace drawing as kakko, but the stretched image goes onto g and therefore onto the
        ' sheet bitmap img.
        Dim imgc As New Bitmap(30, 60)
        Dim gc As Graphics = Graphics.FromImage(imgc)

        gc.FillRectangle(Brushes.White, 0, 0, 30, 60)

        gc.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(imgc, xx - 10, yy - 13, 30, bai)
        gc.Dispose()
        imgc.Dispose()
    End Sub
    '文字に記号をつける
    '$ 下線
    'Ò　^2
    'Ó　^3
    'Í　タテの（）
    'Ì　タテの）　
    'Ú　タテの{}の{
    'Ù　タテの{}の}
    '√ 根号
    '^

    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) 'お
        '文字列を一文字づつ表示させる
        Dim i, k, p, c, yu1, yu2, gan, gan1, op, haba, ra1, rb, c1 As Integer
        ' The loop count is fixed from st.Length at entry. Each pass looks only at the first
        ' character of st, draws it, advances k (the pixel offset within the line) and p (the byte
        ' count on the line), and finally removes that character. Marker pairs consume their whole
        ' body in one pass and pad st with spaces, so st still has a character left for every
        ' remaining pass. Leftover padding is drawn as blank single-byte characters.
        Dim ra, date1, date2 As String
        ' This is a scratch bitmap for the tall bracket markers. A bracket is drawn into it and
        ' then stretched to twice its height onto the sheet.
        Dim imgh As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(imgh)
        ' kt set to True lowers later denominator characters by 4 px (yy-8 instead of yy-12) after
        ' a denominator radical. It is toggled by "Þ" and "Ý" and also set by the "ß" and "á"
        ' markers inside fractions. It is not reset between fractions in the same call.
        Dim kt As Boolean = False
        ' This is the line height: each wrap moves yy down 40 px.
        c = 40

        ' Callers pass the top of the text area, and the 12 px shift leaves room for superscripts
        ' and fraction numerators drawn above yy.
        yy = 12 + yy

        k = 0 '一行の文字数
        p = 0 'バイト数

        Dim rootx, rootn As Integer
        For i = 1 To st.Length
            ' The "Þ" and "Ý" markers change only the kt flag. They draw nothing and do not
            ' advance k or p.
            If Strings.Left(st, 1) = "Þ" Then
                kt = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                kt = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + k, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    k = k + 22
                Else
                    k = k + 15
                End If


                p = p + 1

            ElseIf Strings.Left(st, 1) = "$" Then '下線
                ' The text between two "$" markers is drawn as one italic string. The opening
                ' marker is removed here and the body is removed on the next line. The closing "$"
                ' is left at the front of st, so the shared removal at the end of the pass
                ' consumes it. Three extra spaces plus body length + 2 spaces of padding keep st
                ' long enough for the fixed loop count.
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("$")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g.DrawString(date1, fnti, Brushes.Black, xx + k + 3, yy)
                ' The advance is 32 px per character of the body. For example, "ab" moves k by 64
                ' px but adds only 2 to p.
                k = k + date1.Length * 32
                p = p + (date1.Length)

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" draw a small 2 or 3 raised 12 px as an exponent. "~" and "¡" draw a
                ' small 3 or 4 on the text line. All four advance 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "¡" Then

                g.DrawString("4", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                p = p + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket is drawn at font size into the top of the scratch bitmap and then
                ' stretched to 50 x 200 on the sheet, which doubles its height so it can span two
                ' text rows. Only the top 35 rows of the scratch bitmap are cleared before each
                ' glyph.
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgh, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(imgh, xx + k + 3, yy - 12, 50, 200)
                ' The closing bracket advances 14 - 5 + 3 = 12 px, 1 px more than the opening
                ' bracket's 11.
                k = k + 14 - 5 + 3
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgh, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                p = p + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 35)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgh, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                p = p + 1

            ElseIf Strings.Left(st, 1) = "&" Then '根号
                ' The body between two "&" markers is drawn after a √ sign and spaced character by
                ' character: lowercase letters 18 px, "^" as a small 2 at 10 px, characters from
                ' the apostrophe through "9" at 15 px, and anything else at 23 px. An overline is
                ' then drawn over the body. The same padding scheme as "$" keeps the loop count
                ' valid.
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("&")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                k = k + 19
                p = p + 1
                ' ra is a working copy that the inner loop consumes one character at a time, while
                ' date1 keeps the full body for the overline length below.
                ra = date1
                For i1 As Integer = 1 To ra.Length

                    If Strings.Left(ra, 1) >= "a" And Strings.Left(ra, i) < "{" Then

                        g.DrawString(Strings.Left(ra, 1), fonttype3, Brushes.Black, xx + k, yy - 6 + 3)
                        If Strings.Left(ra, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            k = k + 18
                        Else
                            k = k + 18
                        End If


                        p = p + 1


                    ElseIf Strings.Left(ra, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + k, yy)
                        k = k + 10
                        p = p + 1
                    ElseIf Strings.Left(ra, 1) >= "'" And Strings.Left(ra, 1) < ":" Then
                        g.DrawString(Strings.Left(ra, 1), fonttype1, Brushes.Black, xx + k, yy - 6 + 7)
                        k = k + 15
                        p = p + 1

                    Else
                        g.DrawString(Strings.Left(ra, 1), fonttype1, Brushes.Black, xx + k, yy - 6 + 7)
                        k = k + 23
                        p = p + 1

                    End If
                    ra = ra.Remove(0, 1)
                Next
                ' The overline runs from 16 px per body character back from the current x (plus
                ' 10) to 5 px past it. For example, body "23" puts k 49 px past the √ start (19 +
                ' 15 + 15), so the line spans from 27 px to 54 px past that start.
                g.DrawLine(pen1b, xx + k - date1.Length * 16 + 10, yy + 1, xx + k + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '小根号
                ' The body between two "@" markers is drawn as one string in the body face and
                ' advances 16 px per character.
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("@")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g.DrawString(date1, fonttype1, Brushes.Black, xx + k + 3, yy)
                k = k + date1.Length * 16
                p = p + (date1.Length)
            ElseIf Strings.Left(st, 1) = "¢" Then '線分の分割#～#
                ' The body between two "¢" markers is drawn with a shallow arc across its top. The
                ' arc sweeps 170 degrees starting at 185, which is the upper half of a 10 px tall
                ' ellipse. The arc is 24 px wide for a two-character body and 36 px for any other
                ' length.
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("¢")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g.DrawString(date1, fonttype1, Brushes.Black, xx + k + 3, yy)
                If date1.Length = 2 Then
                    g.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)

                End If

                k = k + date1.Length * 16
                p = p + (date1.Length)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' "Æ" stacks a "+" 10 px above a "-" in one 17 px cell, forming a plus-minus sign.
                g.DrawString("+", fonttype1, Brushes.Black, xx + k + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + k + 3, yy + 8)
                k = k + 17
                p = p + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' A fraction is written "#numerator/denominator#". The numerator is taken up to
                ' "/" and the denominator up to the closing "#", which is left for the shared
                ' removal at the end of the pass. The text must contain a "/" and then a "#".
                ' Otherwise IndexOf returns -1 and Strings.Left throws on the negative length.
                st = st.Remove(0, 1) + "  "
                gan1 = st.IndexOf("/")
                date1 = Strings.Left(st, gan1)
                st = st.Remove(0, gan1 + 1) + "                   　  "
                gan1 = st.IndexOf("#")
                date2 = Strings.Left(st, gan1)
                st = st.Remove(0, gan1) + "                    　 "
                k = k + 2

                ' A numerator of "0" is drawn as a plain 0. A denominator of "1" draws the
                ' numerator alone on the line, 15 px per character. Only other fractions are
                ' stacked.
                If date1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + k, yy)
                    k = k + 15
                    p = p + 1
                ElseIf date2 = "1" Then
                    g.DrawString(date1, fonttype1, Brushes.Black, xx + k, yy)
                    k = k + date1.Length * 15
                    p = p + (date1.ToString.Length)
                Else
                    ' When the numerator is shorter, it is centred over the denominator by
                    ' shifting it gan = 7 px per character of difference. For example, "#3/12#"
                    ' gives gan = 7, so the 3 is drawn 7 px right of the denominator's first
                    ' digit.
                    If (date1.ToString.Length < date2.ToString.Length) Then
                        gan = (date2.ToString.Length - date1.ToString.Length) * 7
                        yu1 = xx + k + 5
                        yu2 = 0
                        ra1 = 0 '分母の長さ
                        rb = 0
                        op = 0
                        c1 = 0 '調整
                        For i2 As Integer = 0 To date1.Length - 1

                            ' A √ inside the numerator records where its overline starts: rootx,
                            ' and ra1 for the other branch. rootn counts the characters from the √
                            ' to the end of the numerator. yu2 = 6 lengthens the fraction bar and
                            ' c1 = 2 nudges the denominator right.
                            If date1.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, yu1 + gan, yy - 12)
                                ra1 = yu1 + 15 + 5
                                yu1 = yu1 + 15 + 2
                                yu2 = 6
                                c1 = 2
                                rootx = yu1
                                rootn = date1.Length - date1.IndexOf("√")
                            ElseIf date1.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, yu1 + gan, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, yu1 + gan, yy - 4)
                                yu1 = yu1 + 14

                            ElseIf date1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, yu1 + gan + 4, yy - 12)
                                yu1 = yu1 + 10
                            ElseIf date1.Substring(i2, 1) >= "a" And date1.Substring(i2, 1) <= "z" Then

                                g.DrawString(date1.Substring(i2, 1), fonttype3, Brushes.Black, yu1 + gan, yy - 12 - 5 + 2)
                                yu1 = yu1 + 14

                            Else
                                g.DrawString(date1.Substring(i2, 1), fonttype1, Brushes.Black, yu1 + gan, yy - 12)
                                yu1 = yu1 + 14
                            End If
                            ' After a radical, a later "+" or "-" records rb, the x where the
                            ' overline should stop. This keeps "√3+1" from being covered to the
                            ' end. Only the longer-numerator branch below uses rb.
                            If yu2 = 6 Then
                                If date1.Substring(i2, 1) = "+" Or date1.Substring(i2, 1) = "-" Then
                                    rb = yu1 + 5 - 14
                                End If
                            End If
                        Next
                        If date1.IndexOf("√") >= 0 Then
                            ' The overline covers 15 px per character from the √ onward, minus 7.
                            ' For example, a numerator "√5" gives rootn = 2 and a 23 px line,
                            ' shifted by the same gan as the numerator.
                            g.DrawLine(pen1b, rootx + gan, yy - 11, rootx + gan + 15 * rootn - 7, yy - 11)
                        End If
                        ' Denominator characters sit 23 px below the numerator at a 15 px pitch,
                        ' starting at the left edge of the fraction because this branch leaves it
                        ' uncentred. "ß" and "á" draw a √ plus an overline starting one pitch
                        ' later, 10 px or 25 px long, and switch on the 4 px drop for what
                        ' follows.
                        For i2 As Integer = 0 To date2.Length - 1
                            If date2.Substring(i2, 1) >= "a" And date2.Substring(i2, 1) <= "z" Then
                                g.DrawString(date2.Substring(i2, 1), fonttype3, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 12 - 5 + 2)
                            Else
                                If date2.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 12 + 2)
                                Else
                                    If date2.Substring(i2, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 8)
                                        kt = True
                                        g.DrawLine(pen1b, xx + k + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + k + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                    ElseIf date2.Substring(i2, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 8)
                                        kt = True
                                        g.DrawLine(pen1b, xx + k + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + k + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                    Else

                                        If kt = False Then
                                            g.DrawString(date2.Substring(i2, 1), fonttype1, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 12)
                                        Else
                                            g.DrawString(date2.Substring(i2, 1), fonttype1, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If

                        Next
                        '線分
                        haba = (date2.ToString.Length * 13) + 5
                        ' In this branch the bar length comes from the denominator: 13 px per
                        ' character + 5. For "#3/12#" that is 31, so the bar runs from 5 px to 44
                        ' px past the fraction's start.
                        g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + haba + 13, 25 + yy - 12)

                        ' The fraction occupies haba + 12 px of line width. Its byte count is the
                        ' denominator length plus one, so "#3/12#" adds 43 px and 3 to p.
                        k = k + haba + 7 + 5
                        p = p + (date2.ToString.Length) + 1
                    Else
                        ' When the numerator is as long as the denominator or longer, gan (7 px
                        ' per character of difference, 0 when equal) centres the denominator
                        ' instead, and the numerator starts at the left edge.
                        gan = (date1.ToString.Length - date2.ToString.Length) * 7
                        yu1 = xx + k + 5
                        yu2 = 0
                        ra1 = 0
                        rb = 0
                        op = 0
                        c1 = 0
                        For i2 As Integer = 0 To date1.Length - 1

                            If date1.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, yu1, yy - 12)
                                ra1 = yu1 + 15 + 5
                                yu1 = yu1 + 15 + 2
                                yu2 = 6
                                c1 = 2
                            ElseIf date1.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, yu1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, yu1, yy - 4)
                                yu1 = yu1 + 14

                            ElseIf date1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, yu1 + 4, yy - 12)
                                yu1 = yu1 + 10
                            ElseIf date1.Substring(i2, 1) >= "a" And date1.Substring(i2, 1) <= "z" Then
                                g.DrawString(date1.Substring(i2, 1), fonttype3, Brushes.Black, yu1, yy - 12 - 5)
                                yu1 = yu1 + 14
                            Else
                                g.DrawString(date1.Substring(i2, 1), fonttype1, Brushes.Black, yu1, yy - 12)
                                yu1 = yu1 + 14
                            End If
                            If yu2 = 6 Then
                                If date1.Substring(i2, 1) = "+" Or date1.Substring(i2, 1) = "-" Then
                                    rb = yu1 + 5 - 14
                                End If
                            End If
                        Next
                        ' With a root in the numerator, the overline ends at rb if a sign followed
                        ' the root and that point lies inside the numerator. Otherwise it runs to
                        ' 5 px past the last numerator character.
                        If yu2 = 6 Then
                            op = yu1 + 5
                            If op > rb And rb > 0 Then
                                g.DrawLine(pen1b, ra1, yy - 11, rb, yy - 11)
                            Else
                                g.DrawLine(pen1b, ra1, yy - 11, op, yy - 11)
                            End If
                        End If
                        ' The denominator starts gan + c1 px in, so it is centred under the
                        ' numerator and moved 2 px more when the numerator holds a root. Marker
                        ' handling matches the shorter-numerator branch.
                        For i2 As Integer = 0 To date2.Length - 1
                            If date2.Substring(i2, 1) >= "a" And date2.Substring(i2, 1) <= "z" Then
                                g.DrawString(date2.Substring(i2, 1), fonttype3, Brushes.Black, xx + k + 5 + gan + c1 + 15 * i2, 23 + yy - 12 - 5 + 2)
                            Else
                                If date2.Substring(i2, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + k + 5 + gan + c1 + 15 * (i2), 23 + yy - 12 + 2)
                                Else
                                    If date2.Substring(i2, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + gan + c1 + 15 * (i2), 23 + yy - 8)
                                        kt = True
                                        g.DrawLine(pen1b, xx + k + 15 + gan + c1 + 15 * (i2 + 1), 25 + yy - 9, xx + k + 15 + gan + c1 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                    ElseIf date2.Substring(i2, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + gan + c1 + 15 * (i2), 23 + yy - 8)
                                        kt = True
                                        g.DrawLine(pen1b, xx + k + 15 + gan + c1 + 15 * (i2 + 1), 25 + yy - 9, xx + k + 15 + gan + c1 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If kt = False Then
                                            g.DrawString(date2.Substring(i2, 1), fonttype1, Brushes.Black, xx + k + 5 + gan + c1 + 15 * (i2), 23 + yy - 12)
                                        Else
                                            g.DrawString(date2.Substring(i2, 1), fonttype1, Brushes.Black, xx + k + 5 + gan + c1 + 15 * (i2), 23 + yy - 8)
                                        End If
                                    End If

                                End If
                            End If
                        Next

                        ' Here the bar length follows the numerator, at 14 px per character + 5,
                        ' and yu2 adds 6 px when a root is present. For "#12/5#" the bar runs from
                        ' 5 px to 40 px past the start.
                        haba = (date1.ToString.Length * 14) + 5

                        g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + haba + 7 + yu2, 25 + yy - 12)

                        ' The advance works out to haba + 7 + yu2. For "#12/5#" that is 40 px, and
                        ' p grows by the numerator length plus one.
                        k = k + haba + 7 + 5 + yu2 - 5
                        p = p + date1.ToString.Length + 1
                    End If

                End If

            Else


                ' Every other character is drawn in the body face. Its width depends on its
                ' Shift_JIS byte count: single-byte characters advance 14 px and count 1 byte,
                ' double-byte ones 28 px and 2 bytes. "°" takes the double-byte path but advances
                ' only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + k, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    k = k + 14
                    p = p + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        k = k + 12
                    Else
                        k = k + 28
                    End If
                    p = p + 2
                End If

            End If
            ' A line wraps when it reaches su * 2 bytes or passes 27 * su pixels. For su = 30 that
            ' is 60 bytes, or 30 full-width characters, or beyond 810 px. If the next character is
            ' a full stop or comma, it is drawn at the end of this line and consumed here, so
            ' punctuation never starts the following line.
            If p >= su * 2 Or k > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + k, yy)
                    ' One space is appended before dropping the current character, so the
                    ' punctuation moves to the front and is removed at the end of the pass. st
                    ' then stays long enough for the fixed loop count.
                    st = st & " "
                    st = st.Remove(0, 1)

                End If
                op = k
                p = 0
                yy = yy + c

                k = 0

            End If

            ' This is the single place where each pass consumes a character. For marker constructs
            ' it removes the closing marker left at the front.
            st = st.Remove(0, 1)

        Next
        ' The scratch bitmap is created per call, so it is released at the end of each call.
        gk.Dispose()
        imgh.Dispose()
    End Sub

    ''' <summary>
    ''' Same renderer as gyou2, but it draws on g3, the 300 x 600 img3. Lowercase letters are
    ''' tested against "a" to "z". "Þ" and "Ý" are not recognised here and print as ordinary
    ''' characters.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) 'お
        '文字列を一文字づつ表示させる
        Dim i, k, p, c, yu1, yu2, gan, gan1, op, haba, ra1, rb, c1 As Integer
        Dim ra, date1, date2 As String
        Dim imgh As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(imgh)

        c = 40

        yy = 12 + yy

        k = 0 '一行の文字数
        p = 0 'バイト数

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + k, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    k = k + 22
                Else
                    k = k + 15
                End If


                p = p + 1

            ElseIf Strings.Left(st, 1) = "$" Then '下線
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("$")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g3.DrawString(date1, fnti, Brushes.Black, xx + k + 3, yy)
                k = k + date1.Length * 32
                p = p + (date1.Length)

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "¡" Then

                g3.DrawString("4", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                p = p + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Unlike gyou2, the whole 50 x 100 scratch bitmap is cleared before each bracket
                ' is drawn.
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgh, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(imgh, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgh, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                p = p + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgh, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                p = p + 1

            ElseIf Strings.Left(st, 1) = "&" Then '根号
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("&")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g3.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                k = k + 19
                p = p + 1
                ra = date1
                For i1 As Integer = 1 To ra.Length

                    If Strings.Left(ra, 1) >= "a" And Strings.Left(ra, i) < "{" Then

                        ' In this copy the radical body always uses the non-bold faces fntcc and
                        ' fnt, whatever bold setting Load picked.
                        g3.DrawString(Strings.Left(ra, 1), fntcc, Brushes.Black, xx + k, yy - 6 + 3)
                        If Strings.Left(ra, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            k = k + 18
                        Else
                            k = k + 18
                        End If


                        p = p + 1

                    ElseIf Strings.Left(ra, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + k, yy)
                        k = k + 10
                        p = p + 1
                    ElseIf Strings.Left(ra, 1) >= "'" And Strings.Left(ra, 1) < ":" Then
                        g3.DrawString(Strings.Left(ra, 1), fnt, Brushes.Black, xx + k, yy - 6 + 7)
                        k = k + 15
                        p = p + 1

                    Else
                        g3.DrawString(Strings.Left(ra, 1), fnt, Brushes.Black, xx + k, yy - 6 + 7)
                        k = k + 23
                        p = p + 1

                    End If
                    ra = ra.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + k - date1.Length * 16 + 10, yy + 1, xx + k + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '小根号
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("@")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g3.DrawString(date1, fonttype1, Brushes.Black, xx + k + 3, yy)
                k = k + date1.Length * 16
                p = p + (date1.Length)
            ElseIf Strings.Left(st, 1) = "¢" Then '線分の分割#～#
                st = st.Remove(0, 1) + "   "
                gan1 = st.IndexOf("¢")
                date1 = Strings.Left(st, gan1)
                date2 = ""
                For ii As Integer = 1 To date1.Length + 2
                    date2 = date2 & " "
                Next
                st = st.Remove(0, gan1) + date2
                g3.DrawString(date1, fonttype1, Brushes.Black, xx + k + 3, yy)
                If date1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)

                End If

                k = k + date1.Length * 16
                p = p + (date1.Length)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + k + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + k + 3, yy + 8)
                k = k + 17
                p = p + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                p = p + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                gan1 = st.IndexOf("/")
                date1 = Strings.Left(st, gan1)
                st = st.Remove(0, gan1 + 1) + "                   　  "
                gan1 = st.IndexOf("#")
                date2 = Strings.Left(st, gan1)
                st = st.Remove(0, gan1) + "                    　 "
                k = k + 2

                If date1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + k, yy)
                    k = k + 15
                    p = p + 1
                ElseIf date2 = "1" Then
                    g3.DrawString(date1, fonttype1, Brushes.Black, xx + k, yy)
                    k = k + date1.Length * 15
                    p = p + (date1.ToString.Length)
                Else
                    If (date1.ToString.Length < date2.ToString.Length) Then
                        gan = (date2.ToString.Length - date1.ToString.Length) * 7
                        yu1 = xx + k + 5
                        yu2 = 0
                        ra1 = 0 '分母の長さ
                        rb = 0
                        op = 0
                        c1 = 0 '調整
                        For i2 As Integer = 0 To date1.Length - 1

                            If date1.Substring(i2, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, yu1 + gan, yy - 12)
                                ra1 = yu1 + 15 + 5
                                yu1 = yu1 + 15 + 2
                                ' This copy draws the numerator overline as soon as the √ is met.
                                ' It runs from just after the sign for 15 px per remaining
                                ' numerator character, minus 7, and is shifted by gan.
                                g3.DrawLine(pen1b, yu1 + gan, yy - 11, yu1 + gan + 15 * (date1.Length - i2) - 7, yy - 11)
                                yu2 = 6
                                c1 = 2
                            ElseIf date1.Substring(i2, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, yu1 + gan, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, yu1 + gan, yy - 4)
                                yu1 = yu1 + 14

                            ElseIf date1.Substring(i2, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, yu1 + gan + 4, yy - 12)
                                yu1 = yu1 + 10
                            ElseIf date1.Substring(i2, 1) >= "a" And date1.Substring(i2, 1) <= "z" Then

                                g3.DrawString(date1.Substring(i2, 1), fonttype3, Brushes.Black, yu1 + gan, yy - 12 - 5 + 2)
                                yu1 = yu1 + 14

                            Else
                                g3.DrawString(date1.Substring(i2, 1), fonttype1, Brushes.Black, yu1 + gan, yy - 12)
                                yu1 = yu1 + 14
                            End If
                            If yu2 = 6 Then
                                If date1.Substring(i2, 1) = "+" Or date1.Substring(i2, 1) = "-" Then
                                    rb = yu1 + 5 - 14
                                End If
                            End If
                        Next
                        ' Denominator characters here are drawn plainly, with no handling for "^",
                        ' "ß" or "á", so those markers print as ordinary characters.
                        For i2 As Integer = 0 To date2.Length - 1
                            If date2.Substring(i2, 1) >= "a" And date2.Substring(i2, 1) <= "z" Then
                                g3.DrawString(date2.Substring(i2, 1), fonttype3, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(date2.Substring(i2, 1), fonttype1, Brushes.Black, xx + k + 5 + 15 * (i2), 23 + yy - 12)
                            End If

                        Next
                        '線分
                        haba = (date2.ToString.Length * 13) + 5
                        g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + haba + 13, 25 + yy - 12)

                        k = k + haba + 7 + 5
                        p = p + (date2.ToString.Length) + 1
                    Else
                        gan = (date1.ToString.Length - date2.ToString.Length) * 7
                        yu1 = xx + k + 5
                        yu2 = 0
                        ra1 = 0
                        rb = 0
                        op = 0
                        c1 = 0
                        For i2 As Integer = 0 To date1.Length - 1

                            If date1.Substring(i2, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, yu1, yy - 12)
                                ra1 = yu1 + 15 + 5
                                yu1 = yu1 + 15 + 2
                                yu2 = 6
                                c1 = 2
                            ElseIf date1.Substring(i2, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, yu1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, yu1, yy - 4)
                                yu1 = yu1 + 14

                            ElseIf date1.Substring(i2, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, yu1 + 4, yy - 12)
                                yu1 = yu1 + 10
                            ElseIf date1.Substring(i2, 1) >= "a" And date1.Substring(i2, 1) <= "z" Then
                                g3.DrawString(date1.Substring(i2, 1), fonttype3, Brushes.Black, yu1, yy - 12 - 5 + 2)
                                yu1 = yu1 + 14
                            Else
                                g3.DrawString(date1.Substring(i2, 1), fonttype1, Brushes.Black, yu1, yy - 12)
                                yu1 = yu1 + 14
                            End If
                            If yu2 = 6 Then
                                If date1.Substring(i2, 1) = "+" Or date1.Substring(i2, 1) = "-" Then
                                    rb = yu1 + 5 - 14
                                End If
                            End If
                        Next
                        If yu2 = 6 Then
                            op = yu1 + 5
                            If op > rb And rb > 0 Then
                                g3.DrawLine(pen1b, ra1, yy - 11, rb, yy - 11)
                            Else
                                g3.DrawLine(pen1b, ra1, yy - 11, op, yy - 11)
                            End If
                        End If
                        ' The same centring by gan + c1 as gyou2 applies, again without
                        ' denominator markers.
                        For i2 As Integer = 0 To date2.Length - 1
                            If date2.Substring(i2, 1) >= "a" And date2.Substring(i2, 1) <= "z" Then
                                g3.DrawString(date2.Substring(i2, 1), fonttype3, Brushes.Black, xx + k + 5 + gan + c1 + 15 * i2, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(date2.Substring(i2, 1), fonttype1, Brushes.Black, xx + k + 5 + gan + c1 + 15 * (i2), 23 + yy - 12)
                            End If
                        Next

                        haba = (date1.ToString.Length * 14) + 5

                        g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + haba + 7 + yu2, 25 + yy - 12)

                        k = k + haba + 7 + 5 + yu2 - 5
                        p = p + date1.ToString.Length + 1
                    End If

                End If

            Else


                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + k, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    k = k + 14
                    p = p + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        k = k + 12
                    Else
                        k = k + 28
                    End If
                    p = p + 2
                End If

            End If
            ' The wrap rule and the punctuation carry-over match gyou2 and use the same 40 px line
            ' height.
            If p >= su * 2 Or k > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + k, yy)
                    st = st & " "
                    st = st.Remove(0, 1)

                End If
                op = k
                p = 0
                yy = yy + c

                k = 0

            End If

            st = st.Remove(0, 1)

        Next
        gk.Dispose()
        imgh.Dispose()
    End Sub
    '行間、高さ、幅設定
    Private Sub Form52_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load renders the whole sheet in one pass: pick the font set, copy data from Form51,
        ' clear the bitmap, draw the titles and name boxes, run the layout for the selected mode
        ' in both halves, and finally show the bitmap.
        Dim i, gan, kigan As Integer
        Dim ra, date1, date2, st As String
        Dim gan1, c As Integer
        ' Form51.RadioButton1 selects the bold set for all four fonttype fields at once, so body,
        ' superscript, lowercase and title faces switch together.
        If Form51.RadioButton1.Checked = True Then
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
        ' Elements 0 to 100 are copied from Form51's arrays, which must hold at least 101 entries.
        ' mondai elements 101 to 120 are left as Nothing.
        For i = 0 To 100
            mondai(i) = Form51.mondai(i)
            moniti(i) = Form51.moniti(i)
            monstkota(i) = Form51.monstkota(i)
            monkotas(i) = Form51.monkotas(i)

        Next

        ' The bitmap starts transparent, so the white fill gives both the screen and the printout
        ' a white page.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Form51.RadioButton40 chooses the title. With it checked, the title is "小テスト" followed by
        ' TextBox1's text at x 190. Otherwise TextBox2's text alone is drawn at x 100.
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form51.TextBox1.Text, fonttype4, Brushes.Black, 10 + 180, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 10 + 90, 10)
        End If

        ' Form51.RadioButton3 adds a class and name label inside a 550 x 60 box at the top right,
        ' from x 740 to 1290.
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 750 + 50, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' gan1 is the vertical offset of the answer half, so every answer-half y below is the
        ' question-half y + 1040. c is the x of the answer column: 350 by default, 400 when
        ' moniti(10) is 2 and 300 when it is 3.
        gan1 = 1040
        c = 350
        If moniti(10) = 2 Then c = 400
        If moniti(10) = 3 Then c = 300


        ' The answer half repeats the title with "解答" appended and places it at the same x.
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form51.TextBox1.Text + "解答", fonttype4, Brushes.Black, 10 + 180, 10 + gan1)
        Else
            g.DrawString(Form51.TextBox2.Text + "解答", fonttype4, Brushes.Black, 10 + 90, 10 + gan1)
        End If


        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 750 + 50, 50 + gan1)
            g.DrawRectangle(pen1b, 740, 30 + gan1, 550, 60)
        End If

        ' In the question half, mondai(0) wraps at 20 and sits at y 90. Odd problems go in the
        ' left column at y = 75 * i + 75 and even ones in the right column at x 650, y = 75 * i,
        ' so problems 1 and 2 share row y 150 and each row is 150 px apart. Numbers 1 to 9 are
        ' written as full-width digits via StrConv, and 10 as "(10)".
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i, "(10)" + "  " + mondai(10), 30)
                    Else
                        gyou2(650, 75 * i, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                    End If

                Else
                    gyou2(0, (75 * i) + 75, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If
        ' In the answer half of mode 1, each problem is followed on its own row by up to three "="
        ' lines from monstkota(i), (i + 10) and (i + 20), 50 px apart at x offset c. Empty slots
        ' are skipped. For example, problem 3 places its lines at y 1340, 1390 and 1440.
        If moniti(1) = 1 Then
            gyou2(0, 90 + gan1, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i) + gan1, "(10)" + "  " + mondai(10), 35)
                    Else
                        gyou2(650, (75 * i) + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 35)
                    End If


                    If monstkota(i) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1 + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1 + 100, "=" + monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, (75 * i) + 75 + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(c, (75 * i) + 75 + gan1, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(c, (75 * i) + 75 + gan1 + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(c, (75 * i) + 75 + gan1 + 100, "=" + monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If

        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i), "(10)" + "  " + mondai(10), 30)
                    Else
                        gyou2(650, (75 * i), "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                    End If
                Else
                    gyou2(0, (75 * i) + 75, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If
        ' Mode 2 fixes c at 70 and starts the "=" lines one row below the problem, 50 px and 100
        ' px down. Only slots i and i + 10 are shown.
        If moniti(1) = 2 Then
            c = 70
            gyou2(0, 90 + gan1, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i) + gan1, "(10)" + "  " + mondai(10), 35)
                    Else
                        gyou2(650, (75 * i) + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 35)
                    End If


                    If monstkota(i) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1 + 100, "=" + monstkota(i + 10), 35)
                    End If
                Else
                    gyou2(0, (75 * i) + 75 + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(c, (75 * i) + 75 + gan1 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(c, (75 * i) + 75 + gan1 + 100, "=" + monstkota(i + 10), 35)
                    End If
                End If
            Next
        End If

        If moniti(1) = 22 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i), "(10)" + "  " + mondai(10), 30)
                    Else
                        gyou2(650, (75 * i), "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                    End If
                Else
                    gyou2(0, (75 * i) + 75, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If
        ' Mode 22 is laid out like mode 2. The second line shows monstkota(i + 20) when it is not
        ' empty and falls back to monstkota(i + 10) otherwise.
        If moniti(1) = 22 Then
            c = 70
            gyou2(0, 90 + gan1, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i) + gan1, "(10)" + "  " + mondai(10), 35)
                    Else
                        gyou2(650, (75 * i) + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 35)
                    End If


                    If monstkota(i) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(c + 650, (75 * i) + gan1 + 100, "=" + monstkota(i + 20), 35)
                    Else

                        If monstkota(i + 10) <> "" Then
                            gyou2(c + 650, (75 * i) + gan1 + 100, "=" + monstkota(i + 10), 35)
                        End If
                    End If
                Else
                    gyou2(0, (75 * i) + 75 + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(c, (75 * i) + 75 + gan1 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 20) <> "" Then

                        gyou2(c, (75 * i) + 75 + gan1 + 100, "=" + monstkota(i + 20), 35)
                    Else
                        If monstkota(i + 10) <> "" Then
                            gyou2(c, (75 * i) + 75 + gan1 + 100, "=" + monstkota(i + 10), 35)
                        End If
                    End If
                End If
            Next
        End If

        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i), "(10)" + "  " + mondai(10), 30)
                    Else
                        gyou2(650, (75 * i), "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                    End If
                Else
                    gyou2(0, (75 * i) + 75, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + "  " + mondai(i), 30)
                End If
            Next
        End If

        ' Mode 3 fixes c at 300 and omits mondai(0) from the answer half. Beside each problem it
        ' draws monkotas(i), then slots i + 40 to i + 70 in rows 30 px apart stepping right, with
        ' two 2 px rules under the first and third rows. "=" and monkotas(i) are drawn 50 px below
        ' the problem at the column's start.
        If moniti(1) = 3 Then
            c = 300
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i) + gan1, "(10)" + mondai(10), 35)
                    Else
                        gyou2(650, (75 * i) + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + mondai(i), 35)
                    End If

                    gyou2(c + 650 + 100, (75 * i) + gan1, monkotas(i), 35)
                    gyou2(c + 650 + 43, (75 * i) + gan1 + 30, monstkota(i + 40), 35)
                    gyou2(c + 650 + 100, (75 * i) + gan1 + 60, monstkota(i + 50), 35)
                    gyou2(c + 650 + 150, (75 * i) + gan1 + 90, monstkota(i + 60), 35)
                    gyou2(c + 650 + 150, (75 * i) + gan1 + 120, monstkota(i + 70), 35)
                    g.DrawLine(pen2b, c + 650 + 100 - 9, (75 * i) + gan1 + 40, c + 650 + 300, (75 * i) + gan1 + 40)
                    g.DrawLine(pen2b, c + 650 + 100 - 7, (75 * i) + gan1 + 100, c + 650 + 300, (75 * i) + gan1 + 100)
                    gyou2(650 + 70, (75 * i) + gan1 + 50, "=" + monkotas(i), 35)
                Else
                    gyou2(0, (75 * i) + 75 + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")" + mondai(i), 35)

                    gyou2(c + 100, (75 * i) + 75 + gan1, monkotas(i), 35)
                    gyou2(c + 43, (75 * i) + 75 + gan1 + 30, monstkota(i + 40), 35)
                    gyou2(c + 100, (75 * i) + 75 + gan1 + 60, monstkota(i + 50), 35)
                    gyou2(c + 150, (75 * i) + 75 + gan1 + 90, monstkota(i + 60), 35)
                    gyou2(c + 150, (75 * i) + 75 + gan1 + 120, monstkota(i + 70), 35)
                    g.DrawLine(pen2b, c + 100 - 9, (75 * i) + 75 + gan1 + 40, c + 300, (75 * i) + 75 + gan1 + 40)
                    g.DrawLine(pen2b, c + 100 - 9, (75 * i) + 75 + gan1 + 100, c + 300, (75 * i) + 75 + gan1 + 100)
                    gyou2(70, (75 * i) + 75 + gan1 + 50, "=" + monkotas(i), 35)
                End If
            Next
        End If

        ' When moniti(10) is 3, the blank rules in mode 4 are drawn 30 px longer.
        If moniti(10) = 3 Then
            kigan = 30
        Else
            kigan = 0
        End If
        ' Mode 4 splits each problem at its first two backslashes into st, date2 and date1. For
        ' example, "x\y\z" gives st "x", date2 "y" and date1 "z". st is drawn 40 px right of the
        ' column start, date2 30 px below at the column start, date1 beside it, and a rule 72 px
        ' down closes the blank. A problem with fewer than two backslashes makes Substring throw.
        If moniti(1) = 4 Then '空欄
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                st = ""
                date2 = ""
                date1 = ""
                ra = mondai(i)
                gan = ra.IndexOf("\")
                st = ra.Substring(0, gan)

                ra = ra.Substring(gan + 1)
                gan = ra.IndexOf("\")
                date2 = ra.Substring(0, gan)

                date1 = ra.Substring(gan + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i), "(" + i.ToString + ")", 30)
                    Else
                        gyou2(650, (75 * i), "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")", 30)
                    End If
                    gyou2(750, (75 * i) + 30, date2, 15)
                    gyou2(750 + 40, (75 * i), st, 15)
                    gyou2(750 + 40, (75 * i) + 30, date1, 15)
                    g.DrawLine(pen1b, 750, (75 * i) + 72, 750 + 100 + 80 + kigan, (75 * i) + 72)
                Else
                    gyou2(0, (75 * i) + 75, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")", 30)
                    gyou2(100, (75 * i) + 75 + 30, date2, 15)
                    gyou2(100 + 40, (75 * i) + 75, st, 15)
                    gyou2(100 + 40, (75 * i) + 75 + 30, date1, 15)
                    g.DrawLine(pen1b, 100, (75 * i) + 75 + 72, 100 + 100 + 80 + kigan, (75 * i) + 75 + 72)
                End If

            Next
        End If
        ' Here c is a horizontal offset for the mode 4 answer half. Zero keeps it aligned with the
        ' question half.
        c = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + gan1, mondai(0), 20)
            For i = 1 To 10
                st = ""
                date2 = ""
                date1 = ""
                ra = mondai(i)
                gan = ra.IndexOf("\")
                st = ra.Substring(0, gan)

                ra = ra.Substring(gan + 1)
                gan = ra.IndexOf("\")
                date2 = ra.Substring(0, gan)

                date1 = ra.Substring(gan + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, (75 * i) + gan1, "(" + i.ToString + ")", 30)
                    Else
                        gyou2(650, (75 * i) + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")", 30)
                    End If
                    gyou2(750 + c, (75 * i) + 30 + gan1, date2, 15)
                    gyou2(750 + c + 40, (75 * i) + gan1, st, 15)
                    gyou2(750 + c + 40, (75 * i) + 30 + gan1, date1, 15)
                    g.DrawLine(pen1b, 650 + c + 100, (75 * i) + 72 + gan1, 650 + c + 100 + 180 + kigan, (75 * i) + 72 + gan1)
                    ' The answer half adds monkotas(i) 60 px below the problem line and above the
                    ' rule, reusing the same split positions as the question half.
                    gyou2(750 + c + 40, (75 * i) + 60 + gan1, monkotas(i), 15)
                Else
                    gyou2(0 + c, (75 * i) + 75 + gan1, "(" + (StrConv(i.ToString, VbStrConv.Wide, 0)) + ")", 30)
                    gyou2(100 + c, (75 * i) + 75 + 30 + gan1, date2, 15)
                    gyou2(100 + c + 40, (75 * i) + 75 + gan1, st, 15)
                    gyou2(100 + c + 40, (75 * i) + 75 + 30 + gan1, date1, 15)
                    g.DrawLine(pen1b, 100 + c, (75 * i) + 75 + 72 + gan1, 100 + c + 180 + kigan, (75 * i) + 75 + 72 + gan1)
                    gyou2(100 + c + 40, (75 * i) + 75 + 60 + gan1, monkotas(i), 15)
                End If

            Next
        End If

        ' The bitmap is assigned, not copied, so the control, the print handler and the clipboard
        ' copy all refer to img.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' A click asks for confirmation, then puts the shown image on the clipboard. Passing True to
    ''' SetDataObject keeps the data there after the application exits. The confirmation message
    ''' appears whenever Yes is chosen, even if no image is set.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim dr As DialogResult
        dr = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

        If dr = DialogResult.Yes Then
            With PictureBox1

                ' クリップボードにコピーする
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
