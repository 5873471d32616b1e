' Handles Form11's buttons and picture box. Several buttons copy monst, mkota, miti and stkota
' into mondai, monkotas, moniti and monstkota, then close and show Form14, Form16 or Form17;
' Button13 and Button14 first check that their number boxes each hold 1 to 10. Button12 redraws
' the sheet through g in a layout picked by miti(1), puts img into PictureBox1, and then hides
' itself. PictureBox1 can then copy that image to the clipboard, and the remaining buttons each
' call one of Mon1 to Mon12.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click

        ' Indices 0 to 10 are copied for the three eleven-entry sets and 0 to 100 for stkota, all
        ' before Form14 is closed and shown again.
        For n = 0 To 10
            mondai(n) = monst(n)
            monkotas(n) = mkota(n)
            moniti(n) = miti(n)
        Next n
        For j = 0 To 100
            monstkota(j) = stkota(j)
        Next j
        Form14.Close()
        Form14.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox1.Click
        ' Choosing No does nothing, and so does Yes while PictureBox1 has no image; the
        ' confirmation shows only after a copy.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
                                  "",
                                  MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Information)
        '何が選択されたか調べる 
        If result = DialogResult.Yes Then
            'PictureBox1の画像をクリップボードにコピーする
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True asks the clipboard to keep the image after the application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mon4()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    ''' <summary>
    ''' Button11, not a Button10, is the one wired to Mon10.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click

        ' Unlike Button21, Button13 and Button14, this copies no arrays before reopening its form.
        Form15.Close()
        Form15.Show()
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim i, ind, ii As Integer
        Dim mon, moni, mond, monkotai, skotai, moniti1 As String
        For j = 0 To 100
            monstkota(j) = stkota(j)
        Next j
        ' Only moniti(1) to moniti(20) are refreshed here, not moniti(0), and unlike Button21 this
        ' loop runs past index 10.
        For j = 1 To 20
            moniti(j) = miti(j)
        Next

        ' Layout 5 clears and draws its own title below, so it is skipped here. Layout 4 gets
        ' only the clear, as it draws its own title at size 15.
        If moniti(1) <> 5 Then
            '画面クリア
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)

            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)

        End If

        ' moniti(1) was just copied from miti(1), so the clear above and this Select see the same
        ' layout number. Any value not listed gets only the clear and title.
        Select Case miti(1)
            Case 0 To 2

                For k = 1 To 10
                    ' Rows are 55 apart below the title. For example, k = 3 gives y = 55 * 2 + 55
                    ' = 165, drawn as "(3) " & monst(3) & "=" & mkota(3).
                    Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 25)
                Next
            Case 3

                For k = 1 To 10
                    Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k), 25)
                    ' Layout 3 moves the answer to its own column at x = 400 instead of joining it
                    ' with "=".
                    Gyou2(400, 55 * (k - 1) + 55, mkota(k), 25)
                Next
            Case 4
                Gyou2(0, 0, monst(0), 15)

                ' Items 1 to 5 fill the left column in rows 110 apart. Each monst(j) needs at
                ' least two backslashes; with fewer, IndexOf gives -1 and Substring throws.
                For j = 1 To 5
                    moniti1 = ""
                    mond = ""
                    mon = ""
                    mond = monst(j)

                    Gyou2(0, 110 * (j - 1) + 55, "(" & j.ToString & ") ", 15)

                    ' "a\b\c" splits into moniti1 = "a", mon = "b" and mond = "c". Text after the
                    ' second backslash, including any further backslashes, stays in mond.
                    ind = mond.IndexOf("\")
                    moniti1 = mond.Substring(0, ind)
                    mond = mond.Substring(ind + 1)
                    ind = mond.IndexOf("\")
                    mon = mond.Substring(0, ind)
                    mond = mond.Substring(ind + 1)

                    ' mon sits at x = 50, left of the two stacked parts at x = 90. The rule 72
                    ' below the row top spans x = 50 to 230 under them.
                    Gyou2(50, 110 * (j - 1) + 55 + 30, mon, 15)
                    Gyou2(50 + 40, 110 * (j - 1) + 55, moniti1, 15)
                    Gyou2(50 + 40, 110 * (j - 1) + 55 + 30, mond, 15)
                    g.DrawLine(pen1b, 50, 110 * (j - 1) + 55 + 72, 50 + 180, 110 * (j - 1) + 55 + 72)

                    ' The answer at row offset 60 is drawn only while RadioButton5 is checked.
                    ' This reads the radio state from before the reset at the end of this handler.
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + 40, 110 * (j - 1) + 55 + 60, mkota(j), 15)
                    End If

                Next

                ii = 300
                ' Items 6 to 10 use j - 6 for the row, so they restart at the top in a column
                ' shifted 300 to the right. For example, j = 7 gives y = 110 * 1 + 55 = 165.
                For j = 6 To 10
                    moniti1 = ""
                    mond = ""
                    mon = ""
                    mond = monst(j)

                    Gyou2(0 + ii, 110 * (j - 6) + 55, "(" & j.ToString & ") ", 15)

                    ind = mond.IndexOf("\")
                    moniti1 = mond.Substring(0, ind)
                    mond = mond.Substring(ind + 1)
                    ind = mond.IndexOf("\")
                    mon = mond.Substring(0, ind)
                    mond = mond.Substring(ind + 1)

                    Gyou2(50 + ii, 110 * (j - 6) + 55 + 30, mon, 15)
                    Gyou2(50 + ii + 40, 110 * (j - 6) + 55, moniti1, 15)
                    Gyou2(50 + ii + 40, 110 * (j - 6) + 55 + 30, mond, 15)
                    g.DrawLine(pen1b, 50 + ii, 110 * (j - 6) + 55 + 72, 50 + ii + 180, 110 * (j - 6) + 55 + 72)

                    If RadioButton5.Checked = True Then
                        Gyou2(50 + ii + 40, 110 * (j - 6) + 55 + 60, mkota(j), 15)
                    End If

                Next

            Case 5
                '画面クリア
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)

                For j = 1 To 6
                    ' Items 4 to 6 move right by 300 and up by 510 to start a second column. For
                    ' example, j = 4 gives y = 170 * 4 - 100 - 510 = 70, the same as j = 1 (170 -
                    ' 100 = 70).
                    If j < 4 Then
                        ii = 0
                        i = 0
                    Else
                        ii = 300
                        i = -510
                    End If

                    mond = monst(j)
                    ' Only the first backslash splits here, in both monst(j) and mkota(j); each
                    ' needs one, or Substring throws.
                    ind = mond.IndexOf("\")
                    moniti1 = mond.Substring(0, ind)
                    mond = mond.Substring(ind + 1)

                    moni = mkota(j)
                    ind = moni.IndexOf("\")
                    monkotai = moni.Substring(0, ind)
                    skotai = moni.Substring(ind + 1)

                    Gyou2(0 + ii, 170 * j - 100 + i, "(" & j.ToString & ")", 20)
                    Gkakko(70 + ii, 170 * j - 90 + i, 150)
                    Gyou2(86 + ii, 170 * j - 100 + i, moniti1, 20)
                    Gyou2(86 + ii, 170 * j - 100 + 55 + i, mond, 20)
                    ' The two parts of mkota(j) are redrawn joined by a comma, at size 30 and 110
                    ' below the item's first line.
                    Gyou2(100 + ii, 170 * j - 100 + 110 + i, monkotai & "," & skotai, 30)

                Next

            Case 22
                ' Layout 22 draws exactly the same ten lines as layouts 0 to 2.
                For k = 1 To 10
                    Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 25)
                Next
        End Select

        'PictureBox1にimageを設定する
        PictureBox1.Image = img
        ' The image is assigned only after all drawing. Hiding Button12 keeps it from being
        ' pressed again, and the radio buttons end with RadioButton5 checked.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' An empty box reads as 0 and is out of range too. The first box out of range is
        ' cleared and focused, and the handler stops before anything is copied or opened.
        If (ToBoxNumber(TextBox3.Text) < 1 Or ToBoxNumber(TextBox3.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox3.Text = "" : TextBox3.Focus() : Exit Sub
            End If
        ' The six boxes TextBox3 to TextBox8 are checked in order, so only the first bad one is
        ' reported. For example, "0" or "11" in TextBox4 stops here even if later boxes are also
        ' bad.
        If (ToBoxNumber(TextBox4.Text) < 1 Or ToBoxNumber(TextBox4.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox4.Text = "" : TextBox4.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox5.Text) < 1 Or ToBoxNumber(TextBox5.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox5.Text = "" : TextBox5.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox6.Text) < 1 Or ToBoxNumber(TextBox6.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox6.Text = "" : TextBox6.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox7.Text) < 1 Or ToBoxNumber(TextBox7.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox7.Text = "" : TextBox7.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox8.Text) < 1 Or ToBoxNumber(TextBox8.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox8.Text = "" : TextBox8.Focus() : Exit Sub
            End If

        ' The copy matches Button21's and runs only after all six boxes pass.
        For n = 0 To 10
            mondai(n) = monst(n)
            monkotas(n) = mkota(n)
            moniti(n) = miti(n)
        Next n
        For j = 0 To 100
            monstkota(j) = stkota(j)
        Next j

        Form16.Close()
        Form16.Show()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' Only digits and Backspace can be typed, so the range checks see just digit strings from
        ' typing.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            ' Marking the key handled drops the character, so it never reaches the box.
            e.Handled = True
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        ' Button14 checks only TextBox3 to TextBox6, four boxes. TextBox7 and TextBox8 can hold
        ' anything when Form17 opens.
        If (ToBoxNumber(TextBox3.Text) < 1 Or ToBoxNumber(TextBox3.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox3.Text = "" : TextBox3.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox4.Text) < 1 Or ToBoxNumber(TextBox4.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox4.Text = "" : TextBox4.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox5.Text) < 1 Or ToBoxNumber(TextBox5.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox5.Text = "" : TextBox5.Focus() : Exit Sub
            End If
        If (ToBoxNumber(TextBox6.Text) < 1 Or ToBoxNumber(TextBox6.Text) > 10) Then
                MessageBox.Show("1～10の数字を入力して下さい。") : TextBox6.Text = "" : TextBox6.Focus() : Exit Sub
            End If
        For n = 0 To 10
            mondai(n) = monst(n)
            monkotas(n) = mkota(n)
            moniti(n) = miti(n)
        Next n
        For j = 0 To 100
            monstkota(j) = stkota(j)
        Next j
        Form17.Close()
        Form17.Show()
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Mon12()
    End Sub

    ' Text that is not a 32-bit number gives 0, which the range checks reject.
    Private Function ToBoxNumber(ByVal s As String) As Integer
        Dim v As Integer
        ' TryParse already leaves v at 0 when it fails, and the early Return makes that explicit.
        ' Overflowing input such as "99999999999" also gives 0, while " 7" parses to 7 because
        ' surrounding spaces are allowed by default.
        If Not Int32.TryParse(s, v) Then Return 0
        Return v
    End Function

End Class
