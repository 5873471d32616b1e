' Builds a printable worksheet picture. On load the form copies question data from Form41 and
' picks a bold or regular font set from Form41's option. It then paints the questions in the top
' half of the bitmap img and the same layout plus answers 1040 pixels lower, and shows img in
' PictureBox1. Every line of text goes through gyou2, which consumes its string one character at a
' time, turns marker characters into fractions, roots, raised digits and stretched brackets, and
' wraps when a width limit is reached. gyou23 and kakko draw the same kind of text and braces onto
' the separate bitmap img3 instead of the page, and the fonttype fields they all draw with are set
' only in Form44_Load.
Imports System.Drawing.Printing
Public Class Form44

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the page itself, 1310 pixels wide and 1940 tall, so the question half near y = 0 and
    ''' the answer half from y = 1040 both fit. It is the bitmap handed to PictureBox1, so it is the
    ''' one printed and copied; g is the surface that gyou2, gkakko and the load handler draw on.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is a separate 300x600 surface whose graphics g3 is the target of kakko and gyou23, so
    ''' those routines draw into img3 and not into img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23)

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
    ''' pen1b draws every fraction bar, root over-bar and arc in the text routines; pen2b draws the
    ''' three rules in the layout-3 answer block.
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
    ''' Per-question slots filled from Form41 on load. Only indices 0 to 100 are copied, so mondai
    ''' slots 101 to 120 stay Nothing. moniti(1) selects the layout and moniti(10) lengthens the
    ''' layout-4 bar; mondai holds question text, while monkotas and monstkota hold answer text at
    ''' index offsets that depend on the layout.
    ''' </summary>
    Public moniti(100) As Integer, monkotas(100) As String, mondai(120) As String, monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' fonttype1 is body text, fonttype2 the small font for raised digits, fonttype3 the italic
    ''' font for letters a to z and fonttype4 the title font. All four are Nothing until Form44_Load
    ''' assigns them, and the text routines draw with them.
    ''' </summary>
    Dim fonttype1 As Font, fonttype2 As Font, fonttype3 As Font, fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. The text routines compare this with the
    ''' character count to tell one-byte characters from two-byte ones, e.g. "A" gives 1 and "あ"
    ''' gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' When iLength exceeds the length, the whole string comes back: sRight("ab", 5) = "ab", while
    ''' sRight("abcde", 2) = "de". A negative iLength passes the test and Substring then throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        '文字列の右から指定された分の文字を返す
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function
    ''' <summary>
    ''' sLeft("abcde", 2) = "ab" and sLeft("ab", 5) = "ab"; a negative iLength passes the test and
    ''' makes Substring throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        '文字列の左から指定された分の文字を返す

        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
        '左右から摘出する場合に時々必要
    End Function
    ''' <summary>
    ''' Shows the print dialog first and the page setup dialog second; printing happens only when
    ''' both return OK, and cancelling either prints nothing. Both dialogs share pd, so the chosen
    ''' printer and the edited page settings apply to the same job, and the PrintPage handler
    ''' attached here does the drawing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdlg As New PrintDialog
        pdlg.Document = pd
        Dim psetup As New PageSetupDialog
        psetup.Document = pd
        psetup.EnableMetric = True
        ' Margins are in hundredths of an inch, so 150 starts every side at 1.5 inches before the
        ' user edits them. pd_PrintPage then scales the picture into whatever margin rectangle
        ' remains.
        psetup.PageSettings.Margins.Top = 150
        psetup.PageSettings.Margins.Bottom = 150
        psetup.PageSettings.Margins.Right = 150
        psetup.PageSettings.Margins.Left = 150
        If pdlg.ShowDialog = DialogResult.OK Then
            If psetup.ShowDialog = DialogResult.OK Then
                pd.Print()
            End If
        End If
        ' The dialogs and the document are released only after Print has returned, once the
        ' PrintPage handler has run.
        psetup.Dispose()
        pdlg.Dispose()
        pd.Dispose()

    End Sub
    ''' <summary>
    ''' DrawImage stretches the whole PictureBox image to the margin rectangle, so the 1310x1940
    ''' proportion is kept only when the printable area has the same ratio. Exactly one page is
    ''' produced because HasMorePages is set to False.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        '印刷マージンを得る
        Dim cm As Rectangle = e.MarginBounds
        '印刷する(拡大縮小して指定されたマージンに収める)
        e.Graphics.DrawImage(PictureBox1.Image, cm)
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Renders a "{" in fntc onto a white 30x60 tile and draws it onto g3 at width 30 and height
    ''' bai, so bai sets how far the brace is stretched: bai = 120 doubles the tile's height. The
    ''' -10/-13 offset moves the tile so the glyph, not the tile corner, lands near (xx, yy), and
    ''' the white tile covers whatever was already under it.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko but onto g, the displayed page; the tile is created and disposed
    ''' on every call.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img.Dispose()

    End Sub

    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        '最初の数字は横位置、次の数字は縦位置、         
        Dim x1, y1, y2, kai, l, k, k1, k2, k3, k4, k5, x2, kota As Integer
        Dim rootx, rootn As Integer
        Dim str1, str2, str3, stri, strw As String
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        Dim ika As Boolean = False
        y2 = 40
        ' The 12-pixel shift means a numerator drawn at yy - 12 lands on the y the caller passed
        ' in.
        yy = 12 + yy
        x1 = 0
        l = 0

        ' The bound is fixed from the starting length while st keeps changing inside the loop.
        ' Each GoTo label1 skips the remaining tests, so each pass handles exactly one character
        ' or one group.
        For i As Integer = 1 To st.Length  'st.length	文字列の長さを測定します
            '$$$$$$$$$$$$表示$$$$$$$$$$$$$$$$ 
            If Strings.Left(st, 1) = "Þ" Then
                ' Þ and Ý draw nothing and add no width; they only switch ika on and off, and the
                ' marker is consumed like any other character.
                ika = True
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ý" Then
                ika = False
                GoTo label1
            End If
            ' Letters from a to z are drawn in the italic fonttype3, 4 pixels higher than body
            ' text; m and w advance 22 pixels, every other letter 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x1, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1 = x1 + 22
                Else
                    x1 = x1 + 15
                End If
                l = l + 1
                GoTo label1
            End If
            ' A $...$ group is drawn as one string in the italic fnti. For "$ab$c", after the
            ' first Remove st is "ab$c   ", kai = 2, str1 = "ab", and st becomes "$c" plus seven
            ' spaces. The closing $ is dropped by the Remove at the end of the pass, so "c" is
            ' handled next. A missing closing $ makes IndexOf return -1 and Strings.Left throw
            ' ArgumentException.
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("$")   '$$の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します

                g.DrawString(str1, fnti, Brushes.Black, xx + x1 + 3, yy)
                ' Each character of the group advances 32 pixels but only one width unit, so such
                ' groups mostly reach the wrap limit through x1.
                x1 = x1 + str1.Length * 32
                l = l + str1.Length

                GoTo label1
            End If


            ' Ò and Ó draw a small 2 or 3 raised 12 pixels above the baseline in a 12-pixel slot.
            If Strings.Left(st, 1) = "Ò" Then  '赤で塗られた2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ó" Then  '赤で塗られた3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            ' ~ and ¡ draw a small 3 and a small 4 on the baseline rather than raised.
            If Strings.Left(st, 1) = "~" Then  '波線
                g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "¡" Then  'ピン
                g.DrawString("4", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            ' The bracket markers Í, Ì, Ú and Ù draw (, ), { and } into the 50x100 tile img1 and
            ' stretch it to 50x200 on the page, doubling the glyph's height. Only the top 35 rows
            ' of the tile are whitened before each glyph.
            If Strings.Left(st, 1) = "Í" Then  '(パッケージ
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + x1 + 5, yy - 12, 50, 200)
                x1 = x1 + 11
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ì" Then ')パッケージ
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + x1 + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives a closing bracket a 12-pixel advance, one more than the 11 used
                ' for an opening one.
                x1 = x1 + 14 - 5 + 3
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ú" Then '(パッケージ
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + x1 + 5, yy - 12, 50, 200)
                x1 = x1 + 11
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ù" Then 'パッケージ}
                g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + x1 + 3, yy - 12, 50, 200)
                x1 = x1 + 14 - 5 + 3
                l = l + 1
                GoTo label1
            End If

            '&&&&&&&&&&&&&&&&&&&&&根号ルート

            If Strings.Left(st, 1) = "&" Then
                ' An &...& group is drawn under a root sign. The √ in fnt takes 19 pixels, each
                ' character is then placed by type, and an over-bar closes the group. The group is
                ' cut out and padded the same way as a $ group.
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("&")   '&の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します

                g.DrawString("√", fnt, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 19
                l = l + 1
                str3 = str1
                For i4 As Integer = 1 To str1.Length  'st.length	文字列の長さを測定します
                    ' Inside the root, letters advance 18 and ^ becomes a small 2 advancing 10.
                    ' Characters from ' through 9 in code order, which covers the digits and ( ) +
                    ' - , . /, advance 15; anything else advances 23.
                    If Strings.Left(str3, 1) >= "a" And Strings.Left(str3, i) < "{" Then
                        g.DrawString(Strings.Left(str3, 1), fonttype3, Brushes.Black, xx + x1, yy - 6 + 3)
                        If Strings.Left(str3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x1 = x1 + 18
                        Else
                            x1 = x1 + 18
                        End If
                        l = l + 1
                    Else

                        If Strings.Left(str3, 1) = "^" Then  '肩文字
                            g.DrawString("2", fntt, Brushes.Black, xx + x1, yy)
                            x1 = x1 + 10
                            l = l + 1
                        Else
                            If Strings.Left(str3, 1) >= "'" And Strings.Left(str3, 1) < ":" Then
                                g.DrawString(Strings.Left(str3, 1), fonttype1, Brushes.Black, xx + x1, yy - 6 + 7)
                                x1 = x1 + 15
                                l = l + 1
                            Else
                                g.DrawString(Strings.Left(str3, 1), fonttype1, Brushes.Black, xx + x1, yy - 6 + 7)
                                x1 = x1 + 23
                                l = l + 1
                            End If

                        End If
                    End If

                    ' str3 is consumed from the front, so Strings.Left(str3, 1) is always the
                    ' character being placed.
                    str3 = str3.Remove(0, 1)
                Next

                ' The over-bar runs at yy + 1 from 16 pixels per character back from the end, plus
                ' 10, to 5 pixels past the end. For "&ab&", x1 grows by 19 + 18 + 18 = 55 and the
                ' bar starts 32 - 10 = 22 pixels before the final x1.
                g.DrawLine(pen1b, xx + x1 - str1.Length * 16 + 10, yy + 1, xx + x1 + 5, yy + 1)
                GoTo label1
            End If

            ' An @...@ group is drawn as one string in fonttype1, advancing 16 pixels and one unit
            ' per character.
            If Strings.Left(st, 1) = "@" Then 'フリガナ
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("@")   '$$の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します

                g.DrawString(str1, fonttype1, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + str1.Length * 16
                l = l + str1.Length
                GoTo label1
            End If


            ' A ¢...¢ group is drawn like an @ group, with an arc over its start. The arc starts
            ' at 185° and sweeps 170°, the upper half of a 10-pixel-high ellipse that is 24 pixels
            ' wide for a two-character group and 36 otherwise.
            If Strings.Left(st, 1) = "¢" Then  'リボン
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("¢")   '$$の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します
                g.DrawString(str1, fonttype1, Brushes.Black, xx + x1 + 3, yy)

                If str1.Length = 2 Then
                    g.DrawArc(pen1b, xx + x1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x1 + 8, yy - 2, 36, 10, 185, 170)
                End If


                x1 = x1 + str1.Length * 16
                l = l + str1.Length
                GoTo label1
            End If
            ' Æ stacks + over - 10 pixels apart in one 17-pixel slot.
            If Strings.Left(st, 1) = "Æ" Then ' mulになったプラスマイナス
                g.DrawString("+", fonttype1, Brushes.Black, xx + x1 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x1 + 3, yy + 8)
                x1 = x1 + 17
                l = l + 1
                GoTo label1
            End If
            ' ^ at the top level draws a small 2 on the baseline and advances 12.
            If Strings.Left(st, 1) = "^" Then  '肩文字
                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ò" Then  '赤で塗られた2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ó" Then  '赤で塗られた3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            ' A #top/bottom# group is a stacked fraction: stri, the text before /, is drawn 12
            ' pixels above the baseline, and strw, the text after it, 11 pixels below, with the
            ' bar at yy + 13. A missing / or closing # makes Strings.Left throw.
            If Strings.Left(st, 1) = "#" Then '通分コード
                st = st.Remove(0, 1) + "  "
                kai = st.IndexOf("/")
                stri = Strings.Left(st, kai)
                ' The padding after each cut-out is longer than what the group consumed, so st
                ' grows here. The spaces are later drawn as one-byte blanks that advance x1 and
                ' can cause further wraps after the real text.
                st = st.Remove(0, kai + 1) + "                   　  "
                kai = st.IndexOf("#")
                strw = Strings.Left(st, kai)
                st = st.Remove(0, kai) + "                    　 "

                x1 = x1 + 2
                ' Degenerate fractions are drawn inline: a top of "0" draws just 0, and a bottom
                ' of "1" draws the top alone, so "#5/1#" prints 5 in 15 pixels.
                If stri = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x1, yy)
                    x1 = x1 + 15
                    l = l + 1
                    GoTo label1
                End If
                If strw = "1" Then
                    g.DrawString(stri, fonttype1, Brushes.Black, xx + x1, yy)
                    x1 = x1 + stri.Length * 15
                    l = l + stri.ToString.Length
                    GoTo label1
                End If

                ' When the top is shorter, it moves right by 7 pixels per character of difference
                ' to sit centred over the bottom; otherwise the else branch shifts the bottom
                ' instead. For "#1/12#", k1 = 7.
                If stri.ToString.Length < strw.ToString.Length Then
                    k1 = (strw.ToString.Length - stri.ToString.Length) * 7 'ずらす位置
                    x2 = xx + x1 + 5
                    kota = 0
                    k2 = 0
                    k3 = 0
                    k5 = 0
                    k4 = 0
                    ' Top characters advance 14 pixels each, or 10 for ^. A √ advances 17 and
                    ' records where its over-bar starts; kota = 6 then widens the bar and k5 = 2
                    ' nudges the bottom row.
                    For j1 As Integer = 0 To stri.Length - 1
                        If stri.Substring(j1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, x2 + k1, yy - 12)
                            k2 = x2 + 15 + 5
                            x2 = x2 + 15 + 2
                            kota = 6
                            k5 = 2
                            rootx = x2
                            ' rootn counts the characters from the √ to the end of the top; the
                            ' over-bar drawn after the loop is 15 * rootn - 7 pixels long.
                            rootn = stri.Length - stri.IndexOf("√")
                        Else
                            If stri.Substring(j1, 1) = "Æ" Then ' mulになったプラスマイナス
                                g.DrawString("+", fonttype1, Brushes.Black, x2 + k1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, x2 + k1, yy - 4)
                                x2 = x2 + 14
                            Else
                                If stri.Substring(j1, 1) = "^" Then '肩文字
                                    g.DrawString("2", fonttype2, Brushes.Black, x2 + k1 + 4, yy - 12)
                                    x2 = x2 + 10
                                Else
                                    If stri.Substring(j1, 1) >= "a" And stri.Substring(j1, 1) <= "z" Then ' 以外
                                        g.DrawString(stri.Substring(j1, 1), fonttype3, Brushes.Black, x2 + k1, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(stri.Substring(j1, 1), fonttype1, Brushes.Black, x2 + k1, yy - 12)
                                    End If
                                    x2 = x2 + 14
                                End If
                            End If

                            ' After a root, each + or - moves k4 to 5 pixels inside that sign, so
                            ' k4 marks the most recent sign; the else branch uses it to end the
                            ' over-bar there.
                            If kota = 6 Then

                                If stri.Substring(j1, 1) = "+" Or stri.Substring(j1, 1) = "-" Then
                                    k4 = x2 + 5 - 14
                                End If
                            End If
                        End If

                    Next
                    'ルートの分母と分子をわけるバー*******************
                    If stri.IndexOf("√") >= 0 Then
                        ' In this branch the root over-bar is drawn once, after the whole top is
                        ' placed, starting at rootx shifted by k1.
                        g.DrawLine(pen1b, rootx + k1, yy - 11, rootx + k1 + 15 * rootn - 7, yy - 11)
                    End If

                    ' Bottom characters sit at fixed 15-pixel steps from the fraction's left edge.
                    ' ß and á draw a lowered √ with a 10- or 25-pixel over-bar on the following
                    ' characters and switch ika on. From then on every later plain bottom
                    ' character is 4 pixels lower, in this and in later fractions, until a Ý
                    ' marker resets it.
                    For j1 As Integer = 0 To strw.Length - 1
                        If strw.Substring(j1, 1) >= "a" And strw.Substring(j1, 1) <= "z" Then ' 以外
                            g.DrawString(strw.Substring(j1, 1), fonttype3, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        Else
                            If strw.Substring(j1, 1) = "^" Then '肩文字
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 12 + 2)
                            Else
                                If strw.Substring(j1, 1) = "ß" Then '相殺の場合
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 8)
                                    ika = True
                                    g.DrawLine(pen1b, xx + x1 + 15 + 15 * (j1 + 1), 25 + yy - 9, xx + x1 + 15 + 15 * (j1 + 1) + 10, 25 + yy - 9)
                                Else
                                    If strw.Substring(j1, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 8)
                                        ika = True
                                        g.DrawLine(pen1b, xx + x1 + 15 + 15 * (j1 + 1), 25 + yy - 9, xx + x1 + 15 + 15 * (j1 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If ika = False Then
                                            g.DrawString(strw.Substring(j1, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 12)
                                        Else
                                            g.DrawString(strw.Substring(j1, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The bar length follows the longer bottom: 13 pixels per character plus 5.
                    ' For "#1/12#", k = 31, the bar runs from x1 + 5 to x1 + 44, x1 advances 43
                    ' and l grows by 3.
                    k = strw.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + k + 13, 25 + yy - 12)
                    x1 = x1 + k + 7 + 5
                    l = l + strw.ToString.Length + 1
                Else

                    ' Here the top is at least as long as the bottom, so the bottom is shifted
                    ' right by k1, plus k5 when the top holds a root.
                    k1 = (stri.ToString.Length - strw.ToString.Length) * 7 'ずらす位置
                    x2 = xx + x1 + 5
                    kota = 0
                    k2 = 0
                    k3 = 0
                    k5 = 0
                    k4 = 0
                    For j1 As Integer = 0 To stri.Length - 1
                        If stri.Substring(j1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, x2, yy - 12)
                            k2 = x2 + 15 + 5
                            x2 = x2 + 15 + 2
                            kota = 6
                            k5 = 2
                        Else
                            If stri.Substring(j1, 1) = "Æ" Then ' mulになったプラスマイナス
                                g.DrawString("+", fonttype1, Brushes.Black, x2, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, x2, yy - 4)
                                x2 = x2 + 14
                            Else
                                If stri.Substring(j1, 1) = "^" Then '肩文字
                                    g.DrawString("2", fonttype2, Brushes.Black, x2 + 4, yy - 12)
                                    x2 = x2 + 10
                                Else
                                    If stri.Substring(j1, 1) >= "a" And stri.Substring(j1, 1) <= "z" Then ' 以外
                                        g.DrawString(stri.Substring(j1, 1), fonttype3, Brushes.Black, x2, yy - 12 - 5)
                                    Else
                                        g.DrawString(stri.Substring(j1, 1), fonttype1, Brushes.Black, x2, yy - 12)
                                    End If
                                    x2 = x2 + 14
                                End If

                            End If

                            If kota = 6 Then

                                If stri.Substring(j1, 1) = "+" Or stri.Substring(j1, 1) = "-" Then
                                    k4 = x2 + 5 - 14
                                End If
                            End If
                        End If

                    Next

                    ' The root over-bar starts 20 pixels after the √ (k2). It ends at the last +
                    ' or - after the root when there is one, and otherwise 5 pixels past the end
                    ' of the top.
                    If kota = 6 Then
                        k3 = x2 + 5
                        If k3 > k4 And k4 > 0 Then
                            g.DrawLine(pen1b, k2, yy - 11, k4, yy - 11)
                        Else
                            g.DrawLine(pen1b, k2, yy - 11, k3, yy - 11)
                        End If

                    End If

                    For j1 As Integer = 0 To strw.Length - 1
                        If strw.Substring(j1, 1) >= "a" And strw.Substring(j1, 1) <= "z" Then ' 以外
                            g.DrawString(strw.Substring(j1, 1), fonttype3, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        Else
                            If strw.Substring(j1, 1) = "^" Then '肩文字
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 12 + 2)
                            Else
                                If strw.Substring(j1, 1) = "ß" Then '相殺の場合
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 8)
                                    ika = True
                                    g.DrawLine(pen1b, xx + x1 + 15 + k1 + k5 + 15 * (j1 + 1), 25 + yy - 9, xx + x1 + 15 + k1 + k5 + 15 * (j1 + 1) + 10, 25 + yy - 9)
                                Else
                                    If strw.Substring(j1, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 8)
                                        ika = True
                                        g.DrawLine(pen1b, xx + x1 + 15 + k1 + k5 + 15 * (j1 + 1), 25 + yy - 9, xx + x1 + 15 + k1 + k5 + 15 * (j1 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If ika = False Then
                                            g.DrawString(strw.Substring(j1, 1), fonttype1, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 12)
                                        Else
                                            g.DrawString(strw.Substring(j1, 1), fonttype1, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The bar length follows the top: 14 pixels per character plus 5, plus 6 more
                    ' when a root is present. For "#12/5#", k = 33, the bar ends at x1 + 40, x1
                    ' advances 40 and l grows by 3.
                    k = stri.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + k + 7 + kota, 25 + yy - 12)
                    x1 = x1 + k + 7 + 5 + kota - 5
                    l = l + stri.ToString.Length + 1

                End If

                GoTo label1
            End If



            ' Any other character is drawn in fonttype1. When LenB equals the character count the
            ' character is one byte in Shift_JIS and advances 14 pixels and one unit. A two-byte
            ' character advances 28 pixels and two units, except ° which advances 12.
            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x1, yy)
            If Strings.Left(st, 1).Length = LenB((Strings.Left(st, 1))) Then
                x1 = x1 + 14
                l = l + 1
            Else
                If Strings.Left(st, 1) = "°" Then
                    x1 = x1 + 12
                Else
                    x1 = x1 + 28
                End If
                l = l + 2
            End If

' Every branch jumps here, so the wrap check runs after each item. A multi-character group can
' therefore overshoot the limit by its whole width before the line breaks.
label1:

            If l >= su * 2 Or x1 > 27 * su Then '指定の大きさを超えた場合改行します

                ' Mid(st, 2, 1) is the character after the current one, because the current one is
                ' removed only at the end of the pass. A following 。, ，, , or ｡ is drawn on the
                ' current line instead of opening the next one. Appending a space and removing one
                ' character drops it while keeping st's length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If


                ' l and x1 restart from zero and yy moves down by 40 for the next line; y1 keeps
                ' the pixel width of the line just finished.
                y1 = x1
                l = 0
                yy = yy + y2
                x1 = 0
            End If
            ' Removes the character just handled; after a group this is the closing marker that
            ' the cut-out left at the front.
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()

    End Sub
    ''' <summary>
    ''' A near-copy of gyou2 that draws onto g3 (img3) instead of the page. It has no Þ/Ý markers or
    ''' ika lowering, and letters inside a root use fntcc while other root characters use fnt. Each
    ''' bracket tile is whitened over its full 100 rows, the shorter-top fraction draws its root bar
    ''' as soon as the √ is met, and bottom rows have no ^, ß or á handling. Width counting,
    ''' wrapping and group padding follow the same rules as gyou2.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        '最初の数字は横位置、次の数字は縦位置、大きさ         
        Dim x1, y1, y2, kai, l, k, k1, k2, k3, k4, k5, x2, kota As Integer
        Dim str1, str2, str3, stri, strw As String
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        y2 = 40
        yy = 12 + yy
        x1 = 0
        l = 0

        For i As Integer = 1 To st.Length  'st.length	文字列の長さを測定します
            '$$$$$$$$$$$$表示$$$$$$$$$$$$$$$$ 

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x1, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1 = x1 + 22
                Else
                    x1 = x1 + 15
                End If
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("$")   '$$の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します

                g3.DrawString(str1, fnti, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + str1.Length * 32
                l = l + str1.Length

                GoTo label1
            End If


            If Strings.Left(st, 1) = "Ò" Then  '赤で塗られた2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ó" Then  '赤で塗られた3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "~" Then  '波線
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "¡" Then  'ピン
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Í" Then  '(パッケージ
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + x1 + 5, yy - 12, 50, 200)
                x1 = x1 + 11
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ì" Then ')パッケージ
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + x1 + 3, yy - 12, 50, 200)
                x1 = x1 + 14 - 5 + 3
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ú" Then '(パッケージ
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + x1 + 5, yy - 12, 50, 200)
                x1 = x1 + 11
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ù" Then 'パッケージ}
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + x1 + 3, yy - 12, 50, 200)
                x1 = x1 + 14 - 5 + 3
                l = l + 1
                GoTo label1
            End If
            '&&&&&&&&&&&&&&&&&&&&&根号ルート

            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("&")   '&の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します

                g3.DrawString("√", fnt, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 19
                l = l + 1
                str3 = str1
                For i4 As Integer = 1 To str1.Length  'st.length	文字列の長さを測定します
                    If Strings.Left(str3, 1) >= "a" And Strings.Left(str3, i) < "{" Then
                        g3.DrawString(Strings.Left(str3, 1), fntcc, Brushes.Black, xx + x1, yy - 6 + 3)
                        If Strings.Left(str3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x1 = x1 + 18
                        Else
                            x1 = x1 + 18
                        End If
                        l = l + 1
                    Else

                        If Strings.Left(str3, 1) = "^" Then  '肩文字
                            g3.DrawString("2", fntt, Brushes.Black, xx + x1, yy)
                            x1 = x1 + 10
                            l = l + 1
                        Else
                            If Strings.Left(str3, 1) >= "'" And Strings.Left(str3, 1) < ":" Then
                                g3.DrawString(Strings.Left(str3, 1), fnt, Brushes.Black, xx + x1, yy - 6 + 7)
                                x1 = x1 + 15
                                l = l + 1
                            Else
                                g3.DrawString(Strings.Left(str3, 1), fnt, Brushes.Black, xx + x1, yy - 6 + 7)
                                x1 = x1 + 23
                                l = l + 1
                            End If

                        End If
                    End If

                    str3 = str3.Remove(0, 1)
                Next

                g3.DrawLine(pen1b, xx + x1 - str1.Length * 16 + 10, yy + 1, xx + x1 + 5, yy + 1)
                GoTo label1
            End If

            If Strings.Left(st, 1) = "@" Then 'フリガナ
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("@")   '$$の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します

                g3.DrawString(str1, fonttype1, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + str1.Length * 16
                l = l + str1.Length
                GoTo label1
            End If


            If Strings.Left(st, 1) = "¢" Then  'リボン
                st = st.Remove(0, 1) + "   "
                kai = st.IndexOf("¢")   '$$の位置を捜し出します
                str1 = Strings.Left(st, kai)
                str2 = ""
                For k2 = 1 To str1.Length + 2
                    str2 = str2 + " "
                Next

                st = st.Remove(0, kai) + str2  '前のほうの文字を削除した値を入力します
                g3.DrawString(str1, fonttype1, Brushes.Black, xx + x1 + 3, yy)

                If str1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x1 + 8, yy - 2, 36, 10, 185, 170)
                End If


                x1 = x1 + str1.Length * 16
                l = l + str1.Length
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Æ" Then ' mulになったプラスマイナス
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x1 + 3, yy + 8)
                x1 = x1 + 17
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "^" Then  '肩文字
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ò" Then  '赤で塗られた2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "Ó" Then  '赤で塗られた3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                l = l + 1
                GoTo label1
            End If
            If Strings.Left(st, 1) = "#" Then '通分コード
                st = st.Remove(0, 1) + "  "
                kai = st.IndexOf("/")
                stri = Strings.Left(st, kai)
                st = st.Remove(0, kai + 1) + "                   　  "
                kai = st.IndexOf("#")
                strw = Strings.Left(st, kai)
                st = st.Remove(0, kai) + "                    　 "

                x1 = x1 + 2
                If stri = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x1, yy)
                    x1 = x1 + 15
                    l = l + 1
                    GoTo label1
                End If
                If strw = "1" Then
                    g3.DrawString(stri, fonttype1, Brushes.Black, xx + x1, yy)
                    x1 = x1 + stri.Length * 15
                    l = l + stri.ToString.Length
                    GoTo label1
                End If

                If stri.ToString.Length < strw.ToString.Length Then
                    k1 = (strw.ToString.Length - stri.ToString.Length) * 7 'ずらす位置
                    x2 = xx + x1 + 5
                    kota = 0
                    k2 = 0
                    k3 = 0
                    k5 = 0
                    k4 = 0
                    For j1 As Integer = 0 To stri.Length - 1
                        If stri.Substring(j1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, x2 + k1, yy - 12)
                            k2 = x2 + 15 + 5
                            x2 = x2 + 15 + 2
                            ' In this branch the over-bar is drawn as soon as the √ is placed. It
                            ' runs 15 pixels for each character from the √ to the end of the top,
                            ' minus 7.
                            g3.DrawLine(pen1b, x2 + k1, yy - 11, x2 + k1 + 15 * (stri.Length - j1) - 7, yy - 11)
                            kota = 6
                            k5 = 2
                        Else
                            If stri.Substring(j1, 1) = "Æ" Then ' mulになったプラスマイナス
                                g3.DrawString("+", fonttype1, Brushes.Black, x2 + k1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, x2 + k1, yy - 4)
                                x2 = x2 + 14
                            Else
                                If stri.Substring(j1, 1) = "^" Then '肩文字
                                    g3.DrawString("2", fonttype2, Brushes.Black, x2 + k1 + 4, yy - 12)
                                    x2 = x2 + 10
                                Else
                                    If stri.Substring(j1, 1) >= "a" And stri.Substring(j1, 1) <= "z" Then ' 以外
                                        g3.DrawString(stri.Substring(j1, 1), fonttype3, Brushes.Black, x2 + k1, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(stri.Substring(j1, 1), fonttype1, Brushes.Black, x2 + k1, yy - 12)
                                    End If
                                    x2 = x2 + 14
                                End If
                            End If

                            If kota = 6 Then

                                If stri.Substring(j1, 1) = "+" Or stri.Substring(j1, 1) = "-" Then
                                    k4 = x2 + 5 - 14
                                End If
                            End If
                        End If

                    Next

                    ' Bottom characters here are either italic letters or fonttype1 text, with no
                    ' marker handling.
                    For j1 As Integer = 0 To strw.Length - 1
                        If strw.Substring(j1, 1) >= "a" And strw.Substring(j1, 1) <= "z" Then ' 以外
                            g3.DrawString(strw.Substring(j1, 1), fonttype3, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(strw.Substring(j1, 1), fonttype1, Brushes.Black, xx + x1 + 5 + 15 * j1, 23 + yy - 12)
                        End If
                    Next
                    k = strw.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + k + 13, 25 + yy - 12)
                    x1 = x1 + k + 7 + 5
                    l = l + strw.ToString.Length + 1
                Else

                    k1 = (stri.ToString.Length - strw.ToString.Length) * 7 'ずらす位置
                    x2 = xx + x1 + 5
                    kota = 0
                    k2 = 0
                    k3 = 0
                    k5 = 0
                    k4 = 0
                    For j1 As Integer = 0 To stri.Length - 1
                        If stri.Substring(j1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, x2, yy - 12)
                            k2 = x2 + 15 + 5
                            x2 = x2 + 15 + 2
                            kota = 6
                            k5 = 2
                        Else
                            If stri.Substring(j1, 1) = "Æ" Then ' mulになったプラスマイナス
                                g3.DrawString("+", fonttype1, Brushes.Black, x2, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, x2, yy - 4)
                                x2 = x2 + 14
                            Else
                                If stri.Substring(j1, 1) = "^" Then '肩文字
                                    g3.DrawString("2", fonttype2, Brushes.Black, x2 + 4, yy - 12)
                                    x2 = x2 + 10
                                Else
                                    If stri.Substring(j1, 1) >= "a" And stri.Substring(j1, 1) <= "z" Then ' 以外
                                        g3.DrawString(stri.Substring(j1, 1), fonttype3, Brushes.Black, x2, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(stri.Substring(j1, 1), fonttype1, Brushes.Black, x2, yy - 12)
                                    End If
                                    x2 = x2 + 14
                                End If

                            End If

                            If kota = 6 Then

                                If stri.Substring(j1, 1) = "+" Or stri.Substring(j1, 1) = "-" Then
                                    k4 = x2 + 5 - 14
                                End If
                            End If
                        End If

                    Next

                    If kota = 6 Then
                        k3 = x2 + 5
                        If k3 > k4 And k4 > 0 Then
                            g3.DrawLine(pen1b, k2, yy - 11, k4, yy - 11)
                        Else
                            g3.DrawLine(pen1b, k2, yy - 11, k3, yy - 11)
                        End If

                    End If

                    For j1 As Integer = 0 To strw.Length - 1
                        If strw.Substring(j1, 1) >= "a" And strw.Substring(j1, 1) <= "z" Then ' 以外
                            g3.DrawString(strw.Substring(j1, 1), fonttype3, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(strw.Substring(j1, 1), fonttype1, Brushes.Black, xx + x1 + 5 + k1 + k5 + 15 * j1, 23 + yy - 12)
                        End If
                    Next
                    k = stri.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + k + 7 + kota, 25 + yy - 12)
                    x1 = x1 + k + 7 + 5 + kota - 5
                    l = l + stri.ToString.Length + 1

                End If

                GoTo label1
            End If
            g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x1, yy)
            If Strings.Left(st, 1).Length = LenB((Strings.Left(st, 1))) Then
                x1 = x1 + 14
                l = l + 1
            Else
                If Strings.Left(st, 1) = "°" Then
                    x1 = x1 + 12
                Else
                    x1 = x1 + 28
                End If
                l = l + 2
            End If

' Same wrap rule as gyou2: a new line starts once l >= su * 2 or x1 > 27 * su.
label1:
            '改行処理

            If l >= su * 2 Or x1 > 27 * su Then '指定の大きさを超えた場合改行します

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If


                y1 = x1
                l = 0
                yy = yy + y2
                x1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()

    End Sub
    ''' <summary>
    ''' Runs once when the form opens: picks the fonts, copies Form41's data, draws the header for
    ''' both halves, then draws the layout chosen by moniti(1). Form41's four arrays are read by
    ''' index 0 to 100, so each must have at least 101 elements. A moniti(1) other than 1, 2, 3, 4
    ''' or 22 leaves only the headers.
    ''' </summary>
    Private Sub Form44_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 on Form41 selects the bold set for body, small, italic and title fonts;
        ' otherwise the regular set is used.
        If Form41.RadioButton1.Checked Then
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
        Dim ii, k, p1 As Integer, str As String
        Dim p7, p8 As Integer
        ' Copying element by element means the later change to moniti(1) affects only this form's
        ' array, not Form41's.
        For p1 = 0 To 100
            mondai(p1) = Form41.mondai(p1)
            moniti(p1) = Form41.moniti(p1)
            monstkota(p1) = Form41.monstkota(p1)
            monkotas(p1) = Form41.monkotas(p1)
        Next
        ' The page is filled white so the displayed and printed picture has an opaque background
        ' under all text.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title is either a fixed prefix followed by TextBox1 at x = 190, or TextBox2 alone at
        ' x = 100. The name box at the right is drawn only when RadioButton3 is checked.
        If Form41.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        If Form41.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        '回答を打ち込む************************************************************************************ 
        p7 = 1040
        ' p7 is the vertical offset of the answer half, 1040 pixels down, and p8 the indent of the
        ' answer lines.
        p8 = 70
        If Form41.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form41.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + p7)
        Else
            g.DrawString(Form41.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + p7)
        End If

        If Form41.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + p7)
            g.DrawRectangle(pen1b, 740, 30 + p7, 550, 60)
        End If
        ' Layout codes 2 and 22 are folded into 1, so they draw exactly like layout 1.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Layout 1, question half: mondai(0) is the instruction line, wrapping at 20 units, then
        ' mondai(7) to mondai(10) go in two columns. Odd questions sit at x = 0 with y = 190 * ii
        ' - 10 and even ones at x = 650 with y = 190 * ii - 200, so questions 1 and 2 share y =
        ' 180 and questions 3 and 4 share y = 560.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For ii = 1 To 4
                If ii Mod 2 = 0 Then
                    ' StrConv with vbWide turns the digit into its full-width form, so gyou2
                    ' measures the question number as a two-byte character.
                    gyou2(650, 190 * ii - 200, "(" + StrConv(ii.ToString, vbWide) + ")  " + mondai(ii + 6), 30)
                Else
                    gyou2(0, 190 * ii + 190 - 200, "(" + StrConv(ii.ToString, vbWide) + ")  " + mondai(ii + 6), 30)
                End If

            Next

        End If
        ' Layout 1, answer half: the same four questions 1040 pixels lower with a wider wrap of
        ' 35. Each is followed by up to three "= ..." lines from monstkota at ii + 6, ii + 16 and
        ' ii + 26, placed 50, 100 and 150 pixels below and indented 70. Empty entries are skipped,
        ' and so are Nothing entries, which VB compares equal to "".
        If moniti(1) = 1 Then
            gyou2(0, 90 + p7, mondai(0), 20)
            For ii = 1 To 4

                If ii Mod 2 = 0 Then
                    gyou2(650, 190 * ii + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")  " + mondai(ii + 6), 35)
                    If monstkota(ii + 6) <> "" Then
                        gyou2(p8 + 650, 190 * ii + p7 - 200 + 50, "=" + monstkota(ii + 6), 35)
                    End If
                    If monstkota(ii + 10 + 6) <> "" Then
                        gyou2(p8 + 650, 190 * ii + p7 + 50 - 200 + 50, "=" + monstkota(ii + 10 + 6), 35)
                    End If
                    If monstkota(ii + 20 + 6) <> "" Then
                        gyou2(p8 + 650, 190 * ii + p7 + 100 - 200 + 50, "=" + monstkota(ii + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * ii + 190 + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")  " + mondai(ii + 6), 35)
                    If monstkota(ii + 6) <> "" Then
                        gyou2(p8, 190 * ii + 190 + p7 - 200 + 50, "=" + monstkota(ii + 6), 35)
                    End If
                    If monstkota(ii + 10 + 6) <> "" Then
                        gyou2(p8, 190 * ii + 190 + p7 + 50 - 200 + 50, "=" + monstkota(ii + 10 + 6), 35)
                    End If
                    If monstkota(ii + 20 + 6) <> "" Then
                        gyou2(p8, 190 * ii + 190 + p7 + 100 - 200 + 50, "=" + monstkota(ii + 20 + 6), 35)
                    End If
                End If
            Next

        End If

        ' Layout 3 takes its questions from mondai(1) to mondai(4) instead of mondai(7) to
        ' mondai(10); the placement matches layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For ii = 1 To 4
                If ii Mod 2 = 0 Then
                    gyou2(650, 190 * ii - 200, "(" + StrConv(ii.ToString, vbWide) + ")  " + mondai(ii), 30)
                Else
                    gyou2(0, 190 * ii + 190 - 200, "(" + StrConv(ii.ToString, vbWide) + ")  " + mondai(ii), 30)
                End If

            Next

        End If
        ' Layout 3, answer half: each question is written again 1040 pixels lower, and "=" plus
        ' monkotas(ii) goes 50 pixels below it at x = 70 or 720. Beside it, 300 pixels further
        ' right, monkotas(ii) and monstkota at ii + 40 through ii + 80 are stacked 30 pixels
        ' apart. Three 2-pixel rules are drawn 40, 100 and 160 pixels under the question line.
        If moniti(1) = 3 Then
            p8 = 300
            For ii = 1 To 4
                If ii Mod 2 = 0 Then
                    gyou2(650, 190 * ii + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")" + mondai(ii), 35)
                    gyou2(p8 + 650 + 100, 190 * ii + p7 - 200, monkotas(ii), 35)
                    gyou2(p8 + 650 + 43, 190 * ii + p7 - 200 + 30, monstkota(ii + 40), 35)
                    gyou2(p8 + 650 + 100, 190 * ii + p7 - 200 + 60, monstkota(ii + 50), 35)
                    gyou2(p8 + 650 + 150, 190 * ii + p7 - 200 + 90, monstkota(ii + 60), 35)
                    gyou2(p8 + 650 + 150, 190 * ii + p7 - 200 + 120, monstkota(ii + 70), 35)
                    gyou2(p8 + 650 + 210, 190 * ii + p7 - 200 + 150, monstkota(ii + 80), 35)
                    gyou2(p8 + 650 + 210, 190 * ii + p7 - 200 + 180, monstkota(ii + 80), 35)
                    g.DrawLine(pen2b, p8 + 650 + 100 - 9, 190 * ii + p7 - 200 + 40, p8 + 650 + 300, 190 * ii + p7 - 200 + 40)
                    g.DrawLine(pen2b, p8 + 650 + 100 - 7, 190 * ii + p7 - 200 + 100, p8 + 650 + 300, 190 * ii + p7 - 200 + 100)
                    g.DrawLine(pen2b, p8 + 650 + 100 + 50, 190 * ii + p7 - 200 + 160, p8 + 650 + 300, 190 * ii + p7 - 200 + 160)

                    gyou2(720, 190 * ii + p7 - 200 + 50, "=" + monkotas(ii), 35)
                Else
                    gyou2(0, 190 * ii + 190 + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")" + mondai(ii), 35)
                    gyou2(p8 + 100, 190 * ii + 190 + p7 - 200, monkotas(ii), 35)
                    gyou2(p8 + 43, 190 * ii + 190 + p7 - 200 + 30, monstkota(ii + 40), 35)
                    gyou2(p8 + 100, 190 * ii + 190 + p7 - 200 + 60, monstkota(ii + 50), 35)
                    gyou2(p8 + 150, 190 * ii + 190 + p7 - 200 + 90, monstkota(ii + 60), 35)
                    gyou2(p8 + 150, 190 * ii + 190 + p7 - 200 + 120, monstkota(ii + 70), 35)
                    gyou2(p8 + 210, 190 * ii + 190 + p7 - 200 + 150, monstkota(ii + 80), 35)
                    gyou2(p8 + 210, 190 * ii + 190 + p7 - 200 + 180, monstkota(ii + 80), 35)
                    g.DrawLine(pen2b, p8 + 100 - 9, 190 * ii + 190 + p7 - 200 + 40, p8 + 300, 190 * ii + 190 + p7 - 200 + 40)
                    g.DrawLine(pen2b, p8 + 100 - 9, 190 * ii + 190 + p7 - 200 + 100, p8 + 300, 190 * ii + 190 + p7 - 200 + 100)
                    g.DrawLine(pen2b, p8 + 100 + 50, 190 * ii + 190 + p7 - 200 + 160, p8 + 300, 190 * ii + 190 + p7 - 200 + 160)

                    gyou2(70, 190 * ii + 190 + p7 - 200 + 50, "=" + monkotas(ii), 35)
                End If

            Next
        End If


        ' The offsets are reset because the layout-4 question half is drawn at p7 = 0 with no
        ' indent.
        p7 = 0
        p8 = 0

        ' moniti(10) = 3 lengthens the layout-4 bar from 180 to 210 pixels.
        If moniti(10) = 3 Then
            p1 = 30
        Else
            p1 = 0
        End If

        ' Layout 4 draws each question as a number label plus three pieces from mondai(7) to
        ' mondai(10), written as p6\p9\p10. p9 sits 100 pixels right of the label and 30 down, p6
        ' 40 pixels further right on the label's row, and p10 under p6. A 1-pixel bar is ruled 72
        ' pixels below the label.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For ii = 1 To 4
                Dim p6, p9, p10 As String
                p6 = ""
                p9 = ""
                p10 = ""
                str = mondai(ii + 6)
                ' Each entry needs two backslashes. If one is missing, IndexOf returns -1 and
                ' Substring(0, -1) throws ArgumentOutOfRangeException. For "a\b\c", p6 = "a", p9 =
                ' "b" and p10 = "c".
                k = str.IndexOf("\")
                p6 = str.Substring(0, k)
                str = str.Substring(k + 1)
                k = str.IndexOf("\")
                p9 = str.Substring(0, k)
                p10 = str.Substring(k + 1)

                If ii Mod 2 = 0 Then
                    gyou2(650 + p8, 190 * ii + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")", 35)
                    gyou2(650 + p8 + 100, 190 * ii + p7 - 200 + 30, p9, 15)
                    gyou2(650 + p8 + 100 + 40, 190 * ii + p7 - 200, p6, 15)
                    gyou2(650 + p8 + 100 + 40, 190 * ii + p7 - 200 + 30, p10, 15)
                    g.DrawLine(pen1b, 650 + p8 + 100, 190 * ii + p7 - 200 + 72, 650 + p8 + 100 + 180 + p1, 190 * ii + p7 - 200 + 72)

                Else
                    gyou2(0 + p8, 190 * ii + 190 + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")", 35)
                    gyou2(100 + p8, 190 * ii + 190 - 200 + p7 + 30, p9, 15)
                    gyou2(100 + p8 + 40, 190 * ii + 190 - 200 + p7, p6, 15)
                    gyou2(100 + p8 + 40, 190 * ii + 190 - 200 + p7 + 30, p10, 15)
                    g.DrawLine(pen1b, 100 + p8, 190 * ii + p7 + 190 - 200 + 72, 100 + p8 + 180 + p1, 190 * ii + p7 + 190 - 200 + 72)

                End If

            Next

        End If

        ' The answer half repeats layout 4 1040 pixels lower and adds monkotas(ii + 6) 60 pixels
        ' below each label, under p10.
        p7 = 1040
        p8 = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + p7, mondai(0), 20)
            For ii = 1 To 4
                Dim p6, p9, p10 As String
                p6 = ""
                p9 = ""
                p10 = ""
                str = mondai(ii + 6)
                k = str.IndexOf("\")
                p6 = str.Substring(0, k)
                str = str.Substring(k + 1)
                k = str.IndexOf("\")
                p9 = str.Substring(0, k)
                p10 = str.Substring(k + 1)

                If ii Mod 2 = 0 Then
                    gyou2(650 + p8, 190 * ii + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")", 35)
                    gyou2(650 + p8 + 100, 190 * ii + p7 - 200 + 30, p9, 15)
                    gyou2(650 + p8 + 100 + 40, 190 * ii + p7 - 200, p6, 15)
                    gyou2(650 + p8 + 100 + 40, 190 * ii + p7 - 200 + 30, p10, 15)
                    g.DrawLine(pen1b, 650 + p8 + 100, 190 * ii + p7 - 200 + 72, 650 + p8 + 100 + 180 + p1, 190 * ii + p7 - 200 + 72)
                    gyou2(650 + p8 + 100 + 40, 190 * ii + p7 - 200 + 60, monkotas(ii + 6), 15)

                Else
                    gyou2(0 + p8, 190 * ii + 190 + p7 - 200, "(" + StrConv(ii.ToString, vbWide) + ")", 35)
                    gyou2(100 + p8, 190 * ii + 190 - 200 + p7 + 30, p9, 15)
                    gyou2(100 + p8 + 40, 190 * ii + 190 - 200 + p7, p6, 15)
                    gyou2(100 + p8 + 40, 190 * ii + 190 - 200 + p7 + 30, p10, 15)
                    g.DrawLine(pen1b, 100 + p8, 190 * ii + p7 + 190 - 200 + 72, 100 + p8 + 180 + p1, 190 * ii + p7 + 190 - 200 + 72)
                    gyou2(100 + p8 + 40, 190 * ii + p7 + 190 - 200 + 60, monkotas(ii + 6), 15)
                End If

            Next

        End If

        ' The page is shown only after all drawing is done; the print and clipboard handlers both
        ' work from PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying; the image goes to the clipboard only after a Yes.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'メッセージボックスを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)

        '何が選択されたか調べる
        If result = DialogResult.Yes Then
            'ClipBoardにコピー
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True asks the clipboard to keep the image after the application
                    ' exits.
                    System.Windows.Forms.Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
