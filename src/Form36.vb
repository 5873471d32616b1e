''' <summary>
''' Builds a printable worksheet image. On load it copies item strings and settings from Form31,
''' then lays out a question sheet at the top of the 1310x1940 bitmap img and an answer sheet 1040
''' px lower on the same bitmap, and shows the result in PictureBox1. Item text is drawn through
''' gyou2, which reads single marker characters as fractions, roots, superscripts and stretched
''' brackets, keeping its own x cursor and wrap counter and writing through the shared Graphics g.
''' The fonttype1 to fonttype4 fields must be set in Load before gyou2 or gyou23 run, because both
''' read them. Button1 prints the finished PictureBox image, and clicking the picture copies it to
''' the clipboard.
''' </summary>
Public Class Form36
    ''' <summary>
    ''' Counts bytes under Shift_JIS, so a half-width character gives 1 and a full-width character
    ''' gives 2. gyou2 and gyou23 compare this count with the string length to tell single-byte
    ''' glyphs from double-byte ones. A null argument throws from GetByteCount.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, so sRight("12345", 2) gives "45". A negative iLength
    ''' pushes the start index past the end, and Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
                                  ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            '桁数が足りないので、与えられた文字列をそのまま返す
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, so sLeft("12345", 2) gives "12", or the whole string
    ''' when it is shorter than iLength. A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
                                 ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Private memoryImage As Bitmap
    ''' <summary>
    ''' Public bitmap with its own Graphics, the same 1310x1940 size as the page image img.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Page image for the whole sheet. Load clears it to white, draws the question layout from y 0
    ''' and the answer layout from y 1040 through g, then hands it to PictureBox1. Printing and the
    ''' clipboard copy read it back from the PictureBox.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' The 300x600 target behind the field g3, used by gyou23 and kakko, so their coordinates must
    ''' fall inside 300x600 to show. The locals named g3 in kakko and gyou2 hide this field.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Load copies either the bold set or the regular set into fonttype1 to fonttype4.
    ''' fnti, fnt, fntt, fntc and fntcc are used directly by the drawing methods whatever the bold
    ''' setting is.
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
    ''' pen1b draws fraction bars, root overlines, arcs and the name box. pen2b draws the thick
    ''' rules of the moniti(1) = 3 answer layout.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)

    Private rnd As New Random()
    ''' <summary>
    ''' Item data copied from Form31 in Load for indices 0 to 100. Load indexes monstkota with
    ''' bunsu(i) plus offsets up to 80, so in layout 3 a bunsu value above 20 runs past index 100
    ''' and throws IndexOutOfRangeException.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    ''' <summary>
    ''' Has slots up to 120, but Load fills only 0 to 100. mondai(0) is the heading line drawn above
    ''' the six items; the other entries are picked by the bunsu numbers.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set in Load from Form31.RadioButton1: fonttype1 is the main text font, fonttype2 the small
    ''' digit font, fonttype3 the italic letter font and fonttype4 the title font. They stay Nothing
    ''' until Load runs, and DrawString throws on a Nothing font, so gyou2 and gyou23 cannot run
    ''' earlier.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font
    ''' <summary>
    ''' Draws a "{" on a fresh 30x60 white tile and stretches it to width 30 and height bai at
    ''' (xx-10, yy-13), so bai sets how tall the brace becomes; bai = 120 doubles the tile height.
    ''' The local g3 hides the field, which is why the target is written Me.g3, the field over img3.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As Bitmap = New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        Me.g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as kakko, but onto the page image through g, so it appears in
    ''' PictureBox1 and in print.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As Bitmap = New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim p, i, j, hh, hh1, q, h, lp, y, w, w1, w2, lx_ren, sx1, sx2, c, b As Integer
        Dim kasu, kasu2, kasu5, kasu6 As String
        ' Local 50x100 tile for the stretched brackets. It hides the field img3 and g3 and is
        ' disposed at the end of the call.
        Dim img3 As Bitmap = New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        ' Þ sets fltst and Ý clears it, and ß or á in a denominator also set it. While it is True,
        ' plain denominator characters are drawn 4 px lower (offset yy-8 instead of yy-12). The
        ' value carries over to later fractions within the same call.
        Dim fltst As Boolean = False
        b = 40
        ' The 12 px shift means numerators and raised exponents drawn at yy-12 start exactly at
        ' the caller's yy.
        yy = 12 + yy
        ' p is the pixel offset from xx, and q is the line width in half-width units. Both return
        ' to 0 on every wrap.
        p = 0
        q = 0
        For i = 1 To st.Length
            Select Case Microsoft.VisualBasic.Left(st, 1)
                ' Þ and Ý draw nothing and advance neither p nor q, but they still use up one
                ' pass.
                Case "Þ"
                    fltst = True
                Case "Ý"
                    fltst = False

                ' Lower-case Latin letters use fonttype3, which is italic in both font sets. m and
                ' w advance 22 px and the other letters 15 px, each counting one unit of q.
                Case "a" To "z"
                    If Microsoft.VisualBasic.Left(st, i) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + p, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            p = p + 22
                        Else
                            p = p + 15
                        End If
                        q = q + 1
                    End If
                ' $...$ draws its body as one string in fnti. For "$ab$c", the leading $ is cut
                ' and three spaces are added; h = 2 gives kasu6 = "ab"; the body is cut and four
                ' spaces (length + 2) are appended, leaving "$c" plus padding. The removal at the
                ' end of the pass then takes the closing $. Without a closing $, IndexOf returns
                ' -1 and Left throws.
                Case "$"
                    st = st.Remove(0, 1) + "   "
                    h = st.IndexOf("$")
                    kasu6 = Microsoft.VisualBasic.Left(st, h)
                    kasu5 = ""
                    For c = 1 To kasu6.Length + 2
                        kasu5 += " "
                    Next
                    st = st.Remove(0, h) + kasu5
                    g.DrawString(kasu6, fnti, Brushes.Black, xx + p + 3, yy)
                    ' The body advances 32 px per character, wider than plain text, and adds its
                    ' character count to q.
                    p = p + kasu6.Length * 32
                    q = q + kasu6.Length
                ' Ò, Ó, ~ and ¡ draw a fixed digit in the small fonttype2. Ò and Ó draw 2 and 3
                ' raised 12 px; ~ and ¡ draw 3 and 4 on the line. Each advances 12 px.
                Case "Ò"
                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                    p = p + 12
                    q = q + 1
                Case "Ó"
                    g.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                    p = p + 12
                    q = q + 1
                Case "~"
                    g.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy)
                    p = p + 12
                    q = q + 1
                Case "¡"
                    g.DrawString("4", fonttype2, Brushes.Black, xx + p + 3, yy)
                    p = p + 12
                    q = q + 1
                ' Í, Ì, Ú and Ù draw (, ), { or } on the tile and paint it onto g stretched from
                ' 50x100 to 50x200. This doubles the glyph height, so the bracket spans a stacked
                ' fraction. Only the top 50x35 of the tile is filled white, and that part lands as
                ' an opaque 50x70 patch over whatever lies beneath.
                Case "Í"
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img3, xx + p + 5, yy - 12, 50, 200)
                    p = p + 11
                    q = q + 1

                Case "Ì"
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img3, xx + p + 3, yy - 12, 50, 200)
                    ' Closing brackets advance 12 px (14 - 5 + 3), one more than the 11 px of the
                    ' opening ones.
                    p = p + 14 - 5 + 3
                    q = q + 1
                Case "Ú"
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img3, xx + p + 5, yy - 12, 50, 200)
                    p = p + 11
                    q = q + 1
                Case "Ù"
                    g3.FillRectangle(Brushes.White, 0, 0, 50, 35)
                    g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img3, xx + p + 3, yy - 12, 50, 200)
                    p = p + 14 - 5 + 3
                    q = q + 1


                ' &...& draws a square root: a √ in fnt, then each body character with its own
                ' advance, then an overline. The body is cut out with the same remove-and-pad
                ' steps as $...$.
                Case "&"
                    st = st.Remove(0, 1) + "   "
                    h = st.IndexOf("&")
                    kasu6 = Microsoft.VisualBasic.Left(st, h)
                    kasu5 = ""
                    For c = 1 To kasu6.Length + 2
                        kasu5 += " "
                    Next
                    st = st.Remove(0, h) + kasu5
                    ' The radical takes 19 px and one unit of q before the radicand starts.
                    g.DrawString("√", fnt, Brushes.Black, xx + p + 3, yy)
                    p = p + 19
                    q = q + 1
                    kasu = kasu6
                    For sx1 = 1 To kasu6.Length
                        ' Inside the root, letters advance 18 px, ^ draws a small 2 and advances
                        ' 10 px, characters from the apostrophe through 9 (the digits and marks
                        ' such as ( ) + - /) advance 15 px, and anything else advances 23 px.
                        If Microsoft.VisualBasic.Left(kasu, 1) >= "a" And Microsoft.VisualBasic.Left(kasu, i) < "{" Then
                            g.DrawString(Microsoft.VisualBasic.Left(kasu, 1), fonttype3, Brushes.Black, xx + p, yy - 6 + 3)
                            If Microsoft.VisualBasic.Left(kasu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                p = p + 18
                            Else
                                p = p + 18
                            End If
                            q = q + 1
                        ElseIf Microsoft.VisualBasic.Left(kasu, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + p, yy)
                            p = p + 10
                            q = q + 1
                        ElseIf Microsoft.VisualBasic.Left(kasu, 1) >= "'" And Microsoft.VisualBasic.Left(kasu, 1) < ":" Then
                            g.DrawString(Microsoft.VisualBasic.Left(kasu, 1), fonttype1, Brushes.Black, xx + p, yy - 6 + 7)
                            p = p + 15
                            q = q + 1
                        Else
                            g.DrawString(Microsoft.VisualBasic.Left(kasu, 1), fonttype1, Brushes.Black, xx + p, yy - 6 + 7)
                            p = p + 23
                            q = q + 1
                        End If
                        kasu = kasu.Remove(0, 1)
                    Next
                    ' The overline ends 5 px past the final x and starts 16 px per body character
                    ' back from there, plus 10. For body "2", the root and digit take 19 + 15 px,
                    ' and the line runs from 6 px before to 5 px after the final x, at yy + 1.
                    g.DrawLine(pen1b, xx + p - kasu6.Length * 16 + 10, yy + 1, xx + p + 5, yy + 1)
                ' @...@ draws its body as plain text in fonttype1, advancing 16 px per character.
                Case "@"
                    st = st.Remove(0, 1) + "   "
                    h = st.IndexOf("@")
                    kasu6 = Microsoft.VisualBasic.Left(st, h)
                    kasu5 = ""
                    For c = 1 To kasu6.Length + 2
                        kasu5 += " "
                    Next
                    st = st.Remove(0, h) + kasu5
                    g.DrawString(kasu6, fonttype1, Brushes.Black, xx + p + 3, yy)
                    p = p + kasu6.Length * 16
                    q = q + kasu6.Length
                ' ¢...¢ draws its body with an arc above it. The arc sweeps from 185 to 355
                ' degrees, the upper half of a 10 px high ellipse, and is 24 px wide for a
                ' 2-character body and 36 px for any other length.
                Case "¢"
                    st = st.Remove(0, 1) + "   "
                    h = st.IndexOf("¢")
                    kasu6 = Microsoft.VisualBasic.Left(st, h)
                    kasu5 = ""
                    For c = 1 To kasu6.Length + 2
                        kasu5 += " "
                    Next
                    st = st.Remove(0, h) + kasu5
                    g.DrawString(kasu6, fonttype1, Brushes.Black, xx + p + 3, yy)
                    If kasu6.Length = 2 Then
                        g.DrawArc(pen1b, xx + p + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + p + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    p = p + kasu6.Length * 16
                    q = q + kasu6.Length
                ' Æ stacks + over -, 10 px apart, as one glyph 17 px wide.
                Case "Æ"
                    g.DrawString("+", fonttype1, Brushes.Black, xx + p + 3, yy - 2)
                    g.DrawString("-", fonttype1, Brushes.Black, xx + p + 3, yy + 8)
                    p = p + 17
                    q = q + 1

                ' ^ outside a fraction draws a small 2 on the line, not raised like Ò.
                Case "^"
                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy)
                    p = p + 12
                    q = q + 1
                Case "Ò"
                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                    p = p + 12
                    q = q + 1
                Case "Ó"
                    g.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                    p = p + 12
                    q = q + 1
                ' #numerator/denominator# draws a fraction. The numerator is the text before the
                ' first /, the denominator runs up to the next #, and the end-of-pass removal
                ' takes the closing #. The long padding keeps enough characters after both cuts
                ' for the remaining passes. A missing / or # makes IndexOf return -1 and Left
                ' throw.
                Case "#"
                    st = st.Remove(0, 1) + "  "
                    h = st.IndexOf("/")
                    kasu = Microsoft.VisualBasic.Left(st, h)
                    st = st.Remove(0, h + 1) + "                   　  "
                    h = st.IndexOf("#")
                    kasu2 = Microsoft.VisualBasic.Left(st, h)
                    st = st.Remove(0, h) + "                    　 "
                    ' Two extra pixels separate the fraction from the glyph before it.
                    p = p + 2

                    ' A numerator of "0" prints just 0, and a denominator of "1" prints the
                    ' numerator inline. So #0/5# and #7/1# show as 0 and 7 with no bar.
                    If kasu = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + p, yy)
                        p = p + 15
                        q = q + 1
                    ElseIf kasu2 = "1" Then
                        g.DrawString(kasu, fonttype1, Brushes.Black, xx + p, yy)
                        p = p + kasu.Length * 15
                        q = q + kasu.ToString.Length
                    Else
                        ' Stacked case with the shorter numerator. sx1 = 7 px per missing
                        ' character centres it over the denominator; for #1/123#, sx1 = 14. The
                        ' numerator sits at yy-12, the denominator at yy+11 and the bar at yy+13.
                        If kasu.ToString.Length < kasu2.ToString.Length Then
                            sx1 = (kasu2.ToString.Length - kasu.ToString.Length) * 7
                            sx2 = xx + p + 5
                            lp = 0
                            lx_ren = 0
                            hh = 0
                            hh1 = 0
                            w = 0
                            For j = 0 To kasu.Length - 1
                                ' A √ in the numerator records where the radicand starts (w2) and
                                ' how many characters run from the √ to the end (w1). That count
                                ' sizes the overline drawn after the loop at 15 px per character
                                ' minus 7; for "√3" it is 23 px.
                                If kasu.Substring(j, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, sx2 + sx1, yy - 12)
                                    lx_ren = sx2 + 15 + 5
                                    sx2 = sx2 + 15 + 2
                                    lp = 6
                                    hh1 = 2
                                    w2 = sx2
                                    w1 = kasu.Length - kasu.IndexOf("√")
                                ElseIf kasu.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, sx2 + sx1, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, sx2 + sx1, yy - 4)
                                    sx2 = sx2 + 14
                                ElseIf kasu.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, sx2 + sx1 + 4, yy - 12)
                                    sx2 = sx2 + 10
                                Else
                                    If kasu.Substring(j, 1) >= "a" And kasu.Substring(j, 1) <= "z" Then
                                        g.DrawString(kasu.Substring(j, 1), fonttype3, Brushes.Black, sx2 + sx1, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(kasu.Substring(j, 1), fonttype1, Brushes.Black, sx2 + sx1, yy - 12)
                                    End If
                                    sx2 = sx2 + 14
                                End If
                                If lp = 6 Then
                                    If kasu.Substring(j, 1) = "+" Or kasu.Substring(j, 1) = "-" Then
                                        w = sx2 + 5 - 14
                                    End If
                                End If
                            Next
                            If kasu.IndexOf("√") >= 0 Then
                                ' Drawn only when the numerator contains a √. The line sits at
                                ' yy-11, just above the numerator glyphs, and moves right by sx1
                                ' with the centred numerator.
                                g.DrawLine(pen1b, w2 + sx1, yy - 11, w2 + sx1 + 15 * w1 - 7, yy - 11)
                            End If
                            ' Denominator characters sit at a fixed 15 px pitch from xx+p+5. ß and
                            ' á draw a √ with an overline 10 or 25 px long, starting one slot to
                            ' the right.
                            For j = 0 To kasu2.Length - 1
                                If kasu2.Substring(j, 1) >= "a" And kasu2.Substring(j, 1) <= "z" Then
                                    g.DrawString(kasu2.Substring(j, 1), fonttype3, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                ElseIf kasu2.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 12 + 2)
                                ElseIf kasu2.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 8)
                                    ' Setting fltst here lasts for the rest of the call. Later
                                    ' fractions' plain denominator characters also drop 4 px until
                                    ' a Ý clears it.
                                    fltst = True
                                    g.DrawLine(pen1b, xx + p + 15 + 15 * (j + 1), 25 + yy - 9, xx + p + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                                ElseIf kasu2.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 8)
                                    fltst = True
                                    g.DrawLine(pen1b, xx + p + 15 + 15 * (j + 1), 25 + yy - 9, xx + p + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                                Else
                                    If fltst = False Then
                                        g.DrawString(kasu2.Substring(j, 1), fonttype1, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 12)
                                    Else
                                        g.DrawString(kasu2.Substring(j, 1), fonttype1, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Bar width follows the denominator: y = 13 px per character + 5. The
                            ' bar runs from 5 px to y + 13 px past p, then p moves by y + 12. For
                            ' a 3-character denominator y = 44, so the bar spans 52 px, p advances
                            ' 56 and q grows by 4.
                            y = kasu2.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + y + 13, 25 + yy - 12)
                            p = p + y + 7 + 5
                            q = q + kasu2.ToString.Length + 1
                        Else
                            ' Numerator at least as long as the denominator: the denominator is
                            ' centred instead, shifted by sx1 and by hh1 = 2 when the numerator
                            ' has a root. Here the root overline is sized from lx_ren, w and hh.
                            sx1 = (kasu.ToString.Length - kasu2.ToString.Length) * 7

                            sx2 = xx + p + 5
                            lp = 0
                            lx_ren = 0
                            hh = 0
                            hh1 = 0
                            w = 0
                            For j = 0 To kasu.Length - 1
                                If kasu.Substring(j, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, sx2, yy - 12)
                                    ' lx_ren marks where the overline begins, 20 px past the
                                    ' radical's left edge. lp = 6 later widens the fraction bar
                                    ' and the advance.
                                    lx_ren = sx2 + 15 + 5
                                    sx2 = sx2 + 15 + 2
                                    lp = 6
                                    hh1 = 2
                                ElseIf kasu.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, sx2, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, sx2, yy - 4)
                                    sx2 = sx2 + 14
                                ElseIf kasu.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, sx2 + 4, yy - 12)
                                    sx2 = sx2 + 10
                                Else
                                    If kasu.Substring(j, 1) >= "a" And kasu.Substring(j, 1) <= "z" Then
                                        g.DrawString(kasu.Substring(j, 1), fonttype3, Brushes.Black, sx2, yy - 12 - 5)
                                    Else
                                        g.DrawString(kasu.Substring(j, 1), fonttype1, Brushes.Black, sx2, yy - 12)
                                    End If
                                    sx2 = sx2 + 14
                                End If
                                ' After a √, each + or - sets w to 5 px past its left edge, so the
                                ' overline can stop before a term that follows the root.
                                If lp = 6 Then
                                    If kasu.Substring(j, 1) = "+" Or kasu.Substring(j, 1) = "-" Then
                                        w = sx2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' hh is 5 px past the end of the numerator, and w takes its place when
                            ' a + or - followed the root. For #√2+1/x# starting at S: lx_ren =
                            ' S+20, the 2 leaves sx2 = S+31, the + sets w = S+36, the 1 ends at
                            ' S+59 and hh = S+64. The line therefore spans S+20 to S+36, over the
                            ' 2 only.
                            If lp = 6 Then
                                hh = sx2 + 5
                                If hh > w And w > 0 Then
                                    g.DrawLine(pen1b, lx_ren, yy - 11, w, yy - 11)
                                Else
                                    g.DrawLine(pen1b, lx_ren, yy - 11, hh, yy - 11)
                                End If
                            End If
                            For j = 0 To kasu2.Length - 1
                                If kasu2.Substring(j, 1) >= "a" And kasu2.Substring(j, 1) <= "z" Then
                                    g.DrawString(kasu2.Substring(j, 1), fonttype3, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 12 - 5 + 2)
                                ElseIf kasu2.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 12 + 2)
                                ElseIf kasu2.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 8)
                                    fltst = True
                                    g.DrawLine(pen1b, xx + p + 15 + sx1 + hh1 + 15 * (j + 1), 25 + yy - 9, xx + p + 15 + sx1 + hh1 + 15 * (j + 1) + 10, 25 + yy - 9)
                                ElseIf kasu2.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 8)
                                    fltst = True
                                    g.DrawLine(pen1b, xx + p + 15 + sx1 + hh1 + 15 * (j + 1), 25 + yy - 9, xx + p + 15 + sx1 + hh1 + 15 * (j + 1) + 25, 25 + yy - 9)
                                Else
                                    If fltst = False Then
                                        g.DrawString(kasu2.Substring(j, 1), fonttype1, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 12)
                                    Else
                                        g.DrawString(kasu2.Substring(j, 1), fonttype1, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Bar width follows the numerator at 14 px per character + 5, plus lp
                            ' = 6 when a root is present. For #√2+1/x#, y = 61, the bar runs from
                            ' p+5 to p+74 and p advances 74.
                            y = kasu.ToString.Length * 14 + 5
                            g.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + y + 7 + lp, 25 + yy - 12)
                            p = p + y + 7 + 5 + lp - 5
                            q = q + kasu.ToString.Length + 1
                        End If
                    End If
                ' Any other character is drawn as is in fonttype1. A single-byte character (its
                ' Shift_JIS byte count equals its length) advances 14 px and counts 1 in q. A
                ' double-byte one advances 28 px and counts 2, except ° which advances 12.
                ' Trailing padding spaces land here too and move p by 14 each.
                Case Else
                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + p, yy)

                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                        p = p + 14
                        q = q + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                            p = p + 12
                        Else
                            p = p + 28
                        End If
                        q = q + 2
                    End If
            End Select

            ' Wrap test after every pass. If the character after the current one is 。, ，, "," or
            ' ｡, it is drawn at the end of this line, and both it and the current character are
            ' dropped, with one space appended to keep the pass count. That mark therefore stays
            ' on the line it follows.
            If q >= su * 2 Or p > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + p, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hh = p
                q = 0

                ' On a new line, yy drops by b (40 px) and p returns to the left edge xx.
                yy = yy + b
                p = 0
            End If
            ' Removing the handled character moves the loop forward. Body markers leave their
            ' closing marker in front, so this removal takes it.
            st = st.Remove(0, 1)
        Next
        ' Only the local tile is released; g and img belong to the form and remain in use.
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup rules as gyou2, written as an If chain, with the local tile img4 for brackets.
    ''' Its glyphs go to g3, the 300x600 img3 field.
    ''' Denominators here have no ß, á or fltst handling.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' The variables mirror gyou2, but output goes to g3, so xx and yy are measured inside the
        ' 300x600 img3, and anything past its edges is clipped.
        Dim p, i, j, hh, hh1, q, h, lp, y, w, w1, w2, lx_ren, sx1, sx2, c, b As Integer
        Dim kasu, kasu2, kasu5, kasu6 As String
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        b = 40
        yy = 12 + yy
        p = 0
        q = 0
        For i = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + p, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    p = p + 22
                Else
                    p = p + 15
                End If
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("$")
                kasu6 = Microsoft.VisualBasic.Left(st, h)
                kasu5 = ""
                For c = 1 To kasu6.Length + 2
                    kasu5 += " "
                Next
                st = st.Remove(0, h) + kasu5
                g3.DrawString(kasu6, fnti, Brushes.Black, xx + p + 3, yy)
                p = p + kasu6.Length * 32
                q = q + kasu6.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                q = q + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy)
                p = p + 12
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + p + 3, yy)
                p = p + 12
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The tile is filled white over its full 50x100 here. After the 2x vertical
                ' stretch, the whole 50x200 area on g3 becomes opaque white around the bracket.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + p + 5, yy - 12, 50, 200)
                p = p + 11
                q = q + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + p + 3, yy - 12, 50, 200)
                p = p + 14 - 5 + 3
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + p + 5, yy - 12, 50, 200)
                p = p + 11
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + p + 3, yy - 12, 50, 200)
                p = p + 14 - 5 + 3
                q = q + 1


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("&")
                kasu6 = Microsoft.VisualBasic.Left(st, h)
                kasu5 = ""
                For c = 1 To kasu6.Length + 2
                    kasu5 += " "
                Next
                st = st.Remove(0, h) + kasu5
                g3.DrawString("√", fnt, Brushes.Black, xx + p + 3, yy)
                p = p + 19
                q = q + 1
                kasu = kasu6
                For sx1 = 1 To kasu6.Length
                    ' Root bodies here use fntcc for letters and fnt for other characters. These
                    ' are fixed fonts, so the bold choice made in Load does not reach them.
                    If Microsoft.VisualBasic.Left(kasu, 1) >= "a" And Microsoft.VisualBasic.Left(kasu, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(kasu, 1), fntcc, Brushes.Black, xx + p, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(kasu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            p = p + 18
                        Else
                            p = p + 18
                        End If
                        q = q + 1
                    ElseIf Microsoft.VisualBasic.Left(kasu, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + p, yy)
                        p = p + 10
                        q = q + 1
                    ElseIf Microsoft.VisualBasic.Left(kasu, 1) >= "'" And Microsoft.VisualBasic.Left(kasu, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(kasu, 1), fnt, Brushes.Black, xx + p, yy - 6 + 7)
                        p = p + 15
                        q = q + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(kasu, 1), fnt, Brushes.Black, xx + p, yy - 6 + 7)
                        p = p + 23
                        q = q + 1
                    End If
                    kasu = kasu.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + p - kasu6.Length * 16 + 10, yy + 1, xx + p + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("@")
                kasu6 = Microsoft.VisualBasic.Left(st, h)
                kasu5 = ""
                For c = 1 To kasu6.Length + 2
                    kasu5 += " "
                Next
                st = st.Remove(0, h) + kasu5
                g3.DrawString(kasu6, fonttype1, Brushes.Black, xx + p + 3, yy)
                p = p + kasu6.Length * 16
                q = q + kasu6.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("¢")
                kasu6 = Microsoft.VisualBasic.Left(st, h)
                kasu5 = ""
                For c = 1 To kasu6.Length + 2
                    kasu5 += " "
                Next
                st = st.Remove(0, h) + kasu5
                g3.DrawString(kasu6, fonttype1, Brushes.Black, xx + p + 3, yy)
                If kasu6.Length = 2 Then
                    g3.DrawArc(pen1b, xx + p + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + p + 8, yy - 2, 36, 10, 185, 170)
                End If
                p = p + kasu6.Length * 16
                q = q + kasu6.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + p + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + p + 3, yy + 8)
                p = p + 17
                q = q + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy)
                p = p + 12
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                q = q + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                h = st.IndexOf("/")
                kasu = Microsoft.VisualBasic.Left(st, h)
                st = st.Remove(0, h + 1) + "                   　  "
                h = st.IndexOf("#")
                kasu2 = Microsoft.VisualBasic.Left(st, h)
                st = st.Remove(0, h) + "                    　 "
                p = p + 2

                If kasu = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + p, yy)
                    p = p + 15
                    q = q + 1
                ElseIf kasu2 = "1" Then
                    g3.DrawString(kasu, fonttype1, Brushes.Black, xx + p, yy)
                    p = p + kasu.Length * 15
                    q = q + kasu.ToString.Length
                Else
                    If kasu.ToString.Length < kasu2.ToString.Length Then
                        sx1 = (kasu2.ToString.Length - kasu.ToString.Length) * 7
                        sx2 = xx + p + 5
                        lp = 0
                        lx_ren = 0
                        hh = 0
                        hh1 = 0
                        w = 0
                        For j = 0 To kasu.Length - 1
                            If kasu.Substring(j, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, sx2 + sx1, yy - 12)
                                lx_ren = sx2 + 15 + 5
                                sx2 = sx2 + 15 + 2
                                lp = 6
                                hh1 = 2
                                w2 = sx2
                                w1 = kasu.Length - kasu.IndexOf("√")
                            ElseIf kasu.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, sx2 + sx1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sx2 + sx1, yy - 4)
                                sx2 = sx2 + 14
                            ElseIf kasu.Substring(j, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, sx2 + sx1 + 4, yy - 12)
                                sx2 = sx2 + 10
                            Else
                                If kasu.Substring(j, 1) >= "a" And kasu.Substring(j, 1) <= "z" Then
                                    g3.DrawString(kasu.Substring(j, 1), fonttype3, Brushes.Black, sx2 + sx1, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(kasu.Substring(j, 1), fonttype1, Brushes.Black, sx2 + sx1, yy - 12)
                                End If
                                sx2 = sx2 + 14
                            End If
                            If lp = 6 Then
                                If kasu.Substring(j, 1) = "+" Or kasu.Substring(j, 1) = "-" Then
                                    w = sx2 + 5 - 14
                                End If
                            End If
                        Next
                        If kasu.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, w2 + sx1, yy - 11, w2 + sx1 + 15 * w1 - 7, yy - 11)
                        End If
                        For j = 0 To kasu2.Length - 1
                            If kasu2.Substring(j, 1) >= "a" And kasu2.Substring(j, 1) <= "z" Then
                                g3.DrawString(kasu2.Substring(j, 1), fonttype3, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(kasu2.Substring(j, 1), fonttype1, Brushes.Black, xx + p + 5 + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        y = kasu2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + y + 13, 25 + yy - 12)
                        p = p + y + 7 + 5
                        q = q + kasu2.ToString.Length + 1
                    Else
                        sx1 = (kasu.ToString.Length - kasu2.ToString.Length) * 7

                        sx2 = xx + p + 5
                        lp = 0
                        lx_ren = 0
                        hh = 0
                        hh1 = 0
                        w = 0
                        For j = 0 To kasu.Length - 1
                            If kasu.Substring(j, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, sx2, yy - 12)
                                lx_ren = sx2 + 15 + 5
                                sx2 = sx2 + 15 + 2
                                lp = 6
                                hh1 = 2
                            ElseIf kasu.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, sx2, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sx2, yy - 4)
                                sx2 = sx2 + 14
                            ElseIf kasu.Substring(j, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, sx2 + 4, yy - 12)
                                sx2 = sx2 + 10
                            Else
                                If kasu.Substring(j, 1) >= "a" And kasu.Substring(j, 1) <= "z" Then
                                    g3.DrawString(kasu.Substring(j, 1), fonttype3, Brushes.Black, sx2, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(kasu.Substring(j, 1), fonttype1, Brushes.Black, sx2, yy - 12)
                                End If
                                sx2 = sx2 + 14
                            End If
                            If lp = 6 Then
                                If kasu.Substring(j, 1) = "+" Or kasu.Substring(j, 1) = "-" Then
                                    w = sx2 + 5 - 14
                                End If
                            End If
                        Next
                        If lp = 6 Then
                            hh = sx2 + 5
                            If hh > w And w > 0 Then
                                g3.DrawLine(pen1b, lx_ren, yy - 11, w, yy - 11)
                            Else
                                g3.DrawLine(pen1b, lx_ren, yy - 11, hh, yy - 11)
                            End If
                        End If
                        For j = 0 To kasu2.Length - 1
                            If kasu2.Substring(j, 1) >= "a" And kasu2.Substring(j, 1) <= "z" Then
                                g3.DrawString(kasu2.Substring(j, 1), fonttype3, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(kasu2.Substring(j, 1), fonttype1, Brushes.Black, xx + p + 5 + sx1 + hh1 + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        y = kasu.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + y + 7 + lp, 25 + yy - 12)
                        p = p + y + 7 + 5 + lp - 5
                        q = q + kasu.ToString.Length + 1
                    End If
                End If
            Else
                ' Þ, Ý and every character without a branch, including padding spaces, are drawn
                ' here in fonttype1 with the same byte-width advances as gyou2.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + p, yy)

                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    p = p + 14
                    q = q + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        p = p + 12
                    Else
                        p = p + 28
                    End If
                    q = q + 2
                End If
            End If
            ' The line break and the punctuation carry-over follow the same limits as in gyou2,
            ' but draw on g3.
            If q >= su * 2 Or p > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + p, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hh = p
                q = 0

                yy = yy + b
                p = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the local tile is released; g3 and img3 are form fields that stay alive.
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Prints the sheet through one PrintDocument shared by a print dialog and a page setup dialog.
    ''' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side. EnableMetric
    ''' lets the setup dialog show and convert them in millimetres.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim dlg As New PrintDialog
        dlg.Document = pd
        Dim dss As New PageSetupDialog
        dss.Document = pd
        dss.EnableMetric = True
        dss.PageSettings.Margins.Top = 150
        dss.PageSettings.Margins.Bottom = 150
        dss.PageSettings.Margins.Right = 150
        dss.PageSettings.Margins.Left = 150

        ' The setup dialog opens only after the print dialog is accepted, and cancelling either
        ' one skips printing.
        If dlg.ShowDialog = DialogResult.OK Then
            If dss.ShowDialog = DialogResult.OK Then
                pd.Print()
            End If
        End If
        ' Disposed whether or not printing happened. Print runs synchronously, so pd_PrintPage has
        ' already finished here.
        dss.Dispose()
        dlg.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Prints a single page: the PictureBox image is scaled into the margin rectangle, which
    ''' stretches it to that rectangle's shape. It reads PictureBox1.Image, so it relies on Load
    ''' having set it.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object,
ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' MarginBounds reflects the 150 margins from Button1_Click unless they were changed in the
        ' setup dialog.
        Dim rct As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rct)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Builds the sheet in a fixed order. Fonts come first because gyou2 reads fonttype1 to
    ''' fonttype4; item arrays and bunsu are copied from Form31 next; only then is the page cleared
    ''' and drawn. PictureBox1 receives img at the very end.
    ''' </summary>
    Private Sub Form36_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a, i As Integer
        Dim bunsu(6) As Integer

        ' RadioButton1 selects the bold font set; otherwise the regular set is used.
        If Form31.RadioButton1.Checked = True Then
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
        ' Copies indices 0 to 100 of Form31's arrays; mondai(101) to mondai(120) stay Nothing.
        For i = 0 To 100
            mondai(i) = Form31.mondai(i)
            moniti(i) = Form31.moniti(i)
            monstkota(i) = Form31.monstkota(i)
            monkotas(i) = Form31.monkotas(i)
        Next
        ' The TextBox text converts implicitly to Integer, so an empty or non-numeric box throws
        ' InvalidCastException before anything is drawn. These six numbers choose the mondai,
        ' monkotas and monstkota entries for the six items; bunsu(0) is not read.
        bunsu(1) = Form31.TextBox3.Text
        bunsu(2) = Form31.TextBox4.Text
        bunsu(3) = Form31.TextBox5.Text
        bunsu(4) = Form31.TextBox6.Text
        bunsu(5) = Form31.TextBox7.Text
        bunsu(6) = Form31.TextBox8.Text

        ' The white fill resets the whole page. The title and name box are drawn twice, once at y
        ' 0 for the questions and once a = 1040 px lower for the answers.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40 checked, the title is a fixed prefix plus TextBox1 at x 190;
        ' otherwise it is TextBox2 alone at x 100. The answer copy adds a fixed suffix.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)

        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a fixed label and a 550x60 box at the top right of the sheet.
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If
        Dim c As Integer
        Dim asd, dsa, mondas As String
        a = 1040
        c = 70
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form31.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + a)

        Else
            g.DrawString(Form31.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)

        End If
        ' Values 2 and 22 become 1, so these three choices share the layout below. Only this
        ' form's copy of moniti changes.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Layout 1 questions: mondai(0) heads the sheet at y 90 with su 20, then items fill two
        ' columns, odd i at x 0 and even i at x 650. Odd items use y = 125*i + 25 and even items
        ' 125*i - 100, so pairs share a row: items 1 and 2 at y 150, 3 and 4 at 400, 5 and 6 at
        ' 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    ' StrConv to Wide makes the item number a full-width digit, which gyou2 counts
                    ' as 2 units and 28 px.
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(bunsu(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(bunsu(i)), 30)
                End If
            Next
        End If
        ' Layout 1 answers repeat the items 1040 px lower with su 35. Up to three lines of "="
        ' plus monstkota at bunsu(i), +10 and +20 follow, indented c = 70 px and 50 px apart;
        ' empty entries are skipped. For item 1 these lines land at y 1240, 1290 and 1340.
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(bunsu(i)), 35)
                    If monstkota(bunsu(i)) <> "" Then
                        gyou2(c + 650, 125 * i + a - 100 + 50, "=" + monstkota(bunsu(i)), 35)
                    End If
                    If monstkota(bunsu(i) + 10) <> "" Then
                        gyou2(c + 650, 125 * i + a + 50 - 100 + 50, "=" + monstkota(bunsu(i) + 10), 35)
                    End If
                    If monstkota(bunsu(i) + 20) <> "" Then
                        gyou2(c + 650, 125 * i + a + 100 - 100 + 50, "=" + monstkota(bunsu(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(bunsu(i)), 35)
                    If monstkota(bunsu(i)) <> "" Then
                        gyou2(c, 125 * i + 125 + a - 100 + 50, "=" + monstkota(bunsu(i)), 35)
                    End If
                    If monstkota(bunsu(i) + 10) <> "" Then
                        gyou2(c, 125 * i + 125 + a + 50 - 100 + 50, "=" + monstkota(bunsu(i) + 10), 35)
                    End If
                    If monstkota(bunsu(i) + 20) <> "" Then
                        gyou2(c, 125 * i + 125 + a + 100 - 100 + 50, "=" + monstkota(bunsu(i) + 20), 35)
                    End If
                End If
            Next
        End If
        ' Layout 3 questions use the same two-column grid as layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(bunsu(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(bunsu(i)), 30)
                End If
            Next
        End If
        ' Layout 3 answers: beside each item, from x c+100 with c = 300, monkotas is written, then
        ' monstkota entries +40 to +80 on rows 30 px apart with growing indents. Three 2 px rules
        ' go at 40, 100 and 160 px below the item row. The "=" plus monkotas line goes 50 px below
        ' the item at x 70 or 720.
        If moniti(1) = 3 Then
            c = 300
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")" + mondai(bunsu(i)), 35)

                    gyou2(c + 650 + 100, 125 * i + a - 100, monkotas(bunsu(i)), 35)
                    gyou2(c + 650 + 43, 125 * i + a - 100 + 30, monstkota(bunsu(i) + 40), 35)
                    gyou2(c + 650 + 100, 125 * i + a - 100 + 60, monstkota(bunsu(i) + 50), 35)
                    gyou2(c + 650 + 150, 125 * i + a - 100 + 90, monstkota(bunsu(i) + 60), 35)
                    gyou2(c + 650 + 150, 125 * i + a - 100 + 120, monstkota(bunsu(i) + 70), 35)
                    gyou2(c + 650 + 210, 125 * i + a - 100 + 150, monstkota(bunsu(i) + 80), 35)
                    gyou2(c + 650 + 210, 125 * i + a - 100 + 180, monstkota(bunsu(i) + 80), 35)
                    g.DrawLine(pen2b, c + 650 + 100 - 9, 125 * i + a - 100 + 40, c + 650 + 300, 125 * i + a - 100 + 40)
                    g.DrawLine(pen2b, c + 650 + 100 - 7, 125 * i + a - 100 + 100, c + 650 + 300, 125 * i + a - 100 + 100)
                    g.DrawLine(pen2b, c + 650 + 100 + 50, 125 * i + a - 100 + 160, c + 650 + 300, 125 * i + a - 100 + 160)
                    gyou2(720, 125 * i + a - 100 + 50, "=" + monkotas(bunsu(i)), 35)
                Else
                    gyou2(0, 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")" + mondai(bunsu(i)), 35)

                    gyou2(c + 100, 125 * i + 125 + a - 100, monkotas(bunsu(i)), 35)
                    gyou2(c + 43, 125 * i + 125 + a - 100 + 30, monstkota(bunsu(i) + 40), 35)
                    gyou2(c + 100, 125 * i + 125 + a - 100 + 60, monstkota(bunsu(i) + 50), 35)
                    gyou2(c + 150, 125 * i + 125 + a - 100 + 90, monstkota(bunsu(i) + 60), 35)
                    gyou2(c + 150, 125 * i + 125 + a - 100 + 120, monstkota(bunsu(i) + 70), 35)
                    gyou2(c + 210, 125 * i + 125 + a - 100 + 150, monstkota(bunsu(i) + 80), 35)
                    gyou2(c + 210, 125 * i + 125 + a - 100 + 180, monstkota(bunsu(i) + 80), 35)
                    g.DrawLine(pen2b, c + 100 - 9, 125 * i + 125 + a - 100 + 40, c + 300, 125 * i + 125 + a - 100 + 40)
                    g.DrawLine(pen2b, c + 100 - 9, 125 * i + 125 + a - 100 + 100, c + 300, 125 * i + 125 + a - 100 + 100)

                    g.DrawLine(pen2b, c + 100 + 50, 125 * i + 125 + a - 100 + 160, c + 300, 125 * i + 125 + a - 100 + 160)
                    gyou2(70, 125 * i + 125 + a - 100 + 50, "=" + monkotas(bunsu(i)), 35)
                End If
            Next
        End If

        Dim ji As Integer
        Dim p As Integer
        a = 0
        ' ji is 30 when moniti(10) is 3 and 0 otherwise; it lengthens the layout 4 rules by that
        ' many pixels.
        If moniti(10) = 3 Then

            ji = 30
        Else
            ji = 0
        End If
        ' Layout 4 splits each mondai entry at its first two backslashes, so "a\b\c" gives asd =
        ' "a", dsa = "b" and mondas = "c". An entry with fewer than two backslashes makes IndexOf
        ' return -1 and Substring throw. Relative to its column, dsa goes 100 px right and 30 px
        ' down, asd goes at 140 px on the item row with mondas under it, and a rule runs 72 px
        ' below from 100 to 280 + ji.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                asd = ""
                dsa = ""
                mondas = ""
                mondas = mondai(bunsu(i))
                p = mondas.IndexOf("\")
                asd = mondas.Substring(0, p)
                mondas = mondas.Substring(p + 1)
                p = mondas.IndexOf("\")
                dsa = mondas.Substring(0, p)
                mondas = mondas.Substring(p + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(750, 125 * i + a - 100 + 30, dsa, 15)
                    gyou2(790, 125 * i + a - 100, asd, 15)
                    gyou2(790, 125 * i + a - 100 + 30, mondas, 15)
                    g.DrawLine(pen1b, 750, 125 * i + a - 100 + 72, 930 + ji, 125 * i + a - 100 + 72)

                Else
                    gyou2(0, 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + a + 30, dsa, 15)
                    gyou2(140, 125 * i + 125 - 100 + a, asd, 15)
                    gyou2(140, 125 * i + 125 - 100 + a + 30, mondas, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + ji, 125 * i + 125 - 100 + 72)

                End If
            Next
        End If
        ' The layout 4 answer copy uses c = 0 and a = 1040, repeats the same placement and adds
        ' monkotas 60 px below the item row in the asd column.
        c = 0
        a = 1040

        If moniti(1) = 4 Then
            For i = 1 To 6
                asd = ""
                dsa = ""
                mondas = ""
                mondas = mondai(bunsu(i))
                p = mondas.IndexOf("\")
                asd = mondas.Substring(0, p)
                mondas = mondas.Substring(p + 1)
                p = mondas.IndexOf("\")
                dsa = mondas.Substring(0, p)
                mondas = mondas.Substring(p + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + c, 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(650 + c + 100, 125 * i + a - 100 + 30, dsa, 15)
                    gyou2(650 + c + 100 + 40, 125 * i + a - 100, asd, 15)
                    gyou2(650 + c + 100 + 40, 125 * i + a - 100 + 30, mondas, 15)
                    g.DrawLine(pen1b, 650 + c + 100, 125 * i + a - 100 + 72, 650 + c + 100 + 180 + ji, 125 * i + a - 100 + 72)
                    gyou2(650 + c + 100 + 40, 125 * i + a - 100 + 60, monkotas(bunsu(i)), 15)
                Else
                    gyou2(0 + c, 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(100 + c, 125 * i + 125 - 100 + a + 30, dsa, 15)
                    gyou2(100 + c + 40, 125 * i + 125 - 100 + a, asd, 15)
                    gyou2(100 + c + 40, 125 * i + 125 - 100 + a + 30, mondas, 15)
                    g.DrawLine(pen1b, 100 + c, 125 * i + a + 125 - 100 + 72, 100 + c + 180 + ji, 125 * i + a + 125 - 100 + 72)
                    gyou2(100 + c + 40, 125 * i + a + 125 - 100 + 60, monkotas(bunsu(i)), 15)
                End If
            Next
        End If

        ' Assigning img hands the page image to the PictureBox; printing and the clipboard copy
        ' both read it from there.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks a yes/no question and, on Yes, copies the displayed image to the clipboard. Passing
    ''' True keeps the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, _
                                                  MessageBoxIcon.Information)
        If ret = Windows.Forms.DialogResult.Yes Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
