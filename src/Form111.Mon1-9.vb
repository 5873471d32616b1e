' Generates and draws sets of ten quadratic equations on a Windows form. Each Mon routine calls
' syoki to clear the step store, then blanks the shared drawing surface g. For n = 1 to 10 it
' picks a letter and random integer roots and fills monst(n) with the equation, mkota(n) with the
' answer and stkota with worked steps. Finally it draws the heading and rows through Gyou2 and
' hands img to PictureBox1. The routines differ only in the equation form they build: factored,
' squared, expanded, or with a leading coefficient. Soinsubunkai turns an integer into a
' prime-factor string, writing exponents with trailing markers such as "^", the same marker the
' equations use for squares.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One Random per form instance serves every routine, so the many draws made in quick
    ''' succession come from a single sequence.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' monst(0) is the heading and monst(1..10) the equations; mkota(1..10) holds the answers;
    ''' stkota keeps four blocks of ten per set, at offsets n, n+10, n+20 and n+30 for problem n.
    ''' </summary>
    Public mkota(20), monst(20), stkota(100) As String
    ''' <summary>
    ''' Each Mon routine sets miti(1) to 3; no other element is touched in these routines.
    ''' </summary>
    Public miti(20) As Integer

    ''' <summary>
    ''' Runs at the start of every Mon routine. Button12 ends up visible only when RadioButton6 is
    ''' checked. stkota(1) to stkota(100) are emptied so steps from a set with a different layout do
    ''' not linger; stkota(0) is left as it was.
    ''' </summary>
    Public Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If
        For i = 1 To 100
            stkota(i) = ""
        Next i
    End Sub
    ''' <summary>
    ''' Divides num by each prime from 2 to 109 in turn, records the exponent found, and builds the
    ''' text from those exponents in ascending prime order. For example, 360 gives exponents 3, 2
    ''' and 1 for 2, 3 and 5, and the result is "2~×3^×5".
    ''' </summary>
    Function Soinsubunkai(num As Integer) As String
        Dim sosu(30) As Long
        Dim test, testsu As Integer
        Dim haji, ko, wari As Integer
        Dim exp() As Integer = New Integer(30) {}
        Dim ans2 As String

        ' sosu(2) to sosu(30) hold the 29 primes from 2 to 109; indexes 0 and 1 stay zero and are
        ' never read, which is why every loop runs haji from 2 to 30.
        sosu(2) = 2
        sosu(3) = 3
        sosu(4) = 5
        sosu(5) = 7
        sosu(6) = 11
        sosu(7) = 13
        sosu(8) = 17
        sosu(9) = 19
        sosu(10) = 23
        sosu(11) = 29
        sosu(12) = 31
        sosu(13) = 37
        sosu(14) = 41
        sosu(15) = 43
        sosu(16) = 47
        sosu(17) = 53
        sosu(18) = 59
        sosu(19) = 61
        sosu(20) = 67
        sosu(21) = 71
        sosu(22) = 73
        sosu(23) = 79
        sosu(24) = 83
        sosu(25) = 89
        sosu(26) = 97
        sosu(27) = 101
        sosu(28) = 103
        sosu(29) = 107
        sosu(30) = 109
        For i = 2 To 30
            exp(i) = 0
        Next i
        ko = 0
        For haji = 2 To 30
            ' test caps how many powers of each prime are tried: 20 for 2, 13 for 3, down to 3 for
            ' the largest primes. haji 26 matches the 12 To 26 case first, so only 27 to 30 get 3.
            ' A prime power above its cap is counted only up to the cap.
            Select Case haji
                Case 2
                    test = 20
                Case 3
                    test = 13
                Case 4
                    test = 9
                Case 5
                    test = 8
                Case 6 To 11
                    test = 6
                Case 12 To 26
                    test = 4
                Case 26 To 30
                    test = 3
            End Select
            ko = 0
            ' Any power that divides num implies that each lower power divides it too, so ko ends
            ' as the largest exponent up to test whose power divides num; ko = 0 means the prime
            ' is absent. The ^ operator yields a Double, so this Mod is done in floating point.
            For testsu = 1 To test Step 1
                If (num Mod (sosu(haji) ^ testsu)) = 0 Then
                    ko = testsu
                End If
            Next testsu
            If ko = 0 Then
                wari = num
                exp(haji) = 0
            Else
                ' The division is exact because p^ko divides num, so converting the quotient back
                ' to Integer loses nothing. num then shrinks, and later primes test only what
                ' remains; a cofactor left over after 109 does not appear in the text.
                wari = (num / (sosu(haji) ^ ko))
                exp(haji) = ko
            End If
            ' With num = 0 every Mod gives 0, so each prime gets its cap as its exponent. A
            ' negative num factors like its absolute value, since no sign is ever written. num = 1
            ' yields an empty string.
            num = wari
        Next

        ans2 = ""
        ' The first nonzero exponent starts ans2 with no separator; each later one is appended
        ' after a "×".
        For haji = 2 To 30 Step 1
            If exp(haji) <> 0 Then
                If ans2 = "" Then
                    If exp(haji) = 1 Then
                        ans2 = sosu(haji).ToString
                    End If
                    If exp(haji) > 1 Then
                        ' An exponent of 2 appends "^" and 3 appends "~". An exponent of 4 writes
                        ' the square of the prime's square ("4^" for 2, "9^" for 3) and uses "¡"
                        ' for larger primes. 5 writes (p*p)^ followed by ×p, as in 2^5 = 32 giving
                        ' "4^×2". 6 writes (p*p*p)^, as in 3^6 giving "27^".
                        Select Case exp(haji)
                            Case 2
                                ans2 = sosu(haji).ToString & "^"
                            Case 3
                                ans2 = sosu(haji).ToString & "~"
                            Case 4
                                If sosu(haji) = 2 Then
                                    ans2 = "4^"
                                ElseIf sosu(haji) = 3 Then
                                    ans2 = "9^"
                                Else
                                    ans2 = sosu(haji).ToString & "¡"
                                End If
                            Case 5
                                If sosu(haji) = 2 Then
                                    ans2 = "4^×2"
                                ElseIf sosu(haji) = 3 Then
                                    ans2 = "9^×3"
                                Else
                                    ans2 = (sosu(haji) * sosu(haji)).ToString & "^×" & sosu(haji)
                                End If
                            Case 6
                                If sosu(haji) = 2 Then
                                    ans2 = "8^"
                                ElseIf sosu(haji) = 3 Then
                                    ans2 = "27^"
                                Else
                                    ans2 = (sosu(haji) * sosu(haji) * sosu(haji)).ToString & "^"
                                End If
                            Case Else
                                ' For exponents of 7 and up, p^(e\2) is written with "^", and one
                                ' more ×p is added when e is odd; 2^7 = 128 gives "8^×2", because
                                ' 8^2 × 2 = 128.
                                ans2 = CLng(sosu(haji) ^ (exp(haji) \ 2)).ToString & "^"
                                If exp(haji) Mod 2 = 1 Then
                                    ans2 &= "×" & sosu(haji).ToString
                                End If
                        End Select

                    End If

                Else

                    ' This branch repeats the first-factor mapping with a leading "×"; in the 360
                    ' example it appends "×3^" and then "×5" after "2~".
                    If exp(haji) = 1 Then
                        ans2 &= "×" & sosu(haji).ToString
                    Else
                        Select Case exp(haji)
                            Case 2
                                ans2 &= "×" & sosu(haji).ToString & "^"
                            Case 3
                                ans2 &= "×" & sosu(haji).ToString & "~"
                            Case 4
                                If sosu(haji) = 2 Then
                                    ans2 &= "×4^"
                                ElseIf sosu(haji) = 3 Then
                                    ans2 &= "×9^"
                                Else
                                    ans2 &= "×" & sosu(haji).ToString & "¡"
                                End If
                            Case 5
                                If sosu(haji) = 2 Then
                                    ans2 &= "×4^×2"
                                ElseIf sosu(haji) = 3 Then
                                    ans2 &= "×9^×3"
                                Else
                                    ans2 &= "×" & (sosu(haji) * sosu(haji)).ToString & "^×" & sosu(haji)
                                End If
                            Case 6
                                If sosu(haji) = 2 Then
                                    ans2 &= "×8^"
                                ElseIf sosu(haji) = 3 Then
                                    ans2 &= "×27^"
                                Else
                                    ans2 &= "×" & (sosu(haji) * sosu(haji) * sosu(haji)).ToString & "^"
                                End If
                            Case Else
                                ans2 &= "×" & CLng(sosu(haji) ^ (exp(haji) \ 2)).ToString & "^"
                                If exp(haji) Mod 2 = 1 Then
                                    ans2 &= "×" & sosu(haji).ToString
                                End If
                        End Select
                    End If
                End If
            End If
            Next

        ' The result is returned by assigning to the function name.
        Soinsubunkai = ans2
    End Function
    ''' <summary>
    ''' Builds equations of the form kx(x+b)=0, whose roots are 0 and -b. For example, x1 = 3 and y1
    ''' = -4 with letter x give "3x(x-4)=0", the steps "3x=0，x-4=0", and the answer "x=0, x=4".
    ''' </summary>
    Public Sub Mon1()
        Dim x1, y1 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp6, tmp7, tmp8, data As String
        data = "次の2次方程式を解きなさい。"
        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = data
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp7 = ""
            tmp6 = ""
            tmp8 = ""
            ' The unknown is one of three letters, chosen with equal chance for each problem.
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            ' x1 is 1 to 9 here, so only the 1 branch (bare letter) and the >1 branch below apply.
            ' y1 gets a random sign but is never 0.
            x1 = rnd.Next(1, 10)
            y1 =  rnd.Next(1, 10)
            Select Case rnd.Next(0, 2)
                Case = 0
                    y1 = -1 * y1
            End Select
            Select Case x1
                Case Is < -1
                    tmp6 = x1.ToString & tmp1

                Case -1
                    tmp6 = "-" & tmp1
                Case 1
                    tmp6 = tmp1
                Case Is > 1
                    tmp6 = x1.ToString & tmp1
            End Select
            tmp5 = tmp6 & "=0"
            Select Case y1
                Case Is < 0
                    tmp3 = y1.ToString
                Case 0
                    tmp3 = ""
                Case Is > 0
                    tmp3 = "+" & y1.ToString
            End Select
            tmp6 &= "(" & tmp1 & tmp3 & ")=0"
            tmp7 = tmp1 & tmp3 & "=0"
            ' The first root is always 0 from the kx factor; the second is -y1.
            tmp8 = tmp1 & "=0, " & tmp1 & "=" & (-1 * y1).ToString

            ' Step layout for this routine: stkota(n) is blank, n+10 holds the equation, n+20
            ' holds the two linear equations joined by a full-width comma, and n+30 holds the
            ' answer.
            monst(n) = tmp6
            mkota(n) = tmp8
            stkota(n) = ""
            stkota(n + 10) = tmp6
            stkota(n + 20) = tmp5 & "，" & tmp7
            stkota(n + 30) = tmp8
        Next
        ' The heading is drawn at the top with size 15. Problem i goes at y = 55*i, so row 10 sits
        ' at 550, inside the 610-high area cleared above.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            ' When RadioButton5 is checked, the answer is drawn on the same row at x 400;
            ' otherwise only the problem is drawn.
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        ' Assigning img after drawing puts the finished sheet into the picture box.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds (x+a)(x+b)=0 with a and b in ±1..9, for example "(x+2)(x-5)=0" with answer "x=-2,
    ''' x=5".
    ''' </summary>
    Public Sub Mon2()
        Dim x1, y1 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp6, tmp7, tmp8, data As String

        data = "次の2次方程式を解きなさい。"
        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = data
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            tmp8 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            ' The loop redraws until |x1| differs from |y1|, which excludes equal roots and
            ' opposite roots; those two cases are the forms Mon3 and mon4 generate.
            Do
                x1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        x1 = -1 * x1
                End Select
                y1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        y1 = -1 * y1
                End Select
            Loop While (Math.Abs(x1) = Math.Abs(y1))
            ' Each term gets an explicit sign: x1 = 3 gives "+3" and x1 = -3 gives "-3". The 0
            ' branch cannot occur, because x1 is never 0.
            Select Case x1
                Case Is < 0
                    tmp2 = x1.ToString
                Case 0
                    tmp2 = ""
                Case Is > 0
                    tmp2 = "+" & x1.ToString
            End Select
            tmp5 = tmp1 & tmp2 & "=0"
            Select Case y1
                Case Is < 0
                    tmp3 = y1.ToString
                Case 0
                    tmp3 = ""
                Case Is > 0
                    tmp3 = "+" & y1.ToString
            End Select
            tmp6= tmp1 & tmp3 & "=0"
            tmp4 = "(" & tmp1 & tmp2 & ")(" & tmp1 & tmp3 & ")=0"
            ' Roots are the negated constants, so "(y-6)(y+1)=0" gives "y=6, y=-1".
            tmp7 = tmp1 & "=" & (-1 * x1).ToString & ", " & tmp1 & "=" & (-1 * y1).ToString

            monst(n) = tmp4
            mkota(n) = tmp7
            ' The step layout matches Mon1: blank, equation, split linear equations, answer.
            stkota(n) = ""
            stkota(n + 10) = tmp4
            stkota(n + 20) = tmp5 & "，" & tmp6
            stkota(n + 30) = tmp7
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds perfect-square equations (x+a)^=0 with a in ±1..20, which have a single root. For
    ''' example, x1 = -7 with letter a gives "(a-7)^=0", the step "a-7=0", and the answer "a=7".
    ''' </summary>
    Public Sub Mon3()
        Dim x1, y1 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6 As String
        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            x1 = rnd.Next(1, 21)
            Select Case rnd.Next(0, 2)
                Case = 0
                    x1 = -1 * x1
            End Select
            ' y1 mirrors x1, so tmp3 equals tmp2; only tmp2 enters the texts built below.
            y1 = x1
            Select Case x1
                Case Is < 0
                    tmp2 = x1.ToString
                Case 0
                    tmp2 = ""
                Case Is > 0
                    tmp2 = "+" & x1.ToString
            End Select
            Select Case y1
                Case Is < 0
                    tmp3 = y1.ToString
                Case 0
                    tmp3 = ""
                Case Is > 0
                    tmp3 = "+" & y1.ToString
            End Select
            tmp7 = tmp1 & tmp2 & "=0"
            tmp6 = "(" & tmp1 & tmp2 & ")^=0"
            tmp5 = tmp1 & "=" & (-1 * x1).ToString

            monst(n) = tmp6
            mkota(n) = tmp5
            ' The layout is blank, equation, the one linear equation, answer.
            stkota(n) = ""
            stkota(n + 10) = tmp6
            stkota(n + 20) = tmp7
            stkota(n + 30) = tmp5
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds (x+a)(x-a)=0 with a in ±1..9, for example "(x+3)(x-3)=0" with answer "x=-3, x=3".
    ''' </summary>
    Public Sub mon4()
        Dim x1, y1 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6 As String
        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            x1 = rnd.Next(1, 10)
            Select Case rnd.Next(0, 2)
                Case = 0
                    x1 = -1 * x1
            End Select
            ' y1 is always the negation of x1, so the two factors differ only in the sign of their
            ' constant.
            y1 = -1 * x1
            Select Case x1
                Case Is < 0
                    tmp2 = x1.ToString
                Case 0
                    tmp2 = ""
                Case Is > 0
                    tmp2 = "+" & x1.ToString
            End Select
            tmp7 = tmp1 & tmp2 & "=0"
            Select Case y1
                Case Is < 0
                    tmp3 = y1.ToString
                Case 0
                    tmp3 = ""
                Case Is > 0
                    tmp3 = "+" & y1.ToString
            End Select
            tmp6 = tmp1 & tmp3 & "=0"
            tmp4 = "(" & tmp1 & tmp2 & ")(" & tmp1 & tmp3 & ")=0"
            ' The answer lists -x1 then -y1, which are the same number with opposite signs.
            tmp5 = tmp1 & "=" & (-1 * x1).ToString & ", " & tmp1 & "=" & (-1 * y1).ToString

            monst(n) = tmp4
            mkota(n) = tmp5
            stkota(n) = ""
            stkota(n + 10) = tmp4
            stkota(n + 20) = tmp7 & "，" & tmp6
            stkota(n + 30) = tmp5
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds expanded equations x^+sx+p=0, where s = x1+y1 and p = x1*y1. For example, x1 = 2 and
    ''' y1 = -5 give "x^-3x-10=0", with steps "(x+2)(x-5)=0" and "x+2=0，x-5=0" and the answer "x=-2,
    ''' x=5".
    ''' </summary>
    Public Sub Mon5()
        Dim x1, y1, x2 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6, tmp8 As String

        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            tmp8 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            Do
                x1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        x1 = -1 * x1
                End Select
                y1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        y1 = -1 * y1
                End Select
            Loop While (Math.Abs(x1) = Math.Abs(y1))
            ' "^" after the letter marks the squared term at the front of the equation.
            tmp4 = tmp1 & "^"
            x2 = x1 + y1
            ' A coefficient of ±1 is written without its digit ("-x", "+x"). The sum is never 0
            ' here, because the loop above rejects y1 = -x1.
            Select Case x2
                Case Is < -1
                    tmp4 &= x2.ToString & tmp1
                Case -1
                    tmp4 &= "-" & tmp1
                Case 0
                    tmp4 &= ""
                Case 1
                    tmp4 &= "+" & tmp1
                Case Is > 1
                    tmp4 &= "+" & x2.ToString & tmp1
            End Select
            ' The constant term is the product of the two factor constants and is never 0, since
            ' neither is 0.
            x2 = x1 * y1
            Select Case x2
                Case Is < 0
                    tmp4 &= x2.ToString
                Case 0
                    tmp4 &= ""
                Case Is > 0
                    tmp4 &= "+" & x2.ToString
            End Select
            ' tmp5 and tmp6 are the factor bodies, with the letter first, e.g. "x+2" and "x-5".
            Select Case x1
                Case Is < 0
                    tmp5 = tmp1 & x1.ToString
                Case 0
                    tmp5 = tmp1
                Case Is > 0
                    tmp5 = tmp1 & "+" & x1.ToString
            End Select
            Select Case y1
                Case Is < 0
                    tmp6 = tmp1 & y1.ToString
                Case 0
                    tmp6 = tmp1
                Case Is > 0
                    tmp6 = tmp1 & "+" & y1.ToString
            End Select
            tmp4 &= "=0"
            tmp7 = tmp1 & "=" & (-1 * x1).ToString & ", " & tmp1 & "=" & (-1 * y1).ToString

            monst(n) = tmp4
            mkota(n) = tmp7
            ' Layout here differs from Mon1 to mon4: stkota(n) is the factored form, n+10 the
            ' split equations, n+20 the answer, and n+30 is blank.
            stkota(n) = "(" & tmp5 & ")(" & tmp6 & ")=0"
            stkota(n + 10) = tmp5 & "=0，" & tmp6 & "=0"
            stkota(n + 20) = tmp7
            stkota(n + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds expanded perfect squares x^+2ax+a^2=0 with a in ±1..9. For example, x1 = -4 with
    ''' letter y gives "y^-8y+16=0", then "(y-4)^=0", "y-4=0" and "y=4".
    ''' </summary>
    Public Sub Mon6()
        Dim x1, y1, x2 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6, tmp8 As String
        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp8 = ""
            tmp7 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            x1 = rnd.Next(1, 10)
            Select Case rnd.Next(0, 2)
                Case = 0
                    x1 = -1 * x1
            End Select
            y1 = x1
            tmp4 = tmp1 & "^"
            ' The sum 2*x1 is even and nonzero, so only the <-1 and >1 branches apply; the product
            ' x1*x1 is always positive.
            x2 = x1 + y1
            Select Case x2
                Case Is < -1
                    tmp4 &= x2.ToString & tmp1
                Case -1
                    tmp4 &= "-" & tmp1
                Case 0
                    tmp4 &= ""
                Case 1
                    tmp4 &= "+" & tmp1
                Case Is > 1
                    tmp4 &= "+" & x2.ToString & tmp1
            End Select
            x2 = x1 * y1
            Select Case x2
                Case Is < 0
                    tmp4 &= x2.ToString
                Case 0
                    tmp4 &= ""
                Case Is > 0
                    tmp4 &= "+" & x2.ToString
            End Select
            Select Case x1
                Case Is < 0
                    tmp6 = tmp1 & x1.ToString
                Case 0
                    tmp6 = tmp1
                Case Is > 0
                    tmp6 = tmp1 & "+" & x1.ToString
            End Select
            tmp4 &= "=0"
            tmp5 = tmp1 & "=" & (-1 * x1).ToString

            monst(n) = tmp4
            mkota(n) = tmp5
            ' Steps run factored square, then the single linear equation, then the answer.
            stkota(n) = "(" & tmp6 & ")^=0"
            stkota(n + 10) = tmp6 & "=0"
            stkota(n + 20) = tmp5
            stkota(n + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds differences of squares x^-a^2=0 with a in ±1..20. For example, x1 = 6 gives
    ''' "x^-36=0", then "(x+6)(x-6)=0", "x+6=0，x-6=0" and "x=-6, x=6".
    ''' </summary>
    Public Sub Mon7()
        Dim x1, y1, x2 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6, tmp8 As String
       Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            tmp8 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            x1 = rnd.Next(1, 21)
            Select Case rnd.Next(0, 2)
                Case = 0
                    x1 = -1 * x1
            End Select
            y1 = -1 * x1
            tmp4 = tmp1 & "^"
            ' With y1 = -x1 the sum is 0, so the linear term is omitted; the product -x1^2 is
            ' always negative and is written with its minus sign.
            x2 = x1 + y1
            Select Case x2
                Case Is < -1
                    tmp4 &= x2.ToString & tmp1
                Case -1
                    tmp4 &= "-" & tmp1
                Case 0
                    tmp4 &= ""
                Case 1
                    tmp4 &= "+" & tmp1
                Case Is > 1
                    tmp4 &= "+" & x2.ToString & tmp1
            End Select
            x2 = x1 * y1
            Select Case x2
                Case Is < 0
                    tmp4 &= x2.ToString
                Case 0
                    tmp4 &= ""
                Case Is > 0
                    tmp4 &= "+" & x2.ToString
            End Select
            tmp4 &= "=0"
            tmp5 = tmp1 & "=" & (-1 * x1).ToString & ", " & tmp1 & "=" & (-1 * y1).ToString

            monst(n) = tmp4
            mkota(n) = tmp5
            Select Case x1
                Case Is < 0
                    tmp6 = tmp1 & x1.ToString
                Case 0
                    tmp6 = tmp1
                Case Is > 0
                    tmp6 = tmp1 & "+" & x1.ToString
            End Select
            Select Case y1
                Case Is < 0
                    tmp7 = tmp1 & y1.ToString
                Case 0
                    tmp7 = tmp1
                Case Is > 0
                    tmp7 = tmp1 & "+" & y1.ToString
            End Select
            ' The factored step is built after monst and mkota are set, but it uses the same x1
            ' and y1.
            stkota(n) = "(" & tmp6 & ")(" & tmp7 & ")=0"
            stkota(n + 10) = tmp6 & "=0，" & tmp7 & "=0"
            stkota(n + 20) = tmp5
            stkota(n + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds k(x+a)(x+b)=0 with a leading factor k. For example, k = -3, x1 = 4 and y1 = -1 give
    ''' "-3(x+4)(x-1)=0" and the answer "x=-4, x=1".
    ''' </summary>
    Public Sub Mon8()
        Dim x1, y1, y2 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6, tmp8 As String

        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            tmp8 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            Do
                x1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        x1 = -1 * x1
                End Select
                y1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        y1 = -1 * y1
                End Select
            Loop While (Math.Abs(x1) = Math.Abs(y1))
            ' k is drawn from ±1..9, and then 1 is replaced by 10, so k ranges over -9..-1 and
            ' 2..10; k = -1 is written as just "-".
            y2 = rnd.Next(1, 10)
            Select Case rnd.Next(0, 2)
                Case = 0
                    y2 = -1 * y2
            End Select
            Select Case y2
                Case 1
                    y2 = 10
            End Select
            Select Case y2
                Case Is < -1
                    tmp6 = y2.ToString
                Case -1
                    tmp6 = "-"
                Case 1
                    tmp6 = ""
                Case Is > 1
                    tmp6 = y2.ToString
            End Select
            Select Case x1
                Case Is < 0
                    tmp2 = x1.ToString
                Case 0
                    tmp2 = ""
                Case Is > 0
                    tmp2 = "+" & x1.ToString
            End Select
            Select Case y1
                Case Is < 0
                    tmp3 = y1.ToString
                Case 0
                    tmp3 = ""
                Case Is > 0
                    tmp3 = "+" & y1.ToString
            End Select

            tmp4 = tmp6 & "(" & tmp1 & tmp2 & ")(" & tmp1 & tmp3 & ")=0"

            tmp5 = tmp1 & "=" & (-1 * x1).ToString & ", " & tmp1 & "=" & (-1 * y1).ToString

            monst(n) = tmp4
            mkota(n) = tmp5
            ' The first step drops k, because dividing by a nonzero k leaves the same roots; the
            ' steps then split the factors and give the answer.
            stkota(n) = "(" & tmp1 & tmp2 & ")(" & tmp1 & tmp3 & ")=0"
            stkota(n + 10) = tmp1 & tmp2 & "=0，" & tmp1 & tmp3 & "=0"
            stkota(n + 20) = tmp5
            stkota(n + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds expanded equations with a leading coefficient, kx^+k(a+b)x+kab=0, from the same root
    ''' pair and the k rule as Mon8. For example, k = 2, x1 = 3 and y1 = -1 give "2x^+4x-6=0" and
    ''' the answer "x=-3, x=1".
    ''' </summary>
    Public Sub Mon9()
        Dim x1, y1, c, y2 As Integer
        Dim tmp1, tmp2, tmp3, tmp4, tmp5, tmp7, tmp6, tmp8, tmp9 As String

        Call syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For n = 1 To 10
            tmp1 = ""
            tmp2 = ""
            tmp3 = ""
            tmp4 = ""
            tmp5 = ""
            tmp6 = ""
            tmp7 = ""
            tmp8 = ""
            tmp9 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    tmp1 = "x"
                Case 1
                    tmp1 = "y"
                Case 2
                    tmp1 = "a"
            End Select
            Do
                x1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        x1 = -1 * x1
                End Select
                y1 = rnd.Next(1, 10)
                Select Case rnd.Next(0, 2)
                    Case = 0
                        y1 = -1 * y1
                End Select
            Loop While (Math.Abs(x1) = Math.Abs(y1))
            y2 = rnd.Next(1, 10)
            Select Case rnd.Next(0, 2)
                Case = 0
                    y2 = -1 * y2
            End Select
            ' Replacing 1 with 10 means the Case 1 branch below is never reached; k = -1 still
            ' takes the "-" branch.
            Select Case y2
                Case 1
                    y2 = 10
            End Select
            Select Case y2
                Case Is < -1
                    tmp9 = y2.ToString & tmp1 & "^"
                Case -1
                    tmp9 = "-" & tmp1 & "^"
                Case 1
                    tmp9 = tmp1 & "^"
                Case Is > 1
                    tmp9 = y2.ToString & tmp1 & "^"
            End Select
            ' The linear coefficient is k times the root-constant sum. It can be -1 only when k =
            ' -1 and x1+y1 = 1, and in that case it is written as "-x".
            c = (x1 + y1) * y2
            Select Case c
                Case Is < -1
                    tmp9 &= c.ToString & tmp1
                Case -1
                    tmp9 &= "-" & tmp1
                Case 0
                    tmp9 &= ""
                Case 1
                    tmp9 &= "+" & tmp1
                Case Is > 1
                    tmp9 &= "+" & c.ToString & tmp1
            End Select
            ' The constant term is k*x1*y1, which is never 0, since all three factors are nonzero.
            c = x1 * y1 * y2
            Select Case c
                Case Is < 0
                    tmp9 &= c.ToString
                Case 0
                    tmp9 &= ""
                Case Is > 0
                    tmp9 &= "+" & c.ToString
            End Select
            tmp9 &= "=0"
            tmp7 = tmp1 & "=" & (-1 * x1).ToString & ", " & tmp1 & "=" & (-1 * y1).ToString
            monst(n) = tmp9
            mkota(n) = tmp7
            Select Case x1
                Case Is < 0
                    tmp5 = tmp1 & x1.ToString
                Case 0
                    tmp5 = tmp1
                Case Is > 0
                    tmp5 = tmp1 & "+" & x1.ToString
            End Select
            Select Case y1
                Case Is < 0
                    tmp6 = tmp1 & y1.ToString
                Case 0
                    tmp6 = tmp1
                Case Is > 0
                    tmp6 = tmp1 & "+" & y1.ToString
            End Select
            ' This step writes k in digits: k = 3 gives "3(x+2)(x-5)=0".
            stkota(n) = y2.ToString & "(" & tmp5 & ")(" & tmp6 & ")=0"
            stkota(n + 10) = tmp5 & "=0，" & tmp6 & "=0"
            stkota(n + 20) = tmp7
            stkota(n + 30) = ""
        Next
        ' The heading and the ten rows are drawn exactly as in the other routines, with answers at
        ' x 400 only when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Call Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
End Class
