Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ' An empty box, like any other text that is not a whole number, is treated as out of range.
        ' Boxes are checked in order 3 to 6, and the first out-of-range one is cleared and
        ' focused, so nothing is copied unless all pass.
        Dim n As Integer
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
        ' Indexes 0 to 10 are inclusive, so eleven entries are copied and every array here needs
        ' an upper bound of at least 10.
        For i As Integer = 0 To 10 Step 1
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        ' 0 To 100 copies 101 entries.
        For i As Integer = 0 To 100 Step 1
            monstkota(i) = stkota(i)
        Next
        ' Closing disposes the default instance, so Show opens a new Form27 instead of the old
        ' one.
        Form27.Close()
        Form27.Show()


    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Call Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Call Mon12()
    End Sub

End Class
