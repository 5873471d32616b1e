''' <summary>
''' Twelve picture boxes act as selectors; each click reopens Form111 and then calls the matching
''' numbered Mon method on it, so the picture index picks which routine runs.
''' </summary>
Public Class Form115
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Close comes first because closing an open default form instance disposes it, and the
        ' next reference to Form111 creates a new one, so Show displays a fresh form.
        Form111.Close()
        Form111.Show()
        ' The Mon call follows Show so it acts on the displayed instance; calling it before Close
        ' would be lost with the disposed form.
        Form111.Mon1()

    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon2()

    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon3()


    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form111.Close()
        Form111.Show()
        ' Visual Basic names are case-insensitive, so the lowercase spelling binds normally.
        Form111.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon11()
    End Sub

    ''' <summary>
    ''' Same reopen-then-call order; picture 12 maps to Mon12.
    ''' </summary>
    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form111.Close()
        Form111.Show()
        Form111.Mon12()
    End Sub
End Class
