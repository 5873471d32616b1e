' Builds a printable worksheet image and shows it in PictureBox1. On load, the form copies
' question data from Form11 and draws a question sheet in the top part of a 1310×1940 bitmap. It
' draws the same items with their answers 1040 px lower. Every piece of text goes through gyou2,
' which reads a character-coded markup (markers for roots, fractions, small digits, brackets and
' inline runs) and draws it onto the shared page Graphics g with line wrapping, while gyou23 and
' kakko draw onto the smaller img3. The fonttype fields chosen at the start of Form14_Load are
' read by both renderers, so they must be set before either runs; Button1 prints the shown image
' and clicking it copies the image to the clipboard.
Imports System.Drawing.Printing
Public Class Form14

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page bitmap. Form14_Load paints it white, draws both halves on it through g, and assigns
    ''' it to PictureBox1, which printing and clipboard copy then read. The question half uses y
    ''' values below 1040 and the answer half repeats the layout 1040 px lower.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of gyou23 and kakko through g3. At 300×600 it is a separate bitmap from img, so marks
    ''' drawn here do not appear in the page that Form14_Load assigns to PictureBox1.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts. Form14_Load copies one of two sets, bold or regular, into fonttype1–4, and the
    ''' renderers draw mostly through those four; fnti, fnt, fntt and fntcc are used directly only
    ''' in a few marker branches, so the bold option does not reach them.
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
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Private rnd As New Random
    ''' <summary>
    ''' Copied from Form11 on load, indices 0–100 only, although mondai holds 121 entries. moniti(1)
    ''' selects the layout (1, with 2 folded into it, or 4) and moniti(10) = 3 lengthens the answer
    ''' line. mondai(0) is the heading and mondai(7) to mondai(10) hold the four items.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' In layout 4 only the answer half draws monkotas(7) to monkotas(10), one per item, below each
    ''' item's line.
    ''' </summary>
    Public monkotas(100) As String
    Public mondai(120) As String
    ''' <summary>
    ''' Layout 1 reads up to three answer steps per item i (1–4) from monstkota(i+6),
    ''' monstkota(i+16) and monstkota(i+26); an empty string skips that step without leaving a gap
    ''' in the others' positions.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set only in Form14_Load. fonttype1 is the main text font, fonttype2 the small font for
    ''' raised digits, fonttype3 the italic Latin font for lowercase letters and fonttype4 the title
    ''' font. They are Nothing until Load runs, so gyou2 and gyou23 depend on it having run first.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

#Disable Warning BC42105 ' 関数は値をすべてのコード パスで返すわけではありません
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. The renderers compare this with the
    ''' character count to tell a one-byte character (14 px, 1 toward the line count) from a
    ''' two-byte, full-width one (28 px, 2 toward the count). For example, "A" gives 1 and a
    ''' full-width kana gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
#Enable Warning BC42105 ' 関数は値をすべてのコード パスで返すわけではありません

#Disable Warning BC42105 ' 関数は値をすべてのコード パスで返すわけではありません
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length. For example, sRight("abcdef", 2) is "ef" and sRight("ab", 5) is "ab". A negative
    ''' iLength passes the test and makes Substring throw, and a Nothing string throws on .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
#Enable Warning BC42105 ' 関数は値をすべてのコード パスで返すわけではありません

#Disable Warning BC42105 ' 関数は値をすべてのコード パスで返すわけではありません
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger than its
    ''' length. For example, sLeft("abcdef", 2) is "ab" and sLeft("ab", 5) is "ab". A negative
    ''' iLength makes Substring(0, iLength) throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
#Enable Warning BC42105 ' 関数は値をすべてのコード パスで返すわけではありません

    ''' <summary>
    ''' Shows the print dialog and then the page-setup dialog on the same PrintDocument, and prints
    ''' only when both return OK. Cancelling either one skips printing, and the two dialogs and the
    ''' document are disposed whichever way the dialogs end.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim dlg As New PrintDialog()
        dlg.Document = pd
        Dim dlgPS As New PageSetupDialog()
        dlgPS.Document = pd
        dlgPS.EnableMetric = True
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on every side.
        ' pd_PrintPage fits the image into the area left inside these margins, whatever the user
        ' sets in the page-setup dialog.
        dlgPS.PageSettings.Margins.Top = 150
        dlgPS.PageSettings.Margins.Bottom = 150
        dlgPS.PageSettings.Margins.Right = 150
        dlgPS.PageSettings.Margins.Left = 150

        If dlg.ShowDialog() = DialogResult.OK Then
            If dlgPS.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        dlgPS.Dispose()
        dlg.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Stretches the whole PictureBox1 image into the margin rectangle, so the 1310×1940 picture
    ''' takes that rectangle's size and proportions rather than its own. Setting HasMorePages to
    ''' False ends the job after this single page.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, ev As PrintPageEventArgs)
        Dim mr As Rectangle = ev.MarginBounds
        ev.Graphics.DrawImage(PictureBox1.Image, mr)
        ev.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" into a white 30×60 scratch bitmap and stretches it onto g3 with its top-left at
    ''' (xx−10, yy−13), 30 px wide and bai px tall, so bai sets the brace height. For example, bai =
    ''' 120 doubles the 60-pixel source. The white background is copied too and covers that area of
    ''' img3. The local img and g hide the page fields here.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as kakko, but onto the page graphics g. Its locals have
    ''' different names, so g here still refers to the page field and not to a local.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the markup string st onto the page graphics g, starting at (xx, yy) and wrapping to a
    ''' new row 40 px lower. sa is the running x offset and line a width count: 1 per narrow item, 2
    ''' per full-width character. A row breaks when line reaches 2×su or sa exceeds 27×su.
    ''' Multi-character tokens are cut out of st and replaced by trailing spaces, so the loop, whose
    ''' count is fixed at the original length, always has a character left to remove.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim yo As Integer = 40
        Dim line As Integer
        Dim sa As Integer
        Dim wi As Integer
        Dim mymai As Integer
        Dim nokori As Integer
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        ' Set by the "Þ" marker, cleared by "Ý", and also set by a root drawn in a fraction
        ' denominator. While it is True, plain denominator characters are drawn 4 px lower. It
        ' keeps its value for the rest of the string, across later fractions.
        Dim kai1 As Boolean = False

        ' Moves every row 12 px below the requested y, so items drawn at yy−12 (numerators,
        ' brackets, raised digits) land exactly on the y passed in.
        yy = 12 + yy
        line = 0
        sa = 0
        ' The bounds are evaluated once, so the loop runs once per character of the original st.
        ' Each pass handles the first character of st, and the removal at the end of the pass
        ' moves on to the next.
        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                ' The two markers take no width and add nothing to line; they only switch kai1,
                ' and they are still removed at the end of the pass.
                kai1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                kai1 = False
            Else

                ' Lowercase Latin letters are drawn in the italic fonttype3, 4 px higher than
                ' plain text. "m" and "w" take 22 px and other letters 15 px, each counting 1
                ' toward line.
                If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                    g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + sa, yy - 6 + 2)
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        sa += 22
                    Else
                        sa += 15
                    End If
                    line += 1
                ElseIf Strings.Left(st, 1) = "$" Then 'mC
                    ' A run between two "$" signs is drawn as one string in fnti at 32 px per
                    ' character. For "$ab$": removing the first "$" and padding gives "ab$   ", sp
                    ' = 2 and stdata = "ab". Removing two characters and adding four spaces leaves
                    ' "$" plus seven spaces, and the end of the pass drops the "$". Later passes
                    ' draw the spaces as blanks, each adding 14 px and 1 to line. A missing
                    ' closing "$" makes IndexOf return −1 and the next Left call throw.
                    st = st.Remove(0, 1)
                    st += "   "
                    Dim sp As Integer
                    sp = st.IndexOf("$")
                    Dim stdata As String
                    stdata = Strings.Left(st, sp)
                    Dim stblank As String = ""
                    For j = 1 To stdata.Length + 2
                        stblank += " "
                    Next
                    st = st.Remove(0, sp)
                    st += stblank
                    g.DrawString(stdata, fnti, Brushes.Black, xx + sa + 3, yy)
                    sa += stdata.Length * 32
                    line += stdata.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then '-2
                    ' "Ò" and "Ó" draw a small 2 or 3 in fonttype2, raised 12 px. "~" and "¡" draw
                    ' 3 or 4 at the text's top edge, like "^". Each of these takes 12 px and
                    ' counts 1 toward line.
                    g.DrawString("2", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "Ó" Then '-3
                    g.DrawString("3", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "~" Then '3
                    g.DrawString("3", fonttype2, Brushes.Black, xx + sa + 3, yy)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "¡" Then '4
                    g.DrawString("4", fonttype2, Brushes.Black, xx + sa + 3, yy)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "Í" Then 'kakko
                    ' Brackets are drawn into the 50×100 scratch bitmap and stretched to 50×200,
                    ' which doubles their height and keeps their width. Here only the top 35 rows
                    ' are refilled white; that opaque band lands 70 px tall on the page and covers
                    ' anything already drawn under it.
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    ' The negative x shifts the glyph left inside the scratch bitmap. Opening
                    ' brackets then take 11 px and closing ones 12 px (14 − 5 + 3).
                    g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img1, xx + sa + 5, yy - 12, 50, 200)
                    sa += 11
                    line += 1
                ElseIf Strings.Left(st, 1) = "Ì" Then 'kakko
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img1, xx + sa + 3, yy - 12, 50, 200)
                    sa += 14 - 5 + 3
                    line += 1
                ElseIf Strings.Left(st, 1) = "Ú" Then 'kakko
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img1, xx + sa + 5, yy - 12, 50, 200)
                    sa += 11
                    line += 1
                ElseIf Strings.Left(st, 1) = "Ù" Then 'kakko
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img1, xx + sa + 3, yy - 12, 50, 200)
                    sa += 14 - 5 + 3
                    line += 1
                ElseIf Strings.Left(st, 1) = "&" Then 'ruute
                    ' A run between two "&" signs is drawn as a √ in fnt followed by its
                    ' characters one at a time, then an overbar. For "&12&" from sa = 0: √ is at
                    ' xx+3 and sa becomes 19. Then "1" is at xx+19 and "2" at xx+34, since
                    ' characters from "'" up to "9" take 15 px. sa ends at 49, and the bar runs
                    ' from xx+27 to xx+54 at yy+1.
                    st = st.Remove(0, 1)
                    st += "   "
                    Dim sp As Integer
                    sp = st.IndexOf("&")
                    Dim stdata As String
                    stdata = Strings.Left(st, sp)
                    Dim stblank As String = ""
                    For j = 1 To stdata.Length + 2
                        stblank += " "
                    Next
                    st = st.Remove(0, sp)
                    st += stblank
                    g.DrawString("√", fnt, Brushes.Black, xx + sa + 3, yy)
                    sa += 19
                    line += 1
                    ' nai is a working copy that loses one character per pass, so Left(nai, 1)
                    ' always reads the next radicand character. stdata keeps the full length,
                    ' which sizes the bar at 16 px per character.
                    Dim nai As String = stdata
                    For j = 1 To stdata.Length
                        If Strings.Left(nai, 1) >= "a" And Strings.Left(nai, i) < "{" Then
                            g.DrawString(Strings.Left(nai, 1), fonttype3, Brushes.Black, xx + sa, yy - 6 + 3)
                            If Strings.Left(nai, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                sa += 18
                            Else
                                sa += 18
                            End If
                            line += 1
                        ElseIf Strings.Left(nai, 1) = "^" Then '2
                            g.DrawString("2", fntt, Brushes.Black, xx + sa, yy)
                            sa += 10
                            line += 1
                        ElseIf Strings.Left(nai, 1) >= "'" And Strings.Left(nai, 1) < ":" Then 'min
                            g.DrawString(Strings.Left(nai, 1), fonttype1, Brushes.Black, xx + sa, yy - 6 + 7)
                            sa += 15
                            line += 1
                        Else

                            ' Any other radicand character, such as an uppercase or full-width
                            ' one, is drawn in fonttype1 and takes 23 px.
                            g.DrawString(Strings.Left(nai, 1), fonttype1, Brushes.Black, xx + sa, yy - 6 + 7)
                            sa += 23
                            line += 1
                        End If
                        nai = nai.Remove(0, 1)
                    Next
                    g.DrawLine(pen1b, xx + sa - stdata.Length * 16 + 10, yy + 1, xx + sa + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then 'mkage
                    ' A run between two "@" signs is drawn as plain fonttype1 text at 16 px per
                    ' character. It is parsed and padded the same way as a "$" run and throws the
                    ' same way if the closing "@" is missing.
                    st = st.Remove(0, 1)
                    st += "   "
                    Dim sp As Integer
                    sp = st.IndexOf("@")
                    Dim stdata As String
                    stdata = Strings.Left(st, sp)
                    Dim stblank As String = ""
                    For j = 1 To stdata.Length + 2
                        stblank += " "
                    Next
                    st = st.Remove(0, sp)
                    st += stblank
                    g.DrawString(stdata, fonttype1, Brushes.Black, xx + sa + 3, yy)
                    sa += stdata.Length * 16
                    line += stdata.Length
                ElseIf Strings.Left(st, 1) = "¢" Then 'mkage
                    ' Works like "@", plus a half-ellipse that starts at 185° and sweeps 170°.
                    ' With GDI+ angles running clockwise, that is the upper half of a 24×10 box
                    ' for a two-character run, or a 36×10 box otherwise, placed 2 px above the
                    ' text's top edge.
                    st = st.Remove(0, 1)
                    st += "   "
                    Dim sp As Integer
                    sp = st.IndexOf("¢")
                    Dim stdata As String
                    stdata = Strings.Left(st, sp)
                    Dim stblank As String = ""
                    For j = 1 To stdata.Length + 2
                        stblank += " "
                    Next
                    st = st.Remove(0, sp)
                    st += stblank
                    g.DrawString(stdata, fonttype1, Brushes.Black, xx + sa + 3, yy)
                    If stdata.Length = 2 Then
                        g.DrawArc(pen1b, xx + sa + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + sa + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    sa += stdata.Length * 16
                    line += stdata.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then 'p
                    ' Draws a plus sign above a minus sign, "+" at yy−2 and "-" at yy+8, as one 17
                    ' px item that counts 1 toward line.
                    g.DrawString("+", fonttype1, Brushes.Black, xx + sa + 3, yy - 2)
                    g.DrawString("-", fonttype1, Brushes.Black, xx + sa + 3, yy + 8)
                    sa += 17
                    line += 1
                ElseIf Strings.Left(st, 1) = "^" Then '2
                    g.DrawString("2", fonttype2, Brushes.Black, xx + sa + 3, yy)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "Ò" Then '-2
                    g.DrawString("2", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "Ó" Then '-3
                    g.DrawString("3", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                    sa += 12
                    line += 1
                ElseIf Strings.Left(st, 1) = "#" Then 'bunsu
                    ' A fraction is written "#numerator/denominator#". stdata1 is the text before
                    ' "/" and stdata2 the text up to the closing "#", which the end of the pass
                    ' removes. The long padding strings keep st from running out while the fixed
                    ' loop count catches up; their full-width space counts as 28 px and 2 toward
                    ' line when drawn. A missing "/" or closing "#" makes IndexOf return −1 and
                    ' Left throw.
                    st = st.Remove(0, 1)
                    st += "  "
                    Dim sp As Integer
                    sp = st.IndexOf("/")
                    Dim stdata1 As String
                    stdata1 = Strings.Left(st, sp)
                    st = st.Remove(0, sp + 1)
                    st += "                   　  "
                    sp = st.IndexOf("#")
                    Dim stdata2 As String
                    stdata2 = Strings.Left(st, sp)
                    st = st.Remove(0, sp)
                    st += "                    　 "
                    ' Every fraction form, including the inline ones below, starts 2 px further
                    ' right.
                    sa += 2

                    ' A numerator of "0" is drawn as a lone 0 and the denominator is dropped. A
                    ' denominator of "1" draws the numerator inline at 15 px per character. Only
                    ' the remaining cases get the stacked layout with a bar.
                    If stdata1 = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + sa, yy)
                        sa += 15
                        line += 1
                    ElseIf stdata2 = "1" Then
                        g.DrawString(stdata1, fonttype1, Brushes.Black, xx + sa, yy)
                        sa += stdata1.Length * 15
                        line += stdata1.ToString().Length
                    Else
                        ' When the denominator is longer, mai moves the numerator 7 px right for
                        ' each extra denominator character. For "1/12", mai = 7, so the numerator
                        ' sits at xx+sa+12 while the denominator starts at xx+sa+5.
                        If stdata1.ToString().Length < stdata2.ToString().Length Then 'kehani
                            Dim mai As Integer
                            Dim wa1 As Integer
                            Dim wa2 As Integer

                            Dim hinab As Integer
                            Dim daib As Integer
                            Dim dais As Integer
                            Dim plus As Integer

                            mai = (stdata2.ToString().Length - stdata1.ToString().Length) * 7

                            wa1 = xx + sa + 5
                            hinab = 0
                            wa2 = 0
                            daib = 0
                            plus = 0
                            dais = 0

                            For ya = 0 To stdata1.Length - 1

                                ' A √ in the numerator is drawn raised like the rest and moves wa1
                                ' on by 17 px. wa2 records where a bar after it would start, and
                                ' hinab = 6 and plus = 2 mark that a root is present.
                                If stdata1.Substring(ya, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, wa1 + mai, yy - 12)
                                    wa2 = wa1 + 15 + 5
                                    wa1 += 15 + 2
                                    hinab = 6
                                    plus = 2
                                    ''kehani
                                    mymai = wa1
                                    nokori = stdata1.Length - stdata1.IndexOf("√")

                                ElseIf stdata1.Substring(ya, 1) = "Æ" Then 'p
                                    g.DrawString("+", fonttype1, Brushes.Black, wa1 + mai, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, wa1 + mai, yy - 4)
                                    wa1 += 14

                                ElseIf stdata1.Substring(ya, 1) = "^" Then '2
                                    g.DrawString("2", fonttype2, Brushes.Black, wa1 + mai + 4, yy - 12)
                                    wa1 += 10
                                Else
                                    ' Numerator letters use the italic font 3 px higher than other
                                    ' numerator characters. Every ordinary numerator character
                                    ' takes 14 px.
                                    If stdata1.Substring(ya, 1) >= "a" And stdata1.Substring(ya, 1) <= "z" Then
                                        g.DrawString(stdata1.Substring(ya, 1), fonttype3, Brushes.Black, wa1 + mai, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(stdata1.Substring(ya, 1), fonttype1, Brushes.Black, wa1 + mai, yy - 12)
                                    End If
                                    wa1 += 14
                                End If
                                If hinab = 6 Then
                                    If stdata1.Substring(ya, 1) = "+" Or stdata1.Substring(ya, 1) = "-" Then
                                        dais = wa1 + 5 - 14
                                    End If
                                End If
                            Next
                            ' The overbar is 15 px per character in nokori, less 7, measured from
                            ' the radicand. "2√3" gives nokori = 2 and a 23 px bar. It is drawn
                            ' whenever the numerator has a "√".
                            If stdata1.IndexOf("√") >= 0 Then
                                g.DrawLine(pen1b, mymai + mai, yy - 11, mymai + mai + 15 * nokori - 7, yy - 11)
                            End If
                            ' Denominator characters go 23 px below the numerator row, at 15 px
                            ' steps from xx+sa+5. "ß" and "á" draw a √ with a 10 or 25 px bar just
                            ' right of it and switch kai1 on. That moves every later plain
                            ' denominator character in this string 4 px down.
                            For col = 0 To stdata2.Length - 1
                                If stdata2.Substring(col, 1) >= "a" And stdata2.Substring(col, 1) <= "z" Then
                                    g.DrawString(stdata2.Substring(col, 1), fonttype3, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 12 - 5 + 2)
                                ElseIf stdata2.Substring(col, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 12 + 2)
                                ElseIf stdata2.Substring(col, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 8)
                                    kai1 = True
                                    g.DrawLine(pen1b, xx + sa + 15 + 15 * (col + 1), 25 + yy - 9, xx + sa + 15 + 15 * (col + 1) + 10, 25 + yy - 9)
                                ElseIf stdata2.Substring(col, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 8)
                                    kai1 = True
                                    g.DrawLine(pen1b, xx + sa + 15 + 15 * (col + 1), 25 + yy - 9, xx + sa + 15 + 15 * (col + 1) + 25, 25 + yy - 9)
                                Else
                                    If kai1 = False Then
                                        g.DrawString(stdata2.Substring(col, 1), fonttype1, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 12)
                                    Else
                                        g.DrawString(stdata2.Substring(col, 1), fonttype1, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Here the fraction bar follows the denominator: 13 px per character
                            ' plus fixed padding. For "1/12", len = 31, the bar runs from xx+sa+5
                            ' to xx+sa+44 at yy+13, sa moves on by 43 and line by 3.
                            Dim len As Integer
                            len = stdata2.ToString().Length * 13 + 5

                            g.DrawLine(pen1b, xx + sa + 5, 25 + yy - 12, xx + sa + len + 13, 25 + yy - 12)
                            sa += len + 7 + 5
                            line += stdata2.ToString().Length + 1
                        Else
                            ' When the numerator is at least as long as the denominator, the
                            ' numerator starts unshifted at xx+sa+5. The denominator is shifted
                            ' right by mai, plus 2 more (plus) when the numerator holds a root.
                            Dim mai As Integer
                            Dim wa1 As Integer
                            Dim wa2 As Integer

                            Dim hinab As Integer
                            Dim daib As Integer
                            Dim dais As Integer
                            Dim plus As Integer

                            mai = (stdata1.ToString().Length - stdata2.ToString().Length) * 7

                            wa1 = xx + sa + 5
                            hinab = 0
                            wa2 = 0
                            daib = 0
                            plus = 0
                            dais = 0

                            For ya = 0 To stdata1.Length - 1
                                If stdata1.Substring(ya, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, wa1, yy - 12)
                                    wa2 = wa1 + 15 + 5
                                    wa1 += 15 + 2
                                    hinab = 6
                                    plus = 2
                                    ''kehani
                                ElseIf stdata1.Substring(ya, 1) = "Æ" Then 'p
                                    g.DrawString("+", fonttype1, Brushes.Black, wa1, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, wa1, yy - 4)
                                    wa1 += 14
                                ElseIf stdata1.Substring(ya, 1) = "^" Then '2
                                    g.DrawString("2", fonttype2, Brushes.Black, wa1 + 4, yy - 12)
                                    wa1 += 10
                                Else
                                    If stdata1.Substring(ya, 1) >= "a" And stdata1.Substring(ya, 1) <= "z" Then
                                        g.DrawString(stdata1.Substring(ya, 1), fonttype3, Brushes.Black, wa1, yy - 12 - 5)
                                    Else
                                        g.DrawString(stdata1.Substring(ya, 1), fonttype1, Brushes.Black, wa1, yy - 12)
                                    End If
                                    wa1 += 14
                                End If
                                ' After a root, each "+" or "-" in the numerator sets dais to 5 px
                                ' past where that sign was drawn, so the root bar can stop before
                                ' it. When there are several signs, the last one sets the value.
                                If hinab = 6 Then
                                    If stdata1.Substring(ya, 1) = "+" Or stdata1.Substring(ya, 1) = "-" Then
                                        dais = wa1 + 5 - 14
                                    End If
                                End If
                            Next
                            ' The root bar runs from wa2 to daib, 5 px past the numerator's end,
                            ' unless a sign set dais first. For "√3+1" from W = xx+sa+5: √ is at W
                            ' and wa2 = W+20, "3" is at W+17, "+" is at W+31 so dais = W+36, and
                            ' "1" is at W+45 so daib = W+64. The bar therefore covers W+20 to W+36
                            ' and leaves "+1" outside it.
                            If hinab = 6 Then
                                daib = wa1 + 5

                                If daib > dais And dais > 0 Then
                                    g.DrawLine(pen1b, wa2, yy - 11, dais, yy - 11)
                                Else
                                    g.DrawLine(pen1b, wa2, yy - 11, daib, yy - 11)
                                End If
                                'ans
                            End If
                            For col = 0 To stdata2.Length - 1
                                If stdata2.Substring(col, 1) >= "a" And stdata2.Substring(col, 1) <= "z" Then
                                    g.DrawString(stdata2.Substring(col, 1), fonttype3, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 12 - 5 + 2)
                                ElseIf stdata2.Substring(col, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 12 + 2)
                                ElseIf stdata2.Substring(col, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 8)
                                    kai1 = True
                                    g.DrawLine(pen1b, xx + sa + 15 + mai + plus + 15 * (col + 1), 25 + yy - 9, xx + sa + 15 + mai + plus + 15 * (col + 1) + 10, 25 + yy - 9)
                                ElseIf stdata2.Substring(col, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 8)
                                    kai1 = True
                                    g.DrawLine(pen1b, xx + sa + 15 + mai + plus + 15 * (col + 1), 25 + yy - 9, xx + sa + 15 + mai + plus + 15 * (col + 1) + 25, 25 + yy - 9)
                                Else
                                    If kai1 = False Then
                                        g.DrawString(stdata2.Substring(col, 1), fonttype1, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 12)
                                    Else
                                        g.DrawString(stdata2.Substring(col, 1), fonttype1, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Here the bar length follows the numerator: 14 px per character plus
                            ' 5, made longer by hinab (6) when there is a root. For "12/5", len =
                            ' 33, the bar runs from xx+sa+5 to xx+sa+40, and sa grows by 40.
                            Dim len As Integer
                            len = stdata1.ToString().Length * 14 + 5

                            g.DrawLine(pen1b, xx + sa + 5, 25 + yy - 12, xx + sa + len + 7 + hinab, 25 + yy - 12)
                            sa += len + 7 + 5 + hinab - 5
                            line += stdata1.ToString().Length + 1
                        End If

                    End If
                Else 'Å
                    ' Any other character, including the padding spaces, is drawn in fonttype1.
                    ' One Shift_JIS byte means narrow (14 px, line + 1); otherwise it is
                    ' full-width (28 px, line + 2), except "°", which takes 12 px.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + sa, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        sa += 14
                        line += 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            sa += 12
                        Else
                            sa += 28
                        End If
                        line += 2
                    End If
                End If
            End If
            If line >= su * 2 Or sa > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + sa, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                wi = sa
                line = 0
                ' Rows are yo = 40 px apart. sa and line restart at zero and xx is kept, so
                ' wrapped rows line up under the first.
                yy = yy + yo
                sa = 0

            End If
            ' This removal is what moves the loop forward; every branch above reads st on the
            ' assumption that it still starts with the character being handled.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap is shared by all bracket branches of this call and is released only
        ' after the whole string is drawn.
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same markup as gyou2, onto g3 (img3). There is no "Þ"/"Ý" switch, and
    ''' fraction denominators draw only letters and plain characters.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim yo As Integer = 40
        Dim line As Integer
        Dim sa As Integer
        Dim wi As Integer
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        ' Rows start 12 px below the given y, and the loop runs once per original character,
        ' exactly as in gyou2.
        yy = 12 + yy
        line = 0
        sa = 0
        For i = 1 To st.Length
            ' The letter test is a plain "a" to "z" range, and letters keep the 22 px width for
            ' "m" and "w" and 15 px for the rest.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + sa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    sa += 22
                Else
                    sa += 15
                End If
                line += 1
            ElseIf Strings.Left(st, 1) = "$" Then 'mC
                st = st.Remove(0, 1)
                st += "   "
                Dim sp As Integer
                sp = st.IndexOf("$")
                Dim stdata As String
                stdata = Strings.Left(st, sp)
                Dim stblank As String = ""
                For j = 1 To stdata.Length + 2
                    stblank += " "
                Next
                st = st.Remove(0, sp)
                st += stblank
                g3.DrawString(stdata, fnti, Brushes.Black, xx + sa + 3, yy)
                sa += stdata.Length * 32
                line += stdata.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then '-2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '-3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "~" Then '3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + sa + 3, yy)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4
                g3.DrawString("4", fonttype2, Brushes.Black, xx + sa + 3, yy)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "Í" Then 'kakko
                ' Here the scratch bitmap is cleared over all 100 rows, so each bracket paints an
                ' opaque white 50×200 block onto img3 along with the glyph.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + sa + 5, yy - 12, 50, 200)
                sa += 11
                line += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then 'kakko
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + sa + 3, yy - 12, 50, 200)
                sa += 14 - 5 + 3
                line += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then 'kakko
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + sa + 5, yy - 12, 50, 200)
                sa += 11
                line += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then 'kakko
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + sa + 3, yy - 12, 50, 200)
                sa += 14 - 5 + 3
                line += 1
            ElseIf Strings.Left(st, 1) = "&" Then 'ruute
                st = st.Remove(0, 1)
                st += "   "
                Dim sp As Integer
                sp = st.IndexOf("&")
                Dim stdata As String
                stdata = Strings.Left(st, sp)
                Dim stblank As String = ""
                For j = 1 To stdata.Length + 2
                    stblank += " "
                Next
                st = st.Remove(0, sp)
                st += stblank
                g3.DrawString("√", fnt, Brushes.Black, xx + sa + 3, yy)
                sa += 19
                line += 1
                Dim nai As String = stdata
                For j = 1 To stdata.Length
                    If Strings.Left(nai, 1) >= "a" And Strings.Left(nai, i) < "{" Then
                        ' Radicand characters use the fixed fntcc and fnt fonts rather than
                        ' fonttype3 and fonttype1, so choosing the bold set in Form11 does not
                        ' change them.
                        g3.DrawString(Strings.Left(nai, 1), fntcc, Brushes.Black, xx + sa, yy - 6 + 3)
                        If Strings.Left(nai, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            sa += 18
                        Else
                            sa += 18
                        End If
                        line += 1
                    ElseIf Strings.Left(nai, 1) = "^" Then '2
                        g3.DrawString("2", fntt, Brushes.Black, xx + sa, yy)
                        sa += 10
                        line += 1
                    ElseIf Strings.Left(nai, 1) >= "'" And Strings.Left(nai, 1) < ":" Then 'min
                        g3.DrawString(Strings.Left(nai, 1), fnt, Brushes.Black, xx + sa, yy - 6 + 7)
                        sa += 15
                        line += 1
                    Else
                        g3.DrawString(Strings.Left(nai, 1), fnt, Brushes.Black, xx + sa, yy - 6 + 7)
                        sa += 23
                        line += 1
                    End If
                    nai = nai.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + sa - stdata.Length * 16 + 10, yy + 1, xx + sa + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then 'mkage
                st = st.Remove(0, 1)
                st += "   "
                Dim sp As Integer
                sp = st.IndexOf("@")
                Dim stdata As String
                stdata = Strings.Left(st, sp)
                Dim stblank As String = ""
                For j = 1 To stdata.Length + 2
                    stblank += " "
                Next
                st = st.Remove(0, sp)
                st += stblank
                g3.DrawString(stdata, fonttype1, Brushes.Black, xx + sa + 3, yy)
                sa += stdata.Length * 16
                line += stdata.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'mkage
                st = st.Remove(0, 1)
                st += "   "
                Dim sp As Integer
                sp = st.IndexOf("¢")
                Dim stdata As String
                stdata = Strings.Left(st, sp)
                Dim stblank As String = ""
                For j = 1 To stdata.Length + 2
                    stblank += " "
                Next
                st = st.Remove(0, sp)
                st += stblank
                g3.DrawString(stdata, fonttype1, Brushes.Black, xx + sa + 3, yy)
                If stdata.Length = 2 Then
                    g3.DrawArc(pen1b, xx + sa + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + sa + 8, yy - 2, 36, 10, 185, 170)
                End If
                sa += stdata.Length * 16
                line += stdata.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then 'p
                g3.DrawString("+", fonttype1, Brushes.Black, xx + sa + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + sa + 3, yy + 8)
                sa += 17
                line += 1
            ElseIf Strings.Left(st, 1) = "^" Then '2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + sa + 3, yy)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '-2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '-3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + sa + 3, yy - 12)
                sa += 12
                line += 1
            ElseIf Strings.Left(st, 1) = "#" Then 'bunsu
                ' Fractions are parsed as in gyou2, with the same padding, and a missing "/" or
                ' closing "#" throws in the same way.
                st = st.Remove(0, 1)
                st += "  "
                Dim sp As Integer
                sp = st.IndexOf("/")
                Dim stdata1 As String
                stdata1 = Strings.Left(st, sp)
                st = st.Remove(0, sp + 1)
                st += "                   　  "
                sp = st.IndexOf("#")
                Dim stdata2 As String
                stdata2 = Strings.Left(st, sp)
                st = st.Remove(0, sp)
                st += "                    　 "
                sa += 2

                If stdata1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + sa, yy)
                    sa += 15
                    line += 1
                ElseIf stdata2 = "1" Then
                    g3.DrawString(stdata1, fonttype1, Brushes.Black, xx + sa, yy)
                    sa += stdata1.Length * 15
                    line += stdata1.ToString().Length
                Else
                    If stdata1.ToString().Length < stdata2.ToString().Length Then 'kehani
                        Dim mai As Integer
                        Dim wa1 As Integer
                        Dim wa2 As Integer

                        Dim hinab As Integer
                        Dim daib As Integer
                        Dim dais As Integer
                        Dim plus As Integer

                        mai = (stdata2.ToString().Length - stdata1.ToString().Length) * 7

                        wa1 = xx + sa + 5
                        hinab = 0
                        wa2 = 0
                        daib = 0
                        plus = 0
                        dais = 0


                        For ya = 0 To stdata1.Length - 1

                            If stdata1.Substring(ya, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, wa1 + mai, yy - 12)
                                wa2 = wa1 + 15 + 5
                                wa1 += 15 + 2
                                hinab = 6
                                plus = 2
                                ''kehani

                            ElseIf stdata1.Substring(ya, 1) = "Æ" Then 'p
                                g3.DrawString("+", fonttype1, Brushes.Black, wa1 + mai, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, wa1 + mai, yy - 4)
                                wa1 += 14

                            ElseIf stdata1.Substring(ya, 1) = "^" Then '2
                                g3.DrawString("2", fonttype2, Brushes.Black, wa1 + mai + 4, yy - 12)
                                wa1 += 10
                            Else
                                If stdata1.Substring(ya, 1) >= "a" And stdata1.Substring(ya, 1) <= "z" Then
                                    g3.DrawString(stdata1.Substring(ya, 1), fonttype3, Brushes.Black, wa1 + mai, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(stdata1.Substring(ya, 1), fonttype1, Brushes.Black, wa1 + mai, yy - 12)
                                End If
                                wa1 += 14
                            End If
                            If hinab = 6 Then
                                If stdata1.Substring(ya, 1) = "+" Or stdata1.Substring(ya, 1) = "-" Then
                                    dais = wa1 + 5 - 14
                                End If
                            End If
                        Next
                        ' In this branch the root bar uses wa2, dais and daib as in the
                        ' longer-numerator case and is then shifted right by mai, so it follows
                        ' the centred numerator.
                        If hinab = 6 Then
                            daib = wa1 + 5
                            If daib > dais And dais > 0 Then
                                g3.DrawLine(pen1b, wa2 + mai, yy - 11, dais + mai, yy - 11)
                            Else
                                g3.DrawLine(pen1b, wa2 + mai, yy - 11, daib + mai, yy - 11)
                            End If
                        End If
                        For col = 0 To stdata2.Length - 1
                            If stdata2.Substring(col, 1) >= "a" And stdata2.Substring(col, 1) <= "z" Then
                                g3.DrawString(stdata2.Substring(col, 1), fonttype3, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(stdata2.Substring(col, 1), fonttype1, Brushes.Black, xx + sa + 5 + 15 * col, 23 + yy - 12)
                            End If
                        Next
                        Dim len As Integer
                        len = stdata2.ToString().Length * 13 + 5

                        g3.DrawLine(pen1b, xx + sa + 5, 25 + yy - 12, xx + sa + len + 13, 25 + yy - 12)
                        sa += len + 7 + 5
                        line += stdata2.ToString().Length + 1
                    Else
                        Dim mai As Integer
                        Dim wa1 As Integer
                        Dim wa2 As Integer

                        Dim hinab As Integer
                        Dim daib As Integer
                        Dim dais As Integer
                        Dim plus As Integer

                        mai = (stdata1.ToString().Length - stdata2.ToString().Length) * 7

                        wa1 = xx + sa + 5
                        hinab = 0
                        wa2 = 0
                        daib = 0
                        plus = 0
                        dais = 0

                        For ya = 0 To stdata1.Length - 1
                            If stdata1.Substring(ya, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, wa1, yy - 12)
                                wa2 = wa1 + 15 + 5
                                wa1 += 15 + 2
                                hinab = 6
                                plus = 2
                                ''kehani
                            ElseIf stdata1.Substring(ya, 1) = "Æ" Then 'p
                                g3.DrawString("+", fonttype1, Brushes.Black, wa1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, wa1, yy - 4)
                                wa1 += 14
                            ElseIf stdata1.Substring(ya, 1) = "^" Then '2
                                g3.DrawString("2", fonttype2, Brushes.Black, wa1 + 4, yy - 12)
                                wa1 += 10
                            Else
                                If stdata1.Substring(ya, 1) >= "a" And stdata1.Substring(ya, 1) <= "z" Then
                                    g3.DrawString(stdata1.Substring(ya, 1), fonttype3, Brushes.Black, wa1, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(stdata1.Substring(ya, 1), fonttype1, Brushes.Black, wa1, yy - 12)
                                End If
                                wa1 += 14
                            End If
                            If hinab = 6 Then
                                If stdata1.Substring(ya, 1) = "+" Or stdata1.Substring(ya, 1) = "-" Then
                                    dais = wa1 + 5 - 14
                                End If
                            End If
                        Next
                        If hinab = 6 Then
                            daib = wa1 + 5

                            If daib > dais And dais > 0 Then
                                g3.DrawLine(pen1b, wa2, yy - 11, dais, yy - 11)
                            Else
                                g3.DrawLine(pen1b, wa2, yy - 11, daib, yy - 11)
                            End If
                            'ans
                        End If
                        For col = 0 To stdata2.Length - 1
                            If stdata2.Substring(col, 1) >= "a" And stdata2.Substring(col, 1) <= "z" Then
                                g3.DrawString(stdata2.Substring(col, 1), fonttype3, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(stdata2.Substring(col, 1), fonttype1, Brushes.Black, xx + sa + 5 + mai + plus + 15 * col, 23 + yy - 12)
                            End If
                        Next
                        Dim len As Integer
                        len = stdata1.ToString().Length * 14 + 5

                        g3.DrawLine(pen1b, xx + sa + 5, 25 + yy - 12, xx + sa + len + 7 + hinab, 25 + yy - 12)
                        sa += len + 7 + 5 + hinab - 5
                        line += stdata1.ToString().Length + 1
                    End If

                End If
            Else 'Å
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + sa, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    sa += 14
                    line += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        sa += 12
                    Else
                        sa += 28
                    End If
                    line += 2
                End If
            End If
            ' Rows wrap at the same thresholds as in gyou2, and trailing punctuation is pulled
            ' onto the row in the same way.
            If line >= su * 2 Or sa > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + sa, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                wi = sa
                line = 0
                yy = yy + yo
                sa = 0

            End If
            ' Dropping the handled character advances the loop; the padding added by tokens keeps
            ' st long enough for every remaining pass.
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole page in img. It picks fonts, copies Form11's data, and draws the title and
    ''' optional name box twice: questions at the top and answers 1040 px lower. It then draws the
    ''' four items of the chosen layout on each half through gyou2 and finally shows img in
    ''' PictureBox1.
    ''' </summary>
    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form11 selects the bold set; otherwise the regular set is used. These
        ' must be assigned before any gyou2 call below.
        If Form11.RadioButton1.Checked Then
            fonttype1 = fntb '10p
            fonttype2 = fnttb '8p
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt '10p
            fonttype2 = fntt '8p
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        Dim hi As Integer
        Dim moji As String
        Dim kotae As String
        Dim story As String
        Dim sei As Integer
        Dim se As String
        Dim i As Integer
        ' Copies indices 0–100 of Form11's four arrays. Those arrays need at least 101 entries, or
        ' this loop throws IndexOutOfRangeException.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next
        ' A new Bitmap starts fully transparent, so this white fill gives the shown, printed and
        ' copied image its background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 chooses between a title made of a fixed prefix plus TextBox1 at x = 190
        ' and the free title from TextBox2 at x = 100.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If
        ' When RadioButton3 is checked, the fixed label text and a 550×60 frame at (740, 30) are
        ' drawn on the question half.
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' yoko is the vertical offset of the answer half, and ntab the indent of layout 1's answer
        ' steps; both are changed again before layout 4 is drawn.
        Dim yoko As Integer = 1040
        Dim ntab As Integer = 70

        If Form11.RadioButton40.Checked = True Then
            ' The answer half repeats the title with a fixed suffix added, and repeats the name
            ' box, 1040 px lower.
            g.DrawString("小テスト" + Form11.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + yoko)
        Else
            g.DrawString(Form11.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + yoko)

        End If
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + yoko)
            g.DrawRectangle(pen1b, 740, 30 + yoko, 550, 60)
        End If

        ' A value of 2 is folded into 1, so both share the layout below. Only this form's own copy
        ' of moniti is changed, since the loop above copied the integers.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If
        If moniti(1) = 1 Then
            ' Item i goes to x = 0 when odd and x = 650 when even. Odd items use y = 190·i − 10
            ' and even ones 190·i − 200, so items 1 and 2 share y = 180 and items 3 and 4 share y
            ' = 560. The heading wraps at su = 20 and the items at 30.
            gyou2(0, 90, mondai(0), 20)
            For i2 = 1 To 4
                If i2 Mod 2 = 0 Then
                    gyou2(650, 190 * i2 - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")  " + mondai(i2 + 6), 30)
                Else
                    gyou2(0, 190 * i2 + 190 - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")  " + mondai(i2 + 6), 30)
                End If
            Next
        End If

        If moniti(1) = 1 Then
            gyou2(0, 90 + yoko, mondai(0), 20)
            For i2 = 1 To 4
                If i2 Mod 2 = 0 Then
                    gyou2(650, 190 * i2 + yoko - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")  " + mondai(i2 + 6), 35)
                    If monstkota(i2 + 6) <> "" Then
                        gyou2(ntab + 650, 190 * i2 + yoko - 200 + 50, "=" + monstkota(i2 + 6), 35)

                    End If
                    If monstkota(i2 + 10 + 6) <> "" Then
                        gyou2(ntab + 650, 190 * i2 + yoko + 50 - 200 + 50, "=" + monstkota(i2 + 10 + 6), 35)
                    End If
                    If monstkota(i2 + 20 + 6) <> "" Then
                        gyou2(ntab + 650, 190 * i2 + yoko + 100 - 200 + 50, "=" + monstkota(i2 + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * i2 + 190 + yoko - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")  " + mondai(i2 + 6), 35)
                    If monstkota(i2 + 6) <> "" Then
                        gyou2(ntab, 190 * i2 + 190 + yoko - 200 + 50, "=" + monstkota(i2 + 6), 35)
                    End If
                    If monstkota(i2 + 10 + 6) <> "" Then
                        gyou2(ntab, 190 * i2 + 190 + yoko + 50 - 200 + 50, "=" + monstkota(i2 + 10 + 6), 35)
                    End If
                    If monstkota(i2 + 20 + 6) <> "" Then
                        gyou2(ntab, 190 * i2 + 190 + yoko + 100 - 200 + 50, "=" + monstkota(i2 + 20 + 6), 35)
                    End If
                End If
            Next
        End If

        ' Layout 4's question half is drawn with no offset and no indent; yoko is set back to 1040
        ' before its answer half.
        yoko = 0
        ntab = 0

        ' With moniti(10) = 3, each layout 4 line is 30 px longer (210 instead of 180).
        If moniti(10) = 3 Then
            hi = 30
        Else
            hi = 0
        End If

        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i2 = 1 To 4
                moji = ""
                kotae = ""
                story = ""
                ' Each layout 4 item holds three parts separated by backslashes: text before the
                ' first goes to moji, text between the two to kotae, and the rest to story. For
                ' example, "a\b\c" gives "a", "b" and "c". Without two backslashes, IndexOf
                ' returns −1 and Substring throws ArgumentOutOfRangeException.
                se = mondai(i2 + 6)
                sei = se.IndexOf("\")
                moji = se.Substring(0, sei)
                se = se.Substring(sei + 1)
                sei = se.IndexOf("\")
                kotae = se.Substring(0, sei)
                story = se.Substring(sei + 1)
                If i2 Mod 2 = 0 Then
                    gyou2(650 + ntab, 190 * i2 + yoko - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + ntab + 100, 190 * i2 + yoko - 200 + 30, kotae, 15)
                    gyou2(650 + ntab + 100 + 40, 190 * i2 + yoko - 200, moji, 15)
                    gyou2(650 + ntab + 100 + 40, 190 * i2 + yoko - 200 + 30, story, 15)
                    g.DrawLine(pen1b, 650 + ntab + 100, 190 * i2 + yoko - 200 + 72, 650 + ntab + 100 + 180 + hi, 190 * i2 + yoko - 200 + 72)
                Else
                    gyou2(0 + ntab, 190 * i2 + 190 + yoko - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + ntab, 190 * i2 + 190 - 200 + yoko + 30, kotae, 15)
                    gyou2(100 + ntab + 40, 190 * i2 + 190 - 200 + yoko, moji, 15)
                    gyou2(100 + ntab + 40, 190 * i2 + 190 - 200 + yoko + 30, story, 15)
                    g.DrawLine(pen1b, 100 + ntab, 190 * i2 + yoko + 190 - 200 + 72, 100 + ntab + 180 + hi, 190 * i2 + yoko + 190 - 200 + 72)
                End If
            Next
        End If

        yoko = 1040
        ntab = 0
        If moniti(1) = 4 Then
            ' The answer half repeats the same cells at y + 1040 and then adds the item's monkotas
            ' text.
            gyou2(0, 90 + yoko, mondai(0), 20)
            For i2 = 1 To 4
                moji = ""
                kotae = ""
                story = ""
                se = mondai(i2 + 6)
                sei = se.IndexOf("\")
                moji = se.Substring(0, sei)
                se = se.Substring(sei + 1)
                sei = se.IndexOf("\")
                kotae = se.Substring(0, sei)
                story = se.Substring(sei + 1)
                If i2 Mod 2 = 0 Then
                    gyou2(650 + ntab, 190 * i2 + yoko - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + ntab + 100, 190 * i2 + yoko - 200 + 30, kotae, 15)
                    gyou2(650 + ntab + 100 + 40, 190 * i2 + yoko - 200, moji, 15)
                    gyou2(650 + ntab + 100 + 40, 190 * i2 + yoko - 200 + 30, story, 15)
                    g.DrawLine(pen1b, 650 + ntab + 100, 190 * i2 + yoko - 200 + 72, 650 + ntab + 100 + 180 + hi, 190 * i2 + yoko - 200 + 72)
                    ' monkotas is drawn with its top 60 px below the cell row, 140 px right of the
                    ' cell's x, and wraps at su = 15 like the other parts.
                    gyou2(650 + ntab + 100 + 40, 190 * i2 + yoko - 200 + 60, monkotas(i2 + 6), 15)

                Else
                    gyou2(0 + ntab, 190 * i2 + 190 + yoko - 200, "(" + StrConv(i2.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + ntab, 190 * i2 + 190 - 200 + yoko + 30, kotae, 15)
                    gyou2(100 + ntab + 40, 190 * i2 + 190 - 200 + yoko, moji, 15)
                    gyou2(100 + ntab + 40, 190 * i2 + 190 - 200 + yoko + 30, story, 15)
                    g.DrawLine(pen1b, 100 + ntab, 190 * i2 + yoko + 190 - 200 + 72, 100 + ntab + 180 + hi, 190 * i2 + yoko + 190 - 200 + 72)
                    gyou2(100 + ntab + 40, 190 * i2 + yoko + 190 - 200 + 60, monkotas(i2 + 6), 15)

                End If
            Next
        End If
        ' The field bitmap itself is assigned, so printing and clipboard copy read the drawn page
        ' back through PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the displayed image on the clipboard. Passing True to
    ''' SetDataObject keeps the data there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ms As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If ms = DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
