''' <summary>
''' Twelve picture boxes each reopen Form31 and then call one of its numbered routines, Mon1 to
''' Mon12, matching the box that was clicked. All twelve handlers follow the same three steps, so a
''' new box needs only its own handler calling the matching routine.
''' </summary>
Public Class Form35
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Form31 is the default instance, so after Close disposes a shown form, the next reference
        ' gets a new one, and Show displays it cleared.
        Form31.Close()
        Form31.Show()
        ' Mon1 is called after Show, so its work lands on the visible, new Form31.
        Form31.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form31.Close()
        Form31.Show()
        ' Visual Basic ignores case, so mon4 binds to the same member however Form31 spells it.
        Form31.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form31.Close()
        Form31.Show()
        ' The call order matches the other handlers: Mon12 runs after Show.
        Form31.Mon12()
    End Sub
End Class
