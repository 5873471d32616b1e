' Builds a printable worksheet image from problems and settings held on Form11, with a question
' half and an answer half, and lets the user print it or copy it to the clipboard. Form17_Load
' picks a font set, copies Form11's problem arrays into this form's fields, and draws everything
' onto the shared bitmap img through its Graphics g, then shows img in PictureBox1. gyou2 does the
' drawing: it walks a marked-up string one character at a time and draws text, fractions, roots,
' exponents and stretched brackets, wrapping lines itself. gyou23 and kakko draw the same kind of
' content onto the smaller img3 through g3. The fonttype fields must be set by Form17_Load before
' gyou2 or gyou23 runs, and printing and clipboard copy both read PictureBox1.Image, so they act
' on whatever Load produced.
Imports System.Text
Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.Media
Imports System.Drawing.Drawing2D

Public Class Form17

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet bitmap, 1310×1940 px. The question half is drawn from y 0 and the answer half from
    ''' y 1040 (the kotae offset in Form17_Load). It becomes PictureBox1.Image, which printing and
    ''' clipboard copy read.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Form-level Graphics for img; gyou2 and gkakko draw the sheet through it. kakko declares a
    ''' local g of its own, so inside kakko this name means its temporary tile, not the sheet.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Secondary 300×600 surface that kakko and gyou23 draw on through g3; Form17_Load puts only
    ''' img into PictureBox1.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt/fntb, fntt/fnttb, fntcc/fntccb and fntTaitol1/fntTaitol2 form regular/bold pairs;
    ''' Form17_Load copies one member of each pair into fonttype1 to fonttype4.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti draws $…$ spans in gyou2 and gyou23 whatever font set Load chose.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc draws the "{" glyph that kakko and gkakko stretch into tall braces.
    ''' </summary>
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
    ''' pen1b draws every line on the sheet: fraction bars, root overlines, arcs, the name box and
    ''' the column-arithmetic rules.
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
    ''' Layout flags copied from Form11 in Load. moniti(1) selects the layout (1 or 2 gives the grid
    ''' with "=" answer lines, 4 the column layout), and moniti(10) = 3 lengthens the column rule by
    ''' 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer text per problem for layout 4, indexed by the same problem number as mondai and drawn
    ''' under the rule in the answer half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Problem markup strings for gyou2. Entry 0 is drawn as the instruction line above the
    ''' problems, and the entries picked by jjj(1..4) are the problems. Load fills only indices
    ''' 0..100 from Form11.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer lines for layouts 1 and 2: problem n's answer is at n, with optional second and third
    ''' lines at n+10 and n+20. n must therefore be at most 80 to stay inside 0..100.
    ''' </summary>
    Public monstkota(100) As String

    Public monnum As Integer
    ''' <summary>
    ''' Body font chosen in Load (bold or regular), used for ordinary characters, brackets and
    ''' fraction parts.
    ''' </summary>
    Dim fonttype1 As Font
    ''' <summary>
    ''' Small font for exponents and the "^" digit.
    ''' </summary>
    Dim fonttype2 As Font
    ''' <summary>
    ''' Italic Times font for lowercase Latin letters.
    ''' </summary>
    Dim fonttype3 As Font
    ''' <summary>
    ''' Title font for the two headings.
    ''' </summary>
    Dim fonttype4 As Font
    ''' <summary>
    ''' Returns the Shift_JIS byte count. gyou2 and gyou23 compare it with the character count to
    ''' tell half-width characters (1 byte, e.g. "A") from full-width ones (2 bytes, e.g. a kanji).
    ''' A Nothing argument makes GetByteCount throw.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length:
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength makes
    ''' Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else : Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length:
    ''' sLeft("abcde", 2) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Prints the sheet. The print dialog (printer and copies) must be accepted first, then the
    ''' page-setup dialog, and cancelling either skips printing. Both dialogs share one
    ''' PrintDocument, so choices made in each reach pd.Print(). All three objects are disposed
    ''' whether or not printing happened.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument
        ' Each page is rendered by pd_PrintPage.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim dlg As New PrintDialog
        dlg.Document = pd

        ' 2. 印刷ページ設定ダイアログで印刷設定
        ' PageSettings プロパティーを設定します。
        ' ======================================
        Dim dlgP As New PageSetupDialog
        dlgP.Document = pd
        ' Lets the dialog convert the margin values when it displays them in millimetres.
        dlgP.EnableMetric = True
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side. They are set
        ' before the dialog opens, so it shows them as its starting values.
        dlgP.PageSettings.Margins.Top = 150
        dlgP.PageSettings.Margins.Bottom = 150
        dlgP.PageSettings.Margins.Right = 150
        dlgP.PageSettings.Margins.Left = 150

        ' 3. 印刷ダイアログで印刷枚数設定し印刷
        ' PrintDocument の Print() メソッドを呼び Print イベントを発生させます。
        ' ====================================================================
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If dlgP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Raises PrintPage; pd_PrintPage ends the job after one page.
                pd.Print()
            End If
        End If
        ' Disposal runs on every path, including after a cancelled dialog.
        dlgP.Dispose()
        dlg.Dispose()
        pd.Dispose()
    End Sub
    ''' <summary>
    ''' Draws PictureBox1.Image stretched to fill the margin rectangle, so the 1310×1940 bitmap
    ''' takes the proportions of the printable area instead of keeping its own. It depends on
    ''' Form17_Load having set the image, and HasMorePages = False makes the job a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' 描画する矩形の情報を設定します。
        ' ================================
        Dim margin As Rectangle = e.MarginBounds

        e.Graphics.DrawImage(PictureBox1.Image, margin)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" on g3 at (xx-10, yy-13), 30 px wide and stretched to height bai: bai = 120
    ''' doubles the 60 px tile so the brace spans several 40 px text lines. The glyph is drawn on a
    ''' white 30×60 tile, so the whole 30×bai area under the brace becomes opaque white.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Same brace as kakko, but drawn on the sheet through the field g. The tile's Graphics is
    ''' named g1 so that g still means the sheet here.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Renders one marked-up string on the sheet starting at (xx, yy), wrapping at su full-width
    ''' characters per line. Plain characters are drawn one by one. Marker characters produce
    ''' exponents, stretched brackets and a plus-minus sign, and delimited spans produce italic
    ''' text, roots, arcs and stacked fractions. ccc is the pixel offset from xx within the current
    ''' line, and ddd counts width units, with half-width = 1 and full-width = 2.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim suu As Integer
        Dim b As Integer
        Dim bb As Integer
        Dim str1 As String
        Dim zenkaku As Integer
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim fff As Boolean
        Dim ren As Integer
        Dim go As Integer
        fff = False
        ' Line pitch: each wrap moves 40 px down.
        ren = 40
        ' Shifts the whole block down 12 px. The offsets below (yy-12 for raised numerators, yy+11
        ' for denominators, yy+13 for the bar) are relative to this shifted line.
        yy = 12 + yy
        Dim ccc As Integer
        Dim ddd As Integer
        Dim eee As Integer
        Dim bbb As Integer
        Dim bbbb As Integer
        Dim xxx As Integer
        Dim yyy As Integer
        Dim sss, num1, num2, num3, numh As String
        ccc = 0
        ddd = 0

        ' The For bound is evaluated once, from the original length. Each pass reads only the
        ' first character of st and removes exactly one at the bottom, so handlers that consume a
        ' whole span in one pass append spaces to keep st long enough. The leftover passes draw
        ' those spaces, which leave no mark.
        For zz = 1 To st.Length
            ' "Þ" and "Ý" switch fff on and off without drawing or advancing. fff only affects
            ' fraction denominators, which it lowers by 4 px, and it stays set for the rest of
            ' this call.
            If Strings.Left(st, 1) = "Þ" Then
                fff = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fff = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, zz) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ccc, (yy - 6) + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ccc = ccc + 22
                Else
                    ccc = ccc + 15
                End If
                ddd = ddd + 1
            Else
                ' "$…$" span: the enclosed text is drawn in one call in the italic fnti and
                ' advances 32 px per character. With st = "$ab$c": after the first Remove st is
                ' "ab$c   ", eee = 2 and sss = "ab", and st becomes "$c" plus 7 spaces; the
                ' closing "$" is removed at the bottom of the pass. An opening "$" with no closing
                ' one makes IndexOf return -1, and Strings.Left throws on that length.
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("$")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    ' numh holds len(sss)+2 spaces, one for each character of the span including
                    ' both markers, so st cannot run out before the loop ends.
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    g.DrawString(sss, fnti, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + sss.Length * 32
                    ddd = ddd + sss.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g.DrawString("3", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fonttype2, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    g.DrawString("4", fonttype2, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Í" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img4, xx + ccc + 5, yy - 12, 50, 200)
                    ccc = ccc + 11
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img4, xx + ccc + 3, yy - 12, 50, 200)
                    ' Closing brackets advance 12 px (14 - 5 + 3) and opening ones 11 px.
                    ccc = ccc + 14 - 5 + 3
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img4, xx + ccc + 5, yy - 12, 50, 200)
                    ccc = ccc + 11
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img4, xx + ccc + 3, yy - 12, 50, 200)
                    ccc = ccc + 14 - 5 + 3
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("&")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh

                    g.DrawString("√", fnt, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 19
                    ddd = ddd + 1

                    Dim gok1 As String
                    gok1 = sss

                    ' Inside the root, lowercase letters take 18 px in fonttype3 and "^" is a
                    ' small 2 in fntt (10 px). Characters from the apostrophe through "9" (digits,
                    ' brackets and + - * , . /) take 15 px, and anything else takes 23 px.
                    For www = 1 To sss.Length
                        If Strings.Left(gok1, 1) >= "a" And Strings.Left(gok1, zz) < "{" Then
                            g.DrawString(Strings.Left(gok1, 1), fonttype3, Brushes.Black, xx + ccc, (yy - 6) + 3)
                            If Strings.Left(gok1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                ccc = ccc + 18
                            Else
                                ccc = ccc + 18
                            End If
                            ddd = ddd + 1
                        ElseIf Strings.Left(gok1, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + ccc, yy)
                            ccc = ccc + 10
                            ddd = ddd + 1
                        ElseIf Strings.Left(gok1, 1) >= "'" And Strings.Left(gok1, 1) < ":" Then
                            g.DrawString(Strings.Left(gok1, 1), fonttype1, Brushes.Black, xx + ccc, (yy - 6) + 7)
                            ccc = ccc + 15
                            ddd = ddd + 1
                        Else
                            g.DrawString(Strings.Left(gok1, 1), fonttype1, Brushes.Black, xx + ccc, (yy - 6) + 7)
                            ccc = ccc + 15 + 8
                            ddd = ddd + 1
                        End If
                        gok1 = gok1.Remove(0, 1)
                    Next
                    ' The overline is sized from the character count, not the advances actually
                    ' used: it runs from xx+ccc - 16*len + 10 to xx+ccc+5. For "&12&" starting at
                    ' ccc = c0, ccc reaches c0+49 and the line spans c0+27 to c0+54.
                    g.DrawLine(pen1b, xx + ccc - sss.Length * 16 + 10, yy + 1, xx + ccc + 5, yy + 1)

                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("@")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    g.DrawString(sss, fonttype1, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + sss.Length * 16
                    ddd = ddd + sss.Length
                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("¢")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    g.DrawString(sss, fonttype1, Brushes.Black, xx + ccc + 3, yy)
                    If sss.Length = 2 Then
                        g.DrawArc(pen1b, xx + ccc + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + ccc + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    ccc = ccc + sss.Length * 16
                    ddd = ddd + sss.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then
                    g.DrawString("+", fonttype1, Brushes.Black, xx + ccc + 3, yy - 2)
                    g.DrawString("-", fonttype1, Brushes.Black, xx + ccc + 3, yy + 8)
                    ccc = ccc + 17
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "^" Then
                    g.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g.DrawString("3", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1

                ElseIf Strings.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + "  "
                    eee = st.IndexOf("/")
                    num1 = Strings.Left(st, eee)
                    st = st.Remove(0, eee + 1) + "                   　  "
                    eee = st.IndexOf("#")
                    num2 = Strings.Left(st, eee)
                    st = st.Remove(0, eee) + "                    　 "
                    ccc = ccc + 2
                    ' A numerator of "0" prints just "0", and a denominator of "1" prints the
                    ' numerator inline at 15 px per character; neither draws a bar.
                    If num1 = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + ccc, yy)
                        ccc = ccc + 15
                        ddd = ddd + 1
                    Else
                        If num2 = "1" Then
                            g.DrawString(num1, fonttype1, Brushes.Black, xx + ccc, yy)
                            ccc = ccc + num1.Length * 15
                            ddd = ddd + num1.ToString.Length
                        Else
                            ' Shorter numerator: zenkaku = (len(num2) - len(num1)) * 7, half the
                            ' 14 px character step for each missing character, moves the numerator
                            ' right to centre it over the denominator. bb is the running x of the
                            ' numerator, which starts at xx+ccc+5.
                            If num1.ToString.Length < num2.ToString.Length Then
                                zenkaku = (num2.ToString.Length - num1.ToString.Length) * 7
                                bb = xx + ccc + 5
                                suu = 0
                                bbb = 0
                                bbbb = 0
                                go = 0
                                b = 0
                                For i = 0 To num1.Length - 1
                                    ' A √ in the numerator draws the sign and moves 17 px. xxx
                                    ' records where the radicand starts and yyy how many
                                    ' characters there are from the √ to the end of num1. suu = 6
                                    ' and b = 2 record the extra widths a root adds.
                                    If num1.Substring(i, 1) = "√" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, bb + zenkaku, yy - 12)
                                        bbb = bb + 15 + 5
                                        bb = bb + 15 + 2
                                        suu = 6
                                        b = 2
                                        xxx = bb
                                        yyy = num1.Length - (num1.IndexOf("√"))
                                    ElseIf num1.Substring(i, 1) = "Æ" Then
                                        g.DrawString("+", fonttype1, Brushes.Black, bb + zenkaku, yy - 14)
                                        g.DrawString("-", fonttype1, Brushes.Black, bb + zenkaku, yy - 4)
                                        bb = bb + 14
                                    ElseIf num1.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, bb + zenkaku + 4, yy - 12)
                                        bb = bb + 10
                                    Else
                                        If num1.Substring(i, 1) >= "a" And num1.Substring(i, 1) <= "z" Then
                                            g.DrawString(num1.Substring(i, 1), fonttype3, Brushes.Black, bb + zenkaku, (yy - 12) - 5 + 2)
                                        Else
                                            g.DrawString(num1.Substring(i, 1), fonttype1, Brushes.Black, bb + zenkaku, yy - 12)
                                        End If
                                        bb = bb + 14
                                    End If
                                    If suu = 6 Then
                                        If num1.Substring(i, 1) = "+" Or num1.Substring(i, 1) = "-" Then
                                            go = bb + 5 - 14
                                        End If
                                    End If
                                Next
                                If num1.IndexOf("√") >= 0 Then
                                    ' The overline runs 15 px per character counted in yyy, minus
                                    ' 7. For num1 = "√3" over a three-character num2, with B =
                                    ' xx+ccc+5: zenkaku = 7, √ at B+7, xxx = B+17, yyy = 2, so the
                                    ' line spans B+24 to B+47.
                                    g.DrawLine(pen1b, xxx + zenkaku, yy - 11, xxx + zenkaku + 15 * yyy - 7, yy - 11)
                                End If
                                ' Denominator characters sit at a fixed 15 px pitch from xx+ccc+5.
                                ' "ß" and "á" draw a √ with a 10 px or 25 px overline and set fff,
                                ' which lowers every later denominator character by 4 px, in this
                                ' fraction and in any later one in the same call.
                                For i = 0 To num2.Length - 1

                                    If num2.Substring(i, 1) >= "a" And num2.Substring(i, 1) <= "z" Then
                                        g.DrawString(num2.Substring(i, 1), fonttype3, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 12) - 5 + 2)

                                    ElseIf num2.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 12) + 2)

                                    ElseIf num2.Substring(i, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 8))
                                        fff = True
                                        g.DrawLine(pen1b, xx + ccc + 15 + 15 * (i + 1), 25 + yy - 9, xx + ccc + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                                    ElseIf num2.Substring(i, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 8))
                                        fff = True
                                        g.DrawLine(pen1b, xx + ccc + 15 + 15 * (i + 1), 25 + yy - 9, xx + ccc + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                                    ElseIf fff = False Then
                                        g.DrawString(num2.Substring(i, 1), fonttype1, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 12))

                                    Else
                                        g.DrawString(num2.Substring(i, 1), fonttype1, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 8))
                                    End If
                                Next
                                ' In this branch the bar and advance follow the denominator. For a
                                ' three-character num2, bb = 44, the bar runs from xx+ccc+5 to
                                ' xx+ccc+57, ccc grows by 56 and ddd by 4 (length + 1).
                                bb = num2.ToString.Length * 13 + 5
                                g.DrawLine(pen1b, xx + ccc + 5, 25 + yy - 12, xx + ccc + bb + 13, 25 + yy - 12)
                                ccc = ccc + bb + 7 + 5
                                ddd = ddd + num2.ToString.Length + 1
                            Else
                                ' Numerator at least as long: the numerator starts at xx+ccc+5
                                ' without shift, and the denominator moves right by zenkaku =
                                ' (len(num1) - len(num2)) * 7, plus b = 2 when the numerator holds
                                ' a root.
                                zenkaku = (num1.ToString.Length - num2.ToString.Length) * 7
                                bb = xx + ccc + 5
                                suu = 0
                                bbb = 0
                                bbbb = 0
                                go = 0
                                b = 0
                                For i = 0 To num1.Length - 1
                                    If num1.Substring(i, 1) = "√" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, bb, yy - 12)
                                        bbb = bb + 15 + 5
                                        bb = bb + 15 + 2
                                        suu = 6
                                        b = 2
                                    ElseIf num1.Substring(i, 1) = "Æ" Then
                                        g.DrawString("+", fonttype1, Brushes.Black, bb, yy - 14)
                                        g.DrawString("-", fonttype1, Brushes.Black, bb, yy - 4)
                                        bb = bb + 14
                                    ElseIf num1.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, bb + 4, yy - 12)
                                        bb = bb + 10
                                    Else
                                        If num1.Substring(i, 1) >= "a" And num1.Substring(i, 1) <= "z" Then
                                            g.DrawString(num1.Substring(i, 1), fonttype3, Brushes.Black, bb, (yy - 12) - 5)
                                        Else
                                            g.DrawString(num1.Substring(i, 1), fonttype1, Brushes.Black, bb, yy - 12)
                                        End If
                                        bb = bb + 14
                                    End If
                                    ' After a √, go records each "+" or "-" as its start plus 5
                                    ' px. Signs before the √ are ignored because suu is still 0,
                                    ' and a later sign overwrites an earlier one.
                                    If suu = 6 Then
                                        If num1.Substring(i, 1) = "+" Or num1.Substring(i, 1) = "-" Then
                                            go = bb + 5 - 14
                                        End If
                                    End If
                                Next
                                ' The overline stops at go when a sign follows the root, otherwise
                                ' it runs 5 px past the numerator. For num1 = "√2+1" from B: bbb =
                                ' B+20, "2" at B+17, "+" at B+31 giving go = B+36, "1" at B+45 and
                                ' bbbb = B+64. The line spans B+20 to B+36, over the 2 only.
                                If suu = 6 Then
                                    bbbb = bb + 5
                                    If bbbb > go And go > 0 Then
                                        g.DrawLine(pen1b, bbb, yy - 11, go, yy - 11)
                                    Else
                                        g.DrawLine(pen1b, bbb, yy - 11, bbbb, yy - 11)
                                    End If
                                End If
                                For i = 0 To num2.Length - 1
                                    If num2.Substring(i, 1) >= "a" And num2.Substring(i, 1) <= "z" Then
                                        g.DrawString(num2.Substring(i, 1), fonttype3, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 12) - 5 + 2)
                                    ElseIf num2.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 12) + 2)
                                    ElseIf num2.Substring(i, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 8))
                                        fff = True
                                        g.DrawLine(pen1b, xx + ccc + 15 + zenkaku + b + 15 * (i + 1), 25 + yy - 9, xx + ccc + 15 + zenkaku + b + 15 * (i + 1) + 10, 25 + yy - 9)
                                    ElseIf num2.Substring(i, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 8))
                                        fff = True
                                        g.DrawLine(pen1b, xx + ccc + 15 + zenkaku + b + 15 * (i + 1), 25 + yy - 9, xx + ccc + 15 + zenkaku + b + 15 * (i + 1) + 25, 25 + yy - 9)
                                    ElseIf fff = False Then
                                        g.DrawString(num2.Substring(i, 1), fonttype1, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 12))
                                    Else
                                        g.DrawString(num2.Substring(i, 1), fonttype1, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 8))
                                    End If
                                Next
                                ' The bar follows the numerator: bb = 14*len(num1) + 5, plus 6 px
                                ' (suu) when a root is present. For "√2+1", bb = 61, the bar ends
                                ' at xx+ccc+74 and ccc grows by 74.
                                bb = num1.ToString.Length * 14 + 5
                                g.DrawLine(pen1b, xx + ccc + 5, 25 + yy - 12, xx + ccc + bb + 7 + suu, 25 + yy - 12)
                                ccc = ccc + bb + 7 + 5 + suu - 5
                                ddd = ddd + num1.ToString.Length + 1
                            End If
                        End If
                    End If

                Else
                    ' Any other character is drawn in fonttype1. If its Shift_JIS byte count
                    ' equals its length it is half-width (14 px, 1 unit). Otherwise it is
                    ' full-width (28 px, 2 units), except "°", which counts 2 units but advances
                    ' only 12 px.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ccc, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        ccc = ccc + 14
                        ddd = ddd + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            ccc = ccc + 12
                        Else
                            ccc = ccc + 28
                        End If
                        ddd = ddd + 2
                    End If
                End If
            End If
            ' Wrap test after every pass. A line ends when ddd reaches 2*su units or ccc passes
            ' 27*su px. With su = 20 and only full-width text, the 20th character brings ccc to
            ' 560 > 540 and ddd to 40, so the line breaks after it.
            If ddd >= su * 2 Or ccc > 27 * su Then
                ' A period or comma that would start the next line is drawn at the end of this one
                ' instead. Appending a space before removing the current character keeps st's
                ' length in step with the loop, and the Remove below then drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ccc, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                zenkaku = ccc
                ddd = 0
                yy = yy + ren
                ccc = 0
            End If
            ' Each span handler has already moved its closing marker to the front, so this removes
            ' it.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup and wrap rules as gyou2, but the glyphs go to g3/img3 rather than the sheet.
    ''' Anything past img3's 300×600 px is clipped. There is no "Þ"/"Ý" toggle, and the bracket
    ''' tiles are white over their full 50×100 before being stretched to 50×200.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim suu As Integer
        Dim b As Integer
        Dim bb As Integer
        Dim str1 As String
        Dim zenkaku As Integer
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)

        Dim ren As Integer
        Dim go As Integer

        ren = 40
        yy = 12 + yy
        Dim ccc As Integer
        Dim ddd As Integer
        Dim eee As Integer
        Dim bbb As Integer
        Dim bbbb As Integer
        Dim sss, num1, num2, num3, numh As String
        ccc = 0
        ddd = 0

        ' Same one-character-per-pass walk as gyou2, with the same padding of st by the span
        ' handlers.
        For zz = 1 To st.Length
            ' Here the letter test is the plain range "a" to "z".
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ccc, (yy - 6) + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ccc = ccc + 22
                Else
                    ccc = ccc + 15
                End If
                ddd = ddd + 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("$")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    g3.DrawString(sss, fnti, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + sss.Length * 32
                    ddd = ddd + sss.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Í" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img4, xx + ccc + 5, yy - 12, 50, 200)
                    ccc = ccc + 11
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img4, xx + ccc + 3, yy - 12, 50, 200)
                    ccc = ccc + 14 - 5 + 3
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img4, xx + ccc + 5, yy - 12, 50, 200)
                    ccc = ccc + 11
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img4, xx + ccc + 3, yy - 12, 50, 200)
                    ccc = ccc + 14 - 5 + 3
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("&")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    ' In this root the √, digits and symbols use the fixed fnt and letters use
                    ' fntcc, so they ignore the bold or regular choice made in Load.
                    g3.DrawString("√", fnt, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 19
                    ddd = ddd + 1
                    Dim gok1 As String
                    gok1 = sss

                    For www = 1 To sss.Length

                        If Strings.Left(gok1, 1) >= "a" And Strings.Left(gok1, zz) < "{" Then
                            g3.DrawString(Strings.Left(gok1, 1), fntcc, Brushes.Black, xx + ccc, (yy - 6) + 3)

                            If Strings.Left(gok1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                ccc = ccc + 18
                            Else
                                ccc = ccc + 18
                            End If
                            ddd = ddd + 1

                        ElseIf Strings.Left(gok1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + ccc, yy)
                            ccc = ccc + 10
                            ddd = ddd + 1
                        ElseIf Strings.Left(gok1, 1) >= "'" And Strings.Left(gok1, 1) < ":" Then
                            g3.DrawString(Strings.Left(gok1, 1), fnt, Brushes.Black, xx + ccc, (yy - 6) + 7)
                            ccc = ccc + 15
                            ddd = ddd + 1
                        Else
                            g3.DrawString(Strings.Left(gok1, 1), fnt, Brushes.Black, xx + ccc, (yy - 6) + 7)
                            ccc = ccc + 15 + 8
                            ddd = ddd + 1
                        End If
                        gok1 = gok1.Remove(0, 1)
                    Next
                    g3.DrawLine(pen1b, xx + ccc - sss.Length * 16 + 10, yy + 1, xx + ccc + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("@")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    g3.DrawString(sss, fonttype1, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + sss.Length * 16
                    ddd = ddd + sss.Length
                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) & "   "
                    eee = st.IndexOf("¢")
                    sss = Strings.Left(st, eee)
                    numh = ""
                    For i = 1 To sss.Length + 2
                        numh = numh & " "
                    Next
                    st = st.Remove(0, eee) + numh
                    g3.DrawString(sss, fonttype1, Brushes.Black, xx + ccc + 3, yy)
                    If sss.Length = 2 Then
                        g3.DrawArc(pen1b, xx + ccc + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + ccc + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    ccc = ccc + sss.Length * 16
                    ddd = ddd + sss.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then
                    g3.DrawString("+", fonttype1, Brushes.Black, xx + ccc + 3, yy - 2)
                    g3.DrawString("-", fonttype1, Brushes.Black, xx + ccc + 3, yy + 8)
                    ccc = ccc + 17
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "^" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 3, yy)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + ccc + 3, yy - 12)
                    ccc = ccc + 12
                    ddd = ddd + 1
                ElseIf Strings.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + "  "
                    eee = st.IndexOf("/")
                    num1 = Strings.Left(st, eee)
                    st = st.Remove(0, eee + 1) + "                   　  "
                    eee = st.IndexOf("#")
                    num2 = Strings.Left(st, eee)
                    st = st.Remove(0, eee) + "                    　 "
                    ccc = ccc + 2
                    If num1 = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + ccc, yy)
                        ccc = ccc + 15
                        ddd = ddd + 1
                    Else
                        If num2 = "1" Then
                            g3.DrawString(num1, fonttype1, Brushes.Black, xx + ccc, yy)
                            ccc = ccc + num1.Length * 15
                            ddd = ddd + num1.ToString.Length
                        Else
                            If num1.ToString.Length < num2.ToString.Length Then
                                zenkaku = (num2.ToString.Length - num1.ToString.Length) * 7
                                bb = xx + ccc + 5
                                suu = 0
                                bbb = 0
                                bbbb = 0
                                go = 0
                                b = 0
                                For i = 0 To num1.Length - 1
                                    If num1.Substring(i, 1) = "√" Then
                                        g3.DrawString("√", fonttype1, Brushes.Black, bb + zenkaku, yy - 12)
                                        bbb = bb + 15 + 5
                                        bb = bb + 15 + 2
                                        suu = 6
                                        b = 2
                                    ElseIf num1.Substring(i, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, bb + zenkaku, yy - 14)
                                        g3.DrawString("-", fonttype1, Brushes.Black, bb + zenkaku, yy - 4)
                                        bb = bb + 14
                                    ElseIf num1.Substring(i, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, bb + zenkaku + 4, yy - 12)
                                        bb = bb + 10
                                    Else
                                        If num1.Substring(i, 1) >= "a" And num1.Substring(i, 1) <= "z" Then
                                            g3.DrawString(num1.Substring(i, 1), fonttype3, Brushes.Black, bb + zenkaku, (yy - 12) - 5 + 2)
                                        Else
                                            g3.DrawString(num1.Substring(i, 1), fonttype1, Brushes.Black, bb + zenkaku, yy - 12)
                                        End If
                                        bb = bb + 14
                                    End If
                                    If suu = 6 Then
                                        If num1.Substring(i, 1) = "+" Or num1.Substring(i, 1) = "-" Then
                                            go = bb + 5 - 14
                                        End If
                                    End If
                                Next
                                ' In this branch the root overline is moved by zenkaku along with
                                ' the numerator, and it stops at go when a "+" or "-" follows the
                                ' √.
                                If suu = 6 Then
                                    bbbb = bb + 5
                                    If bbbb > go And go > 0 Then
                                        g3.DrawLine(pen1b, bbb + zenkaku, yy - 11, go + zenkaku, yy - 11)
                                    Else
                                        g3.DrawLine(pen1b, bbb + zenkaku, yy - 11, bbbb + zenkaku, yy - 11)
                                    End If
                                End If

                                ' The denominator here has only two cases, lowercase letters in
                                ' fonttype3 and everything else in fonttype1; "^", "ß" and "á" get
                                ' no special drawing.
                                For i = 0 To num2.Length - 1

                                    If num2.Substring(i, 1) >= "a" And num2.Substring(i, 1) <= "z" Then
                                        g3.DrawString(num2.Substring(i, 1), fonttype3, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 12) - 5 + 2)
                                    Else
                                        g3.DrawString(num2.Substring(i, 1), fonttype1, Brushes.Black, xx + ccc + 5 + 15 * i, ((23 + yy) - 12))
                                    End If
                                Next
                                bb = num2.ToString.Length * 13 + 5
                                g3.DrawLine(pen1b, xx + ccc + 5, 25 + yy - 12, xx + ccc + bb + 13, 25 + yy - 12)
                                ccc = ccc + bb + 7 + 5
                                ddd = ddd + num2.ToString.Length + 1
                            Else
                                zenkaku = (num1.ToString.Length - num2.ToString.Length) * 7
                                bb = xx + ccc + 5
                                suu = 0
                                bbb = 0
                                bbbb = 0
                                go = 0
                                b = 0
                                For i = 0 To num1.Length - 1
                                    If num1.Substring(i, 1) = "√" Then
                                        g3.DrawString("√", fonttype1, Brushes.Black, bb, yy - 12)
                                        bbb = bb + 15 + 5
                                        bb = bb + 15 + 2
                                        suu = 6
                                        b = 2
                                    ElseIf num1.Substring(i, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, bb, yy - 14)
                                        g3.DrawString("-", fonttype1, Brushes.Black, bb, yy - 4)
                                        bb = bb + 14
                                    ElseIf num1.Substring(i, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, bb + 4, yy - 12)
                                        bb = bb + 10
                                    Else
                                        If num1.Substring(i, 1) >= "a" And num1.Substring(i, 1) <= "z" Then
                                            g3.DrawString(num1.Substring(i, 1), fonttype3, Brushes.Black, bb, (yy - 12) - 5 + 2)
                                        Else
                                            g3.DrawString(num1.Substring(i, 1), fonttype1, Brushes.Black, bb, yy - 12)
                                        End If
                                        bb = bb + 14
                                    End If
                                    If suu = 6 Then
                                        If num1.Substring(i, 1) = "+" Or num1.Substring(i, 1) = "-" Then
                                            go = bb + 5 - 14
                                        End If
                                    End If
                                Next
                                If suu = 6 Then
                                    bbbb = bb + 5
                                    If bbbb > go And go > 0 Then
                                        g3.DrawLine(pen1b, bbb, yy - 11, go, yy - 11)
                                    Else
                                        g3.DrawLine(pen1b, bbb, yy - 11, bbbb, yy - 11)
                                    End If
                                End If
                                For i = 0 To num2.Length - 1
                                    If num2.Substring(i, 1) >= "a" And num2.Substring(i, 1) <= "z" Then
                                        g3.DrawString(num2.Substring(i, 1), fonttype3, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 12) - 5 + 2)
                                    Else
                                        g3.DrawString(num2.Substring(i, 1), fonttype1, Brushes.Black, xx + ccc + 5 + zenkaku + b + 15 * i, ((23 + yy) - 12))
                                    End If

                                Next

                                bb = num1.ToString.Length * 14 + 5
                                g3.DrawLine(pen1b, xx + ccc + 5, 25 + yy - 12, xx + ccc + bb + 7 + suu, 25 + yy - 12)
                                ccc = ccc + bb + 7 + 5 + suu - 5
                                ddd = ddd + num1.ToString.Length + 1
                            End If
                        End If
                    End If

                Else
                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ccc, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        ccc = ccc + 14
                        ddd = ddd + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            ccc = ccc + 12
                        Else
                            ccc = ccc + 28
                        End If
                        ddd = ddd + 2
                    End If
                End If
            End If
            ' Same wrap rule and punctuation carry as gyou2, drawn on g3.
            If ddd >= su * 2 Or ccc > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ccc, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                zenkaku = ccc
                ddd = 0
                yy = yy + ren
                ccc = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet on img, the question half from y 0 and the answer half from y 1040,
    ''' and hands img to PictureBox1. Every input comes from Form11: font weight, headings, the
    ''' problem arrays and four problem numbers. Only layouts 1 (with 2 folded into it) and 4 draw
    ''' problems; any other moniti(1) leaves just the headings.
    ''' </summary>
    Private Sub Form17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim jjj(4) As Integer
        Dim sort As Integer
        ' RadioButton1 selects the bold set for all four fonttype fields. They must be set before
        ' the first gyou2 call.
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

        ' Copies indices 0..100 of each Form11 array, so each local array needs at least 101
        ' slots.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next
        ' Problem numbers for the four slots. Assigning the text to an Integer converts it
        ' implicitly, so each box must hold a whole number that is a valid index into mondai and
        ' the answer arrays.
        jjj(1) = Form11.TextBox3.Text
        jjj(2) = Form11.TextBox4.Text
        jjj(3) = Form11.TextBox5.Text
        jjj(4) = Form11.TextBox6.Text

        ' Paints the sheet white so the image has an opaque background before anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 selects a heading built from a fixed prefix and TextBox1, drawn at x 190.
        ' Otherwise TextBox2 alone is the heading, drawn at x 100.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a name box, a 550×60 rectangle at the top right with its label inside.
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        Dim kotae As Integer
        Dim lllll As Integer

        kotae = 1040
        lllll = 70

        ' The answer-half heading is the same title with a suffix added, drawn 1040 px lower.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + kotae)
        Else
            g.DrawString(Form11.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + kotae)
        End If
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + kotae)
            g.DrawRectangle(pen1b, 740, 30 + kotae, 550, 60)
        End If
        ' Layout 2 is drawn exactly like layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        ' Layout 1 draws mondai(0) as an instruction line wrapped at 20 characters, then a 2×2
        ' grid. Odd slots go at x 0 with y = 190*i - 10, and even slots at x 650 with y = 190*i -
        ' 200, so slots 1 and 2 share y 180 and slots 3 and 4 share y 560.
        If moniti(1) = 1 Then '1F
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If (i Mod 2 = 0) Then
                    ' StrConv with vbWide turns the slot number into a full-width digit, which
                    ' gyou2 counts as 2 units.
                    gyou2(650, 190 * i - 200, "(" & (StrConv(i.ToString, vbWide)) & ")  " & mondai(jjj(i)), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" & (StrConv(i.ToString, vbWide)) & ")  " & mondai(jjj(i)), 30)
                End If
            Next
        End If
        ' Answer half of layout 1: the problems again at su = 35, so they wrap later than the
        ' question half's 30. Below each problem come up to three "=" lines from monstkota at the
        ' problem number, +10 and +20, each 70 px to the right and 50, 100 or 150 px lower.
        ' Entries that are empty or Nothing compare equal to "" and are skipped.
        If moniti(1) = 1 Then '1F
            gyou2(0, 90 + kotae, mondai(0), 20)
            For i = 1 To 4

                If (i Mod 2 = 0) Then
                    gyou2(650, 190 * i + kotae - 200, "(" & (StrConv(i.ToString, vbWide)) & ")  " & mondai(jjj(i)), 35)
                    If monstkota(jjj(i)) <> "" Then
                        gyou2(0 + lllll + 650, 190 * i + kotae - 200 + 50, "=" & monstkota(jjj(i)), 35)
                    End If

                    If monstkota(jjj(i) + 10) <> "" Then
                        gyou2(0 + lllll + 650, 190 * i + kotae + 50 - 200 + 50, "=" & monstkota(jjj(i) + 10), 35)
                    End If
                    If monstkota(jjj(i) + 20) <> "" Then
                        gyou2(0 + lllll + 650, 190 * i + kotae + 100 - 200 + 50, "=" & monstkota(jjj(i) + 20), 35)
                    End If

                Else
                    gyou2(0, 190 * i + 190 + kotae - 200, "(" & (StrConv(i.ToString, vbWide)) & ")  " & mondai(jjj(i)), 35)
                    If monstkota(jjj(i)) <> "" Then
                        gyou2(0 + lllll, 190 * i + 190 + kotae - 200 + 50, "=" & monstkota(jjj(i)), 35)
                    End If
                    If monstkota(jjj(i) + 10) <> "" Then
                        gyou2(0 + lllll, 190 * i + 190 + kotae + 50 - 200 + 50, "=" & monstkota(jjj(i) + 10), 35)
                    End If
                    If monstkota(jjj(i) + 20) <> "" Then
                        gyou2(0 + lllll, 190 * i + 190 + kotae + 100 - 200 + 50, "=" & monstkota(jjj(i) + 20), 35)
                    End If
                End If
            Next
        End If

        ' Layout 4 draws its question half with no offset or indent.
        kotae = 0
        lllll = 0
        ' moniti(10) = 3 makes the column rule 30 px longer, 210 px instead of 180.
        If moniti(10) = 3 Then
            sort = 30
        Else
            sort = 0
        End If
        ' Layout 4: each problem string holds three parts separated by backslashes, split into
        ' aaa2, bbb2 and ccc2. "12\+\34" gives "12", "+" and "34". A string with fewer than two
        ' backslashes makes IndexOf return -1 and Substring throw.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                Dim aaa2 As String
                Dim bbb2 As String
                Dim ccc2 As String
                aaa2 = ""
                bbb2 = ""
                ccc2 = ""
                Dim nagasa As String
                Dim ichi As Integer
                nagasa = mondai(jjj(i))

                ichi = nagasa.IndexOf("\")

                aaa2 = nagasa.Substring(0, ichi)
                nagasa = nagasa.Substring((ichi + 1))
                ichi = nagasa.IndexOf("\")
                bbb2 = nagasa.Substring(0, ichi)
                ccc2 = nagasa.Substring((ichi + 1))


                ' Column arithmetic relative to the slot origin (x, y): the number label at (x,
                ' y), aaa2 at (x+140, y), bbb2 at (x+100, y+30) to the left of ccc2 at (x+140,
                ' y+30), and a rule from x+100 to x+280+sort at y+72 under both rows. su = 15
                ' keeps each part to 15 full-width characters per line.
                If (i Mod 2 = 0) Then
                    gyou2(0 + lllll + 650, 190 * i + kotae - 200, "(" & (StrConv(i.ToString, vbWide)) & ")", 35)
                    gyou2(0 + lllll + 650 + 100, 190 * i + kotae - 200 + 30, bbb2, 15)

                    gyou2(0 + lllll + 650 + 100 + 40, 190 * i + kotae - 200, aaa2, 15)
                    gyou2(0 + lllll + 650 + 100 + 40, 190 * i + kotae - 200 + 30, ccc2, 15)
                    g.DrawLine(pen1b, 0 + lllll + 650 + 100, 190 * i + kotae - 200 + 72, 0 + lllll + 650 + 100 + 180 + sort, 190 * i + kotae - 200 + 72)

                Else
                    gyou2(0 + lllll, 190 * i + 190 + kotae - 200, "(" & (StrConv(i.ToString, vbWide)) & ")", 35)

                    gyou2(0 + lllll + 100, 190 * i + 190 - 200 + kotae + 30, bbb2, 15)
                    gyou2(0 + lllll + 100 + 40, 190 * i + 190 - 200 + kotae, aaa2, 15)
                    gyou2(0 + lllll + 100 + 40, 190 * i + 190 - 200 + kotae + 30, ccc2, 15)
                    g.DrawLine(pen1b, 0 + lllll + 100, 190 * i + kotae + 190 - 200 + 72, 0 + lllll + 100 + 180 + sort, 190 * i + kotae + 190 - 200 + 72)
                End If
            Next
        End If
        ' The answer half of layout 4 repeats the same placement 1040 px lower, without the answer
        ' indent.
        kotae = 1040
        lllll = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + kotae, mondai(0), 20)
            For i = 1 To 4
                Dim aaa2 As String
                Dim bbb2 As String
                Dim ccc2 As String
                aaa2 = ""
                bbb2 = ""
                ccc2 = ""
                Dim nagasa As String
                Dim ichi As Integer
                nagasa = mondai(jjj(i))

                ichi = nagasa.IndexOf("\")

                aaa2 = nagasa.Substring(0, ichi)
                nagasa = nagasa.Substring((ichi + 1))
                ichi = nagasa.IndexOf("\")
                bbb2 = nagasa.Substring(0, ichi)
                ccc2 = nagasa.Substring((ichi + 1))


                If (i Mod 2 = 0) Then
                    gyou2(0 + lllll + 650, 190 * i + kotae - 200, "(" & (StrConv(i.ToString, vbWide)) & ")", 35)
                    gyou2(0 + lllll + 650 + 100, 190 * i + kotae - 200 + 30, bbb2, 15)
                    gyou2(0 + lllll + 650 + 100 + 40, 190 * i + kotae - 200, aaa2, 15)
                    gyou2(0 + lllll + 650 + 100 + 40, 190 * i + kotae - 200 + 30, ccc2, 15)
                    g.DrawLine(pen1b, 0 + lllll + 650 + 100, 190 * i + kotae - 200 + 72, 0 + lllll + 650 + 100 + 180 + sort, 190 * i + kotae - 200 + 72)
                    ' The answer monkotas(jjj(i)) is placed at y+60. gyou2 adds 12 to y, so its
                    ' text starts at the rule's y+72 and sits just under it.
                    gyou2(0 + lllll + 650 + 100 + 40, 190 * i + kotae - 200 + 60, monkotas(jjj(i)), 15)
                Else
                    gyou2(0 + lllll, 190 * i + 190 + kotae - 200, "(" & (StrConv(i.ToString, vbWide)) & ")", 35)
                    gyou2(0 + lllll + 100, 190 * i + 190 - 200 + kotae + 30, bbb2, 15)
                    gyou2(0 + lllll + 100 + 40, 190 * i + 190 - 200 + kotae, aaa2, 15)
                    gyou2(0 + lllll + 100 + 40, 190 * i + 190 - 200 + kotae + 30, ccc2, 15)
                    g.DrawLine(pen1b, 0 + lllll + 100, 190 * i + kotae + 190 - 200 + 72, 0 + lllll + 100 + 180 + sort, 190 * i + kotae + 190 - 200 + 72)
                    gyou2(0 + lllll + 100 + 40, 190 * i + kotae + 190 - 200 + 60, monkotas(jjj(i)), 15)
                End If
            Next
        End If

        ' Printing and clipboard copy both read the image from here.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the sheet image on the clipboard. Passing True keeps the
    ''' data there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If ret = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
