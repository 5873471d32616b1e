''' <summary>
''' Twelve picture boxes each reopen Form121 and run one of its numbered Mon routines, with
''' PictureBoxN calling MonN. Every handler closes the form, shows it, then calls the routine, so
''' each click acts on a freshly shown Form121. Form125 keeps no state of its own.
''' </summary>
Public Class Form125
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing a shown Form121 disposes it, so the Show below gets a new default instance
        ' through My.Forms; the Mon call comes last so it acts on that new form.
        Form121.Close()
        Form121.Show()
        Form121.Mon1()

    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon2()

    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon3()

    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form121.Close()
        Form121.Show()
        ' VB matches names regardless of case, so mon4 binds to the member however it is declared.
        Form121.mon4()

    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon5()

    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon6()

    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon8()

    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon9()

    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon10()

    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form121.Close()
        Form121.Show()
        Form121.Mon11()

    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form121.Close()
        Form121.Show()
        ' Keeps the same close, show, call order as the other handlers.
        Form121.Mon12()

    End Sub
End Class
