Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All four boxes are checked before anything is copied, so a rejected entry leaves the
    ''' question arrays unchanged. An empty box is rejected too.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ' Text that is not a whole number is rejected. Only values 1 to 10 get
        ' past this.
        If OutOfRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        ' Indexes 0 To 10 copy 11 items, so each array needs at least 11 slots.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        ' Copies 101 entries (0 To 100).
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Close disposes the default instance, so Show opens a new Form117.
        My.Forms.Form117.Close()
        My.Forms.Form117.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Call Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Call Mon12()
    End Sub
End Class
