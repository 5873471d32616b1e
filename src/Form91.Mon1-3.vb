' Generates three kinds of ten-problem worksheets on square roots, and also provides a
' prime-factorisation helper. Mon1, Mon2 and Mon3 each follow the same sequence. They call syoki,
' write the instruction heading into monst(0), and put each problem in monst(1..10) and its answer
' in mkota(1..10). They keep up to three solution lines per problem in stkota(i), stkota(i + 10)
' and stkota(i + 20), then draw everything through Gyou2 onto img and show img in PictureBox1. In
' the stored text, a number between two "&" marks is a radicand, so "-&18&" is −√18 and "-3&2&" is
' the same term simplified to −3√2. Soinsubunkai stands apart and shares no state with the
' generators.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets per-worksheet state: Button12 is visible only while RadioButton6 is checked, and
    ''' every solution line is blanked so nothing from an earlier set carries over.
    ''' </summary>
    Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()
        For i = 1 To 100
            ' Covers all of stkota(1..100), although each generator fills only slots 1 to 30
            ' (problem i uses i, i + 10 and i + 20).
            stkota(i) = ""
        Next
    End Sub
    ''' <summary>
    ''' Builds the factorisation text of num over the primes 2 to 109, in increasing order, joined
    ''' by "×". Factors above 109 stay in num and are left out. Exponents above 6 are written as squares, e.g. 2⁷ gives "8^×2".
    ''' Example: 72 = 2³×3² gives "2~×3^".
    ''' </summary>
    Public Function Soinsubunkai(ByVal num As Integer) As String
        ' SS holds the primes at indexes 2 to 30, and suii(i) receives the exponent found for
        ' SS(i); index 0 and 1 of both arrays are never read.
        Dim SS(30) As Long, s As String, i As Integer, S1 As Integer, S2 As Integer, S3 As Integer, suii(30) As Integer
        ' The prime table is in increasing order, which is what makes the result list factors from
        ' smallest to largest.
        SS(2) = 2 : SS(3) = 3 : SS(4) = 5 : SS(5) = 7 : SS(6) = 11 : SS(7) = 13 : SS(8) = 17 : SS(9) = 19 : SS(10) = 23
        SS(11) = 29 : SS(12) = 31 : SS(13) = 37 : SS(14) = 41 : SS(15) = 43 : SS(16) = 47 : SS(17) = 53 : SS(18) = 59
        SS(19) = 61 : SS(20) = 67 : SS(21) = 71 : SS(22) = 73 : SS(23) = 79 : SS(24) = 83 : SS(25) = 89 : SS(26) = 97
        SS(27) = 101 : SS(28) = 103 : SS(29) = 107 : SS(30) = 109
        For i = 2 To 30
            suii(i) = 0
        Next
        S3 = 0
        ' S1 is the largest exponent tried for each prime: 20 for 2, 13 for 3, 9 for 5, 8 for 7, 6
        ' for 11 to 31, then 4 and finally 3 for the largest primes.
        For i = 2 To 30
            Select Case i
                Case 2
                    S1 = 20
                Case 3
                    S1 = 13
                Case 4
                    S1 = 9
                Case 5
                    S1 = 8
                Case 6 To 11
                    S1 = 6
                Case 12 To 26
                    S1 = 4
                Case 26 To 30
                    S1 = 3
            End Select
            S3 = 0
            ' Keeps the largest S2 whose power divides num; since p^k dividing num implies every
            ' lower power does, this is the prime's multiplicity, capped at S1. For 160 and p = 2,
            ' the powers 2, 4, 8, 16 and 32 divide but 64 does not, so S3 = 5.
            For S2 = 1 To S1
                If num Mod (SS(i) ^ S2) = 0 Then S3 = S2
            Next
            If S3 = 0 Then
                num = num
                suii(i) = 0
            Else
                ' The division is exact because SS(i)^S3 divides num, so the later primes work on
                ' what remains: 160 becomes 5 here, and p = 5 then gets exponent 1.
                num = num / (SS(i) ^ S3)
                suii(i) = S3
            End If
        Next
        ' The first factor is written without a leading "×"; the branch further down repeats the
        ' same exponent formatting with the separator in front.
        s = ""
        For i = 2 To 30
            If suii(i) <> 0 Then
                If s = "" Then
                    If suii(i) = 1 Then s = SS(i).ToString
                    If suii(i) > 1 Then
                        ' Exponents 2 and 3 get a single marker after the prime. Higher exponents
                        ' are rewritten as a perfect square, plus one extra factor of the prime
                        ' when the exponent is odd; for 2 and 3 fixed strings are used. 160 = 2⁵×5
                        ' therefore becomes "4^×2×5".
                        Select Case suii(i)
                            Case 2
                                s = SS(i).ToString & "^"
                            Case 3
                                s = SS(i).ToString & "~"
                            Case 4
                                If SS(i) = 2 Then
                                    s = "4^"
                                ElseIf SS(i) = 3 Then
                                    s = "9^"
                                Else
                                    s = SS(i).ToString & "¡"
                                End If
                            Case 5
                                If SS(i) = 2 Then
                                    s = "4^" & "×2"
                                ElseIf SS(i) = 3 Then
                                    s = "9^" & "×3"
                                Else
                                    s = (SS(i) * SS(i)).ToString & "^" & "×" & SS(i)
                                End If
                            Case 6
                                If SS(i) = 2 Then
                                    s = "8^"
                                ElseIf SS(i) = 3 Then
                                    s = "27^"
                                Else
                                    s = (SS(i) * SS(i) * SS(i)).ToString & "^"
                                End If
                            Case Else
                                ' For exponents of 7 and above, the base is p raised to half the
                                ' exponent (integer division), plus a trailing "×p" when the
                                ' exponent is odd: 5⁷ gives "125^×5" and 2⁸ gives "16^".
                                s = CLng(SS(i) ^ (suii(i) \ 2)).ToString & "^"
                                If suii(i) Mod 2 = 1 Then s = s & "×" & SS(i)
                        End Select
                    End If
                Else
                    ' Same formatting as the first-factor branch, with each piece prefixed by "×".
                    If suii(i) = 1 Then
                        s = s & "×" & SS(i).ToString
                    Else
                        Select Case suii(i)
                            Case 2
                                s = s & "×" & SS(i).ToString & "^"
                            Case 3
                                s = s & "×" & SS(i).ToString & "~"
                            Case 4
                                If SS(i) = 2 Then
                                    s = s & "×" & "4^"
                                ElseIf SS(i) = 3 Then
                                    s = s & "×" & "9^"
                                Else
                                    s = s & "×" & SS(i).ToString & "¡"
                                End If
                            Case 5
                                If SS(i) = 2 Then
                                    s = s & "×" & "4^" & "×2"
                                ElseIf SS(i) = 3 Then
                                    s = s & "×" & "9^" & "×3"
                                Else
                                    s = s & "×" & (SS(i) * SS(i)).ToString & "^" & "×" & SS(i)
                                End If
                            Case 6
                                If SS(i) = 2 Then
                                    s = s & "×" & "8^"
                                ElseIf SS(i) = 3 Then
                                    s = s & "×" & "27^"
                                Else
                                    s = s & "×" & (SS(i) * SS(i) * SS(i)).ToString & "^"
                                End If
                            Case Else
                                s = s & "×" & CLng(SS(i) ^ (suii(i) \ 2)).ToString & "^"
                                If suii(i) Mod 2 = 1 Then s = s & "×" & SS(i)
                        End Select
                    End If
                End If
            End If
        Next
        ' Returns "" when num is 1 or has no prime factor up to 109 (e.g. 113); a negative num is
        ' handled by the same arithmetic, so its sign never appears in the text.
        Return s
    End Function
    ''' <summary>
    ''' Builds ten problems that each add four root terms over two different radicands n1 and n2.
    ''' Each problem is answered by collecting like terms into a√n1 + b√n2.
    ''' </summary>
    Sub Mon1()
        syoki()
        miti(1) = 2
        Dim n1 As Integer, n2 As Integer, m1 As Integer, m2 As Integer
        Dim s11 As Integer, s12 As Integer, m11 As Integer, m12 As Integer, m21 As Integer, m22 As Integer
        Dim s1 As String, s2 As String, m1s As String, m2s As String, s3 As String, s4 As String, s3ss As String, s4ss As String
        Dim m3ss As String, m4ss As String, s5 As String, m5 As String
        ' Blanks the drawing area before the new set is drawn over it.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            s1 = "" : s2 = "" : s3 = "" : s4 = "" : m1s = "" : m2s = "" : s5 = "" : m5 = ""
            m3ss = "" : m4ss = "" : s3ss = "" : s4ss = ""
            ' Both radicands come from the square-free list 2, 3, 5, 6, 7, 10, 15 and are redrawn
            ' until they differ, so the answer always has two kinds of root to collect.
            Do
                Select Case rnd.Next(0, 7)
                    Case 0
                        n1 = 2
                    Case 1
                        n1 = 3
                    Case 2
                        n1 = 5
                    Case 3
                        n1 = 6
                    Case 4
                        n1 = 7
                    Case 5
                        n1 = 10
                    Case 6
                        n1 = 15
                End Select
                Select Case rnd.Next(0, 7)
                    Case 0
                        n2 = 2
                    Case 1
                        n2 = 3
                    Case 2
                        n2 = 5
                    Case 3
                        n2 = 6
                    Case 4
                        n2 = 7
                    Case 5
                        n2 = 10
                    Case 6
                        n2 = 15
                End Select
            Loop Until n1 <> n2
            ' Coefficients are nonzero in −10..10. Every radicand shown (coefficient² × n) must
            ' stay under 100, and m1 ≠ m2 and s11 ≠ s12 keep the two terms of each pair from being
            ' identical.
            Do
                m1 = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then m1 = -1 * m1
                m2 = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then m2 = -1 * m2
                s11 = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then s11 = -1 * s11
                s12 = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then s12 = -1 * s12
            Loop Until ((m1 * m1 * n1 < 100 And (m2 * m2 * n1) < 100 And s11 * s11 * n2 < 100 And s12 * s12 * n2 < 100) And m1 <> m2 And s11 <> s12)
            ' Multipliers of 1 to 6 are placed in front of the second root of each pair, and they
            ' are redrawn until they differ.
            Do
                m11 = rnd.Next(1, 7)
                m12 = rnd.Next(1, 7)
            Loop Until m11 <> m12
            ' s1 always opens the problem, so it carries a sign only when negative; every other
            ' term gets an explicit "+" or "-".
            If m1 < 0 Then
                s1 = "-&" & (m1 * m1 * n1).ToString & "&"
            Else
                s1 = "&" & (m1 * m1 * n1).ToString & "&"
            End If
            ' A multiplier of 1 is not printed, so the term reads as a bare root with its sign.
            If m2 < 0 Then
                If m11 = 1 Then
                    m1s = "-&" & (m2 * m2 * n1).ToString & "&"
                Else
                    m1s = "-" & m11.ToString & "&" & (m2 * m2 * n1).ToString & "&"
                End If
            Else
                If m11 = 1 Then
                    m1s = "+&" & (m2 * m2 * n1).ToString & "&"
                Else
                    m1s = "+" & m11.ToString & "&" & (m2 * m2 * n1).ToString & "&"
                End If
            End If
            If s11 < 0 Then
                s2 = "-&" & (s11 * s11 * n2).ToString & "&"
            Else
                s2 = "+&" & (s11 * s11 * n2).ToString & "&"
            End If
            If s12 < 0 Then
                If m12 = 1 Then
                    m2s = "-&" & (s12 * s12 * n2).ToString & "&"
                Else
                    m2s = "-" & m12.ToString & "&" & (s12 * s12 * n2).ToString & "&"
                End If
            Else
                If m12 = 1 Then
                    m2s = "+&" & (s12 * s12 * n2).ToString & "&"
                Else
                    m2s = "+" & m12.ToString & "&" & (s12 * s12 * n2).ToString & "&"
                End If
            End If
            ' Three term orders are possible; s1 always stays first, so the leading term never
            ' starts with "+".
            Select Case rnd.Next(0, 3)
                Case 0
                    s5 = s1 & m1s & s2 & m2s
                Case 1
                    s5 = s1 & s2 & m1s & m2s
                Case 2
                    s5 = s1 & s2 & m2s & m1s
            End Select
            ' Collected coefficients. Example: n1 = 2, n2 = 3, m1 = 3, m2 = -2, m11 = 4, s11 = 1,
            ' s12 = 2, m12 = 1 gives the problem "&18&-4&8&+&3&+&12&" and m21 = 3 − 8 = −5, m22 =
            ' 1 + 2 = 3.
            m21 = m1 + m2 * m11
            m22 = s11 + s12 * m12
            ' The answer lists the smaller radicand first. A zero coefficient drops its term, and
            ' the remaining term then loses its "+". When both coefficients are zero the answer is
            ' "0"; for the example above the answer is "-5&2&+3&3&".
            If n1 > n2 Then
                Select Case m22
                    Case Is < -1
                        m5 = m22.ToString & "&" & n2.ToString & "&"
                    Case -1
                        m5 = "-&" & n2.ToString & "&"
                    Case 0
                        m5 = ""
                    Case 1
                        m5 = "&" & n2.ToString & "&"
                    Case Is > 1
                        m5 = m22.ToString & "&" & n2.ToString & "&"
                End Select
                ' If the leading √n2 term vanished, the √n1 term is written on its own as the
                ' first term, or as "0" when it also vanished.
                If m22 = 0 Then
                    Select Case m21
                        Case Is < -1
                            m5 = m21.ToString & "&" & n1.ToString & "&"
                        Case -1
                            m5 = "-&" & n1.ToString & "&"
                        Case 0
                            m5 = "0"
                        Case 1
                            m5 = "&" & n1.ToString & "&"
                        Case Is > 1
                            m5 = m21.ToString & "&" & n1.ToString & "&"
                    End Select
                Else
                    Select Case m21
                        Case Is < -1
                            m5 = m5 & m21.ToString & "&" & n1.ToString & "&"
                        Case -1
                            m5 = m5 & "-&" & n1.ToString & "&"
                        Case 0
                            m5 = m5
                        Case 1
                            m5 = m5 & "+&" & n1.ToString & "&"
                        Case Is > 1
                            m5 = m5 & "+" & m21.ToString & "&" & n1.ToString & "&"
                    End Select
                End If
            Else
                Select Case m21
                    Case Is < -1
                        m5 = m21.ToString & "&" & n1.ToString & "&"
                    Case -1
                        m5 = "-&" & n1.ToString & "&"
                    Case 0
                        m5 = ""
                    Case 1
                        m5 = "&" & n1.ToString & "&"
                    Case Is > 1
                        m5 = m21.ToString & "&" & n1.ToString & "&"
                End Select
                ' Mirror of the n1 > n2 branch, with √n1 leading.
                If m21 = 0 Then
                    Select Case m22
                        Case Is < -1
                            m5 = m22.ToString & "&" & n2.ToString & "&"
                        Case -1
                            m5 = "-&" & n2.ToString & "&"
                        Case 0
                            m5 = "0"
                        Case 1
                            m5 = "&" & n2.ToString & "&"
                        Case Is > 1
                            m5 = m22.ToString & "&" & n2.ToString & "&"
                    End Select
                Else
                    Select Case m22
                        Case Is < -1
                            m5 = m5 & m22.ToString & "&" & n2.ToString & "&"
                        Case -1
                            m5 = m5 & "-&" & n2.ToString & "&"
                        Case 0
                            m5 = m5
                        Case 1
                            m5 = m5 & "+&" & n2.ToString & "&"
                        Case Is > 1
                            m5 = m5 & "+" & m22.ToString & "&" & n2.ToString & "&"
                    End Select
                End If
            End If
            monst(i) = s5
            mkota(i) = m5
            ' The step line rewrites each of the four terms as coefficient√radicand in the fixed
            ' order s1, m1s, s2, m2s. No zero case is needed because m1, s11, m2·m11 and s12·m12
            ' are all nonzero.
            Select Case m1
                Case Is < -1
                    s3ss = m1.ToString & "&" & n1.ToString & "&"
                Case -1
                    s3ss = "-&" & n1.ToString & "&"
                Case 1
                    s3ss = "&" & n1.ToString & "&"
                Case Is > 1
                    s3ss = m1.ToString & "&" & n1.ToString & "&"
            End Select
            Select Case (m2 * m11)
                Case Is < -1
                    m3ss = (m2 * m11).ToString & "&" & n1.ToString & "&"
                Case -1
                    m3ss = "-&" & n1.ToString & "&"
                Case 1
                    m3ss = "+&" & n1.ToString & "&"
                Case Is > 1
                    m3ss = "+" & (m2 * m11).ToString & "&" & n1.ToString & "&"
            End Select
            Select Case s11
                Case Is < -1
                    s4ss = s11.ToString & "&" & n2.ToString & "&"
                Case -1
                    s4ss = "-&" & n2.ToString & "&"
                Case 1
                    s4ss = "+&" & n2.ToString & "&"
                Case Is > 1
                    s4ss = "+" & s11.ToString & "&" & n2.ToString & "&"
            End Select
            Select Case (s12 * m12)
                Case Is < -1
                    m4ss = (s12 * m12).ToString & "&" & n2.ToString & "&"
                Case -1
                    m4ss = "-&" & n2.ToString & "&"
                Case 1
                    m4ss = "+&" & n2.ToString & "&"
                Case Is > 1
                    m4ss = "+" & (s12 * m12).ToString & "&" & n2.ToString & "&"
            End Select
            ' Slot i holds the simplified terms, slot i + 10 the answer, and slot i + 20 is left
            ' empty.
            stkota(i) = s3ss & m3ss & s4ss & m4ss
            stkota(i + 10) = m5
            stkota(i + 20) = ""
            ' When simplifying changes nothing, the step would only repeat the problem, so the
            ' answer moves up into slot i and the other slots are cleared.
            If stkota(i) = s5 Then
                stkota(i) = m5
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
        Next
        ' The heading is drawn at 0 with last argument 15. Problem rows use 30 and step down by
        ' 55, from 55 for (1) to 550 for (10); with RadioButton5 checked, each row also shows "="
        ' and the answer.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems of the form ±√(m1²·n1) plus a term that equals (m2/m3)√n1 but is written
    ''' as a fraction over √n1. The answer is a single possibly fractional multiple of √n1.
    ''' </summary>
    Sub Mon2()
        syoki()
        miti(1) = 2
        Dim n1 As Integer, m1 As Integer, m2 As Integer, m3 As Integer
        Dim n3 As Integer, n4 As Integer, gcd As Integer
        Dim s1 As String, s2 As String, m1s As String, m2s As String, s3 As String, s5 As String, m5 As String
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            s1 = "" : s2 = "" : s3 = "" : s5 = "" : m5 = "" : m1s = "" : m2s = ""
            ' n1 is drawn from a square-free list that includes the two-digit radicands 10, 14 and
            ' 15.
            Select Case rnd.Next(0, 8)
                Case 0
                    n1 = 2
                Case 1
                    n1 = 3
                Case 2
                    n1 = 5
                Case 3
                    n1 = 6
                Case 4
                    n1 = 7
                Case 5
                    n1 = 10
                Case 6
                    n1 = 14
                Case 7
                    n1 = 15
            End Select
            ' Redraws until the radicand m1²·n1 shown for the first term is below 100.
            Do
                m1 = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then m1 = -1 * m1
            Loop Until m1 * m1 * n1 < 100
            ' Draws a fraction m2/m3 with a signed numerator and reduces it. Trial division by 1
            ' to 10 keeps the largest common divisor, which is the exact gcd because the
            ' denominator is at most 10.
            Do
                m2 = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then m2 = -1 * m2
                m3 = rnd.Next(1, 11)
                n3 = m2
                n4 = m3
                gcd = 1
                For i2 = 1 To 10
                    If n3 Mod i2 = 0 And n4 Mod i2 = 0 Then
                        gcd = i2
                    End If
                Next
                m2 = n3 / gcd
                m3 = n4 / gcd
            Loop Until n4 <> 1 And Math.Abs(m2 * n1) < 100
            If m1 < 0 Then
                s1 = "-&" & (m1 * m1 * n1).ToString & "&"
            Else
                s1 = "&" & (m1 * m1 * n1).ToString & "&"
            End If
            ' The second term's numerator is n1·m2, reduced against m3, because (n1·m2/m3)/√n1
            ' equals (m2/m3)√n1. Example: n1 = 6, m2/m3 = 3/4 gives 18/4, which reduces to 9/2, so
            ' the term is 9/(2√6).
            n3 = n1 * m2 : n4 = m3
            gcd = 1
            For i2 = 1 To 10
                If n3 Mod i2 = 0 And n4 Mod i2 = 0 Then
                    gcd = i2
                End If
            Next
            n3 = n3 / gcd
            n4 = n4 / gcd
            ' A denominator of 1 is left out. The marker placed before n1 depends on whether n1
            ' has one or two digits.
            If n4 = 1 Then
                If n1.ToString.Length = 1 Then
                    s2 = "Þ#" & Math.Abs(n3).ToString & "/" & "ß" & n1.ToString & "#Ý"
                Else
                    s2 = "Þ#" & Math.Abs(n3).ToString & "/" & "á" & n1.ToString & "#Ý"
                End If
            Else
                If n1.ToString.Length = 1 Then
                    s2 = "Þ#" & Math.Abs(n3).ToString & "/" & n4.ToString & "ß" & n1.ToString & "#Ý"
                Else
                    s2 = "Þ#" & Math.Abs(n3).ToString & "/" & n4.ToString & "á" & n1.ToString & "#Ý"
                End If
            End If
            ' The sign is taken from n3, which has the sign of m2, and is put in front because
            ' only |n3| was written into the fraction.
            If n3 < 0 Then
                s2 = "-" & s2
            Else
                s2 = "+" & s2
            End If
            s5 = s1 & s2
            ' The answer coefficient is m1 + m2/m3 = (m1·m3 + m2)/m3, reduced. Example: m1 = 2 and
            ' 3/4 give 11/4, so the answer is "#11√6/4#", which is 2√6 + 3/4·√6.
            n3 = m1 * m3 + m2 : n4 = m3
            gcd = 1
            For i2 = 1 To 10
                If n3 Mod i2 = 0 And n4 Mod i2 = 0 Then
                    gcd = i2
                End If
            Next
            n3 = n3 / gcd
            n4 = n4 / gcd
            ' A reduced denominator of 1 means an integer multiple of √n1. A zero numerator also
            ' lands here, because every divisor of the denominator divides 0 and the gcd equals
            ' the denominator.
            If n4 = 1 Then
                Select Case n3
                    Case Is < -1
                        m5 = n3.ToString & "&" & n1.ToString & "&"
                    Case -1
                        m5 = "-&" & n1.ToString & "&"
                    Case 0
                        m5 = "0"
                    Case 1
                        m5 = "&" & n1.ToString & "&"
                    Case Is > 1
                        m5 = n3.ToString & "&" & n1.ToString & "&"
                End Select
            Else
                Select Case n3
                    Case Is < -1
                        m5 = "-#" & Math.Abs(n3).ToString & "√" & n1.ToString & "/" & n4.ToString & "#"
                    Case -1
                        m5 = "-#√" & n1.ToString & "/" & n4.ToString & "#"
                    Case 0
                        m5 = "0"
                    Case 1
                        m5 = "#√" & n1.ToString & "/" & n4.ToString & "#"
                    Case Is > 1
                        m5 = "#" & Math.Abs(n3).ToString & "√" & n1.ToString & "/" & n4.ToString & "#"
                End Select
            End If
            monst(i) = s5
            mkota(i) = m5
            ' The step line shows both terms as multiples of √n1, with the second term's
            ' coefficient as the fraction m2/m3.
            Select Case m1
                Case Is < -1
                    m1s = m1.ToString & "&" & n1.ToString & "&"
                Case -1
                    m1s = "-&" & n1.ToString & "&"
                Case 1
                    m1s = "&" & n1.ToString & "&"
                Case Is > 1
                    m1s = m1.ToString & "&" & n1.ToString & "&"
            End Select
            ' After reduction the fraction may be an integer, and it is then written like an
            ' ordinary coefficient with its sign.
            If m3 = 1 Then
                Select Case m2
                    Case Is < -1
                        m2s = m2.ToString & "&" & n1.ToString & "&"
                    Case -1
                        m2s = "-&" & n1.ToString & "&"
                    Case 1
                        m2s = "+&" & n1.ToString & "&"
                    Case Is > 1
                        m2s = "+" & m2.ToString & "&" & n1.ToString & "&"
                End Select
            Else
                If m2 < 0 Then
                    m2s = "-#" & Math.Abs(m2).ToString & "/" & m3.ToString & "#&" & n1.ToString & "&"
                Else
                    m2s = "+#" & Math.Abs(m2).ToString & "/" & m3.ToString & "#&" & n1.ToString & "&"
                End If
            End If
            ' The solution-line layout and the collapse rule are the same as in Mon1.
            stkota(i) = m1s & m2s
            stkota(i + 10) = m5
            stkota(i + 20) = ""
            If stkota(i) = s5 Then
                stkota(i) = m5
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems that add m1√(n1·n2) to ± the root of the fraction n1/n2, where n1 and n2
    ''' are distinct primes from 2, 3, 5 and 7. The answer is a fractional multiple of √(n1·n2).
    ''' </summary>
    Sub Mon3()
        syoki()
        miti(1) = 2
        Dim n1 As Integer, n2 As Integer, m1 As Integer, m2 As Integer, m3 As Integer
        Dim s1 As String, s2 As String, sy As String, m5 As String, m1s As String
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            s1 = "" : s2 = "" : sy = "" : m5 = "" : m1s = ""
            ' The twelve cases are every ordered pair of distinct primes from 2, 3, 5 and 7, so
            ' each fraction appears both ways round.
            Select Case rnd.Next(0, 12)
                Case 0
                    n1 = 2 : n2 = 3
                Case 1
                    n1 = 2 : n2 = 5
                Case 2
                    n1 = 2 : n2 = 7
                Case 3
                    n1 = 3 : n2 = 5
                Case 4
                    n1 = 3 : n2 = 7
                Case 5
                    n1 = 5 : n2 = 7
                Case 6
                    n1 = 3 : n2 = 2
                Case 7
                    n1 = 5 : n2 = 2
                Case 8
                    n1 = 7 : n2 = 2
                Case 9
                    n1 = 5 : n2 = 3
                Case 10
                    n1 = 7 : n2 = 3
                Case 11
                    n1 = 7 : n2 = 5
            End Select
            ' m1 is a nonzero coefficient in −10..10 on √(n1·n2); a coefficient of 1 is written as
            ' a bare root.
            m1 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then m1 = -1 * m1
            Select Case m1
                Case Is < -1
                    s1 = m1.ToString & "&" & (n2 * n1).ToString & "&"
                Case -1
                    s1 = "-&" & (n2 * n1).ToString & "&"
                Case 1
                    s1 = "&" & (n2 * n1).ToString & "&"
                Case Is > 1
                    s1 = m1.ToString & "&" & (n2 * n1).ToString & "&"
            End Select
            ' s2 is the fraction as shown in the problem. sy is the same term rewritten as
            ' √(n1·n2)/n2 for the step line, and both receive the same random sign, which m2
            ' records as ±1.
            s2 = "¶#" & n1.ToString & "/" & n2.ToString & "#"
            sy = "#√" & (n1 * n2).ToString & "/" & n2.ToString & "#"
            If rnd.Next(0, 2) < 1 Then
                m2 = -1
                s2 = "-" & s2
                sy = "-" & sy
            Else
                m2 = 1
                s2 = "+" & s2
                sy = "+" & sy
            End If
            ' Here m5 holds the problem text and m1s the answer, unlike the naming in Mon1 and
            ' Mon2.
            m5 = s1 & s2
            ' m1√(n1·n2) ± √(n1·n2)/n2 combines to (m1·n2 ± 1)/n2 · √(n1·n2). Example: n1 = 2, n2
            ' = 3, m1 = 2, sign + gives 7/3, so the answer is "#7√6/3#".
            m3 = (m1 * n2) + m2
            ' Trial division by 1 to 10 keeps the largest common divisor of numerator and
            ' denominator; n2 is at most 7, so it is found exactly.
            Dim m31 As Integer = m3, n31 As Integer = n2, gcd As Integer = 1
            For i2 = 1 To 10
                If m31 Mod i2 = 0 And n31 Mod i2 = 0 Then
                    gcd = i2
                End If
            Next
            m31 = m31 / gcd
            n31 = n31 / gcd
            ' The answer uses the same formatting rules as Mon2: an integer coefficient when the
            ' denominator reduces to 1, and otherwise a fraction carrying √(n1·n2).
            If n31 = 1 Then
                Select Case m31
                    Case Is < -1
                        m1s = m31.ToString & "&" & (n2 * n1).ToString & "&"
                    Case -1
                        m1s = "-&" & (n2 * n1).ToString & "&"
                    Case 0
                        m1s = "0"
                    Case 1
                        m1s = "&" & (n2 * n1).ToString & "&"
                    Case Is > 1
                        m1s = m31.ToString & "&" & (n2 * n1).ToString & "&"
                End Select
            Else
                Select Case m31
                    Case Is < -1
                        m1s = "-#" & Math.Abs(m31).ToString & "√" & (n2 * n1).ToString & "/" & n31.ToString & "#"
                    Case -1
                        m1s = "-#√" & (n2 * n1).ToString & "/" & n31.ToString & "#"
                    Case 0
                        m1s = "0"
                    Case 1
                        m1s = "#√" & (n2 * n1).ToString & "/" & n31.ToString & "#"
                    Case Is > 1
                        m1s = "#" & Math.Abs(m31).ToString & "√" & (n2 * n1).ToString & "/" & n31.ToString & "#"
                End Select
            End If
            monst(i) = m5
            mkota(i) = m1s
            ' The step line pairs the original first term with the rewritten second term, so the
            ' collapse rule below fires only if that text equals the problem.
            stkota(i) = s1 & sy
            stkota(i + 10) = m1s
            stkota(i + 20) = ""
            If stkota(i) = m5 Then
                stkota(i) = m1s
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
        Next
        ' Draws the heading and the ten rows with the same positions and answer option as Mon1 and
        ' Mon2.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
End Class
