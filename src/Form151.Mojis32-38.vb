' Generates random square-root calculation exercises, one per routine, and fills the shared
' problem and answer fields. Radicals are written in a text markup where the radicand sits between
' two & signs, optionally after an integer coefficient (√12 appears as 2&3&), and a trailing ^
' marks a squared bracket. Each routine draws operands from rnd, writes the problem to monst0, an
' intermediate step to stkota0 and the simplified answer to mkota0 and stkota1. Trial-division
' loops find greatest common divisors and largest square factors. Every routine first sets mkind0,
' calls syoki(), then sets miti(1) and the instruction text in monst(0).
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Builds √k1(√k10 ± kv2√k3), or the same bracket times √k1, with k10 = kv1²·k2 shown
    ''' unsimplified. The answer distributes √k1, simplifies each product and merges the two terms
    ''' when their radicands match. Example: k1=2, k2=3, kv1=2, k3=6, kv2=2 gives √2(√12+2√6); 24
    ''' and 48 reduce to 2√6 and 4√3, so the answer is 2&amp;6&amp;+4&amp;3&amp;.
    ''' </summary>
    Sub Mojis32()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim kv1, kv2 As Integer
        Dim k1, k2, k3 As Integer
        Dim s1a, s1b1, s1b2, s1b3, s1c1, s1c2, s1c3 As String
        Dim k10, k20, k4 As Integer
        Dim sv0, sv1, sv2, sv3, sv4 As String
        Dim pp, qq, qq2 As Integer '有理化後の約数
        Dim rr, rr2, tt As Integer
        ' k1 comes from seven squarefree radicands; rnd.Next excludes its upper bound, so 0..6
        ' hits every case.
        Select Case rnd.Next(0, 7)
            Case 0
                k1 = 2
            Case 1
                k1 = 3
            Case 2
                k1 = 5
            Case 3
                k1 = 6
            Case 4
                k1 = 7
            Case 5
                k1 = 10
            Case 6
                k1 = 15
        End Select
        ' Redraw until k10 = k2·kv1² is below 100, so the displayed radicand has at most two
        ' digits; kv1 = 1 leaves k10 = k2, so the loop can always end.
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    k2 = 2
                Case 1
                    k2 = 3
                Case 2
                    k2 = 5
                Case 3
                    k2 = 6
                Case 4
                    k2 = 7
                Case 5
                    k2 = 10
                Case 6
                    k2 = 15
            End Select
            kv1 = rnd.Next(1, 7)
            k10 = k2 * kv1 * kv1
        Loop While k10 >= 100
        ' Same bound for k20 = kv2²·k3; kv2 starts at 2, so the second term always shows a
        ' coefficient.
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    k3 = 2
                Case 1
                    k3 = 3
                Case 2
                    k3 = 5
                Case 3
                    k3 = 6
                Case 4
                    k3 = 7
                Case 5
                    k3 = 10
                Case 6
                    k3 = 15
            End Select
            kv2 = rnd.Next(2, 7)
            k20 = kv2 * kv2 * k3
        Loop While k20 >= 100
        ' s1b1 is the unsimplified √k10, s1b2 and s1b3 its simplified form kv1√k2 (coefficient
        ' dropped when kv1 = 1), s1c1 the term kv2√k3, and s1c2 and s1c3 that coefficient and
        ' radical kept apart.
        s1a = "&" & k1.ToString & "&"
        s1b1 = "&" & k10.ToString & "&"
        s1c1 = kv2.ToString() & "&" & k3.ToString & "&"
        s1c2 = kv2.ToString()
        s1c3 = "&" & k3.ToString() & "&"
        If kv1 = 1 Then
            s1b2 = ""
        Else
            s1b2 = kv1.ToString()
        End If
        s1b3 = "&" & k2.ToString() & "&"
        ' k4 (±1) and sv0 hold the same random operator: k4 for the arithmetic, sv0 for the text.
        If rnd.Next(0, 2) < 1 Then
            k4 = -1
            sv0 = "-"
        Else
            k4 = 1
            sv0 = "+"
        End If
        ' Randomly puts √k1 before or after the bracket; stkota0 shows the distributed step with
        ' √k10 already simplified, e.g. 2&2&&3&+2&2&&6& for the example above.
        If rnd.Next(0, 2) < 1 Then
            sv1 = s1a & "(" & s1b1 & sv0 & s1c1 & ")"
            stkota0 = s1b2 & s1a & s1b3 & sv0 & s1c2 & s1a & s1c3
        Else
            sv1 = "(" & s1b1 & sv0 & s1c1 & ")" & "×" & s1a
            stkota0 = s1b2 & s1b3 & s1a & sv0 & s1c2 & s1c3 & s1a
        End If
        ' Keeps the largest tt up to 100 whose square divides rr, then divides it out twice, so rr
        ' holds the squarefree part and qq the coefficient. For rr = 24 the last hit is tt = 2,
        ' giving 2√6.
        rr = k1 * k10
        pp = 1
        For tt = 1 To 100
            If rr Mod (tt * tt) = 0 Then
                pp = tt
            End If
        Next
        ' / gives a Double that is converted back to Integer; the result is exact because pp²
        ' divides rr.
        rr = rr / pp / pp
        qq = pp
        ' A squarefree part of 1 means the product is a perfect square, so only the integer is
        ' written; a coefficient of 1 is left out.
        If rr = 1 Then
            sv2 = qq.ToString()
        Else
            If qq = 1 Then
                sv2 = "&" & rr.ToString() & "&"
            Else
                sv2 = qq.ToString() & "&" & rr.ToString() & "&"
            End If
        End If
        ' Same reduction for √k1 times the second term; kv2 is still inside k20, so it comes back
        ' in qq2 (48 → 4√3). sv3 carries the operator in front.
        rr2 = k1 * k20
        pp = 1
        For tt = 1 To 100
            If rr2 Mod (tt * tt) = 0 Then
                pp = tt
            End If
        Next
        rr2 = rr2 / pp / pp
        qq2 = pp
        If rr2 = 1 Then
            sv3 = sv0 & qq2.ToString()
        Else
            If qq2 = 1 Then
                sv3 = sv0 & "&" & rr2.ToString() & "&"
            Else
                sv3 = sv0 & qq2.ToString() & "&" & rr2.ToString() & "&"
            End If
        End If
        sv4 = sv2 & sv3
        ' Like radicands merge into one term with coefficient qq + k4·qq2. A coefficient of ±1
        ' becomes a bare or negated radical, and 0 becomes "0".
        If rr = rr2 Then
            Select Case qq + qq2 * k4
                Case Is < -1
                    sv4 = (qq + qq2 * k4).ToString() & "&" & rr.ToString() & "&"
                Case -1
                    sv4 = "-&" & rr.ToString() & "&"
                Case 0
                    sv4 = "0"
                Case 1
                    sv4 = "&" & rr.ToString() & "&"
                Case Is > 1
                    sv4 = (qq + qq2 * k4).ToString() & "&" & rr.ToString() & "&"
            End Select
            ' When both products are perfect squares the merged result is a plain integer,
            ' replacing the radical form just built.
            If rr = 1 Then
                Select Case qq + qq2 * k4
                    Case Is < 0
                        sv4 = (qq + qq2 * k4).ToString()
                    Case 0
                        sv4 = "0"
                    Case Is > 0
                        sv4 = (qq + qq2 * k4).ToString()
                End Select
            End If
        End If
        ' monst0 gets the problem, and mkota0 and stkota1 get the answer. If the step text equals
        ' the problem text, stkota0 gets the answer instead and the later step fields are cleared.
        monst0 = sv1
        mkota0 = sv4
        stkota1 = mkota0
        If stkota0 = sv1 Then
            stkota0 = sv4
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub
    ''' <summary>
    ''' Builds (√k1 ± √k2)×1/√k3, rationalizes each quotient √(k/k3) into a√b/c, and merges the
    ''' terms when b matches. Example: k3=6, k1=2, k2=8 with plus gives √3/3 and 2√3/3, which sum to
    ''' 9√3/9 and reduce to &amp;3&amp;.
    ''' </summary>
    Sub Mojis33()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim k1, k2, k3, k4 As Integer
        Dim s10, s11, s20, s21, sv0, sv1, sv2 As String
        Dim t1, t2, t3, t4, t5, t6, t7, t8 As Integer
        Dim t10 As Integer '約分用
        ' The whole draw repeats until both squarefree radicands t5 and t8 are below 100.
        Do
            Select Case rnd.Next(0, 8)
                Case 0
                    k3 = 2
                Case 1
                    k3 = 3
                Case 2
                    k3 = 5
                Case 3
                    k3 = 6
                Case 4
                    k3 = 7
                Case 5
                    k3 = 10
                Case 6
                    k3 = 14
                Case 7
                    k3 = 15
            End Select
            ' k1 and k2 are 2..21 and must differ.
            Do
                k1 = rnd.Next(2, 22)
                k2 = rnd.Next(2, 22)
            Loop While k1 = k2
            If rnd.Next(0, 2) < 1 Then
                k4 = -1
                sv0 = "-"
            Else
                k4 = 1
                sv0 = "+"
            End If
            ' The fraction markup uses a different marker character when k3 has two digits.
            If k3.ToString.Length = 1 Then
                sv1 = "(&" + k1.ToString + "&" + sv0 + "&" + k2.ToString + "&)" + "×" + "Þ#" + "1" + "/" + "ß" + k3.ToString + "#" + "Ý"
            Else
                sv1 = "(&" + k1.ToString + "&" + sv0 + "&" + k2.ToString + "&)" + "×" + "Þ#" + "1" + "/" + "á" + k3.ToString + "#" + "Ý"
            End If
            ' Reduces k1/k3 by their gcd: t3 ends as the largest t10 dividing both. Checking up to
            ' 20 is enough because k3 is at most 15. For k1 = 2, k3 = 6 the fraction becomes 1/3.
            t1 = k1
            t2 = k3
            t3 = 1
            For t10 = 1 To 20
                If t1 Mod t10 = 0 And t2 Mod t10 = 0 Then
                    t3 = t10
                End If
            Next t10
            t1 = t1 / t3
            t2 = t2 / t3
            ' A denominator of 1 means the quotient is a whole radicand, written as &t1&;
            ' otherwise the ¶ fraction form is used.
            If t2 = 1 Then
                s10 = "&" + t1.ToString() + "&"
            Else
                s10 = "¶#" + t1.ToString() + "/" + t2.ToString() + "#"
            End If
            t1 = k2
            t2 = k3
            t3 = 1
            For t10 = 1 To 20
                If t1 Mod t10 = 0 And t2 Mod t10 = 0 Then
                    t3 = t10
                End If
            Next t10
            t1 = t1 / t3
            t2 = t2 / t3
            If t2 = 1 Then
                s11 = "&" + t1.ToString() + "&"
            Else
                s11 = "¶#" + t1.ToString() + "/" + t2.ToString() + "#"
            End If
            ' stkota0 is the step √(k1/k3) ± √(k2/k3), with both fractions reduced.
            stkota0 = s10 + sv0 + s11
            ' Rationalizes using √(a/b) = √(ab)/b: multiplies the reduced numerator by the
            ' denominator and pulls out the largest square factor, so t4 is its root and t5 the
            ' squarefree radicand. For 1/3: ab = 3, t4 = 1, t5 = 3.
            t1 = k1
            t2 = k3
            t3 = 1
            For t10 = 1 To 20
                If t1 Mod t10 = 0 And t2 Mod t10 = 0 Then
                    t3 = t10
                End If
            Next t10
            t1 = t1 / t3
            t2 = t2 / t3
            t1 = t1 * t2
            t2 = t2
            t3 = 1
            For t10 = 1 To 100
                If t1 Mod (t10 * t10) = 0 Then
                    t3 = t10
                End If
            Next t10
            t1 = t1 / t3 / t3
            t4 = t3
            t5 = t1
            ' Cancels the common factor of the coefficient t4 and the denominator t2, so 2√3/6
            ' would become √3/3.
            t1 = t4
            t2 = t2
            t3 = 1
            For t10 = 1 To 20
                If t1 Mod t10 = 0 And t2 Mod t10 = 0 Then
                    t3 = t10
                End If
            Next t10
            t4 = t1 / t3
            t2 = t2 / t3
            ' With denominator 1 the term is an integer (t5 = 1) or c√b; otherwise it uses the # √
            ' / # fraction form, leaving out a coefficient of 1.
            If t2 = 1 Then
                If t5 = 1 Then
                    s20 = t4.ToString()
                Else
                    If t4 = 1 Then
                        s20 = "&" + t5.ToString + "&"
                    Else
                        s20 = t4.ToString() + "&" + t5.ToString + "&"
                    End If
                End If
            Else
                If t4 = 1 Then
                    s20 = "#" + "√" + t5.ToString() + "/" + t2.ToString + "#"
                Else
                    s20 = "#" + t4.ToString() + "√" + t5.ToString() + "/" + t2.ToString + "#"
                End If
            End If
            ' Same rationalization for k2/k3, with results in t6 (denominator), t7 (coefficient)
            ' and t8 (radicand) so t2, t4 and t5 survive for the merge. For k2 = 8, k3 = 6: 4/3 →
            ' √12/3 → 2√3/3.
            t1 = k2
            t6 = k3
            t3 = 1
            For t10 = 1 To 20
                If t1 Mod t10 = 0 And t6 Mod t10 = 0 Then
                    t3 = t10
                End If
            Next t10
            t1 = t1 / t3
            t6 = t6 / t3
            t1 = t1 * t6
            t6 = t6
            t3 = 1
            For t10 = 1 To 100
                If t1 Mod (t10 * t10) = 0 Then
                    t3 = t10
                End If
            Next t10
            t1 = t1 / t3 / t3
            t7 = t3
            t8 = t1
            t1 = t7
            t6 = t6
            t3 = 1
            For t10 = 1 To 20
                If t1 Mod t10 = 0 And t6 Mod t10 = 0 Then
                    t3 = t10
                End If
            Next t10
            t7 = t1 / t3
            t6 = t6 / t3
            If t6 = 1 Then
                If t8 = 1 Then
                    s21 = t7.ToString()
                Else
                    If t7 = 1 Then
                        s21 = "&" + t8.ToString() + "&"
                    Else
                        s21 = t7.ToString() + "&" + t8.ToString() + "&"
                    End If
                End If
            Else
                If t7 = 1 Then
                    s21 = "#" + "√" + t8.ToString() + "/" + t6.ToString() + "#"
                Else
                    s21 = "#" + t7.ToString() + "√" + t8.ToString() + "/" + t6.ToString() + "#"
                End If
            End If
            ' By default the answer is the two rationalized terms side by side.
            sv2 = s20 + sv0 + s21


            ' Equal radicands merge over the common denominator t2·t6 with numerator t4·t6 ±
            ' t2·t7. In the example 1·3 + 3·2 = 9 over 9, which reduces by the gcd to 1/1.
            If t5 = t8 Then
                t1 = t4 * t6 + t2 * t7 * k4
                t2 = t2 * t6
                t3 = 1
                For t10 = 1 To 100
                    If t1 Mod t10 = 0 And t2 Mod t10 = 0 Then
                        t3 = t10
                    End If
                Next t10
                t1 = t1 / t3
                t2 = t2 / t3

                ' A denominator of 1 gives an integer or c√b, with coefficients 1 and -1 shown as
                ' a bare or negated radical.
                If t2 = 1 Then
                    If t5 = 1 Then
                        sv2 = t1.ToString()
                    Else
                        If t1 = 1 Then
                            sv2 = "&" + t5.ToString + "&"
                        Else
                            If t1 = -1 Then
                                sv2 = "-&" + t5.ToString + "&"
                            Else
                                sv2 = t1.ToString() + "&" + t5.ToString + "&"
                            End If
                        End If
                    End If
                Else
                    ' Otherwise the sign is written outside the fraction with |t1| as the
                    ' coefficient; zero becomes "0".
                    Select Case t1
                        Case Is < -1
                            sv2 = "-" + "#" + Math.Abs(t1).ToString() + "√" + t5.ToString() + "/" + t2.ToString() + "#"
                        Case -1
                            sv2 = "-" + "#" + "√" + t5.ToString() + "/" + t2.ToString + "#"
                        Case 0
                            sv2 = "0"
                        Case 1
                            sv2 = "#" + "√" + t5.ToString() + "/" + t2.ToString() + "#"
                        Case Is > 1
                            sv2 = "#" + t1.ToString() + "√" + t5.ToString() + "/" + t2.ToString() + "#"
                    End Select
                End If
            End If
        Loop Until t5 < 100 And t8 < 100
        monst0 = sv1
        mkota0 = sv2
        stkota1 = mkota0
        If stkota0 = sv1 Then '解が問題と同じとき完成解答をこたファイルに書き込む
            stkota0 = sv2
            stkota1 = "" '完成解答1
            stkota2 = "" '完成解答2
        End If
    End Sub
    ''' <summary>
    ''' Builds (√k3 + k1)(√k3 + k2) and expands it to (k3 + k1k2) + (k1 + k2)√k3. Example: k3 = 5,
    ''' k1 = 3, k2 = -2 gives (&amp;5&amp;+3)(&amp;5&amp;-2), step (&amp;5&amp;)^+(3-2)&amp;5&amp;-6
    ''' and answer -1+&amp;5&amp;.
    ''' </summary>
    Sub Mojis34()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim k1, k2, k3, k4, k5 As Integer
        Dim s20, s21, s22, s23, s24, sv1 As String
        Select Case rnd.Next(0, 10)
            Case 0
                k3 = 2
            Case 1
                k3 = 3
            Case 2
                k3 = 5
            Case 3
                k3 = 6
            Case 4
                k3 = 7
            Case 5
                k3 = 10
            Case 6
                k3 = 14
            Case 7
                k3 = 15
            Case 8
                k3 = 21
            Case 9
                k3 = 11
        End Select
        ' k1 and k2 are nonzero, 1..10 in size with a random sign, and distinct.
        Do
            k1 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then k1 = -1 * k1
            k2 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then k2 = -1 * k2
        Loop While k1 = k2
        ' s20 and s21 are signed terms: negatives keep their own minus and positives get a +.
        Select Case k1
            Case Is < 0
                s20 = k1.ToString()
            Case 0
                s20 = ""
            Case Is > 0
                s20 = "+" + k1.ToString()
        End Select
        Select Case k2
            Case Is < 0
                s21 = k2.ToString()
            Case 0
                s21 = ""
            Case Is > 0
                s21 = "+" + k2.ToString()
        End Select
        s22 = "&" + k3.ToString + "&"
        sv1 = "(" + s22 + s20 + ")" + "(" + s22 + s21 + ")"
        ' s23 is the sign of the constant k1k2 in the step; its size is added through Math.Abs.
        Select Case k1 * k2
            Case Is < 0
                s23 = "-"
            Case 0
                s23 = ""
            Case Is > 0
                s23 = "+"
        End Select
        ' Replace removes the + of a positive k1 so the summed-coefficient bracket starts with a
        ' bare number.
        stkota0 = "(" + s22 + ")^+" + "(" + s20.Replace("+", "") + s21 + ")" + s22 + s23 + Math.Abs(k1 * k2).ToString()
        ' k4 is the rational part k3 + k1k2 and k5 the coefficient of √k3. A zero k4 leaves only
        ' the radical term; otherwise the radical term is appended with its sign, and a
        ' coefficient of 1 is left out.
        k4 = k3 + k1 * k2
        If k4 = 0 Then
            s24 = ""
        Else
            s24 = k4.ToString()
        End If
        k5 = k1 + k2
        If k4 = 0 Then
            Select Case k5
                Case Is < -1
                    s24 = k5.ToString + "&" + k3.ToString + "&"
                Case -1
                    s24 = "-&" + k3.ToString + "&"
                Case 0
                    s24 = "0"
                Case 1
                    s24 = "&" + k3.ToString + "&"
                Case Is > 1
                    s24 = k5.ToString + "&" + k3.ToString + "&"
            End Select
        Else
            Select Case k5
                Case Is < -1
                    s24 += k5.ToString + "&" + k3.ToString + "&"
                Case -1
                    s24 += "-&" + k3.ToString + "&"
                Case 0
                    s24 = s24
                Case 1
                    s24 += "+&" + k3.ToString + "&"
                Case Is > 1
                    s24 += "+" + k5.ToString + "&" + k3.ToString + "&"
            End Select
        End If

        monst0 = sv1
        mkota0 = s24
        stkota1 = mkota0
        If stkota0 = sv1 Then '解が問題と同じとき完成解答をこたファイルに書き込む
            stkota0 = s24
            stkota1 = "" '完成解答1
            stkota2 = "" '完成解答2
        End If
    End Sub
    ''' <summary>
    ''' Builds (√k3 + k1)(√k3 - k1), a difference of squares. k2 = -k1 makes k5 zero, so the answer
    ''' is the integer k3 - k1². k3 is never a perfect square while k1² is, so k4 is never 0 here.
    ''' Example: k3 = 7, k1 = 3 gives step 7-9 and answer -2.
    ''' </summary>
    Sub Mojis35()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim s20, s21, s22, sv1, sv2 As String
        Dim k1, k2, k3, k4, k5 As Integer
        Select Case rnd.Next(0, 10)
            Case 0
                k3 = 2
            Case 1
                k3 = 3
            Case 2
                k3 = 5
            Case 3
                k3 = 6
            Case 4
                k3 = 7
            Case 5
                k3 = 10
            Case 6
                k3 = 14
            Case 7
                k3 = 15
            Case 8
                k3 = 21
            Case 9
                k3 = 11
        End Select
        k1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then k1 = -1 * k1
        k2 = -1 * k1
        Select Case k1
            Case Is < 0
                s20 = k1.ToString()
            Case 0
                s20 = ""
            Case Is > 0
                s20 = "+" + k1.ToString()
        End Select
        Select Case k2
            Case Is < 0
                s21 = k2.ToString()
            Case 0
                s21 = ""
            Case Is > 0
                s21 = "+" + k2.ToString()
        End Select
        s22 = "&" + k3.ToString + "&"
        sv1 = "(" + s22 + s20 + ")" + "(" + s22 + s21 + ")"
        ' k2·k2 equals k1² because k2 = -k1.
        stkota0 = "" + k3.ToString + "-" + (k2 * k2).ToString
        k4 = k3 + k1 * k2
        If k4 = 0 Then
            sv2 = ""
        Else
            sv2 = k4.ToString()
        End If
        k5 = k1 + k2
        If k4 = 0 Then
            Select Case k5
                Case Is < -1
                    sv2 = k5.ToString + "&" + k3.ToString + "&"
                Case -1
                    sv2 = "-&" + k3.ToString + "&"
                Case 0
                    sv2 = "0"
                Case 1
                    sv2 = "&" + k3.ToString + "&"
                Case Is > 1
                    sv2 = k5.ToString + "&" + k3.ToString + "&"
            End Select
        Else
            Select Case k5
                Case Is < -1
                    sv2 += k5.ToString + "&" + k3.ToString + "&"
                Case -1
                    sv2 += "-&" + k3.ToString + "&"
                Case 0
                    sv2 = sv2
                Case 1
                    sv2 += "+&" + k3.ToString + "&"
                Case Is > 1
                    sv2 += "+" + k5.ToString + "&" + k3.ToString + "&"
            End Select
        End If
        monst0 = sv1
        mkota0 = sv2
        stkota1 = mkota0
        If stkota0 = sv1 Then '解が問題と同じとき完成解答をこたファイルに書き込む
            stkota0 = sv2
            stkota1 = "" '完成解答1
            stkota2 = "" '完成解答2
        End If
    End Sub
    ''' <summary>
    ''' Builds the square (√k3 + k1)^ and expands it to (k3 + k1²) + 2k1√k3; k4 is always positive,
    ''' so the constant always appears. Example: k3 = 3, k1 = -2 gives step 3-2×2&amp;3&amp;+4 and
    ''' answer 7-4&amp;3&amp;.
    ''' </summary>
    Sub Mojis36()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim s20, s22, sv1, sv2 As String
        Dim k1, k2, k3, k4, k5 As Integer
        Select Case rnd.Next(0, 10)
            Case 0
                k3 = 2
            Case 1
                k3 = 3
            Case 2
                k3 = 5
            Case 3
                k3 = 6
            Case 4
                k3 = 7
            Case 5
                k3 = 10
            Case 6
                k3 = 14
            Case 7
                k3 = 15
            Case 8
                k3 = 21
            Case 9
                k3 = 11
        End Select
        k1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then k1 = -1 * k1
        k2 = k1
        Select Case k1
            Case Is < 0
                s20 = k1.ToString()
            Case 0
                s20 = ""
            Case Is > 0
                s20 = "+" + k1.ToString()
        End Select
        s22 = "&" + k3.ToString + "&"
        sv1 = "(" + s22 + s20 + ")^"
        ' The sign of the middle step term follows k1, and its size comes from Math.Abs, so it
        ' reads ±2×|k1|√k3.
        If k1 < 0 Then
            stkota0 = "" + k3.ToString + "-2×" + Math.Abs(k1).ToString + s22 + "+" + (k1 * k1).ToString
        Else
            stkota0 = "" + k3.ToString + "+2×" + Math.Abs(k1).ToString + s22 + "+" + (k1 * k1).ToString
        End If
        k4 = k3 + k1 * k1
        If k4 = 0 Then
            sv2 = ""
        Else
            sv2 = k4.ToString()
        End If
        k5 = 2 * k1
        If k4 = 0 Then
            Select Case k5
                Case Is < -1
                    sv2 = k5.ToString + "&" + k3.ToString + "&"
                Case -1
                    sv2 = "-&" + k3.ToString + "&"
                Case 0
                    sv2 = "0"
                Case 1
                    sv2 = "&" + k3.ToString + "&"
                Case Is > 1
                    sv2 = k5.ToString + "&" + k3.ToString + "&"
            End Select
        Else
            Select Case k5
                Case Is < -1
                    sv2 += k5.ToString + "&" + k3.ToString + "&"
                Case -1
                    sv2 += "-&" + k3.ToString + "&"
                Case 0
                    sv2 = sv2
                Case 1
                    sv2 += "+&" + k3.ToString + "&"
                Case Is > 1
                    sv2 += "+" + k5.ToString + "&" + k3.ToString + "&"
            End Select
        End If

        monst0 = sv1
        mkota0 = sv2
        stkota1 = mkota0
        If stkota0 = sv1 Then '解が問題と同じとき完成解答をこたファイルに書き込む
            stkota0 = sv2
            stkota1 = "" '完成解答1
            stkota2 = "" '完成解答2
        End If
    End Sub
    ''' <summary>
    ''' Builds (√k1 ± √k2)^ for two distinct primes and expands it to (k1 + k2) ± 2√(k1k2). Example:
    ''' k1 = 3, k2 = 5 with minus gives step 3-2&amp;3&amp;&amp;5&amp;+5 and answer 8-2&amp;15&amp;.
    ''' </summary>
    Sub Mojis37()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim sv0, sv1, s23 As String
        Dim k1, k2, k3, k4, k5, k8, k9 As Integer
        ' Redraws the whole pair while the product radicand is 100 or more, e.g. 11·13 = 143.
        Do
            Do
                Select Case rnd.Next(0, 9)
                    Case 0
                        k1 = 2
                    Case 1
                        k1 = 3
                    Case 2
                        k1 = 5
                    Case 3
                        k1 = 7
                    Case 4
                        k1 = 11
                    Case 5
                        k1 = 13
                    Case 6
                        k1 = 17
                    Case 7
                        k1 = 19
                    Case 8
                        k1 = 23
                End Select
                Select Case rnd.Next(0, 9)
                    Case 0
                        k2 = 2
                    Case 1
                        k2 = 3
                    Case 2
                        k2 = 5
                    Case 3
                        k2 = 7
                    Case 4
                        k2 = 11
                    Case 5
                        k2 = 13
                    Case 6
                        k2 = 17
                    Case 7
                        k2 = 19
                    Case 8
                        k2 = 23
                End Select
            Loop While k1 = k2
            If rnd.Next(0, 2) < 1 Then
                k3 = -1
                sv0 = "-"
            Else
                k3 = 1
                sv0 = "+"
            End If
            ' The step k1 ± 2√k1√k2 + k2 places the two radicals side by side in the markup.
            sv1 = "(&" + k1.ToString + "&" + sv0 + "&" + k2.ToString + "&)^"
            stkota0 = "" + k1.ToString + sv0 + "2&" + k1.ToString + "&&" + k2.ToString + "&+" + k2.ToString
            k4 = k1 + k2
            Select Case k4
                Case Is < 0
                    s23 = k4.ToString()
                Case 0
                    s23 = ""
                Case Is > 0
                    s23 = k4.ToString()
            End Select
            ' Pulls the largest square factor out of k1k2, checking roots up to 21; k9 is its root
            ' and k5 the remaining radicand. A product of distinct primes has no square factor, so
            ' k9 stays 1.
            k5 = k1 * k2
            k9 = 1
            For k8 = 1 To 21
                If k5 Mod (k8 * k8) = 0 Then
                    k9 = k8
                End If
            Next
            k5 = k5 / k9 / k9
            ' A remaining radicand of 1 gives an integer answer; otherwise s23 gets the cross term
            ' 2·k9√k5 after the constant k1 + k2.
            If k5 = 1 Then
                s23 = (k1 + k2 + k9 * k3).ToString
            Else
                s23 += sv0 + (2 * k9).ToString() + "&" + k5.ToString + "&"
            End If
        Loop While k5 >= 100
        monst0 = sv1
        mkota0 = s23
        stkota1 = mkota0
        If stkota0 = sv1 Then '解が問題と同じとき完成解答をこたファイルに書き込む
            stkota0 = s23
            stkota1 = "" '完成解答1
            stkota2 = "" '完成解答2
        End If
    End Sub
    ''' <summary>
    ''' Like Mojis37, but k1 and k2 may contain square factors; k10 and k11 hold their simplified
    ''' forms (√12 as 2&amp;3&amp;) for the step k1 ± 2×k10×k11 + k2. Example: k1 = 6, k2 = 10 with
    ''' minus: the product 60 = 4·15 gives 16-4&amp;15&amp;.
    ''' </summary>
    Sub Mojis38()
        mkind0 = 1 '種類分けナンバー
        syoki() '初期化
        miti(1) = 2
        monst(0) = "次の計算をしなさい。" '問題文格納用
        Dim sv0, sv1, s24 As String
        Dim k1, k2, k3, k4, k5, k7, k8, k9 As Integer
        Dim k10, k11 As String
        ' The outer loop redraws everything while the reduced radicand k5 is 100 or more.
        Do
            Do
                Select Case rnd.Next(0, 11)
                    Case 0
                        k1 = 2
                        k10 = "&2&"
                    Case 1
                        k1 = 3
                        k10 = "&3&"
                    Case 2
                        k1 = 5
                        k10 = "&5&"
                    Case 3
                        k1 = 6
                        k10 = "&6&"
                    Case 4
                        k1 = 7
                        k10 = "&7&"
                    Case 5
                        k1 = 8
                        k10 = "2&2&"
                    Case 6
                        k1 = 10
                        k10 = "&10&"
                    Case 7
                        k1 = 12
                        k10 = "2&3&"
                    Case 8
                        k1 = 15
                        k10 = "&15&"
                    Case 9
                        k1 = 18
                        k10 = "3&2&"
                    Case 10
                        k1 = 20
                        k10 = "2&5&"
                End Select
                Select Case rnd.Next(0, 11)
                    Case 0
                        k2 = 2
                        k11 = "&2&"
                    Case 1
                        k2 = 3
                        k11 = "&3&"
                    Case 2
                        k2 = 5
                        k11 = "&5&"
                    Case 3
                        k2 = 6
                        k11 = "&6&"
                    Case 4
                        k2 = 7
                        k11 = "&7&"
                    Case 5
                        k2 = 8
                        k11 = "2&2&"
                    Case 6
                        k2 = 10
                        k11 = "&10&"
                    Case 7
                        k2 = 12
                        k11 = "2&3&"
                    Case 8
                        k2 = 15
                        k11 = "&15&"
                    Case 9
                        k2 = 18
                        k11 = "3&2&"
                    Case 10
                        k2 = 20
                        k11 = "2&5&"
                End Select
                ' k9 here is the gcd of k1 and k2, and pairs that are equal or coprime are
                ' redrawn. A prime dividing both means its square divides k1k2, so the cross term
                ' always simplifies.
                k9 = 1
                For k7 = 1 To 20
                    If k1 Mod k7 = 0 And k2 Mod k7 = 0 Then
                        k9 = k7
                    End If
                Next
            Loop While k1 = k2 Or k9 = 1
            If rnd.Next(0, 2) < 1 Then
                k3 = -1
                sv0 = "-"
            Else
                k3 = 1
                sv0 = "+"
            End If
            sv1 = "(&" + k1.ToString + "&" + sv0 + "&" + k2.ToString + "&)^"
            stkota0 = "" + k1.ToString + sv0 + "2×" + k10 + "×" + k11 + "+" + k2.ToString
            k4 = k1 + k2
            Select Case k4
                Case Is < 0
                    s24 = k4.ToString()
                Case 0
                    s24 = ""
                Case Is > 0
                    s24 = k4.ToString()
            End Select
            ' k9 is reused as the root of the largest square factor of k1k2. A perfect-square
            ' product, e.g. 2·8 = 16 with k9 = 4, gives the integer k1 + k2 ± 2k9, which is 18 for
            ' plus.
            k5 = k1 * k2
            k9 = 1
            For k8 = 1 To 21
                If k5 Mod (k8 * k8) = 0 Then
                    k9 = k8
                End If
            Next
            k5 = k5 / k9 / k9
            If k5 = 1 Then
                s24 = (k1 + k2 + k9 * k3 * 2).ToString
            Else
                s24 += sv0 + (2 * k9).ToString() + "&" + k5.ToString + "&"
            End If
        Loop While k5 >= 100
        monst0 = sv1
        mkota0 = s24
        stkota1 = mkota0
        If stkota0 = sv1 Then '解が問題と同じとき完成解答をこたファイルに書き込む
            stkota0 = s24
            stkota1 = "" '完成解答1
            stkota2 = "" '完成解答2
        End If
    End Sub
End Class
