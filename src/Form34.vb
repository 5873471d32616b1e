' Builds one 1310×1940 quiz sheet image and shows it in PictureBox1, from where it can be printed
' or copied to the clipboard. The question block sits at the top and the answer block repeats it
' 1040 px lower. On load, the form copies its settings and problem strings from Form31. It picks
' regular or bold working fonts, then draws one of three layouts chosen by moniti(1). Every text
' item goes through gyou2, which reads a markup string one character at a time and turns marker
' characters into superscripts, tall brackets, radicals, arcs and stacked fractions on the shared
' Graphics g, wrapping lines by a width budget. gyou23 and kakko draw the same way onto the
' smaller img3 through g3. Both renderers read fonttype1 to fonttype4, which stay Nothing until
' Form34_Load has set them, so neither can run before Load.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Text

Public Class Form34

    Private memoryImage As Bitmap
    ''' <summary>
    ''' Public page-sized bitmap and its Graphics gc, created with the form. The drawing code in
    ''' this form works on img instead.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main sheet. Everything drawn through g lands here: the question block near y 0 and the
    ''' answer block at y offset 1040. This is the bitmap handed to PictureBox1, and so the one that
    ''' is printed and copied.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' Inside kakko and gkakko, locals with the same names hide these fields, so those methods
    ''' never draw on this 600×600 bitmap.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Narrow 300×600 surface. gyou23 and kakko draw only here, so what they produce never reaches
    ''' PictureBox1 through the code in this form.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Four of them are copied into fonttype1 to fonttype4 at load. fnti, fntc, fntt,
    ''' fnt and fntcc are used directly by the renderers whatever the bold setting is.
    ''' </summary>
    Dim fntcm As New System.Drawing.Font("Times New Roman", 23)
    Private fnts As New System.Drawing.Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New System.Drawing.Font("ＭＳ 明朝", 20)
    Private fntb As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New System.Drawing.Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New System.Drawing.Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New System.Drawing.Font("Times New Roman", 26)
    Private fntcc As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Private fntg As New System.Drawing.Font("ＭＳ 明朝", 16)
    Private fntgi As New System.Drawing.Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New System.Drawing.Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New System.Drawing.Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New System.Drawing.Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws the name box, fraction bars, overlines and arcs; pen2b draws the thicker answer
    ''' rules of layout 3.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)

    Private rnd As New Random

    ''' <summary>
    ''' Per-problem data copied from Form31 at load. moniti(1) selects the layout, and moniti(10) =
    ''' 3 lengthens the layout-4 rules. mondai holds the heading and problem text; monkotas and
    ''' monstkota hold answer strings. Only indices 0 to 100 are filled, so mondai(101) to
    ''' mondai(120) stay Nothing.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set once in Form34_Load: fonttype1 for body text and tall brackets, fonttype2 for small
    ''' digits, fonttype3 for italic letters, fonttype4 for titles. Each is the bold or the regular
    ''' variant as one group.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. The renderers compare this with the
    ''' character count: equal means a single-byte character ("a" gives 1 and 1), unequal means a
    ''' double-byte one (a full-width kana gives 1 character and 2 bytes). That decides whether the
    ''' character takes one width unit or two.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        '引数の文字列をバイト配列に変換して、バイト数を取得する 
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Takes Substring from Length - iLength, so sRight("abcdef", 2) starts at index 4 and gives
    ''' "ef". A negative iLength is not caught and makes Substring throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
 ByVal iLength As Integer) As String
        '文字列の右側をiLength文字分取得する 
        '指定された文字数が、対象の文字数より多い場合は、対象文字列をそのまま返す 
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    ''' <summary>
    ''' sLeft("abcdef", 2) gives "ab" through Substring(0, 2). As with sRight, a negative length
    ''' reaches Substring and throws.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
  ByVal iLength As Integer) As String
        '文字列の左側をiLength文字分取得する 
        '指定された文字数が、対象の文字数より多い場合は、対象文字列をそのまま返す 
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(0, iLength)
    End Function


    ''' <summary>
    ''' Prints the sheet. The printer dialog comes first and page setup second, and pd.Print runs
    ''' only when both return OK, so cancelling either one skips printing. All three objects are
    ''' disposed afterwards in every case.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdi As PrintDialog = New PrintDialog() 'PrintDialogの新しいインスタンスを生成
        pdi.Document = pd 'ダイアログで印刷先プリンタを設定

        Dim psd As PageSetupDialog = New PageSetupDialog() '用紙設定ダイアログ 
        psd.Document = pd
        ' Margins are stored in hundredths of an inch, so 150 puts 1.5 inches on every side.
        ' EnableMetric only changes how the dialog shows them, in millimetres.
        psd.EnableMetric = True

        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        If pdi.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print() '追加 
            End If
        End If
        psd.Dispose()
        pdi.Dispose()
        pd.Dispose()
    End Sub

    ''' <summary>
    ''' Stretches the whole PictureBox1 image into the margin rectangle, so the 1310×1940 sheet is
    ''' scaled to the printable area and takes that rectangle's proportions. With HasMorePages
    ''' False, each print job is exactly one page. PictureBox1.Image is set at the end of
    ''' Form34_Load; if it were Nothing, DrawImage would throw.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As  _
PrintPageEventArgs)
        Dim rc As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, rc)
        e.HasMorePages = False 'すべて表示される用に改良2015 
    End Sub

    ''' <summary>
    ''' Draws a brace of any height. The "{" glyph is rendered once on a white 30×60 scratch bitmap,
    ''' then stretched onto g3 into a box 30 px wide and bai px tall, placed 10 px left of and 13 px
    ''' above (xx, yy). For example, bai = 120 doubles the glyph's height. The white background is
    ''' copied along with the glyph, so it covers whatever lay under that box.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img2, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        img2.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko, except the stretched brace goes onto the main sheet through g, so it appears
    ''' in PictureBox1 and in printouts.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img2 As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(img2)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img2, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        img2.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once, when the form loads. It reads Form31's controls and arrays
    ''' directly, so Form31 must already hold the finished test before this form is shown; later
    ''' changes there are not picked up by this instance.
    ''' </summary>
    Private Sub Form34_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 switches all four working fonts to their bold variants together. The
        ' renderers draw most text through fonttype1 to fonttype4, so this is where bold output is
        ' chosen.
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

        Dim xq As Integer
        Dim q As Integer

        ' Copies indices 0 to 100 from Form31's four arrays. Those arrays must have at least 101
        ' elements, or this loop throws IndexOutOfRangeException.
        For q = 0 To 100
            mondai(q) = Form31.mondai(q)
            moniti(q) = Form31.moniti(q)
            monstkota(q) = Form31.monstkota(q)
            monkotas(q) = Form31.monkotas(q)
        Next q

        ' A new Bitmap starts fully transparent. This fill gives the sheet its white background
        ' before anything is drawn, so the image shown, printed and copied is not transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' Title line. With RadioButton40, the word for quiz is prefixed to TextBox1 and drawn at x
        ' 190; otherwise TextBox2 alone is drawn at x 100. Both use the large fonttype4.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' The name box is optional. The label at (800, 50) sits inside the 550×60 rectangle drawn
        ' from (740, 30).
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' va is the vertical offset of the answer block: anything drawn with +va lands 1040 px
        ' lower, in the bottom part of the 1940 px sheet. vb indents the answer lines to the
        ' right.
        Dim va As Integer = 1040
        Dim vb As Integer = 70
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + va)
        Else
            g.DrawString(Form31.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + va)
        End If

        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + va)
            g.DrawRectangle(pen1b, 740, 30 + va, 550, 60)
        End If

        ' Layout codes 2 and 22 are folded into 1 before any check below, so all three produce the
        ' same sheet. The new value is written back into moniti(1) and stays changed.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        ' Layout 1 questions. mondai(0) is the instruction line, wrapped at 20 units. Problems 1
        ' to 4 come from mondai(7) to mondai(10). Odd problems go at x 0 with y = 190*xq + 190 -
        ' 200, even ones at x 650 with y = 190*xq - 200, so problems 1 and 2 share y 180 and
        ' problems 3 and 4 share y 560: a two-by-two grid.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For xq = 1 To 4
                If xq Mod 2 = 0 Then
                    ' StrConv with Wide turns the digit into its full-width form, so the number
                    ' counts as two width units in gyou2 like the surrounding text.
                    gyou2(650, 190 * xq - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")  " & mondai(xq + 6), 30)
                Else
                    gyou2(0, 190 * xq + 190 - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")  " & mondai(xq + 6), 30)
                End If
            Next
        End If


        ' Answer copy of layout 1. It repeats the grid at +va with a 35-unit width, then adds up
        ' to three "=" lines under each problem, indented by vb = 70 and spaced 50 px apart. The
        ' lines come from monstkota at offsets 6, 16 and 26 from the problem number, so problem 3
        ' uses monstkota(9), (19) and (29). An empty or Nothing entry compares equal to "" in
        ' Visual Basic and is skipped, which leaves a gap instead of moving later lines up.
        If moniti(1) = 1 Then
            gyou2(0, 90 + va, mondai(0), 20)
            For xq = 1 To 4
                If xq Mod 2 = 0 Then
                    gyou2(650, 190 * xq + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")  " & mondai(xq + 6), 35)
                    If monstkota(xq + 6) <> "" Then gyou2(vb + 650, 190 * xq + va - 200 + 50, "=" & monstkota(xq + 6), 35)
                    If monstkota(xq + 10 + 6) <> "" Then gyou2(vb + 650, 190 * xq + va + 50 - 200 + 50, "=" & monstkota(xq + 10 + 6), 35)
                    If monstkota(xq + 20 + 6) <> "" Then gyou2(vb + 650, 190 * xq + va + 100 - 200 + 50, "=" & monstkota(xq + 20 + 6), 35)
                Else
                    gyou2(0, 190 * xq + 190 + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")  " & mondai(xq + 6), 35)
                    If monstkota(xq + 6) <> "" Then gyou2(vb, 190 * xq + 190 + va - 200 + 50, "=" & monstkota(xq + 6), 35)
                    If monstkota(xq + 10 + 6) <> "" Then gyou2(vb, 190 * xq + 190 + va + 50 - 200 + 50, "=" & monstkota(xq + 10 + 6), 35)
                    If monstkota(xq + 20 + 6) <> "" Then gyou2(vb, 190 * xq + 190 + va + 100 - 200 + 50, "=" & monstkota(xq + 20 + 6), 35)
                End If
            Next
        End If

        ' Layout 3 uses the same two-by-two grid, but takes problem text from mondai(1) to
        ' mondai(4) instead of mondai(7) to mondai(10).
        If moniti(1) = 3 Then

            gyou2(0, 90, mondai(0), 20)
            For xq = 1 To 4
                If xq Mod 2 = 0 Then
                    gyou2(650, 190 * xq - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")  " & mondai(xq), 30)
                Else
                    gyou2(0, 190 * xq + 190 - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")  " & mondai(xq), 30)
                End If
            Next

        End If

        ' Layout 3 answers add a worked column qvb = 300 px to the right of each problem.
        ' monkotas(xq) goes at the top, then monstkota at offsets 40, 50, 60, 70 and 80 in 30 px
        ' steps with varying indents. Three 2 px rules are drawn at 40, 100 and 160 px below the
        ' problem's top.
        If moniti(1) = 3 Then
            Dim qvb As Integer = 300

            For xq = 1 To 4
                If xq Mod 2 = 0 Then
                    gyou2(650, 190 * xq + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")" & mondai(xq), 35)
                    gyou2(qvb + 650 + 100, 190 * xq + va - 200, monkotas(xq), 35)
                    gyou2(qvb + 650 + 43, 190 * xq + va - 200 + 30, monstkota(xq + 40), 35)
                    gyou2(qvb + 650 + 100, 190 * xq + va - 200 + 60, monstkota(xq + 50), 35)
                    gyou2(qvb + 650 + 150, 190 * xq + va - 200 + 90, monstkota(xq + 60), 35)
                    gyou2(qvb + 650 + 150, 190 * xq + va - 200 + 120, monstkota(xq + 70), 35)
                    gyou2(qvb + 650 + 210, 190 * xq + va - 200 + 150, monstkota(xq + 80), 35)
                    gyou2(qvb + 650 + 210, 190 * xq + va - 200 + 180, monstkota(xq + 80), 35)

                    ' The rules end at qvb + 300 past the column's origin: x 1250 in the right
                    ' column and x 600 in the left one, both inside the 1310 px width.
                    g.DrawLine(pen2b, qvb + 650 + 100 - 9, 190 * xq + va - 200 + 40, qvb + 650 + 300, 190 * xq + va - 200 + 40)
                    g.DrawLine(pen2b, qvb + 650 + 100 - 7, 190 * xq + va - 200 + 100, qvb + 650 + 300, 190 * xq + va - 200 + 100)
                    g.DrawLine(pen2b, qvb + 650 + 100 + 50, 190 * xq + va - 200 + 160, qvb + 650 + 300, 190 * xq + va - 200 + 160)
                    ' The "=" line with monkotas(xq) goes 50 px below the problem, at x 70 in the
                    ' left column and x 720 in the right one, separate from the worked column.
                    gyou2(650 + 70, 190 * xq + va - 200 + 50, "=" & monkotas(xq), 35)
                Else
                    gyou2(0, 190 * xq + 190 + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")" & mondai(xq), 35)
                    gyou2(qvb + 100, 190 * xq + 190 + va - 200, monkotas(xq), 35)
                    gyou2(qvb + 43, 190 * xq + 190 + va - 200 + 30, monstkota(xq + 40), 35)
                    gyou2(qvb + 100, 190 * xq + 190 + va - 200 + 60, monstkota(xq + 50), 35)
                    gyou2(qvb + 150, 190 * xq + 190 + va - 200 + 90, monstkota(xq + 60), 35)
                    gyou2(qvb + 150, 190 * xq + 190 + va - 200 + 120, monstkota(xq + 70), 35)
                    gyou2(qvb + 210, 190 * xq + 190 + va - 200 + 150, monstkota(xq + 80), 35)
                    gyou2(qvb + 210, 190 * xq + 190 + va - 200 + 180, monstkota(xq + 80), 35)

                    g.DrawLine(pen2b, qvb + 100 - 9, 190 * xq + 190 + va - 200 + 40, qvb + 300, 190 * xq + 190 + va - 200 + 40)
                    g.DrawLine(pen2b, qvb + 100 - 9, 190 * xq + 190 + va - 200 + 100, qvb + 300, 190 * xq + 190 + va - 200 + 100)
                    g.DrawLine(pen2b, qvb + 100 + 50, 190 * xq + 190 + va - 200 + 160, qvb + 300, 190 * xq + 190 + va - 200 + 160)
                    gyou2(70, 190 * xq + 190 + va - 200 + 50, "=" & monkotas(xq), 35)
                End If
            Next
        End If

        ' va and vb are reset to 0 so that the layout-4 question block, which uses the same offset
        ' arithmetic as its answer copy, is drawn at the top with no indent.
        va = 0
        vb = 0
        Dim offset As Integer
        ' When moniti(10) is 3, each layout-4 rule is lengthened from 180 to 210 px.
        If moniti(10) = 3 Then offset = 30 Else offset = 0

        ' Layout 4 draws each problem as three pieces around a 1 px rule placed 72 px below the
        ' problem's top. jx2 goes on the left, 30 px down; jx and jx3 are stacked 40 px to its
        ' right.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)

            For xq = 1 To 4
                Dim jx As String = ""
                Dim jx2 As String = ""
                Dim jx3 As String = ""

                ' Splits the problem text at its first two backslashes, so "a\b\c" gives jx = "a",
                ' jx2 = "b" and jx3 = "c", and any later backslashes stay in jx3. With fewer than
                ' two backslashes, IndexOf returns -1 and Substring(0, -1) throws
                ' ArgumentOutOfRangeException. A Nothing entry fails already at IndexOf.
                Dim cc As String = mondai(xq + 6)
                Dim i As Integer = cc.IndexOf("\")
                jx = cc.Substring(0, i)
                cc = cc.Substring(i + 1)
                i = cc.IndexOf("\")
                jx2 = cc.Substring(0, i)
                jx3 = cc.Substring(i + 1)

                If xq Mod 2 = 0 Then
                    gyou2(650 + vb, 190 * xq + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(650 + vb + 100, 190 * xq + va - 200 + 30, jx2, 15)
                    gyou2(650 + vb + 100 + 40, 190 * xq + va - 200, jx, 15)
                    gyou2(650 + vb + 100 + 40, 190 * xq + va - 200 + 30, jx3, 15)

                    g.DrawLine(pen1b, 650 + vb + 100, 190 * xq + va - 200 + 72, 650 + vb + 100 + 180 + offset, 190 * xq + va - 200 + 72)
                Else
                    gyou2(0 + vb, 190 * xq + 190 + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(100 + vb, 190 * xq + 190 - 200 + va + 30, jx2, 15)
                    gyou2(100 + vb + 40, 190 * xq + 190 - 200 + va, jx, 15)
                    gyou2(100 + vb + 40, 190 * xq + 190 - 200 + va + 30, jx3, 15)

                    g.DrawLine(pen1b, 100 + vb, 190 * xq + va + 190 - 200 + 72, 100 + vb + 180 + offset, 190 * xq + va + 190 - 200 + 72)
                End If

            Next

        End If

        ' Answer copy of layout 4 at va = 1040. Placement is identical, plus monkotas(xq + 6)
        ' written at +60. Because gyou2 adds 12 to y, that answer text starts level with the rule
        ' at +72.
        va = 1040
        vb = 0

        If moniti(1) = 4 Then

            gyou2(0, 90 + va, mondai(0), 20)

            For xq = 1 To 4
                Dim jx As String = ""
                Dim jx2 As String = ""
                Dim jx3 As String = ""

                Dim cc As String = mondai(xq + 6)
                Dim i As Integer = cc.IndexOf("\")
                jx = cc.Substring(0, i)
                cc = cc.Substring(i + 1)
                i = cc.IndexOf("\")
                jx2 = cc.Substring(0, i)
                jx3 = cc.Substring(i + 1)

                If xq Mod 2 = 0 Then
                    gyou2(650 + vb, 190 * xq + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(650 + vb + 100, 190 * xq + va - 200 + 30, jx2, 15)
                    gyou2(650 + vb + 100 + 40, 190 * xq + va - 200, jx, 15)
                    gyou2(650 + vb + 100 + 40, 190 * xq + va - 200 + 30, jx3, 15)

                    g.DrawLine(pen1b, 650 + vb + 100, 190 * xq + va - 200 + 72, 650 + vb + 100 + 180 + offset, 190 * xq + va - 200 + 72)
                    gyou2(650 + vb + 100 + 40, 190 * xq + va - 200 + 60, monkotas(xq + 6), 15)
                Else
                    gyou2(0 + vb, 190 * xq + 190 + va - 200, "(" & StrConv(xq.ToString(), VbStrConv.Wide) & ")", 35)
                    gyou2(100 + vb, 190 * xq + 190 - 200 + va + 30, jx2, 15)
                    gyou2(100 + vb + 40, 190 * xq + 190 - 200 + va, jx, 15)
                    gyou2(100 + vb + 40, 190 * xq + 190 - 200 + va + 30, jx3, 15)

                    g.DrawLine(pen1b, 100 + vb, 190 * xq + va + 190 - 200 + 72, 100 + vb + 180 + offset, 190 * xq + va + 190 - 200 + 72)
                    gyou2(100 + vb + 40, 190 * xq + va + 190 - 200 + 60, monkotas(xq + 6), 15)
                End If

            Next

        End If

        ' Hands the finished sheet to PictureBox1. Printing and the clipboard copy both read the
        ' image from there.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the displayed sheet on the clipboard. The True argument
    ''' asks for the data to stay on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                                MessageBoxButtons.YesNo,
                                                MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

    ''' <summary>
    ''' Draws the markup string st onto g with its top-left at (xx, yy), turning certain characters
    ''' into math layout and drawing the rest as plain text. su is the line width in full-width
    ''' characters: a single-byte character adds one width unit and a double-byte one adds two. A
    ''' line ends once the units reach 2*su or the pixel advance x passes 27*su, and drawing
    ''' continues 40 px lower at xx. For su = 35, that is 70 units or more than 945 px.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' Scratch bitmap for tall brackets. Each bracket glyph is drawn at its top on white and
        ' copied onto g stretched from 50×100 to 50×200, doubling its height. Only the top 35 rows
        ' are repainted white before each bracket.
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)

        ' Once xyz is set, plain denominator characters move 4 px down. Þ sets it and Ý clears it,
        ' and ß or á inside a denominator also set it. It then stays set for the rest of this call
        ' unless a later Ý clears it.
        Dim xyz As Boolean = False
        ' x is the pixel advance within the current line and x2 the width units used on it. x5, x6
        ' and x7 hold radical positions and fraction widths.
        Dim x As Integer, x2 As Integer, x5 As Integer, x6 As Integer, x7 As Integer
        Dim y As Integer = 40
        Dim y2 As Integer
        ' Everything moves 12 px down, so that raised digits and fraction numerators, drawn at yy
        ' - 12, do not start above the caller's y.
        yy = 12 + yy
        x = 0
        x2 = 0

        ' The loop bound is evaluated once, at the string's original length, and each pass removes
        ' the first character at its end. Markers that consume a whole span remove it early and
        ' pad st with spaces, so st never runs out before the count does; the leftover passes draw
        ' the padding as ordinary spaces.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and take no width.
            If Strings.Left(st, 1) = "Þ" Then
                xyz = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                xyz = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < ("{") Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then x = x + 22 Else x = x + 15
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("$")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g.DrawString(key1a, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + key1a.Length * 32
                x2 = x2 + key1a.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then  '( 
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then  ')
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then  ' {
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then  '}
                g5.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then  '√
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("&")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                x2 = x2 + 1

                Dim sstt As String = key1a
                Dim k As Integer
                For k = 1 To key1a.Length
                    If Strings.Left(sstt, 1) >= "a" And Strings.Left(sstt, i) < ("{") Then
                        g.DrawString(Strings.Left(sstt, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(sstt, 1) = "m" Or Strings.Left(st, 1) = "w" Then x = x + 18 Else x = x + 18
                        x2 = x2 + 1
                    ElseIf Strings.Left(sstt, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        x2 = x2 + 1
                    ElseIf Strings.Left(sstt, 1) >= "'" And Strings.Left(sstt, 1) < (":") Then
                        g.DrawString(Strings.Left(sstt, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        x2 = x2 + 1
                    Else
                        g.DrawString(Strings.Left(sstt, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        x2 = x2 + 1
                    End If

                    sstt = sstt.Remove(0, 1)
                Next

                ' The overline's left end is len*16 - 10 px before the final x, so for "&ab&" it
                ' runs from 22 px before the end to 5 px past it.
                g.DrawLine(pen1b, xx + x - key1a.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("@")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g.DrawString(key1a, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + key1a.Length * 16
                x2 = x2 + key1a.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("¢")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g.DrawString(key1a, fonttype1, Brushes.Black, xx + x + 3, yy)
                If key1a.Length = 2 Then
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + key1a.Length * 16
                x2 = x2 + key1a.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then '2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '2
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then  '分数
                st = st.Remove(0, 1) & "  "
                y2 = st.IndexOf("/")
                Dim keta1a As String = Strings.Left(st, y2)
                st = st.Remove(0, y2 + 1) & "                   　  " 'お同じ5桁（全角2桁半角3桁）にする
                y2 = st.IndexOf("#")
                Dim keta2a As String = Strings.Left(st, y2)
                st = st.Remove(0, y2) & "                    　 "

                x = x + 2
                ' A numerator of exactly "0" prints just 0, whatever the denominator. A
                ' denominator of exactly "1" prints the numerator inline. Only the other cases are
                ' stacked.
                If keta1a = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    x2 = x2 + 1
                Else
                    If keta2a = "1" Then
                        g.DrawString(keta1a, fonttype1, Brushes.Black, xx + x, yy)
                        x = x + keta1a.Length * 15
                        x2 = x2 + keta1a.ToString().Length

                    Else
                        'その他の場合（）
                        If (keta1a.ToString().Length < keta2a.ToString().Length) Then
                            Dim l As Integer = (keta2a.ToString().Length - keta1a.ToString().Length) * 7
                            Dim sq As Integer = xx + x + 5

                            Dim ruppasx As Integer = 0
                            Dim ruppasx2 As Integer = 0
                            Dim rupa As Integer = 0
                            Dim rupb As Integer = 0
                            Dim rupc As Integer = 0
                            ' Numerator pass, with sq as the running x. Letters use fonttype3
                            ' raised a little, ^ a small 2, Æ a stacked ± and √ a radical sign;
                            ' other characters use fonttype1, mostly 14 px apart. A √ records the
                            ' overline start in ruppasx and sets ruppasx2 = 6, which works both as
                            ' a flag and as extra bar width, and rupc = 2.
                            For va = 0 To keta1a.Length - 1

                                If keta1a.Substring(va, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, sq + l, yy - 12)
                                    ruppasx = sq + 15 + 5
                                    sq = sq + 15 + 2

                                    ruppasx2 = 6
                                    rupc = 2
                                    x5 = sq
                                    x6 = keta1a.Length - keta1a.IndexOf("√")
                                ElseIf keta1a.Substring(va, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, sq + l, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, sq + l, yy - 4)
                                    sq = sq + 14
                                ElseIf keta1a.Substring(va, 1) = "^" Then  '2
                                    g.DrawString("2", fonttype2, Brushes.Black, sq + l + 4, yy - 12)
                                    sq = sq + 10
                                ElseIf keta1a.Substring(va, 1) >= "a" And keta1a.Substring(va, 1) <= ("z") Then
                                    g.DrawString(keta1a.Substring(va, 1), fonttype3, Brushes.Black, sq + l, yy - 12 - 5 + 2)
                                    sq = sq + 14
                                Else
                                    g.DrawString(keta1a.Substring(va, 1), fonttype1, Brushes.Black, sq + l, yy - 12)
                                    sq = sq + 14
                                End If
                                ' Every + or - after a √ moves rupb to just before that sign, so
                                ' the last one decides where the overline stops.
                                If ruppasx2 = 6 Then
                                    If keta1a.Substring(va, 1) = "+" Or keta1a.Substring(va, 1) = "-" Then
                                        rupb = sq + 5 - 14
                                    End If
                                End If

                            Next

                            ' In this branch the overline starts at x5, just after the √, and is
                            ' 15 px per character from the √ to the numerator's end, less 7 px.
                            ' For "√3", x6 = 2 and the line is 23 px long.
                            If keta1a.IndexOf("√") >= 0 Then g.DrawLine(pen1b, x5 + l, yy - 11, x5 + l + 15 * x6 - 7, yy - 11)

                            ' Denominator characters sit 15 px apart, 23 px lower than the
                            ' numerator. ß and á draw a √ followed by a short overline of 10 or 25
                            ' px and set xyz, which moves later plain denominator characters 4 px
                            ' down.
                            For uq = 0 To keta2a.Length - 1

                                If keta2a.Substring(uq, 1) >= "a" And keta2a.Substring(uq, 1) <= ("z") Then
                                    g.DrawString(keta2a.Substring(uq, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 12 - 5 + 2)
                                ElseIf keta2a.Substring(uq, 1) = "^" Then  '2
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 12 + 2)
                                ElseIf keta2a.Substring(uq, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 8)
                                    xyz = True '非表示にする為

                                    g.DrawLine(pen1b, xx + x + 15 + 15 * (uq + 1), 25 + yy - 9, xx + x + 15 + 15 * (uq + 1) + 10, 25 + yy - 9)
                                ElseIf keta2a.Substring(uq, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 8)
                                    xyz = True '非表示にする為
                                    g.DrawLine(pen1b, xx + x + 15 + 15 * (uq + 1), 25 + yy - 9, xx + x + 15 + 15 * (uq + 1) + 25, 25 + yy - 9)
                                Else
                                    If xyz = False Then
                                        g.DrawString(keta2a.Substring(uq, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 12)
                                    Else
                                        g.DrawString(keta2a.Substring(uq, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 8)
                                    End If

                                End If
                            Next

                            x7 = keta2a.ToString().Length * 13 + 5
                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + x7 + 13, 25 + yy - 12)

                            x = x + x7 + 7 + 5

                            x2 = x2 + keta2a.ToString().Length + 1
                        Else

                            Dim l As Integer = (keta1a.ToString().Length - keta2a.ToString().Length) * 7
                            Dim sq As Integer = xx + x + 5

                            Dim ruppasx As Integer = 0
                            Dim ruppasx2 As Integer = 0
                            Dim rupa As Integer = 0
                            Dim rupb As Integer = 0
                            Dim rupc As Integer = 0
                            For va = 0 To keta1a.Length - 1

                                If keta1a.Substring(va, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, sq, yy - 12)
                                    ruppasx = sq + 15 + 5
                                    sq = sq + 15 + 2

                                    ruppasx2 = 6
                                    rupc = 2
                                ElseIf keta1a.Substring(va, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, sq, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, sq, yy - 4)
                                    sq = sq + 14
                                ElseIf keta1a.Substring(va, 1) = "^" Then  '2
                                    g.DrawString("2", fonttype2, Brushes.Black, sq + 4, yy - 12)
                                    sq = sq + 10
                                ElseIf keta1a.Substring(va, 1) >= "a" And keta1a.Substring(va, 1) <= ("z") Then
                                    g.DrawString(keta1a.Substring(va, 1), fonttype3, Brushes.Black, sq, yy - 12 - 5)
                                    sq = sq + 14
                                Else
                                    g.DrawString(keta1a.Substring(va, 1), fonttype1, Brushes.Black, sq, yy - 12)
                                    sq = sq + 14
                                End If
                                If ruppasx2 = 6 Then
                                    If keta1a.Substring(va, 1) = "+" Or keta1a.Substring(va, 1) = "-" Then
                                        rupb = sq + 5 - 14
                                    End If
                                End If
                            Next

                            ' rupa marks the numerator's right end. The overline from ruppasx
                            ' stops at rupb when a + or - followed the √, and at rupa otherwise.
                            ' Trace "√3+1" from sq = s: √ gives ruppasx = s + 20 and sq = s + 17.
                            ' The 3 moves sq to s + 31, and the + moves it to s + 45 with rupb = s
                            ' + 36. The 1 moves it to s + 59, so rupa = s + 64, and the line runs
                            ' from s + 20 to s + 36, over the 3 alone.
                            If ruppasx2 = 6 Then
                                rupa = sq + 5
                                If rupa > rupb And rupb > 0 Then
                                    g.DrawLine(pen1b, ruppasx, yy - 11, rupb, yy - 11)
                                Else
                                    g.DrawLine(pen1b, ruppasx, yy - 11, rupa, yy - 11)
                                End If
                            End If

                            For uq = 0 To keta2a.Length - 1

                                If keta2a.Substring(uq, 1) >= "a" And keta2a.Substring(uq, 1) <= ("z") Then
                                    g.DrawString(keta2a.Substring(uq, 1), fonttype3, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 12 - 5 + 2)
                                ElseIf keta2a.Substring(uq, 1) = "^" Then  '2
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 12 + 2)
                                ElseIf keta2a.Substring(uq, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 8)
                                    xyz = True '非表示にする為

                                    g.DrawLine(pen1b, xx + x + 15 + l + rupc + 15 * (uq + 1), 25 + yy - 9, xx + x + 15 + l + rupc + 15 * (uq + 1) + 10, 25 + yy - 9)
                                ElseIf keta2a.Substring(uq, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 8)
                                    xyz = True '非表示にする為
                                    g.DrawLine(pen1b, xx + x + 15 + l + rupc + 15 * (uq + 1), 25 + yy - 9, xx + x + 15 + l + rupc + 15 * (uq + 1) + 25, 25 + yy - 9)
                                Else
                                    If xyz = False Then
                                        g.DrawString(keta2a.Substring(uq, 1), fonttype1, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 12)
                                    Else
                                        g.DrawString(keta2a.Substring(uq, 1), fonttype1, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 8)
                                    End If
                                End If
                            Next

                            x7 = keta1a.ToString().Length * 14 + 5
                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + x7 + 7 + ruppasx2, 25 + yy - 12)

                            ' ruppasx2 widens both the bar and the advance by 6 px when the
                            ' numerator holds a √, making room for the radical sign.
                            x = x + x7 + 7 + 5 + ruppasx2 - 5

                            x2 = x2 + keta1a.ToString().Length + 1
                        End If
                    End If
                End If

            Else
                ' Any other character is drawn in fonttype1. A single-byte one (LenB equals its
                ' length) takes 14 px and one unit. A double-byte one takes 28 px and two units,
                ' except that ° advances only 12 px when it arrives here.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    x2 = x2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    x2 = x2 + 2
                End If
            End If
            ' Line-break check after each character. If the next character is one of the listed
            ' commas or full stops, it is drawn at the end of the current line and dropped from st
            ' before the break, so no line starts with it. The appended space keeps st's length in
            ' step with the loop count. Then x and x2 reset and yy moves 40 px down.
            If x2 >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                x5 = x
                x2 = 0
                yy = yy + y

                x = 0
            End If

            st = st.Remove(0, 1)

        Next

        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Draws onto g3, the 300×600 img3, with the same markup and line wrapping as gyou2, with these
    ''' differences. Þ, Ý, ß and á are not markers here and print as plain characters. Letters are
    ''' tested as a through z inclusive. Radical contents use the fixed fonts fntcc and fnt rather
    ''' than the bold-aware ones.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' Each bracket here repaints the full 50×100 scratch bitmap white before its glyph is
        ' drawn.
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)

        Dim x As Integer, x2 As Integer, x5 As Integer, x7 As Integer
        Dim y As Integer = 40
        Dim y2 As Integer
        yy = 12 + yy
        x = 0
        x2 = 0

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= ("z") Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then x = x + 22 Else x = x + 15
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("$")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g3.DrawString(key1a, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + key1a.Length * 32
                x2 = x2 + key1a.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then ' (
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ' )
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then ' {
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then ' }
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then  '√
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("&")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                x2 = x2 + 1
                Dim sstt3 As String = key1a
                Dim k As Integer
                For k = 1 To key1a.Length
                    ' Inside a radical, letters use fntcc and other characters fnt whatever the
                    ' bold setting, while the √ itself is drawn in fnt as in gyou2.
                    If Strings.Left(sstt3, 1) >= "a" And Strings.Left(sstt3, i) < ("{") Then
                        g3.DrawString(Strings.Left(sstt3, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(sstt3, 1) = "m" Or Strings.Left(st, 1) = "w" Then x = x + 18 Else x = x + 18
                        x2 = x2 + 1
                    ElseIf Strings.Left(sstt3, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        x2 = x2 + 1
                    ElseIf Strings.Left(sstt3, 1) >= "'" And Strings.Left(sstt3, 1) < (":") Then
                        g3.DrawString(Strings.Left(sstt3, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        x2 = x2 + 1
                    Else
                        g3.DrawString(Strings.Left(sstt3, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        x2 = x2 + 1
                    End If
                    sstt3 = sstt3.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + x - key1a.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("@")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g3.DrawString(key1a, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + key1a.Length * 16
                x2 = x2 + key1a.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                y2 = st.IndexOf("¢")
                Dim key1a As String = Strings.Left(st, y2)
                Dim key2 As String = ""
                Dim iq As Integer
                For iq = 1 To key1a.Length + 2
                    key2 = key2 & " "
                Next
                st = st.Remove(0, y2) & key2
                g3.DrawString(key1a, fonttype1, Brushes.Black, xx + x + 3, yy)

                If key1a.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + key1a.Length * 16
                x2 = x2 + key1a.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then '2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then  '分数
                st = st.Remove(0, 1) & "  "
                y2 = st.IndexOf("/")
                Dim keta1a As String = Strings.Left(st, y2)
                st = st.Remove(0, y2 + 1) & "                   　  " 'お同じ5桁（全角2桁半角3桁）にする
                y2 = st.IndexOf("#")
                Dim keta2a As String = Strings.Left(st, y2)
                st = st.Remove(0, y2) & "                    　 "
                x = x + 2
                If keta1a = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    x2 = x2 + 1
                Else
                    If keta2a = "1" Then
                        g3.DrawString(keta1a, fonttype1, Brushes.Black, xx + x, yy)
                        x = x + keta1a.Length * 15
                        x2 = x2 + keta1a.ToString().Length
                    Else
                        'その他の場合（）
                        If (keta1a.ToString().Length < keta2a.ToString().Length) Then
                            Dim l As Integer = (keta2a.ToString().Length - keta1a.ToString().Length) * 7
                            Dim sq As Integer = xx + x + 5

                            Dim ruppasx As Integer = 0
                            Dim ruppasx2 As Integer = 0
                            Dim rupa As Integer = 0
                            Dim rupb As Integer = 0
                            Dim rupc As Integer = 0
                            For va = 0 To keta1a.Length - 1

                                If keta1a.Substring(va, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, sq + l, yy - 12)
                                    ruppasx = sq + 15 + 5
                                    sq = sq + 15 + 2
                                    ruppasx2 = 6
                                    rupc = 2
                                ElseIf keta1a.Substring(va, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, sq + l, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, sq + l, yy - 4)
                                    sq = sq + 14
                                ElseIf keta1a.Substring(va, 1) = "^" Then  '2
                                    g3.DrawString("2", fonttype2, Brushes.Black, sq + l + 4, yy - 12)
                                    sq = sq + 10
                                ElseIf keta1a.Substring(va, 1) >= "a" And keta1a.Substring(va, 1) <= ("z") Then
                                    g3.DrawString(keta1a.Substring(va, 1), fonttype3, Brushes.Black, sq + l, yy - 12 - 5 + 2)
                                    sq = sq + 14
                                Else
                                    g3.DrawString(keta1a.Substring(va, 1), fonttype1, Brushes.Black, sq + l, yy - 12)
                                    sq = sq + 14
                                End If
                                If ruppasx2 = 6 Then
                                    If keta1a.Substring(va, 1) = "+" Or keta1a.Substring(va, 1) = "-" Then
                                        rupb = sq + 5 - 14
                                    End If
                                End If

                            Next
                            ' In this branch the overline ends move with the centred numerator.
                            ' rupa includes l, and testing rupa > rupb + l is the same comparison
                            ' as in the longer-numerator branch with l added to both sides.
                            If ruppasx2 = 6 Then
                                rupa = sq + 5 + l
                                If rupa > rupb + l And rupb > 0 Then
                                    g3.DrawLine(pen1b, ruppasx + l, yy - 11, rupb + l, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, ruppasx + l, yy - 11, rupa, yy - 11)
                                End If
                            End If

                            ' This denominator knows only two cases, letters in fonttype3 and
                            ' everything else in fonttype1, so a ^ here prints as a literal caret.
                            For uq = 0 To keta2a.Length - 1

                                If keta2a.Substring(uq, 1) >= "a" And keta2a.Substring(uq, 1) <= ("z") Then
                                    g3.DrawString(keta2a.Substring(uq, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(keta2a.Substring(uq, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * uq, 23 + yy - 12)
                                End If
                            Next

                            x7 = keta2a.ToString().Length * 13 + 5
                            g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + x7 + 13, 25 + yy - 12)

                            x = x + x7 + 7 + 5

                            x2 = x2 + keta2a.ToString().Length + 1
                        Else

                            Dim l As Integer = (keta1a.ToString().Length - keta2a.ToString().Length) * 7
                            Dim sq As Integer = xx + x + 5

                            Dim ruppasx As Integer = 0
                            Dim ruppasx2 As Integer = 0
                            Dim rupa As Integer = 0
                            Dim rupb As Integer = 0
                            Dim rupc As Integer = 0
                            For va = 0 To keta1a.Length - 1

                                If keta1a.Substring(va, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, sq, yy - 12)
                                    ruppasx = sq + 15 + 5
                                    sq = sq + 15 + 2

                                    ruppasx2 = 6
                                    rupc = 2
                                ElseIf keta1a.Substring(va, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, sq, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, sq, yy - 4)
                                    sq = sq + 14
                                ElseIf keta1a.Substring(va, 1) = "^" Then  '2
                                    g3.DrawString("2", fonttype2, Brushes.Black, sq + 4, yy - 12)
                                    sq = sq + 10
                                ElseIf keta1a.Substring(va, 1) >= "a" And keta1a.Substring(va, 1) <= ("z") Then
                                    g3.DrawString(keta1a.Substring(va, 1), fonttype3, Brushes.Black, sq, yy - 12 - 5 + 2)
                                    sq = sq + 14
                                Else
                                    g3.DrawString(keta1a.Substring(va, 1), fonttype1, Brushes.Black, sq, yy - 12)
                                    sq = sq + 14
                                End If
                                If ruppasx2 = 6 Then
                                    If keta1a.Substring(va, 1) = "+" Or keta1a.Substring(va, 1) = "-" Then
                                        rupb = sq + 5 - 14
                                    End If
                                End If

                            Next
                            If ruppasx2 = 6 Then
                                rupa = sq + 5
                                If rupa > rupb And rupb > 0 Then
                                    g3.DrawLine(pen1b, ruppasx, yy - 11, rupb, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, ruppasx, yy - 11, rupa, yy - 11)
                                End If
                            End If

                            For uq = 0 To keta2a.Length - 1

                                If keta2a.Substring(uq, 1) >= "a" And keta2a.Substring(uq, 1) <= ("z") Then
                                    g3.DrawString(keta2a.Substring(uq, 1), fonttype3, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(keta2a.Substring(uq, 1), fonttype1, Brushes.Black, xx + x + 5 + l + rupc + 15 * uq, 23 + yy - 12)
                                End If
                            Next

                            x7 = keta1a.ToString().Length * 14 + 5
                            g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + x7 + 7 + ruppasx2, 25 + yy - 12)

                            x = x + x7 + 7 + 5 + ruppasx2 - 5

                            x2 = x2 + keta1a.ToString().Length + 1
                        End If
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    x2 = x2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    x2 = x2 + 2
                End If
            End If
            ' Same break rule as gyou2. Because img3 is only 300 px wide, su must stay around 11
            ' or lower for the 27*su pixel limit to break lines before the right edge.
            If x2 >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                x5 = x
                x2 = 0
                yy = yy + y
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
        g5.Dispose()
        img5.Dispose()
    End Sub


End Class
