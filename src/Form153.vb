'６問のシート（Form151 の Button2、Button7）：Form26 と同じ並び。問題ごとに見出しとモードがある
Public Class Form153
    Inherits Form82

    ''' <summary>
    ''' The question sheet uses the top of this bitmap and the answer sheet starts 1040 px lower.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim pen2b As New Pen(Color.Black, 2)

    Protected Overrides Sub Form82_Load(sender As Object, e As EventArgs)
        Dim a, x, y, su, k, kei As Integer
        Dim ban As String
        Dim siki() As String
        Dim midasi() As String = {"", "次の計算をしなさい。", "次の式を展開しなさい。", "次の式を因数分解しなさい。", "次の2次方程式を解きなさい。", "次の方程式を解きなさい。"}
        fonttype1 = fntb
        fonttype2 = fnttb
        fonttype3 = fntccb
        fonttype4 = fntTaitol2
        '途中式は Form26 と同じく monstkota(i)、(i + 10)、…、(i + 80) に
        For i = 1 To 6
            mondai(i) = Form151.mondai(i)
            moniti(i) = Form151.moniti(i)
            monkotas(i) = Form151.monkotas(i)
            monstkota(i) = Form151.monstkota0(i)
            monstkota(i + 10) = Form151.monstkota1(i)
            monstkota(i + 20) = Form151.monstkota2(i)
            monstkota(i + 30) = Form151.monstkota3(i)
            monstkota(i + 40) = Form151.monstkota4(i)
            monstkota(i + 50) = Form151.monstkota5(i)
            monstkota(i + 60) = Form151.monstkota6(i)
            monstkota(i + 70) = Form151.monstkota7(i)
            monstkota(i + 80) = Form151.monstkota8(i)
        Next
        g = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' This is the vertical offset of the answer sheet. The outer loop uses it both as a step
        ' and as a flag.
        a = 1040
        g.DrawString(Form151.TextBox7.Text, fonttype4, Brushes.Black, 100, 10)
        g.DrawString(Form151.TextBox7.Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
        g.DrawRectangle(pen1b, 740, 30, 550, 60)
        g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
        g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)

        'k = 0 は問題、k = a は解答。奇数番は左の列、偶数番は右の列
        For k = 0 To a Step a
            su = 30
            ' Text is drawn at size 30 on the question sheet and at size 35 on the answer sheet.
            If k = a Then su = 35
            For i = 1 To 6
                x = 650 * ((i + 1) Mod 2)
                ' Problems are laid out in three rows of two. For example, i = 4 gives x = 650 and
                ' y = 250 + 150 = 400, and on the answer sheet y becomes 1440.
                y = 250 * ((i - 1) \ 2) + 150 + k
                ' StrConv turns the number into full-width digits.
                ban = "(" & StrConv(i.ToString, VbStrConv.Wide) & ")"
                'モード０は番号が範囲外で、何も作られていない
                If moniti(i) <> 0 Then gyou2(x, y - 45, midasi(Form151.mkind(i)), 20)
                If moniti(i) = 1 Or moniti(i) = 2 Or moniti(i) = 22 Or moniti(i) = 4 Then
                    gyou2(x, y, ban & "  " & mondai(i), su)
                End If
                If k = a And (moniti(i) = 1 Or moniti(i) = 2) Then
                    ' For modes 1 and 2, up to three working steps are drawn 50 px apart, each
                    ' starting with "=". Empty steps are skipped, which leaves a gap at that
                    ' position.
                    If monstkota(i) <> "" Then gyou2(x + 70, y + 50, "=" & monstkota(i), 35)
                    If monstkota(i + 10) <> "" Then gyou2(x + 70, y + 100, "=" & monstkota(i + 10), 35)
                    If monstkota(i + 20) <> "" Then gyou2(x + 70, y + 150, "=" & monstkota(i + 20), 35)
                End If
                If k = a And moniti(i) = 22 Then
                    If monstkota(i) <> "" Then gyou2(x + 70, y + 50, "=" & monstkota(i), 35)
                    ' For mode 22 the second line shows monstkota(i + 20) when it is present.
                    ' Otherwise it falls back to monstkota(i + 10).
                    If monstkota(i + 20) <> "" Then
                        gyou2(x + 70, y + 100, "=" & monstkota(i + 20), 35)
                    ElseIf monstkota(i + 10) <> "" Then
                        gyou2(x + 70, y + 100, "=" & monstkota(i + 10), 35)
                    End If
                End If
                '割り算の筆算（Form26 のモード３）
                If moniti(i) = 3 And k = 0 Then gyou2(x, y, ban & "  " & mondai(i), su)
                If moniti(i) = 3 And k = a Then
                    ' kei moves the long-division work 300 px to the right of the problem.
                    kei = 300
                    gyou2(x, y, ban & mondai(i), su)
                    gyou2(x + kei + 100, y, monkotas(i), 35)
                    gyou2(x + kei + 43, y + 30, monstkota(i + 40), 35)
                    gyou2(x + kei + 100, y + 60, monstkota(i + 50), 35)
                    gyou2(x + kei + 150, y + 90, monstkota(i + 60), 35)
                    gyou2(x + kei + 150, y + 120, monstkota(i + 70), 35)
                    gyou2(x + kei + 210, y + 150, monstkota(i + 80), 35)
                    gyou2(x + kei + 210, y + 180, monstkota(i + 80), 35)
                    ' These are the underline rules of the long division, drawn under the working
                    ' rows at y + 40, y + 100 and y + 160.
                    g.DrawLine(pen2b, x + kei + 100 - 9, y + 40, x + kei + 300, y + 40)
                    g.DrawLine(pen2b, x + kei + 100 - 9, y + 100, x + kei + 300, y + 100)
                    g.DrawLine(pen2b, x + kei + 100 + 50, y + 160, x + kei + 300, y + 160)
                    ' The quotient is also written with "=" under the problem, as in the other
                    ' modes.
                    gyou2(x + 70, y + 50, "=" & monkotas(i), 35)
                End If
                '２次方程式：途中式を「=」なしで１行ずつ、なければ答えだけ
                If k = a And moniti(i) = 4 Then
                    siki = {monstkota(i), monstkota(i + 10), monstkota(i + 20), monstkota(i + 30)}
                    ' Empty steps are removed, so the remaining lines are packed 42 px apart. With
                    ' two steps they sit at y + 45 and y + 87.
                    siki = Array.FindAll(siki, Function(s) s <> "")
                    If siki.Length = 0 Then siki = {monkotas(i)}
                    For j = 0 To siki.Length - 1
                        gyou2(x + 70, y + 45 + 42 * j, siki(j), 35)
                    Next
                End If
                '連立方程式：２つの式を「{」でくくり（Form11 と同じ）、解答は右に途中式、下に２つの点
                If moniti(i) = 5 Then
                    ' The problem must contain one backslash, because both siki(0) and siki(1) are
                    ' read below.
                    siki = mondai(i).Split("\"c)
                    gyou2(x, y, ban, su)
                    Gkakko(x + 70, y + 10, 150)
                    gyou2(x + 86, y, siki(0), 15)
                    gyou2(x + 86, y + 55, siki(1), 15)
                    If k = a Then
                        For j = 0 To 3
                            ' Here the slots stay fixed by j, 42 px apart starting 40 px above the
                            ' problem, so an empty step leaves a gap.
                            If monstkota(i + 10 * j) <> "" Then gyou2(x + 340, y - 40 + 42 * j, monstkota(i + 10 * j), 15)
                        Next
                        ' The two solution values are joined with a comma in place of the
                        ' backslash.
                        gyou2(x + 100, y + 140, monkotas(i).Replace("\", ","), 35)
                    End If
                End If
            Next
        Next
        PictureBox1.Image = img
    End Sub

End Class
