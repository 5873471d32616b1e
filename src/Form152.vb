'問題一覧（Form151 の Button1）：計算 1～72 の例と答えを縦長の一枚に２列で
Public Class Form152
    Inherits Form82

    ''' <summary>
    ''' Holds the whole list as one tall image. It is created in the load handler and then given to
    ''' PictureBox1.
    ''' </summary>
    Dim img As Bitmap

    '一覧の問題の数
    Protected Overridable Function kazu() As Integer
        Return 72
    End Function
    '一覧の i 番目の問題番号（Form151 の TextBox1～6 に入れる番号）
    Protected Overridable Function bangou(i As Integer) As Integer
        Return i
    End Function

    Protected Overrides Sub Form82_Load(sender As Object, e As EventArgs)
        Dim x, y As Integer
        fonttype1 = fntb
        fonttype2 = fnttb
        fonttype3 = fntccb
        fonttype4 = fntTaitol2
        '195、196 は２つの式を「\」でつなぐ
        For i = 1 To kazu()
            ' The backslash joining two equations is replaced with a comma and spaces, so both
            ' equations fit on one line.
            mondai(i) = Form151.mondai(i).Replace("\", ",  ")
            moniti(i) = Form151.moniti(i)
            monkotas(i) = Form151.monkotas(i).Replace("\", ",")
        Next
        ' Each row holds two problems and takes 130 px, and another 130 px is left for the title.
        ' For 72 problems that gives 36 rows, so the height is 4680 + 130 = 4810.
        img = New Bitmap(1310, 130 * ((kazu() + 1) \ 2) + 130)
        g = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        g.DrawString("問題一覧（" & bangou(1) & "～" & bangou(kazu()) & "）", fonttype4, Brushes.Black, 100, 10)
        For i = 1 To kazu()
            ' Odd i goes in the left column (x = 0) and even i in the right (x = 650). For
            ' example, i = 3 is at x = 0 and y = 130 + 100 = 230.
            x = 650 * ((i + 1) Mod 2)
            y = 130 * ((i - 1) \ 2) + 100
            gyou2(x, y, "(" & bangou(i) & ")  " & mondai(i), 22)
            '方程式（モード４、５）の答えは「x=…」なので「=」をつけない
            If moniti(i) < 4 Then
                gyou2(x + 70, y + 55, "=" & monkotas(i), 22)
            Else
                gyou2(x + 70, y + 55, monkotas(i), 22)
            End If
        Next
        ' The picture box is sized to the bitmap, so the whole list can be shown.
        PictureBox1.Size = img.Size
        PictureBox1.Image = img
    End Sub

End Class
