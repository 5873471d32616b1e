Public Class Form135
    ''' <summary>
    ''' Each of the twelve click handlers follows one pattern and differs only in the numbered
    ''' method it calls on Form131: picture box N calls MonN.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing before showing shuts any open copy first, so through Visual Basic's default form
        ' instance the later Show and Mon1 reach a newly created Form131, not the old one with its
        ' prior state.
        Form131.Close()
        Form131.Show()
        ' Mon1 runs after Show, so it acts on the form already on screen.
        Form131.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form131.Close()
        Form131.Show()
        ' Visual Basic identifiers ignore case, so the lower-case spelling has no effect on the
        ' call.
        Form131.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form131.Close()
        Form131.Show()
        Form131.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form131.Close()
        Form131.Show()
        ' A new picture box would need its own handler with the same Close, Show, call order.
        Form131.Mon12()
    End Sub
End Class
