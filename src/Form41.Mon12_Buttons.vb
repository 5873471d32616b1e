' Builds sets of practice problems on a shared drawing surface and hands them on to other forms.
' Each numbered button calls one problem generator. Mon12, the generator defined here, fills monst
' with problem strings and mkota and stkota with answer strings, sets a layout code in miti(1),
' draws onto g and then assigns img to PictureBox1. Button12 later redraws the same arrays with
' answers, choosing the layout from miti(1). The handlers that open Form42 to Form47 first copy
' monst, mkota, miti and stkota into the public mon arrays, then close and reopen the target form.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public arrays with 101 slots each (indices 0 to 100), filled just before another form is
    ''' opened: moniti takes miti, monkotas takes mkota, mondai takes monst and monstkota takes
    ''' stkota.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String
    ''' <summary>
    ''' Generates ten difference-of-squares problems of the form (v+p/q)(v-p/q), where v is a random
    ''' letter and p may be negative. The expanded form is stored as the problem and the factored
    ''' form as the answer. Setting miti(1) to 22 makes Button12 redraw them through its Case 22
    ''' branch.
    ''' </summary>
    Sub Mon12()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 holds the header, which asks the learner to factorise the expression; the ten
        ' problems go in slots 1 to 10.
        monst(0) = "次の式を因数分解しなさい。"
        Dim a, b, c, d, e, f, h As Integer
        Dim xa, xb, xc, xd, xe, xk, xy As String
        Dim b1, k, kk, S As Integer
        For k = 1 To 10
            xa = ""
            xb = ""
            xc = ""
            xd = ""
            xe = ""
            xk = ""
            xy = ""
            ' Picks the variable letter used in both factors and in the expansion.
            Select Case rnd.Next(0, 3)
                Case 0
                    xc = "x"
                Case 1
                    xc = "y"
                Case 2
                    xc = "a"
            End Select
            ' a is the numerator (±1..19) and c the denominator (1..10) of the factor's constant.
            ' Both are divided by the largest S from 1 to 10 that divides both, which is enough
            ' because their common divisor cannot exceed c. For example, a = -6 and c = 4 give h =
            ' 2 and the constant -3/2.
            Do
                a = rnd.Next(1, 20)
                c = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = a
                f = c
                h = 1
                For S = 1 To 10
                    If e Mod S = 0 And f Mod S = 0 Then h = S
                Next
                a = e / h
                c = f / h
                ' The second factor's constant is the negative of the first (b = -a, d = c), so
                ' the product is a difference of squares.
                b = -1 * a
                d = c
            Loop Until a * d <> b * c And d <> 1 And c <> 1

            ' A fraction is written as its sign followed by numerator/denominator between #
            ' markers; a = -3 and c = 2 give "-#3/2#".
            If c = 1 Then
                Select Case a
                    Case Is < 0
                        xa = a.ToString
                    Case Is = 0
                        xa = ""
                    Case Is > 0
                        xa = a.ToString
                End Select
            Else
                If a = 0 Then
                    xa = ""
                ElseIf a < 0 Then
                    xa = "-#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                Else
                    xa = "+#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                End If
            End If
            If d = 1 Then
                Select Case b
                    Case Is < 0
                        xb = b.ToString
                    Case Is = 0
                        xb = ""
                    Case Is > 0
                        xb = b.ToString
                End Select
            Else
                If b = 0 Then
                    xb = ""
                ElseIf b < 0 Then
                    xb = "-#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                Else
                    xb = "+#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                End If
            End If

            ' Each factor is the variable followed by its signed constant, enclosed between the Í
            ' and Ì characters; with x, a = 3 and c = 4 this yields "Íx+#3/4#ÌÍx-#3/4#Ì".
            xy = "Í" & xc & xa & "ÌÍ" & xc & xb & "Ì"

            ' The middle coefficient of the expansion is a/c + b/d over the common denominator
            ' c*d, reduced by the largest common divisor up to 100. With b = -a and d = c the
            ' numerator is 0, so xd stays empty.
            e = a * d + b * c
            f = c * d
            h = 1
            For S = 1 To 100
                If e Mod S = 0 And f Mod S = 0 Then h = S
            Next
            e = e / h
            f = f / h

            If f = 1 Then
                Select Case e
                    Case Is < -1
                        xd = e.ToString & xc
                    Case Is = -1
                        xd = "-" & xc
                    Case Is = 0
                        xd = ""
                    Case Is = 1
                        xd = "+" & xc
                    Case Is > 1
                        xd = "+" & e.ToString & xc
                End Select
            Else
                If e = 0 Then
                    xd = ""
                ElseIf e < 0 Then
                    xd = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & xc
                Else
                    xd = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & xc
                End If
            End If

            ' The constant term is a*b over c*d, here -a²/c². Since a/c is already in lowest terms
            ' the divisor found is 1, and the search up to 100 covers any c*d, which is at most
            ' 100. For example, a = 3 and c = 4 give -9/16, written "-#9/16#".
            e = a * b
            f = c * d
            h = 1
            For S = 1 To 100
                If e Mod S = 0 And f Mod S = 0 Then h = S
            Next
            e = e / h
            f = f / h
            If f = 1 Then
                Select Case e
                    Case Is < 0
                        xe = e.ToString
                    Case Is = 0
                        xe = ""
                    Case Is > 0
                        xe = "+" & e.ToString
                End Select
            Else
                If e = 0 Then
                    xe = ""
                ElseIf e < 0 Then
                    xe = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                Else
                    xe = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If
            ' The problem string is the variable, a caret, then the middle and constant terms; for
            ' x with a = 3 and c = 4 it is "x^-#9/16#".
            xk = xc & "^" & xd & xe
            xk = xc & "^" & xd & xe

            ' monst(k) holds the problem and mkota(k) the answer. stkota also holds the answer at
            ' k and is emptied at k+10 and k+20, so slots 1 to 30 are rewritten on every run.
            monst(k) = xk
            mkota(k) = xy
            stkota(k) = xy
            stkota(k + 10) = ""
            stkota(k + 20) = ""
        Next

        ' Problems are drawn 55 pixels apart starting at y = 55, so problem 10 sits at y = 550.
        ' When RadioButton5 is checked, the answer follows an equals sign on the same line.
        Gyou2(0, 0, monst(0), 15)
        For kk = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (kk - 1) + 55, "(" & kk.ToString & ") " & monst(kk) & "=" & mkota(kk), 30)
            Else
                Gyou2(0, 55 * (kk - 1) + 55, "(" & kk.ToString & ") " & monst(kk), 30)
            End If
        Next
        ' Assigning img after all drawing puts the finished sheet in PictureBox1.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies the problem, answer and layout arrays into the public mon arrays, then closes and
    ''' reopens Form42. With a default form instance, Close disposes it, so Show brings up a newly
    ''' created one.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim k As Integer
        For k = 0 To 10
            mondai(k) = monst(k)
            monkotas(k) = mkota(k)
            moniti(k) = miti(k)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)
        Next
        Form42.Close()
        Form42.Show()
    End Sub

    ''' <summary>
    ''' Same copy step as Button10_Click, but opens Form43.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim k As Integer
        For k = 0 To 10
            mondai(k) = monst(k)
            monkotas(k) = mkota(k)
            moniti(k) = miti(k)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)
        Next
        Form43.Close()
        Form43.Show()
    End Sub

    ''' <summary>
    ''' Same copy step as Button10_Click, but opens Form44.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim k As Integer
        For k = 0 To 10
            mondai(k) = monst(k)
            monkotas(k) = mkota(k)
            moniti(k) = miti(k)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)
        Next
        Form44.Close()
        Form44.Show()
    End Sub

    ''' <summary>
    ''' Asks whether to copy the displayed sheet to the clipboard. Passing True to SetDataObject
    ''' keeps the image on the clipboard after the application exits. Nothing is copied while the
    ''' picture box has no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True) : MessageBox.Show("クリックボードにコピーしました。")
            End With
        End If
    End Sub

    ''' <summary>
    ''' Buttons 1 to 9, 11, 15 and 16 each just call one generator, and the button number does not
    ''' always match the generator: Button11 runs Mon10, Button15 runs Mon11 and Button16 runs
    ''' Mon12.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Reopens Form45 without copying any arrays first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form45.Close()
        Form45.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current set with answers, choosing a layout from the code the last generator
    ''' stored in miti(1). The canvas is cleared first except for layout 5, which clears it itself.
    ''' The header is drawn at size 25 except for layout 4, which draws it at size 15. A code with
    ''' no matching case leaves only the cleared canvas and header.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim a, b, c, d, f, h As String
        Dim ark, bk, j, k As Integer

        For k = 0 To 100
            monstkota(k) = stkota(k)
        Next
        ' Only miti slots 1 to 20 are copied here, unlike slots 0 to 10 in the form-opening
        ' buttons.
        For k = 1 To 20
            moniti(k) = miti(k)
        Next
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If
        Select Case miti(1)
            Case 0, 1, 2
                For k = 1 To 10
                    Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 25)
                Next
            Case 3
                For k = 1 To 10
                    Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k), 25)
                    Gyou2(400, 55 * (k - 1) + 55, mkota(k), 25)
                Next
            ' Draws two columns of five with rows 110 pixels apart, the right column shifted 300
            ' pixels. Each problem string must hold two backslashes. The text before the first
            ' goes at x 90 on the top row, the text between them at x 50 one row down, and the
            ' text after the second at x 90 beside it. A 180-pixel line is drawn 72 pixels below
            ' the top. With fewer backslashes, IndexOf returns -1 and Substring throws.
            Case 4
                Gyou2(0, 0, monst(0), 15)
                For k = 1 To 5
                    c = ""
                    h = ""
                    d = ""
                    a = monst(k)
                    Gyou2(0, 110 * (k - 1) + 55, "(" & k.ToString & ") ", 15)
                    j = a.IndexOf("\")
                    c = a.Substring(0, j)
                    a = a.Substring(j + 1)
                    j = a.IndexOf("\")
                    h = a.Substring(0, j)
                    d = a.Substring(j + 1)
                    Gyou2(50, 110 * (k - 1) + 55 + 30, h, 15)
                    Gyou2(90, 110 * (k - 1) + 55, c, 15)
                    Gyou2(90, 110 * (k - 1) + 55 + 30, d, 15)
                    g.DrawLine(pen1b, 50, 110 * (k - 1) + 55 + 72, 50 + 180, 110 * (k - 1) + 55 + 72)
                    ' RadioButton5 is read before this handler checks it at the end, so answers
                    ' appear here only if it was already checked.
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (k - 1) + 55 + 60, mkota(k), 15)
                    End If
                Next
                ark = 300
                For k = 6 To 10
                    c = ""
                    h = ""
                    d = ""
                    a = monst(k)
                    Gyou2(0 + ark, 110 * (k - 6) + 55, "(" & k.ToString & ") ", 15)
                    j = a.IndexOf("\")
                    c = a.Substring(0, j)
                    a = a.Substring(j + 1)
                    j = a.IndexOf("\")
                    h = a.Substring(0, j)
                    d = a.Substring(j + 1)
                    Gyou2(50 + ark, 110 * (k - 6) + 55 + 30, h, 15)
                    Gyou2(50 + ark + 40, 110 * (k - 6) + 55, c, 15)
                    Gyou2(50 + ark + 40, 110 * (k - 6) + 55 + 30, d, 15)
                    g.DrawLine(pen1b, 50 + ark, 110 * (k - 6) + 55 + 72, 50 + ark + 180, 110 * (k - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + ark + 40, 110 * (k - 6) + 55 + 60, mkota(k), 15)
                    End If
                Next
            ' Draws six problems in two columns of three, 170 pixels apart. k = 4..6 are shifted
            ' 300 right and 510 up, so k = 4 starts at y = 170*4 - 100 - 510 = 70, level with k =
            ' 1. Problem and answer strings are each split at their first backslash. The problem
            ' halves are drawn 55 apart beside Gkakko, and the answer halves are joined by a comma
            ' 110 below. A string without a backslash makes Substring throw.
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For k = 1 To 6
                    If k < 4 Then
                        ark = 0
                        bk = 0
                    Else
                        ark = 300
                        bk = -510
                    End If
                    a = monst(k)
                    j = a.IndexOf("\")
                    c = a.Substring(0, j)
                    d = a.Substring(j + 1)
                    a = mkota(k)
                    j = a.IndexOf("\")
                    b = a.Substring(0, j)
                    f = a.Substring(j + 1)
                    Gyou2(0 + ark, 170 * k - 100 + bk, "(" & k.ToString & ")", 20)
                    Gkakko(70 + ark, 170 * k - 90 + bk, 150)
                    Gyou2(86 + ark, 170 * k - 100 + bk, c, 20)
                    Gyou2(86 + ark, 170 * k - 100 + 55 + bk, d, 20)
                    Gyou2(100 + ark, 170 * k - 100 + 110 + bk, b & "," & f, 30)
                Next
            Case 22
                For k = 1 To 10
                    Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 25)
                Next
        End Select
        PictureBox1.Image = img
        ' Afterwards the button is hidden and RadioButton5 is selected, so a later Mon12 run draws
        ' answers inline.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' Checks TextBox3 to TextBox8 in order, then copies the arrays as Button10_Click does and
    ''' reopens Form46.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim n As Integer
        ' An empty box fails its check too. The first out-of-range box is cleared and focused, and
        ' nothing is copied or opened.
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox7.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox8.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If
        Dim k As Integer
        For k = 0 To 10
            mondai(k) = monst(k)
            monkotas(k) = mkota(k)
            moniti(k) = miti(k)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)
        Next
        Form46.Close()
        Form46.Show()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        ' Only digits and Backspace are let through the keyboard, so typed text reaches
        ' Integer.TryParse as digits only.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Works like Button13_Click but checks only TextBox3 to TextBox6 and opens Form47; the
    ''' contents of TextBox7 and TextBox8 are not checked here.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim n As Integer
        If Not Integer.TryParse(TextBox3.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox4.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, n) OrElse n < 1 OrElse n > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        Dim k As Integer
        For k = 0 To 10
            mondai(k) = monst(k)
            monkotas(k) = mkota(k)
            moniti(k) = miti(k)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)
        Next
        Form47.Close()
        Form47.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
