' Builds sheets of ten quadratic equations of the form (expression)^2 = 0 and draws them onto the
' shared image shown in PictureBox1. Mon11 and Mon12 each fill monst (title in slot 0, problems in
' 1 to 10), mkota (answers) and stkota (step texts at offsets 0, 10, 20 and 30 from each problem
' number), and set miti(1) to choose a layout. Button12 later redraws the same arrays with answers
' in the layout miti(1) names. The hand-off buttons copy monst, mkota, miti and stkota into
' mondai, monkotas, moniti and monstkota before reopening a target form, so a sheet must be
' generated before any hand-off. Numbers are passed to Gyou2 wrapped in markers such as & and #.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each problem is the variable plus a signed &amp;-wrapped value b*b*a, squared and set to 0.
    ''' The answer is the variable equal to |b| followed by &amp;a&amp;, with the opposite sign.
    ''' Every value a can take is square-free, so b*b is the whole square factor of b*b*a, and |b|
    ''' with a is already the simplest split.
    ''' </summary>
    Sub Mon11()
        Dim a, b As Integer
        Dim c, d, e, f As String
        Dim i As Integer
        syoki()
        ' Layout 3 makes Button12 redraw problems at x 0 and answers in a second column at x 400.
        miti(1) = 3
        ' Clearing to white first stops the previous sheet's text showing under the new one.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"
        i = 1
        Do
            c = ""
            d = ""
            e = ""
            f = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    c = "x"
                Case 1
                    c = "y"
                Case 2
                    c = "a"
            End Select
            ' a comes from ten square-free values and b from ±1 to ±10, retried until b*b*a is
            ' below 100; a=7, b=-3 gives 63 and is kept, while a=30, b=2 gives 120 and is redrawn.
            Do
                Select Case rnd.Next(0, 10)
                    Case 0
                        a = 2
                    Case 1
                        a = 3
                    Case 2
                        a = 5
                    Case 3
                        a = 6
                    Case 4
                        a = 7
                    Case 5
                        a = 10
                    Case 6
                        a = 14
                    Case 7
                        a = 15
                    Case 8
                        a = 21
                    Case 9
                        a = 30
                End Select

                b = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
            Loop While b * b * a >= 100

            ' Example a=7, b=-3 takes the first case: f becomes "x=3&7&" and d becomes "-&63&".
            ' b=1 and b=-1 drop the coefficient 1, and for b>1 the minus in f comes from -b.
            f = c & "="

            Select Case b
                Case Is < -1
                    f = f & (-1 * b).ToString & "&" & a.ToString & "&"
                    d = "-&" & (b * b * a).ToString & "&"
                Case -1
                    f = f & "&" & a.ToString & "&"
                    d = "-&" & (b * b * a).ToString & "&"
                Case 0
                    f = f & "0"
                    d = ""
                Case 1
                    f = f & "-&" & a.ToString & "&"
                    d = "+&" & (b * b * a).ToString & "&"
                Case Is > 1
                    f = f & (-1 * b).ToString & "&" & a.ToString & "&"
                    d = "+&" & (b * b * a).ToString & "&"
            End Select

            ' Slot i+10 holds the bracketed expression set to 0 and slot i+20 the answer; slots i
            ' and i+30 stay blank.
            e = "(" & c & d & ")^=0"

            monst(i) = e
            mkota(i) = f
            stkota(i) = ""
            stkota(i + 10) = c & d & "=0"
            stkota(i + 20) = f
            stkota(i + 30) = ""

            i = i + 1
        Loop Until i > 10
        ' Rows sit 55 pixels apart from y 55, so the tenth row starts at y 550 inside the
        ' 610-pixel cleared area; answers are drawn only while RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next


        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Each problem is (&amp;a&amp;v ∓ &amp;b&amp;)^=0 for two different square-free values a and
    ''' b, so the answer is ±√(b/a). n writes it as a reduced c√f/d form, and stkota slot cnt+20
    ''' writes it as the reduced fraction b/a.
    ''' </summary>
    Sub Mon12()
        Dim a, b, c, d, e, f, h As Integer
        Dim i, j, k, l, m, n As String
        Dim k2, l2, cnt As Integer
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"
        cnt = 1
        Do
            i = ""
            j = ""
            k = ""
            l = ""
            m = ""
            n = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    i = "x"
                Case 1
                    i = "y"
                Case 2
                    i = "a"
            End Select
            ' The outer loop redraws the pair whenever the square-free part f reaches 100; a=14,
            ' b=15 gives 210 and is redrawn.
            Do
                ' Redrawing until a and b differ keeps the two &-wrapped terms from being equal.
                Do
                    Select Case rnd.Next(0, 10)
                        Case 0
                            a = 2
                        Case 1
                            a = 3
                        Case 2
                            a = 5
                        Case 3
                            a = 6
                        Case 4
                            a = 7
                        Case 5
                            a = 10
                        Case 6
                            a = 14
                        Case 7
                            a = 15
                        Case 8
                            a = 21
                        Case 9
                            a = 30
                    End Select

                    Select Case rnd.Next(0, 10)
                        Case 0
                            b = 2
                        Case 1
                            b = 3
                        Case 2
                            b = 5
                        Case 3
                            b = 6
                        Case 4
                            b = 7
                        Case 5
                            b = 10
                        Case 6
                            b = 14
                        Case 7
                            b = 15
                        Case 8
                            b = 21
                        Case 9
                            b = 30
                    End Select

                Loop Until a <> b
                ' k is the sign inside the brackets and l the answer's sign, always the opposite
                ' one.
                If rnd.Next(0, 2) < 1 Then
                    k = "-"
                    l = ""
                Else
                    k = "+"
                    l = "-"
                End If

                ' c and d start as b and a. The loop keeps the largest k2 up to 30 that divides
                ' both, which is their greatest common divisor because neither exceeds 30. Each /
                ' below divides exactly, so converting back to Integer loses nothing.
                c = b
                d = a
                e = 1

                For k2 = 1 To 30
                    If c Mod k2 = 0 And d Mod k2 = 0 Then
                        e = k2
                    End If
                Next
                c = c / e
                d = d / e

                ' The reduced product's root over d equals the root of b/a. e becomes the largest
                ' l2 whose square divides the product, so f is the square-free part left under the
                ' root and e the factor moved outside it.
                c = c * d
                e = 1
                For l2 = 1 To 30
                    If c Mod (l2 * l2) = 0 Then
                        e = l2
                    End If
                Next
                f = c / e / e
                h = e
                ' The outside factor and the denominator d are then reduced by their own common
                ' divisor.
                c = h
                d = d
                e = 1

                For k2 = 1 To 30
                    If c Mod k2 = 0 And d Mod k2 = 0 Then
                        e = k2
                    End If
                Next
                c = c / e
                d = d / e
            Loop Until f < 100

            m = "(&" & a.ToString & "&" & i & k & "&" & b.ToString & "&)^=0"
            n = i & "="

            ' Example a=6, b=10: the divisor 2 leaves 5 and 3, and the product 15 has no square
            ' factor. That gives f=15, c=1, d=3, so with k="-" the answer is "x=#√15/3#".
            If d = 1 Then
                If c = 1 Then
                    n = n & l & "&" & f.ToString & "&"
                Else
                    n = n & l & c.ToString & "&" & f.ToString & "&"
                End If
            Else
                If c = 1 Then
                    n = n & l & "#√" & f.ToString & "/" & d.ToString & "#"
                Else
                    n = n & l & "#" & c.ToString & "√" & f.ToString & "/" & d.ToString & "#"
                End If
            End If

            monst(cnt) = m
            mkota(cnt) = n
            stkota(cnt) = ""
            stkota(cnt + 10) = "&" & a.ToString & "&" & i & k & "&" & b.ToString & "&=0"

            ' a and b are cut by their greatest common divisor for the fraction form; a=6, b=10
            ' becomes "¶#5/3#" after the variable and sign.
            e = 1
            For l2 = 1 To 30
                If a Mod l2 = 0 And b Mod l2 = 0 Then
                    e = l2
                End If
            Next
            a = a / e
            b = b / e
            stkota(cnt + 20) = i & "=" & l & "¶#" & b.ToString & "/" & a.ToString & "#"
            If a = 1 Then
                stkota(cnt + 20) = i & "=" & l & "&" & b.ToString & "&"
            End If

            ' Slot cnt+30 keeps the root form only when it differs from the fraction form. When a
            ' divides b, as with a=2, b=6, both read the sign l then "&3&", so the slot is left
            ' blank.
            If stkota(cnt + 20) = n Then
                stkota(cnt + 30) = ""
            Else
                stkota(cnt + 30) = n
            End If

            cnt = cnt + 1
        Loop Until cnt > 10

        Gyou2(0, 0, monst(0), 15)
        For k2 = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (k2 - 1) + 55, "(" & k2.ToString & ") " & monst(k2), 30)
                Gyou2(400, 55 * (k2 - 1) + 55, mkota(k2), 30)
            Else
                Gyou2(0, 55 * (k2 - 1) + 55, "(" & k2.ToString & ") " & monst(k2), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Copies slots 0 to 10 of the title, problems, answers and layout, and slots 0 to 100 of
    ''' stkota, so the hand-off arrays need at least 11 and 101 elements. Closing Form132 before
    ''' Show replaces an open window with a newly opened one.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form132.Close()
        Form132.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10_Click, opening Form133.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form133.Close()
        Form133.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10_Click, opening Form134.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form134.Close()
        Form134.Show()
    End Sub

    ''' <summary>
    ''' Passing True to SetDataObject keeps the image on the clipboard after the application exits;
    ''' nothing is copied while PictureBox1 has no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim r As DialogResult

        r = MessageBox.Show("クリックボードにコピーしますか？", "",
            MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If r = DialogResult.Yes Then
            'イメージをクリップボードにコピーする
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                    'メッセージボックスを表示する
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub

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
        mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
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
    ''' No arrays are copied before Form135 opens, unlike the other form-opening handlers.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form135.Close()
        Form135.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current sheet with answers in the layout held in miti(1). This handler copies
    ''' moniti slots 1 to 20 and leaves slot 0 alone, unlike the 0 to 10 copied by the other
    ''' hand-offs.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim i, i0, i1, i2 As Integer
        Dim a, j, b1, b2, c1, c2 As String

        For i = 0 To 100
            monstkota(i) = stkota(i)

        Next

        For i = 1 To 20
            moniti(i) = miti(i)
        Next
        ' Layout 5 clears the image and draws its own title, so the shared clear and title are
        ' skipped. Layout 4 draws its own smaller title, so only the shared title is skipped.
        If moniti(1) = 5 Then
            GoTo sika
        End If


        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
sika:
        ' Layouts 0 to 2 and 22 join problem and answer with "=" on one line; layout 3 matches the
        ' Mon11 and Mon12 drawing with the answer column always shown.
        Select Case miti(1)
            Case 0 To 2
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
            Case 3
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                    Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
                Next
            ' Each problem must hold two "\" separators. The part before the first is drawn on the
            ' upper line at x 90, the middle part lower at x 50 and the rest lower at x 90, with a
            ' rule 72 pixels below the row top. With fewer separators IndexOf returns -1 and
            ' Substring throws ArgumentOutOfRangeException.
            Case 4
                Gyou2(0, 0, monst(0), 15)
                For i = 1 To 5
                    j = ""
                    b1 = ""
                    b2 = ""
                    a = monst(i)
                    Gyou2(0, 110 * (i - 1) + 55, "(" & i.ToString & ") ", 15)
                    i1 = a.IndexOf("\")
                    j = a.Substring(0, i1)
                    a = a.Substring(i1 + 1)
                    i1 = a.IndexOf("\")
                    b1 = a.Substring(0, i1)
                    b2 = a.Substring(i1 + 1)
                    Gyou2(50, 110 * (i - 1) + 55 + 30, b1, 15)
                    Gyou2(90, 110 * (i - 1) + 55, j, 15)
                    Gyou2(90, 110 * (i - 1) + 55 + 30, b2, 15)
                    g.DrawLine(pen1b, 50, 110 * (i - 1) + 55 + 72, 230, 110 * (i - 1) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (i - 1) + 55 + 60, mkota(i), 15)
                    End If

                Next

                ' Problems 6 to 10 repeat the arrangement shifted right by i2=300, with rows
                ' counted again from the top.
                i2 = 300

                For i = 6 To 10
                    j = ""
                    b1 = ""
                    b2 = ""
                    a = monst(i)

                    Gyou2(0 + i2, 110 * (i - 6) + 55, "(" & i.ToString & ") ", 15)
                    i1 = a.IndexOf("\")
                    j = a.Substring(0, i1)
                    a = a.Substring(i1 + 1)
                    i1 = a.IndexOf("\")
                    b1 = a.Substring(0, i1)
                    b2 = a.Substring(i1 + 1)
                    Gyou2(50 + i2, 110 * (i - 6) + 55 + 30, b1, 15)
                    Gyou2(50 + i2 + 40, 110 * (i - 6) + 55, j, 15)
                    Gyou2(50 + i2 + 40, 110 * (i - 6) + 55 + 30, b2, 15)
                    g.DrawLine(pen1b, 50 + i2, 110 * (i - 6) + 55 + 72, 50 + i2 + 180, 110 * (i - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + i2 + 40, 110 * (i - 6) + 55 + 60, mkota(i), 15)
                    End If
                Next
            ' Six problems, three per column. Problem and answer are each split at one "\". The
            ' problem parts stack 55 pixels apart beside a Gkakko bracket, and the answer parts
            ' are joined by a comma. For i=4 the offsets 300 and -510 give y 170*4-100-510 = 70,
            ' the same row as i=1.
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For i = 1 To 6
                    If i < 4 Then
                        i1 = 0
                        i2 = 0
                    Else
                        i1 = 300
                        i2 = -510
                    End If
                    a = monst(i)
                    i0 = a.IndexOf("\")
                    b1 = a.Substring(0, i0)
                    b2 = a.Substring(i0 + 1)
                    a = mkota(i)
                    i0 = a.IndexOf("\")
                    c1 = a.Substring(0, i0)
                    c2 = a.Substring(i0 + 1)
                    Gyou2(0 + i1, 170 * i - 100 + i2, "(" & i.ToString & ")", 20)
                    Gkakko(70 + i1, 170 * i - 90 + i2, 150)
                    Gyou2(86 + i1, 170 * i - 100 + i2, b1, 20)
                    Gyou2(86 + i1, 170 * i - 100 + 55 + i2, b2, 20)
                    Gyou2(100 + i1, 170 * i - 100 + 110 + i2, c1 & "," & c2, 30)
                Next

            Case 22
                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
        End Select
        PictureBox1.Image = img
        ' Hiding Button12 and checking RadioButton5 leave the form drawing answers for later
        ' sheets.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' Each of TextBox3 to TextBox8 must hold 1 to 10. The first bad box (empty too) is cleared and
    ''' focused, and nothing is handed off.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        '対象
        If OutOfRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Return
        End If
        If OutOfRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Return
        End If
        If OutOfRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Return
        End If
        If OutOfRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Return
        End If
        If OutOfRange(TextBox7.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Return
        End If
        If OutOfRange(TextBox8.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Return
        End If

        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' All six boxes passed, so the usual hand-off runs and Form136 opens.
        Form136.Close()
        Form136.Show()
    End Sub

    ''' <summary>
    ''' Blocks every typed character except digits and Backspace; empty text and values above 10 are
    ''' still left to OutOfRange.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object,
e As KeyPressEventArgs) Handles TextBox3.KeyPress,
TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only TextBox3 to TextBox6 are checked, the first bad one cleared and focused, before the
    ''' usual hand-off to Form137.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        '対象
        If OutOfRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Return
        End If
        If OutOfRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Return
        End If
        If OutOfRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Return
        End If
        If OutOfRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Return
        End If

        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form137.Close()
        Form137.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub

    ''' <summary>
    ''' True for empty text, non-integers, numbers too large for Int32 and values outside 1 to 10;
    ''' "0" and "11" are out, "10" is in.
    ''' </summary>
    Private Function OutOfRange(s As String) As Boolean
        Dim v As Integer
        Return Not Int32.TryParse(s, v) OrElse v < 1 OrElse v > 10
    End Function

End Class
