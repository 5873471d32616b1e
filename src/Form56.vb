' Builds a printable worksheet image with a question half and an answer half, then lets the user
' print it or copy it to the clipboard. When the form loads, it copies problem data and settings
' from Form51, picks a regular or bold font set, and lays out six chosen problems in two columns.
' It does this by calling gyou2, which reads a small inline markup (fractions, roots, exponents,
' tall brackets) and draws onto the shared bitmap img through g. The finished img becomes
' PictureBox1's image, which both the print handler and the click-to-copy handler read. The fields
' fonttype1 to fonttype4 must be set before any gyou2 or gyou23 call.
Imports System.Media
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class Form56
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public 1310 by 1940 bitmap with its own Graphics in gc, the same size as img.
    ''' </summary>
    Public canvas As New System.Drawing.Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Sheet surface that gyou2, gkakko and Form56_Load draw on through g. Its 1940 px height holds
    ''' the question half from y 0 and the answer half, which Form56_Load starts at y 1040.
    ''' Form56_Load hands it to PictureBox1 at the end.
    ''' </summary>
    Dim img As New System.Drawing.Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New System.Drawing.Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' 300 by 600 surface that gyou23 and kakko draw on through g3.
    ''' </summary>
    Dim img3 As New System.Drawing.Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New System.Drawing.Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New System.Drawing.Font("Times New Roman", 23)
    Dim fnts As New System.Drawing.Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New System.Drawing.Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Form56_Load picks one font from each regular/bold pair according to Form51.RadioButton1: fnt
    ''' or fntb becomes fonttype1, fntt or fnttb fonttype2, fntcc or fntccb fonttype3, and
    ''' fntTaitol1 or fntTaitol2 fonttype4.
    ''' </summary>
    Dim fntb As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New System.Drawing.Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New System.Drawing.Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti is the italic font used for text between $ markers in gyou2 and gyou23.
    ''' </summary>
    Dim fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New System.Drawing.Font("Times New Roman", 26)
    Dim fntcc As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New System.Drawing.Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New System.Drawing.Font("ＭＳ 明朝", 16)
    Dim fntgi As New System.Drawing.Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New System.Drawing.Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New System.Drawing.Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New System.Drawing.Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws fraction bars, root overbars and arcs; pen2b draws the rules in the layout-3
    ''' answer block.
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
    ''' Problem tables copied from Form51 for indices 0 to 100 in Form56_Load; moniti(1) selects the
    ''' layout and moniti(10) = 3 widens the layout-4 fraction bars.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    ''' <summary>
    ''' Has 121 slots, but Form56_Load fills only 0 to 100. mondai(0) is the header line, and the
    ''' entries picked through mai are the problem texts.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Holds extra answer lines at fixed offsets from the problem number: +0, +10 and +20 in layout
    ''' 1, and +40 to +80 in layout 3. A problem number plus its offset must therefore stay within
    ''' 100.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set once in Form56_Load: fonttype1 is body text, fonttype2 the small digits for powers,
    ''' fonttype3 italic letters and fonttype4 titles. They stay Nothing until then, so the drawing
    ''' methods depend on Load having run first.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes of the text in Shift_JIS, so a one-byte character gives 1 and a full-width
    ''' character gives 2. gyou2 and gyou23 compare this with the character count to choose narrow
    ''' or wide spacing.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        '戻り値 ： バイト数
        '引数   ： stTarget; 文字列
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function


    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length.
    ''' For "abcde" and 2 the start index is 5 - 2 = 3, giving "de". A negative iLength passes the
    ''' test and makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        '戻り値 : 右からiLength分の文字列
        '引数　 : stTarget; 文字列   iLength; 文字数

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length,
    ''' so "ab" with 5 gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        '戻り値 : 左からiLength分の文字列
        '引数　 : stTarget; 文字列   iLength; 文字数

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Builds a print job for the sheet. The print dialog picks the printer, then the page setup
    ''' dialog adjusts paper and margins; both are bound to the same PrintDocument. Printing starts
    ''' only if both dialogs return OK.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument()
        ' pd_PrintPage supplies everything drawn on the page; the document has no content of its
        ' own.
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

        Dim pdi As New PrintDialog()
        pdi.Document = pd

        Dim psd As New PageSetupDialog()
        psd.Document = pd
        ' Lets the page setup dialog show and convert margins in millimetres where the system uses
        ' metric units.
        psd.EnableMetric = True

        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side. They are
        ' preset before the page setup dialog shows them, and the user may still change them.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        If pdi.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If psd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                pd.Print()
            End If
        End If
        ' Disposal runs whether or not either dialog was cancelled.
        psd.Dispose()
        pdi.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Stretches the whole PictureBox1 image into the margin rectangle, so the 1310 by 1940 sheet
    ''' is scaled to fill the printable area without keeping its proportions. It always ends after
    ''' one page, so both halves of the sheet land on the same page. PictureBox1.Image is set in
    ''' Form56_Load.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
    ByVal e As PrintPageEventArgs)

        Dim rect As New Rectangle()

        ' MarginBounds is the page area inside the margins chosen in the page setup dialog, in
        ' hundredths of an inch.
        rect = e.MarginBounds

        e.Graphics.DrawImage(PictureBox1.Image, rect)

        e.HasMorePages = False

    End Sub
    ''' <summary>
    ''' Draws a stretched left brace onto g3. The brace is first rendered into a 30 by 60 white
    ''' tile, then scaled to width 30 and height bai with its corner at (xx - 10, yy - 13); bai =
    ''' 120 doubles the glyph's height. The tile and its Graphics are released after each call.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim imgg As New System.Drawing.Bitmap(30, 60)
        Dim gg As Graphics = Graphics.FromImage(imgg)
        gg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(imgg, xx - 10, yy - 13, 30, bai)
        gg.Dispose()
        imgg.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but draws onto g, the sheet surface, so the brace appears in the printed
    ''' image.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim imgg As New System.Drawing.Bitmap(30, 60)
        Dim gg As Graphics = Graphics.FromImage(imgg)
        gg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(imgg, xx - 10, yy - 13, 30, bai)
        gg.Dispose()
        imgg.Dispose()
    End Sub
    
    ''' <summary>
    ''' Draws one markup string st, starting at (xx, yy), onto g and wraps lines so each holds about
    ''' su full-width characters. i1 is the pen's x offset in pixels, and i2 counts half-width
    ''' columns (a full-width character counts 2). Each loop pass handles the character at the front
    ''' of st and then removes it. Multi-character markup consumes its body early and appends
    ''' spaces, so st never runs out before the loop ends; those spaces are drawn as blanks at the
    ''' end.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i2 As Integer
        Dim i1 As Integer
        Dim gap As Integer
        Dim keis As Integer
        Dim keisi As Integer
        Dim i3, ke, nn, i9, ke9, i10 As Integer
        Dim plu, min, max, maxstx As Integer
        Dim stx2, sttx As String
        Dim daa1, daa2 As String
        Dim am1, am2 As Integer
        Dim minus As Boolean, nm As Integer
        Dim n, x, k As Integer
        ' rut lowers denominator text from 12 to 8 px above the line. It is set by the Þ marker or
        ' by a root inside a denominator, and it stays set for the rest of the call, across later
        ' fractions too, until a Ý marker clears it.
        Dim rut As Boolean = False
        ' Scratch tile for tall brackets, reused by every bracket marker in this call.
        Dim imgg As New System.Drawing.Bitmap(50, 100)
        Dim gg As Graphics = Graphics.FromImage(imgg)
        ' gap is the line pitch: each wrap moves yy down 40 px.
        gap = 40
        ' Callers give the top of the text; adding 12 px lines up the baseline offsets used below.
        yy = 12 + yy
        i1 = 0
        i2 = 0

        ' Runs once per character of the original st. The bound is fixed on entry, so shortening
        ' st inside the body does not end the loop early, and the appended padding keeps Left and
        ' Remove working on the spare passes.
        For x = 1 To ((st.Length))
            ' Þ and Ý only switch rut. They draw nothing and do not advance i1 or i2.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                rut = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    rut = False
                Else
                    ' Lowercase letters use the italic letter font fonttype3, 4 px higher than
                    ' body text. m and w take 22 px and other letters 15 px, each counting as one
                    ' column.
                    If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, x) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + i1, yy - 6 + 2)
                        If (Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w") Then
                            i1 += 22
                        Else
                            i1 += 15 '12ひらがな
                        End If
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                        st = st.Remove(0, 1) & "   "
                        keis = st.IndexOf("$")
                        daa1 = Microsoft.VisualBasic.Left(st, keis)
                        daa2 = ""
                        ' Pads by the body length plus two, which at least covers the body and
                        ' closing marker that are consumed without loop passes of their own.
                        For n = 1 To (daa1.Length + 2)
                            daa2 = daa2 & " "
                        Next
                        st = st.Remove(0, keis) & daa2
                        g.DrawString(daa1, fnti, Brushes.Black, xx + i1 + 3, yy)
                        i1 += daa1.Length * 32
                        i2 += daa1.Length
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + i1 + 3, yy)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                        g.DrawString("4", fonttype2, Brushes.Black, xx + i1 + 3, yy)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                        gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(imgg, xx + i1 + 5, yy - 12, 50, 200)
                        i1 += 11 '指数
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                        gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(imgg, xx + i1 + 3, yy - 12, 50, 200)
                        i1 += 14 - 5 + 3 '指数
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                        gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(imgg, xx + i1 + 5, yy - 12, 50, 200)
                        i1 += 11 '指数
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                        gg.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(imgg, xx + i1 + 3, yy - 12, 50, 200)
                        i1 += 14 - 5 + 3 '指数
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        keis = st.IndexOf("&")
                        daa1 = Microsoft.VisualBasic.Left(st, keis)
                        daa2 = ""
                        For n = 1 To (daa1.Length + 2)
                            daa2 = daa2 & " "
                        Next
                        st = st.Remove(0, keis) & daa2
                        g.DrawString("√", fnt, Brushes.Black, xx + i1 + 3, yy)
                        i1 += 19
                        i2 += 1
                        sttx = daa1
                        For n = 1 To (daa1.Length)
                            If Microsoft.VisualBasic.Left(sttx, 1) >= "a" And Microsoft.VisualBasic.Left(sttx, x) < "{" Then
                                g.DrawString(Microsoft.VisualBasic.Left(sttx, 1), fonttype3, Brushes.Black, xx + i1, yy - 6 + 3)
                                If (Microsoft.VisualBasic.Left(sttx, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w") Then
                                    i1 += 18
                                Else
                                    i1 += 18 '12ひらがな
                                End If
                                i2 += 1
                            ElseIf Microsoft.VisualBasic.Left(sttx, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + i1, yy)
                                i1 += 10
                                i2 += 1
                            ElseIf Microsoft.VisualBasic.Left(sttx, 1) >= "'" And Microsoft.VisualBasic.Left(sttx, 1) < ":" Then
                                g.DrawString(Microsoft.VisualBasic.Left(sttx, 1), fonttype1, Brushes.Black, xx + i1, yy - 6 + 7)
                                i1 += 15
                                i2 += 1
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(sttx, 1), fonttype1, Brushes.Black, xx + i1, yy - 6 + 7)
                                i1 += 23
                                i2 += 1
                            End If
                            sttx = sttx.Remove(0, 1)
                        Next
                        ' Overbar at yy + 1 that ends 5 px past the pen and starts len × 16 - 10
                        ' px before it. For the radicand "2" the pen has moved 19 + 15 px, and the
                        ' bar runs from 6 px before the pen to 5 px after it.
                        g.DrawLine(pen1b, xx + i1 - daa1.Length * 16 + 10, yy + 1, xx + i1 + 5, yy + 1)
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        keis = st.IndexOf("@")
                        daa1 = Microsoft.VisualBasic.Left(st, keis)
                        daa2 = ""
                        For n = 1 To (daa1.Length + 2)
                            daa2 = daa2 & " "
                        Next
                        st = st.Remove(0, keis) & daa2
                        g.DrawString(daa1, fonttype1, Brushes.Black, xx + i1 + 3, yy)
                        i1 += daa1.Length * 16
                        i2 += daa1.Length
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                        st = st.Remove(0, 1) & "   "
                        keis = st.IndexOf("¢")
                        daa1 = Microsoft.VisualBasic.Left(st, keis)
                        daa2 = ""
                        For n = 1 To (daa1.Length + 2)
                            daa2 = daa2 & " "
                        Next
                        st = st.Remove(0, keis) & daa2
                        g.DrawString(daa1, fonttype1, Brushes.Black, xx + i1 + 3, yy)
                        If daa1.Length = 2 Then
                            g.DrawArc(pen1b, xx + i1 + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            g.DrawArc(pen1b, xx + i1 + 8, yy - 2, 36, 10, 185, 170)
                        End If
                        i1 += daa1.Length * 16
                        i2 += daa1.Length
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                        g.DrawString("+", fonttype1, Brushes.Black, xx + i1 + 3, yy - 2)
                        g.DrawString("-", fonttype1, Brushes.Black, xx + i1 + 3, yy + 8)
                        i1 += 17
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 3, yy)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                        i1 += 12
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                        st = st.Remove(0, 1) & "  "
                        keis = st.IndexOf("/")
                        daa1 = Microsoft.VisualBasic.Left(st, keis)
                        ' These long runs of spaces keep st longer than the passes still to come
                        ' after both parts have been cut out.
                        st = st.Remove(0, (keis + 1)) & "                   　  "
                        keis = st.IndexOf("#")
                        daa2 = Microsoft.VisualBasic.Left(st, keis)
                        st = st.Remove(0, keis) & "                    　 "
                        ' Leaves a 2 px gap before every fraction.
                        i1 = i1 + 2
                        ' A numerator of exactly "0" is drawn as a plain 0 in 15 px, and a
                        ' denominator of "1" draws the numerator inline. Otherwise the parts are
                        ' stacked, the numerator 12 px above yy and the denominator 11 px below
                        ' it, with the bar at yy + 13.
                        If daa1 = "0" Then
                            g.DrawString("0", fonttype1, Brushes.Black, xx + i1, yy)
                            i1 += 15
                            i2 += 1
                        ElseIf daa2 = "1" Then
                            g.DrawString(daa1, fonttype1, Brushes.Black, xx + i1, yy)
                            i1 += daa1.Length * 15
                            i2 += daa1.ToString.Length
                        Else
                            ' When the denominator is wider, the numerator is centred by plu, 7 px
                            ' per character of length difference, which is about half of a 14 px
                            ' advance; for 12/345, plu = 7.
                            If daa1.ToString.Length < daa2.ToString.Length Then
                                plu = (daa2.ToString.Length - daa1.ToString.Length) * 7
                                i3 = xx + i1 + 5
                                i10 = 0 : ke = 0 : ke9 = 0 : nn = 0 : i9 = 0
                                For n = 0 To daa1.Length - 1
                                    If daa1.Substring(n, 1) = "√" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, i3 + plu, yy - 12)
                                        ' After a √ the pen moves 17 px, and maxstx records where
                                        ' the radicand starts, for the overbar drawn after the
                                        ' loop.
                                        ke = i3 + 15 + 5
                                        i3 = i3 + 15 + 2
                                        i10 = 6
                                        nn = 2
                                        maxstx = i3
                                    ElseIf daa1.Substring(n, 1) = "Æ" Then
                                        g.DrawString("+", fonttype1, Brushes.Black, i3 + plu, yy - 14)
                                        g.DrawString("-", fonttype1, Brushes.Black, i3 + plu, yy - 4)
                                        i3 = i3 + 14
                                    ElseIf daa1.Substring(n, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, i3 + plu + 4, yy - 12)
                                        i3 = i3 + 10
                                    ElseIf (daa1.Substring(n, 1) >= "a" And daa1.Substring(n, 1) <= "z") Then
                                        g.DrawString(daa1.Substring(n, 1), fonttype3, Brushes.Black, i3 + plu, yy - 12 - 5 + 2)
                                        i3 = i3 + 14
                                    Else
                                        g.DrawString(daa1.Substring(n, 1), fonttype1, Brushes.Black, i3 + plu, yy - 12)
                                        i3 = i3 + 14
                                    End If
                                    ' Once a √ has been seen (i10 = 6), the x of each later + or -
                                    ' is kept in i9, 5 px right of where that sign was drawn.
                                    If i10 = 6 Then
                                        If daa1.Substring(n, 1) = "+" Or daa1.Substring(n, 1) = "-" Then
                                            i9 = i3 + 5 - 14 '＋ー　x座標
                                        End If
                                    End If
                                Next
                                ' The overbar is drawn whenever √ is in the numerator.
                                ' Its length is 15 px for each character from the √ to
                                ' the end, less 7.
                                If daa1.IndexOf("√") >= 0 Then
                                    g.DrawLine(pen1b, maxstx + plu, yy - 11, maxstx + plu + 15 * daa1.Substring(daa1.IndexOf("√")).Length - 7, yy - 11)
                                End If
                                ' Denominator characters sit on a fixed 15 px grid starting 5 px
                                ' right of the pen. ß and á draw a √ and an overbar of 10 or 25 px
                                ' starting 25 px right of it. They also set rut, so the characters
                                ' after them drop 4 px to sit under the bar.
                                For n = 0 To daa2.Length - 1
                                    If (daa2.Substring(n, 1) >= "a" And daa2.Substring(n, 1) <= "z") Then
                                        g.DrawString(daa2.Substring(n, 1), fonttype3, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 12 - 5 + 2)
                                    ElseIf daa2.Substring(n, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 12 + 2)
                                    ElseIf daa2.Substring(n, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 8)
                                        rut = True
                                        g.DrawLine(pen1b, xx + i1 + 15 + 15 * (n + 1), 25 + yy - 9, xx + i1 + 15 + 15 * (n + 1) + 10, 25 + yy - 9)
                                    ElseIf daa2.Substring(n, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 8)
                                        rut = True
                                        g.DrawLine(pen1b, xx + i1 + 15 + 15 * (n + 1), 25 + yy - 9, xx + i1 + 15 + 15 * (n + 1) + 25, 25 + yy - 9)
                                    Else
                                        If rut = False Then
                                            g.DrawString(daa2.Substring(n, 1), fonttype1, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 12)
                                        Else
                                            g.DrawString(daa2.Substring(n, 1), fonttype1, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 8)
                                        End If
                                    End If
                                Next
                                ' Here the bar width comes from the denominator: max is 13 px per
                                ' character plus 5, and the bar runs from pen + 5 to pen + max +
                                ' 13. For a three-character denominator, max = 44, the bar spans
                                ' pen + 5 to pen + 57, the pen advances 56 px and the column count
                                ' grows by 4.
                                max = daa2.ToString.Length * 13 + 5
                                g.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + max + 13, 25 + yy - 12)
                                i1 = i1 + max + 7 + 5
                                i2 = i2 + (daa2.ToString.Length + 1)
                            Else
                                ' When the numerator is at least as long, the denominator is
                                ' centred instead, shifted by plu plus nn; nn is 2 when the
                                ' numerator holds a √.
                                plu = (daa1.ToString.Length - daa2.ToString.Length) * 7
                                i3 = xx + i1 + 5
                                i10 = 0 : ke = 0 : ke9 = 0 : nn = 0 : i9 = 0
                                For n = 0 To daa1.Length - 1
                                    If daa1.Substring(n, 1) = "√" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, i3, yy - 12)
                                        ke = i3 + 15 + 5
                                        i3 = i3 + 15 + 2
                                        i10 = 6
                                        nn = 2
                                    ElseIf daa1.Substring(n, 1) = "Æ" Then
                                        g.DrawString("+", fonttype1, Brushes.Black, i3, yy - 14)
                                        g.DrawString("-", fonttype1, Brushes.Black, i3, yy - 4)
                                        i3 = i3 + 14
                                    ElseIf daa1.Substring(n, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, i3 + 4, yy - 12)
                                        i3 = i3 + 10
                                    ElseIf (daa1.Substring(n, 1) >= "a" And daa1.Substring(n, 1) <= "z") Then
                                        g.DrawString(daa1.Substring(n, 1), fonttype3, Brushes.Black, i3, yy - 12 - 5)
                                        i3 = i3 + 14
                                    Else
                                        g.DrawString(daa1.Substring(n, 1), fonttype1, Brushes.Black, i3, yy - 12)
                                        i3 = i3 + 14
                                    End If
                                    If i10 = 6 Then
                                        If daa1.Substring(n, 1) = "+" Or daa1.Substring(n, 1) = "-" Then
                                            i9 = i3 + 5 - 14 '＋ー　x座標
                                        End If
                                    End If
                                Next
                                ' The root's overbar runs from ke, 3 px past the √ cell, to ke9, 5
                                ' px past the end of the numerator. If a + or - followed the √,
                                ' the bar stops at i9, so the sign stays outside. For the
                                ' numerator √2+1 starting at S, ke = S + 20, i9 = S + 36 and ke9 =
                                ' S + 64, so the bar covers only the 2.
                                If i10 = 6 Then
                                    ke9 = i3 + 5
                                    If ke9 > i9 And i9 > 0 Then
                                        g.DrawLine(pen1b, ke, yy - 11, i9, yy - 11)
                                    Else
                                        g.DrawLine(pen1b, ke, yy - 11, ke9, yy - 11)
                                    End If
                                End If

                                For n = 0 To daa2.Length - 1
                                    ' Letters in the denominator are italic and raised 3 px; the
                                    ' other cases mirror the wider-denominator branch, shifted by
                                    ' plu + nn.
                                    If (daa2.Substring(n, 1) >= "a" And daa2.Substring(n, 1) <= "z") Then '回答の英語
                                        g.DrawString(daa2.Substring(n, 1), fonttype3, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 12 - 5 + 2)
                                    ElseIf daa2.Substring(n, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 12 + 2)
                                    ElseIf daa2.Substring(n, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 8)
                                        rut = True
                                        g.DrawLine(pen1b, xx + i1 + 15 + plu + nn + 15 * (n + 1), 25 + yy - 9, xx + i1 + 15 + plu + nn + 15 * (n + 1) + 10, 25 + yy - 9)
                                    ElseIf daa2.Substring(n, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 8)
                                        rut = True
                                        g.DrawLine(pen1b, xx + i1 + 15 + plu + nn + 15 * (n + 1), 25 + yy - 9, xx + i1 + 15 + plu + nn + 15 * (n + 1) + 25, 25 + yy - 9)
                                    Else
                                        If rut = False Then
                                            g.DrawString(daa2.Substring(n, 1), fonttype1, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 12)
                                        Else
                                            g.DrawString(daa2.Substring(n, 1), fonttype1, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 8)
                                        End If
                                    End If
                                Next
                                ' Here the bar width comes from the numerator: 14 px per character
                                ' plus 5, lengthened by i10 (6) when a √ is present, and the pen
                                ' advances max + 7 + i10. For two characters without a root, max =
                                ' 33, the bar spans pen + 5 to pen + 40 and the pen moves 40 px.
                                max = daa1.ToString.Length * 14 + 5
                                g.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + max + 7 + i10, 25 + yy - 12)
                                i1 = i1 + max + 7 + 5 + i10 - 5
                                i2 = i2 + (daa1.ToString.Length + 1)

                            End If
                        End If
                    Else
                        ' Any other character is drawn in the body font, and LenB decides whether
                        ' it is one byte in Shift_JIS. One-byte characters take 14 px and one
                        ' column; two-byte ones take 28 px and two columns, except the degree
                        ' sign, which takes 12 px but still counts two.
                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + i1, yy)
                        If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                            i1 += 14
                            i2 += 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                i1 += 12
                            Else
                                i1 += 28
                            End If
                            i2 += 2
                        End If
                    End If
                End If
            End If
            ' Wrap test: a line ends when the column count reaches twice su or the pen passes 27
            ' px per su; with su = 20 that is 40 columns or 540 px. If the next character is a
            ' comma or full stop, it is drawn at the end of this line and removed, so it never
            ' starts the next line. A space is appended first so st keeps its length.
            If i2 >= (su * 2) Or i1 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                keisi = i1
                i2 = 0
                yy = yy + gap
                i1 = 0
            End If
            ' Drops the character just handled; after multi-character markup, this is the closing
            ' marker left at the front.
            st = st.Remove(0, 1)
        Next
        gg.Dispose()
        imgg.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same markup and wrapping rules as gyou2 and draws onto g3. It has
    ''' no "Þ"/"Ý" switch.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i2 As Integer
        Dim i1 As Integer
        Dim gap As Integer
        Dim keis As Integer
        Dim keisi As Integer
        Dim i3, ke, nn, i9, ke9, i10 As Integer
        Dim plu, min, max, maxstx As Integer
        Dim stx2, sttx As String
        Dim daa1, daa2 As String
        Dim am1, am2 As Integer
        Dim minus As Boolean, nm As Integer
        Dim n, x, k As Integer
        ' Scratch tile for tall brackets; each bracket marker clears all of it before drawing.
        Dim imgg As New System.Drawing.Bitmap(50, 100)
        Dim gg As Graphics = Graphics.FromImage(imgg)
        gap = 40
        yy = 12 + yy
        i1 = 0
        i2 = 0

        ' Same pass structure as gyou2: one pass per original character, the front character
        ' consumed on each pass, and padding appended by the markup branches.
        For x = 1 To ((st.Length))
            ' Letters a to z use the italic letter font, 4 px above body text, with 22 px for m
            ' and w and 15 px otherwise.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + i1, yy - 6 + 2)
                If (Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w") Then
                    i1 += 22
                Else
                    i1 += 15 '12ひらがな
                End If
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                keis = st.IndexOf("$")
                daa1 = Microsoft.VisualBasic.Left(st, keis)
                daa2 = ""
                For n = 1 To (daa1.Length + 2)
                    daa2 = daa2 & " "
                Next
                st = st.Remove(0, keis) & daa2
                g3.DrawString(daa1, fnti, Brushes.Black, xx + i1 + 3, yy)
                i1 += daa1.Length * 32
                i2 += daa1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i1 + 3, yy)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + i1 + 3, yy)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The glyph is drawn into the cleared tile, and the tile is stretched to twice its
                ' height so the bracket spans a fraction's two rows.
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgg, xx + i1 + 5, yy - 12, 50, 200)
                i1 += 11 '指数
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgg, xx + i1 + 3, yy - 12, 50, 200)
                i1 += 14 - 5 + 3 '指数
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgg, xx + i1 + 5, yy - 12, 50, 200)
                i1 += 11 '指数
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgg, xx + i1 + 3, yy - 12, 50, 200)
                i1 += 14 - 5 + 3 '指数
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                keis = st.IndexOf("&")
                daa1 = Microsoft.VisualBasic.Left(st, keis)
                daa2 = ""
                For n = 1 To (daa1.Length + 2)
                    daa2 = daa2 & " "
                Next
                st = st.Remove(0, keis) & daa2
                g3.DrawString("√", fnt, Brushes.Black, xx + i1 + 3, yy)
                i1 += 19
                i2 += 1
                sttx = daa1
                For n = 1 To (daa1.Length)
                    ' Inside a radicand here, letters use fntcc and other characters use fnt
                    ' directly instead of the fonttype fonts, so the bold choice from Form51 does
                    ' not reach them.
                    If Microsoft.VisualBasic.Left(sttx, 1) >= "a" And Microsoft.VisualBasic.Left(sttx, x) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(sttx, 1), fntcc, Brushes.Black, xx + i1, yy - 6 + 3)
                        If (Microsoft.VisualBasic.Left(sttx, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w") Then
                            i1 += 18
                        Else
                            i1 += 18 '12ひらがな
                        End If
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sttx, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + i1, yy)
                        i1 += 10
                        i2 += 1
                    ElseIf Microsoft.VisualBasic.Left(sttx, 1) >= "'" And Microsoft.VisualBasic.Left(sttx, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(sttx, 1), fnt, Brushes.Black, xx + i1, yy - 6 + 7)
                        i1 += 15
                        i2 += 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(sttx, 1), fnt, Brushes.Black, xx + i1, yy - 6 + 7)
                        i1 += 23
                        i2 += 1
                    End If
                    sttx = sttx.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + i1 - daa1.Length * 16 + 10, yy + 1, xx + i1 + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                keis = st.IndexOf("@")
                daa1 = Microsoft.VisualBasic.Left(st, keis)
                daa2 = ""
                For n = 1 To (daa1.Length + 2)
                    daa2 = daa2 & " "
                Next
                st = st.Remove(0, keis) & daa2
                g3.DrawString(daa1, fonttype1, Brushes.Black, xx + i1 + 3, yy)
                i1 += daa1.Length * 16
                i2 += daa1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                keis = st.IndexOf("¢")
                daa1 = Microsoft.VisualBasic.Left(st, keis)
                daa2 = ""
                For n = 1 To (daa1.Length + 2)
                    daa2 = daa2 & " "
                Next
                st = st.Remove(0, keis) & daa2
                g3.DrawString(daa1, fonttype1, Brushes.Black, xx + i1 + 3, yy)
                If daa1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                i1 += daa1.Length * 16
                i2 += daa1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + i1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + i1 + 3, yy + 8)
                i1 += 17
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 3, yy)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i1 + 3, yy - 12)
                i1 += 12
                i2 += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                keis = st.IndexOf("/")
                daa1 = Microsoft.VisualBasic.Left(st, keis)
                st = st.Remove(0, (keis + 1)) & "                   　  "
                keis = st.IndexOf("#")
                daa2 = Microsoft.VisualBasic.Left(st, keis)
                st = st.Remove(0, keis) & "                    　 "
                i1 = i1 + 2
                If daa1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + i1, yy)
                    i1 += 15
                    i2 += 1
                ElseIf daa2 = "1" Then
                    g3.DrawString(daa1, fonttype1, Brushes.Black, xx + i1, yy)
                    i1 += daa1.Length * 15
                    i2 += daa1.ToString.Length
                Else
                    If daa1.ToString.Length < daa2.ToString.Length Then
                        plu = (daa2.ToString.Length - daa1.ToString.Length) * 7
                        i3 = xx + i1 + 5
                        i10 = 0 : ke = 0 : ke9 = 0 : nn = 0 : i9 = 0
                        For n = 0 To daa1.Length - 1
                            If daa1.Substring(n, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, i3 + plu, yy - 12)
                                ke = i3 + 15 + 5
                                i3 = i3 + 15 + 2
                                ' In this branch the root's overbar is drawn as soon as the √ is
                                ' met. It starts where the radicand begins and is 15 px per
                                ' numerator character from the √ onward, less 7; for the numerator
                                ' √2 that is 15 × 2 - 7 = 23 px.
                                g3.DrawLine(pen1b, i3 + plu, yy - 11, i3 + plu + 15 * (daa1.Length - n) - 7, yy - 11)
                                i10 = 6
                                nn = 2
                            ElseIf daa1.Substring(n, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, i3 + plu, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, i3 + plu, yy - 4)
                                i3 = i3 + 14
                            ElseIf daa1.Substring(n, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, i3 + plu + 4, yy - 12)
                                i3 = i3 + 10
                            Else
                                If (daa1.Substring(n, 1) >= "a" And daa1.Substring(n, 1) <= "z") Then
                                    g3.DrawString(daa1.Substring(n, 1), fonttype3, Brushes.Black, i3 + plu, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(daa1.Substring(n, 1), fonttype1, Brushes.Black, i3 + plu, yy - 12)
                                End If
                                i3 = i3 + 14
                            End If
                            If i10 = 6 Then
                                If daa1.Substring(n, 1) = "+" Or daa1.Substring(n, 1) = "-" Then
                                    i9 = i3 + 5 - 14 '＋ー　x座標
                                End If
                            End If
                        Next

                        ' Denominators here have no ß/á root handling and no rut shift: letters
                        ' are italic and raised 3 px, and everything else uses the body font on
                        ' the 15 px grid.
                        For n = 0 To daa2.Length - 1
                            If (daa2.Substring(n, 1) >= "a" And daa2.Substring(n, 1) <= "z") Then
                                g3.DrawString(daa2.Substring(n, 1), fonttype3, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(daa2.Substring(n, 1), fonttype1, Brushes.Black, xx + i1 + 5 + 15 * n, 23 + yy - 12)
                            End If
                        Next
                        max = daa2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + max + 13, 25 + yy - 12)
                        i1 = i1 + max + 7 + 5
                        i2 = i2 + (daa2.ToString.Length + 1)
                    Else
                        ' The numerator is at least as long, so the denominator is centred by plu
                        ' plus nn, as in gyou2.
                        plu = (daa1.ToString.Length - daa2.ToString.Length) * 7
                        i3 = xx + i1 + 5
                        i10 = 0 : ke = 0 : ke9 = 0 : nn = 0 : i9 = 0
                        For n = 0 To daa1.Length - 1
                            If daa1.Substring(n, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, i3, yy - 12)
                                ke = i3 + 15 + 5
                                i3 = i3 + 15 + 2
                                i10 = 6
                                nn = 2
                            ElseIf daa1.Substring(n, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, i3, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, i3, yy - 4)
                                i3 = i3 + 14
                            ElseIf daa1.Substring(n, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, i3 + 4, yy - 12)
                                i3 = i3 + 10
                            ElseIf (daa1.Substring(n, 1) >= "a" And daa1.Substring(n, 1) <= "z") Then
                                g3.DrawString(daa1.Substring(n, 1), fonttype3, Brushes.Black, i3, yy - 12 - 5 + 2)
                                i3 = i3 + 14
                            Else
                                g3.DrawString(daa1.Substring(n, 1), fonttype1, Brushes.Black, i3, yy - 12)
                                i3 = i3 + 14
                            End If
                            If i10 = 6 Then
                                If daa1.Substring(n, 1) = "+" Or daa1.Substring(n, 1) = "-" Then
                                    i9 = i3 + 5 - 14 '＋ー　x座標
                                End If
                            End If
                        Next
                        ' The overbar stops at the last + or - after the √ when there is one;
                        ' otherwise it runs to 5 px past the numerator.
                        If i10 = 6 Then
                            ke9 = i3 + 5
                            If ke9 > i9 And i9 > 0 Then
                                g3.DrawLine(pen1b, ke, yy - 11, i9, yy - 11)
                            Else
                                g3.DrawLine(pen1b, ke, yy - 11, ke9, yy - 11)
                            End If
                        End If

                        For n = 0 To daa2.Length - 1
                            If (daa2.Substring(n, 1) >= "a" And daa2.Substring(n, 1) <= "z") Then
                                g3.DrawString(daa2.Substring(n, 1), fonttype3, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(daa2.Substring(n, 1), fonttype1, Brushes.Black, xx + i1 + 5 + plu + nn + 15 * n, 23 + yy - 12)
                            End If
                        Next
                        ' The bar width comes from the numerator, 14 px per character plus 5,
                        ' widened by 6 when a √ is present.
                        max = daa1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + max + 7 + i10, 25 + yy - 12)
                        i1 = i1 + max + 7 + 5 + i10 - 5
                        i2 = i2 + (daa1.ToString.Length + 1)
                    End If
                End If
            Else
                ' Same width rule as gyou2: one Shift_JIS byte means 14 px and one column; two
                ' bytes mean 28 px and two columns, or 12 px for the degree sign.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + i1, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    i1 += 14
                    i2 += 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        i1 += 12
                    Else
                        i1 += 28
                    End If
                    i2 += 2
                End If
            End If
            ' Same wrap and hanging-punctuation rule as gyou2, drawing on g3.
            If i2 >= (su * 2) Or i1 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                keisi = i1
                i2 = 0
                yy = yy + gap
                i1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        gg.Dispose()
        imgg.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet on img. It chooses fonts, copies the problem tables from Form51, and
    ''' draws titles and optional name boxes on both halves. It then draws the six selected problems
    ''' in the layout given by moniti(1): first on the question half, then with answers on the half
    ''' starting at y 1040. mai(1) to mai(6) come from Form51's TextBox3 to TextBox8, so those boxes
    ''' must hold problem numbers; text that cannot convert to Integer fails the assignment.
    ''' </summary>
    Private Sub Form56_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mai(6) As Integer, ran As String = ""
        Dim xx, c As Integer
        Dim y, x, a, b, i, t, r, gyou, su, keisi, nk As Integer
        Dim int, fra, kozu, sitax, taxtakasax, sitax1, sitax2 As Integer
        Dim dd1, dd2 As String
        Dim target As String
        Dim dai1() As String
        Dim kotas() As String
        Dim st, mo1, hyk As String
        Dim yokomax, k, ll As Integer
        Dim am1, am2 As Integer
        Dim enc As Boolean
        Dim ok, daa1, daa2 As String
        Dim keis, pk As Integer
        Dim st1, st2, stx2 As String
        Dim plu, min As Integer

        ' Fonts must be chosen before any gyou2 call, because every drawing branch reads fonttype1
        ' to fonttype4.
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
        ' Copies slots 0 to 100 of each table, overwriting whatever this form held before.
        For i = 0 To 100
            mondai(i) = Form51.mondai(i)
            moniti(i) = Form51.moniti(i)
            monstkota(i) = Form51.monstkota(i)
            monkotas(i) = Form51.monkotas(i)
        Next
        mai(1) = Form51.TextBox3.Text
        mai(2) = Form51.TextBox4.Text
        mai(3) = Form51.TextBox5.Text
        mai(4) = Form51.TextBox6.Text
        mai(5) = Form51.TextBox7.Text
        mai(6) = Form51.TextBox8.Text

        ' White background for the whole sheet, covering both halves.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses a title made from the fixed prefix and TextBox1, placed at x 190;
        ' otherwise TextBox2's text is placed at x 100.
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a labelled name field inside a 550 by 60 box at the top right.
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' xx is the vertical offset of the answer half (1040), and c is the horizontal indent for
        ' answer lines.
        xx = 1040
        c = 70

        ' The answer half repeats the title with a fixed suffix, 1040 px lower.
        If Form51.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form51.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + xx)
        Else
            g.DrawString(Form51.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + xx)
        End If
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + xx)
            g.DrawRectangle(pen1b, 740, 30 + xx, 550, 60)
        End If
        ' Type codes 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Question half for layout 1: mondai(0) is the header at y 90, wrapped at 20, followed by
        ' six numbered problems. Odd i goes in the left column at y 125 × i + 25, and even i at x
        ' 650 and y 125 × i - 100. So problems 1 and 2 share y 150, 3 and 4 y 400, and 5 and 6 y
        ' 650. The labels use full-width digits from StrConv.
        If moniti(1) = 1 Then '4択
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * (i) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(mai(i)), 30)
                Else
                    gyou2(0, 125 * (i) + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(mai(i)), 30)
                End If
            Next
        End If
        ' Answer half for layout 1: each problem is redrawn 1040 px lower with wrap 35. Below it
        ' come up to three answer lines from monstkota at mai(i), mai(i) + 10 and mai(i) + 20,
        ' each prefixed with =, 50 px apart and indented 70 px. A slot that is empty or Nothing is
        ' skipped, because VB compares Nothing as equal to an empty string.
        If moniti(1) = 1 Then '3択
            gyou2(0, 90 + xx, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * (i) + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(mai(i)), 35)
                    If monstkota(mai(i)) <> "" Then gyou2(c + 650, 125 * (i) + (xx) - 100 + 50, "=" & monstkota(mai(i)), 35)
                    If monstkota(mai(i) + 10) <> "" Then gyou2(c + 650, 125 * (i) + (xx) + 50 - 100 + 50, "=" & monstkota(mai(i) + 10), 35)
                    If monstkota(mai(i) + 20) <> "" Then gyou2(c + 650, 125 * (i) + (xx) + 100 - 100 + 50, "=" & monstkota(mai(i) + 20), 35)
                Else
                    gyou2(0, 125 * (i) + 125 + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(mai(i)), 35)
                    If monstkota(mai(i)) <> "" Then gyou2(c, 125 * (i) + 125 + xx - 100 + 50, "=" & monstkota(mai(i)), 35)
                    If monstkota(mai(i) + 10) <> "" Then gyou2(c, 125 * (i) + 125 + (xx) + 50 - 100 + 50, "=" & monstkota(mai(i) + 10), 35)
                    If monstkota(mai(i) + 20) <> "" Then gyou2(c, 125 * (i) + 125 + (xx) + 100 - 100 + 50, "=" & monstkota(mai(i) + 20), 35)
                End If
            Next
        End If
        ' Layout 3 uses the same question half as layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * (i) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(mai(i)), 30)
                Else
                    gyou2(0, 125 * (i) + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(mai(i)), 30)
                End If
            Next
        End If
        ' Answer half for layout 3: c = 300 moves the worked steps into a block right of each
        ' problem, headed by monkotas(mai(i)). monstkota at mai(i) + 40 to mai(i) + 80 fill rows
        ' 30 px apart with growing indents. Three 2 px rules at +40, +100 and +160 separate them,
        ' and the final = answer goes 50 px below the problem.
        If moniti(1) = 3 Then '移項

            c = 300
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * (i) + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & mondai(mai(i)), 35)
                    gyou2(c + 650 + 100, 125 * (i) + (xx) - 100, monkotas(mai(i)), 35)

                    gyou2(c + 650 + 43, 125 * (i) + (xx) - 100 + 30, monstkota(mai(i) + 40), 35)
                    gyou2(c + 650 + 100, 125 * (i) + (xx) - 100 + 60, monstkota(mai(i) + 50), 35)
                    gyou2(c + 650 + 150, 125 * (i) + (xx) - 100 + 90, monstkota(mai(i) + 60), 35)
                    gyou2(c + 650 + 150, 125 * (i) + (xx) - 100 + 120, monstkota(mai(i) + 70), 35)
                    gyou2(c + 650 + 210, 125 * (i) + (xx) - 100 + 150, monstkota(mai(i) + 80), 35)
                    gyou2(c + 650 + 210, 125 * (i) + (xx) - 100 + 180, monstkota(mai(i) + 80), 35)
                    g.DrawLine(pen2b, c + 650 + 100 - 9, 125 * (i) + (xx) - 100 + 40, c + 650 + 300, 125 * (i) + (xx) - 100 + 40)
                    g.DrawLine(pen2b, c + 650 + 100 - 7, 125 * (i) + (xx) - 100 + 100, c + 650 + 300, 125 * (i) + (xx) - 100 + 100)
                    g.DrawLine(pen2b, c + 650 + 100 + 50, 125 * (i) + (xx) - 100 + 160, c + 650 + 300, 125 * (i) + (xx) - 100 + 160)
                    gyou2(720, 125 * (i) + (xx) - 100 + 50, "=" & monkotas(mai(i)), 35)
                Else
                    gyou2(0, 125 * (i) + 125 + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")" & mondai(mai(i)), 35)
                    gyou2(c + 100, 125 * (i) + 125 + (xx) - 100, monkotas(mai(i)), 35)
                    gyou2(c + 43, 125 * (i) + 125 + (xx) - 100 + 30, monstkota(mai(i) + 40), 35)
                    gyou2(c + 100, 125 * (i) + 125 + (xx) - 100 + 60, monstkota(mai(i) + 50), 35)
                    gyou2(c + 150, 125 * (i) + 125 + (xx) - 100 + 90, monstkota(mai(i) + 60), 35)
                    gyou2(c + 150, 125 * (i) + 125 + (xx) - 100 + 120, monstkota(mai(i) + 70), 35)
                    gyou2(c + 210, 125 * (i) + 125 + (xx) - 100 + 150, monstkota(mai(i) + 80), 35)
                    gyou2(c + 210, 125 * (i) + 125 + (xx) - 100 + 180, monstkota(mai(i) + 80), 35)
                    g.DrawLine(pen2b, c + 100 - 9, 125 * (i) + 125 + (xx) - 100 + 40, c + 300, 125 * (i) + 125 + (xx) - 100 + 40)
                    g.DrawLine(pen2b, c + 100 - 9, 125 * (i) + 125 + (xx) - 100 + 100, c + 300, 125 * (i) + 125 + (xx) - 100 + 100)
                    g.DrawLine(pen2b, c + 100 + 50, 125 * (i) + 125 + (xx) - 100 + 160, c + 300, 125 * (i) + 125 + (xx) - 100 + 160)
                    gyou2(70, 125 * (i) + 125 + (xx) - 100 + 50, "=" & monkotas(mai(i)), 35)
                End If
            Next
        End If
        ' Back to the question half for layout 4.
        xx = 0
        ' moniti(10) = 3 lengthens every layout-4 rule by 30 px.
        If moniti(10) = 3 Then
            k = 30
        Else
            k = 0
        End If
        ' Layout 4: each problem text has the form a\b\c and is split at the first two backslashes
        ' into dd1, dd2 and ok. A text with fewer than two backslashes makes IndexOf return -1 and
        ' Substring throw. dd2 is drawn 100 px right of the label and 30 px down, dd1 40 px
        ' further right on the label's row, and ok under dd1. A rule 72 px below the row spans 180
        ' px plus k.
        If moniti(1) = 4 Then '通分
            gyou2(0, 90, mondai(0), 20) '回答用紙
            For i = 1 To 6
                dd1 = ""
                dd2 = ""
                ok = ""
                st = mondai(mai(i))
                keis = st.IndexOf("\")
                dd1 = st.Substring(0, keis) : st = st.Substring(keis + 1)
                keis = st.IndexOf("\")
                dd2 = st.Substring(0, keis) : ok = st.Substring(keis + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * (i) + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(750, 125 * (i) + (xx) - 100 + 30, dd2, 15)
                    gyou2(790, 125 * (i) + (xx) - 100, dd1, 15)
                    gyou2(790, 125 * (i) + (xx) - 100 + 30, ok, 15)
                    g.DrawLine(pen1b, 750, 125 * (i) + (xx) - 100 + 72, 930 + k, 125 * (i) + (xx) - 100 + 72)
                Else
                    gyou2(0, 125 * (i) + 125 + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * (i) + 125 - 100 + (xx) + 30, dd2, 15)
                    gyou2(140, 125 * (i) + 125 - 100 + (xx), dd1, 15)
                    gyou2(140, 125 * (i) + 125 - 100 + (xx) + 30, ok, 15)
                    g.DrawLine(pen1b, 100, 125 * (i) + 125 - 100 + 72, 280 + k, 125 * (i) + 125 - 100 + 72)
                End If
            Next
        End If

        ' The answer half for layout 4 repeats the same placement 1040 px lower and adds
        ' monkotas(mai(i)) 60 px below the row, just above the rule.
        c = 0
        xx = 1040
        If moniti(1) = 4 Then '通分
            For i = 1 To 6
                dd1 = ""
                dd2 = ""
                ok = ""
                st = mondai(mai(i))
                keis = st.IndexOf("\")
                dd1 = st.Substring(0, keis) : st = st.Substring(keis + 1)
                keis = st.IndexOf("\")
                dd2 = st.Substring(0, keis) : ok = st.Substring(keis + 1)

                If i Mod 2 = 0 Then
                    gyou2(650 + c, 125 * (i) + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + c + 100, 125 * (i) + (xx) - 100 + 30, dd2, 15)
                    gyou2(650 + c + 100 + 40, 125 * (i) + (xx) - 100, dd1, 15)
                    gyou2(650 + c + 100 + 40, 125 * (i) + (xx) - 100 + 30, ok, 15)
                    g.DrawLine(pen1b, 650 + c + 100, 125 * (i) + (xx) - 100 + 72, 650 + c + 100 + 180 + k, 125 * (i) + (xx) - 100 + 72)
                    gyou2(650 + c + 100 + 40, 125 * (i) + (xx) - 100 + 60, monkotas(mai(i)), 15) '解
                Else
                    gyou2(0 + c, 125 * (i) + 125 + (xx) - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + c, 125 * (i) + 125 - 100 + (xx) + 30, dd2, 15)
                    gyou2(100 + c + 40, 125 * (i) + 125 - 100 + (xx), dd1, 15)
                    gyou2(100 + c + 40, 125 * (i) + 125 - 100 + (xx) + 30, ok, 15)
                    g.DrawLine(pen1b, 100 + c, 125 * (i) + (xx) + 125 - 100 + 72, 100 + c + 180 + k, 125 * (i) + (xx) + 125 - 100 + 72)
                    gyou2(100 + c + 40, 125 * (i) + (xx) + 125 - 100 + 60, monkotas(mai(i)), 15) '解
                End If
            Next
        End If
        ' Once shown, img is the image that printing and the clipboard copy both use.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then puts PictureBox1's image on the clipboard. The True argument
    ''' keeps the data available after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult =
       MessageBox.Show("クリックボードにコピーしますか？", "",
       MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        '何が選択されたか調べる
        If result = DialogResult.Yes Then
            'PictureBox1の画像をクリップボードにコピーする
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
