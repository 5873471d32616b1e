' Handles this form's button and key events. Most buttons call a single Mon routine. Button12
' draws the current problem set with g according to miti(1). Button13 and Button14 range-check the
' input boxes and then open Form66 or Form67. Before drawing or opening, each of these three
' copies the working arrays (stkota, miti, and for the openers monst and mkota) into their
' mon-prefixed twins, so the twins hold this form's set when the next step runs. Layout types 4
' and 5 need backslash-separated fields in monst, and type 5 also needs them in mkota.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button3 to Button9 call the Mon routine with the same number, but Button11 calls mon10, so
    ''' button and routine numbers stop matching there.
    ''' </summary>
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
        mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        mon10()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' In VB, closing a default form instance disposes it, and the next reference creates a new
        ' one, so Show opens a freshly loaded Form65 rather than raising an already open window.
        Form65.Close()
        Form65.Show()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim i, j, k As Integer
        Dim tes, tes1, tes2, tes3, num1, num2, num3 As String
        Dim di As Integer

        ' monstkota takes indices 0 to 100, but moniti only takes 1 to 20 here, while Button13 and
        ' Button14 copy moniti 0 to 10.
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        For i = 1 To 20
            moniti(i) = miti(i)
        Next
        ' moniti(1) was just copied from miti(1), so this skips the clear and the header for
        ' type 5, and the header alone for type 4. Case 5 does both itself; case 4 draws its own header.
        If moniti(1) = 5 Then GoTo a5
        ' The white fill covers 600 by 610, the whole area the layouts below draw in.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
a5:
        Select Case miti(1)
            ' Each row is 55 pixels below the last and the header takes the first 55, so item 1
            ' lands at y 55 and item 10 at y 550.
            Case 0 To 2
                For i = 1 To 10
                    Gyou2(0, (55 * (i - 1)) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
            Case 3
                For i = 1 To 10
                    Gyou2(0, (55 * (i - 1)) + 55, "(" & i.ToString & ") " & monst(i), 25)
                    ' The answer goes in its own column at x 400 instead of after an equals sign.
                    Gyou2(400, (55 * (i - 1)) + 55, mkota(i), 25)
                Next
            Case 4
                '問題の作成　4×2段
                Gyou2(0, 0, monst(0), 15)
                For i = 1 To 5
                    num1 = "" : num2 = "" : num3 = ""
                    tes = monst(i)
                    Gyou2(0, (110 * (i - 1)) + 55, "(" & i.ToString & ") ", 15)
                    ' Each monst(i) must hold at least two backslashes: "a\b\c" gives num1 "a",
                    ' num2 "b", num3 "c". With fewer, IndexOf returns -1 and Substring throws.
                    k = tes.IndexOf("\")
                    num1 = tes.Substring(0, k)
                    tes = tes.Substring(k + 1)
                    k = tes.IndexOf("\")
                    num2 = tes.Substring(0, k)
                    num3 = tes.Substring(k + 1)
                    Gyou2(50, (110 * (i - 1)) + 55 + 30, num2, 15)
                    Gyou2(50 + 40, (110 * (i - 1)) + 55, num1, 15)
                    Gyou2(50 + 40, (110 * (i - 1)) + 55 + 30, num3, 15)
                    g.DrawLine(pen1b, 50, (110 * (i - 1)) + 55 + 72, (50 + 180), (110 * (i - 1)) + 55 + 72)
                    ' Answers appear only if RadioButton5 was already checked when drawing
                    ' started. The switch to RadioButton5 at the end of this handler affects only
                    ' the next draw.
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + 40, (110 * (i - 1)) + 55 + 60, mkota(i), 15)
                    End If
                Next
                '問題の作成　4×2段
                j = 300
                For i = 6 To 10
                    num1 = "" : num2 = "" : num3 = ""
                    tes = monst(i)
                    Gyou2(0 + j, 110 * (i - 6) + 55, "(" & i.ToString & ") ", 15)
                    k = tes.IndexOf("\")
                    num1 = tes.Substring(0, k)
                    tes = tes.Substring(k + 1)
                    k = tes.IndexOf("\")
                    num2 = tes.Substring(0, k)
                    num3 = tes.Substring(k + 1)
                    Gyou2(50 + j, 110 * (i - 6) + 55 + 30, num2, 15)
                    Gyou2(50 + j + 40, 110 * (i - 6) + 55, num1, 15)
                    Gyou2(50 + j + 40, 110 * (i - 6) + 55 + 30, num3, 15)
                    g.DrawLine(pen1b, 50 + j, (110 * (i - 6)) + 55 + 72, (50 + j + 180), (110 * (i - 6)) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + j + 40, 110 * (i - 6) + 55 + 60, mkota(i), 15)
                    End If
                Next
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For i = 1 To 6
                    '６段の計算
                    If i < 4 Then : j = 0 : k = 0 : Else : j = 300 : k = -510 : End If
                    tes = monst(i)
                    ' Only the first backslash splits here: monst(i) gives the two stacked values
                    ' beside the bracket, and mkota(i) gives the two parts joined by a comma
                    ' below. Either string without a backslash makes Substring throw.
                    di = tes.IndexOf("\")
                    tes1 = tes.Substring(0, di)
                    tes3 = tes.Substring(di + 1)
                    tes = mkota(i)
                    di = tes.IndexOf("\")
                    tes2 = tes.Substring(0, di)
                    tes = tes.Substring(di + 1)

                    Gyou2(0 + j, 170 * i - 100 + k, "(" & i.ToString & ")", 20)
                    Gkakko(70 + j, 170 * i - 90 + k, 150)
                    Gyou2(86 + j, 170 * i - 100 + k, tes1, 20)
                    Gyou2(86 + j, 170 * i - 100 + 55 + k, tes3, 20)
                    ' This layout draws the answer line whatever RadioButton5 is set to.
                    Gyou2(100 + j, 170 * i - 100 + 110 + k, tes2 & "," & tes, 30)
                Next
            ' Type 22 draws the same rows as types 0 to 2, after the usual clear and header.
            Case 22
                For i = 1 To 10
                    Gyou2(0, (55 * (i - 1)) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next

        End Select

        ' Afterwards Button12 is hidden, and the radio buttons are set so RadioButton5 is checked
        ' and RadioButton6 is not.
        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim i, n As Integer
        ' The first box that is empty or outside 1 to 10 is cleared and focused, and the boxes
        ' after it are not checked. A number too long for Integer is rejected too.
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = "" : TextBox3.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = "" : TextBox4.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = "" : TextBox5.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = "" : TextBox6.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox7.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = "" : TextBox7.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox8.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = "" : TextBox8.Focus() : Exit Sub
        End If
        ' Copies are made only after every box has passed, so a rejected input leaves the
        ' mon-prefixed arrays untouched.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' As with Form65, Close followed by Show recreates the default Form66 instance.
        Form66.Close()
        Form66.Show()

    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
        TextBox8.KeyPress,
        TextBox7.KeyPress,
        TextBox6.KeyPress,
        TextBox5.KeyPress,
        TextBox4.KeyPress,
        TextBox3.KeyPress
        ' Only digits and backspace get through from the keyboard. Text arriving another way, such
        ' as a paste, still has to pass the TryParse checks.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim i, n As Integer
        ' Only TextBox3 to TextBox6 are checked here, so the values in TextBox7 and TextBox8 do
        ' not stop Form67 from opening.
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = "" : TextBox3.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = "" : TextBox4.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = "" : TextBox5.Focus() : Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = "" : TextBox6.Focus() : Exit Sub
        End If
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Form67 is also closed before Show, so it is recreated rather than reused.
        Form67.Close()
        Form67.Show()

    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
