' Builds a two-half worksheet image when the form loads, with questions from y 0 and answers
' offset by 1040 px, using question, answer and layout data copied out of Form61, then shows it in
' PictureBox1 for printing or copying to the clipboard. Each text item is rendered by gyou2, which
' walks a marked-up string one character at a time, draws it onto img through g, and wraps lines
' by character count and pixel width; gyou23 and kakko do the same kind of drawing onto img3.
' Markup characters select italic letters, small or raised digits, tall brackets, ± signs, roots,
' arcs and stacked fractions. The font fields fonttype1 to fonttype4 are chosen at the top of
' Form64_Load, so the renderers depend on Load having run first. Button1 prints the shown image
' stretched to the page margins, and clicking the picture copies it.
Imports System.Drawing.Drawing2D

Public Class Form64
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public drawing surface of the same size as img, drawn through gc; the sheet built in
    ''' Form64_Load goes to img, not here.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Sheet bitmap for both halves: Form64_Load paints it white, draws everything into it through
    ''' g and assigns it to PictureBox1, so the printed and copied image is this one. Its 1940 px
    ''' height holds the question half at the top and the answer half from y 1040.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of kakko and gyou23 through g3; it is separate from img, so drawing here does not
    ''' change the image PictureBox1 shows.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font set. Form64_Load copies either the bold group (fntb, fnttb, fntccb, fntTaitol2)
    ''' or the regular group (fnt, fntt, fntcc, fntTaitol1) into fonttype1 to fonttype4; the $ and
    ''' root branches of the renderers use fnti, fnt, fntt and fntcc directly, so they ignore that
    ''' choice.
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
    ''' pen1b draws fraction bars, root overlines, arcs, rules and the name box; pen2b draws the
    ''' heavier rules of layout 3.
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
    ''' Per-set settings copied from Form61 in Form64_Load. Index 1 picks the layout (1, 3 or 4,
    ''' with 2 and 22 drawn as 1) and index 10 set to 3 lengthens the rule in layout 4 by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer texts: layout 3 draws monkotas(1) to monkotas(4) beside each question and again after
    ''' "=", and layout 4 draws monkotas(7) to monkotas(10) under the fraction parts in the answer
    ''' half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Question strings. Index 0 is the heading drawn in both halves; layouts 1 and 4 read indexes
    ''' 7 to 10 and layout 3 reads 1 to 4. Only indexes 0 to 100 are filled from Form61, so 101 to
    ''' 120 stay Nothing.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Worked-step strings. Layout 1 reads n+6, n+16 and n+26 for question n as up to three "="
    ''' lines; layout 3 reads n+40 to n+80 in steps of 10 as stacked rows.
    ''' </summary>
    Public monstkota(100) As String
    ''' <summary>
    ''' The loops in Form64_Load declare their own monnum counter, so they leave this field
    ''' unchanged.
    ''' </summary>
    Public monnum As Integer
    ''' <summary>
    ''' Role fonts set once in Form64_Load: fonttype1 is body text, fonttype2 the small digits,
    ''' fonttype3 the italic face for letters, fonttype4 the title. They are Nothing until Load
    ''' runs, so gyou2 and gyou23 must not be called earlier.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in the Shift_JIS encoding, where a half-width character takes one byte and a
    ''' full-width one two: "A" gives 1, "あ" gives 2. gyou2 and gyou23 compare this with the string
    ''' length to choose the narrow 14 px or the wide 28 px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter: sRight("abcde",
    ''' 2) is "de", sRight("ab", 5) is "ab". A negative length passes the test and makes Substring
    ''' throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter: sLeft("abcde",
    ''' 2) is "ab", sLeft("ab", 5) is "ab". A negative length makes Substring throw, as in sRight.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
            ByVal iLength As Integer) As String
        '文字数
        If iLength <= stTarget.Length Then
            Return (stTarget.Substring(0, iLength))
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Prints the image shown in PictureBox1. The print dialog comes first and the page setup
    ''' dialog second; pd.Print runs only when both return OK, and Cancel in either ends without
    ''' printing. All three objects are disposed afterwards whichever way the dialogs end.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        'プリンタの情報
        Dim pd As New System.Drawing.Printing.PrintDocument()

        'PrintPageイベントハンドラを追加する
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷のダイアログ
        Dim ppd As New PrintDialog()
        ppd.Document = pd

        'ページ設定のダイアログを表示する
        Dim ps As New PageSetupDialog()
        ps.Document = pd
        ' Because ps.Document is pd, ps.PageSettings comes from the document, so the margins set
        ' next reach e.MarginBounds in pd_PrintPage. Margin values are in hundredths of an inch,
        ' so 150 is 1.5 inches per side; EnableMetric lets the dialog convert them when it shows
        ' millimetres.
        ps.EnableMetric = True

        '印刷のマージン値指定
        ps.PageSettings.Margins.Top = 150
        ps.PageSettings.Margins.Bottom = 150
        ps.PageSettings.Margins.Right = 150
        ps.PageSettings.Margins.Left = 150

        '印刷のダイアログを表示する
        If ppd.ShowDialog() = DialogResult.OK Then
            'ページ設定のダイアログを表示する
            If ps.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If
        ps.Dispose()
        ppd.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the whole PictureBox1 image into the margin rectangle, stretched to its width and
    ''' height without keeping the 1310:1940 ratio. HasMorePages is False, so each job prints one
    ''' page. With no image in PictureBox1, DrawImage throws ArgumentNullException.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object,
     ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim myMarginBounds As Rectangle = e.MarginBounds

        e.Graphics.DrawImage(PictureBox1.Image, myMarginBounds)

        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a brace stretched to a chosen height onto img3: "{" goes into a white 30x60 scratch
    ''' bitmap, which is then scaled into a box 30 px wide and bai px high, placed 10 px left of and
    ''' 13 px above (xx, yy). With bai 120 the brace comes out twice its drawn height, and the white
    ''' background covers whatever lay under that box.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        'モニターよりプリント
        Dim img_temp As New Bitmap(30, 60)                  'ダウンサイジング用
        Dim g_temp As Graphics = Graphics.FromImage(img_temp)
        g_temp.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g_temp.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img_temp, xx - 10, yy - 13, 30, bai)
        g_temp.Dispose()
        img_temp.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko but drawn through g, so the brace lands on the sheet image img.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        'モニターよりプリント
        Dim img_temp As New Bitmap(30, 60)                  'ダウンサイジング用
        Dim g_temp As Graphics = Graphics.FromImage(img_temp)
        g_temp.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g_temp.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img_temp, xx - 10, yy - 13, 30, bai)
        g_temp.Dispose()
        img_temp.Dispose()
    End Sub


    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim xn As Integer
        Dim kaigyou As Integer
        Dim ln As Integer
        Dim dn As Integer
        Dim rn As Integer
        Dim ruutoflag As Integer
        Dim nsubyou As Integer
        Dim sn As Integer
        Dim snn As Integer
        Dim snnn As Integer
        Dim gjtemp As Integer
        Dim ruuto As Boolean
        Dim sss, ssn, stt As String
        Dim gaisuuS, gaisuuE As String
        Dim sss1, sss2 As Integer
        Dim gij, gk, gasunindai As Integer
        ' Scratch image for the tall bracket tokens: a bracket is drawn near its top and the
        ' 50x100 image is then drawn at 50x200 on g, doubling its height.
        Dim img_temp As New Bitmap(50, 100)                  'ダウンサイジング用
        Dim g_temp As Graphics = Graphics.FromImage(img_temp)
        ruuto = False
        ' kaigyou is the step added to yy at each wrap; text on the first line is drawn 12 px
        ' below the yy passed in.
        kaigyou = 40                 '行の長さ行端  12 
        yy = 12 + yy
        xn = 0
        ln = 0
        For sn = 1 To st.Length
            ' Þ and Ý switch ruuto on and off; neither draws nor advances. ruuto only moves plain
            ' denominator characters of a later # fraction 4 px lower, and the ß and á denominator
            ' tokens also turn it on for the rest of the call.
            If Strings.Left(st, 1) = "Þ" Then                          'ルートの終わりの印 ① ルート内文字
                ruuto = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ruuto = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, sn) < "{" Then      '変数を斜体にする
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xn, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xn = xn + 22
                Else
                    xn = xn + 15
                End If

                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "$" Then                      '変数を斜体にする
                ' $text$ draws the enclosed text in one call with fnti and advances 32 px per
                ' character. After the leading $ is cut, st gets three spaces, the text is removed
                ' and sss.Length+2 more spaces are added, leaving the closing $ at the front for
                ' the removal at the loop end. Example "$ab$c": sss is "ab", xn grows 64 and ln 2.
                ' Without a closing $, IndexOf gives -1 and Strings.Left throws ArgumentException.
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("$")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g.DrawString(sss, fnti, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + sss.Length * 32
                ln = ln + sss.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 in fonttype2, raised 12 px; each takes 12 px and one
                ' unit.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a small 3 or 4 on the line itself rather than raised, with the same
                ' 12 px advance.
                g.DrawString("3", fonttype2, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Í, Ì, Ú and Ù give tall (, ), { and }: the glyph goes into the cleared top of
                ' img_temp at x -7 for openers and -4 for closers, then the image is drawn at
                ' 50x200 on g from 12 px above the line, twice its height. Openers advance 11 px,
                ' closers 12 px (14-5+3).
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g_temp.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img_temp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g_temp.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img_temp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g_temp.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img_temp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g_temp.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img_temp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "&" Then                      'ルートの終わりの印 √
                ' &text& draws a root: √ in fnt with a 19 px advance, then each enclosed character
                ' with its own width (letters in italic at 18 px, ^ as a small 2 at 10 px,
                ' characters from "'" up to "9" at 15 px, anything else 23 px), then the overline.
                ' st is trimmed and padded as for $.
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("&")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g.DrawString("√", fnt, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 19
                ln = ln + 1
                stt = sss
                For snnn = 1 To sss.Length
                    If Strings.Left(stt, 1) >= "a" And Strings.Left(stt, sn) < "{" Then      '変数を斜体にする
                        g.DrawString(Strings.Left(stt, 1), fonttype3, Brushes.Black, xx + xn, yy - 6 + 3)    'P=2, P=1.75
                        If Strings.Left(stt, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xn = xn + 18
                        Else
                            xn = xn + 18
                        End If
                        ln = ln + 1
                    Else
                        If Strings.Left(stt, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                            xn = xn + 10
                            ln = ln + 1
                        ElseIf Strings.Left(stt, 1) >= "'" And Strings.Left(stt, 1) < ":" Then       'ルート内文字
                            g.DrawString(Strings.Left(stt, 1), fonttype1, Brushes.Black, xx + xn, yy - 6 + 7)    'P=2, P=1.75
                            xn = xn + 15
                            ln = ln + 1
                        Else
                            g.DrawString(Strings.Left(stt, 1), fonttype1, Brushes.Black, xx + xn, yy - 6 + 7)    'P=2, P=1.75
                            xn = xn + 23
                            ln = ln + 1
                        End If
                    End If
                    stt = stt.Remove(0, 1)
                Next
                ' The overline starts 16 px per enclosed character back from the end, plus 10, and
                ' ends 5 px past the end, 1 px below yy. Example "&12&": the digits take 30 px
                ' after the √, and the line spans xx+xn-22 to xx+xn+5, starting 8 px into the
                ' first digit.
                g.DrawLine(pen1b, xx + xn - sss.Length * 16 + 10, yy + 1, xx + xn + 5, yy + 1)    'ルートの始まり行

            ElseIf Strings.Left(st, 1) = "@" Then                      'ルートの終わりの印 √
                ' @text@ draws the enclosed text as one string in fonttype1 and advances a flat 16
                ' px per character, with the same trimming and padding as $.
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("@")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g.DrawString(sss, fonttype1, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + sss.Length * 16
                ln = ln + sss.Length
            ElseIf Strings.Left(st, 1) = "¢" Then                      'ルートの終わりの印 √
                ' ¢text¢ draws the text like @ and adds an arc over it: an ellipse 10 px high,
                ' starting at 185° and sweeping 170°, so it bows over the top. It is 24 px wide
                ' for two characters and 36 px for any other length. Example "¢ab¢": the arc
                ' starts at xx+xn+8, is 24 px wide, and xn grows 32.
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("¢")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g.DrawString(sss, fonttype1, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                If sss.Length = 2 Then
                    g.DrawArc(pen1b, xx + xn + 8, yy - 2, 12 * 2, 10, 180 + 5, 170)   'カッコ
                Else
                    g.DrawArc(pen1b, xx + xn + 8, yy - 2, 12 * 3, 10, 180 + 5, 170)   'カッコ
                End If
                xn = xn + sss.Length * 16
                ln = ln + sss.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - 10 px apart to form ±, with a 17 px advance.
                g.DrawString("+", fonttype1, Brushes.Black, xx + xn + 3, yy - 2)    'P=2, P=1.75
                g.DrawString("-", fonttype1, Brushes.Black, xx + xn + 3, yy + 8)    'P=2, P=1.75
                xn = xn + 17
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the line, not raised, with a 12 px advance.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "#" Then                      '分数の表示 √
                ' #num/den# draws a stacked fraction. The numerator is the text up to /, the
                ' denominator the text up to the next #; each cut is followed by padding, the
                ' later two each holding a full-width space that costs 28 px and 2 units if
                ' reached, and the closing # stays at the front for the removal at the loop end.
                ' Example "#3/4#": gaisuuS "3", gaisuuE "4". A missing / or # gives IndexOf -1 and
                ' Strings.Left throws.
                st = st.Remove(0, 1) + "  "                 ' # 6 / 8 #    5  ３$3
                snn = st.IndexOf("/")
                gaisuuS = Strings.Left(st, snn)
                st = st.Remove(0, snn + 1) + "                   　  "
                snn = st.IndexOf("#")
                gaisuuE = Strings.Left(st, snn)
                st = st.Remove(0, snn) + "                    　 "
                xn = xn + 2
                ' A numerator exactly "0" collapses to a single 0, and a denominator exactly "1"
                ' puts the numerator on the line; only these exact strings match, so "00" or "01"
                ' still stack.
                If gaisuuS = "0" Then       '分数の分子が０
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                    xn = xn + 15     'QED  
                    ln = ln + 1
                ElseIf gaisuuE = "1" Then       '分数の分母が１
                    g.DrawString(gaisuuS, fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                    xn = xn + gaisuuS.Length * 15     'QED  
                    ln = ln + gaisuuS.ToString.Length
                ElseIf gaisuuS.ToString.Length < gaisuuE.ToString.Length Then
                    '分数 左が右より短い
                    gasunindai = (gaisuuE.ToString.Length - gaisuuS.ToString.Length) * 7
                    ' Numerator shorter than denominator: gasunindai shifts it right 7 px per
                    ' missing character, half the 14 px step, so it sits centred. Example "1/12":
                    ' shift 7. Numerator characters go 12 px above the line, and gij holds the
                    ' next x.
                    gij = xx + xn + 5
                    ruutoflag = 0
                    dn = 0
                    gjtemp = 0
                    nsubyou = 0
                    gk = 0
                    ' √ in the numerator adds 17 px and records dn, where an overline would start,
                    ' 3 px further on; ruutoflag becomes 6 and nsubyou 2. A + or - met after a √
                    ' records gk 5 px into that sign.
                    For rn = 0 To gaisuuS.Length - 1
                        If gaisuuS.Substring(rn, 1) = "√" Then       'ルートの始まりの印
                            g.DrawString("√", fonttype1, Brushes.Black, gij + gasunindai, yy - 12)    'P=2, P=1.75
                            dn = gij + 15 + 5
                            gij = gij + 15 + 2
                            ruutoflag = 6
                            nsubyou = 2
                            sss1 = gij
                            sss2 = gaisuuS.Length - gaisuuS.IndexOf("√")
                        ElseIf gaisuuS.Substring(rn, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, gij + gasunindai, yy - 14)    'P=2, P=1.75
                            g.DrawString("-", fonttype1, Brushes.Black, gij + gasunindai, yy - 4)    'P=2, P=1.75
                            gij = gij + 14
                        ElseIf gaisuuS.Substring(rn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, gij + gasunindai + 4, yy - 12)    'P=2, P=1.75
                            gij = gij + 10
                        ElseIf gaisuuS.Substring(rn, 1) >= "a" And gaisuuS.Substring(rn, 1) <= "z" Then
                            g.DrawString(gaisuuS.Substring(rn, 1), fonttype3, Brushes.Black, gij + gasunindai, yy - 12 - 5 + 2)    'P=2, P=1.75
                            gij = gij + 14
                        Else
                            g.DrawString(gaisuuS.Substring(rn, 1), fonttype1, Brushes.Black, gij + gasunindai, yy - 12)    'P=2, P=1.75
                            gij = gij + 14
                        End If
                        If ruutoflag = 6 Then
                            If gaisuuS.Substring(rn, 1) = "+" Or gaisuuS.Substring(rn, 1) = "-" Then
                                gk = gij + 5 - 14
                            End If
                        End If
                    Next
                    ' This numerator overline is drawn whenever the numerator holds √. It
                    ' starts just after the √ and is 15 px per character from the √ to the end,
                    ' less 7. Example "2√3": 23 px.
                    If gaisuuS.IndexOf("√") >= 0 Then    'あればルート空け
                        g.DrawLine(pen1b, sss1 + gasunindai, yy - 11, sss1 + gasunindai + 15 * sss2 - 7, yy - 11)
                    End If
                    ' Denominator characters sit on a fixed 15 px grid from xx+xn+5, 11 px below
                    ' the line. ß and á draw a √ 4 px lower and an overline of 10 or 25 px
                    ' starting 25 px after it; from then on ruuto is True and later plain
                    ' characters drop 4 px to match.
                    For rn = 0 To gaisuuE.Length - 1
                        If gaisuuE.Substring(rn, 1) >= "a" And gaisuuE.Substring(rn, 1) <= "z" Then
                            g.DrawString(gaisuuE.Substring(rn, 1), fonttype3, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 12 - 5 + 2)    'P=2, P=1.75
                        ElseIf gaisuuE.Substring(rn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 12 + 2)    'P=2, P=1.75
                        ElseIf gaisuuE.Substring(rn, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 8)    'P=2, P=1.75
                            ruuto = True
                            g.DrawLine(pen1b, xx + xn + 15 + 15 * (rn + 1), 25 + yy - 9, xx + xn + 15 + 15 * (rn + 1) + 10, 25 + yy - 9)
                        ElseIf gaisuuE.Substring(rn, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 8)    'P=2, P=1.75
                            ruuto = True
                            g.DrawLine(pen1b, xx + xn + 15 + 15 * (rn + 1), 25 + yy - 9, xx + xn + 15 + 15 * (rn + 1) + 25, 25 + yy - 9)
                        ElseIf ruuto = False Then
                            g.DrawString(gaisuuE.Substring(rn, 1), fonttype1, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 12)    'P=2, P=1.75
                        Else
                            g.DrawString(gaisuuE.Substring(rn, 1), fonttype1, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 8)    'P=2, P=1.75
                        End If
                    Next
                    'ガイスウの長さを計算
                    gasunindai = gaisuuE.ToString.Length * 13 + 5
                    ' Bar at yy+13, from 5 px into the fraction to 13 px per denominator character
                    ' plus 18. Example "1/12": the bar ends at xx+xn+44, xn grows 43, and ln grows
                    ' by the denominator length plus 1.
                    g.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + gasunindai + 13, 25 + yy - 12)

                    xn = xn + gasunindai + 7 + 5
                    ln = ln + gaisuuE.ToString.Length + 1
                Else
                    '分数 左が右より長いか等しい
                    'gasunindai = 分数用空白
                    gasunindai = (gaisuuS.ToString.Length - gaisuuE.ToString.Length) * 7
                    ' Numerator as long as or longer than the denominator: the numerator starts
                    ' unshifted at xx+xn+5, and the denominator moves right by gasunindai, 7 px
                    ' per extra numerator character, plus nsubyou when a √ is present.
                    gij = xx + xn + 5
                    ruutoflag = 0
                    dn = 0
                    gjtemp = 0
                    nsubyou = 0
                    gk = 0
                    For rn = 0 To gaisuuS.Length - 1
                        If gaisuuS.Substring(rn, 1) = "√" Then       'ルートの始まりの印
                            g.DrawString("√", fonttype1, Brushes.Black, gij, yy - 12)    'P=2, P=1.75
                            dn = gij + 15 + 5
                            gij = gij + 15 + 2
                            ruutoflag = 6
                            nsubyou = 2
                        ElseIf gaisuuS.Substring(rn, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, gij, yy - 14)    'P=2, P=1.75
                            g.DrawString("-", fonttype1, Brushes.Black, gij, yy - 4)    'P=2, P=1.75
                            gij = gij + 14
                        ElseIf gaisuuS.Substring(rn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, gij + 4, yy - 12)    'P=2, P=1.75
                            gij = gij + 10
                        ElseIf gaisuuS.Substring(rn, 1) >= "a" And gaisuuS.Substring(rn, 1) <= "z" Then '変数を斜体にする
                            g.DrawString(gaisuuS.Substring(rn, 1), fonttype3, Brushes.Black, gij, yy - 12 - 5)    'P=2, P=1.75
                            gij = gij + 14
                        Else
                            g.DrawString(gaisuuS.Substring(rn, 1), fonttype1, Brushes.Black, gij, yy - 12)    'P=2, P=1.75
                            gij = gij + 14
                        End If
                        If ruutoflag = 6 Then
                            If gaisuuS.Substring(rn, 1) = "+" Or gaisuuS.Substring(rn, 1) = "-" Then
                                gk = gij + 5 - 14
                            End If
                        End If
                    Next
                    ' With a √ in the numerator the overline runs from dn and stops at gk when a +
                    ' or - followed the √, leaving the sign and what follows uncovered; otherwise
                    ' it reaches 5 px past the last character. Example "√3+1" with G = xx+xn+5 at
                    ' entry: dn is G+20 and gk is G+36, so only the 3 is covered.
                    If ruutoflag = 6 Then
                        gjtemp = gij + 5
                        If gjtemp > gk And gk > 0 Then
                            g.DrawLine(pen1b, dn, yy - 11, gk, yy - 11)
                        Else
                            g.DrawLine(pen1b, dn, yy - 11, gjtemp, yy - 11)
                        End If
                    End If
                    For rn = 0 To gaisuuE.Length - 1
                        If gaisuuE.Substring(rn, 1) >= "a" And gaisuuE.Substring(rn, 1) <= "z" Then
                            g.DrawString(gaisuuE.Substring(rn, 1), fonttype3, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 12 - 5 + 2)    'P=2, P=1.75
                        ElseIf gaisuuE.Substring(rn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 12 + 2)    'P=2, P=1.75
                        ElseIf gaisuuE.Substring(rn, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 8)    'P=2, P=1.75
                            ruuto = True
                            g.DrawLine(pen1b, xx + xn + 15 + gasunindai + nsubyou + 15 * (rn + 1), 25 + yy - 9, xx + xn + 15 + gasunindai + nsubyou + 15 * (rn + 1) + 10, 25 + yy - 9)
                        ElseIf gaisuuE.Substring(rn, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 8)    'P=2, P=1.75
                            ruuto = True
                            g.DrawLine(pen1b, xx + xn + 15 + gasunindai + nsubyou + 15 * (rn + 1), 25 + yy - 9, xx + xn + 15 + gasunindai + nsubyou + 15 * (rn + 1) + 25, 25 + yy - 9)
                        ElseIf ruuto = False Then
                            g.DrawString(gaisuuE.Substring(rn, 1), fonttype1, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 12)    'P=2, P=1.75
                        Else
                            g.DrawString(gaisuuE.Substring(rn, 1), fonttype1, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 8)    'P=2, P=1.75
                        End If
                    Next
                    ' Bar width is 14 px per numerator character plus 12, plus 6 more with a √,
                    ' and xn then grows by that same width. Example "√3+1" over "2": the bar runs
                    ' from xx+xn+5 to xx+xn+74 and xn grows 74.
                    gasunindai = gaisuuS.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + gasunindai + 7 + ruutoflag, 25 + yy - 12)

                    xn = xn + gasunindai + 7 + 5 + ruutoflag - 5
                    ln = ln + gaisuuS.ToString.Length + 1
                End If

            Else
                ' Any other character is drawn as is in fonttype1. One Shift_JIS byte means
                ' half-width: 14 px and 1 unit. Two bytes mean full-width: 28 px and 2 units,
                ' except "°", which advances only 12 px but still counts 2.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xn = xn + 14
                    ln = ln + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xn = xn + 12
                    Else
                        xn = xn + 28
                    End If
                    ln = ln + 2
                End If
            End If
            ' Wrap test: ln counts half-width units, so with su 20 a line breaks after 40 units
            ' (20 full-width characters) or once xn passes 540 px, whichever comes first. The test
            ' runs after the character is drawn, so the last character on a line can pass the
            ' limit.
            If ln >= su * 2 Or xn > 27 * su Then
                ' A 。 ， , or ｡ that would start the next line is drawn at the end of this one
                ' instead; st gains one space and loses its first character, so the removal at the
                ' loop end consumes that punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                dn = xn
                ln = 0
                yy = yy + kaigyou
                xn = 0

            End If
            st = st.Remove(0, 1)
        Next
        g_temp.Dispose()
        img_temp.Dispose()
    End Sub

    ''' <summary>
    ''' Same token syntax and wrapping as gyou2, drawn on g3. It has no Þ/Ý switch, no ß/á
    ''' denominator roots. Inside &amp; roots it
    ''' uses fixed fonts rather than the bold/regular set.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim xn As Integer
        Dim kaigyou As Integer
        Dim ln As Integer
        Dim dn As Integer
        Dim rn As Integer
        Dim ruutoflag As Integer
        Dim nsubyou As Integer
        Dim sn As Integer
        Dim snn As Integer
        Dim snnn As Integer
        Dim gjtemp As Integer
        Dim sss, ssn, stt As String
        Dim gaisuuS, gaisuuE As String
        Dim gij, gk, gasunindai As Integer
        Dim img_temp As New Bitmap(50, 100)                  'ダウンサイジング用
        Dim g_temp As Graphics = Graphics.FromImage(img_temp)
        kaigyou = 40                 '行の長さ行端  12 
        yy = 12 + yy
        xn = 0
        ln = 0
        For sn = 1 To st.Length
            ' Letters are recognised by a plain a to z range here and drawn in fonttype3 with the
            ' same 22 or 15 px widths as gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then      '変数を斜体にする
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xn, yy - 6 + 2)    'P=2, P=1.75
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xn = xn + 22
                Else
                    xn = xn + 15

                End If
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "$" Then                      '変数を斜体にする
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("$")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g3.DrawString(sss, fnti, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + sss.Length * 32
                ln = ln + sss.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The tall bracket tokens clear the whole 50x100 scratch image before drawing,
                ' then stretch it to 50x200 on g3.
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g_temp.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img_temp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g_temp.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img_temp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g_temp.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img_temp, xx + xn + 5, yy - 12, 50, 200)
                xn = xn + 11
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g_temp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g_temp.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img_temp, xx + xn + 3, yy - 12, 50, 200)
                xn = xn + 14 - 5 + 3
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "&" Then   'ルートの終わりの印 √
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("&")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g3.DrawString("√", fnt, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 19
                ln = ln + 1
                stt = sss
                For snnn = 1 To sss.Length
                    ' Inside a root, letters use fntcc and other characters fnt, whatever
                    ' Form64_Load chose for fonttype1 and fonttype3.
                    If Strings.Left(stt, 1) >= "a" And Strings.Left(stt, sn) < "{" Then      '変数を斜体にする
                        g3.DrawString(Strings.Left(stt, 1), fntcc, Brushes.Black, xx + xn, yy - 6 + 3)    'P=2, P=1.75
                        If Strings.Left(stt, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xn = xn + 18
                        Else
                            xn = xn + 18
                        End If
                        ln = ln + 1
                    Else
                        If Strings.Left(stt, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                            xn = xn + 10
                            ln = ln + 1
                        ElseIf Strings.Left(stt, 1) >= "'" And Strings.Left(stt, 1) < ":" Then       'ルート内文字
                            g3.DrawString(Strings.Left(stt, 1), fnt, Brushes.Black, xx + xn, yy - 6 + 7)    'P=2, P=1.75
                            xn = xn + 15
                            ln = ln + 1
                        Else
                            g3.DrawString(Strings.Left(stt, 1), fnt, Brushes.Black, xx + xn, yy - 6 + 7)    'P=2, P=1.75
                            xn = xn + 23
                            ln = ln + 1
                        End If
                    End If
                    stt = stt.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + xn - sss.Length * 16 + 10, yy + 1, xx + xn + 5, yy + 1)    'ルートの始まり行
            ElseIf Strings.Left(st, 1) = "@" Then                      'ルートの終わりの印 √
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("@")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g3.DrawString(sss, fonttype1, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + sss.Length * 16
                ln = ln + sss.Length
            ElseIf Strings.Left(st, 1) = "¢" Then                      'ルートの終わりの印 √
                st = st.Remove(0, 1) + "   "
                snn = st.IndexOf("¢")
                sss = Strings.Left(st, snn)
                ssn = ""
                For snnn = 1 To sss.Length + 2
                    ssn = ssn + " "
                Next
                st = st.Remove(0, snn) + ssn
                g3.DrawString(sss, fonttype1, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                If sss.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xn + 8, yy - 2, 12 * 2, 10, 180 + 5, 170)   'カッコ
                Else
                    g3.DrawArc(pen1b, xx + xn + 8, yy - 2, 12 * 3, 10, 180 + 5, 170)   'カッコ
                End If
                xn = xn + sss.Length * 16
                ln = ln + sss.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xn + 3, yy - 2)    'P=2, P=1.75
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xn + 3, yy + 8)    'P=2, P=1.75
                xn = xn + 17
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xn + 3, yy)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xn + 3, yy - 12)    'P=2, P=1.75
                xn = xn + 12
                ln = ln + 1
            ElseIf Strings.Left(st, 1) = "#" Then                      '分数の表示 √
                st = st.Remove(0, 1) + "  "                 ' # 6 / 8 #    5  ３$3．
                snn = st.IndexOf("/")
                gaisuuS = Strings.Left(st, snn)
                st = st.Remove(0, snn + 1) + "                   　  "
                snn = st.IndexOf("#")
                gaisuuE = Strings.Left(st, snn)
                st = st.Remove(0, snn) + "                    　 "
                xn = xn + 2
                If gaisuuS = "0" Then       '分数の分子が０
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                    xn = xn + 15     'QED  
                    ln = ln + 1
                ElseIf gaisuuE = "1" Then       '分数の分母が１
                    g3.DrawString(gaisuuS, fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                    xn = xn + gaisuuS.Length * 15     'QED  
                    ln = ln + gaisuuS.ToString.Length
                ElseIf gaisuuS.ToString.Length < gaisuuE.ToString.Length Then
                    '分数 左が右より短い
                    gasunindai = (gaisuuE.ToString.Length - gaisuuS.ToString.Length) * 7
                    gij = xx + xn + 5
                    ruutoflag = 0
                    dn = 0
                    gjtemp = 0
                    nsubyou = 0
                    gk = 0
                    For rn = 0 To gaisuuS.Length - 1
                        If gaisuuS.Substring(rn, 1) = "√" Then       'ルートの始まりの印
                            g3.DrawString("√", fonttype1, Brushes.Black, gij + gasunindai, yy - 12)    'P=2, P=1.75
                            dn = gij + 15 + 5
                            gij = gij + 15 + 2
                            ' In this branch the numerator overline is drawn as soon as √ is met,
                            ' 15 px per character from the √ to the end, less 7, so "√10" gives 38
                            ' px; a later + or - does not shorten it.
                            g3.DrawLine(pen1b, gij + gasunindai, yy - 11, gij + gasunindai + 15 * (gaisuuS.Length - rn) - 7, yy - 11)
                            ruutoflag = 6
                            nsubyou = 2
                        ElseIf gaisuuS.Substring(rn, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, gij + gasunindai, yy - 14)    'P=2, P=1.75
                            g3.DrawString("-", fonttype1, Brushes.Black, gij + gasunindai, yy - 4)    'P=2, P=1.75
                            gij = gij + 14
                        ElseIf gaisuuS.Substring(rn, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, gij + gasunindai + 4, yy - 12)    'P=2, P=1.75
                            gij = gij + 10
                        ElseIf gaisuuS.Substring(rn, 1) >= "a" And gaisuuS.Substring(rn, 1) <= "z" Then
                            g3.DrawString(gaisuuS.Substring(rn, 1), fonttype3, Brushes.Black, gij + gasunindai, yy - 12 - 5 + 2)    'P=2, P=1.75
                            gij = gij + 14
                        Else
                            g3.DrawString(gaisuuS.Substring(rn, 1), fonttype1, Brushes.Black, gij + gasunindai, yy - 12)    'P=2, P=1.75
                            gij = gij + 14
                        End If
                        If ruutoflag = 6 Then
                            If gaisuuS.Substring(rn, 1) = "+" Or gaisuuS.Substring(rn, 1) = "-" Then
                                gk = gij + 5 - 14
                            End If
                        End If
                    Next
                    ' Denominators here tell letters apart from other characters only, so ^, ß and
                    ' á are drawn as plain characters on the 15 px grid.
                    For rn = 0 To gaisuuE.Length - 1
                        If gaisuuE.Substring(rn, 1) >= "a" And gaisuuE.Substring(rn, 1) <= "z" Then
                            g3.DrawString(gaisuuE.Substring(rn, 1), fonttype3, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 12 - 5 + 2)    'P=2, P=1.75
                        Else
                            g3.DrawString(gaisuuE.Substring(rn, 1), fonttype1, Brushes.Black, xx + xn + 5 + 15 * rn, 23 + yy - 12)    'P=2, P=1.75
                        End If
                    Next
                    'ガイスウの長さを計算
                    gasunindai = gaisuuE.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + gasunindai + 13, 25 + yy - 12)
                    xn = xn + gasunindai + 7 + 5
                    ln = ln + gaisuuE.ToString.Length + 1
                Else
                    '分数 左が右より長いか等しい
                    'gasunindai = 分数用空白
                    gasunindai = (gaisuuS.ToString.Length - gaisuuE.ToString.Length) * 7
                    gij = xx + xn + 5
                    ruutoflag = 0
                    dn = 0
                    gjtemp = 0
                    nsubyou = 0
                    gk = 0
                    For rn = 0 To gaisuuS.Length - 1
                        If gaisuuS.Substring(rn, 1) = "√" Then       'ルートの始まりの印
                            g3.DrawString("√", fonttype1, Brushes.Black, gij, yy - 12)    'P=2, P=1.75
                            dn = gij + 15 + 5
                            gij = gij + 15 + 2
                            ruutoflag = 6
                            nsubyou = 2
                        ElseIf gaisuuS.Substring(rn, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, gij, yy - 14)    'P=2, P=1.75
                            g3.DrawString("-", fonttype1, Brushes.Black, gij, yy - 4)    'P=2, P=1.75
                            gij = gij + 14
                        ElseIf gaisuuS.Substring(rn, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, gij + 4, yy - 12)    'P=2, P=1.75
                            gij = gij + 10
                        ElseIf gaisuuS.Substring(rn, 1) >= "a" And gaisuuS.Substring(rn, 1) <= "z" Then '変数を斜体にする
                            g3.DrawString(gaisuuS.Substring(rn, 1), fonttype3, Brushes.Black, gij, yy - 12 - 5 + 2)    'P=2, P=1.75
                            gij = gij + 14
                        Else
                            g3.DrawString(gaisuuS.Substring(rn, 1), fonttype1, Brushes.Black, gij, yy - 12)    'P=2, P=1.75
                            gij = gij + 14
                        End If
                        If ruutoflag = 6 Then
                            If gaisuuS.Substring(rn, 1) = "+" Or gaisuuS.Substring(rn, 1) = "-" Then
                                gk = gij + 5 - 14
                            End If
                        End If
                    Next
                    If ruutoflag = 6 Then
                        gjtemp = gij + 5
                        If gjtemp > gk And gk > 0 Then
                            g3.DrawLine(pen1b, dn, yy - 11, gk, yy - 11)
                        Else
                            g3.DrawLine(pen1b, dn, yy - 11, gjtemp, yy - 11)
                        End If
                    End If
                    For rn = 0 To gaisuuE.Length - 1
                        If gaisuuE.Substring(rn, 1) >= "a" And gaisuuE.Substring(rn, 1) <= "z" Then
                            g3.DrawString(gaisuuE.Substring(rn, 1), fonttype3, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 12 - 5 + 2)    'P=2, P=1.75
                        Else
                            g3.DrawString(gaisuuE.Substring(rn, 1), fonttype1, Brushes.Black, xx + xn + 5 + gasunindai + nsubyou + 15 * rn, 23 + yy - 12)    'P=2, P=1.75
                        End If
                    Next
                    gasunindai = gaisuuS.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + xn + 5, 25 + yy - 12, xx + xn + gasunindai + 7 + ruutoflag, 25 + yy - 12)
                    xn = xn + gasunindai + 7 + 5 + ruutoflag - 5
                    ln = ln + gaisuuS.ToString.Length + 1
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xn = xn + 14
                    ln = ln + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xn = xn + 12
                    Else
                        xn = xn + 28
                    End If
                    ln = ln + 2
                End If
            End If
            ' With the su 35 used for answers this wraps at 70 units or past 945 px.
            If ln >= su * 2 Or xn > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xn, yy)    'P=2, P=1.75
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                dn = xn
                ln = 0
                yy = yy + kaigyou
                xn = 0

            End If
            st = st.Remove(0, 1)
        Next
        g_temp.Dispose()
        img_temp.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the sheet: chooses fonts, copies data from Form61, draws titles and name boxes in
    ''' both halves, renders the chosen layout's questions in the upper half and questions with
    ''' answers from y 1040, then shows img. The font choice comes first because every gyou2 call
    ''' reads fonttype1 to fonttype4.
    ''' </summary>
    Private Sub Form64_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 on Form61 selects the bold set.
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


        Dim a As Integer
        Dim b As Integer
        Dim gaisuuS As String
        Dim gaisuuE As String
        Dim gaisuuD As String
        Dim mondai3 As String
        Dim nobori As Integer
        Dim nobori2 As Integer
        Dim hikaku As Integer

        ' Copies indexes 0 to 100 of the four Form61 arrays, so each must have at least 101
        ' elements or the loop throws IndexOutOfRangeException.
        For hikaku = 0 To 100           'ファイル入力m+1
            mondai(hikaku) = Form61.mondai(hikaku)
            moniti(hikaku) = Form61.moniti(hikaku)
            monstkota(hikaku) = Form61.monstkota(hikaku)
            monkotas(hikaku) = Form61.monkotas(hikaku)
        Next

        ' White background first, since a new Bitmap starts transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 gives a "小テスト" title followed by TextBox1; otherwise TextBox2 alone is the
        ' title, placed further left at x 100.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds the 年 組 番 氏名 line inside a 550x60 box at the top right.
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If


        ' a is the vertical offset of the answer half and b the indent of answer lines; the answer
        ' title repeats the question title with 解答 appended.
        a = 1040
        b = 70
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If

        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If

        ' moniti(1) values 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        If moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' Layout 1: heading mondai(0) wrapped at su 20, then mondai(7) to mondai(10) prefixed with
        ' a full-width number such as (１). Odd numbers go in the left column and even numbers at x
        ' 650; questions 1 and 2 share y 180, and 3 and 4 share y 560.
        If moniti(1) = 1 Then

            gyou2(0, 90, mondai(0), 20)
            For monnum As Integer = 1 To 4
                If monnum Mod 2 = 0 Then
                    gyou2(650, 190 * monnum - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")  " & mondai(monnum + 6), 30)
                Else
                    gyou2(0, 190 * monnum + 190 - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")  " & mondai(monnum + 6), 30)
                End If


            Next
        End If

        ' The answer half repeats layout 1 at y+1040 with su 35, then adds up to three "=" lines
        ' per question from monstkota(n+6), (n+16) and (n+26), indented 70 px, 50 px apart and
        ' starting 50 px below the question; empty entries are skipped.
        If moniti(1) = 1 Then   '解答部
            gyou2(0, 90 + a, mondai(0), 20)
            For monnum As Integer = 1 To 4
                If monnum Mod 2 = 0 Then
                    gyou2(650, 190 * monnum + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")  " & mondai(monnum + 6), 35)
                    If monstkota(monnum + 6) <> "" Then
                        gyou2(b + 650, 190 * monnum + a - 200 + 50, "=" & monstkota(monnum + 6), 35)
                    End If
                    If monstkota(monnum + 10 + 6) <> "" Then
                        gyou2(b + 650, 190 * monnum + a + 50 - 200 + 50, "=" & monstkota(monnum + 10 + 6), 35)
                    End If
                    If monstkota(monnum + 20 + 6) <> "" Then
                        gyou2(b + 650, 190 * monnum + a + 100 - 200 + 50, "=" & monstkota(monnum + 20 + 6), 35)
                    End If

                Else

                    gyou2(0, 190 * monnum + 190 + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")  " & mondai(monnum + 6), 35)
                    If monstkota(monnum + 6) <> "" Then
                        gyou2(b, 190 * monnum + 190 + a - 200 + 50, "=" & monstkota(monnum + 6), 35)
                    End If
                    If monstkota(monnum + 10 + 6) <> "" Then
                        gyou2(b, 190 * monnum + 190 + a + 50 - 200 + 50, "=" & monstkota(monnum + 10 + 6), 35)
                    End If
                    If monstkota(monnum + 20 + 6) <> "" Then
                        gyou2(b, 190 * monnum + 190 + a + 100 - 200 + 50, "=" & monstkota(monnum + 20 + 6), 35)
                    End If

                End If
            Next
        End If




        'end 半角No1
        'start 3番
        If moniti(1) = 3 Then
            ' Layout 3 reads its questions from mondai(1) to mondai(4), in the same two-column
            ' positions as layout 1.
            gyou2(0, 90, mondai(0), 20)
            For monnum As Integer = 1 To 4
                If monnum Mod 2 = 0 Then
                    gyou2(650, 190 * monnum - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")  " & mondai(monnum), 30)
                Else
                    gyou2(0, 190 * monnum + 190 - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")  " & mondai(monnum), 30)
                End If
            Next
        End If

        If moniti(1) = 3 Then
            ' Answer half of layout 3: b puts the working 300 px right of each question.
            ' monkotas(n) sits at b+100 on the question line, monstkota(n+40) to (n+80) follow in
            ' rows 30 px apart with indents from 43 to 210, and three 2 px rules lie under the
            ' rows at +30, +90 and +150. The answer is repeated as "=" plus monkotas(n) 50 px
            ' below the question at x 70 or 720.
            b = 300
            For monnum As Integer = 1 To 4
                If monnum Mod 2 = 0 Then
                    gyou2(650, 190 * monnum + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")" & mondai(monnum), 35)
                    gyou2(b + 650 + 100, 190 * monnum + a - 200, monkotas(monnum), 35)
                    gyou2(b + 650 + 43, 190 * monnum + a - 200 + 30, monstkota(monnum + 40), 35)
                    gyou2(b + 650 + 100, 190 * monnum + a - 200 + 60, monstkota(monnum + 50), 35)
                    gyou2(b + 650 + 150, 190 * monnum + a - 200 + 90, monstkota(monnum + 60), 35)
                    gyou2(b + 650 + 150, 190 * monnum + a - 200 + 120, monstkota(monnum + 70), 35)
                    gyou2(b + 650 + 210, 190 * monnum + a - 200 + 150, monstkota(monnum + 80), 35)
                    gyou2(b + 650 + 210, 190 * monnum + a - 200 + 180, monstkota(monnum + 80), 35)
                    g.DrawLine(pen2b, b + 650 + 100 - 9, 190 * monnum + a - 200 + 40, b + 650 + 300, 190 * monnum + a - 200 + 40)
                    g.DrawLine(pen2b, b + 650 + 100 - 7, 190 * monnum + a - 200 + 100, b + 650 + 300, 190 * monnum + a - 200 + 100)
                    g.DrawLine(pen2b, b + 650 + 100 + 50, 190 * monnum + a - 200 + 160, b + 650 + 300, 190 * monnum + a - 200 + 160)
                    gyou2(720, 190 * monnum + a - 200 + 50, "=" & monkotas(monnum), 35)
                Else
                    gyou2(0, 190 * monnum + 190 + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")" & mondai(monnum), 35)
                    gyou2(b + 100, 190 * monnum + 190 + a - 200, monkotas(monnum), 35)
                    gyou2(b + 43, 190 * monnum + 190 + a - 200 + 30, monstkota(monnum + 40), 35)
                    gyou2(b + 100, 190 * monnum + 190 + a - 200 + 60, monstkota(monnum + 50), 35)
                    gyou2(b + 150, 190 * monnum + 190 + a - 200 + 90, monstkota(monnum + 60), 35)
                    gyou2(b + 150, 190 * monnum + 190 + a - 200 + 120, monstkota(monnum + 70), 35)
                    gyou2(b + 210, 190 * monnum + 190 + a - 200 + 150, monstkota(monnum + 80), 35)
                    gyou2(b + 210, 190 * monnum + 190 + a - 200 + 180, monstkota(monnum + 80), 35)
                    g.DrawLine(pen2b, b + 100 - 9, 190 * monnum + 190 + a - 200 + 40, b + 300, 190 * monnum + 190 + a - 200 + 40)
                    g.DrawLine(pen2b, b + 100 - 9, 190 * monnum + 190 + a - 200 + 100, b + 300, 190 * monnum + 190 + a - 200 + 100)
                    g.DrawLine(pen2b, b + 100 + 50, 190 * monnum + 190 + a - 200 + 160, b + 300, 190 * monnum + 190 + a - 200 + 160)
                    gyou2(70, 190 * monnum + 190 + a - 200 + 50, "=" & monkotas(monnum), 35)
                End If
            Next
        End If


        'start 4番
        a = 0
        ' a and b go back to 0 for the question half of layout 4; nobori2 adds 30 px to its rule
        ' when moniti(10) is 3.
        b = 0
        If moniti(10) = 3 Then
            nobori2 = 30
        Else
            nobori2 = 0
        End If
        ' Layout 4 splits each mondai(n+6) at two backslashes into three parts, so "x\y\z" gives
        ' gaisuuS "x", gaisuuE "y" and gaisuuD "z". A string with fewer than two backslashes gives
        ' IndexOf -1 and Substring throws ArgumentOutOfRangeException.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For monnum As Integer = 1 To 4
                gaisuuS = ""
                gaisuuE = ""
                gaisuuD = ""
                mondai3 = mondai(monnum + 6)
                nobori = mondai3.IndexOf("\")

                gaisuuS = mondai3.Substring(0, nobori)  'ｆのガイスウ
                mondai3 = mondai3.Substring(nobori + 1)
                nobori = mondai3.IndexOf("\")
                gaisuuE = mondai3.Substring(0, nobori)  'ｈのガイスウ
                gaisuuD = mondai3.Substring(nobori + 1)
                ' gaisuuE goes 30 px below the label line at the left, gaisuuS 40 px further right
                ' on the label line, and gaisuuD under gaisuuS, each wrapped at su 15. The 1 px
                ' rule 72 px down is 180 px long, or 210 with nobori2.
                If monnum Mod 2 = 0 Then
                    gyou2(650 + b, 190 * monnum + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + b + 100, 190 * monnum + a - 200 + 30, gaisuuE, 15)
                    gyou2(650 + b + 100 + 40, 190 * monnum + a - 200, gaisuuS, 15)
                    gyou2(650 + b + 100 + 40, 190 * monnum + a - 200 + 30, gaisuuD, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 190 * monnum + a - 200 + 72, 650 + b + 100 + 180 + nobori2, 190 * monnum + a - 200 + 72)
                Else
                    gyou2(0 + b, 190 * monnum + 190 + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + b, 190 * monnum + 190 - 200 + a + 30, gaisuuE, 15)
                    gyou2(100 + b + 40, 190 * monnum + 190 - 200 + a, gaisuuS, 15)
                    gyou2(100 + b + 40, 190 * monnum + 190 - 200 + a + 30, gaisuuD, 15)
                    g.DrawLine(pen1b, 100 + b, 190 * monnum + a + 190 - 200 + 72, 100 + b + 180 + nobori2, 190 * monnum + a + 190 - 200 + 72)
                End If
            Next
        End If

        'start 4番　解答部
        a = 1040
        ' The answer half redraws layout 4 at y+1040 and adds monkotas(n+6) 60 px below the label
        ' line, under gaisuuD.
        b = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For monnum As Integer = 1 To 4
                gaisuuS = ""
                gaisuuE = ""
                gaisuuD = ""
                mondai3 = mondai(monnum + 6)
                nobori = mondai3.IndexOf("\")

                gaisuuS = mondai3.Substring(0, nobori)  '分母のガイスウ
                mondai3 = mondai3.Substring(nobori + 1)
                nobori = mondai3.IndexOf("\")
                gaisuuE = mondai3.Substring(0, nobori)  '分子のガイスウ
                gaisuuD = mondai3.Substring(nobori + 1)
                If monnum Mod 2 = 0 Then
                    gyou2(650 + b, 190 * monnum + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + b + 100, 190 * monnum + a - 200 + 30, gaisuuE, 15)  '数字の部分は１５
                    gyou2(650 + b + 100 + 40, 190 * monnum + a - 200, gaisuuS, 15)
                    gyou2(650 + b + 100 + 40, 190 * monnum + a - 200 + 30, gaisuuD, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 190 * monnum + a - 200 + 72, 650 + b + 100 + 180 + nobori2, 190 * monnum + a - 200 + 72)
                    gyou2(650 + b + 100 + 40, 190 * monnum + a - 200 + 60, monkotas(monnum + 6), 15)
                Else
                    gyou2(0 + b, 190 * monnum + 190 + a - 200, "(" & StrConv(monnum.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + b, 190 * monnum + 190 - 200 + a + 30, gaisuuE, 15)
                    gyou2(100 + b + 40, 190 * monnum + 190 - 200 + a, gaisuuS, 15)
                    gyou2(100 + b + 40, 190 * monnum + 190 - 200 + a + 30, gaisuuD, 15)
                    g.DrawLine(pen1b, 100 + b, 190 * monnum + a + 190 - 200 + 72, 100 + b + 180 + nobori2, 190 * monnum + a + 190 - 200 + 72)
                    gyou2(100 + b + 40, 190 * monnum + a + 190 - 200 + 60, monkotas(monnum + 6), 15)
                End If
            Next
        End If

        ' PictureBox1 gets img itself, so printing and clipboard copying use this same bitmap.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying; on Yes the image goes to the clipboard with copy set to True, so it
    ''' stays available after the application exits. The completion message appears on every Yes,
    ''' also when PictureBox1 has no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ans As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
       MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ans = DialogResult.Yes Then
            With PictureBox1
                If (Not .Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub

End Class
