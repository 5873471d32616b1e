' Builds a worksheet image from question data held on Form11, shows it in PictureBox1, and lets
' the user print it or copy it to the clipboard. On load the form picks a regular or bold font set
' and copies Form11's arrays. It then draws a question half at the top of a 1310x1940 bitmap and
' an answer half 1040 px lower. Each text run goes through gyou2, which walks a string one
' character at a time, turns marker characters into fractions, roots, small digits, arcs and tall
' brackets, and wraps lines by a half-width character count or a pixel width. Printing and copying
' both read PictureBox1.Image, so they use whatever the load step drew.
Imports System.Drawing.Text


Public Class Form13


    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Main drawing surface. Load paints both halves on it through g and then hands it to
    ''' PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)

    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Secondary 300x600 surface written by gyou23 and kakko through g3.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23)


    ''' <summary>
    ''' The regular and bold pairs below are switched into fonttype1 to fonttype4 on load. fnti is
    ''' used by the '$' group and fnt by the root sign of the '&amp;' group.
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
    ''' Only pen1b is used by the drawing in this form: fraction bars, root overlines, arcs, the
    ''' rules in layout 4 and the name box.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random

    ''' <summary>
    ''' Filled from Form11 at load for indexes 0 to 100. mondai(0) is the heading and mondai(1) to
    ''' mondai(6) the questions. moniti(1) selects the layout and moniti(10) lengthens the layout-4
    ''' rule. monstkota holds up to three answer lines per question at i, i + 10 and i + 20.
    ''' monkotas holds one answer per question for layout 4.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Assigned at the start of Form13_Load: fonttype1 for body text, fonttype2 for small digits,
    ''' fonttype3 for italic Latin letters and fonttype4 for titles. gyou2 and gyou23 draw with
    ''' these, so they must run after the assignment.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Byte count in Shift_JIS. gyou2 compares it with the character count to tell a one-byte
    ''' character from a two-byte one. For example, "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ' 右から文字列を取り出す
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length at or above the string length returns the input unchanged. A negative length
        ' pushes the start index past the end, and Substring then raises an exception.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ' 左から文字列を取り出す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length at or above the string length returns the input unchanged. A negative length
        ' makes Substring raise an exception.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Opens the printer dialog first and page setup second, and prints only if both return OK.
    ''' Before page setup opens, all four margins are preset to 150 hundredths of an inch (1.5 inch,
    ''' about 38 mm). EnableMetric makes the dialog show them in millimetres.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdiag As New PrintDialog()
        pdiag.Document = pd
        Dim pset As New PageSetupDialog()
        pset.Document = pd
        pset.EnableMetric = True
        pset.PageSettings.Margins.Top = 150  '上余白
        pset.PageSettings.Margins.Bottom = 150 '下余白
        pset.PageSettings.Margins.Right = 150 '右余白
        pset.PageSettings.Margins.Left = 150 '左余白
        If pdiag.ShowDialog() = DialogResult.OK Then
            If pset.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        ' These run after both dialogs, whether or not Print was called.
        pset.Dispose()
        pdiag.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the whole PictureBox1 image into the margin rectangle. DrawImage with a rectangle
    ''' stretches to that rectangle, so the 1310x1940 bitmap is scaled to the printable area without
    ''' keeping its aspect ratio.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds '印刷する範囲
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False '1枚のみ印刷
    End Sub

    ''' <summary>
    ''' Draws a '{' in fntc on a 30x60 white scratch bitmap, then stretches it onto img3 at 30 px
    ''' wide and bai px tall. The -10 and -13 offsets place the glyph up and to the left of (xx,
    ''' yy). The white fill covers whatever it lands on.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim pg As Graphics = Graphics.FromImage(img1)

        pg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        pg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        pg.Dispose()
        img1.Dispose()
    End Sub


    ''' <summary>
    ''' Same as kakko, but it draws onto img through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim pg As Graphics = Graphics.FromImage(img1)
        pg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        pg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        pg.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the markup string st on img from (xx, yy), wrapping at su full-width characters per
    ''' line. The loop runs once per character of the original st, and each pass consumes the front
    ''' character. Group markers draw their whole content at once, then pad st with spaces so the
    ''' passes the group used up only draw blanks. la is the x offset within the current line and
    ''' count2 its width in half-width units. Both reset on a wrap, and yy then moves down ve1 = 40
    ''' px.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim count2 As Integer
        Dim ve1 As Integer
        Dim ve2 As Integer

        Dim pp As Integer
        Dim ht As Integer
        Dim kk As Integer
        Dim ji As Integer
        Dim sita, ue, owari As Integer
        Dim jo, ueji, nakami, resst As String
        ' Scratch bitmap for the stretched bracket glyphs. It is disposed with its Graphics after
        ' the loop.
        Dim img1 As New Bitmap(50, 100)
        Dim pg As Graphics = Graphics.FromImage(img1)

        ' Set by 'Þ', and by 'ß' or 'á' in a fraction's lower row; cleared by 'Ý'. While set,
        ' plain characters in a fraction's lower row are drawn 4 px lower. The flag carries over
        ' between groups within one call.
        Dim minus As Boolean
        Dim i As Integer
        Dim bagou3, bagou2 As Integer

        Dim la As Integer

        minus = False

        ve1 = 40 '行の間隔
        yy = 12 + yy '中心の位置

        la = 0


        count2 = 0 '合計の文字数(半分)

        Dim len As Integer = st.Length

        For i = 1 To len

            ' Each branch tests only the first character of st. That character is removed at the
            ' end of the pass.
            If Strings.Left(st, 1) = "Þ" Then
                minus = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                minus = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                ' Lower-case letters are drawn in fonttype3. 'm' and 'w' advance 22 px and other
                ' letters 15 px; each counts one half-width unit.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + la, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    la = la + 22
                Else
                    la = la + 15
                End If
                count2 = count2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                ' The $text$ group first drops the opening '$' and pads 3 spaces. It then finds
                ' the closing '$', takes the text in between, and removes that text, leaving the
                ' closing '$' in front for the end-of-pass removal. Finally it pads jo.Length + 2
                ' spaces. Example: "$ab$c" becomes "$c" plus 7 spaces, so "ab" is drawn once. A
                ' missing closing '$' gives IndexOf -1, and Strings.Left then raises an exception.
                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("$")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                ' The group text is drawn as one string in fnti. It advances 32 px and counts one
                ' unit per character.
                g.DrawString(jo, fnti, Brushes.Black, xx + la + 3, yy)

                la = la + jo.Length * 32
                count2 = count2 + jo.Length


            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' 'Ò' and 'Ó' draw a small 2 or 3 raised 12 px. '~' and '¡' draw a small 3 or 4 at
                ' the normal text height. Each advances 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + la + 3, yy)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + la + 3, yy)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Í" Then 'ヘ

                ' Bracket markers draw the glyph into the 50x100 scratch img1 and stretch it to
                ' 50x200, doubling its height. Only the top 35 rows are repainted white before
                ' each glyph.
                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + la + 5, yy - 12, 50, 200)

                la = la + 11
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then  'ヘ

                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + la + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives a 12 px advance for closing brackets, against 11 px for opening
                ' ones.
                la = la + 14 - 5 + 3
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then  'ヘ

                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + la + 5, yy - 12, 50, 200)
                la = la + 11
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then  'ヘ

                pg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                pg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + la + 3, yy - 12, 50, 200)
                la = la + 14 - 5 + 3
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "&" Then  '根号(1部分)
                ' The &text& group uses the same consume-and-pad steps as '$'. The √ is drawn in
                ' fnt and advances 19 px. Inner characters advance by kind: letters 18 px in
                ' fonttype3, '^' a small 2 of 10 px, characters ordered from ''' up to '9' (digits
                ' and ( ) * + , - . /) 15 px, and anything else 23 px.
                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("&")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g.DrawString("√", fnt, Brushes.Black, xx + la + 3, yy)
                la = la + 19
                count2 = count2 + 1
                nakami = jo
                For i2 = 1 To jo.Length
                    If Strings.Left(nakami, 1) >= "a" And Strings.Left(nakami, i) < "{" Then
                        g.DrawString(Strings.Left(nakami, 1), fonttype3, Brushes.Black, xx + la, yy - 6 + 3)
                        If Strings.Left(nakami, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            la = la + 18
                        Else
                            la = la + 18
                        End If
                        count2 = count2 + 1
                    ElseIf Strings.Left(nakami, 1) = "^" Then 'ヘ
                        g.DrawString("2", fntt, Brushes.Black, xx + la, yy)
                        la = la + 10
                        count2 = count2 + 1

                    ElseIf Strings.Left(nakami, 1) >= "'" And Strings.Left(nakami, 1) < ":" Then 'ヘ
                        g.DrawString(Strings.Left(nakami, 1), fonttype1, Brushes.Black, xx + la, yy - 6 + 7)
                        la = la + 15
                        count2 = count2 + 1
                    Else
                        g.DrawString(Strings.Left(nakami, 1), fonttype1, Brushes.Black, xx + la, yy - 6 + 7)
                        la = la + 23
                        count2 = count2 + 1

                    End If

                    nakami = nakami.Remove(0, 1)

                Next
                ' The overline is drawn at yy + 1. It starts 16 px per inner character back from
                ' the end, plus 10, and ends 5 px past the end. Example with two inner digits and
                ' la starting at 0: la ends at 19 + 30 = 49, and the line runs from 27 to 54.
                g.DrawLine(pen1b, xx + la - (jo.Length * 16) + 10, yy + 1, xx + la + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then   'strong再生
                ' This group uses the same consume-and-pad steps. Its text is drawn as one string
                ' in fonttype1 and advances 16 px per character.
                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("@")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g.DrawString(jo, fonttype1, Brushes.Black, xx + la + 3, yy)
                la = la + (jo.Length * 16)
                count2 = count2 + jo.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'べんじょう

                ' This group uses the same consume-and-pad steps, then draws an arc over its text.
                ' The arc starts at 185° and sweeps 170° inside a box 10 px high. The box is 24 px
                ' wide for two characters and 36 px otherwise.
                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("¢")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g.DrawString(jo, fonttype1, Brushes.Black, xx + la + 3, yy)
                If jo.Length = 2 Then
                    g.DrawArc(pen1b, xx + la + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + la + 8, yy - 2, 36, 10, 185, 170)
                End If
                la = la + (jo.Length * 16)
                count2 = count2 + jo.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then  '±
                ' A '+' drawn 2 px up and a '-' drawn 8 px down at the same x stack into one sign
                ' 17 px wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + la + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + la + 3, yy + 8)
                la = la + 17
                count2 = count2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then 'ヘ
                g.DrawString("2", fonttype2, Brushes.Black, xx + la + 3, yy)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then 'ヘ
                g.DrawString("2", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "#" Then '分数

                ' The #top/bottom# group: jo is the text before '/' and ueji the text after it, up
                ' to the closing '#'. Each removal is followed by space padding, so later passes
                ' still find characters to consume. Both '/' and the closing '#' must be present,
                ' since a -1 index makes Strings.Left raise an exception.
                st = st.Remove(0, 1) + "  "

                bagou2 = st.IndexOf("/")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得

                st = st.Remove(0, bagou2 + 1) + "                   　  "

                bagou2 = st.IndexOf("#")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                ueji = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得

                st = st.Remove(0, bagou2) + "                    　 "

                la = la + 2


                ' A top of "0" draws just 0, and a bottom of "1" draws the top inline, so neither
                ' case gets a bar.
                If jo = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + la, yy)
                    la = la + 15
                    count2 = count2 + 1
                ElseIf ueji = "1" Then
                    'ちょくせつべつのjoから
                    g.DrawString(jo, fonttype1, Brushes.Black, xx + la, yy)
                    la = la + (jo.Length * 15)
                    count2 = count2 + jo.ToString.Length

                Else

                    ' When the top is shorter, ht shifts it right by 7 px per extra bottom
                    ' character to centre it. For example, top "1" over bottom "12" gives ht = 7.
                    If jo.ToString.Length < ueji.ToString.Length Then
                        ht = (ueji.ToString().Length - jo.ToString().Length) * 7

                        kk = xx + la + 5

                        pp = 0
                        sita = 0
                        owari = 0
                        ue = 0
                        ji = 0
                        For i3 = 0 To jo.Length - 1
                            ' A √ in the top sets pp = 6, which extends the bar. It also records
                            ' where the overline starts (bagou3) and how many characters run from
                            ' the √ to the end (bagou2), so the overline can be sized after the
                            ' loop.
                            If jo.Substring(i3, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, kk + ht, yy - 12)
                                sita = kk + 15 + 5
                                kk = kk + 15 + 2

                                pp = 6
                                ue = 2

                                bagou3 = kk
                                bagou2 = jo.Length - jo.IndexOf("√")


                            ElseIf jo.Substring(i3, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, kk + ht, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, kk + ht, yy - 4)
                                kk = kk + 14
                            ElseIf jo.Substring(i3, 1) = "^" Then 'ヘ
                                g.DrawString("2", fonttype2, Brushes.Black, kk + ht + 4, yy - 12)
                                kk = kk + 10

                            Else
                                If jo.Substring(i3, 1) >= "a" And jo.Substring(i3, 1) <= "z" Then
                                    g.DrawString(jo.Substring(i3, 1), fonttype3, Brushes.Black, kk + ht, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(jo.Substring(i3, 1), fonttype1, Brushes.Black, kk + ht, yy - 12)
                                End If
                                kk = kk + 14
                            End If

                            ' After a root, the x position of a following '+' or '-' is kept in
                            ' ji. The longer-top branch uses it to stop the overline before that
                            ' sign.
                            If pp = 6 Then
                                If jo.Substring(i3, 1) = "+" Or jo.Substring(i3, 1) = "-" Then
                                    ji = kk + 5 - 14
                                End If
                            End If

                        Next
                        ' The overline runs at yy - 11 from the end of the root sign. Its length
                        ' is 15 px per character from the √ onward, minus 7.
                        If jo.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, bagou3 + ht, yy - 11, bagou3 + ht + (15 * bagou2) - 7, yy - 11)
                        End If
                        ' Bottom characters sit 23 px below the top row at 15 px steps. 'ß' and
                        ' 'á' draw a √ with a 10 or 25 px overline and set minus. After that,
                        ' plain characters drop 4 px to line up with the root.
                        For i4 = 0 To ueji.Length - 1

                            If ueji.Substring(i4, 1) >= "a" And ueji.Substring(i4, 1) <= "z" Then
                                g.DrawString(ueji.Substring(i4, 1), fonttype3, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 12 - 5 + 2)
                            Else
                                If ueji.Substring(i4, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 12 + 2)
                                Else
                                    If ueji.Substring(i4, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 8)
                                        minus = True
                                        g.DrawLine(pen1b, xx + la + 15 + 15 * (i4 + 1), 25 + yy - 9, xx + la + 15 + 15 * (i4 + 1) + 10, 25 + yy - 9)
                                    Else
                                        If ueji.Substring(i4, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 8)
                                            minus = True
                                            g.DrawLine(pen1b, xx + la + 15 + 15 * (i4 + 1), 25 + yy - 9, xx + la + 15 + 15 * (i4 + 1) + 25, 25 + yy - 9)
                                        Else
                                            If minus = False Then
                                                g.DrawString(ueji.Substring(i4, 1), fonttype1, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 12)
                                            Else
                                                g.DrawString(ueji.Substring(i4, 1), fonttype1, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 8)
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next

                        ' Here the bar width comes from the bottom: ue = 13 px per character plus
                        ' 5, and la advances by ue + 12. For bottom "12", ue = 31, the bar runs
                        ' from la + 5 to la + 44, and la grows by 43. count2 adds the bottom
                        ' length plus 1.
                        ue = ueji.ToString().Length * 13 + 5

                        g.DrawLine(pen1b, xx + la + 5, 25 + yy - 12, xx + la + ue + 13, 25 + yy - 12)

                        la = la + ue + 7 + 5

                        count2 = count2 + ueji.ToString.Length + 1

                    Else

                        ' When the top is at least as long, ht shifts the bottom right instead,
                        ' and the top starts at kk unshifted. For example, top "12" over bottom
                        ' "3" gives ht = 7.
                        ht = (jo.ToString.Length - ueji.ToString.Length) * 7

                        kk = xx + la + 5

                        pp = 0
                        sita = 0
                        owari = 0
                        ue = 0
                        ji = 0
                        For i3 = 0 To jo.Length - 1
                            If jo.Substring(i3, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, kk, yy - 12)
                                sita = kk + 15 + 5
                                kk = kk + 15 + 2

                                pp = 6
                                ue = 2


                            ElseIf jo.Substring(i3, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, kk, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, kk, yy - 4)
                                kk = kk + 14
                            ElseIf jo.Substring(i3, 1) = "^" Then 'ヘ
                                g.DrawString("2", fonttype2, Brushes.Black, kk + 4, yy - 12)
                                kk = kk + 10

                            Else
                                If jo.Substring(i3, 1) >= "a" And jo.Substring(i3, 1) <= "z" Then
                                    g.DrawString(jo.Substring(i3, 1), fonttype3, Brushes.Black, kk, yy - 12 - 5)
                                Else
                                    g.DrawString(jo.Substring(i3, 1), fonttype1, Brushes.Black, kk, yy - 12)
                                End If
                                kk = kk + 14
                            End If

                            If pp = 6 Then
                                If jo.Substring(i3, 1) = "+" Or jo.Substring(i3, 1) = "-" Then
                                    ji = kk + 5 - 14

                                End If
                            End If
                        Next

                        ' The overline starts at sita and ends 5 px after the last top character.
                        ' It ends at ji instead when a sign after the root was recorded before
                        ' that end.
                        If pp = 6 Then
                            owari = kk + 5

                            If owari > ji And ji > 0 Then
                                g.DrawLine(pen1b, sita, yy - 11, ji, yy - 11)
                            Else
                                g.DrawLine(pen1b, sita, yy - 11, owari, yy - 11)
                            End If
                        End If

                        ' ue is 2 here when the top holds a root and 0 otherwise, so a rooted top
                        ' moves the bottom 2 px further right.
                        For i4 = 0 To ueji.Length - 1

                            If ueji.Substring(i4, 1) >= "a" And ueji.Substring(i4, 1) <= "z" Then
                                g.DrawString(ueji.Substring(i4, 1), fonttype3, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 12 - 5 + 2)
                            Else
                                If ueji.Substring(i4, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 12 + 2)
                                Else
                                    If ueji.Substring(i4, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 8)
                                        minus = True
                                        g.DrawLine(pen1b, xx + la + 15 + ht + ue + 15 * (i4 + 1), 25 + yy - 9, xx + la + 15 + ht + ue + 15 * (i4 + 1) + 10, 25 + yy - 9)
                                    Else
                                        If ueji.Substring(i4, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 8)
                                            minus = True
                                            g.DrawLine(pen1b, xx + la + 15 + ht + ue + 15 * (i4 + 1), 25 + yy - 9, xx + la + 15 + ht + ue + 15 * (i4 + 1) + 25, 25 + yy - 9)
                                        Else
                                            If minus = False Then
                                                g.DrawString(ueji.Substring(i4, 1), fonttype1, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 12)
                                            Else
                                                g.DrawString(ueji.Substring(i4, 1), fonttype1, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 8)
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next

                        ' Here the bar width comes from the top: 14 px per character plus 5,
                        ' extended by pp (6 with a root). For top "12" over "3" with no root, ue =
                        ' 33, the bar runs from la + 5 to la + 40, and la grows by 40. count2 adds
                        ' the top length plus 1.
                        ue = jo.ToString.Length * 14 + 5

                        g.DrawLine(pen1b, xx + la + 5, 25 + yy - 12, xx + la + ue + 7 + pp, 25 + yy - 12)

                        la = la + ue + 7 + 5 + pp - 5

                        count2 = count2 + jo.ToString.Length + 1

                    End If

                End If

            Else
                ' Any other character is drawn in fonttype1. A one-byte character in Shift_JIS
                ' advances 14 px and counts 1. A two-byte character advances 28 px and counts 2,
                ' except '°', which advances only 12 px but still counts 2.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + la, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    la = la + 14
                    count2 = count2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        la = la + 12
                    Else
                        la = la + 28
                    End If

                    count2 = count2 + 2
                End If
            End If

            ' A line wraps when the half-width count reaches su * 2 or la passes 27 px per
            ' full-width character; with su = 20, that is 40 units or more than 540 px. A
            ' following '。', '，', ',' or '｡' is drawn at the end of this line instead of opening
            ' the next one. To do this, st gets a trailing space and drops the current character,
            ' and the end-of-pass removal then drops the punctuation.
            If count2 >= (su * 2) Or la > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + la, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                ve2 = la

                count2 = 0

                yy = yy + ve1
                la = 0

            End If
            ' Consumes the character handled in this pass. For a group, this is its closing
            ' marker.
            st = st.Remove(0, 1)
        Next
        pg.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup and wrapping rules as gyou2, but this one draws on g3, the 300x600 img3.
    ''' Marker handling differs in places. It has no Þ or Ý handling, and the bottom of a fraction
    ''' only handles letters and plain characters.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim count2 As Integer
        Dim ve1 As Integer
        Dim ve2 As Integer

        Dim pp As Integer
        Dim ht As Integer
        Dim kk As Integer
        Dim ji As Integer
        Dim sita, ue, owari As Integer
        Dim jo, ueji, nakami, resst As String
        Dim img1 As New Bitmap(50, 100)
        Dim pg As Graphics = Graphics.FromImage(img1)

        Dim i As Integer
        Dim bagou2 As Integer

        Dim la As Integer

        ve1 = 40 '行の間隔
        yy = 12 + yy '中心の位置

        la = 0


        count2 = 0 '合計の文字数(半分)

        Dim len As Integer = st.Length

        For i = 1 To len

            ' Letters are matched from 'a' to 'z' inclusive, with the same 22 px and 15 px
            ' advances as in gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + la, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    la = la + 22
                Else
                    la = la + 15
                End If
                count2 = count2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("$")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g3.DrawString(jo, fnti, Brushes.Black, xx + la + 3, yy)

                la = la + jo.Length * 32
                count2 = count2 + jo.Length


            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + la + 3, yy)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + la + 3, yy)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Í" Then 'ヘ

                ' The whole 100 px scratch height is repainted white before each bracket glyph.
                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + la + 5, yy - 12, 50, 200)
                la = la + 11
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then  'ヘ

                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + la + 3, yy - 12, 50, 200)
                la = la + 14 - 5 + 3
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then  'ヘ

                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + la + 5, yy - 12, 50, 200)
                la = la + 11
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then  'ヘ

                pg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + la + 3, yy - 12, 50, 200)
                la = la + 14 - 5 + 3
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "&" Then  '根号(1部分)
                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("&")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g3.DrawString("√", fnt, Brushes.Black, xx + la + 3, yy)
                la = la + 19
                count2 = count2 + 1
                nakami = jo
                For i2 = 1 To jo.Length
                    If Strings.Left(nakami, 1) >= "a" And Strings.Left(nakami, i) < "{" Then
                        ' Root contents here use fixed fonts (fntcc for letters, fnt otherwise)
                        ' instead of the bold or regular choice held in fonttype1 and fonttype3.
                        g3.DrawString(Strings.Left(nakami, 1), fntcc, Brushes.Black, xx + la, yy - 6 + 3)
                        If Strings.Left(nakami, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            la = la + 18
                        Else
                            la = la + 18
                        End If
                        count2 = count2 + 1

                    ElseIf Strings.Left(nakami, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + la, yy)
                        la = la + 10
                        count2 = count2 + 1

                    ElseIf Strings.Left(nakami, 1) >= "'" And Strings.Left(nakami, 1) < ":" Then
                        g3.DrawString(Strings.Left(nakami, 1), fnt, Brushes.Black, xx + la, yy - 6 + 7)
                        la = la + 15
                        count2 = count2 + 1
                    Else
                        g3.DrawString(Strings.Left(nakami, 1), fnt, Brushes.Black, xx + la, yy - 6 + 7)
                        la = la + 23
                        count2 = count2 + 1

                    End If

                    nakami = nakami.Remove(0, 1)

                Next
                g3.DrawLine(pen1b, xx + la - (jo.Length * 16) + 10, yy + 1, xx + la + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then   'strong再生
                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("@")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g3.DrawString(jo, fonttype1, Brushes.Black, xx + la + 3, yy)
                la = la + (jo.Length * 16)
                count2 = count2 + jo.Length

            ElseIf Strings.Left(st, 1) = "¢" Then 'べんじょう

                st = st.Remove(0, 1) + "   "

                bagou2 = st.IndexOf("¢")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得
                resst = ""
                For ji = 1 To jo.Length + 2
                    resst = resst + " "
                Next
                st = st.Remove(0, bagou2) + resst   '1番前のﾄﾞｯｷﾘﾝと1までのstringを消す

                g3.DrawString(jo, fonttype1, Brushes.Black, xx + la + 3, yy)
                If jo.Length = 2 Then
                    g3.DrawArc(pen1b, xx + la + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + la + 8, yy - 2, 36, 10, 185, 170)
                End If
                la = la + (jo.Length * 16)
                count2 = count2 + jo.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then  '±
                g3.DrawString("+", fonttype1, Brushes.Black, xx + la + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + la + 3, yy + 8)
                la = la + 17
                count2 = count2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then 'ヘ
                g3.DrawString("2", fonttype2, Brushes.Black, xx + la + 3, yy)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then 'ヘ
                g3.DrawString("2", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + la + 3, yy - 12)
                la = la + 12
                count2 = count2 + 1

            ElseIf Strings.Left(st, 1) = "#" Then '分数

                st = st.Remove(0, 1) + "  "

                bagou2 = st.IndexOf("/")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                jo = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得

                st = st.Remove(0, bagou2 + 1) + "                   　  "

                bagou2 = st.IndexOf("#")         'すべての1とﾄﾞｯｷﾘﾝかどこにあるか
                ueji = Strings.Left(st, bagou2)     '1番前のﾄﾞｯｷﾘﾝの位置と　まで取得

                st = st.Remove(0, bagou2) + "                    　 "

                la = la + 2


                If jo = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + la, yy)
                    la = la + 15
                    count2 = count2 + 1
                ElseIf ueji = "1" Then
                    'ちょくせつべつのjoから
                    g3.DrawString(jo, fonttype1, Brushes.Black, xx + la, yy)
                    la = la + (jo.Length * 15)
                    count2 = count2 + jo.ToString.Length

                Else

                    If jo.ToString.Length < ueji.ToString.Length Then
                        ht = (ueji.ToString().Length - jo.ToString().Length) * 7

                        kk = xx + la + 5

                        pp = 0
                        sita = 0
                        owari = 0
                        ue = 0
                        ji = 0
                        For i3 = 0 To jo.Length - 1
                            If jo.Substring(i3, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, kk + ht, yy - 12)
                                sita = kk + 15 + 5
                                kk = kk + 15 + 2

                                pp = 6
                                ue = 2


                            ElseIf jo.Substring(i3, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, kk + ht, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, kk + ht, yy - 4)
                                kk = kk + 14
                            ElseIf jo.Substring(i3, 1) = "^" Then 'ヘ
                                g3.DrawString("2", fonttype2, Brushes.Black, kk + ht + 4, yy - 12)
                                kk = kk + 10

                            Else
                                If jo.Substring(i3, 1) >= "a" And jo.Substring(i3, 1) <= "z" Then
                                    g3.DrawString(jo.Substring(i3, 1), fonttype3, Brushes.Black, kk + ht, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(jo.Substring(i3, 1), fonttype1, Brushes.Black, kk + ht, yy - 12)
                                End If
                                kk = kk + 14
                            End If

                            If pp = 6 Then
                                If jo.Substring(i3, 1) = "+" Or jo.Substring(i3, 1) = "-" Then
                                    ji = kk + 5 - 14

                                End If
                            End If
                        Next
                        ' In this shorter-top case, the overline is bounded by sita, ji and owari,
                        ' shifted by ht to follow the shifted top row.
                        If pp = 6 Then
                            owari = kk + 5
                            If owari > ji And ji > 0 Then
                                g3.DrawLine(pen1b, sita + ht, yy - 11, ji + ht, yy - 11)
                            Else
                                g3.DrawLine(pen1b, sita + ht, yy - 11, owari + ht, yy - 11)
                            End If
                        End If
                        For i4 = 0 To ueji.Length - 1

                            If ueji.Substring(i4, 1) >= "a" And ueji.Substring(i4, 1) <= "z" Then
                                g3.DrawString(ueji.Substring(i4, 1), fonttype3, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(ueji.Substring(i4, 1), fonttype1, Brushes.Black, xx + la + 5 + (15 * i4), 23 + yy - 12)
                            End If

                        Next

                        ue = ueji.ToString.Length * 13 + 5

                        g3.DrawLine(pen1b, xx + la + 5, 25 + yy - 12, xx + la + ue + 13, 25 + yy - 12)

                        la = la + ue + 7 + 5

                        count2 = count2 + ueji.ToString.Length + 1

                    Else

                        ht = (jo.ToString.Length - ueji.ToString.Length) * 7

                        kk = xx + la + 5

                        pp = 0
                        sita = 0
                        owari = 0
                        ue = 0
                        ji = 0
                        For i3 = 0 To jo.Length - 1
                            If jo.Substring(i3, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, kk, yy - 12)
                                sita = kk + 15 + 5
                                kk = kk + 15 + 2

                                pp = 6
                                ue = 2


                            ElseIf jo.Substring(i3, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, kk, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, kk, yy - 4)
                                kk = kk + 14
                            ElseIf jo.Substring(i3, 1) = "^" Then 'ヘ
                                g3.DrawString("2", fonttype2, Brushes.Black, kk + 4, yy - 12)
                                kk = kk + 10

                            Else
                                If jo.Substring(i3, 1) >= "a" And jo.Substring(i3, 1) <= "z" Then
                                    g3.DrawString(jo.Substring(i3, 1), fonttype3, Brushes.Black, kk, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(jo.Substring(i3, 1), fonttype1, Brushes.Black, kk, yy - 12)
                                End If
                                kk = kk + 14
                            End If

                            If pp = 6 Then
                                If jo.Substring(i3, 1) = "+" Or jo.Substring(i3, 1) = "-" Then
                                    ji = kk + 5 - 14

                                End If
                            End If
                        Next

                        If pp = 6 Then
                            owari = kk + 5

                            If owari > ji And ji > 0 Then
                                g3.DrawLine(pen1b, sita, yy - 11, ji, yy - 11)
                            Else
                                g3.DrawLine(pen1b, sita, yy - 11, owari, yy - 11)
                            End If
                        End If

                        For i4 = 0 To ueji.Length - 1

                            If ueji.Substring(i4, 1) >= "a" And ueji.Substring(i4, 1) <= "z" Then
                                g3.DrawString(ueji.Substring(i4, 1), fonttype3, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(ueji.Substring(i4, 1), fonttype1, Brushes.Black, xx + la + 5 + ht + ue + (15 * i4), 23 + yy - 12)
                            End If

                        Next

                        ue = jo.ToString.Length * 14 + 5

                        g3.DrawLine(pen1b, xx + la + 5, 25 + yy - 12, xx + la + ue + 7 + pp, 25 + yy - 12)

                        la = la + ue + 7 + 5 + pp - 5

                        count2 = count2 + jo.ToString.Length + 1

                    End If

                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + la, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    la = la + 14
                    count2 = count2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        la = la + 12
                    Else
                        la = la + 28
                    End If

                    count2 = count2 + 2
                End If
            End If

            ' The same wrap rule as gyou2 applies: su * 2 half-width units, or 27 px per
            ' full-width character.
            If count2 >= (su * 2) Or la > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + la, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                ve2 = la

                count2 = 0

                yy = yy + ve1
                la = 0

            End If
            st = st.Remove(0, 1)
        Next

        pg.Dispose()
        img1.Dispose()
    End Sub

    ''' <summary>
    ''' Sets the fonts first, because the titles and every gyou2 call draw with them. It then copies
    ''' the data, fills the bitmap white, draws titles and name boxes, and draws the question and
    ''' answer halves for layout 1 or 4. Finally it shows img in PictureBox1.
    ''' </summary>
    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form11 selects the bold set; otherwise the regular set is used.
        If Form11.RadioButton1.Checked = True Then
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


        Dim taitolnokugiri As Integer


        Dim ydp As Integer
        Dim va1, va2, va3, va4, va5 As String
        Dim bagou1, bagou2 As Integer

        Dim nantei As Integer
        ' Only indexes 0 to 100 are copied, so Form11's arrays need at least 101 entries.
        ' mondai(101) to mondai(120) stay Nothing.
        For i = 0 To 100


            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)

        Next

        ' A new Bitmap starts transparent, so this fill gives the shown, printed and copied image
        ' its white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)


        ' With RadioButton40, the title is "小テスト" plus TextBox1 at x 190. Otherwise it is TextBox2
        ' alone at x 100.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If


        ' RadioButton3 adds the name line and a 550x60 box at the top right.
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If


        ' taitolnokugiri is the y offset of the answer half. Each answer-half position below is
        ' its question-half position plus 1040. ydp = 70 is the indent for answer lines under a
        ' question.
        taitolnokugiri = 1040
        ydp = 70

        '答え欄よわい

        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + taitolnokugiri)
        Else
            g.DrawString(Form11.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + taitolnokugiri)
        End If

        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + taitolnokugiri)
            g.DrawRectangle(pen1b, 740, 30 + taitolnokugiri, 550, 60)
        End If

        ' Layout code 2 is drawn the same way as 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        ' Layout 1 draws heading mondai(0), then questions 1 to 6 in two columns. Odd i goes left
        ' at y = 125i + 25 and even i goes right at x 650 with y = 125i - 100, so pairs 1-2, 3-4
        ' and 5-6 share rows at y 150, 400 and 650. StrConv widens the number, so i = 3 becomes
        ' "(３)  ".
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then

                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If

            Next
        End If



        ' The answer half of layout 1 uses the same positions plus 1040 and wraps at 35 characters
        ' instead of 30. It adds up to three "=" lines per question from monstkota(i), (i + 10)
        ' and (i + 20), placed 50, 100 and 150 px below and indented 70 px. Nothing compares equal
        ' to "" in VB, so unset entries are skipped like empty ones.
        If moniti(1) = 1 Then

            gyou2(0, 90 + taitolnokugiri, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then


                    gyou2(650, 125 * i + taitolnokugiri - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)

                    If monstkota(i) <> "" Then
                        gyou2(ydp + 650, 125 * i + taitolnokugiri - 100 + 50, "=" & monstkota(i), 35)

                    End If

                    If monstkota(i + 10) <> "" Then
                        gyou2(ydp + 650, 125 * i + taitolnokugiri + 50 - 100 + 50, "=" & monstkota(i + 10), 35)

                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(ydp + 650, 125 * i + taitolnokugiri + 100 - 100 + 50, "=" & monstkota(i + 20), 35)

                    End If
                Else


                    gyou2(0, 125 * i + 125 + taitolnokugiri - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)

                    If monstkota(i) <> "" Then
                        gyou2(ydp, 125 * i + 125 + taitolnokugiri - 100 + 50, "=" & monstkota(i), 35)

                    End If

                    If monstkota(i + 10) <> "" Then
                        gyou2(ydp, 125 * i + 125 + taitolnokugiri + 50 - 100 + 50, "=" & monstkota(i + 10), 35)

                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(ydp, 125 * i + 125 + taitolnokugiri + 100 - 100 + 50, "=" & monstkota(i + 20), 35)

                    End If
                End If
            Next

        End If

        ' ydp is reused here as the extra length of the layout-4 rule: 30 px when moniti(10) is 3,
        ' otherwise 0. nantei is a y offset that stays 0.
        nantei = 0
        If moniti(10) = 3 Then
            ydp = 30
        Else
            ydp = 0
        End If


        ' In layout 4, each question string must hold two backslashes. The parts before, between
        ' and after them become va1, va4 and va5, so "a\b\c" gives "a", "b" and "c". With a
        ' backslash missing, IndexOf returns -1 and Substring raises an exception.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)


            For i = 1 To 6
                va1 = ""
                va4 = ""
                va5 = ""

                va3 = mondai(i)

                bagou2 = va3.IndexOf("\")
                va1 = va3.Substring(0, bagou2)
                va3 = va3.Substring(bagou2 + 1)
                bagou2 = va3.IndexOf("\")
                va4 = va3.Substring(0, bagou2)
                va5 = va3.Substring(bagou2 + 1)

                ' Each question is placed around a base point. The number sits at the base point,
                ' va4 100 px right and 30 down, va1 140 px right on the base row, and va5 140 px
                ' right and 30 down. A rule 72 px down runs from x + 100 to x + 280 + ydp.
                If i Mod 2 = 0 Then

                    gyou2(650, 125 * i + nantei - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + 100, 125 * i + nantei - 100 + 30, va4, 15)
                    gyou2(650 + 100 + 40, 125 * i + nantei - 100, va1, 15)
                    gyou2(650 + 100 + 40, 125 * i + nantei - 100 + 30, va5, 15)
                    g.DrawLine(pen1b, 650 + 100, 125 * i + nantei - 100 + 72, 650 + 100 + 180 + ydp, 125 * i + nantei - 100 + 72)

                Else


                    gyou2(0, 125 * i + 125 + nantei - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + nantei + 30, va4, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + nantei, va1, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + nantei + 30, va5, 15)

                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 100 + 180 + ydp, 125 * i + 125 - 100 + 72)

                End If

            Next
        End If


        ' bagou1 is an x offset for the answer half and stays 0.
        bagou1 = 0

        taitolnokugiri = 1040


        ' The answer half of layout 4 repeats the same split and placement 1040 px lower. It also
        ' adds monkotas(i) 60 px below the base row at x + 140.
        If moniti(1) = 4 Then

            For i = 1 To 6

                va1 = ""
                va4 = ""
                va5 = ""

                va3 = mondai(i)

                bagou2 = va3.IndexOf("\")
                va1 = va3.Substring(0, bagou2)
                va3 = va3.Substring(bagou2 + 1)
                bagou2 = va3.IndexOf("\")
                va4 = va3.Substring(0, bagou2)
                va5 = va3.Substring(bagou2 + 1)

                If i Mod 2 = 0 Then

                    gyou2(650 + bagou1, 125 * i + taitolnokugiri - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + bagou1 + 100, 125 * i + taitolnokugiri - 100 + 30, va4, 15)
                    gyou2(650 + bagou1 + 100 + 40, 125 * i + taitolnokugiri - 100, va1, 15)
                    gyou2(650 + bagou1 + 100 + 40, 125 * i + taitolnokugiri - 100 + 30, va5, 15)
                    g.DrawLine(pen1b, 650 + bagou1 + 100, 125 * i + taitolnokugiri - 100 + 72, 650 + bagou1 + 100 + 180 + ydp, 125 * i + taitolnokugiri - 100 + 72)


                    gyou2(650 + bagou1 + 100 + 40, 125 * i + taitolnokugiri - 100 + 60, monkotas(i), 15)

                Else

                    gyou2(0 + bagou1, 125 * i + 125 + taitolnokugiri - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + bagou1, 125 * i + 125 - 100 + taitolnokugiri + 30, va4, 15)
                    gyou2(100 + bagou1 + 40, 125 * i + 125 - 100 + taitolnokugiri, va1, 15)
                    gyou2(100 + bagou1 + 40, 125 * i + 125 - 100 + taitolnokugiri + 30, va5, 15)

                    g.DrawLine(pen1b, 100 + bagou1, 125 * i + taitolnokugiri + 125 - 100 + 72, 100 + bagou1 + 180 + ydp, 125 * i + taitolnokugiri + 125 - 100 + 72)

                    gyou2(100 + bagou1 + 40, 125 * i + taitolnokugiri + 125 - 100 + 60, monkotas(i), 15)

                End If

            Next
        End If

        ' Printing and the clipboard copy both read PictureBox1.Image, so they take this bitmap.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying. Passing True to SetDataObject keeps the image on the clipboard after
    ''' the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show(
         "クリックボードにコピーしますか？",
         "",
         MessageBoxButtons.YesNo,
         MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    'ピクチャーボックスに表示されている画像をコピー
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub


End Class
