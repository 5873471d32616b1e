' Renders a printable worksheet and its answer sheet into one 1310×1940 bitmap and shows it in
' PictureBox1. On load, it reads settings, problem strings and six chosen problem numbers from
' Form21. It lays out the question half from the top and the answer half from y = 1040, passing
' each string through gyou2, which interprets one-character markup for fractions, roots, small
' digits, tall brackets and styled runs, and wraps lines using width counters. The fonttype1–4
' fields chosen at the start of Load are shared by gyou2 and gyou23, so that choice must come
' before any call to them. Printing and clipboard copy both read PictureBox1.Image, which Load
' sets as its last step.
Imports System.Windows.Forms
Imports System.Drawing

Public Class Form26
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Sheet bitmap that Load draws into through g: the question half near the top, the answer half
    ''' offset by 1040 px. It is finally assigned to PictureBox1.Image; gyou2 and gkakko also draw
    ''' here.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' kakko, gkakko, gyou2 and gyou23 each declare a local img2 and g2 of a different size, which
    ''' hide this 600×600 pair inside those methods.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300×600 target used by kakko and gyou23 instead of the sheet.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Font set from which Load picks regular or bold variants into fonttype1–4. fntc is the brace
    ''' font for kakko and gkakko, fnti styles $-runs, and fnt and fntt draw the √ sign and the
    ''' small 2 inside &amp;-roots whichever set is chosen.
    ''' </summary>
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
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws fraction bars, root overlines and arcs; pen2b draws the heavier rules under the
    ''' worked steps of answer mode 3.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New System.Random()

    ''' <summary>
    ''' Copies of Form21's arrays, taken in Load for indices 0 to 100. moniti(1) selects the layout
    ''' mode, and moniti(10) = 3 widens mode-4 bars. mondai holds the problem strings, with
    ''' mondai(0) as the heading. monkotas supplies the text written after "=" in answer layouts,
    ''' and monstkota supplies further answer lines read at the problem number plus offsets of 10 to
    ''' 80.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Chosen in Load: fonttype1 for body text and tall brackets, fonttype2 for small digits,
    ''' fonttype3 for italic Latin letters, fonttype4 for titles. They are Nothing before Load, and
    ''' DrawString rejects a null font with ArgumentNullException.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Byte length of the text in Shift_JIS. gyou2 and gyou23 compare it with the character count
    ''' to tell single-byte characters (14 px, one unit) from double-byte ones (28 px, two units);
    ''' for example LenB("A") is 1 and LenB("あ") is 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length:
    ''' sRight("abc", 2) is "bc" and sRight("abc", 5) is "abc". A negative iLength gives Substring a
    ''' start past the end and raises ArgumentOutOfRangeException; Nothing raises
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    ''' <summary>
    ''' Left-hand counterpart of sRight with the same length guard: sLeft("abc", 2) is "ab" and
    ''' sLeft("abc", 5) is "abc". A negative length fails inside Substring.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(0, iLength)
    End Function

    ''' <summary>
    ''' Print flow: the print dialog comes first, then page setup, and pd.Print runs only if both
    ''' return OK. pd_PrintPage is attached before either dialog, so the single page it draws is
    ''' wired up by the time Print starts.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' PrintDocument オブジェクトを作成する
        Dim pd As New System.Drawing.Printing.PrintDocument()

        ' イベントに関連付ける
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' PrintDialog オブジェクトを作成する
        Dim dialog As New PrintDialog()
        ' 印刷ダイアログで用いる PrintDocument オブジェクトを設定
        dialog.Document = pd

        ' PageSetupDialog オブジェクトを作成する
        Dim psd As New PageSetupDialog()
        ' 用紙設定で用いる PrintDocument オブジェクトを設定
        psd.Document = pd
        ' With EnableMetric the page setup dialog shows margins in millimetres while storing them
        ' in hundredths of an inch.
        psd.EnableMetric = True
        ' 用紙のマージンを設定
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        ' ダイアログを表示する
        If dialog.ShowDialog() = DialogResult.OK Then
            ' OKボタンがクリックされた場合は、用紙設定ダイアログを表示する
            If psd.ShowDialog() = DialogResult.OK Then
                ' OKボタンがクリックされた場合は、印刷開始
                pd.Print()
            End If
        End If
        ' Disposal runs whether or not the dialogs were confirmed; Print has already returned by
        ' this point because it prints synchronously.
        psd.Dispose()
        dialog.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the whole sheet image stretched into the margin rectangle without keeping its aspect
    ''' ratio. On A4 portrait with 1.5-inch margins, the 1310×1940 bitmap (ratio about 0.68) goes
    ''' into roughly 527×869 hundredths (ratio about 0.61), so it is squeezed horizontally.
    ''' HasMorePages = False ends the job after this page, and a Nothing image makes DrawImage
    ''' throw.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rect As Rectangle
        rect = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall "{" by rendering it into a 30×60 scratch bitmap and stretching that to 30 wide
    ''' by bai tall on g3; bai = 120 doubles the glyph height. The white fill makes the whole 30×bai
    ''' area opaque, covering anything already drawn there, and the (-10, -13) offset places it
    ''' relative to (xx, yy).
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img2, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        img2.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko, but onto the sheet through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img2, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        img2.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the markup string st on the sheet starting at (xx, yy + 12). Each pass examines the
    ''' first character, draws it or a construct starting with it, then removes that character. iaa
    ''' is the pixel offset along the current line and ibn a width count in half-width units.
    ''' Branches that consume a delimited run at once append spaces, so st never empties before the
    ''' loop ends and the closing Remove always has a character to drop. su sets the wrap width.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i, hz, ii As Integer
        Dim iaa As Integer
        Dim ibn As Integer
        Dim su_find As Integer
        Dim su_mem As Integer
        Dim su_len As Integer
        Dim s1_mem, s2_mem As String
        Dim s1, s2 As String
        Dim bai As Integer
        Dim img2 As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(img2)

        ' While true, denominator characters drop 4 px lower. Þ sets it and Ý clears it, both
        ' without advancing; ß or á in a denominator also set it, and it then stays set for the
        ' rest of the call.
        Dim hutokuji As Boolean = False

        ' Line pitch in pixels: each wrap moves yy down 40.
        bai = 40
        yy = 12 + yy
        iaa = 0
        ibn = 0

        Dim fracX0 As Integer
        Dim fracXX1 As Integer

        ' The upper bound is read once when the loop starts, so the number of passes is the
        ' original length of st even though st grows and shrinks inside.
        For i = 1 To st.Length

            If Strings.Left(st, 1) = "Þ" Then
                hutokuji = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                hutokuji = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + iaa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    iaa = iaa + 22
                Else
                    iaa = iaa + 15
                End If
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("$")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g.DrawString(s1_mem, fnti, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + s1_mem.Length * 32
                ibn = ibn + s1_mem.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img2, xx + iaa + 5, yy - 12, 50, 200)
                iaa = iaa + 11
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img2, xx + iaa + 3, yy - 12, 50, 200)
                iaa = iaa + 14 - 5 + 3
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img2, xx + iaa + 5, yy - 12, 50, 200)
                iaa = iaa + 11
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img2, xx + iaa + 3, yy - 12, 50, 200)
                iaa = iaa + 14 - 5 + 3
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("&")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g.DrawString("√", fnt, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 19
                ibn = ibn + 1
                s2 = s1_mem
                For i2 = 1 To s1_mem.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, i) < "{" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype3, Brushes.Black, xx + iaa, yy - 6 + 3)
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            iaa = iaa + 18
                        Else
                            iaa = iaa + 18
                        End If
                        ibn = ibn + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + iaa, yy)
                        iaa = iaa + 10
                        ibn = ibn + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, xx + iaa, yy - 6 + 7)
                        iaa = iaa + 15
                        ibn = ibn + 1
                    Else
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, xx + iaa, yy - 6 + 7)
                        iaa = iaa + 23
                        ibn = ibn + 1
                    End If
                    s2 = s2.Remove(0, 1)

                Next
                g.DrawLine(pen1b, xx + iaa - s1_mem.Length * 16 + 10, yy + 1, xx + iaa + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("@")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g.DrawString(s1_mem, fonttype1, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + s1_mem.Length * 16
                ibn = ibn + s1_mem.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("¢")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g.DrawString(s1_mem, fonttype1, Brushes.Black, xx + iaa + 3, yy)
                If s1_mem.Length = 2 Then
                    g.DrawArc(pen1b, xx + iaa + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + iaa + 8, yy - 2, 36, 10, 185, 170)
                End If
                iaa = iaa + s1_mem.Length * 16
                ibn = ibn + s1_mem.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + iaa + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + iaa + 3, yy + 8)
                iaa = iaa + 17
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                su_find = st.IndexOf("/")
                s1 = Strings.Left(st, su_find)
                st = st.Remove(0, su_find + 1) + "                   　  "
                su_find = st.IndexOf("#")
                s2 = Strings.Left(st, su_find)
                st = st.Remove(0, su_find) + "                    　 "

                iaa = iaa + 2

                ' A numerator of "0" is drawn alone, and a denominator of "1" prints the numerator
                ' inline at 15 px per character: "#0/5#" shows 0 and "#3/1#" shows 3.
                If s1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + iaa, yy)
                    iaa = iaa + 15
                    ibn = ibn + 1
                Else
                    If s2 = "1" Then
                        g.DrawString(s1, fonttype1, Brushes.Black, xx + iaa, yy)
                        iaa = iaa + s1.Length * 15
                        ibn = ibn + s1.ToString.Length
                    ElseIf s1.ToString.Length < s2.ToString.Length Then
                        fracX0 = (s2.ToString.Length - s1.ToString.Length) * 7
                        fracXX1 = xx + iaa + 5
                        Dim fracSqrt As Integer = 0
                        Dim fracRoot As Integer = 0
                        Dim fracX1 As Integer = 0
                        Dim fracX2 As Integer = 0
                        Dim fracSpace As Integer = 0
                        For fracI = 0 To s1.Length - 1
                            If s1.Substring(fracI, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 12)
                                fracSqrt = fracXX1 + 15 + 5
                                fracXX1 = fracXX1 + 15 + 2
                                fracRoot = 6
                                fracSpace = 2
                                su_mem = fracXX1
                                su_len = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(fracI, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 4)
                                fracXX1 = fracXX1 + 14
                            ElseIf s1.Substring(fracI, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, fracXX1 + fracX0 + 4, yy - 12)
                                fracXX1 = fracXX1 + 10
                            Else
                                If s1.Substring(fracI, 1) >= "a" And s1.Substring(fracI, 1) <= "z" Then
                                    g.DrawString(s1.Substring(fracI, 1), fonttype3, Brushes.Black, fracXX1 + fracX0, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(s1.Substring(fracI, 1), fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 12)
                                End If
                                fracXX1 = fracXX1 + 14
                            End If

                            If fracRoot = 6 Then
                                If s1.Substring(fracI, 1) = "+" Or s1.Substring(fracI, 1) = "-" Then

                                    fracX2 = fracXX1 + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline is drawn whenever the numerator holds a √.
                        ' It runs 15 px per character from the √ to the end, less 7; e.g. "2√3"
                        ' gives su_len 2 and a 23 px line.
                        If s1.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, su_mem + fracX0, yy - 11, su_mem + fracX0 + 15 * su_len - 7, yy - 11)
                        End If
                        ' Denominator characters sit 15 px apart from the fraction's left edge, 11
                        ' px below the body line (15 px once hutokuji is set). ß and á draw a √
                        ' and an overline 10 or 25 px long that starts 25 px right of it.
                        For fracI2 = 0 To s2.Length - 1
                            If s2.Substring(fracI2, 1) >= "a" And s2.Substring(fracI2, 1) <= "z" Then
                                g.DrawString(s2.Substring(fracI2, 1), fonttype3, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(fracI2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(fracI2, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 8)
                                hutokuji = True
                                g.DrawLine(pen1b, xx + iaa + 15 + 15 * (fracI2 + 1), 25 + yy - 9, xx + iaa + 15 + 15 * (fracI2 + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(fracI2, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 8)
                                hutokuji = True
                                g.DrawLine(pen1b, xx + iaa + 15 + 15 * (fracI2 + 1), 25 + yy - 9, xx + iaa + 15 + 15 * (fracI2 + 1) + 25, 25 + yy - 9)
                            Else
                                If (Not hutokuji) Then
                                    g.DrawString(s2.Substring(fracI2, 1), fonttype1, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(fracI2, 1), fonttype1, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length follows the denominator, len×13+5, drawn 13 px below the body
                        ' line starting 5 px in. For "#1/12#", fracXX2 = 31, the bar runs from 5
                        ' to 44 and iaa advances 43; ibn counts the denominator length plus one.
                        Dim fracXX2 As Integer = s2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + iaa + 5, 25 + yy - 12, xx + iaa + fracXX2 + 13, 25 + yy - 12)
                        iaa = iaa + fracXX2 + 7 + 5
                        ibn = ibn + s2.ToString.Length + 1
                    Else
                        ' Stacked fraction with a numerator at least as long: here fracX0 centres
                        ' the denominator instead, and the numerator starts at the left edge. A √
                        ' sets fracSqrt 20 px past the √'s position, fracRoot = 6 to widen both
                        ' bar and advance, and fracSpace = 2 to shift the denominator.
                        fracX0 = (s1.ToString.Length - s2.ToString.Length) * 7
                        fracXX1 = xx + iaa + 5
                        Dim fracSqrt As Integer = 0
                        Dim fracRoot As Integer = 0
                        Dim fracX1 As Integer = 0
                        Dim fracX2 As Integer = 0
                        Dim fracSpace As Integer = 0
                        For fracI = 0 To s1.Length - 1
                            If s1.Substring(fracI, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, fracXX1, yy - 12)
                                fracSqrt = fracXX1 + 15 + 5
                                fracXX1 = fracXX1 + 15 + 2
                                fracRoot = 6
                                fracSpace = 2
                            ElseIf s1.Substring(fracI, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, fracXX1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, fracXX1, yy - 4)
                                fracXX1 = fracXX1 + 14
                            ElseIf s1.Substring(fracI, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, fracXX1 + 4, yy - 12)
                                fracXX1 = fracXX1 + 10
                            Else
                                If s1.Substring(fracI, 1) >= "a" And s1.Substring(fracI, 1) <= "z" Then
                                    g.DrawString(s1.Substring(fracI, 1), fonttype3, Brushes.Black, fracXX1, yy - 12 - 5)
                                Else
                                    g.DrawString(s1.Substring(fracI, 1), fonttype1, Brushes.Black, fracXX1, yy - 12)
                                End If
                                fracXX1 = fracXX1 + 14
                            End If

                            ' After a √, every + or - in the numerator moves fracX2 to 5 px into
                            ' that sign's slot, so the last such sign ends the overline.
                            If fracRoot = 6 Then
                                If s1.Substring(fracI, 1) = "+" Or s1.Substring(fracI, 1) = "-" Then

                                    fracX2 = fracXX1 + 5 - 14

                                End If
                            End If
                        Next
                        ' The overline runs from fracSqrt to the last sign when one follows the √,
                        ' otherwise to 5 px past the numerator. For "#√3+1/2#" starting at X:
                        ' fracSqrt = X+20, the + sits at X+31 so fracX2 = X+36, and fracX1 = X+64,
                        ' so the line covers X+20 to X+36, over the 3 only.
                        If fracRoot = 6 Then
                            fracX1 = fracXX1 + 5

                            If fracX1 > fracX2 And fracX2 > 0 Then
                                g.DrawLine(pen1b, fracSqrt, yy - 11, fracX2, yy - 11)
                            Else
                                g.DrawLine(pen1b, fracSqrt, yy - 11, fracX1, yy - 11)
                            End If
                        End If
                        ' Denominator characters follow the same per-character rules as in the
                        ' other case, shifted by fracX0 and fracSpace.
                        For fracI2 = 0 To s2.Length - 1
                            If s2.Substring(fracI2, 1) >= "a" And s2.Substring(fracI2, 1) <= "z" Then
                                g.DrawString(s2.Substring(fracI2, 1), fonttype3, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(fracI2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(fracI2, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 8)

                                hutokuji = True
                                g.DrawLine(pen1b, xx + iaa + 15 + fracX0 + fracSpace + 15 * (fracI2 + 1), 25 + yy - 9, xx + iaa + 15 + fracX0 + fracSpace + 15 * (fracI2 + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(fracI2, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 8)
                                hutokuji = True
                                g.DrawLine(pen1b, xx + iaa + 15 + fracX0 + fracSpace + 15 * (fracI2 + 1), 25 + yy - 9, xx + iaa + 15 + fracX0 + fracSpace + 15 * (fracI2 + 1) + 25, 25 + yy - 9)
                            Else
                                If (Not hutokuji) Then
                                    g.DrawString(s2.Substring(fracI2, 1), fonttype1, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(fracI2, 1), fonttype1, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length here follows the numerator: len×14+5, plus fracRoot. For
                        ' "#3/4#" the bar runs from 5 to 26 and iaa advances 26; for "#√3+1/2#",
                        ' fracXX2 = 61, the bar ends at 74 and iaa advances 74.
                        Dim fracXX2 As Integer = s1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + iaa + 5, 25 + yy - 12, xx + iaa + fracXX2 + 7 + fracRoot, 25 + yy - 12)
                        iaa = iaa + fracXX2 + 7 + 5 + fracRoot - 5
                        ibn = ibn + s1.ToString.Length + 1
                    End If
                End If

            Else
                ' Any other character is drawn in fonttype1. If its Shift_JIS byte count equals
                ' its length, it advances 14 px and one unit; otherwise it advances 28 px and two
                ' units. The exception is °, which takes the two-unit path but advances 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + iaa, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    iaa = iaa + 14
                    ibn = ibn + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        iaa = iaa + 12
                    Else
                        iaa = iaa + 28
                    End If
                    ibn = ibn + 2
                End If
            End If


            ' Wrap test: ibn reaching twice su, or iaa passing 27 px per su. With su = 30 and
            ' full-width text, iaa reaches 812 > 810 on the 29th character, before ibn hits 60.
            ' The current character is still at position 1, so Mid(st, 2, 1) is the next one. A
            ' following comma or full stop is drawn at the end of this line and dropped from st,
            ' with a space appended to keep the length, so it is not carried to the next line. yy
            ' then moves down 40, and iaa and ibn restart at 0.
            If ibn >= su * 2 Or iaa > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + iaa, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hz = iaa
                ibn = 0
                yy = yy + bai
                iaa = 0
            End If
            st = st.Remove(0, 1)
        Next
        g2.Dispose()
        img2.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup and wrap rules as gyou2, without Þ/Ý or √ in denominators; its branches draw
    ''' onto g3 (img3) instead of g.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i, hz, ii As Integer
        Dim iaa As Integer
        Dim ibn As Integer
        Dim su_find As Integer
        Dim s1_mem, s2_mem As String
        Dim s1, s2 As String
        Dim bai As Integer
        Dim img2 As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        bai = 40
        yy = 12 + yy
        iaa = 0
        ibn = 0

        Dim fracX0 As Integer
        Dim fracXX1 As Integer

        For i = 1 To st.Length
            ' Here the letter test bounds the first character to the range a through z.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + iaa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    iaa = iaa + 22
                Else
                    iaa = iaa + 15
                End If
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("$")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g3.DrawString(s1_mem, fnti, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + s1_mem.Length * 32
                ibn = ibn + s1_mem.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Here the white fill covers the whole 50×100 scratch bitmap, so each tall bracket
                ' lays an opaque 50×200 box on img3.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img2, xx + iaa + 5, yy - 12, 50, 200)
                iaa = iaa + 11
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img2, xx + iaa + 3, yy - 12, 50, 200)
                iaa = iaa + 14 - 5 + 3
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img2, xx + iaa + 5, yy - 12, 50, 200)
                iaa = iaa + 11
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img2, xx + iaa + 3, yy - 12, 50, 200)
                iaa = iaa + 14 - 5 + 3
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("&")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                ' Inside a root, letters use the fixed fntcc italic and other characters the fixed
                ' fnt, so the bold choice made in Load does not reach these glyphs.
                g3.DrawString("√", fnt, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 19
                ibn = ibn + 1
                s2 = s1_mem
                For i2 = 1 To s1_mem.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, i) < "{" Then
                        g3.DrawString(Strings.Left(s2, 1), fntcc, Brushes.Black, xx + iaa, yy - 6 + 3)
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            iaa = iaa + 18
                        Else
                            iaa = iaa + 18
                        End If
                        ibn = ibn + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + iaa, yy)
                        iaa = iaa + 10
                        ibn = ibn + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, xx + iaa, yy - 6 + 7)
                        iaa = iaa + 15
                        ibn = ibn + 1
                    Else
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, xx + iaa, yy - 6 + 7)
                        iaa = iaa + 23
                        ibn = ibn + 1
                    End If
                    s2 = s2.Remove(0, 1)

                Next
                g3.DrawLine(pen1b, xx + iaa - s1_mem.Length * 16 + 10, yy + 1, xx + iaa + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("@")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g3.DrawString(s1_mem, fonttype1, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + s1_mem.Length * 16
                ibn = ibn + s1_mem.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                su_find = st.IndexOf("¢")
                s1_mem = Strings.Left(st, su_find)
                s2_mem = ""
                For ii = 1 To s1_mem.Length + 2
                    s2_mem = s2_mem + " "
                Next
                st = st.Remove(0, su_find) + s2_mem
                g3.DrawString(s1_mem, fonttype1, Brushes.Black, xx + iaa + 3, yy)
                If s1_mem.Length = 2 Then
                    g3.DrawArc(pen1b, xx + iaa + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + iaa + 8, yy - 2, 36, 10, 185, 170)
                End If
                iaa = iaa + s1_mem.Length * 16
                ibn = ibn + s1_mem.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + iaa + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + iaa + 3, yy + 8)
                iaa = iaa + 17
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 3, yy)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + iaa + 3, yy - 12)
                iaa = iaa + 12
                ibn = ibn + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                su_find = st.IndexOf("/")
                s1 = Strings.Left(st, su_find)
                st = st.Remove(0, su_find + 1) + "                   　  "
                su_find = st.IndexOf("#")
                s2 = Strings.Left(st, su_find)
                st = st.Remove(0, su_find) + "                    　 "

                iaa = iaa + 2

                If s1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + iaa, yy)
                    iaa = iaa + 15
                    ibn = ibn + 1
                Else
                    If s2 = "1" Then
                        g3.DrawString(s1, fonttype1, Brushes.Black, xx + iaa, yy)
                        iaa = iaa + s1.Length * 15
                        ibn = ibn + s1.ToString.Length
                    ElseIf s1.ToString.Length < s2.ToString.Length Then
                        fracX0 = (s2.ToString.Length - s1.ToString.Length) * 7
                        fracXX1 = xx + iaa + 5
                        Dim fracSqrt As Integer = 0
                        Dim fracRoot As Integer = 0
                        Dim fracX1 As Integer = 0
                        Dim fracX2 As Integer = 0
                        Dim fracSpace As Integer = 0
                        For fracI = 0 To s1.Length - 1
                            ' In this branch the root's overline is drawn as soon as the √ is
                            ' placed, from its right side over 15 px per remaining character less
                            ' 7; for "2√3", with the √ at index 1, that is 15×2-7 = 23 px.
                            If s1.Substring(fracI, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 12)
                                fracSqrt = fracXX1 + 15 + 5
                                fracXX1 = fracXX1 + 15 + 2
                                g3.DrawLine(pen1b, fracXX1 + fracX0, yy - 11, fracXX1 + fracX0 + 15 * (s1.Length - fracI) - 7, yy - 11)
                                fracRoot = 6
                                fracSpace = 2
                            ElseIf s1.Substring(fracI, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 4)
                                fracXX1 = fracXX1 + 14
                            ElseIf s1.Substring(fracI, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, fracXX1 + fracX0 + 4, yy - 12)
                                fracXX1 = fracXX1 + 10
                            Else
                                If s1.Substring(fracI, 1) >= "a" And s1.Substring(fracI, 1) <= "z" Then
                                    g3.DrawString(s1.Substring(fracI, 1), fonttype3, Brushes.Black, fracXX1 + fracX0, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(s1.Substring(fracI, 1), fonttype1, Brushes.Black, fracXX1 + fracX0, yy - 12)
                                End If
                                fracXX1 = fracXX1 + 14
                            End If

                            If fracRoot = 6 Then
                                If s1.Substring(fracI, 1) = "+" Or s1.Substring(fracI, 1) = "-" Then

                                    fracX2 = fracXX1 + 5 - 14

                                End If
                            End If
                        Next

                        ' Denominators here have no √ markers: letters use fonttype3 and
                        ' everything else fonttype1, 15 px apart.
                        For fracI2 = 0 To s2.Length - 1
                            If s2.Substring(fracI2, 1) >= "a" And s2.Substring(fracI2, 1) <= "z" Then
                                g3.DrawString(s2.Substring(fracI2, 1), fonttype3, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(fracI2, 1), fonttype1, Brushes.Black, xx + iaa + 5 + 15 * fracI2, 23 + yy - 12)
                            End If
                        Next
                        Dim fracXX2 As Integer = s2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + iaa + 5, 25 + yy - 12, xx + iaa + fracXX2 + 13, 25 + yy - 12)
                        iaa = iaa + fracXX2 + 7 + 5
                        ibn = ibn + s2.ToString.Length + 1
                    Else
                        fracX0 = (s1.ToString.Length - s2.ToString.Length) * 7
                        fracXX1 = xx + iaa + 5
                        Dim fracSqrt As Integer = 0
                        Dim fracRoot As Integer = 0
                        Dim fracX1 As Integer = 0
                        Dim fracX2 As Integer = 0
                        Dim fracSpace As Integer = 0
                        For fracI = 0 To s1.Length - 1
                            If s1.Substring(fracI, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, fracXX1, yy - 12)
                                fracSqrt = fracXX1 + 15 + 5
                                fracXX1 = fracXX1 + 15 + 2
                                fracRoot = 6
                                fracSpace = 2
                            ElseIf s1.Substring(fracI, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, fracXX1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, fracXX1, yy - 4)
                                fracXX1 = fracXX1 + 14
                            ElseIf s1.Substring(fracI, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, fracXX1 + 4, yy - 12)
                                fracXX1 = fracXX1 + 10
                            Else
                                If s1.Substring(fracI, 1) >= "a" And s1.Substring(fracI, 1) <= "z" Then
                                    g3.DrawString(s1.Substring(fracI, 1), fonttype3, Brushes.Black, fracXX1, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(s1.Substring(fracI, 1), fonttype1, Brushes.Black, fracXX1, yy - 12)
                                End If
                                fracXX1 = fracXX1 + 14
                            End If

                            If fracRoot = 6 Then
                                If s1.Substring(fracI, 1) = "+" Or s1.Substring(fracI, 1) = "-" Then

                                    fracX2 = fracXX1 + 5 - 14

                                End If
                            End If
                        Next
                        If fracRoot = 6 Then
                            fracX1 = fracXX1 + 5

                            If fracX1 > fracX2 And fracX2 > 0 Then
                                g3.DrawLine(pen1b, fracSqrt, yy - 11, fracX2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, fracSqrt, yy - 11, fracX1, yy - 11)
                            End If
                        End If
                        For fracI2 = 0 To s2.Length - 1
                            If s2.Substring(fracI2, 1) >= "a" And s2.Substring(fracI2, 1) <= "z" Then
                                g3.DrawString(s2.Substring(fracI2, 1), fonttype3, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(fracI2, 1), fonttype1, Brushes.Black, xx + iaa + 5 + fracX0 + fracSpace + 15 * fracI2, 23 + yy - 12)
                            End If
                        Next
                        Dim fracXX2 As Integer = s1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + iaa + 5, 25 + yy - 12, xx + iaa + fracXX2 + 7 + fracRoot, 25 + yy - 12)
                        iaa = iaa + fracXX2 + 7 + 5 + fracRoot - 5
                        ibn = ibn + s1.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + iaa, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    iaa = iaa + 14
                    ibn = ibn + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        iaa = iaa + 12
                    Else
                        iaa = iaa + 28
                    End If
                    ibn = ibn + 2
                End If
            End If
            ' Same wrap and punctuation rule as gyou2, moving down img3 in 40 px lines.
            If ibn >= su * 2 Or iaa > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + iaa, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hz = iaa
                ibn = 0
                yy = yy + bai
                iaa = 0
            End If
            st = st.Remove(0, 1)
        Next
        g2.Dispose()
        img2.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the sheet in this order: font set, data copy, background and titles, then the
    ''' question and answer halves for the moniti(1) mode (1 or 2, 3, 4), then PictureBox1.Image. A
    ''' mode value outside 1–4 leaves only the titles.
    ''' </summary>
    Private Sub Form26_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iii, iLc, ii As Integer
        Dim su1 As Integer
        Dim syu(6) As Integer
        Dim sss As String
        Dim kei As Integer
        Dim kaku_su As Integer
        Dim m1, m2 As String


        ' RadioButton1 selects the bold set. gyou2 reads these fields, so this assignment must
        ' precede every drawing call below.
        If Form21.RadioButton1.Checked Then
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

        ' Indices 0 to 100 are copied; mondai(101) to mondai(120) stay Nothing.
        For ii = 0 To 100

            mondai(ii) = Form21.mondai(ii)
            moniti(ii) = Form21.moniti(ii)
            monstkota(ii) = Form21.monstkota(ii)
            monkotas(ii) = Form21.monkotas(ii)

        Next
        ' Each text box value converts implicitly to Integer and is used as an index into mondai
        ' and monstkota; non-numeric or empty text raises InvalidCastException here.
        syu(1) = Form21.TextBox3.Text
        syu(2) = Form21.TextBox4.Text
        syu(3) = Form21.TextBox5.Text
        syu(4) = Form21.TextBox6.Text
        syu(5) = Form21.TextBox7.Text
        syu(6) = Form21.TextBox8.Text


        ' White background over the full 1310×1940 sheet, since a new Bitmap starts transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title: with RadioButton40, "小テスト" followed by TextBox1 at x 190; otherwise TextBox2 at x
        ' 100.
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the name line and a 550×60 box around it starting at x 740, y 30.
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 800 - 60, 30, 550, 60)
        End If
        ' su1 is the answer half's vertical offset, and kei is the indent for "=" answer lines.
        su1 = 1040
        kei = 70

        ' The answer half repeats the title with "解答" appended, plus the same optional name box,
        ' 1040 px lower.
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form21.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + su1)
        Else
            g.DrawString(Form21.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + su1)
        End If
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + su1)
            g.DrawRectangle(pen1b, 800 - 60, 30 + su1, 550, 60)
        End If


        ' Mode 2 is laid out as mode 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If


        ' Question half for mode 1: mondai(0) is the heading at y 90, wrapped at su 20. Problems 1
        ' to 6 go in two columns with each odd/even pair on one row: odd i at x 0, y = 125i+25
        ' (150, 400, 650), and even i at x 650, y = 125i-100 (150, 400, 650).
        If moniti(1) = 1 Then

            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6
                If i Mod 2 = 0 Then
                    ' StrConv with vbWide turns the digit into its full-width form, so the label
                    ' reads (２) between half-width parentheses.
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(syu(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(syu(i)), 30)
                End If
            Next

        End If
        ' Answer half for mode 1: each problem is repeated with su 35, followed by up to three "="
        ' lines from monstkota at the problem number, +10 and +20. The lines are 50 px apart,
        ' start 50 px below and are indented by kei. Empty entries are skipped, and VB's <> ""
        ' also treats Nothing as empty.
        If moniti(1) = 1 Then

            gyou2(0, 90 + su1, mondai(0), 20)

            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(syu(i)), 35)
                    If monstkota(syu(i)) <> "" Then
                        gyou2(kei + 650, 125 * i + su1 - 100 + 50, "=" + monstkota(syu(i)), 35)
                    End If
                    If monstkota(syu(i) + 10) <> "" Then
                        gyou2(kei + 650, 125 * i + su1 + 50 - 100 + 50, "=" + monstkota(syu(i) + 10), 35)
                    End If
                    If monstkota(syu(i) + 20) <> "" Then
                        gyou2(kei + 650, 125 * i + su1 + 100 - 100 + 50, "=" + monstkota(syu(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(syu(i)), 35)
                    If monstkota(syu(i)) <> "" Then
                        gyou2(kei, 125 * i + 125 + su1 - 100 + 50, "=" + monstkota(syu(i)), 35)
                    End If
                    If monstkota(syu(i) + 10) <> "" Then
                        gyou2(kei, 125 * i + 125 + su1 + 50 - 100 + 50, "=" + monstkota(syu(i) + 10), 35)
                    End If
                    If monstkota(syu(i) + 20) <> "" Then
                        gyou2(kei, 125 * i + 125 + su1 + 100 - 100 + 50, "=" + monstkota(syu(i) + 20), 35)
                    End If
                End If
            Next
        End If
        ' Mode 3 uses the same question layout as mode 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(syu(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(syu(i)), 30)
                End If
            Next
        End If
        ' Answer half for mode 3: kei = 300 moves the worked steps right of the problem. monkotas
        ' and the monstkota entries at the problem number +40 to +80 are stacked 30 px apart at
        ' staggered x positions, with 2 px rules 40, 100 and 160 px below the row. "=" plus
        ' monkotas is written 50 px under the problem.
        If moniti(1) = 3 Then
            kei = 300
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")" + mondai(syu(i)), 35)
                    gyou2(kei + 650 + 100, 125 * i + su1 - 100, monkotas(syu(i)), 35)
                    gyou2(kei + 650 + 43, 125 * i + su1 - 100 + 30, monstkota(syu(i) + 40), 35)
                    gyou2(kei + 650 + 100, 125 * i + su1 - 100 + 60, monstkota(syu(i) + 50), 35)
                    gyou2(kei + 650 + 150, 125 * i + su1 - 100 + 90, monstkota(syu(i) + 60), 35)
                    gyou2(kei + 650 + 150, 125 * i + su1 - 100 + 120, monstkota(syu(i) + 70), 35)
                    gyou2(kei + 650 + 210, 125 * i + su1 - 100 + 150, monstkota(syu(i) + 80), 35)
                    gyou2(kei + 650 + 210, 125 * i + su1 - 100 + 180, monstkota(syu(i) + 80), 35)

                    g.DrawLine(pen2b, kei + 650 + 100 - 9, 125 * i + su1 - 100 + 40, kei + 650 + 300, 125 * i + su1 - 100 + 40)
                    g.DrawLine(pen2b, kei + 650 + 100 - 7, 125 * i + su1 - 100 + 100, kei + 650 + 300, 125 * i + su1 - 100 + 100)
                    g.DrawLine(pen2b, kei + 650 + 100 + 50, 125 * i + su1 - 100 + 160, kei + 650 + 300, 125 * i + su1 - 100 + 160)
                    gyou2(720, 125 * i + su1 - 100 + 50, "=" + monkotas(syu(i)), 35)
                Else
                    gyou2(0, 125 * i + 125 + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")" + mondai(syu(i)), 35)
                    gyou2(kei + 100, 125 * i + 125 + su1 - 100, monkotas(syu(i)), 35)
                    gyou2(kei + 43, 125 * i + 125 + su1 - 100 + 30, monstkota(syu(i) + 40), 35)
                    gyou2(kei + 100, 125 * i + 125 + su1 - 100 + 60, monstkota(syu(i) + 50), 35)
                    gyou2(kei + 150, 125 * i + 125 + su1 - 100 + 90, monstkota(syu(i) + 60), 35)
                    gyou2(kei + 150, 125 * i + 125 + su1 - 100 + 120, monstkota(syu(i) + 70), 35)
                    gyou2(kei + 210, 125 * i + 125 + su1 - 100 + 150, monstkota(syu(i) + 80), 35)
                    gyou2(kei + 210, 125 * i + 125 + su1 - 100 + 180, monstkota(syu(i) + 80), 35)

                    g.DrawLine(pen2b, kei + 100 - 9, 125 * i + 125 + su1 - 100 + 40, kei + 300, 125 * i + 125 + su1 - 100 + 40)
                    g.DrawLine(pen2b, kei + 100 - 9, 125 * i + 125 + su1 - 100 + 100, kei + 300, 125 * i + 125 + su1 - 100 + 100)
                    g.DrawLine(pen2b, kei + 100 + 50, 125 * i + 125 + su1 - 100 + 160, kei + 300, 125 * i + 125 + su1 - 100 + 160)
                    gyou2(70, 125 * i + 125 + su1 - 100 + 50, "=" + monkotas(syu(i)), 35)
                End If
            Next
        End If

        ' su1 returns to 0 for mode 4's question half; kaku_su lengthens mode-4 bars by 30 px when
        ' moniti(10) is 3.
        su1 = 0
        If moniti(10) = 3 Then
            kaku_su = 30
        Else
            kaku_su = 0
        End If

        ' Mode 4: each problem string is split at its first two backslashes into m1, m2 and the
        ' rest, so "a\b\c" gives m1 "a", m2 "b" and sss "c". m1 goes on the upper row 40 px right
        ' of m2, with sss beside m2 below it, and a rule is drawn 72 px below the row. A string
        ' with fewer than two backslashes makes Substring throw ArgumentOutOfRangeException.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6
                m1 = ""
                m2 = ""
                sss = ""
                sss = mondai(syu(i))
                iii = sss.IndexOf("\")
                m1 = sss.Substring(0, iii)
                sss = sss.Substring(iii + 1)
                iii = sss.IndexOf("\")
                m2 = sss.Substring(0, iii)

                sss = sss.Substring(iii + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(750, 125 * i + su1 - 100 + 30, m2, 15)
                    gyou2(790, 125 * i + su1 - 100, m1, 15)
                    gyou2(790, 125 * i + su1 - 100 + 30, sss, 15)
                    g.DrawLine(pen1b, 750, 125 * i + su1 - 100 + 72, 930 + kaku_su, 125 * i + su1 - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + su1 + 30, m2, 15)
                    gyou2(140, 125 * i + 125 - 100 + su1, m1, 15)
                    gyou2(140, 125 * i + 125 - 100 + su1 + 30, sss, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + kaku_su, 125 * i + 125 - 100 + 72)
                End If
            Next

        End If


        ' Answer half for mode 4: the same split and placement at su1 = 1040, shifted by iLc (0
        ' here), plus monkotas written 60 px below the row in the m1 column.
        iLc = 0
        su1 = 1040
        If moniti(1) = 4 Then
            For i = 1 To 6
                m1 = ""
                m2 = ""
                sss = ""
                sss = mondai(syu(i))
                iii = sss.IndexOf("\")
                m1 = sss.Substring(0, iii)
                sss = sss.Substring(iii + 1)
                iii = sss.IndexOf("\")
                m2 = sss.Substring(0, iii)

                sss = sss.Substring(iii + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + iLc, 125 * i + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(650 + iLc + 100, 125 * i + su1 - 100 + 30, m2, 15)

                    gyou2(650 + iLc + 100 + 40, 125 * i + su1 - 100, m1, 15)
                    gyou2(650 + iLc + 100 + 40, 125 * i + su1 - 100 + 30, sss, 15)

                    g.DrawLine(pen1b, 650 + iLc + 100, 125 * i + su1 - 100 + 72, 650 + iLc + 100 + 180 + kaku_su, 125 * i + su1 - 100 + 72)
                    gyou2(650 + iLc + 100 + 40, 125 * i + su1 - 100 + 60, monkotas(syu(i)), 15)
                Else
                    gyou2(0 + iLc, 125 * i + 125 + su1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(100 + iLc, 125 * i + 125 - 100 + su1 + 30, m2, 15)
                    gyou2(100 + iLc + 40, 125 * i + 125 - 100 + su1, m1, 15)
                    gyou2(100 + iLc + 40, 125 * i + 125 - 100 + su1 + 30, sss, 15)

                    g.DrawLine(pen1b, 100 + iLc, 125 * i + su1 + 125 - 100 + 72, 100 + iLc + 180 + kaku_su, 125 * i + su1 + 125 - 100 + 72)
                    gyou2(100 + iLc + 40, 125 * i + su1 + 125 - 100 + 60, monkotas(syu(i)), 15)
                End If
            Next
        End If

        ' Handing img to the picture box makes it the source for both printing and clipboard copy.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then copies the displayed image; passing True to SetDataObject keeps
    ''' the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
