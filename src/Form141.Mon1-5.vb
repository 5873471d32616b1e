' Generates worksheets of ten quadratic equations with square-root coefficients. Each MonN
' generator calls syoki first, then draws random parameters and builds three kinds of text for
' each problem: the problem in monst(1..10), with monst(0) as the heading; the answer in mkota;
' and up to four step strings in stkota at c, c+10, c+20 and c+30. It then clears a 600 by 610
' area of g, passes each row to Gyou2, and finally hands img to PictureBox1. Answers are drawn
' beside the problems only when RadioButton5 is checked. Numbers wrapped in &…& get the same
' wrapping the code gives to the square-free part of a simplified root, so they stand under a root
' sign. Soinsubunkai separately turns an integer into a product-of-prime-powers string in the same
' markup.
Partial Class Form141
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets state shared by every generator. Button12 is visible only while RadioButton6 is
    ''' checked, and stkota slots 1 to 100 are emptied so steps from the previous worksheet cannot
    ''' show through any slot the next generator leaves unset.
    ''' </summary>
    Public Sub syoki()
        Button12.Hide()
        If (RadioButton6.Checked) Then
            Button12.Show()
        End If
        Dim k As Integer
        For k = 1 To 100
            stkota(k) = ""
        Next
    End Sub
    ''' <summary>
    ''' Factors num over the primes 2 to 109 only and returns the factors joined by ×, with each
    ''' prime power in the markup below. A cofactor above 109 still left in num after the loop is
    ''' not written out. Worked case, 360: 2 divides up to 8, so indecs(2)=3 and num becomes 45;
    ''' then 3 gives exponent 2, leaving 5; then 5 gives exponent 1, leaving 1. The result is
    ''' "2~×3^×5".
    ''' </summary>
    Public Function Soinsubunkai(ByVal num As Integer) As String
        ' sosu is used from index 2. Positions 2 to 30 hold the first 29 primes in order, so j
        ' walks the primes and indecs(j) stores the exponent of sosu(j).
        Dim sosu(30) As Long
        Dim i, j, k, n, num2, indecs() As Integer
        ReDim indecs(30)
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
        For j = 2 To 30
            indecs(j) = 0
        Next
        n = 0
        ' k caps the exponent tried for each prime, so the tested power stays exact in Double,
        ' e.g. 2^20 = 1048576, 3^13 = 1594323, 7^8 = 5764801. j = 26 matches Case 12 To
        ' 26 first, so it gets k = 6.
        For j = 2 To 30
            Select Case j
                Case 2
                    k = 20
                Case 3
                    k = 13
                Case 4
                    k = 9
                Case 5
                    k = 8
                Case 6 To 11
                    k = 6
                Case 12 To 26
                    k = 6
                Case 26 To 30
                    k = 6
            End Select
            n = 0
            ' Every i up to k is tried and n keeps the last one that divides, which is the highest
            ' exponent because divisibility by p^i implies divisibility by every lower power. p^i
            ' is a Double here, so the Mod is done in floating point.
            For i = 1 To k
                If (num Mod (sosu(j) ^ i) = 0) Then
                    n = i
                End If
            Next
            ' When p does not divide num, n stays 0 and num passes to the next prime unchanged.
            If (n = 0) Then
                num2 = num
                indecs(j) = 0
            Else
                ' The division is exact because p^n divides num, and CInt only converts the Double
                ' quotient back to Integer.
                num2 = CInt(num / (sosu(j) ^ n))
                indecs(j) = n
            End If
            num = num2
        Next
        Dim s As String
        s = ""
        ' Builds the text in prime order. The first factor gets no leading × and every later one
        ' is prefixed by it; otherwise both branches format exponents the same way.
        For j = 2 To 30
            If (indecs(j) <> 0) Then
                If s = "" Then
                    If (indecs(j) = 1) Then
                        s = sosu(j).ToString
                    End If
                    If (indecs(j) > 1) Then
                        ' Exponent 2 is written as p followed by "^", the square marker, and
                        ' exponent 3 as p followed by "~". Exponent 4 is written as a square, "4^"
                        ' for 2 (4 squared = 16) and "9^" for 3, while larger primes use the "¡"
                        ' marker instead.
                        Select Case indecs(j)
                            Case 2
                                s = sosu(j).ToString & "^"
                            Case 3
                                s = sosu(j).ToString & "~"
                            Case 4
                                If (sosu(j) = 2) Then
                                    s = "4^"
                                ElseIf (sosu(j) = 3) Then
                                    s = "9^"
                                Else
                                    s = sosu(j).ToString & "¡"
                                End If
                            ' Exponent 5 is written as a square times the prime: 2^5 becomes
                            ' "4^×2" (16×2 = 32) and 5^5 becomes "25^×5".
                            Case 5
                                If (sosu(j) = 2) Then
                                    s = "4^" & "×2"
                                ElseIf (sosu(j) = 3) Then
                                    s = "9^" & "×3"
                                Else
                                    s = (sosu(j) * sosu(j)).ToString & "^×" & CStr(sosu(j))
                                End If
                            Case 6
                                If (sosu(j) = 2) Then
                                    s = "8^"
                                ElseIf (sosu(j) = 3) Then
                                    s = "27^"
                                Else
                                    s = (sosu(j) * sosu(j) * sosu(j)).ToString & "^"
                                End If
                            ' For exponents 7 and up, the base is p^(e\2), squared, followed by ×p
                            ' when e is odd. So 2^7 gives "8^×2" (64×2 = 128) and 2^8 gives "16^".
                            Case Else
                                s = CLng(sosu(j) ^ (indecs(j) \ 2)).ToString & "^"
                                If indecs(j) Mod 2 = 1 Then s = s & "×" & CStr(sosu(j))
                        End Select
                    End If
                Else
                    If (indecs(j) = 1) Then
                        s = s & "×" & sosu(j).ToString
                    Else
                        Select Case indecs(j)
                            Case 2
                                s = s & "×" & sosu(j).ToString & "^"
                            Case 3
                                s = s & "×" & sosu(j).ToString & "~"
                            Case 4
                                If (sosu(j) = 2) Then
                                    s = s & "×4^"
                                ElseIf (sosu(j) = 3) Then
                                    s = s & "×9^"
                                Else
                                    s = s & "×" & sosu(j).ToString & "¡"
                                End If
                            Case 5
                                If (sosu(j) = 2) Then
                                    s = s & "×4^" & "×2"
                                ElseIf (sosu(j) = 3) Then
                                    s = s & "×9^" & "×3"
                                Else
                                    s = s & "×" & (sosu(j) * sosu(j)).ToString & "^×" & CStr(sosu(j))
                                End If
                            Case 6
                                If (sosu(j) = 2) Then
                                    s = s & "×8^"
                                ElseIf (sosu(j) = 3) Then
                                    s = s & "×27^"
                                Else
                                    s = s & "×" & (sosu(j) * sosu(j) * sosu(j)).ToString & "^"
                                End If
                            Case Else
                                s = s & "×" & CLng(sosu(j) ^ (indecs(j) \ 2)).ToString & "^"
                                If indecs(j) Mod 2 = 1 Then s = s & "×" & CStr(sosu(j))
                        End Select
                    End If
                End If
            End If
        Next
        ' An input of 1 leaves every exponent at 0 and returns an empty string.
        Return s
    End Function
    ''' <summary>
    ''' Makes factored equations (v ± √i)(v ± √j) = 0 with distinct i and j. The answer is read off
    ''' the factors by flipping each sign, and the only step sets each factor to zero.
    ''' </summary>
    Public Sub Mon1()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        Dim i, j, c As Integer
        Dim a, b, aa, bb, ccc, kou1, s As String
        For c = 1 To 10
            aa = ""
            bb = ""
            ccc = ""
            kou1 = ""
            s = ""
            ' The unknown is picked from x, y or a, once per problem.
            Select Case rnd.Next(0, 3)
                Case 0
                    aa = "x"
                Case 1
                    aa = "y"
                Case 2
                    aa = "a"
            End Select
            ' i and j come from the same list of square-free numbers and are redrawn until they
            ' differ, so the two roots are always distinct.
            Do
                Select Case rnd.Next(0, 10)
                    Case 0
                        i = 2
                    Case 1
                        i = 3
                    Case 2
                        i = 5
                    Case 3
                        i = 6
                    Case 4
                        i = 7
                    Case 5
                        i = 10
                    Case 6
                        i = 14
                    Case 7
                        i = 15
                    Case 8
                        i = 21
                    Case 9
                        i = 30
                End Select
                Select Case rnd.Next(0, 10)
                    Case 0
                        j = 2
                    Case 1
                        j = 3
                    Case 2
                        j = 5
                    Case 3
                        j = 6
                    Case 4
                        j = 7
                    Case 5
                        j = 10
                    Case 6
                        j = 14
                    Case 7
                        j = 15
                    Case 8
                        j = 21
                    Case 9
                        j = 30
                End Select
            Loop While (i = j)
            ' bb is the sign inside the first factor and ccc is the sign of its root. A "+" factor
            ' gives a negative root, while a "-" factor gives a positive root written with no
            ' sign, hence the empty string. a and b do the same for the second factor.
            If (rnd.Next(0, 2) < 1) Then
                bb = "+"
                ccc = "-"
            Else
                bb = "-"
                ccc = ""
            End If
            If (rnd.Next(0, 2) < 1) Then
                a = "+"
                b = "-"
            Else
                a = "-"
                b = ""
            End If
            ' With aa="x", bb="+", i=6, a="-" and j=10, this gives "(x+&6&)(x-&10&)=0" and the
            ' answer "x=-&6&, x=&10&".
            kou1 = "(" & aa & bb & "&" & i.ToString & "&)(" & aa & a & "&" & j.ToString & "&)=0"
            s = aa & "=" & ccc & "&" & i.ToString & "&, " & aa & "=" & b & "&" & j.ToString & "&"
            monst(c) = kou1
            mkota(c) = s
            '中
            stkota(c) = ""
            ' Of the four step slots, c and c+30 stay empty, c+10 holds both factors set to zero,
            ' and c+20 repeats the answer.
            stkota(c + 10) = aa & bb & "&" & i.ToString & "&=0，" & aa & a & "&" & j.ToString & "&=0"
            stkota(c + 20) = s
            stkota(c + 30) = ""
        Next
        ' Row c is drawn at y = 55·c, so problem 10 lands at 550. Answers go in a second column at
        ' x 400 only when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For c = 1 To 10
            If (RadioButton5.Checked) Then
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
                Gyou2(400, 55 * (c - 1) + 55, mkota(c), 30)
            Else
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes the expanded form of the Mon1 product, v² ± √i·v ± √j·v ± k√m = 0, where k√m is √(i·j)
    ''' simplified. The factored form becomes the middle step.
    ''' </summary>
    Public Sub Mon2()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        Dim i, j, c As Integer
        Dim a, b, aa, bb, ccc, kou1, s, cc As String
        Dim m1, m2, m3, m4, m5 As Integer
        For c = 1 To 10
            aa = ""
            bb = ""
            ccc = ""
            kou1 = ""
            s = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    aa = "x"
                Case 1
                    aa = "y"
                Case 2
                    aa = "a"
            End Select
            ' The outer loop redraws the whole pair until i·j has a square factor, that is, until
            ' m5 is above 1. Because each value is square-free, this happens only when i and j
            ' share a prime: 2 and 3 give 6 and are rejected, while 6 and 10 give 60 = 4·15 and
            ' are kept.
            Do
                Do
                    Select Case rnd.Next(0, 10)
                        Case 0
                            i = 2
                        Case 1
                            i = 3
                        Case 2
                            i = 5
                        Case 3
                            i = 6
                        Case 4
                            i = 7
                        Case 5
                            i = 10
                        Case 6
                            i = 14
                        Case 7
                            i = 15
                        Case 8
                            i = 21
                        Case 9
                            i = 30
                    End Select
                    Select Case rnd.Next(0, 10)
                        Case 0
                            j = 2
                        Case 1
                            j = 3
                        Case 2
                            j = 5
                        Case 3
                            j = 6
                        Case 4
                            j = 7
                        Case 5
                            j = 10
                        Case 6
                            j = 14
                        Case 7
                            j = 15
                        Case 8
                            j = 21
                        Case 9
                            j = 30
                    End Select
                Loop While (i = j)
                ' m1 and m2 record the factor signs as ±1, so their product gives the sign cc of
                ' the constant term √i·√j.
                If (rnd.Next(0, 2) < 1) Then
                    bb = "+"
                    ccc = "-"
                    m1 = 1
                Else
                    bb = "-"
                    ccc = ""
                    m1 = -1
                End If
                If (rnd.Next(0, 2) < 1) Then
                    a = "+"
                    b = "-"
                    m2 = 1
                Else
                    a = "-"
                    b = ""
                    m2 = -1
                End If
                If (m1 * m2 < 0) Then
                    cc = "-"
                Else
                    cc = "+"
                End If
                ' Pulls squares out of i·j. m4 ends as the largest c2 up to 30 whose square
                ' divides the product, and m3 becomes the square-free rest. For 6 and 10, 60 gives
                ' m4 = 2 and m3 = 15, so the constant prints as "2&15&".
                m3 = i * j
                m4 = 1
                For c2 = 1 To 30
                    If (m3 Mod (c2 * c2) = 0) Then m4 = c2
                Next
                m3 = m3 / m4 / m4
                m5 = m4
            Loop While (m5 = 1)

            If (m5 = 1) Then
                kou1 = aa & "^" & bb & "&" & i.ToString & "&" & aa & a & "&" & j.ToString & "&" & aa & cc & "&" & m3.ToString & "&=0"
            Else
                ' Full example with aa x, bb "+" and a "-": "x^+&6&x-&10&x-2&15&=0", which is
                ' (x+√6)(x−√10) multiplied out.
                kou1 = aa & "^" & bb & "&" & i.ToString & "&" & aa & a & "&" & j.ToString & "&" & aa & cc & m5.ToString & "&" & m3.ToString & "&=0"
            End If
            s = aa & "=" & ccc & "&" & i.ToString & "&, " & aa & "=" & b & "&" & j.ToString & "&"
            monst(c) = kou1
            mkota(c) = s
            stkota(c) = ""
            ' The step shows the Mon1-style factored form, and slot c+20 repeats the answer.
            stkota(c + 10) = "(" & aa & bb & "&" & i.ToString & "&)(" & aa & a & "&" & j.ToString & "&)=0"
            stkota(c + 20) = s
            stkota(c + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For c = 1 To 10
            If (RadioButton5.Checked) Then
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
                Gyou2(400, 55 * (c - 1) + 55, mkota(c), 30)
            Else
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes (√a·v ± √b)(√c·v ± √d) = 0 from four draws from the square-free list. Each root ∓√b/√a
    ''' is rationalised to k√m/n and reduced. It is written plainly when the denominator is 1, and
    ''' as a fraction between # markers otherwise.
    ''' </summary>
    Public Sub Mon3()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        Dim a, b, c, d, idx As Integer
        Dim aa, bb, aaa, cc, dd, kou1, s1, s2, kou3, s3, bairitu As String
        Dim kyou As Boolean

        Dim m3, m4, m5, m6, m7 As Integer

        kyou = False
        For idx = 1 To 10
            aa = ""
            bb = ""
            cc = ""
            s1 = ""
            s2 = ""
            s3 = ""
            bairitu = ""
            kou3 = ""
            kou1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    aa = "x"
                Case 1
                    aa = "y"
                Case 2
                    aa = "a"
            End Select
            ' Redraws until a ≠ b, c ≠ d and the two factors are not identical (a = c with b = d).
            ' kyou is reset on each pass, so a rejected identical pair cannot block the next draw.
            Do
                kyou = False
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
                Select Case rnd.Next(0, 10)
                    Case 0
                        c = 2
                    Case 1
                        c = 3
                    Case 2
                        c = 5
                    Case 3
                        c = 6
                    Case 4
                        c = 7
                    Case 5
                        c = 10
                    Case 6
                        c = 14
                    Case 7
                        c = 15
                    Case 8
                        c = 21
                    Case 9
                        c = 30
                End Select
                Select Case rnd.Next(0, 10)
                    Case 0
                        d = 2
                    Case 1
                        d = 3
                    Case 2
                        d = 5
                    Case 3
                        d = 6
                    Case 4
                        d = 7
                    Case 5
                        d = 10
                    Case 6
                        d = 14
                    Case 7
                        d = 15
                    Case 8
                        d = 21
                    Case 9
                        d = 30
                End Select

                If (a = c And b = d) Then kyou = True
            Loop While ((a = b) Or (c = d) Or (kyou = True))
            s1 = "&" & a.ToString & "&"
            s2 = "&" & b.ToString & "&"
            s3 = "&" & c.ToString & "&"
            bairitu = "&" & d.ToString & "&"
            ' cc and dd are the signs of the two roots, opposite to the signs bb and aaa inside
            ' the factors; an empty sign means a positive root.
            If (rnd.Next(0, 2) < 1) Then
                bb = "+"
                cc = "-"
            Else
                bb = "-"
                cc = ""
            End If
            If (rnd.Next(0, 2) < 1) Then
                aaa = "+"
                dd = "-"
            Else
                aaa = "-"
                dd = ""
            End If

            ' With a=6, b=10, c=3, d=5 and signs + then -, the problem reads
            ' "(&6&x+&10&)(&3&x-&5&)=0".
            kou3 = "(" & s1 & aa & bb & s2 & ")" & "(" & s3 & aa & aaa & bairitu & ")=0"

            ' Uses √b/√a = √(ab)/a. m5 is the square-free part of a·b, m3 the root pulled out of
            ' it, and m4 the denominator a. m3/m4 is then reduced by m7, the largest c2 up to 30
            ' dividing both. For a=6, b=10: 60 splits into 2 and 15, and 2/6 reduces to 1/3,
            ' giving "x=-#√15/3#, ".
            m3 = a * b
            m4 = 1
            For c2 = 1 To 30
                If (m3 Mod (c2 * c2) = 0) Then m4 = c2
            Next
            m5 = m3 / m4 / m4
            m6 = m4
            m3 = m6
            m4 = a

            m7 = 1
            For c2 = 1 To 30
                If (m3 Mod c2 = 0 And m4 Mod c2 = 0) Then m7 = c2
            Next
            m3 = m3 / m7
            m4 = m4 / m7

            ' With denominator 1, the root is the coefficient followed by &m5&, and the
            ' coefficient is left out when it is 1. The fraction form writes √ explicitly inside
            ' the # markers.
            If (m4 = 1) Then
                If (m5 = 1) Then
                    kou1 = aa & "=" & cc & m3.ToString & ", "
                Else
                    If (m3 = 1) Then
                        kou1 = aa & "=" & cc & "&" & m5 & "&, "
                    Else
                        kou1 = aa & "=" & cc & m3.ToString & "&" & m5 & "&, "
                    End If
                End If

            Else
                If (m5 = 1) Then
                    kou1 = aa & "=" & cc & "#" & m3.ToString & "/" & m4.ToString & "#, "
                Else
                    If (m3 = 1) Then
                        kou1 = aa & "=" & cc & "#√" & m5.ToString & "/" & m4.ToString & "#, "
                    Else
                        kou1 = aa & "=" & cc & "#" & m3.ToString & "√" & m5.ToString & "/" & m4.ToString & "#, "
                    End If
                End If

            End If
            '「～また～」
            m3 = c * d
            ' Applies the same rationalisation to the second root √d/√c and appends it after the
            ' ", " that ends the first. For c=3, d=5: 15 splits into 1 and 15, and 1/3 gives
            ' "x=#√15/3#".
            m4 = 1
            For c2 = 1 To 30
                If (m3 Mod (c2 * c2) = 0) Then m4 = c2
            Next
            m5 = m3 / m4 / m4
            m6 = m4
            m3 = m6
            m4 = c

            m7 = 1
            For c2 = 1 To 100
                If (m3 Mod c2 = 0 And m4 Mod c2 = 0) Then m7 = c2
            Next
            m3 = m3 / m7
            m4 = m4 / m7

            m7 = 1
            For c2 = 1 To 100
                If (m3 Mod c2 = 0 And m4 Mod c2 = 0) Then m7 = c2
            Next
            m3 = m3 / m7
            m4 = m4 / m7

            If (m4 = 1) Then
                If (m5 = 1) Then
                    kou1 = kou1 & aa & "=" & dd & m3.ToString
                Else
                    If (m3 = 1) Then
                        kou1 = kou1 & aa & "=" & dd & "&" & m5 & "&"
                    Else
                        kou1 = kou1 & aa & "=" & dd & m3.ToString & "&" & m5 & "&"
                    End If
                End If

            Else
                If (m5 = 1) Then
                    kou1 = kou1 & aa & "=" & dd & "#" & m3.ToString & "/" & m4.ToString & "#"
                Else
                    If (m3 = 1) Then
                        kou1 = kou1 & aa & "=" & dd & "#√" & m5.ToString & "/" & m4.ToString & "#"
                    Else
                        kou1 = kou1 & aa & "=" & dd & "#" & m3.ToString & "√" & m5.ToString & "/" & m4.ToString & "#"
                    End If
                End If

            End If

            ' The problem is the factored form; the answer is the pair of rationalised roots.
            monst(idx) = kou3
            mkota(idx) = kou1
            stkota(idx) = ""
            '中
            m3 = b
            ' The step before rationalising: each root is written as the fraction b/a (then d/c),
            ' reduced by the two values' common divisor and prefixed by ¶. For example, 10/6
            ' becomes "x=-¶#5/3#，". When the denominator reduces to 1, the & wrapping is used
            ' instead.
            m4 = a

            m7 = 1
            For c2 = 1 To 30
                If (m3 Mod c2 = 0 And m4 Mod c2 = 0) Then m7 = c2
            Next
            m3 = m3 / m7
            m4 = m4 / m7

            If (m4 = 1) Then
                stkota(idx + 10) = aa & "=" & cc & "&" & m3.ToString & "&，"
            Else
                stkota(idx + 10) = aa & "=" & cc & "¶#" & m3.ToString & "/" & m4.ToString & "#，"
            End If
            m3 = d
            m4 = c

            m7 = 1
            For c2 = 1 To 30
                If (m3 Mod c2 = 0 And m4 Mod c2 = 0) Then m7 = c2
            Next
            m3 = m3 / m7
            m4 = m4 / m7

            If (m4 = 1) Then
                stkota(idx + 10) = stkota(idx + 10) & aa & "=" & dd & "&" & m3.ToString & "&"
            Else
                stkota(idx + 10) = stkota(idx + 10) & aa & "=" & dd & "¶#" & m3.ToString & "/" & m4.ToString & "#"
            End If
            ' Slot idx+20 repeats the final answer, and slots idx and idx+30 stay empty.
            stkota(idx + 20) = kou1
            stkota(idx + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For c = 1 To 10
            If (RadioButton5.Checked) Then
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
                Gyou2(400, 55 * (c - 1) + 55, mkota(c), 30)
            Else
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes equations in a repeated bracket t = (v ± √n): t² + (w1+w2)t + w1·w2 = 0. This factors
    ''' as (t+w1)(t+w2) = 0, so v = −w1 ∓ √n and v = −w2 ∓ √n, with √n simplified. The factored form
    ''' is the step.
    ''' </summary>
    Public Sub mon4()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        Dim a, b, kou1, s, ckou2, ckou, kou2, mondai, kotae As String
        Dim i, k, kazu, w1, w2, m3, m4, c As Integer
        For c = 1 To 10
            a = ""
            b = ""
            kou1 = ""
            s = ""
            ckou2 = ""
            ckou = ""
            kou2 = ""
            mondai = ""
            kotae = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    a = "x"
                Case 1
                    a = "y"
                Case 2
                    a = "a"
            End Select
            ' kazu runs from 2 to 49, since the upper bound of Next is exclusive. It is redrawn
            ' when it is a perfect square, because then its square-free part m3 is 1. m4 is the
            ' root pulled out: 12 gives m4 = 2 and m3 = 3.
            Do
                kazu = rnd.Next(2, 50)
                k = 1
                For i = 1 To 10
                    If (kazu Mod (i * i) = 0) Then k = i
                Next
                m3 = kazu / k / k
                m4 = k
            Loop While (m3 = 1)

            ' ckou is the sign inside the bracket, and kou2 is the opposite sign placed before the
            ' root in the answer.
            If (rnd.Next(0, 2) < 1) Then
                ckou = "-"
                kou2 = "+"
            Else
                ckou = "+"
                kou2 = "-"
            End If

            b = "&" & kazu.ToString & "&"
            ' w1 and w2 are nonzero integers from −10 to 10, so the constant w1·w2 is never 0 and
            ' is always printed with its sign.
            w1 = rnd.Next(1, 11)
            If (rnd.Next(0, 2) < 1) Then
                w1 = -1 * w1
            End If
            w2 = rnd.Next(1, 11)
            If (rnd.Next(0, 2) < 1) Then
                w2 = -1 * w2
            End If
            ' The bracket's coefficient is w1+w2. A value of ±1 is written as the sign alone, 0
            ' drops the term, and anything else prints the number with its sign.
            Select Case w1 + w2
                Case Is < -1
                    kou1 = (w1 + w2).ToString & "(" & a & ckou & b & ")"
                Case -1
                    kou1 = "-" & "(" & a & ckou & b & ")"
                Case 0
                    kou1 = ""
                Case 1
                    kou1 = "+" & "(" & a & ckou & b & ")"
                Case Is > 1
                    kou1 = "+" & (w1 + w2).ToString & "(" & a & ckou & b & ")"
            End Select
            If (w1 * w2 < 0) Then
                s = (w1 * w2).ToString
            Else
                s = "+" & (w1 * w2).ToString
            End If
            ' Example: kazu=12, ckou "-", w1=3 and w2=−5 give "(x-&12&)^-2(x-&12&)-15=0" and the
            ' answer "x=-3+2&3&, x=5+2&3&", since t² − 2t − 15 = (t−5)(t+3).
            mondai = "(" & a & ckou & b & ")^" & kou1 & s & "=0"
            If (m4 = 1) Then
                ckou2 = "&" & m3.ToString & "&"
            Else
                ckou2 = m4.ToString & "&" & m3.ToString & "&"
            End If

            ' Equal w1 and w2 give a double root, so only one answer is written.
            If (w1 = w2) Then
                kotae = a & "=" & (-1 * w1).ToString & kou2 & ckou2
            Else
                kotae = a & "=" & (-1 * w1).ToString & kou2 & ckou2 & ", " & a & "=" & (-1 * w2).ToString & kou2 & ckou2
            End If
            monst(c) = mondai
            mkota(c) = kotae
            If (w1 < 0) Then
                kou1 = w1.ToString
            Else
                kou1 = "+" & w1.ToString
            End If
            If (w2 < 0) Then
                s = w2.ToString
            Else
                s = "+" & w2.ToString
            End If
            ' The step rewrites the equation as two braces, each holding the bracket followed by
            ' w1 or w2 with its sign.
            stkota(c) = "{(" & a & ckou & b & ")" & kou1 & "}{(" & a & ckou & b & ")" & s & "}=0"
            stkota(c + 10) = kotae
            stkota(c + 20) = ""
            stkota(c + 30) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        ' Rows here are 110 apart, and the answer sits half a row lower at x 250 instead of
        ' sharing the problem's row.
        For c = 1 To 10
            If (RadioButton5.Checked) Then
                Gyou2(0, 110 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
                Gyou2(250, 110 * (c - 1) + 110, mkota(c), 30)
            Else
                Gyou2(0, 110 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes v² ± 2√i·v + (i − j) = 0, which completes to (v ± √i)² = j. The answer is the opposite
    ''' sign, √i, the Æ marker and √j. i and j are distinct values from a square-free list that
    ''' includes 1.
    ''' </summary>
    Public Sub Mon5()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        Dim i, j, c As Integer
        Dim w1, w2, a, b, aa, s, kou1, kou2, kou3, kou4 As String
        For c = 1 To 10
            aa = ""
            a = ""
            b = ""
            kou3 = ""
            s = ""
            w1 = ""
            w2 = ""
            kou4 = ""
            kou1 = ""
            kou2 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    aa = "x"
                Case 1
                    aa = "y"
                Case 2
                    aa = "a"
            End Select
            ' Both values are drawn from 1 to 15 and redrawn until i ≠ j, so the constant i − j is
            ' never 0.
            Do
                Select Case rnd.Next(0, 9)
                    Case 0
                        i = 1
                    Case 1
                        i = 2
                    Case 2
                        i = 3
                    Case 3
                        i = 5
                    Case 4
                        i = 6
                    Case 5
                        i = 7
                    Case 6
                        i = 10
                    Case 7
                        i = 14
                    Case 8
                        i = 15
                End Select
                Select Case rnd.Next(0, 9)
                    Case 0
                        j = 1
                    Case 1
                        j = 2
                    Case 2
                        j = 3
                    Case 3
                        j = 5
                    Case 4
                        j = 6
                    Case 5
                        j = 7
                    Case 6
                        j = 10
                    Case 7
                        j = 14
                    Case 8
                        j = 15
                End Select
            Loop While (i = j)
            If (rnd.Next(0, 2) < 1) Then
                w1 = "+"
                w2 = "-"
            Else
                w1 = "-"
                w2 = ""
            End If
            ' For i = 1, the root is written as a bare 1 and the middle coefficient as just 2.
            ' Otherwise √i is wrapped in & markers and the coefficient becomes 2&i&. a and kou4
            ' are strings, so the 1 is stored as the text "1".
            If (i = 1) Then
                a = 1
                kou3 = "2"
                kou4 = 1
            Else
                a = "&" & i.ToString & "&"
                kou3 = "2" & "&" & i.ToString & "&"
                kou4 = a
            End If
            ' s is the constant term i − j, written with an explicit sign even when positive.
            Select Case i - j
                Case Is < 0
                    s = (i - j).ToString
                Case Else
                    s = "+" & (i - j).ToString

            End Select
            ' Example: i=2, j=5, w1 "+" gives the problem "x^+2&2&x-3=0" and the answer
            ' "x=-&2&Æ&5&". Its roots −√2 ± √5 multiply to 2 − 5 = −3, matching the constant.
            kou1 = aa & "^" & w1 & kou3 & aa & s & "=0"
            If (j = 1) Then
                b = "1"
            Else
                b = "&" & j.ToString & "&"
            End If
            kou2 = aa & "=" & w2 & a & "Æ" & b
            monst(c) = kou1
            mkota(c) = kou2
            '中
            stkota(c) = "(" & aa & w1 & kou4 & ")^-" & i.ToString & s & "=0"
            ' Slot c holds the completed square, (v ± √i) squared minus i followed by the original
            ' constant. This slot equates v ± √i to the Æ marker and √j, and c+20 repeats the
            ' answer.
            stkota(c + 10) = aa & w1 & kou4 & "=Æ" & b
            stkota(c + 20) = kou2
            stkota(c + 30) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For c = 1 To 10
            If (RadioButton5.Checked) Then
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
                Gyou2(400, 55 * (c - 1) + 55, mkota(c), 30)
            Else
                Gyou2(0, 55 * (c - 1) + 55, "(" & c.ToString & ") " & monst(c), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub


End Class
