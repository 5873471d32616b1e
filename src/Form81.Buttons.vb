' Button handlers for Form81 that hand the current question data to other forms, draw a question
' sheet, and pass other buttons on to separate routines. Before Form84, Form86 or Form87 opens,
' the handlers copy monst, mkota, miti and stkota into mondai, monkotas, moniti and monstkota.
' Button12 draws a sheet onto img through g, Gyou2 and Gkakko, using the layout code in miti(1),
' and then shows img in PictureBox1, which can be copied to the clipboard. Six text boxes accept
' only typed digits. Their values must be 1 to 10 before Form86 (all six boxes) or Form87 (the
' first four) opens.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        ' Indexes 0 to 10 of the three question arrays and 0 to 100 of stkota are copied before
        ' the form opens, so it starts from the current data.
        Dim i, j As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For j = 0 To 100
            monstkota(j) = stkota(j)
        Next
        ' Closing the default instance first means Show opens a new Form84 rather than only
        ' bringing an existing one forward.
        Form84.Close()
        Form84.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim _result As DialogResult

        ' On No, or when PictureBox1 has no image yet, nothing is copied. Passing True to
        ' SetDataObject keeps the image on the clipboard after the program exits.
        _result = MessageBox.Show("クリックボードにコピーしますか？",
        "",
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Information)
        If _result = DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Each numbered button only calls its own routine. Button11 calls Mon10, so button numbers and
    ''' routine numbers do not always match.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form85.Close()
        Form85.Show()
    End Sub
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Unlike the other handlers, this one copies miti(1) to miti(20) into moniti and does not
        ' copy into mondai or monkotas.
        Dim i, j As Integer
        For j = 0 To 100
            monstkota(j) = stkota(j)
        Next
        For i = 1 To 20
            moniti(i) = miti(i)
        Next
        ' Layout 5 clears the image and draws the title itself, so the shared clear is skipped for
        ' it. Layout 4 draws its own smaller title, so only the shared title is skipped for it.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If
        ' The switch reads miti(1) while the clear above reads moniti(1). They are equal because
        ' of the copy loop just before it.
        Select Case miti(1)
            ' Each row shows the number, the question, "=" and the answer, with rows 55 pixels
            ' apart starting at y=55, so row 10 lands at y=550.
            Case 0 To 2
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
            ' Same rows as layout 0 to 2, but the answer is in its own column at x=400 instead of
            ' after an equals sign.
            Case 3
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                    Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
                Next
            ' Ten items in two columns of five, with rows 110 pixels apart at size 15. Each monst
            ' entry must hold two backslashes. If one is missing, IndexOf returns -1 and Substring
            ' throws.
            Case 4
                Dim stmon, s1, s2, s3 As String
                Dim x, p As Integer
                Gyou2(0, 0, monst(0), 15)
                For i = 1 To 5
                    s1 = ""
                    s2 = ""
                    s3 = ""
                    stmon = monst(i)
                    Gyou2(0, 110 * (i - 1) + 55, "(" & i.ToString & ") ", 15)
                    ' For "a\b\c", s1 is "a", s2 is "b" and s3 is "c". s2 is drawn at x=50 level
                    ' with s3, s1 sits above s3 at x=90, and a line is drawn 72 pixels below the
                    ' row top.
                    p = stmon.IndexOf("\")
                    s1 = stmon.Substring(0, p)
                    stmon = stmon.Substring(p + 1)
                    p = stmon.IndexOf("\")
                    s2 = stmon.Substring(0, p)
                    s3 = stmon.Substring(p + 1)
                    Gyou2(50, 110 * (i - 1) + 55 + 30, s2, 15)
                    Gyou2(90, 110 * (i - 1) + 55, s1, 15)
                    Gyou2(90, 110 * (i - 1) + 55 + 30, s3, 15)
                    g.DrawLine(pen1b, 50, 110 * (i - 1) + 55 + 72, 50 + 180, 110 * (i - 1) + 55 + 72)
                    ' The answer goes under the line only while RadioButton5 is checked, so the
                    ' same layout can be drawn with or without answers.
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (i - 1) + 55 + 60, mkota(i), 15)
                    End If
                Next
                ' x moves items 6 to 10 into the right column, and (i - 6) restarts their rows at
                ' the top.
                x = 300
                For i = 6 To 10
                    s1 = ""
                    s2 = ""
                    s3 = ""
                    stmon = monst(i)
                    Gyou2(0 + x, 110 * (i - 6) + 55, "(" & i.ToString & ") ", 15)
                    p = stmon.IndexOf("\")
                    s1 = stmon.Substring(0, p)
                    stmon = stmon.Substring(p + 1)
                    p = stmon.IndexOf("\")
                    s2 = stmon.Substring(0, p)
                    s3 = stmon.Substring(p + 1)
                    Gyou2(50 + x, 110 * (i - 6) + 55 + 30, s2, 15)
                    Gyou2(50 + x + 40, 110 * (i - 6) + 55, s1, 15)
                    Gyou2(50 + x + 40, 110 * (i - 6) + 55 + 30, s3, 15)
                    g.DrawLine(pen1b,
                   50 + x, 110 * (i - 6) + 55 + 72, 50 + x + 180, 110 * (i - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + x + 40, 110 * (i - 6) + 55 + 60, mkota(i), 15)
                    End If
                Next
            Case 5
                ' Six items, three per column, with rows 170 pixels apart. For items 4 to 6, y =
                ' -510 lifts them level with items 1 to 3: item 4 gets 170*4-100-510 = 70, the
                ' same as item 1's 170*1-100.
                Dim x, y As Integer
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For i = 1 To 6
                    If i < 4 Then
                        x = 0
                        y = 0
                    Else
                        x = 300
                        y = -510
                    End If

                    Dim y1, y2, d1, d2 As String
                    Dim z4 As Integer

                    ' monst(i) and mkota(i) are each split at their first backslash. The two
                    ' question parts go on separate lines, and the two answer parts are joined
                    ' with a comma at size 30.
                    y1 = monst(i) : z4 = y1.IndexOf("\")
                    d1 = y1.Substring(0, z4) : d2 = y1.Substring(z4 + 1)
                    y2 = mkota(i) : z4 = y2.IndexOf("\")
                    y1 = y2.Substring(0, z4) : y2 = y2.Substring(z4 + 1)

                    Gyou2(0 + x, 170 * i - 100 + y, "(" & i.ToString & ")", 20)
                    Gkakko(70 + x, 170 * i - 90 + y, 150)
                    Gyou2(86 + x, 170 * i - 100 + y, d1, 20)
                    Gyou2(86 + x, 170 * i - 100 + 55 + y, d2, 20)
                    Gyou2(100 + x, 170 * i - 100 + 110 + y, y1 & "," & y2, 30)
                Next
            ' Draws the same rows as layout 0 to 2.
            Case 22 '空欄の問題

                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
        End Select
        ' The picture is shown only after all drawing is done. The radio buttons are reset
        ' afterwards, so the drawing just made used the earlier selection.
        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' n is used only for checking. The boxes are checked in order, and the first failure stops
        ' the handler.
        Dim i, a, n As Integer
        ' An empty box or a number outside 1 to 10 clears its box, focuses it and stops
        ' before any data is copied or Form86 opens.
        If Not Int32.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox7.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox8.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If
        ' The copying happens only after all six boxes pass.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For a = 0 To 100
            monstkota(a) = stkota(a)
        Next
        ' As with Form84, closing first makes Show open a new Form86.
        Form86.Close()
        Form86.Show()
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) _
     Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress,
    TextBox7.KeyPress, TextBox8.KeyPress

        ' Only 0 to 9 and Backspace get through. Every other key, including minus, is marked
        ' handled and dropped, so a negative number cannot be typed.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
           e.KeyChar <> ControlChars.Back Then
            '押されたキーが 0～9でない場合は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Only TextBox3 to TextBox6 are checked here. TextBox7 and TextBox8 may be empty or out of
    ''' range when Form87 opens.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim i, a, n As Integer
        If Not Int32.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Int32.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For a = 0 To 100
            monstkota(a) = stkota(a)
        Next
        ' Closing first makes Show open a new Form87 with the data just copied.
        Form87.Close()
        Form87.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
