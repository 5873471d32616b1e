' Draws a printable worksheet as a bitmap, with questions in the top half and the matching answers
' in the bottom half. On load the form copies problem strings and option settings from Form71,
' picks regular or bold fonts, and lays out four problems in a pattern chosen by moniti(1) onto
' the 1310×1940 bitmap img, which PictureBox1 then shows. All text goes through gyou2, which reads
' a compact markup character by character (fractions, roots, exponents, stretched brackets,
' literal runs), moves a horizontal pen position and wraps to a new 40-px row when a row is full.
' gyou23 and kakko draw the same way onto the smaller img3, and gkakko onto img. Button1 prints
' the shown image scaled into the page margins, and clicking the picture copies it to the
' clipboard.
Imports System.Text

Public Class Form74
    Dim memoryImage As Bitmap

    ''' <summary>
    ''' Public bitmap the same 1310×1940 size as img, with its Graphics in gc; no method in this
    ''' class draws on it.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Main sheet surface: every drawing call in Form74_Load and gyou2 goes through g onto img.
    ''' Questions start at y 0 and answers start at y 1040, which splits the 1940-px height into two
    ''' halves.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Smaller 300×600 surface that kakko and gyou23 draw on instead of the main sheet.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Most markup drawing uses the fonttype fields chosen at load. fnti draws $ runs,
    ''' fntt draws the small exponent digits inside &amp; roots, and fntc draws the braces in kakko
    ''' and gkakko.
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
    Dim fntcc As New Font("Times New Roman", 22, (FontStyle.Italic))
    ''' <summary>
    ''' Xor of two distinct flag bits sets both bits, the same as Or, so this font is bold italic.
    ''' It is the bold counterpart of fntcc, used for letters when the bold option is on.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, (FontStyle.Bold Xor FontStyle.Italic))

    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)

    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every root overline, fraction bar and arc in the renderers. pen2b draws the
    ''' heavier rules in the pattern-3 answer layout.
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
    ''' Filled in Form74_Load from the same-named arrays on Form71, for indices 0 to 100 only.
    ''' mondai has slots up to 120, but slots above 100 stay Nothing here. moniti(1) chooses the
    ''' layout pattern, and moniti(10) = 3 lengthens the pattern-4 rule.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set once in Form74_Load from Form71.RadioButton1. fonttype1 is body text, fonttype2 is small
    ''' exponent digits, fonttype3 is italic Latin letters and fonttype4 is the title. They are
    ''' Nothing until Load runs, and DrawString throws ArgumentNullException for a Nothing font, so
    ''' gyou2 and gyou23 depend on Load having run first.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font


    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. Half-width ASCII takes one byte per
    ''' character and full-width Japanese takes two: "A" gives 1 and "あ" gives 2. The renderers
    ''' compare this with the character count to tell half-width characters from full-width ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length: sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab". A negative iLength passes
    ''' the test and reaches Substring with a start past the end, which throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger than its
    ''' length: sLeft("abcde", 2) is "ab". A negative iLength reaches Substring(0, negative) and
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function


    ''' <summary>
    ''' Shows the print dialog and then the page setup dialog for one PrintDocument. It prints only
    ''' when both dialogs return OK, and pd_PrintPage then draws the picture.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New Drawing.Printing.PrintDocument()
        ' The handler is attached before any dialog opens, so the PrintPage event fired by
        ' pd.Print() reaches pd_PrintPage.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' Create the dialogs.
        Dim dlg1 As New PrintDialog
        dlg1.Document = pd
        Dim dlg2 As New PageSetupDialog
        dlg2.Document = pd
        ' With metric on, the dialog shows millimetres but stores hundredths of an inch, so each
        ' margin of 150 is 1.5 inches. Assigning Document makes PageSettings the document's
        ' default page settings, so these margins become the MarginBounds that pd_PrintPage
        ' receives.
        dlg2.EnableMetric = True
        dlg2.PageSettings.Margins.Top = 150
        dlg2.PageSettings.Margins.Bottom = 150
        dlg2.PageSettings.Margins.Right = 150
        dlg2.PageSettings.Margins.Left = 150

        ' Display PrintDialog1.
        If dlg1.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Display PageSetupDialog2.
            If dlg2.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Print.
                pd.Print()
            End If
        End If
        ' The dialogs and the document are disposed whether the user printed or cancelled at
        ' either dialog.
        dlg2.Dispose()
        dlg1.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Prints one page. The whole picture is stretched into the margin rectangle, so its 1310×1940
    ''' aspect ratio is kept only if the margins happen to match it.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs)

        ' Determine the image size.
        Dim size As Rectangle = e.MarginBounds

        ' PictureBox1.Image is the img set at the end of Form74_Load. If it were Nothing,
        ' DrawImage would throw ArgumentNullException.
        e.Graphics.DrawImage(PictureBox1.Image, size)
        ' False ends the print job after this single page.
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a "{" in fntc into a fresh 30×60 white tile, then copies the tile onto g3 into a box
    ''' 30 wide and bai tall, placed 10 px left and 13 px up from (xx, yy). Only the height is
    ''' scaled: bai = 120 doubles the brace's height and bai = 60 leaves it unchanged. The white
    ''' fill makes the tile opaque, so it covers whatever lies under the box.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Same brace drawing as kakko, but the stretched tile lands on the main sheet through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub



    ''' <summary>
    ''' Draws markup text st on the main sheet starting at (xx, yy). gyousa is the pen's x offset
    ''' from xx, c counts width units on the current row (1 per half-width and 2 per full-width
    ''' character), and su is the row capacity in full-width characters. Each pass inspects the
    ''' first character of st, draws it or the token it opens, moves gyousa on, and then removes
    ''' that first character at the bottom of the loop.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i As Integer
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        ' ru is switched by Þ/Ý and turned on by ß/á in a denominator; while it is True, plain
        ' denominator characters sit 4 px lower. rub marks a √ in the denominator of a fraction
        ' whose numerator is not shorter. ruc asks for an overline after a ¶ root.
        Dim ru As Boolean = False
        Dim rub As Boolean = False
        Dim ruc As Boolean = False
        Dim gyo As Integer

        Dim j, gyousa, ruto, c, fs, sp, ruo As Integer
        Dim gs, rut, rutc, ruts, hu, rut0, rt1, sara, sarashita As Integer
        Dim iki, iki2, rts, mojiS As String

        ' Each wrap moves down 40 px. The 12-px shift places the first row's baseline so that
        ' raised exponents and numerators drawn at yy - 12 still land at or below the yy passed
        ' in.
        gyo = 40
        yy = 12 + yy

        gyousa = 0
        c = 0

        ' The For bound is read once from the string's starting length. Branches that use up a
        ' multi-character token therefore pad st with spaces, so the Remove at the bottom never
        ' runs past the end; any passes left over just walk through that padding.
        For i = 1 To st.Length
            ' Þ and Ý only switch ru; they draw nothing and move neither gyousa nor c.
            If Strings.Left(st, 1) = "Þ" Then
                ru = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ru = False
            ElseIf (Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{") Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + gyousa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    gyousa = gyousa + 22
                Else
                    gyousa = gyousa + 15
                End If

                c = c + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $...$ draws the text between the markers in fnti. For st = "$ab$c", st becomes
                ' "ab$c   ", sp = 2 and iki = "ab". Removing "ab" and adding 4 spaces gives "$c"
                ' plus 7 spaces, and the closing $ goes at the bottom of the loop. The run then
                ' advances 32 px per character.
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("$")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g.DrawString(iki, fnti, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + iki.Length * 32
                c = c + iki.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ''(開き
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' The shared img5 tile has its top 35 rows cleared and a "(" drawn in, and then
                ' the whole 50×100 tile is stretched into a 50×200 box. That doubles the bracket's
                ' height so it spans two stacked rows, such as a fraction. The net advance is 11
                ' px.
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + gyousa + 5, yy - 12, 50, 200)
                gyousa = gyousa + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                ''　)　閉じ
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + gyousa + 3, yy - 12, 50, 200)
                ' The closing bracket advances a net 12 px and sits 2 px further left in its box
                ' than the opening one.
                gyousa = gyousa + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                ''{ 開き
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' Same stretched-tile drawing for the curly brace pair Ú and Ù.
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + gyousa + 5, yy - 12, 50, 200)
                gyousa = gyousa + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                ''　}　閉じ
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + gyousa + 3, yy - 12, 50, 200)
                gyousa = gyousa + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &...& draws a √ and then walks the enclosed text with its own per-character
                ' widths: letters 18, the ^ ~ ¡ exponent digits 10, characters from "'" to "9" 15,
                ' and anything else 23. Finally it draws an overline at yy + 1. For "&2&" starting
                ' at gyousa g, ruto = g + 22, the "2" moves gyousa from g + 19 to g + 34, and the
                ' overline runs from xx + g + 22 to xx + g + 39.
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("&")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g.DrawString("√", fonttype1, Brushes.Black, xx + gyousa + 3, yy)
                ruto = gyousa + 22

                gyousa = gyousa + 19
                c = c + 1

                rts = iki
                For j = 1 To iki.Length
                    If Strings.Left(rts, 1) >= "a" And Strings.Left(rts, i) < "{" Then
                        g.DrawString(Strings.Left(rts, 1), fonttype3, Brushes.Black, xx + gyousa, yy - 6 + 3)
                        If Strings.Left(rts, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            gyousa = gyousa + 18
                        Else
                            gyousa = gyousa + 18
                        End If
                        c = c + 1
                    ElseIf Strings.Left(rts, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + gyousa + 4, yy)
                        gyousa = gyousa + 10
                        c = c + 1
                    ElseIf Strings.Left(rts, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + gyousa + 4, yy)
                        gyousa = gyousa + 10
                        c = c + 1
                    ElseIf Strings.Left(rts, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + gyousa + 4, yy)
                        gyousa = gyousa + 10
                        c = c + 1
                    ElseIf Strings.Left(rts, 1) >= "'" And Strings.Left(rts, 1) < ":" Then
                        g.DrawString(Strings.Left(rts, 1), fonttype1, Brushes.Black, xx + gyousa, yy - 6 + 7)
                        gyousa = gyousa + 15
                        c = c + 1
                    Else
                        g.DrawString(Strings.Left(rts, 1), fonttype1, Brushes.Black, xx + gyousa, yy - 6 + 7)
                        gyousa = gyousa + 23
                        c = c + 1
                    End If

                    ' rts is shortened each pass so its first character is always the one being
                    ' drawn.
                    rts = rts.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + ruto, yy + 1, xx + gyousa + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                ' @...@ draws the enclosed text in one call with fonttype1, advancing 16 px and
                ' adding 1 to c per character whatever the character's width.
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("@")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g.DrawString(iki, fonttype1, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + iki.Length * 16
                c = c + iki.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢...¢ draws the enclosed text and then an arc above it.
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("¢")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g.DrawString(iki, fonttype1, Brushes.Black, xx + gyousa + 3, yy)

                If iki.Length = 2 Then
                    ' The arc starts at 185° and sweeps 170° of an ellipse 10 px tall, so it
                    ' curves over the top of the text. It is 24 px wide for two characters and 36
                    ' px wide otherwise.
                    g.DrawArc(pen1b, xx + gyousa + 8, yy - 2, 24, 10, 185, 170) ' Draws an arc

                Else
                    g.DrawArc(pen1b, xx + gyousa + 8, yy - 2, 36, 10, 185, 170) ' Draws an arc

                End If
                gyousa = gyousa + iki.Length * 16
                c = c + iki.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                '複号
                g.DrawString("+", fonttype1, Brushes.Black, xx + gyousa + 3, yy - 2)
                ' The minus goes 10 px below the plus so that the two stack in one 17-px cell.
                g.DrawString("-", fonttype1, Brushes.Black, xx + gyousa + 3, yy + 8)
                gyousa = gyousa + 17
                c = c + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ is a small 2 at row height, not raised.
                g.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1

            ElseIf Strings.Left(st, 1) = "¶" Then
                ''　＝　平方根
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' ¶ draws a large √: the tile is stretched from 100 to 180 px tall, and a 15×20
                ' white box is then painted over it, 12 px right of the tile's left edge. ruo
                ' records where the overline starts, and ruc makes the final Else branch draw that
                ' overline up to the end of the next character or fraction it handles. For "¶3",
                ' the "3" advances 14 px and the line runs from ruo to the new pen position at yy
                ' - 12.
                g5.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + gyousa + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + gyousa + 5 + 12, yy - 12, 15, 20)

                gyousa = gyousa + 13
                c = c + 1
                ruc = True
                ruo = xx + gyousa + 3
            Else
                If Strings.Left(st, 1) = "#" Then
                    ' #num/den# is a fraction. For st = "#1/12#x", iki becomes "1" and iki2
                    ' becomes "12", and st is left as "#x" plus padding; that "#" is removed at
                    ' the bottom of the loop. A token without "/" or without the closing "#" gives
                    ' IndexOf -1, and Strings.Left with a negative length throws.
                    st = st.Remove(0, 1) + "  "
                    sp = st.IndexOf("/")
                    iki = Strings.Left(st, sp)
                    st = st.Remove(0, sp + 1) + "                   　  "

                    sp = st.IndexOf("#")
                    iki2 = Strings.Left(st, sp)
                    st = st.Remove(0, sp) + "                    　 "

                    ' The numerator sits at yy - 12, the denominator at yy + 11 and the bar at yy
                    ' + 13.
                    gyousa = gyousa + 2
                    ' A numerator of "0" is drawn as a lone 0 with no bar or denominator.
                    If iki = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + gyousa, yy)
                        gyousa = gyousa + 15
                        c = c + 1

                    ElseIf iki2 = "1" Then
                        g.DrawString(iki, fonttype1, Brushes.Black, xx + gyousa, yy)
                        gyousa = gyousa + iki.Length * 15
                        c = c + iki.ToString.Length
                    ElseIf iki.ToString.Length < iki2.ToString.Length Then
                        ' The numerator is shorter, so it is shifted right 7 px per character of
                        ' difference, about half a cell each, to centre it over the denominator.
                        fs = (iki2.ToString.Length - iki.ToString.Length) * 7
                        gs = xx + gyousa + 5
                        j = 0
                        rut = 0
                        rutc = 0
                        sp = 0
                        ruts = 0
                        For sara = 0 To iki.Length - 1
                            ' rut0 is where the numerator's root content starts, and rt1 counts
                            ' the characters from the √ to the end. The overline is 15*rt1 - 7 px
                            ' long: for "√2" over "123" it starts at rut0 + 7 and is 23 px long.
                            If iki.Substring(sara, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, gs + fs, yy - 12)
                                rut = gs + 15 + 5
                                gs = gs + 15 + 2
                                j = 6
                                sp = 2
                                rut0 = gs
                                rt1 = iki.Length - iki.IndexOf("√")
                            ElseIf iki.Substring(sara, 1) = "Æ" Then
                                '複号
                                g.DrawString("+", fonttype1, Brushes.Black, gs + fs, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, gs + fs, yy - 4)
                                gs = gs + 14
                            ElseIf iki.Substring(sara, 1) = "^" Then
                                '累乗
                                g.DrawString("2", fonttype2, Brushes.Black, gs + fs + 4, yy - 12)
                                gs = gs + 10
                            ElseIf iki.Substring(sara, 1) = "~" Then
                                '累乗
                                g.DrawString("3", fonttype2, Brushes.Black, gs + fs + 4, yy - 12)
                                gs = gs + 10
                            ElseIf iki.Substring(sara, 1) >= "a" And iki.Substring(sara, 1) <= "z" Then
                                g.DrawString(iki.Substring(sara, 1), fonttype3, Brushes.Black, gs + fs, yy - 12 - 5 + 2)
                                gs = gs + 14

                            Else
                                g.DrawString(iki.Substring(sara, 1), fonttype1, Brushes.Black, gs + fs, yy - 12)
                                gs = gs + 14
                            End If
                            If j = 6 Then

                                If iki.Substring(sara, 1) = "+" Or iki.Substring(sara, 1) = "-" Then
                                    ruts = gs + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline is drawn whenever the numerator holds √.
                        If (iki.IndexOf("√") >= 0) Then
                            g.DrawLine(pen1b, rut0 + fs, yy - 11, rut0 + fs + 15 * rt1 - 7, yy - 11)
                        End If

                        ' Denominator characters sit on a fixed 15-px grid, whatever their kind.
                        For sarashita = 0 To iki2.Length - 1

                            If iki2.Substring(sarashita, 1) = "√" Then
                                g.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 8)
                                ruto = xx + gyousa + 5 + 15 * sarashita + 22
                            ElseIf iki2.Substring(sarashita, 1) >= "a" And iki2.Substring(sarashita, 1) <= "z" Then
                                g.DrawString(iki2.Substring(sarashita, 1), fonttype3, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 12 - 5 + 2)

                            ElseIf iki2.Substring(sarashita, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 12 + 2)

                            ElseIf iki2.Substring(sarashita, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 12 + 2)

                            ElseIf iki2.Substring(sarashita, 1) = "ß" Then
                                ' ß and á draw a √ with a short overline, 10 px for ß and 25 px
                                ' for á. They also set ru, which lowers every later plain
                                ' denominator character by 4 px until a Ý turns it off.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 8)
                                ru = True
                                g.DrawLine(pen1b, xx + gyousa + 15 + 15 * (sarashita + 1), 25 + yy - 9, xx + gyousa + 15 + 15 * (sarashita + 1) + 10, 25 + yy - 9)
                            ElseIf iki2.Substring(sarashita, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 8)
                                ru = True
                                g.DrawLine(pen1b, xx + gyousa + 15 + 15 * (sarashita + 1), 25 + yy - 9, xx + gyousa + 15 + 15 * (sarashita + 1) + 25, 25 + yy - 9)
                            Else
                                If ru = False Then
                                    g.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 12)
                                Else
                                    g.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 8)


                                End If

                            End If

                        Next
                        ' The bar width comes from the longer denominator at 13 px per character.
                        ' For "#1/12#", hu = 31, the bar runs from xx + gyousa + 5 to xx + gyousa
                        ' + 49, and gyousa then advances 48. c grows by the denominator length
                        ' plus 1.
                        hu = iki2.ToString.Length * 13 + 5
                        If (iki2.IndexOf("√") >= 0) Then
                            g.DrawLine(pen1b, ruto, 25 + yy - 9, xx + gyousa + hu + 13, 25 + yy - 9)
                        End If

                        g.DrawLine(pen1b, xx + gyousa + 5, 25 + yy - 12, xx + gyousa + hu + 13 + 5, 25 + yy - 12)
                        gyousa = gyousa + hu + 7 + 5 + 5
                        c = c + iki2.ToString.Length + 1
                    Else
                        ' The numerator is at least as long as the denominator, so the numerator
                        ' starts at the left and the denominator is shifted right by fs. It moves
                        ' 2 px more (sp) when the numerator holds a √.
                        fs = (iki.ToString.Length - iki2.ToString.Length) * 7
                        gs = xx + gyousa + 5
                        j = 0
                        rut = 0
                        rutc = 0
                        sp = 0
                        ruts = 0
                        For sara = 0 To iki.Length - 1
                            If iki.Substring(sara, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, gs, yy - 12)
                                rut = gs + 15 + 5
                                gs = gs + 15 + 2
                                j = 6
                                sp = 2
                            ElseIf iki.Substring(sara, 1) = "Æ" Then
                                '複号
                                g.DrawString("+", fonttype1, Brushes.Black, gs, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, gs, yy - 4)
                                gs = gs + 14
                            ElseIf iki.Substring(sara, 1) = "^" Then
                                '累乗
                                g.DrawString("2", fonttype2, Brushes.Black, gs + 4, yy - 12)
                                gs = gs + 10
                            ElseIf iki.Substring(sara, 1) = "~" Then
                                '累乗
                                g.DrawString("3", fonttype2, Brushes.Black, gs + 4, yy - 12)
                                gs = gs + 10
                            ElseIf iki.Substring(sara, 1) >= "a" And iki.Substring(sara, 1) <= "z" Then
                                g.DrawString(iki.Substring(sara, 1), fonttype3, Brushes.Black, gs, yy - 12 - 5)
                                gs = gs + 14
                            Else
                                g.DrawString(iki.Substring(sara, 1), fonttype1, Brushes.Black, gs, yy - 12)
                                gs = gs + 14
                            End If
                            ' After a √, every + or - that follows sets ruts 9 px past where that
                            ' sign was drawn. The last such sign wins.
                            If j = 6 Then

                                If iki.Substring(sara, 1) = "+" Or iki.Substring(sara, 1) = "-" Then
                                    ruts = gs + 5 - 14
                                End If
                            End If
                        Next
                        ' The root overline stops at the last sign after the √, so only the term
                        ' under the root is covered. For "√3+1" starting at gs0: rut = gs0 + 20,
                        ' the "+" is drawn at gs0 + 31 giving ruts = gs0 + 36, and rutc = gs0 +
                        ' 64. The line therefore runs from gs0 + 20 to gs0 + 36.
                        If j = 6 Then
                            rutc = gs + 5
                            If rutc > ruts And ruts > 0 Then
                                g.DrawLine(pen1b, rut, yy - 11, ruts, yy - 11)
                            Else
                                g.DrawLine(pen1b, rut, yy - 11, rutc, yy - 11)
                            End If
                        End If


                        For sarashita = 0 To iki2.Length - 1

                            If iki2.Substring(sarashita, 1) = "√" Then
                                g.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 8)
                                ruto = xx + gyousa + 5 + fs + sp + 15 * sarashita + 22
                                rub = True

                            ElseIf iki2.Substring(sarashita, 1) >= "a" And iki2.Substring(sarashita, 1) <= "z" Then
                                g.DrawString(iki2.Substring(sarashita, 1), fonttype3, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 12 - 5 + 2)

                            ElseIf iki2.Substring(sarashita, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 12 + 2)
                            ElseIf iki2.Substring(sarashita, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 12 + 2)
                            ElseIf iki2.Substring(sarashita, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 8)
                                ru = True
                                g.DrawLine(pen1b, xx + gyousa + 15 + fs + sp + 15 * (sarashita + 1), 25 + yy - 9, xx + gyousa + 15 + fs + sp + 15 * (sarashita + 1) + 10, 25 + yy - 9)
                            ElseIf iki2.Substring(sarashita, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 8)
                                ru = True
                                g.DrawLine(pen1b, xx + gyousa + 15 + fs + sp + 15 * (sarashita + 1), 25 + yy - 9, xx + gyousa + 15 + fs + sp + 15 * (sarashita + 1) + 25, 25 + yy - 9)

                            Else
                                If ru = False Then
                                    g.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 12)

                                Else

                                    g.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 8)


                                End If
                            End If

                        Next
                        ' Here the bar width comes from the numerator at 14 px per character, and
                        ' j adds 6 px when the numerator has a root to fit the wider √ cell.
                        hu = iki.ToString.Length * 14 + 5
                        If rub Then
                            ' A √ in the denominator gets an overline 8 px per denominator
                            ' character long, starting from ruto.
                            g.DrawLine(pen1b, ruto, 25 + yy - 9, ruto + iki2.Length * 8, 25 + yy - 9)
                            rub = False
                        End If

                        g.DrawLine(pen1b, xx + gyousa + 5, 25 + yy - 12, xx + gyousa + hu + 7 + j, 25 + yy - 12)
                        gyousa = gyousa + hu + 7 + 5 + j - 5
                        c = c + iki.ToString.Length + 1
                    End If

                Else
                    ' Any other character is drawn as is in fonttype1.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + gyousa, yy)
                    ' One Shift_JIS byte per character means half-width: it advances 14 px and
                    ' adds 1 to c. Otherwise it is full-width: it advances 28 px and adds 2,
                    ' except "°", which advances only 12 px but still adds 2.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        gyousa = gyousa + 14
                        c = c + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            gyousa = gyousa + 12
                        Else
                            gyousa = gyousa + 28
                        End If
                        c = c + 2
                    End If

                End If
                ' This completes a pending ¶ overline after the character or fraction that
                ' followed the root.
                If ruc = True Then
                    g.DrawLine(pen1b, ruo, yy - 12, gyousa + xx, yy - 12)
                    ruc = False
                End If
            End If
            ' The row wraps when c reaches twice su or the pen passes 27 px per su. With su = 20,
            ' that means after 20 full-width characters or 40 half-width ones, or once gyousa
            ' passes 540 px.
            If c >= su * 2 Or gyousa > 27 * su Then

                ' When the next character is a full-stop or comma, it is drawn at the end of this
                ' row, so a row never starts with punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + gyousa, yy)
                    ' Appending a space and then removing the current character leaves the
                    ' punctuation at the front, where the Remove at the bottom of the loop takes
                    ' it off. The added space keeps st as long as the remaining passes need.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                ruto = gyousa
                c = 0
                yy = yy + gyo
                gyousa = 0
            End If

            ' Takes off the character just handled, so the next pass sees the next one.
            st = st.Remove(0, 1)
        Next

        ' Each call owns its img5 tile and frees it here.
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup rules as gyou2, but output goes to g3. The fraction branches here do not
    ''' handle ß, á or the ru lowering, and there is no ¶ token.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i As Integer
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        Dim j, gyousa, ruto, c, fs, sp As Integer
        Dim gs, rut, rutc, ruts, hu, sara, sarashita As Integer
        Dim iki, iki2, rts, mojiS As String

        Dim gyo As Integer
        gyo = 40
        yy = 12 + yy

        gyousa = 0
        c = 0

        For i = 1 To st.Length

            ' Only a to z count as letters here. Other characters fall to the default branch.
            If (Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z") Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + gyousa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    gyousa = gyousa + 22

                Else

                    gyousa = gyousa + 15

                End If
                c = c + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("$")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g3.DrawString(iki, fnti, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + iki.Length * 32
                c = c + iki.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "~" Then

                g3.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 3, yy)

                gyousa = gyousa + 12
                c = c + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + gyousa + 3, yy)

                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ''( 開き
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + gyousa + 5, yy - 12, 50, 200)
                gyousa = gyousa + 11
                c = c + 1
                ''　)　閉じ
            ElseIf Strings.Left(st, 1) = "Ì" Then

                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img5, xx + gyousa + 3, yy - 12, 50, 200)
                gyousa = gyousa + 14 - 5 + 3
                c = c + 1
                ''{ 開き
            ElseIf Strings.Left(st, 1) = "Ú" Then

                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img5, xx + gyousa + 5, yy - 12, 50, 200)
                gyousa = gyousa + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                ''　}　閉じ

                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img5, xx + gyousa + 3, yy - 12, 50, 200)
                gyousa = gyousa + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("&")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                ' Roots here use the fixed fnt, fntcc and fntt rather than the fonttype fields, so
                ' the bold option does not change them. Inside the root only ^ has an exponent
                ' branch.
                g3.DrawString("√", fnt, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + 19
                c = c + 1

                rts = iki
                For j = 1 To iki.Length
                    If Strings.Left(rts, 1) >= "a" And Strings.Left(rts, i) < "{" Then
                        g3.DrawString(Strings.Left(rts, 1), fntcc, Brushes.Black, xx + gyousa, yy - 6 + 3)
                        If Strings.Left(rts, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            gyousa = gyousa + 18
                        Else
                            gyousa = gyousa + 18
                        End If
                        c = c + 1
                    ElseIf Strings.Left(rts, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + gyousa, yy)
                        gyousa = gyousa + 10
                        c = c + 1
                    ElseIf Strings.Left(rts, 1) >= "'" And Strings.Left(rts, 1) < ":" Then
                        g3.DrawString(Strings.Left(rts, 1), fnt, Brushes.Black, xx + gyousa, yy - 6 + 7)
                        gyousa = gyousa + 15
                        c = c + 1
                    Else
                        g3.DrawString(Strings.Left(rts, 1), fnt, Brushes.Black, xx + gyousa, yy - 6 + 7)
                        gyousa = gyousa + 23
                        c = c + 1
                    End If
                    rts = rts.Remove(0, 1)
                Next
                ' The overline start is worked back from the end: for "&2&" starting at g, gyousa
                ' ends at g + 34, so the line runs from xx + g + 28 to xx + g + 39.
                g3.DrawLine(pen1b, xx + gyousa - iki.Length * 16 + 10, yy + 1, xx + gyousa + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("@")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g3.DrawString(iki, fonttype1, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + iki.Length * 16
                c = c + iki.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                sp = st.IndexOf("¢")
                iki = Strings.Left(st, sp)
                mojiS = ""
                For j = 1 To iki.Length + 2
                    mojiS += " "
                Next
                st = st.Remove(0, sp) + mojiS
                g3.DrawString(iki, fonttype1, Brushes.Black, xx + gyousa + 3, yy)

                If iki.Length = 2 Then
                    g3.DrawArc(pen1b, xx + gyousa + 8, yy - 2, 24, 10, 185, 170) ' Draws an arc

                Else
                    g3.DrawArc(pen1b, xx + gyousa + 8, yy - 2, 36, 10, 185, 170) ' Draws an arc

                End If
                gyousa = gyousa + iki.Length * 16
                c = c + iki.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                '複号
                g3.DrawString("+", fonttype1, Brushes.Black, xx + gyousa + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + gyousa + 3, yy + 8)
                gyousa = gyousa + 17
                c = c + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 3, yy)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + gyousa + 3, yy - 12)
                gyousa = gyousa + 12
                c = c + 1


            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                sp = st.IndexOf("/")
                iki = Strings.Left(st, sp)
                st = st.Remove(0, sp + 1) + "                   　  "

                sp = st.IndexOf("#")
                iki2 = Strings.Left(st, sp)
                st = st.Remove(0, sp) + "                    　 "

                gyousa = gyousa + 2
                If iki = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + gyousa, yy)
                    gyousa = gyousa + 15
                    c = c + 1

                ElseIf iki2 = "1" Then
                    g3.DrawString(iki, fonttype1, Brushes.Black, xx + gyousa, yy)
                    gyousa = gyousa + iki.Length * 15
                    c = c + iki.ToString.Length
                ElseIf iki.ToString.Length < iki2.ToString.Length Then
                    fs = (iki2.ToString.Length - iki.ToString.Length) * 7
                    gs = xx + gyousa + 5
                    j = 0
                    rut = 0
                    rutc = 0
                    sp = 0
                    ruts = 0
                    For sara = 0 To iki.Length - 1
                        If iki.Substring(sara, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, gs + fs, yy - 12)
                            rut = gs + 15 + 5
                            gs = gs + 15 + 2
                            ' Here the numerator's root overline is drawn as soon as the √ is
                            ' reached. It spans 15 px for each character from the √ to the end,
                            ' minus 7.
                            g3.DrawLine(pen1b, gs + fs, yy - 11, gs + fs + 15 * (iki.Length - sara) - 7, yy - 11)
                            j = 6
                            sp = 2


                        ElseIf iki.Substring(sara, 1) = "Æ" Then
                            '複号
                            g3.DrawString("+", fonttype1, Brushes.Black, gs + fs, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, gs + fs, yy - 4)
                            gs = gs + 14
                        ElseIf iki.Substring(sara, 1) = "^" Then
                            '累乗
                            g3.DrawString("2", fonttype2, Brushes.Black, gs + fs + 4, yy - 12)
                            gs = gs + 10
                        ElseIf iki.Substring(sara, 1) >= "a" And iki.Substring(sara, 1) <= "z" Then
                            g3.DrawString(iki.Substring(sara, 1), fonttype3, Brushes.Black, gs + fs, yy - 12 - 5 + 2)
                            gs = gs + 14
                        Else
                            g3.DrawString(iki.Substring(sara, 1), fonttype1, Brushes.Black, gs + fs, yy - 12)
                            gs = gs + 14
                        End If
                        If j = 6 Then

                            If iki.Substring(sara, 1) = "+" Or iki.Substring(sara, 1) = "-" Then
                                ruts = gs + 5 - 14
                            End If
                        End If

                    Next


                    ' The denominator is split only into letters and everything else, so root
                    ' symbols are drawn as plain characters.
                    For sarashita = 0 To iki2.Length - 1

                        If iki2.Substring(sarashita, 1) >= "a" And iki2.Substring(sarashita, 1) <= "z" Then
                            g3.DrawString(iki2.Substring(sarashita, 1), fonttype3, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 12 - 5 + 2)

                        Else


                            g3.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + 15 * sarashita, 23 + yy - 12)


                        End If

                    Next

                    hu = iki2.ToString.Length * 13 + 5


                    ' The bar ends 5 px shorter than in gyou2, and the pen advances hu + 12.
                    g3.DrawLine(pen1b, xx + gyousa + 5, 25 + yy - 12, xx + gyousa + hu + 13, 25 + yy - 12)
                    gyousa = gyousa + hu + 7 + 5

                    c = c + iki2.ToString.Length + 1
                Else
                    fs = (iki.ToString.Length - iki2.ToString.Length) * 7
                    gs = xx + gyousa + 5
                    j = 0
                    rut = 0
                    rutc = 0
                    sp = 0
                    ruts = 0
                    For sara = 0 To iki.Length - 1
                        If iki.Substring(sara, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, gs, yy - 12)
                            rut = gs + 15 + 5
                            gs = gs + 15 + 2
                            j = 6
                            sp = 2

                        ElseIf iki.Substring(sara, 1) = "Æ" Then
                            '複号
                            g3.DrawString("+", fonttype1, Brushes.Black, gs, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, gs, yy - 4)


                            gs = gs + 14
                        ElseIf iki.Substring(sara, 1) = "^" Then
                            '累乗
                            g3.DrawString("2", fonttype2, Brushes.Black, gs + 4, yy - 12)
                            gs = gs + 10

                        ElseIf iki.Substring(sara, 1) >= "a" And iki.Substring(sara, 1) <= "z" Then
                            g3.DrawString(iki.Substring(sara, 1), fonttype3, Brushes.Black, gs, yy - 12 - 5 + 2)
                            gs = gs + 14
                        Else
                            g3.DrawString(iki.Substring(sara, 1), fonttype1, Brushes.Black, gs, yy - 12)
                            gs = gs + 14
                        End If
                        If j = 6 Then

                            If iki.Substring(sara, 1) = "+" Or iki.Substring(sara, 1) = "-" Then
                                ruts = gs + 5 - 14
                            End If
                        End If

                    Next
                    ' The overline stops at the last + or - after the √, as in gyou2.
                    If j = 6 Then
                        rutc = gs + 5
                        If rutc > ruts And ruts > 0 Then
                            g3.DrawLine(pen1b, rut, yy - 11, ruts, yy - 11)
                        Else
                            g3.DrawLine(pen1b, rut, yy - 11, rutc, yy - 11)
                        End If
                    End If


                    For sarashita = 0 To iki2.Length - 1
                        If iki2.Substring(sarashita, 1) >= "a" And iki2.Substring(sarashita, 1) <= "z" Then
                            g3.DrawString(iki2.Substring(sarashita, 1), fonttype3, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 12 - 5 + 2)

                        Else

                            g3.DrawString(iki2.Substring(sarashita, 1), fonttype1, Brushes.Black, xx + gyousa + 5 + fs + sp + 15 * sarashita, 23 + yy - 12)

                        End If

                    Next
                    hu = iki.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + gyousa + 5, 25 + yy - 12, xx + gyousa + hu + 7 + j, 25 + yy - 12)
                    gyousa = gyousa + hu + 7 + 5 + j - 5
                    c = c + iki.ToString.Length + 1
                End If

            Else

                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + gyousa, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    gyousa = gyousa + 14
                    c = c + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        gyousa = gyousa + 12
                    Else
                        gyousa = gyousa + 28
                    End If
                    c = c + 2


                End If

            End If

            ' Same wrap and punctuation-holding rule as gyou2, drawn onto g3.
            If c >= su * 2 Or gyousa > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + gyousa, yy)
                    st = st + " "
                    st = st.Remove(0, 1)

                End If

                ruto = gyousa
                c = 0
                yy = yy + gyo
                gyousa = 0
            End If

            ' Takes off the character just handled, so the next pass sees the next one.
            st = st.Remove(0, 1)
        Next
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once when the form opens: it chooses fonts, copies data from Form71,
    ''' clears img to white, draws the titles and name boxes for both halves, runs the chosen layout
    ''' pattern for questions and then answers, and finally shows img in PictureBox1.
    ''' </summary>
    Private Sub Form74_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim j As Integer
        Dim iki, S, SS, iki2 As String
        Dim sp As Integer
        Dim nobi As Integer


        ' RadioButton1 selects the bold font set, and the regular set is used otherwise.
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

        ' Only indices 0 to 100 are copied, so mondai(101) to mondai(120) stay Nothing.
        For k As Integer = 0 To 100
            mondai(k) = Form71.mondai(k)
            moniti(k) = Form71.moniti(k)
            monstkota(k) = Form71.monstkota(k)
            monkotas(k) = Form71.monkotas(k)

        Next
        ' A new Bitmap starts transparent, so the sheet is painted white first; printed and copied
        ' images then have a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 gives a "小テスト" title plus TextBox1 at x 190. Otherwise TextBox2 is used as
        ' the title at x 100.
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If

        ' RadioButton3 adds a class, number and name line inside a 550×60 box at the top right.
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' sake is how far the answer half sits below the question half. sakeb indents the answer
        ' lines.
        Dim sake As Integer
        sake = 1040
        Dim sakeb As Integer
        sakeb = 70
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + sake)
        Else
            g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + sake)
        End If
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + sake)
            g.DrawRectangle(pen1b, 740, 30 + sake, 550, 60)
        End If

        ' Codes 2 and 22 use the same layout as 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 22 Then
            moniti(1) = 1
        End If
        If moniti(1) = 1 Then

            ' The heading mondai(0) wraps at 20 full-width characters. The four problems come from
            ' mondai(7) to mondai(10).
            gyou2(0, 90, mondai(0), 20)

            ' Odd j goes in the left column at x 0, even j in the right column at x 650, so pairs
            ' share a row. j = 1 and 2 both land at y 180, and j = 3 and 4 both at y 560.
            For j = 1 To 4
                If j Mod 2 = 0 Then
                    gyou2(650, 190 * j - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 30)

                Else

                    gyou2(0, 190 * j + 190 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 30)

                End If
            Next
        End If

        If moniti(1) = 1 Then
            ' The answer half repeats the questions 1040 px lower, with a wider wrap of 35.
            gyou2(0, 90 + sake, mondai(0), 20)

            For j = 1 To 4
                If j Mod 2 = 0 Then
                    gyou2(650, 190 * j + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 35)

                    ' Up to three "="-prefixed answer lines follow each problem at 60, 120 and 180
                    ' px below it, from monstkota(j+6), (j+16) and (j+26). In Visual Basic a
                    ' Nothing string compares equal to "", so unset entries are skipped just like
                    ' empty ones.
                    If monstkota(j + 6) <> "" Then
                        gyou2(sakeb + 650, 190 * j + sake - 200 + 60, "=" & monstkota(j + 6), 35)
                    End If
                    If monstkota(j + 10 + 6) <> "" Then
                        gyou2(sakeb + 650, 190 * j + sake - 200 + 120, "=" & monstkota(j + 10 + 6), 35)
                    End If
                    If monstkota(j + 20 + 6) <> "" Then
                        gyou2(sakeb + 650, 190 * j + sake - 200 + 180, "=" & monstkota(j + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * j + 190 + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 35)
                    If monstkota(j + 6) <> "" Then
                        gyou2(sakeb, 190 * j + 190 + sake - 200 + 60, "=" & monstkota(j + 6), 35)
                    End If
                    If monstkota(j + 10 + 6) <> "" Then
                        gyou2(sakeb, 190 * j + 190 + sake - 200 + 120, "=" & monstkota(j + 10 + 6), 35)
                    End If
                    If monstkota(j + 20 + 6) <> "" Then
                        gyou2(sakeb, 190 * j + 190 + sake - 200 + 180, "=" & monstkota(j + 20 + 6), 35)
                    End If
                End If


            Next

        End If

        '''''''''''パターン3

        If moniti(1) = 3 Then
            ' Pattern 3 takes its problems from mondai(1) to mondai(4) rather than from index 7
            ' on.
            gyou2(0, 90, mondai(0), 20)

            For j = 1 To 4
                If j Mod 2 = 0 Then
                    gyou2(650, 190 * j - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)

                Else

                    gyou2(0, 190 * j + 190 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j), 30)

                End If
            Next

        End If
        If moniti(1) = 3 Then
            ' In pattern 3 the worked lines start 300 px right of the problem's column.
            sakeb = 300
            For j = 1 To 4
                If j Mod 2 = 0 Then
                    gyou2(650, 190 * j + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")" & mondai(j), 35)
                    ' gyou2 reads st.Length straight away, so monkotas(j) and each monstkota entry
                    ' drawn here must be set. The rows step down 30 px at a time and move further
                    ' right as they go.
                    gyou2(sakeb + 650 + 100, 190 * j + sake - 200, monkotas(j), 35)
                    gyou2(sakeb + 650 + 43, 190 * j + sake - 200 + 30, monstkota(j + 40), 35)
                    gyou2(sakeb + 650 + 100, 190 * j + sake - 200 + 60, monstkota(j + 50), 35)
                    gyou2(sakeb + 650 + 150, 190 * j + sake - 200 + 90, monstkota(j + 60), 35)
                    gyou2(sakeb + 650 + 150, 190 * j + sake - 200 + 120, monstkota(j + 70), 35)
                    gyou2(sakeb + 650 + 210, 190 * j + sake - 200 + 150, monstkota(j + 80), 35)
                    gyou2(sakeb + 650 + 210, 190 * j + sake - 200 + 180, monstkota(j + 80), 35)
                    ' Three 2-px rules sit 40, 100 and 160 px below the problem, ending at 300 px
                    ' past the column's indent.
                    g.DrawLine(pen2b, sakeb + 650 + 100 - 9, 190 * j + sake - 200 + 40, sakeb + 650 + 300, 190 * j + sake - 200 + 40)
                    g.DrawLine(pen2b, sakeb + 650 + 100 - 7, 190 * j + sake - 200 + 100, sakeb + 650 + 300, 190 * j + sake - 200 + 100)
                    g.DrawLine(pen2b, sakeb + 650 + 100 + 50, 190 * j + sake - 200 + 160, sakeb + 650 + 300, 190 * j + sake - 200 + 160)
                    ' The final answer, prefixed with "=", goes under the problem 50 px down.
                    gyou2(720, 190 * j + sake - 200 + 50, "=" & monkotas(j), 35)
                Else
                    gyou2(0, 190 * j + 190 + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")" & mondai(j), 35)

                    gyou2(sakeb + 100, 190 * j + 190 + sake - 200, monkotas(j), 35)
                    gyou2(sakeb + 43, 190 * j + 190 + sake - 200 + 30, monstkota(j + 40), 35)
                    gyou2(sakeb + 100, 190 * j + 190 + sake - 200 + 60, monstkota(j + 50), 35)
                    gyou2(sakeb + 150, 190 * j + 190 + sake - 200 + 90, monstkota(j + 60), 35)
                    gyou2(sakeb + 150, 190 * j + 190 + sake - 200 + 120, monstkota(j + 70), 35)
                    gyou2(sakeb + 210, 190 * j + 190 + sake - 200 + 150, monstkota(j + 80), 35)
                    gyou2(sakeb + 210, 190 * j + 190 + sake - 200 + 180, monstkota(j + 80), 35)
                    g.DrawLine(pen2b, sakeb + 100 - 9, 190 * j + 190 + sake - 200 + 40, sakeb + 300, 190 * j + 190 + sake - 200 + 40)
                    g.DrawLine(pen2b, sakeb + 100 - 9, 190 * j + 190 + sake - 200 + 100, sakeb + 300, 190 * j + 190 + sake - 200 + 100)
                    g.DrawLine(pen2b, sakeb + 100 + 50, 190 * j + 190 + sake - 200 + 160, sakeb + 300, 190 * j + 190 + sake - 200 + 160)
                    gyou2(70, 190 * j + 190 + sake - 200 + 50, "=" & monkotas(j), 35)

                End If
            Next
        End If

        ' Pattern 4 reuses sake and sakeb for its question half, so both are reset to 0 first.
        sake = 0
        sakeb = 0
        ' When moniti(10) is 3, the pattern-4 rule is 30 px longer: 210 px instead of 180.
        If moniti(10) = 3 Then
            nobi = 30
        Else
            nobi = 0
        End If

        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)

            For j = 1 To 4
                iki = ""
                iki2 = ""
                SS = ""

                ' mondai(j+6) must hold two backslashes. "12\3\45" splits into iki "12", iki2 "3"
                ' and SS "45". Without them IndexOf gives -1 and Substring throws.
                S = mondai(j + 6)
                sp = S.IndexOf("\")
                iki = S.Substring(0, sp)
                S = S.Substring(sp + 1)
                sp = S.IndexOf("\")
                iki2 = S.Substring(0, sp)
                SS = S.Substring(sp + 1)
                ' iki2 goes 100 px in and 30 px down. iki goes 140 px in on the problem's own row,
                ' and SS goes 140 px in and 30 px down, under iki.
                If j Mod 2 = 0 Then
                    gyou2(650 + sakeb, 190 * j + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + sakeb + 100, 190 * j + sake - 200 + 30, iki2, 15)
                    gyou2(650 + sakeb + 100 + 40, 190 * j + sake - 200, iki, 15)
                    gyou2(650 + sakeb + 100 + 40, 190 * j + sake - 200 + 30, SS, 15)
                    ' The rule sits 72 px below the problem row, under the three pieces.
                    g.DrawLine(pen1b, 650 + sakeb + 100, 190 * j + sake - 200 + 72, 650 + sakeb + 100 + 180 + nobi, 190 * j + sake - 200 + 72)
                Else
                    gyou2(0 + sakeb, 190 * j + 190 + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + sakeb, 190 * j + 190 - 200 + sake + 30, iki2, 15)
                    gyou2(100 + sakeb + 40, 190 * j + 190 - 200 + sake, iki, 15)
                    gyou2(100 + sakeb + 40, 190 * j + 190 - 200 + sake + 30, SS, 15)

                    g.DrawLine(pen1b, 100 + sakeb, 190 * j + sake + 190 - 200 + 72, 100 + sakeb + 180 + nobi, 190 * j + sake + 190 - 200 + 72)

                End If
            Next

        End If

        ' The answer half of pattern 4 uses the same layout 1040 px lower.
        sake = 1040
        sakeb = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + sake, mondai(0), 20)

            For j = 1 To 4
                iki = ""
                iki2 = ""
                SS = ""

                S = mondai(j + 6)
                sp = S.IndexOf("\")
                iki = S.Substring(0, sp)
                S = S.Substring(sp + 1)
                sp = S.IndexOf("\")
                iki2 = S.Substring(0, sp)
                SS = S.Substring(sp + 1)
                If j Mod 2 = 0 Then
                    gyou2(650 + sakeb, 190 * j + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + sakeb + 100, 190 * j + sake - 200 + 30, iki2, 15)
                    gyou2(650 + sakeb + 100 + 40, 190 * j + sake - 200, iki, 15)
                    gyou2(650 + sakeb + 100 + 40, 190 * j + sake - 200 + 30, SS, 15)
                    g.DrawLine(pen1b, 650 + sakeb + 100, 190 * j + sake - 200 + 72, 650 + sakeb + 100 + 180 + nobi, 190 * j + sake - 200 + 72)
                    ' The answer monkotas(j+6) goes 60 px below the problem row, aligned with iki.
                    gyou2(650 + sakeb + 100 + 40, 190 * j + sake - 200 + 60, monkotas(j + 6), 15)
                Else
                    gyou2(0 + sakeb, 190 * j + 190 + sake - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + sakeb, 190 * j + 190 - 200 + sake + 30, iki2, 15)
                    gyou2(100 + sakeb + 40, 190 * j + 190 - 200 + sake, iki, 15)
                    gyou2(100 + sakeb + 40, 190 * j + 190 - 200 + sake + 30, SS, 15)

                    g.DrawLine(pen1b, 100 + sakeb, 190 * j + sake + 190 - 200 + 72, 100 + sakeb + 180 + nobi, 190 * j + sake + 190 - 200 + 72)
                    gyou2(100 + sakeb + 40, 190 * j + sake + 190 - 200 + 60, monkotas(j + 6), 15)
                End If
            Next
        End If

        ' The finished sheet becomes the picture that Button1 prints and a click copies.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation and then puts the shown sheet on the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)


        If result = DialogResult.Yes Then
            With PictureBox1
                ' Passing True to SetDataObject keeps the image on the clipboard after the
                ' application exits. Nothing is copied when the picture box is empty, yet the
                ' "copied" message is still shown.
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
