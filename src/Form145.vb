''' <summary>
''' Lets the user pick one of twelve pictures to reopen Form141 in a chosen state: picture box N
''' resets Form141, shows it, then calls its method MonN. Every handler repeats these three steps,
''' and only the method called differs.
''' </summary>
Public Class Form145

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        ' Closing the default instance disposes any open Form141, so the next Show works on a
        ' freshly created instance rather than one left in an earlier state.
        Form141.Close()
        Form141.Show()
        ' MonN runs only after Show, so it acts on the form already on screen.
        Form141.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon3()

    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click

        Form141.Close()
        Form141.Show()
        ' VB names are case-insensitive, so the lowercase name matches like the others.
        Form141.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form141.Close()
        Form141.Show()
        Form141.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form141.Close()
        Form141.Show()
        ' A new picture needs its own handler with the same Close, Show, call order.
        Form141.Mon12()
    End Sub
End Class
