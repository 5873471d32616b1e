''' <summary>
''' Lets the user pick one of twelve pictures, each tied by its number to a matching method on
''' Form101. Every handler runs the same steps on Form101's default instance: close it, show it,
''' then call the chosen method, so that method acts on a visible form.
''' </summary>
Public Class Form105
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing first shuts any window left open by an earlier pick. Once the default instance
        ' is closed and disposed, the next reference creates a new one.
        Form101.Close()
        Form101.Show()
        ' This runs after Show, so its work lands on the displayed form.
        Form101.Mon1()
    End Sub
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon2()
    End Sub
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon3()
    End Sub
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form101.Close()
        Form101.Show()
        ' Visual Basic names are case-insensitive, so the lowercase spelling resolves normally.
        Form101.mon4()
    End Sub
    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon5()
    End Sub
    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon6()
    End Sub
    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon7()
    End Sub
    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon8()
    End Sub
    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon9()
    End Sub
    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon10()
    End Sub
    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon11()
    End Sub
    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form101.Close()
        Form101.Show()
        Form101.Mon12()
    End Sub
End Class
