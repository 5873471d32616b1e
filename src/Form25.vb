''' <summary>
''' Each of the twelve tiles reopens the quiz window Form21 and then loads one question set; the
''' tile number matches the MonN method it calls.
''' </summary>
Public Class Form25

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing a modeless Form21 disposes it, so the next reference to the default instance
        ' creates a new form; that is what gives the quiz a fresh start.
        Form21.Close()
        Form21.Show()
        ' This must come after Show. Called before Close, the set would load into the instance
        ' that is then discarded.
        Form21.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form21.Close()
        Form21.Show()
        Form21.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon12()
    End Sub
End Class
