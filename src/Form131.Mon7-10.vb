' Builds four kinds of ten-question quadratic-equation worksheets. Mon7 and Mon8 pose (v + x/xx)²
' = k, where k is a perfect square or a proper fraction; Mon9 and Mon10 pose ax² + bx + c = 0,
' with a drawn from 1 to 10 or fixed at 1. Each method draws random coefficients and retries until
' the numbers fit its limits. It then works out the roots exactly in integers, dividing out common
' divisors and pulling square factors out of radicals. For question j it writes the question to
' monst(j), the final answer to mkota(j), and worked steps to stkota(j), stkota(j + 10) and
' stkota(j + 20), and clears stkota(j + 30). Finally it draws the heading and ten numbered rows
' with Gyou2, and shows img in PictureBox1.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills ten problems (v + x/xx)² = yy in which yy is always a perfect square, so both roots
    ''' come out rational and print as reduced integers or fractions.
    ''' </summary>
    Sub Mon7()
        '二次方程式の解き方もろもろ

        syoki()

        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)     '画面消去

        monst(0) = "次の2次方程式を解きなさい。"


        ' Each pass builds question j. VB locals declared in a loop body without an initializer
        ' keep the previous pass's value, so the strings below are reset explicitly.
        For j As Integer = 1 To 10

            Dim x, xx, y, yy, i As Integer    '変数
            Dim f1, f2, f3, f4, f5, f6, f7, f8, f9, f10, f11 As String
            Dim w As Integer
            Dim p, q, bs, bs1, bs2 As Integer




            f1 = ""
            f2 = ""
            f10 = ""
            f3 = ""
            f11 = ""

            ' Picks the variable letter for this question at random from x, y and a.
            Select Case rnd.Next(0, 3)
                Case 0
                    f1 = "x"
                Case 1
                    f1 = "y"
                Case 2
                    f1 = "a"
            End Select




            Do


                ' Draws the constant x/xx, with numerator ±1..10 and denominator 1..10, and
                ' divides both by their greatest common divisor. It repeats while the reduced
                ' denominator is 1, so the constant is never a whole number. Example: -6/4 gets bs
                ' = 2 and becomes -3/2.
                Do

                    x = rnd.Next(1, 11)
                    If rnd.Next(0, 2) < 1 Then
                        x = -1 * x
                    End If
                    xx = rnd.Next(1, 11)

                    p = x
                    q = xx
                    bs = 1
                    ' Keeps the last, and so the largest, w that divides both. Because xx ≤ 10
                    ' this is the true greatest common divisor. VB's Mod of a negative p is zero
                    ' exactly when w divides it, so the sign does not matter.
                    For w = 1 To 10
                        If p Mod w = 0 And q Mod w = 0 Then
                            bs = w
                        End If
                    Next
                    ' Integer / Integer yields a Double, which is converted back on assignment.
                    ' Since bs divides both values, the result is exact.
                    x = p / bs
                    xx = q / bs

                Loop While xx = 1


                ' Draws yy from 1 to 625 and finds bs, the largest w ≤ 25 with w² dividing it.
                ' Since 25² = 625, this is its whole square factor. The loop repeats until the
                ' leftover y is 1, so yy is a perfect square and i = √yy. Example: 144 gives bs =
                ' 12, y = 1 and i = 12.
                Do
                    yy = rnd.Next(1, 626)

                    bs = 1
                    For w = 1 To 25
                        If yy Mod (w * w) = 0 Then
                            bs = w
                        End If
                    Next
                    y = yy / bs / bs

                    i = bs

                Loop While y >= 40 Or y <> 1


                ' f2 is the signed constant written into the equation. f10 is its negation, -x/xx,
                ' which the worked step stored in stkota(j + 10) uses together with i.
                If x < 0 Then
                    f2 = "-#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                    f10 = "#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                Else
                    f2 = "+#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                    f10 = "-#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                End If

                ' Chooses at random between the form with yy on the right and the form moved to "…
                ' - yy = 0". Only the second form gets a first step in stkota(j), which restates
                ' it with yy on the right.
                If rnd.Next(0, 2) < 1 Then
                    f3 = "Í" & f1 & f2 & "ÌÒ=" & yy.ToString
                    stkota(j) = ""
                Else
                    f3 = "Í" & f1 & f2 & "ÌÒ-" & yy.ToString & "=0"
                    stkota(j) = "Í" & f1 & f2 & "ÌÒ=" & yy.ToString
                End If




                ' With √yy = i, the roots are -x/xx ± i = (-x ∓ i·xx)/xx. Each numerator is
                ' reduced against xx and printed as an integer when the denominator reduces to 1.
                ' Example: x = 3, xx = 2, yy = 16 gives -11/2 and 5/2.
                If y = 1 Then
                    If xx = 1 Then
                        f11 = f1 & "=" & (-1 * x - i).ToString & ", " & f1 & "=" & (-1 * x + i).ToString
                    Else
                        ' First root, (-x - i·xx)/xx. Searching divisors up to 10 is enough
                        ' because the denominator is xx ≤ 10.
                        p = -1 * x - i * xx
                        q = xx
                        bs = 1
                        For w = 1 To 10
                            If p Mod w = 0 And q Mod w = 0 Then
                                bs = w
                            End If
                        Next
                        p = p / bs
                        q = q / bs
                        If q = 1 Then
                            f11 = f1 & "=" & p.ToString & ", "
                        Else

                            ' A negative fraction puts the minus sign before the # markers and the
                            ' absolute numerator inside them.
                            If p < 0 Then
                                f11 = f1 & "=-#" & Math.Abs(p).ToString & "/" & q.ToString & "#, "
                            Else
                                f11 = f1 & "=#" & Math.Abs(p).ToString & "/" & q.ToString & "#, "
                            End If

                        End If

                        ' Second root, (-x + i·xx)/xx, appended after the ", " the first root
                        ' left.
                        p = -1 * x + i * xx
                        q = xx
                        bs = 1
                        For w = 1 To 10
                            If p Mod w = 0 And q Mod w = 0 Then
                                bs = w
                            End If
                        Next
                        p = p / bs
                        q = q / bs

                        If q = 1 Then
                            f11 = f11 & f1 & "=" & p.ToString
                        Else

                            If p < 0 Then
                                f11 = f11 & f1 & "=-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
                            Else
                                f11 = f11 & f1 & "=#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
                            End If

                        End If

                    End If
                Else
                    If xx = 1 Then
                        If i = 1 Then
                            f11 = f1 & "=" & (-1 * x).ToString & "Æ&" & y.ToString & "&"
                        Else
                            f11 = f1 & "=" & (-1 * x).ToString & "Æ" & i.ToString & "&" & y.ToString & "&"
                        End If
                    Else
                        p = i * xx
                        q = xx
                        bs = 1
                        For w = 1 To 10
                            If p Mod w = 0 And q Mod w = 0 And x Mod w = 0 Then
                                bs = w
                            End If
                        Next
                        p = p / bs
                        q = q / bs
                        x = x / bs

                        If q = 1 Then
                            If p = 1 Or p = -1 Then
                                f11 = f1 & "=" & (-1 * x).ToString & "Æ&" & y.ToString & "&"
                            Else
                                f11 = f1 & "=" & (-1 * x).ToString & "Æ" & Math.Abs(p).ToString & "&" & y.ToString & "&"
                            End If
                        Else
                            If p = 1 Or p = -1 Then
                                f11 = f1 & "=#" & (-1 * x).ToString & "Æ√" & y.ToString & "/" & q.ToString & "#"
                            Else
                                f11 = f1 & "=#" & (-1 * x).ToString & "Æ" & Math.Abs(p).ToString & "√" & y.ToString & "/" & q.ToString & "#"
                            End If
                        End If

                    End If
                End If


            Loop While i >= 50

            ' stkota keeps four entries per question, at offsets 0, 10, 20 and 30. Here they hold
            ' the step built from f10 and i, the final answer, and an empty slot.
            monst(j) = f3
            mkota(j) = f11

            stkota(j + 10) = f1 & "=" & f10 & "Æ" & i.ToString
            stkota(j + 20) = f11
            stkota(j + 30) = ""

        Next

        ' Draws the heading first, then row j at vertical position 55·j (55 to 550). The answer
        ' column at x = 400 is drawn only when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
                Gyou2(400, 55 * (j - 1) + 55, mkota(j), 30)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
            End If
        Next

        ' img goes to the picture box only after every row has been drawn.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Like Mon7, but the right side is a proper fraction y/yy. √(y/yy) is therefore rewritten as
    ''' (yw/bs1)·√yz with an integer radicand yz.
    ''' </summary>
    Sub Mon8()
        '二次方程式の解き方もろもろ

        syoki()

        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)     '画面消去

        monst(0) = "次の2次方程式を解きなさい。"


        For j As Integer = 1 To 10

            ' As in Mon7, these loop-body locals keep the previous pass's values, hence the resets
            ' that follow.
            Dim x, xx, y, yy, yz, yw, i, bs, bs1, bs2, p, q As Integer    '変数
            Dim f1, f2, f3, ff14, f4, f5, f6, f7, f8, f9, f10 As String


            f1 = ""
            f2 = ""
            ff14 = ""
            f7 = ""
            f3 = ""
            f5 = ""
            f4 = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    f1 = "x"
                Case 1
                    f1 = "y"
                Case 2
                    f1 = "a"
            End Select


            Do


                ' Same non-integer constant x/xx as Mon7, with i used as the divisor counter.
                Do

                    x = rnd.Next(1, 11)
                    If rnd.Next(0, 2) < 1 Then
                        x = -1 * x
                    End If
                    xx = rnd.Next(1, 11)

                    yz = x
                    yw = xx
                    bs = 1
                    For i = 1 To 10
                        If yz Mod i = 0 And yw Mod i = 0 Then
                            bs = i
                        End If
                    Next
                    x = yz / bs
                    xx = yw / bs

                Loop While xx = 1

                Do

                    ' Draws y from 1..200 over yy from 2..15 and reduces the fraction by their
                    ' common divisor, which yy ≤ 15 bounds. It retries when the fraction reduces
                    ' to a whole number.
                    Do
                        y = rnd.Next(1, 201)
                        yy = rnd.Next(2, 16)
                        bs = 1
                        For i = 1 To 15
                            If y Mod i = 0 And yy Mod i = 0 Then
                                bs = i
                            End If
                        Next
                        y = y / bs
                        yy = yy / bs

                    Loop While yy = 1

                    ' Uses √(y/yy) = √(y·yy)/yy. bs is the largest i with i² dividing y·yy; since
                    ' y·yy ≤ 3000 < 55², the bound covers it. yz keeps the leftover radicand and
                    ' yw the root pulled out.
                    yz = y * yy
                    bs = 1
                    For i = 1 To 55
                        If yz Mod (i * i) = 0 Then
                            bs = i
                        End If
                    Next
                    yz = yz / bs / bs
                    yw = bs
                    ' yw/yy is reduced to yw/bs1, so √(y/yy) = (yw/bs1)·√yz. Example: 8/3 gives 24
                    ' = 2²·6, so yz = 6, yw = 2 and bs1 = 3, that is 2√6/3. Draws with yz ≥ 40 are
                    ' retried.
                    p = yw
                    bs1 = yy
                    bs = 1
                    For i = 1 To 15
                        If p Mod i = 0 And bs1 Mod i = 0 Then
                            bs = i
                        End If
                    Next
                    yw = p / bs
                    bs1 = bs1 / bs

                Loop While yz >= 40

                ' f2 and f7 play the same roles as f2 and f10 in Mon7.
                If x < 0 Then
                    f2 = "-#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                    f7 = "#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                Else
                    f2 = "+#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                    f7 = "-#" & Math.Abs(x).ToString & "/" & xx.ToString & "#"
                End If

                ' ff14 is the right-hand value y/yy as text.
                If yy = 1 Then
                    ff14 = y.ToString
                Else
                    ff14 = "#" & y.ToString & "/" & yy.ToString & "#"
                End If

                ' Same random choice of equation form as Mon7, with ff14 in place of yy.
                If rnd.Next(0, 2) < 1 Then
                    f5 = "Í" & f1 & f2 & "ÌÒ=" & ff14
                    stkota(j) = ""
                Else
                    f5 = "Í" & f1 & f2 & "ÌÒ-" & ff14 & "=0"
                    stkota(j) = "Í" & f1 & f2 & "ÌÒ=" & ff14
                End If

                ' When yz is 1 the root is rational: v = -x/xx ± yw/bs1 = (-x·bs1 ∓
                ' xx·yw)/(xx·bs1). The denominator is at most 10·15 = 150, hence the search bound.
                ' Example: 1/2 and 9/4 give yw/bs1 = 3/2, and the roots -8/4 = -2 and 4/4 = 1.
                If yz = 1 Then
                    p = -1 * x * bs1 - xx * yw
                    q = xx * bs1
                    bs = 1
                    For i = 1 To 150
                        If p Mod i = 0 And q Mod i = 0 Then
                            bs = i
                        End If
                    Next
                    p = p / bs
                    q = q / bs
                    If q = 1 Then
                        f4 = f1 & "=" & p.ToString & ", "
                    Else
                        If p < 0 Then
                            f4 = f1 & "=-#" & Math.Abs(p).ToString & "/" & q.ToString & "#, "
                        Else
                            f4 = f1 & "=#" & Math.Abs(p).ToString & "/" & q.ToString & "#, "
                        End If
                    End If

                    p = -1 * x * bs1 + xx * yw
                    q = xx * bs1
                    bs = 1
                    For i = 1 To 150
                        If p Mod i = 0 And q Mod i = 0 Then
                            bs = i
                        End If
                    Next
                    p = p / bs
                    q = q / bs
                    If q = 1 Then
                        f4 = f4 & f1 & "=" & p.ToString
                    Else
                        If p < 0 Then
                            f4 = f4 & f1 & "=-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
                        Else
                            f4 = f4 & f1 & "=#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
                        End If
                    End If

                Else


                    ' Irrational case: v = (-x·bs1 ± xx·yw·√yz)/(xx·bs1), with bs2 the rational
                    ' part, p the radical's coefficient and q the denominator. Any divisor common
                    ' to all three also divides xx ≤ 10, so searching up to 10 finds it.
                    bs2 = -1 * x * bs1
                    p = yw * xx
                    q = xx * bs1
                    bs = 1
                    For i = 1 To 10
                        If p Mod i = 0 And q Mod i = 0 And bs2 Mod i = 0 Then
                            bs = i
                        End If
                    Next
                    p = p / bs
                    q = q / bs
                    bs2 = bs2 / bs

                    ' A radical coefficient of ±1 is left off, and a denominator of 1 prints
                    ' without the # markers.
                    If q = 1 Then
                        If p = 1 Or p = -1 Then
                            f4 = f1 & "=" & bs2.ToString & "Æ&" & yz.ToString & "&"
                        Else
                            f4 = f1 & "=" & bs2.ToString & "Æ" & Math.Abs(p).ToString & "&" & yz.ToString & "&"
                        End If

                    Else
                        If p = 1 Or p = -1 Then
                            f4 = f1 & "=#" & bs2.ToString & "Æ√" & yz.ToString & "/" & q.ToString & "#"
                        Else
                            f4 = f1 & "=#" & bs2.ToString & "Æ" & Math.Abs(p).ToString & "√" & yz.ToString & "/" & q.ToString & "#"
                        End If

                    End If

                End If

            Loop While yw >= 50


            monst(j) = f5
            mkota(j) = f4

            ' Worked step before simplification: the centre f7 with y×yy over yy. The lines below
            ' replace it with simpler forms. yz and yw are reused here because f4 is already
            ' built.
            stkota(j + 10) = f1 & "=" & f7 & "Æ#&" & y.ToString & "×" & yy.ToString & "&/" & yy.ToString & "#"


            ' bs is the largest i with i² dividing y; since y ≤ 200 < 26², the bound covers it.
            ' Example: y = 12 gives yw = 2 and yz = 3, so the step writes 2 with 3 instead of 12.
            bs = 1

            For i = 1 To 26
                If y Mod (i * i) = 0 Then
                    bs = i
                End If
            Next
            yz = y / bs / bs
            yw = bs

            If yw <> 1 Then
                stkota(j + 10) = f1 & "=" & f7 & "Æ#" & yw.ToString & "&" & yz.ToString & "&×&" & yy.ToString & "&/" & yy.ToString & "#"
            End If

            ' When yy is 4 or 9, its root is 2 or 3, so the step keeps y over that integer instead
            ' of using y×yy over yy.
            If yy = 4 Then
                stkota(j + 10) = f1 & "=" & f7 & "Æ#&" & y.ToString & "&/2#"
                If yw <> 1 Then
                    stkota(j + 10) = f1 & "=" & f7 & "Æ#" & yw.ToString & "&" & yz & "&/2#"
                End If
            End If

            If yy = 9 Then
                stkota(j + 10) = f1 & "=" & f7 & "Æ#&" & y.ToString & "&/3#"
                If yw <> 1 Then
                    stkota(j + 10) = f1 & "=" & f7 & "Æ#" & yw.ToString & "&" & yz & "&/3#"
                End If
            End If

            ' If y itself is a perfect square, yz is 1 and only yw remains in the step: over 2 or
            ' 3 when yy is 4 or 9, otherwise with yy over yy.
            If yz = 1 Then
                stkota(j + 10) = f1 & "=" & f7 & "Æ#" & yw.ToString & "×&" & yy.ToString & "&/" & yy.ToString & "#"
                If yy = 4 Then
                    stkota(j + 10) = f1 & "=" & f7 & "Æ#" & yw.ToString & "/2#"
                End If
                If yy = 9 Then
                    stkota(j + 10) = f1 & "=" & f7 & "Æ#" & yw.ToString & "/3#"
                End If
            End If

            stkota(j + 20) = f4
            stkota(j + 30) = ""

        Next

        ' Same drawing of heading and rows as Mon7.
        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
                Gyou2(400, 55 * (j - 1) + 55, mkota(j), 30)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Ten general equations ax² + bx + c = 0 with a = x, b = xx and c = xxx, solved by the
    ''' quadratic formula with the radicand reduced to simplest form.
    ''' </summary>
    Sub Mon9()
        '二次方程式の解き方もろもろ

        syoki()

        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)     '画面消去

        monst(0) = "次の2次方程式を解きなさい。"


        For j As Integer = 1 To 10

            Dim x, xx, xxx, y, yy, yz As Integer    '変数
            Dim f1, f2, f3, f4, f5, f6, f7 As String
            Dim p, q, r, bs, bs1, bs2 As Integer



            f1 = ""
            f2 = ""
            f3 = ""
            f4 = ""
            f5 = ""
            f6 = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    f1 = "x"
                Case 1
                    f1 = "y"
                Case 2
                    f1 = "a"
            End Select

            Do

                Do

                    ' a runs from 1 to 10, b from ±1 to ±29 and c from ±1 to ±99. All three are
                    ' divided by their common factor (a ≤ 10, so w up to 10 reaches it), and draws
                    ' with a zero or negative discriminant are repeated.
                    x = rnd.Next(1, 11)
                    xx = rnd.Next(1, 30)
                    If rnd.Next(0, 2) < 1 Then
                        xx = -1 * xx
                    End If
                    xxx = rnd.Next(1, 100)
                    If rnd.Next(0, 2) < 1 Then
                        xxx = -1 * xxx
                    End If

                    bs = 1
                    For w = 1 To 10
                        If x Mod w = 0 And xx Mod w = 0 And xxx Mod w = 0 Then
                            bs = w
                        End If
                    Next
                    x = x / bs
                    xx = xx / bs
                    xxx = xxx / bs

                    bs1 = xx * xx - 4 * x * xxx

                Loop While bs1 <= 0

                ' Builds the equation text term by term. The x² term omits a coefficient of 1. The
                ' b term omits a coefficient of ±1 and carries its own sign. A positive c gets an
                ' explicit "+".
                If x = 1 Then
                    f2 = f1 & "^"
                Else
                    f2 = x.ToString & f1 & "^"
                End If

                If xx >= -1 Then
                    If xx = -1 Then
                        f3 = "-" & f1
                    Else
                        If xx = 0 Then
                            f3 = ""
                        Else
                            If xx = 1 Then
                                f3 = "+" & f1
                            Else
                                f3 = "+" & xx.ToString & f1
                            End If
                        End If
                    End If
                Else
                    f3 = xx.ToString & f1
                End If


                If xxx >= 0 Then
                    If xxx = 0 Then
                        f4 = ""
                    Else
                        f4 = "+" & xxx.ToString
                    End If
                Else
                    f4 = xxx.ToString
                End If

                f5 = f2 & f3 & f4 & "=0"


                ' y is the largest i ≤ 100 whose square divides the discriminant. The discriminant
                ' is at most 29² + 4·10·99 = 4801 < 100², so y captures its full square factor and
                ' yz is the leftover. Draws with yz ≥ 100 are retried.
                y = 1
                For i = 1 To 100
                    If bs1 Mod (i * i) = 0 Then
                        y = i
                    End If
                Next

                yz = bs1 / y / y

                yy = y

            Loop While yz >= 100

            ' The roots are (p ± q√yz)/r with p = -b, q = y and r = 2a. Dividing all three by
            ' their largest common divisor keeps the form reduced; that divisor is bounded by r ≤
            ' 20.
            p = -1 * xx
            q = yy
            r = 2 * x

            y = 1
            For i = 1 To 100
                If p Mod i = 0 And q Mod i = 0 And r Mod i = 0 Then
                    y = i
                End If
            Next

            p = p / y
            q = q / y
            r = r / y

            ' A leftover of 1 means the discriminant is a perfect square. Each root (p ∓ q)/r is
            ' then reduced on its own. Example: x² - 5x + 6 gives p = 5, q = 1 and r = 2, so 4/2 =
            ' 2 and 6/2 = 3.
            If yz = 1 Then
                bs = p - q
                bs2 = r
                y = 1
                For i = 1 To 100
                    If bs Mod i = 0 And bs2 Mod i = 0 Then
                        y = i
                    End If
                Next
                bs = bs / y
                bs2 = bs2 / y

                If bs2 = 1 Then
                    f6 = f1 & "=" & bs.ToString & ", "
                Else
                    If bs < 0 Then
                        f6 = f1 & "=-#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#, "
                    Else
                        If bs = 0 Then
                            f6 = f1 & "=0, "
                        Else
                            f6 = f1 & "=#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#, "
                        End If
                    End If
                End If

                bs = p + q

                bs2 = r
                y = 1
                For i = 1 To 100
                    If bs Mod i = 0 And bs2 Mod i = 0 Then
                        y = i
                    End If
                Next
                bs = bs / y
                bs2 = bs2 / y

                If bs2 = 1 Then
                    f6 = f6 & f1 & "=" & bs.ToString
                Else
                    If bs < 0 Then
                        f6 = f6 & f1 & "=-#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#"
                    Else
                        If bs = 0 Then
                            f6 = f6 & f1 & "=0"
                        Else
                            f6 = f6 & f1 & "=#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#"
                        End If
                    End If
                End If


            Else

                ' Otherwise the answer keeps one radical: r = 1 drops the fraction markers, and a
                ' coefficient q of ±1 is left off. Example: x² + 2x - 1 has discriminant 8 = 2²·2,
                ' so p, q, r = -2, 2, 2 reduce to -1, 1, 1, that is -1 ± √2.
                If r = 1 Then
                    If q = 1 Or q = -1 Then
                        f6 = f1 & "=" & p.ToString & "Æ&" & yz.ToString & "&"
                    Else
                        f6 = f1 & "=" & p.ToString & "Æ" & q.ToString & "&" & yz.ToString & "&"
                    End If
                Else
                    If q = 1 Or q = -1 Then
                        f6 = f1 & "=#" & p.ToString & "Æ√" & Math.Abs(yz).ToString & "/" & r.ToString & "#"
                    Else
                        f6 = f1 & "=#" & p.ToString & "Æ" & q.ToString & "√" & Math.Abs(yz).ToString & "/" & r.ToString & "#"
                    End If
                End If

            End If


            monst(j) = f5
            mkota(j) = f6

            ' stkota(j) is the formula with a, b and c substituted. It writes |b| with the same ^
            ' marker as the x² term and puts a negative c in parentheses.
            If xxx < 0 Then
                stkota(j) = f1 & "=#" & (-1 * xx).ToString & "Æ&" & Math.Abs(xx).ToString & "^-4×" & x.ToString & "×(" & xxx.ToString & ")&/2×" & x.ToString & "#"
            Else
                If xxx = 0 Then
                    stkota(j) = f1 & "=#" & (-1 * xx).ToString & "Æ" & Math.Abs(xx).ToString & "/2×" & x.ToString & "#"
                Else
                    stkota(j) = f1 & "=#" & (-1 * xx).ToString & "Æ&" & Math.Abs(xx).ToString & "^-4×" & x.ToString & "×" & xxx.ToString & "&/2×" & x.ToString & "#"
                End If
            End If

            ' Next step: -b with the evaluated discriminant and the value of 2a, before any
            ' simplification. The final answer follows in stkota(j + 20).
            stkota(j + 10) = f1 & "=#" & (-1 * xx).ToString & "Æ&" & (xx * xx - 4 * x * xxx).ToString & "&/" & (2 * x).ToString & "#"
            stkota(j + 20) = f6
            stkota(j + 30) = ""

        Next

        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
                Gyou2(400, 55 * (j - 1) + 55, mkota(j), 30)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Same pipeline as Mon9, but a is fixed at 1. So 2a = 2, and after reduction r is 1 or 2,
    ''' which lets the answer branch on r first.
    ''' </summary>
    Sub Mon10()
        '二次方程式の解き方もろもろ

        syoki()

        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)     '画面消去

        monst(0) = "次の2次方程式を解きなさい。"


        For j As Integer = 1 To 10

            Dim x, xx, xxx, y, yy, yz As Integer    '変数
            Dim f1, f2, f3, f4, f5, f6, f7 As String
            Dim p, q, r, bs, bs1, bs2 As Integer



            f1 = ""
            f2 = ""
            f3 = ""
            f4 = ""
            f5 = ""
            f6 = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    f1 = "x"
                Case 1
                    f1 = "y"
                Case 2
                    f1 = "a"
            End Select

            Do

                Do

                    ' With x = 1 the common-divisor step finds only bs = 1, leaving b and c as
                    ' drawn. Draws with a non-positive discriminant are retried.
                    x = 1
                    xx = rnd.Next(1, 30)
                    If rnd.Next(0, 2) < 1 Then
                        xx = -1 * xx
                    End If
                    xxx = rnd.Next(1, 100)
                    If rnd.Next(0, 2) < 1 Then
                        xxx = -1 * xxx
                    End If

                    bs = 1
                    For w = 1 To 10
                        If x Mod w = 0 And xx Mod w = 0 And xxx Mod w = 0 Then
                            bs = w
                        End If
                    Next
                    x = x / bs
                    xx = xx / bs
                    xxx = xxx / bs

                    bs1 = xx * xx - 4 * x * xxx

                Loop While bs1 <= 0

                If x = 1 Then
                    f2 = f1 & "^"
                Else
                    f2 = x.ToString & f1 & "^"
                End If

                If xx >= -1 Then
                    If xx = -1 Then
                        f3 = "-" & f1
                    Else
                        If xx = 0 Then
                            f3 = ""
                        Else
                            If xx = 1 Then
                                f3 = "+" & f1
                            Else
                                f3 = "+" & xx.ToString & f1
                            End If
                        End If
                    End If
                Else
                    f3 = xx.ToString & f1
                End If


                If xxx >= 0 Then
                    If xxx = 0 Then
                        f4 = ""
                    Else
                        f4 = "+" & xxx.ToString
                    End If
                Else
                    f4 = xxx.ToString
                End If

                f5 = f2 & f3 & f4 & "=0"


                ' Same square-factor extraction as Mon9: y is the root pulled out and yz the
                ' leftover radicand.
                y = 1
                For i = 1 To 100
                    If bs1 Mod (i * i) = 0 Then
                        y = i
                    End If
                Next

                yz = bs1 / y / y

                yy = y

            Loop While yz >= 100

            ' Reduces p = -b, q = y and r = 2 by their largest common divisor, so r ends as 1 or
            ' 2.
            p = -1 * xx
            q = yy
            r = 2 * x

            y = 1
            For i = 1 To 100
                If p Mod i = 0 And q Mod i = 0 And r Mod i = 0 Then
                    y = i
                End If
            Next

            p = p / y
            q = q / y
            r = r / y

            ' When r is 1 no fraction is needed: rational roots are p - q and p + q. Example: x² -
            ' 6x + 5 has discriminant 16, and p, q, r = 6, 4, 2 reduce to 3, 2, 1, giving 1 and 5.
            If r = 1 Then
                If yz = 1 Then
                    f6 = f1 & "=" & (p - q).ToString & ", " & f1 & "=" & (p + q).ToString
                Else
                    If q = 1 Or q = -1 Then
                        f6 = f1 & "=" & p.ToString & "Æ&" & yz.ToString & "&"
                    Else
                        f6 = f1 & "=" & p.ToString & "Æ" & q.ToString & "&" & yz.ToString & "&"
                    End If

                End If
            Else
                ' With r = 2 each rational root (p ∓ q)/2 is reduced separately. Example: x² + 3x
                ' + 2 gives p = -3 and q = 1, so -4/2 = -2 and -2/2 = -1.
                If yz = 1 Then
                    bs = p - q
                    bs2 = r
                    y = 1
                    For i = 1 To 20
                        If bs Mod i = 0 And bs2 Mod i = 0 Then
                            y = i
                        End If
                    Next
                    bs = bs / y
                    bs2 = bs2 / y
                    If bs2 = 1 Then
                        f6 = f1 & "=" & bs & ", "
                    Else
                        If bs < 0 Then
                            f6 = f1 & "=-#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#, "
                        Else
                            f6 = f1 & "=#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#, "
                        End If
                    End If
                    bs = p + q

                    bs2 = r
                    y = 1
                    For i = 1 To 20
                        If bs Mod i = 0 And bs2 Mod i = 0 Then
                            y = i
                        End If
                    Next
                    bs = bs / y
                    bs2 = bs2 / y
                    If bs2 = 1 Then
                        f6 = f6 & f1 & "=" & bs
                    Else
                        If bs < 0 Then
                            f6 = f6 & f1 & "=-#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#"
                        Else
                            f6 = f6 & f1 & "=#" & Math.Abs(bs).ToString & "/" & bs2.ToString & "#"
                        End If
                    End If
                Else
                    ' Irrational roots over 2, with a coefficient of ±1 left off before the
                    ' radical.
                    If q = 1 Or q = -1 Then
                        f6 = f1 & "=#" & p.ToString & "Æ√" & Math.Abs(yz).ToString & "/" & r.ToString & "#"
                    Else
                        f6 = f1 & "=#" & p.ToString & "Æ" & q.ToString & "√" & Math.Abs(yz).ToString & "/" & r.ToString & "#"
                    End If
                End If
            End If

            monst(j) = f5
            mkota(j) = f6

            ' Same substituted-formula step as Mon9; with a = 1 the a factors print as 1.
            If xxx < 0 Then
                stkota(j) = f1 & "=#" & (-1 * xx).ToString & "Æ&" & Math.Abs(xx).ToString & "^-4×" & x.ToString & "×(" & xxx.ToString & ")&/2×" & x.ToString & "#"
            Else
                If xxx = 0 Then
                    stkota(j) = f1 & "=#" & (-1 * xx).ToString & "Æ" & Math.Abs(xx).ToString & "/2×" & x.ToString & "#"
                Else
                    stkota(j) = f1 & "=#" & (-1 * xx).ToString & "Æ&" & Math.Abs(xx).ToString & "^-4×" & x.ToString & "×" & xxx.ToString & "&/2×" & x.ToString & "#"
                End If
            End If

            stkota(j + 10) = f1 & "=#" & (-1 * xx).ToString & "Æ&" & (xx * xx - 4 * x * xxx).ToString & "&/" & (2 * x).ToString & "#"
            stkota(j + 20) = f6
            stkota(j + 30) = ""

        Next

        ' Same drawing of heading and rows as the other methods.
        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
                Gyou2(400, 55 * (j - 1) + 55, mkota(j), 30)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" & j.ToString & ") " & monst(j), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

End Class
