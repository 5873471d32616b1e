' Checks that number boxes hold whole numbers from 1 to 10, then copies the current arrays into
' their mon-prefixed counterparts and reopens a second form. Button13 checks TextBox3 to TextBox8
' and opens Form36, while Button14 checks only TextBox3 to TextBox6 and opens Form37. The KeyPress
' handler limits typing in these boxes to digits and backspace, and OutOfRange applies the 1 to 10
' test. Buttons 15 and 16 only call Mon11 and Mon12.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' An empty box is out of range too. The first box outside 1 to 10 stops the
        ' click and is cleared and focused, while the other boxes keep their values.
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
        If OutOfRange(TextBox7.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox8.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If

        ' The bounds are inclusive, so 11 elements of each array are copied here and 101 below;
        ' every array must have an upper bound of at least 10, or 100 for the second loop.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing before showing makes the form open anew with the copied data rather than merely
        ' staying as it was.
        Form36.Close()
        Form36.Show()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object,
    e As KeyPressEventArgs) Handles _
    TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, _
    TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' Only digits and backspace get through, so "0" or "11" can still be typed; the click
        ' handlers reject them through OutOfRange.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso _
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ' Unlike Button13, TextBox7 and TextBox8 are not checked before Form37 opens.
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

        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form37.Close()
        Form37.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Call Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Call Mon12()
    End Sub

    Private Function OutOfRange(text As String) As Boolean
        Dim n As Integer
        ' Unparsable text, including an empty box, counts as out of range; "007" parses to 7 and
        ' passes, while "011" parses to 11 and fails.
        Return Not Integer.TryParse(text, n) OrElse n < 1 OrElse n > 10
    End Function
End Class
