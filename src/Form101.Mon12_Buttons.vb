' Generates practice problem sets, draws them onto img for PictureBox1, and passes the current set
' to follow-up forms. Generators such as Mon12 fill the shared arrays: monst holds the heading and
' problems, mkota the answers, miti(1) a layout code, and stkota step strings. Gyou2 then draws
' them. Button12 redraws the stored set with answers, in the layout that miti(1) selects. Before
' Form102, 103, 104, 106 or 107 opens, those arrays are copied into the Public mon* arrays.
' Buttons 13 and 14 first require their number boxes to hold values from 1 to 10.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshot of miti with 101 slots (0 to 100); the form-opening buttons fill slots 0 to 10, and
    ''' Button12 fills slots 1 to 20.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Snapshot of mkota (answers); slots 0 to 10 are filled before a follow-up form opens.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Snapshot of monst (heading in slot 0, problems in 1 to 10).
    ''' </summary>
    Public mondai(100) As String
    ''' <summary>
    ''' Snapshot of stkota; all 101 slots are copied each time.
    ''' </summary>
    Public monstkota(100) As String

#Region "式と展開"
    ''' <summary>
    ''' Builds ten problems of the form (bs+p)^-(bs+q)^, where bs is sisu between &amp; markers.
    ''' Each problem gets its expanded answer and three step strings, then the set is drawn.
    ''' </summary>
    Sub Mon12()
        syoki()
        ' Layout code 22 makes Button12 redraw this set as one problem and answer per row.
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim k As Integer
        Dim sisu As Integer
        Dim sa As Integer
        Dim tas As Integer
        Dim tans As Integer
        Dim as1 As String = ""
        Dim bs As String = ""
        Dim tass As String = ""
        Dim lb As String
        Dim ks As String
        ' Each pass fills slot i of monst and mkota, and slots i, i+10 and i+20 of stkota.
        ' rnd.Next(0, 10) returns 0 to 9, so sisu is always one of the ten values listed.
        For i As Integer = 1 To 10
            lb = ""
            ks = ""
            '-----------数字をランダムに選ぶ------------
            Select Case rnd.Next(0, 10)
                Case 0
                    sisu = 2
                Case 1
                    sisu = 3
                Case 2
                    sisu = 5
                Case 3
                    sisu = 6
                Case 4
                    sisu = 7
                Case 5
                    sisu = 10
                Case 6
                    sisu = 11
                Case 7
                    sisu = 13
                Case 8
                    sisu = 14
                Case 9
                    sisu = 15
            End Select

            ' tas and tans each land in -10..-1 or 1..10, because Next's upper bound is exclusive
            ' and the sign flips with even odds. The loop repeats until they differ, so tas - tans
            ' is never 0.
            Do
                tas = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then tas = -1 * tas
                tans = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then tans = -1 * tans
            Loop Until tans <> tas

            ' Positive offsets get an explicit "+" so they can follow bs directly. For example,
            ' tas=3 gives "+3" and tas=-4 gives "-4".
            Select Case tas
                Case Is < 0
                    as1 = tas.ToString
                Case 0
                    as1 = ""
                Case Is > 0
                    as1 = "+" + tas.ToString
            End Select

            Select Case tans
                Case Is < 0
                    tass = tans.ToString
                Case 0
                    tass = ""
                Case Is > 0
                    tass = "+" + tans.ToString
            End Select

            bs = "&" + sisu.ToString + "&"

            ' With sisu=2, tas=3 and tans=-2, this gives "(&2&+3)^-(&2&-2)^".
            lb = "(" + bs + as1 + ")^-(" + bs + tass + ")^"

            '--------------------------問題を作る-----------------------------------
            sa = tas * tas - tans * tans

            ' (bs+tas)^2-(bs+tans)^2 = (tas^2-tans^2) + 2(tas-tans)bs, because the bs^2 terms
            ' cancel, so sa is the constant part. sa is 0 exactly when tans = -tas, and then the
            ' answer has no constant.
            If sa = 0 Then
                ks = ""
            Else
                ks = sa.ToString
            End If

            ' k is the coefficient of bs. Because tas and tans differ, k is even and non-zero; for
            ' example, tas=3 and tans=-2 give k=10.
            k = 2 * tas - 2 * tans

            ' With no constant the answer is the bs term alone. For example, tas=4 and tans=-4
            ' give k=16, so ks is "16&sisu&".
            If sa = 0 Then
                Select Case k
                    Case Is < -1
                        ks = (2 * tas - 2 * tans).ToString + "&" + sisu.ToString + "&"
                    Case -1
                        ks = "-&" + sisu.ToString + "&"
                    Case 0
                        ks = "0"
                    Case 1
                        ks = "&" + sisu.ToString + "&"
                    Case Is > 1
                        ks = (2 * tas - 2 * tans).ToString + "&" + sisu.ToString + "&"
                End Select
            Else
                ' Otherwise the bs term follows the constant, with "+" inserted for positive k.
                ' The earlier example gives "5+10&2&".
                Select Case k
                    Case Is < -1
                        ks = ks + (2 * tas - 2 * tans).ToString + "&" + sisu.ToString + "&"
                    Case -1
                        ks = ks + "-&" + sisu.ToString + "&"
                    Case 0
                        ks = ks
                    Case 1
                        ks = ks + "+&" + sisu.ToString + "&"
                    Case Is > 1
                        ks = ks + "+" + (2 * tas - 2 * tans).ToString + "&" + sisu.ToString + "&"
                End Select
            End If

            monst(i) = lb
            mkota(i) = ks

            ' Step 1 factors the expression as a difference of squares, {A-B}{A+B}, where A and B
            ' are the two bracketed terms.
            stkota(i) = "{(" + bs + as1 + ")-(" + bs + tass + ")}{(" + bs + as1 + ")+(" + bs + tass + ")}"

            ' tass is reused here for tas+tans, this time without a leading "+".
            Select Case tas + tans
                Case Is < 0
                    tass = (tas + tans).ToString
                Case 0
                    tass = ""
                Case Is > 0
                    tass = (tas + tans).ToString
            End Select
            ' Step 2 simplifies because A-B leaves tas-tans and A+B leaves tas+tans+2bs; the
            ' example gives "5(1+2&2&)". The next three lines drop a coefficient of 1, use a bare
            ' minus for -1, and write a product with × when tas+tans is 0.
            stkota(i + 10) = (tas - tans).ToString + "(" + tass + "+2" + bs + ")"
            If (tas - tans) = 1 Then stkota(i + 10) = tass + "+2" + bs
            If (tas - tans) = -1 Then stkota(i + 10) = "-(" + (tas + tans).ToString + "+2" + bs + ")"
            If tass = "" Then stkota(i + 10) = (tas - tans).ToString + "×2" + bs

            ' Step 3 is the final answer, blanked when it equals step 2 so the same text is not
            ' shown twice.
            stkota(i + 20) = ks
            If stkota(i + 10) = ks Then stkota(i + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)

        ' Rows are 55 units apart, starting at y=55. When RadioButton5 is checked, each row also
        ' shows "=" and the answer.
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

#End Region

    ''' <summary>
    ''' Takes the snapshot first, then closes and shows Form102, so the form is shown again only
    ''' after the copy is made.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form102.Close()
        Form102.Show()
    End Sub

    ''' <summary>
    ''' Same snapshot as Button10, then Form103 is opened.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form103.Close()
        Form103.Show()
    End Sub

    ''' <summary>
    ''' Same snapshot as Button10, then Form104 is opened.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form104.Close()
        Form104.Show()
    End Sub

    ''' <summary>
    ''' Passing True to SetDataObject keeps the image on the clipboard after the application exits.
    ''' Nothing is copied while PictureBox1 has no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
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

    ''' <summary>
    ''' Button11 is wired to Mon10.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Unlike the other form-opening buttons, this one copies nothing into the snapshot arrays
    ''' first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form105.Close()
        Form105.Show()
    End Sub

    ''' <summary>
    ''' Redraws the stored set with answers in the layout that miti(1) selects. Only stkota and
    ''' miti(1..20) are copied to the snapshots; mondai and monkotas are left unchanged.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        '-----------------------前回の問題をコピーする-------------------------
        Dim mons As String
        Dim monsts As String
        Dim monst1 As String
        Dim monst2 As String
        Dim monst3 As String
        Dim mz As Integer
        Dim mz2 As Integer
        Dim mz3 As Integer

        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        For i As Integer = 1 To 20
            moniti(i) = miti(i)
        Next
        ' Layout 5 clears and titles the canvas in its own case, and layout 4 titles it at size
        ' 15, so both skip the size-25 heading here.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)

        End If
        Select Case miti(1)

            Case 0 To 2
                For i As Integer = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 25)
                Next

            ' Problems stay on the left and answers go in a separate column at x=400.
            Case 3
                For i As Integer = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 25)
                    Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
                Next

            ' Draws two columns of five with 110 units per problem; the second column is shifted
            ' right by mz2=300. Each monst(i) is split at its first backslash into monsts, then at
            ' the next into monst2 and the remainder monst1. If a backslash is missing, IndexOf
            ' returns -1 and Substring throws.
            Case 4
                Gyou2(0, 0, monst(0), 15)
                For i As Integer = 1 To 5
                    monsts = ""
                    monst2 = ""
                    monst1 = ""
                    mons = monst(i)

                    Gyou2(0, 110 * (i - 1) + 55, "(" + i.ToString + ") ", 15)

                    mz = mons.IndexOf("\")
                    monsts = mons.Substring(0, mz)
                    mons = mons.Substring(mz + 1)
                    mz = mons.IndexOf("\")
                    monst2 = mons.Substring(0, mz)
                    monst1 = mons.Substring(mz + 1)

                    ' monst2 goes at the left on the second line, monsts and monst1 sit above one
                    ' another to its right, and a line is drawn 72 units below the problem's top
                    ' with mkota(i) at 60.
                    Gyou2(50, 110 * (i - 1) + 55 + 30, monst2, 15)
                    Gyou2(90, 110 * (i - 1) + 55, monsts, 15)
                    Gyou2(90, 110 * (i - 1) + 55 + 30, monst1, 15)
                    g.DrawLine(pen1b, 50, 110 * (i - 1) + 55 + 72, 230, 110 * (i - 1) + 55 + 72)

                    Gyou2(90, 110 * (i - 1) + 55 + 60, mkota(i), 15)
                Next

                mz2 = 300
                For i As Integer = 6 To 10
                    monsts = ""
                    monst2 = ""
                    monst1 = ""
                    mons = monst(i)

                    Gyou2(0 + mz2, 110 * (i - 6) + 55, "(" + i.ToString + ") ", 15)

                    mz = mons.IndexOf("\")
                    monsts = mons.Substring(0, mz)
                    mons = mons.Substring(mz + 1)
                    mz = mons.IndexOf("\")
                    monst2 = mons.Substring(0, mz)
                    monst1 = mons.Substring(mz + 1)

                    Gyou2(50 + mz2, 110 * (i - 6) + 55 + 30, monst2, 15)
                    Gyou2(50 + mz2 + 40, 110 * (i - 6) + 55, monsts, 15)
                    Gyou2(50 + mz2 + 40, 110 * (i - 6) + 55 + 30, monst1, 15)
                    g.DrawLine(pen1b, 50 + mz2, 110 * (i - 6) + 55 + 72, 50 + mz2 + 180, 110 * (i - 6) + 55 + 72)

                    Gyou2(50 + mz2 + 40, 110 * (i - 6) + 55 + 60, mkota(i), 15)

                Next

            ' Draws six problems in two columns of three. For i>=4, mz2=300 moves right and
            ' mz3=-510 moves up three rows of 170, so i=4 lands at y=170*4-100-510=70, the same
            ' row as i=1. monst(i) and mkota(i) must each contain a backslash; they split into two
            ' problem lines and two answers joined by a comma.
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For i As Integer = 1 To 6
                    If i < 4 Then
                        mz2 = 0
                        mz3 = 0
                    Else
                        mz2 = 300
                        mz3 = -510
                    End If
                    mons = monst(i)
                    mz = mons.IndexOf("\")
                    monsts = mons.Substring(0, mz)
                    monst1 = mons.Substring(mz + 1)
                    mons = mkota(i)
                    mz = mons.IndexOf("\")
                    monst2 = mons.Substring(0, mz)
                    monst3 = mons.Substring(mz + 1)
                    Gyou2(0 + mz2, 170 * i - 100 + mz3, "(" + i.ToString + ")", 20)
                    Gkakko(70 + mz2, 170 * i - 90 + mz3, 150)
                    Gyou2(86 + mz2, 170 * i - 100 + mz3, monsts, 20)
                    Gyou2(86 + mz2, 170 * i - 100 + 55 + mz3, monst1, 20)
                    Gyou2(100 + mz2, 170 * i - 100 + 110 + mz3, monst2 + "," + monst3, 30)
                Next

            ' This is the layout code Mon12 sets; it is drawn the same way as codes 0 to 2.
            Case 22
                For i As Integer = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 25)
                Next
        End Select

        PictureBox1.Image = img
        ' Button12 hides itself and leaves RadioButton5 checked, which is the setting Mon12 reads
        ' to show answers.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' Each box must be 1 to 10. The first one empty or out of range is
    ''' cleared and focused, and nothing is passed on.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click


        ' Boxes are checked in order from 3 to 8, so each click reports at most one box.
        If Not InRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox7.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox8.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If

        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form106.Close()
        Form106.Show()
    End Sub

    ''' <summary>
    ''' Drops every key except 0 to 9 and Backspace by marking it handled. InRange is still needed
    ''' because digits alone can give "", "0" or "25".
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same checks as Button13, but only for TextBox3 to TextBox6, then the same snapshot before
    ''' Form107 is reopened.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click

        If Not InRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If

        If Not InRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form107.Close()
        Form107.Show()

    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub

    ''' <summary>
    ''' TryParse fails on empty or non-numeric text, so "" and "abc" give False. "10" gives True,
    ''' while "0" and "11" fail the range test.
    ''' </summary>
    Private Function InRange(s As String) As Boolean
        Dim n As Integer
        Return Integer.TryParse(s, n) AndAlso n >= 1 AndAlso n <= 10
    End Function
End Class
