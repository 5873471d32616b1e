''' <summary>
''' Twelve picture boxes each reopen Form41 and then call its matching numbered method, from Mon1
''' for PictureBox1 to Mon12 for PictureBox12. Every handler takes the same three steps on the
''' default instance of Form41, so the numbered method always runs on the form just reopened.
''' </summary>
Public Class Form45
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing the shown default instance disposes it, so the next reference to Form41 creates
        ' a new instance and does not reuse the old one.
        Form41.Close()
        Form41.Show()
        ' This runs after Show so that it acts on the newly shown instance. Calling it before
        ' Close would target the instance being thrown away.
        Form41.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form41.Close()
        Form41.Show()
        ' Visual Basic names ignore case, so the lowercase mon4 still binds to Form41's method.
        Form41.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon12()
    End Sub

End Class
