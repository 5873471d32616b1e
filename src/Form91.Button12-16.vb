' Redraws the current question set onto the shared bitmap and shows it in PictureBox1, choosing
' the layout by the kind held in miti(1). Button13 and Button14 check the setting boxes, copy the
' question, answer and kind arrays into the mon* arrays, and then reopen Form96 or Form97.
' TextBox_KeyPress limits those boxes to digits. Button15 and Button16 hand off to Mon11 and
' Mon12.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form
    'PictureBox　描画パラメータ

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim maxstr, moji, st1, st2, s1, s2 As String
        Dim i, j, k, n As Integer

        'それぞれ一時的に保管
        For j = 0 To 100
            ' stkota is copied over indices 0 to 100, so both arrays need at least 101 elements.
            monstkota(j) = stkota(j)
        Next j

        For j = 1 To 20
            moniti(j) = miti(j)
        Next j

        ' Kind 5 clears the area and draws its own title, so it is skipped here to avoid drawing
        ' twice.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            Gyou2(0, 0, monst(0), 25)
        End If

        Select Case miti(1)
            Case 0 To 2
                For i = 1 To 10
                    ' Each row sits 55 pixels lower than the last. For example, i = 3 gives y =
                    ' 165, and ten rows fill y = 55 to 550 inside the cleared 610 pixel area.
                    Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 25)
                Next i

            'カッコ問題
            Case 3
                For j = 1 To 10
                    Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " & monst(j), 25)
                    ' In this kind the answer goes in its own column at x = 400 instead of after
                    ' an equals sign.
                    Gyou2(400, 55 * (j - 1) + 55, mkota(j), 25)
                Next j

            '位取り
            Case 4

                ' This kind clears the title drawn at size 25 above and draws it again at
                ' size 15.
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 15)
                For j = 1 To 5
                    st1 = "" : st2 = "" : s1 = "" : moji = monst(j)
                    Gyou2(0, 110 * (j - 1) + 55, "(" + j.ToString + ") ", 15)
                    ' monst(j) must hold two backslashes. For "a\b\c", st1 = "a", st2 = "b" and s1
                    ' = "c". With fewer than two, IndexOf returns -1 and Substring throws.
                    k = moji.IndexOf("\")
                    st1 = moji.Substring(0, k)
                    moji = moji.Substring(k + 1)
                    k = moji.IndexOf("\")
                    st2 = moji.Substring(0, k)
                    s1 = moji.Substring(k + 1)
                    ' st2 is drawn at x = 50 on the lower line. st1 and s1 are stacked at x = 90,
                    ' with a rule 72 pixels below the row top. Answers are drawn only if
                    ' RadioButton5 was already checked before this click.
                    Gyou2(50, 110 * (j - 1) + 55 + 30, st2, 15)
                    Gyou2(90, 110 * (j - 1) + 55, st1, 15)
                    Gyou2(90, 110 * (j - 1) + 55 + 30, s1, 15)
                    g.DrawLine(pen1b, 50, 110 * (j - 1) + 55 + 72, 230, 110 * (j - 1) + 55 + 72)
                    If RadioButton5.Checked Then Gyou2(90, 110 * (j - 1) + 55 + 60, mkota(j), 15)
                Next j
                ' Items 6 to 10 go in a second column 300 pixels to the right, and their rows
                ' restart at the top.
                i = 300
                For j = 6 To 10
                    st1 = "" : st2 = "" : s1 = "" : moji = monst(j)
                    Gyou2(0 + i, 110 * (j - 6) + 55, "(" + j.ToString + ") ", 15)
                    k = moji.IndexOf("\")
                    st1 = moji.Substring(0, k)
                    moji = moji.Substring(k + 1)
                    k = moji.IndexOf("\")
                    st2 = moji.Substring(0, k)
                    s1 = moji.Substring(k + 1)
                    Gyou2(50 + i, 110 * (j - 6) + 55 + 30, st2, 15)
                    Gyou2(50 + i + 40, 110 * (j - 6) + 55, st1, 15)
                    Gyou2(50 + i + 40, 110 * (j - 6) + 55 + 30, s1, 15)
                    g.DrawLine(pen1b, 50 + i, 110 * (j - 6) + 55 + 72, 50 + i + 180, 110 * (j - 6) + 55 + 72)
                    If RadioButton5.Checked Then Gyou2(50 + i + 40, 110 * (j - 6) + 55 + 60, mkota(j), 15)
                Next j

            'Kskけいさん
            Case 5

                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                ' Items 4 to 6 shift right by 300 and up by 510. This puts j = 4 at y =
                ' 170*4-100-510 = 70, the same height as j = 1.
                For j = 1 To 6
                    If j < 4 Then
                        i = 0 : k = 0
                    Else
                        i = 300 : k = -510
                    End If
                    maxstr = monst(j)
                    ' Both monst(j) and mkota(j) must contain a backslash. Each is split at the
                    ' first one, and the answer halves are drawn joined by a comma.
                    n = maxstr.IndexOf("\")
                    st1 = maxstr.Substring(0, n)
                    s1 = maxstr.Substring(n + 1)
                    maxstr = mkota(j)
                    n = maxstr.IndexOf("\")
                    st2 = maxstr.Substring(0, n)
                    s2 = maxstr.Substring(n + 1)
                    Gyou2(0 + i, 170 * j - 100 + k, "(" & j.ToString & ")", 20)
                    Gkakko(70 + i, 170 * j - 90 + k, 150)
                    Gyou2(86 + i, 170 * j - 100 + k, st1, 20)
                    Gyou2(86 + i, 170 * j - 100 + 55 + k, s1, 20)
                    Gyou2(100 + i, 170 * j - 100 + 110 + k, st2 + "," + s2, 30)
                Next j

            '複数式
            Case 22

                For j = 1 To 10
                    Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 25)
                Next j

        End Select
        ' Assigning img shows everything drawn through g on the picture box.
        PictureBox1.Image = img

        ' After the answers are shown, the button hides and the radio choice moves to
        ' RadioButton5.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim i, n As Integer

        ' An empty box, and values outside 1 to 10, are rejected one box at a
        ' time. Text that is not a number is rejected too.
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox7.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox8.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If

        ' Indices 0 to 10 of the question, answer and kind arrays are copied into mondai, monkotas
        ' and moniti before Form96 is opened.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next i

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next i

        ' Closing first means Show brings up a fresh default instance instead of bringing an
        ' existing one forward.
        Form96.Close()
        Form96.Show()

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' Only digits and Backspace are let through. Pasted text bypasses this filter, so the
        ' TryParse checks in Button13 and Button14 still reject non-numbers.
        If e.KeyChar < CChar("0") OrElse CChar("9") < e.KeyChar Then
            If e.KeyChar <> ControlChars.Back Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim i, n As Integer

        ' Button14 checks only TextBox3 to TextBox6. TextBox7 and TextBox8 are left unchecked
        ' here.
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        ' This is the same copy as in Button13, taken just before Form97 is reopened.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next i

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next i

        Form97.Close()
        Form97.Show()

    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' Button15 and Button16 only forward to Mon11 and Mon12.
        Mon11()
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Mon12()
    End Sub

End Class
