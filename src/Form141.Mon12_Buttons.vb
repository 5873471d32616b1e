' Builds worksheets of simultaneous equations that pair a parabola y=kx² with a straight line, and
' routes this form's buttons. Mon12 draws a negative coefficient and two rational roots, then
' works out the line through the two points where it meets the parabola. It stores each problem,
' its answer and four worked steps in the shared arrays monst, mkota and stkota, then draws the
' first five problems into PictureBox1. Button12 redraws the stored set with answers, in the
' layout chosen by miti(1). Buttons 10, 20, 21, 13 and 14 copy whatever the last generator left in
' monst, mkota, miti and stkota into mondai, monkotas, moniti and monstkota before opening another
' form.
Partial Public Class Form141
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills slots 1–10 with accepted problems. k=b2/a is always negative, r1=d2/c2 is positive and
    ''' r2=-e2/f2 is negative. The line is y=k(r1+r2)x−k·r1·r2, so it meets the parabola exactly at
    ''' x=r1 and x=r2. Example: b2=-2, a=1, d2=3 and c2=e2=f2=1 give monst "y=-2x^\y=-4x-6" and
    ''' answer "x=3，y=-18\x=-1，y=-2". The steps are "-2x^+4x+6=0", "x^-2x-3=0", "(x-3)(x+1)=0" and
    ''' "x=3，x=-1".
    ''' </summary>
    Public Sub Mon12()

        Dim i, ii, iii, iv, v, vi, xi As Integer
        Dim aa, b, c, f, g, h, j, k, l, m, n As String
        Dim ao As String

        syoki()

        ' Mode 5 makes Button12 redraw this sheet with its two-column case 5 layout.
        miti(1) = 5

        ' Clears the 600×610 drawing area to white before any text is placed.
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 holds the heading; problems use slots 1–10.
        monst(0) = "次の方程式を解きなさい。"
        Dim a, b2, c2, d2, e2, f2 As Integer

        Dim q As Integer
        ' q counts accepted problems and only advances when a draw passes the size filter below.
        q = 1

        Do

            ' Resets every piece of text so that each attempt starts empty.
            aa = ""
            b = ""
            c = ""
            h = ""
            f = ""
            g = ""
            j = ""
            k = ""
            m = ""
            l = ""
            ao = ""
            n = ""


            'baXの係数２次係数分子分母1~10
            Select Case rnd.Next(0, 3)

                ' The quadratic coefficient is always negative, so the parabola opens downward and
                ' every y in the answers is negative. Case 0 gives an integer from -1 to -9, and
                ' Case 1 gives -1/a with a from 2 to 10.
                Case 0
                    b2 = -1 * rnd.Next(1, 10)
                    a = 1
                Case 1
                    b2 = -1
                    a = rnd.Next(2, 11)
                ' Both parts are at most 10 in size, so the largest common divisor up to 10 that
                ' the loop finds is the full gcd. One pass therefore leaves b2/a in lowest terms,
                ' e.g. -6/4 → iv=2 → -3/2. VB's Mod keeps the sign of a negative dividend, so the
                ' zero test still works.
                Case 2
                    b2 = -1 * rnd.Next(1, 11)
                    a = rnd.Next(1, 11)

                    ii = b2
                    iii = a

                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v

                    ' "/" yields a Double, but iv divides both values exactly, so converting back
                    ' to Integer loses nothing.
                    b2 = ii / iv
                    a = iii / iv
            End Select


            'Xの定数分子分母
            Select Case rnd.Next(0, 10)
                ' Chooses the positive root r1 by weight: 0–4 (50%) gives an integer 1–9, 5–7
                ' (30%) gives 1/c2, and 8–9 (20%) gives a general fraction. j is its answer text
                ' and k its factor for the factored step.
                Case 0 To 4
                    d2 = rnd.Next(1, 10)
                    c2 = 1

                    j = "x=" + d2.ToString
                    k = "(x-" + d2.ToString + ")"

                    ' y at x=r1 is k·r1² = b2·d2²/a. b2<0 makes it negative, so ao prints "-"
                    ' followed by the absolute value.
                    ii = d2 * d2 * b2
                    iii = a
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv


                    ' Fractions are written as #numerator/denominator#, and a denominator of 1
                    ' prints as a plain integer.
                    If iii = 1 Then
                        ao = "y=-" + Math.Abs(ii).ToString
                    Else
                        ao = "y=-#" + Math.Abs(ii).ToString + "/" + iii.ToString + "#"
                    End If


                Case 5 To 7
                    d2 = 1
                    c2 = rnd.Next(2, 11)

                    j = "x=#1/" + c2.ToString + "#"
                    k = "(" + c2.ToString + "x-1)"


                    ii = b2
                    ' With d2=1, y at x=1/c2 is b2/(a·c2²).
                    iii = a * c2 * c2
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv

                    If iii = 1 Then
                        ao = "y=-" + Math.Abs(ii).ToString
                    Else
                        ao = "y=-#" + Math.Abs(ii).ToString + "/" + iii.ToString + "#"
                    End If


                Case 8, 9

                    d2 = rnd.Next(1, 11)
                    c2 = rnd.Next(1, 11)


                    ' Puts d2/c2 in lowest terms. Both are at most 10, so one pass suffices, e.g.
                    ' 4/6 → 2/3. A root that reduces to c2=1 is then printed as an integer.
                    ii = d2
                    iii = c2

                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v

                    d2 = ii / iv
                    c2 = iii / iv

                    If c2 = 1 Then
                        j = "x=" + d2.ToString
                        k = "(x-" + d2.ToString + ")"
                    Else
                        j = "x=#" + d2.ToString + "/" + c2.ToString + "#"
                        k = "(" + c2.ToString + "x-" + d2.ToString + ")"
                    End If


                    ii = b2 * d2 * d2
                    iii = a * c2 * c2


                    ' b2·d2² over a·c2² can have a denominator up to 1000 with common factors
                    ' above 10. Each pass divides by the largest v≤10 that divides both, so the
                    ' pass is repeated three times, e.g. -64/128 → by 8 → -8/16 → by 8 → -1/2.
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v

                    ii = ii / iv
                    iii = iii / iv

                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v

                    ii = ii / iv
                    iii = iii / iv

                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v

                    ii = ii / iv
                    iii = iii / iv


                    If iii = 1 Then
                        ao = "y=-" + Math.Abs(ii).ToString
                    Else
                        ao = "y=-#" + Math.Abs(ii).ToString + "/" + iii.ToString + "#"
                    End If

            End Select


            'xの定数
            Select Case rnd.Next(0, 10)

                ' Chooses the negative root r2=-e2/f2 with the same 50/30/20 split. l is its
                ' answer text and m its factor (x+e2) or (f2x+e2). y at r2 is k·r2², which is also
                ' negative, so n is also printed as "y=-…".
                Case 0 To 4
                    e2 = rnd.Next(1, 10)
                    f2 = 1

                    l = "x=-" + e2.ToString
                    m = "(x+" + e2.ToString + ")"

                    ii = e2 * e2 * b2
                    iii = a
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv

                    If iii = 1 Then
                        n = "y=-" + Math.Abs(ii).ToString
                    Else
                        n = "y=-#" + Math.Abs(ii).ToString + "/" + iii.ToString + "#"
                    End If

                Case 5 To 7

                    e2 = 1
                    f2 = rnd.Next(2, 11)

                    l = "x=-#1/" + f2.ToString + "#"
                    m = "(" + f2.ToString + "x+1)"


                    ii = b2
                    ' With e2=1, y at x=-1/f2 is b2/(a·f2²).
                    iii = a * f2 * f2
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv

                    If iii = 1 Then
                        n = "y=-" + Math.Abs(ii).ToString
                    Else
                        n = "y=-#" + Math.Abs(ii).ToString + "/" + iii.ToString + "#"
                    End If

                Case 8, 9


                    e2 = rnd.Next(1, 11)
                    f2 = rnd.Next(1, 11)

                    ' Reduces e2/f2 in one pass because both are at most 10.
                    ii = e2
                    iii = f2
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v

                    e2 = ii / iv
                    f2 = iii / iv


                    If f2 = 1 Then
                        l = "x=-" + e2.ToString
                        m = "(x+" + e2.ToString + ")"
                    Else
                        l = "x=-#" + e2.ToString + "/" + f2.ToString + "#"
                        m = "(" + f2.ToString + "x+" + e2.ToString + ")"
                    End If


                    ' Same three-pass reduction as for r1, because a·f2² can reach 1000.
                    ii = e2 * e2 * b2
                    iii = f2 * f2 * a
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv
                    iv = 1
                    For v = 1 To 10
                        If ii Mod v = 0 And iii Mod v = 0 Then
                            iv = v
                        End If
                    Next v
                    ii = ii / iv
                    iii = iii / iv

                    If iii = 1 Then
                        n = "y=-" + Math.Abs(ii).ToString

                    Else
                        n = "y=-#" + Math.Abs(ii).ToString + "/" + iii.ToString + "#"

                    End If


            End Select


            '２次係数

            If a = 1 Then
                ' With a=1 the coefficient is the integer b2, and -1 is written as "-x^" without a
                ' digit.
                If b2 = 1 Then
                    b = "y=x^"
                ElseIf b2 = -1 Then
                    b = "y=-x^"
                Else
                    b = "y=" + b2.ToString + "x^"
                End If
            Else
                ' A fractional coefficient keeps its sign outside the #|b2|/a# block.
                If b2 < 0 Then
                    b = "y=-#" + Math.Abs(b2).ToString + "/" + a.ToString + "#x^"
                Else
                    b = "y=#" + Math.Abs(b2).ToString + "/" + a.ToString + "#x^"
                End If
            End If

            ' The first worked step is parabola minus line moved to the left side, so it starts
            ' with the quadratic term alone, e.g. "-2x^".
            stkota(q) = b.Replace("y=", "")

            'X
            ii = b2 * (d2 * f2 - e2 * c2)
            ' The slope k(r1+r2) is b2(d2f2−e2c2)/(a·c2·f2), and ii above holds its numerator. In
            ' the example, -2·(3−1)=-4 over 1.
            iii = a * c2 * f2

            iv = 1
            For v = 1 To 10
                If ii Mod v = 0 And iii Mod v = 0 Then
                    iv = v
                End If
            Next v

            ii = ii / iv
            iii = iii / iv

            iv = 1
            For v = 1 To 10
                If ii Mod v = 0 And iii Mod v = 0 Then
                    iv = v
                End If
            Next v

            ii = ii / iv
            iii = iii / iv

            iv = 1
            For v = 1 To 10
                If ii Mod v = 0 And iii Mod v = 0 Then
                    iv = v
                End If
            Next v

            ii = ii / iv
            iii = iii / iv

            ' c shows the slope as written on the line. stkota subtracts it, so the sign flips: a
            ' slope of -4 appears as "+4x". ii=0 happens when r1=-r2 and leaves no x term.
            If iii = 1 Then
                If ii = 1 Then
                    c = "y=x"
                    stkota(q) = stkota(q) + "-x"
                ElseIf ii = -1 Then
                    c = "y=-x"
                    stkota(q) = stkota(q) + "+x"
                ElseIf ii = 0 Then
                    c = "y="
                    stkota(q) = stkota(q)
                Else
                    c = "y=" + ii.ToString + "x"
                    If ii < 0 Then
                        stkota(q) = stkota(q) + "+" + (-1 * ii).ToString + "x"
                    Else
                        stkota(q) = stkota(q) + "-" + ii.ToString + "x"
                    End If
                End If
            Else
                ' A fractional slope keeps its sign outside the #…# block, and that sign is again
                ' flipped in the step.
                If ii = 0 Then
                    c = "y="
                    stkota(q) = stkota(q)
                ElseIf ii < 0 Then
                    c = "y=-#" + (-1 * ii).ToString + "/" + iii.ToString + "#x"
                    stkota(q) = stkota(q) + "+#" + (-1 * ii).ToString + "/" + iii.ToString + "#x"
                Else
                    c = "y=#" + ii.ToString + "/" + iii.ToString + "#x"
                    stkota(q) = stkota(q) + "-#" + ii.ToString + "/" + iii.ToString + "#x"
                End If
            End If


            ' i keeps the slope numerator and ii its denominator, so the filter can still test
            ' them after iii and iv are reused for the intercept.
            i = ii
            ii = iii

            'x定数項
            iii = b2 * d2 * e2
            ' The intercept is −k·r1·r2 = b2·d2·e2/(a·c2·f2). b2<0 and d2,e2≥1 make the numerator
            ' negative, so it is always printed as "-|iii|" in c and added as "+|iii|" in the
            ' step. Example: -2·3·1=-6 over 1.
            iv = a * c2 * f2
            v = 1
            For vi = 1 To 10
                If iii Mod vi = 0 And iv Mod vi = 0 Then
                    v = vi
                End If
            Next vi

            iii = iii / v
            iv = iv / v

            v = 1
            For vi = 1 To 10
                If iii Mod vi = 0 And iv Mod vi = 0 Then
                    v = vi
                End If
            Next vi

            iii = iii / v
            iv = iv / v

            v = 1
            For vi = 1 To 10
                If iii Mod vi = 0 And iv Mod vi = 0 Then
                    v = vi
                End If
            Next vi

            iii = iii / v
            iv = iv / v


            ' With a zero slope, c is still just "y=", and the intercept follows it directly,
            ' giving e.g. "y=-6".
            If c = "y=" Then

                If iv = 1 Then

                    c = c + "-" + Math.Abs(iii).ToString

                    stkota(q) = stkota(q) + "+" + Math.Abs(iii).ToString

                Else

                    c = c + "-#" + Math.Abs(iii).ToString + "/" + iv.ToString + "#"

                    stkota(q) = stkota(q) + "+#" + Math.Abs(iii).ToString + "/" + iv.ToString + "#"

                End If


            Else

                If iv = 1 Then

                    c = c + "-" + Math.Abs(iii).ToString

                    stkota(q) = stkota(q) + "+" + Math.Abs(iii).ToString

                Else

                    c = c + "-#" + Math.Abs(iii).ToString + "/" + iv.ToString + "#"

                    stkota(q) = stkota(q) + "+#" + Math.Abs(iii).ToString + "/" + iv.ToString + "#"

                End If

            End If


            ' Accepts the draw only if the intercept denominator is under 21, its numerator under
            ' 50 in size, the slope numerator under 21 and the slope denominator under 50.
            ' Otherwise the loop draws again with q unchanged, and stkota(q) is rebuilt from
            ' scratch. In the example, -4/1 and -6/1 pass.
            If iv < 21 And (Math.Abs(iii) < 50) And Math.Abs(i) < 21 And Math.Abs(ii) < 50 Then

                stkota(q) = stkota(q) + "=0"

                ' The second step comes from expanding (c2x−d2)(f2x+e2) to c2f2x² + (e2c2−d2f2)x −
                ' d2e2. Example: 1 → "x^", 1−3=-2 → "-2x", then "-3", giving "x^-2x-3=0".
                If c2 * f2 = 1 Then
                    stkota(q + 10) = "x^"
                Else
                    stkota(q + 10) = (c2 * f2).ToString + "x^"
                End If

                ' Values below -1 carry their own minus sign from ToString. ±1 drop the digit, and
                ' 0 drops the x term.
                Select Case ((e2 * c2) - (d2 * f2))

                    Case Is < -1
                        stkota(q + 10) = stkota(q + 10) + ((e2 * c2) - (d2 * f2)).ToString + "x"

                    Case -1
                        stkota(q + 10) = stkota(q + 10) + "-x"
                    Case 0
                        stkota(q + 10) = stkota(q + 10)
                    Case 1
                        stkota(q + 10) = stkota(q + 10) + "+x"
                    Case Is > 1
                        stkota(q + 10) = stkota(q + 10) + "+" + ((e2 * c2) - (d2 * f2)).ToString + "x"
                End Select

                ' d2·e2 is at least 1, so the constant is always subtracted.
                stkota(q + 10) = stkota(q + 10) + "-" + (e2 * d2).ToString

                stkota(q + 10) = stkota(q + 10) + "=0"

                ' Slots q+20 and q+30 hold the factored form and the two roots, so the ten
                ' problems fill step indices 1–40.
                stkota(q + 20) = k + m + "=0"
                stkota(q + 30) = j + "，" + l

                ' monst and mkota each pack two rows separated by "\". The drawing code splits on
                ' the first backslash to place them one above the other.
                aa = b + "\" + c

                f = j + "，" + ao
                g = l + "，" + n


                h = f + "\" + g

                monst(q) = aa

                mkota(q) = h


                If stkota(q) = stkota(q + 10) Then
                    stkota(q + 10) = stkota(q + 20)
                    stkota(q + 20) = stkota(q + 30)
                End If

                ' The loop ends only after ten draws have been accepted.
                q = q + 1

                If q > 10 Then
                    Exit Do
                End If

            End If

        Loop

        '問題
        Gyou2(0, 0, monst(0), 15)


        For ixz = 1 To 5

            k = monst(ixz)
            xi = k.IndexOf("\")
            b = k.Substring(0, xi)
            c = k.Substring(xi + 1)


            k = mkota(ixz)
            xi = k.IndexOf("\")
            f = k.Substring(0, xi)
            g = k.Substring(xi + 1)

            If RadioButton5.Checked Then

                Gyou2(0, 110 * (ixz - 1) + 55, "(" + ixz.ToString + ")", 30)
                Gkakko(60, 110 * (ixz - 1) + 65, 150)
                Gyou2(80, 110 * (ixz - 1) + 55, b, 30)
                Gyou2(80, 110 * (ixz - 1) + 55 + 55, c, 30)
                Gyou2(350, 110 * (ixz - 1) + 55, f, 30)
                Gyou2(350, 110 * (ixz - 1) + 55 + 55, g, 30)

            Else

                Gyou2(0, 110 * (ixz - 1) + 55, "(" + ixz.ToString + ")", 30)
                Gkakko(60, 110 * (ixz - 1) + 65, 150)
                Gyou2(80, 110 * (ixz - 1) + 55, b, 30)
                Gyou2(80, 110 * (ixz - 1) + 55 + 55, c, 30)

            End If

        Next ixz

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Copies slots 0–10 of the problem, answer and mode arrays and slots 0–100 of the step array
    ''' into the mon* arrays, then closes and shows Form142.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        For a = 0 To 10 '問題

            mondai(a) = monst(a)
            monkotas(a) = mkota(a)

            moniti(a) = miti(a)

        Next

        For a = 0 To 100 '問題

            monstkota(a) = stkota(a)

        Next

        Form142.Close()
        Form142.Show()

    End Sub

    ''' <summary>
    ''' Same hand-off as Button10, ending with Form143.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click


        For a = 0 To 10 '問題

            mondai(a) = monst(a)
            monkotas(a) = mkota(a)

            moniti(a) = miti(a)

        Next

        For a = 0 To 100 '問題

            monstkota(a) = stkota(a)

        Next

        Form143.Close()
        Form143.Show()

    End Sub

    ''' <summary>
    ''' Same hand-off as Button10, ending with Form144.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click


        For a = 0 To 10 '問題

            mondai(a) = monst(a)
            monkotas(a) = mkota(a)

            moniti(a) = miti(a)

        Next

        For a = 0 To 100 '問題

            monstkota(a) = stkota(a)

        Next

        Form144.Close()
        Form144.Show()
    End Sub

    ''' <summary>
    ''' Asks first, then puts the current picture on the clipboard. Passing True to SetDataObject
    ''' keeps it there after the application exits. Nothing is copied when no picture has been drawn
    ''' yet.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim res As DialogResult = MessageBox.Show( _
             "クリックボードにコピーしますか？", _
             "", _
             MessageBoxButtons.YesNo, _
             MessageBoxIcon.Information)

        'YesNoがタイプされた時の処理
        If res = DialogResult.Yes Then

            With PictureBox1

                If Not .Image Is Nothing Then
                    ' クリップボードへコピー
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
    ''' Button11 starts Mon10; Mon11 and Mon12 are started by Button15 and Button16.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Opens Form145 without copying any of the shared arrays.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click

        Form145.Close()
        Form145.Show()

    End Sub

    ''' <summary>
    ''' Redraws the last generated set with its answers. It copies stkota and miti(1–20) into
    ''' monstkota and moniti, then picks the layout from miti(1); Mon12 sets it to 5.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim c, st, f, g, h As String
        Dim i, j As Integer
        Dim k As Integer

        For a = 0 To 100
            monstkota(a) = stkota(a)
        Next

        For a = 1 To 20
            moniti(a) = miti(a)
        Next


        ' Case 5 clears the sheet and draws the heading itself, so that layout skips this step.
        ' Case 4 draws its own smaller heading, so it skips only the heading.
        If moniti(1) = 5 Then
        Else
            Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If

        Select Case miti(1)

            ' Modes 0–2: one row per problem, "(n) problem=answer", 55 pixels apart.
            Case 0 To 2

                For a = 1 To 10

                    Gyou2(0, 55 * (a - 1) + 55, "(" + a.ToString + ")" + " " + monst(a) + "=" + mkota(a), 25)

                Next

            Case 3

                ' Mode 3 puts the answer in its own column at x=400.
                For a = 1 To 10

                    Gyou2(0, 55 * (a - 1) + 55, "(" + a.ToString + ")" + " " + monst(a), 25)
                    Gyou2(400, 55 * (a - 1) + 55, mkota(a), 25)

                Next

            Case 4

                Gyou2(0, 0, monst(0), 15)

                For a = 1 To 5

                    c = ""
                    g = ""
                    h = ""
                    ' In this layout monst holds three parts separated by two backslashes. c goes
                    ' top right at x=90, g on the lower row at x=50 and h lower right at x=90,
                    ' with a rule 72 pixels below the row top.
                    st = monst(a)
                    Gyou2(0, 110 * (a - 1) + 55, "(" + a.ToString + ")" + " ", 15)
                    j = st.IndexOf("\")
                    c = st.Substring(0, j)
                    st = st.Substring(j + 1)
                    j = st.IndexOf("\")
                    g = st.Substring(0, j)
                    h = st.Substring(j + 1)
                    Gyou2(50, 110 * (a - 1) + 55 + 30, g, 15)
                    Gyou2(90, 110 * (a - 1) + 55, c, 15)
                    Gyou2(90, 110 * (a - 1) + 55 + 30, h, 15)
                    Me.g.DrawLine(pen1b, 50, 110 * (a - 1) + 55 + 72, 230, 110 * (a - 1) + 55 + 72)

                    If RadioButton5.Checked Then
                        Gyou2(90, 110 * (a - 1) + 55 + 60, mkota(a), 15)
                    End If

                Next

                ' Problems 6–10 repeat the same layout 300 pixels to the right, restarting at the
                ' top.
                k = 300
                For a = 6 To 10

                    c = ""
                    g = ""
                    h = ""
                    st = monst(a)
                    Gyou2(0 + k, 110 * (a - 6) + 55, "(" + a.ToString + ")" + " ", 15)
                    j = st.IndexOf("\")
                    c = st.Substring(0, j)
                    st = st.Substring(j + 1)
                    j = st.IndexOf("\")
                    g = st.Substring(0, j)
                    h = st.Substring(j + 1)
                    Gyou2(50 + k, 110 * (a - 6) + 55 + 30, g, 15)
                    Gyou2(50 + k + 40, 110 * (a - 6) + 55, c, 15)
                    Gyou2(50 + k + 40, 110 * (a - 6) + 55 + 30, h, 15)
                    Me.g.DrawLine(pen1b, 50 + k, 110 * (a - 6) + 55 + 72, 50 + k + 180, 110 * (a - 6) + 55 + 72)

                    If RadioButton5.Checked Then
                        Gyou2(50 + k + 40, 110 * (a - 6) + 55 + 60, mkota(a), 15)
                    End If

                Next


            Case 5
                Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)

                ' Six problems in two columns. q 1–3 use k=0, while q 4–6 use k=300 and i=-510 so
                ' they restart at the top: q=4 gives 170·4−100−510=70, the same y as q=1. Both
                ' answers are joined with "," on a third row 110 pixels below.
                For q = 1 To 6

                    If q < 4 Then
                        k = 0
                        i = 0

                    Else
                        k = 300
                        i = -510
                    End If

                    st = monst(q)
                    j = st.IndexOf("\")
                    c = st.Substring(0, j)
                    h = st.Substring(j + 1)

                    st = mkota(q)
                    j = st.IndexOf("\")

                    f = st.Substring(0, j)
                    g = st.Substring(j + 1)

                    Gyou2(0 + k, 170 * q - 100 + i, "(" + q.ToString + ")", 20)
                    Gkakko(70 + k, 170 * q - 90 + i, 150)
                    Gyou2(86 + k, 170 * q - 100 + i, c, 20)
                    Gyou2(86 + k, 170 * q - 100 + 55 + i, h, 20)
                    Gyou2(100 + k, 170 * q - 100 + 110 + i, f + "," + g, 30)

                Next

            ' Mode 22 uses the same one-row layout as modes 0–2.
            Case 22
                For a = 1 To 10

                    Gyou2(0, 55 * (a - 1) + 55, "(" + a.ToString + ")" + " " + monst(a) + "=" + mkota(a), 25)

                Next

        End Select

        ' After the answers are drawn, the button is hidden and RadioButton5 is selected.
        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click


        ' The first box that is empty or out of the range 1–10 is cleared and focused, and
        ' no window is opened.
        If OutOfRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox7.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox8.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If

        ' The arrays are copied and Form146 opened only after all six boxes, TextBox3–8, pass.
        For a = 0 To 10 '問題

            mondai(a) = monst(a)
            monkotas(a) = mkota(a)

            moniti(a) = miti(a)

        Next

        For a = 0 To 100 '問題

            monstkota(a) = stkota(a)

        Next

        Form146.Close()
        Form146.Show()

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        '何も押されていないか、数字とバックスペースキー以外が押された場合
        '入力を無効にする
        If ("0"c > e.KeyChar OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> ControlChars.Back Then
            ' Setting Handled discards the key, so typing is limited to digits and backspace.
            ' OutOfRange still checks the value when a button is pressed.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the same checks as Button13, but only to TextBox3–6, then opens Form147.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click


        If OutOfRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If

        If OutOfRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If


        For a = 0 To 10 '問題

            mondai(a) = monst(a)
            monkotas(a) = mkota(a)

            moniti(a) = miti(a)

        Next

        For a = 0 To 100 '問題

            monstkota(a) = stkota(a)

        Next

        Form147.Close()
        Form147.Show()

    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Mon12()
    End Sub

    Private Function OutOfRange(s As String) As Boolean
        Dim v As Integer
        ' True when s does not parse as an Int32 or lies outside 1–10, e.g. "0" and "11" fail and
        ' "10" passes.
        Return Not Int32.TryParse(s, v) OrElse v < 1 OrElse v > 10
    End Function
End Class
