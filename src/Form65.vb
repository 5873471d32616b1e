''' <summary>
''' Each of the twelve picture boxes reopens Form61 and then calls the one of its methods Mon1 to
''' Mon12 whose number matches the box, so the clicked picture decides which of those methods runs
''' on a newly shown Form61.
''' </summary>
Public Class Form65
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing the default instance disposes it, so the next reference to Form61 yields a new
        ' instance, and Show and the numbered call then work on that fresh form rather than one
        ' still carrying earlier state.
        Form61.Close()
        Form61.Show()
        Form61.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form61.Close()
        Form61.Show()
        ' The lowercase spelling of mon4 makes no difference, as Visual Basic resolves names
        ' regardless of case.
        Form61.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form61.Close()
        Form61.Show()
        ' Like every handler here, this calls the method only after Show.
        Form61.Mon12()
    End Sub
End Class
