' Builds worksheets of ten quadratic equations in six styles, draws them onto PictureBox1, and
' keeps each problem's answer and solution steps; a separate function formats a prime
' factorization as text. Each Mon routine first calls syoki, then fills monst (slot 0 is the
' heading, 1 to 10 the problems), mkota (answers 1 to 10) and stkota, where slots i, i+10, i+20
' and i+30 hold the successive steps for problem i. In the equation text "^" after a base means
' squared, as in "(x+3)^", whose expansion begins "x^". Every generator builds all its strings
' first and only then makes the Gyou2 calls that draw them.
Partial Public Class Form121
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets shared state before a new sheet. Button12 is visible only while RadioButton6 is
    ''' checked, and stkota(1..100) is blanked so no slot keeps text from an earlier sheet,
    ''' including slots 41 to 100, which none of these generators write.
    ''' </summary>
    Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If
        For i As Integer = 1 To 100
            stkota(i) = ""
        Next
    End Sub

    ''' <summary>
    ''' Factors num over the 29 primes 2 to 109 held in kazu(2..30) and returns the factors joined
    ''' by "×", each prime with its exponent written in the notation chosen below. Prime factors
    ''' above 109 are left out of the result, and num = 1 gives "". For 72 the loop finds 2 three
    ''' times and 3 twice, leaving 1, and the result is "2~×3^". A negative num is factored by its
    ''' magnitude and no sign appears.
    ''' </summary>
    Function Soinsubunkai(num As Integer) As String
        Dim wnum As Integer
        Dim kazu(30) As Long
        Dim count, jyousu As Integer
        Dim jyou(30) As Integer
        Dim hikaku, i As Integer
        Dim soin As String
        ' Indexes 0 and 1 of kazu stay unset, and every loop below starts at 2.
        kazu(2) = 2
        kazu(3) = 3
        kazu(4) = 5
        kazu(5) = 7
        kazu(6) = 11
        kazu(7) = 13
        kazu(8) = 17
        kazu(9) = 19
        kazu(10) = 23
        kazu(11) = 29
        kazu(12) = 31
        kazu(13) = 37
        kazu(14) = 41
        kazu(15) = 43
        kazu(16) = 47
        kazu(17) = 53
        kazu(18) = 59
        kazu(19) = 61
        kazu(20) = 67
        kazu(21) = 71
        kazu(22) = 73
        kazu(23) = 79
        kazu(24) = 83
        kazu(25) = 89
        kazu(26) = 97
        kazu(27) = 101
        kazu(28) = 103
        kazu(29) = 107
        kazu(30) = 109
        For i = 2 To 30
            jyou(i) = 0
        Next
        jyousu = 0
        ' Primes are divided out in ascending order, and num shrinks as it goes, so each later
        ' prime is tested only against what is left.
        For i = 2 To 30
            ' hikaku is the highest power tried for each prime.
            Select Case i
                Case 2
                    hikaku = 20
                Case 3
                    hikaku = 13
                Case 4
                    hikaku = 9
                Case 5
                    hikaku = 8
                ' The ranges 12 To 26 and 26 To 30 overlap at 26, but Select Case takes the first
                ' match and both give 6. A prime whose power in num goes past its cap is divided
                ' out only up to the cap, and the part that remains is not reported.
                Case 6 To 11
                    hikaku = 6
                Case 12 To 26
                    hikaku = 6
                Case 26 To 30
                    hikaku = 6
            End Select
            jyousu = 0
            ' Keeps the last count whose power divides num. Because p^k dividing num means p^(k-1)
            ' does too, this is the full exponent up to the cap. With num = 72 and p = 2, the
            ' powers 2, 4 and 8 divide and 16 does not, so jyousu = 3. kazu(i) ^ count is a
            ' Double, so the Mod is done in floating point.
            For count = 1 To hikaku
                If num Mod (kazu(i) ^ count) = 0 Then
                    jyousu = count
                End If
            Next
            ' For num = 0 every power divides, so each prime gets its cap exponent, num stays 0,
            ' and the result lists all 29 primes.
            If jyousu = 0 Then
                wnum = num
                jyou(i) = 0
            Else
                ' The division is done in Double, and converting back to Integer is exact because
                ' p^jyousu divides num: 72 / 2^3 gives 9.
                wnum = num / kazu(i) ^ jyousu
                jyou(i) = jyousu
            End If
            num = wnum
        Next
        ' The text is built in the same prime order. The first factor has no leading "×", which is
        ' why every exponent case appears twice below.
        soin = ""
        For i = 2 To 30
            If jyou(i) <> 0 Then
                If soin = "" Then
                    If jyou(i) = 1 Then
                        soin = kazu(i).ToString
                    End If
                    If jyou(i) > 1 Then
                        ' Exponents are written as squares where possible: 2 takes the "^" mark
                        ' and 3 takes "~". Exponent 4 of 2 or 3 becomes a squared square ("4^",
                        ' "9^"), while larger primes take "¡". Exponent 5 is a square times the
                        ' prime (2^5 as "4^×2"), and 6 is a squared cube (2^6 as "8^").
                        Select Case jyou(i)
                            Case 2
                                soin = kazu(i).ToString + "^"
                            Case 3
                                soin = kazu(i).ToString + "~"
                            Case 4
                                If kazu(i) = 2 Then
                                    soin = "4^"
                                ElseIf kazu(i) = 3 Then
                                    soin = "9^"
                                Else
                                    soin = kazu(i).ToString + "¡"
                                End If
                            Case 5
                                If kazu(i) = 2 Then
                                    soin = "4^×2"
                                ElseIf kazu(i) = 3 Then
                                    soin = "9^×3"
                                Else
                                    soin = (kazu(i) * kazu(i)).ToString + "^×" & kazu(i)
                                End If
                            Case 6
                                If kazu(i) = 2 Then
                                    soin = "8^"
                                ElseIf kazu(i) = 3 Then
                                    soin = "27^"
                                Else
                                    soin = (kazu(i) * kazu(i) * kazu(i)).ToString + "^"
                                End If
                            Case Else
                                ' Exponents of 7 and up square the prime raised to half the
                                ' exponent (integer division), plus one more ×p when the exponent
                                ' is odd. For 2^7 that is 2^3 = 8, giving "8^×2". Only 2, 3, 5 and
                                ' 7 can reach this case, because the caps for the other primes
                                ' stop at 6.
                                soin = CLng(kazu(i) ^ (jyou(i) \ 2)).ToString + "^"
                                If jyou(i) Mod 2 = 1 Then soin = soin + "×" & kazu(i)
                        End Select
                    End If
                Else
                    ' Later factors use the same notation behind a "×". For 72 this branch appends
                    ' "×3^" to "2~".
                    If jyou(i) = 1 Then
                        soin = soin + "×" + kazu(i).ToString
                    Else
                        Select Case jyou(i)
                            Case 2
                                soin = soin + "×" + kazu(i).ToString + "^"
                            Case 3
                                soin = soin + "×" + kazu(i).ToString + "~"
                            Case 4
                                If kazu(i) = 2 Then
                                    soin = soin + "×4^"
                                ElseIf kazu(i) = 3 Then
                                    soin = soin + "×9^"
                                Else
                                    soin = soin + "×" + kazu(i).ToString + "¡"
                                End If
                            Case 5
                                If kazu(i) = 2 Then
                                    soin = soin + "×4^×2"
                                ElseIf kazu(i) = 3 Then
                                    soin = soin + "×9^×3"
                                Else
                                    soin = soin + "×" + (kazu(i) * kazu(i)).ToString + "^×" & kazu(i)
                                End If
                            Case 6
                                If kazu(i) = 2 Then
                                    soin = soin + "×8^"
                                ElseIf kazu(i) = 3 Then
                                    soin = soin + "×27^"
                                Else
                                    soin = soin + "×" + (kazu(i) * kazu(i) * kazu(i)).ToString + "^"
                                End If
                            Case Else
                                soin = soin + "×" + CLng(kazu(i) ^ (jyou(i) \ 2)).ToString + "^"
                                If jyou(i) Mod 2 = 1 Then soin = soin + "×" & kazu(i)
                        End Select
                    End If
                End If
            End If

        Next
        Return soin
    End Function

    ''' <summary>
    ''' Generates ten equations of the form (k+a)^2 = pk + q, each with integer roots −ru and −sa.
    ''' Each problem stores four steps: everything moved to the left, the collected trinomial, its
    ''' factors, and the roots.
    ''' </summary>
    Sub Mon1()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For i As Integer = 1 To 10
            Dim ru, sa, a, b, sara, sokan As Integer
            Dim k, gq, sig, ss, hl, laiu, hu, s, hen, wa, so As String
            Dim kai, kai2 As Boolean
            kai = False
            kai2 = False
            k = ""
            gq = ""
            sig = ""
            ss = ""
            hl = ""
            laiu = ""
            hu = ""
            s = ""
            hen = ""
            wa = ""
            so = ""
            ' The unknown is x, y or a, chosen for each problem, since rnd.Next(0, 3) yields 0, 1
            ' or 2.
            Select Case rnd.Next(0, 3)
                Case 0
                    k = "x"
                Case 1
                    k = "y"
                Case 2
                    k = "a"
            End Select

            ' ru and sa are the constants of the final factors (k+ru)(k+sa), each 1 to 9 with its
            ' sign flipped at even odds. Pairs with equal magnitude are drawn again, so the roots
            ' are distinct and ru + sa is never 0.
            Do
                ru = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then ru = -1 * ru
                sa = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then sa = -1 * sa
            Loop While Math.Abs(ru) = Math.Abs(sa)

            ' b always equals a, so the left side is (k+a)^2. The exit test needs a² ≠ ru·sa and
            ' 2a ≠ ru+sa, which makes both sara and sokan below nonzero, so the right side always
            ' has a k term and a constant.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = a
            Loop Until (ru * sa <> a * b) And (ru + sa <> a + b)

            '因数分解の式

            Select Case a
                Case Is < 0
                    ss = a.ToString
                Case 0
                    ss = ""
                Case Is > 0
                    ss = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    hl = b.ToString
                Case 0
                    hl = ""
                Case Is > 0
                    hl = "+" + b.ToString
            End Select

            ' wa starts as the left side, with ss being a written with its sign, so a = 3 gives
            ' "(x+3)^=".
            wa = "(" + k + ss + ")^="

            ' Moving the right side over must leave k² + (ru+sa)k + ru·sa, so the k coefficient on
            ' the right is 2a − (ru+sa) and the constant is a² − ru·sa. With ru = 2, sa = −5 and a
            ' = 3, sara = 9 and sokan = 19, giving "(x+3)^=9x+19".
            sara = (a + b - (ru + sa))

            ' The right side's first term carries no "+", and coefficients of ±1 print as the sign
            ' alone. laiu holds the same term negated for the moved-over form, so sara = 9 gives
            ' "9x" and "-9x".
            Select Case sara
                Case Is < -1
                    wa += sara.ToString + k
                    laiu = "+" + (-1 * sara).ToString + k
                Case -1
                    wa += "-" + k
                    laiu = "+" + k
                Case 0
                    wa = wa
                    laiu = ""
                Case 1
                    wa += k
                    laiu = "-" + k
                Case Is > 1
                    wa += sara.ToString + k
                    laiu = "-" + sara.ToString + k
            End Select

            sokan = (a * b - ru * sa)

            ' sara is nonzero for every problem because of the loop above, so the constant follows
            ' the k term and takes a "+" when positive. hu holds the constant negated: 19 gives
            ' "+19" in wa and "-19" in hu.
            If sara = 0 Then
                Select Case sokan
                    Case Is < 0
                        wa += sokan.ToString
                        hu = "+" + (-1 * sokan).ToString
                    Case 0
                        wa = wa
                        hu = ""
                    Case Is > 0
                        wa += sokan.ToString
                        hu = "-" + sokan.ToString
                End Select
            Else
                Select Case sokan
                    Case Is < 0
                        wa += sokan.ToString
                        hu = "+" + (-1 * sokan).ToString
                    Case 0
                        wa = wa
                        hu = ""
                    Case Is > 0
                        wa += "+" + sokan.ToString
                        hu = "-" + sokan.ToString
                End Select
            End If

            ' The roots are the negated factor constants: ru = 2 and sa = −5 give "x=-2, x=5".
            so = k + "=" + (-1 * ru).ToString + ", " + k + "=" + (-1 * sa).ToString

            monst(i) = wa
            mkota(i) = so

            '展開した式

            Select Case a + b
                Case Is < -1
                    s = (a + b).ToString + k
                Case -1
                    s = "-" + k
                Case 0
                    s = ""
                Case 1
                    s = "+" + k
                Case Is > 1
                    s = "+" + (a + b).ToString + k
            End Select

            ' a·b here is a², which is positive, so hen always starts with "+".
            If a * b < 0 Then
                hen = (a * b).ToString
            Else
                hen = "+" + (a * b).ToString
            End If

            If a * b = 0 Then
                hen = ""
            End If
            ' Step 1 is the square expanded with the right side moved left, not yet collected. The
            ' example gives "x^+6x+9-9x-19=0".
            stkota(i) = k + "^" + s + hen + laiu + hu + "=0"

            'てんかい2
            Select Case ru + sa
                Case Is < -1
                    laiu = (ru + sa).ToString + k
                Case -1
                    laiu = "-" + k
                Case 0
                    laiu = ""
                Case 1
                    laiu = "+" + k
                Case Is > 1
                    laiu = "+" + (ru + sa).ToString + k
            End Select

            If ru * sa < 0 Then
                hu = (ru * sa).ToString
            Else
                hu = "+" + (ru * sa).ToString
            End If

            If ru * sa = 0 Then
                hu = ""
            End If
            ' Step 2 is the collected trinomial, here "x^-3x-10=0".
            stkota(i + 10) = k + "^" + laiu + hu + "=0"

            'factor
            Select Case ru
                Case Is < 0
                    laiu = ru.ToString
                Case 0
                    laiu = ""
                Case Is > 0
                    laiu = "+" + ru.ToString
            End Select

            Select Case sa
                Case Is < 0
                    hu = sa.ToString
                Case 0
                    hu = ""
                Case Is > 0
                    hu = "+" + sa.ToString
            End Select

            ' Step 3 is the factored form, here "(x+2)(x-5)=0", and step 4 at i+30 repeats the
            ' roots.
            stkota(i + 20) = "(" + k + laiu + ")" + "(" + k + hu + ")=0"


            stkota(i + 30) = so
        Next

        Gyou2(0, 0, monst(0), 15)

        ' Problem i is drawn at height 55·i below the heading. When RadioButton5 is checked, its
        ' answer is drawn on the same row at x = 400.
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Generates ten equations (k+a)^2 = b², solved by taking square roots, with roots −a+b and
    ''' −a−b. a is nonzero in −15..15 and b is 1 to 15, so the two roots differ by 2b and are never
    ''' equal.
    ''' </summary>
    Sub Mon2()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For i As Integer = 1 To 10
            Dim a, b, c As Integer
            Dim wa, s, sa, gq, so, ss, hl As String
            Dim kai, kai2 As Boolean
            kai = False
            kai2 = False
            gq = ""
            wa = ""
            s = ""
            ss = ""
            hl = ""
            so = ""
            sa = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    gq = "x"
                Case 1
                    gq = "y"
                Case 2
                    gq = "a"
            End Select

            a = rnd.Next(1, 16)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 16)
            Select Case a
                Case Is < 0
                    wa = a.ToString
                Case 0
                    wa = ""
                Case Is > 0
                    wa = "+" + a.ToString
            End Select

            c = b * b
            Select Case c
                Case Is < 0
                    s = c.ToString
                Case 0
                    s = "0"
                Case Is > 0
                    s = c.ToString
            End Select

            ' With a = −3 and b = 5 the problem is "(x-3)^=25" and the answers are "x=8, x=-2".
            so = "(" + gq + wa + ")^=" + (b * b).ToString
            sa = gq + "=" + (-1 * a + b).ToString + ", " + gq + "=" + (-1 * a - b).ToString

            monst(i) = so
            mkota(i) = sa
            ' Step 1 is a difference of squares, (k+a+b)(k+a−b). The example gives
            ' "(x-3+5)(x-3-5)=0".
            stkota(i) = "(" + gq + wa + "+" + b.ToString + ")" + "(" + gq + wa + "-" + b.ToString + ")" + "=0"

            ' Step 2 combines the constants: a+b = 2 and a−b = −8 give "(x+2)(x-8)=0".
            Select Case a + b
                Case Is < 0
                    wa = (a + b).ToString
                Case 0
                    wa = ""
                Case Is > 0
                    wa = "+" + (a + b).ToString
            End Select

            Select Case a - b
                Case Is < 0
                    s = (a - b).ToString
                Case 0
                    s = ""
                Case Is > 0
                    s = "+" + (a - b).ToString
            End Select
            stkota(i + 10) = "(" + gq + wa + ")" + "(" + gq + s + ")=0"
            ' A zero constant collapses that factor to the bare variable. For example, a = 4 and b
            ' = 4 give "x(x+8)=0". At most one of a+b and a−b can be zero because b is at least 1.
            If a + b = 0 Then
                stkota(i + 10) = gq + "(" + gq + s + ")=0"
            End If

            If a - b = 0 Then
                stkota(i + 10) = gq + "(" + gq + wa + ")=0"
            End If
            ' Step 3 repeats the roots and step 4 is left blank.
            stkota(i + 20) = sa
            stkota(i + 30) = ""
        Next

        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Generates ten equations (k+a)^2 = b(k+a), solved by moving b(k+a) over and factoring out
    ''' (k+a), which gives roots −a and b−a. a and b are each nonzero in −9..9.
    ''' </summary>
    Sub Mon3()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For i As Integer = 1 To 10
            Dim a, b As Integer
            Dim wa, ss, hl, so, bb, hen, hu As String

            '変数かえるところ

            hu = ""
            ss = ""
            hl = ""
            wa = ""
            hen = ""
            so = ""
            bb = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    hu = "x"
                Case 1
                    hu = "y"
                Case 2
                    hu = "a"
            End Select

            '数字を定数を作るとこ

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            Select Case a
                Case Is < 0
                    ss = a.ToString
                Case 0
                    ss = ""
                Case Is > 0
                    ss = "+" + a.ToString
            End Select

            ' hl is the coefficient as printed before the bracket, so −1 shows as "-" and 1 as
            ' nothing. hen is −b with its sign, used in the moved-over factor. b = −3 gives "-3"
            ' and "+3".
            Select Case b
                Case Is < -1
                    hl = b.ToString
                    hen = "+" + (-1 * b).ToString
                Case -1
                    hl = "-"
                    hen = "+1"
                Case 1
                    hl = ""
                    hen = "-1"
                Case Is > 1
                    hl = b.ToString
                    hen = "-" + b.ToString
            End Select

            '因数分解の族の問題 展開の問題　問題の作成
            so = "(" + hu + ss + ")^=" + hl + "(" + hu + ss + ")"
            ' With a = 2 and b = −3 the problem is "(x+2)^=-3(x+2)" and the answers are "x=-2,
            ' x=-5".
            bb = hu + "=" + (-1 * a).ToString + ", " + hu + "=" + (b - a).ToString

            monst(i) = so
            mkota(i) = bb
            ' Step 1 factors out (k+a), giving "(x+2)(x+2+3)=0" for the example.
            stkota(i) = "(" + hu + ss + ")(" + hu + ss + hen + ")=0"

            'てんかい
            Select Case a - b
                ' Step 2 merges a − b into the second factor, so the example's 5 gives
                ' "(x+2)(x+5)=0". When b equals a the factor becomes the bare variable,
                ' "x(x+a)=0", matching the root b − a = 0.
                Case Is < 0
                    stkota(i + 10) = "(" + hu + ss + ")(" + hu + (a - b).ToString + ")=0"
                Case 0
                    stkota(i + 10) = hu + "(" + hu + ss + ")=0"
                Case Is > 0
                    stkota(i + 10) = "(" + hu + ss + ")(" + hu + "+" + (a - b).ToString + ")=0"
            End Select
            stkota(i + 20) = bb
            stkota(i + 30) = ""
        Next

        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Generates ten equations k² + (k+s)² = ru² + sa², where s = ru + sa. Expanding gives 2k² +
    ''' 2sk + 2·ru·sa = 0, which is 2(k+ru)(k+sa), so the roots are −ru and −sa.
    ''' </summary>
    Sub mon4()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        For i As Integer = 1 To 10
            Dim ru, sa, a As Integer
            Dim k, ss, hl, laiu, hu, sokan, sig, ka As String
            k = ""
            ss = ""
            hl = ""
            sokan = ""
            ka = ""
            sig = ""
            laiu = ""
            hu = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    k = "x"
                Case 1
                    k = "y"
                Case 2
                    k = "a"
            End Select
            ' Rejecting ru + sa = 0 keeps a constant inside the bracket (k+s), and ru ≠ sa keeps
            ' the two roots distinct.
            Do
                ru = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then ru = -1 * ru
                sa = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then sa = -1 * sa
            Loop Until ru + sa <> 0 And ru <> sa
            a = ru + sa
            Select Case a
                Case Is < 0
                    ss = a.ToString
                Case 0
                    ss = ""
                Case Is > 0
                    ss = "+" + a.ToString
            End Select


            ' a is reused and now holds (ru+sa)² − 2·ru·sa = ru² + sa², which is always positive.
            ' With ru = 1 and sa = 3: ss = "+4", a = 10, the problem is "x^+(x+4)^=10", and the
            ' answers are "x=-1, x=-3".
            a = (ru + sa) * (ru + sa) - 2 * ru * sa
            hl = a.ToString
            laiu = k + "^+(" + k + ss + ")^=" + hl
            hu = k + "=" + (-1 * ru).ToString + ", " + k + "=" + (-1 * sa).ToString

            monst(i) = laiu
            mkota(i) = hu

            ' The k coefficient 2(ru+sa) is even and nonzero, so only the < −1 and > 1 cases are
            ' reached.
            Select Case 2 * (ru + sa)
                Case Is < -1
                    ka = (2 * (ru + sa)).ToString + k
                Case -1
                    ka = "-" + k
                Case 0
                    ka = ""
                Case 1
                    ka = "+" + k
                Case Is > 1
                    ka = "+" + (2 * (ru + sa)).ToString + k
            End Select

            Select Case a
                Case Is < 0
                    sig = "+" + (-1 * a).ToString
                Case 0
                    sig = ""
                Case Is > 0
                    sig = "-" + a.ToString
            End Select

            ' Step 1 is both squares expanded with the right side moved left, which gives
            ' "2x^+8x+16-10=0" for the example. sig always begins with "-" because a is positive.
            stkota(i) = "2" + k + "^" + ka + "+" + ((ru + sa) * (ru + sa)).ToString + sig + "=0"
            If ru < 0 Then
                ka = ru.ToString
            Else
                ka = "+" + ru.ToString
            End If

            If sa < 0 Then
                sig = sa.ToString
            Else
                sig = "+" + sa.ToString
            End If

            ' Step 2 factors out the 2, giving "2(x+1)(x+3)=0". Step 3 repeats the roots and step
            ' 4 is blank.
            stkota(i + 10) = "2" + "(" + k + ka + ")" + "(" + k + sig + ")" + "=0"

            stkota(i + 20) = hu
            stkota(i + 30) = ""
        Next

        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Generates ten equations in substituted form, (k+a)² + (ru+sa)(k+a) + ru·sa = 0, where (k+a)
    ''' acts as one unknown. The roots are −ru−a and −sa−a.
    ''' </summary>
    Sub Mon5()
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kai, kai2 As Boolean
        kai = False
        kai2 = False

        For i As Integer = 1 To 10
            Dim ru, sa, a, sara, sokan As Integer
            Dim k, ss, hl, laiu, hu, sokan2, s As String
            k = ""
            ss = ""
            hl = ""
            hu = ""
            laiu = ""
            sokan2 = ""
            s = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    k = "x"
                Case 1
                    k = "y"
                Case 2
                    k = "a"
            End Select

            ' ru ≠ sa keeps the roots distinct, and ru + sa ≠ 0 guarantees a middle term. Mon6
            ' covers the opposite case, where ru + sa = 0.
            Do
                ru = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then ru = -1 * ru
                sa = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then sa = -1 * sa
            Loop Until ru <> sa And ru + sa <> 0

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Select Case a
                Case Is < 0
                    ss = a.ToString
                Case 0
                    ss = ""
                Case Is > 0
                    ss = "+" + a.ToString
            End Select

            '因数分解の式
            hl = "(" + k + ss + ")"
            ' hl is the bracketed binomial, "(x+1)" for a = 1, and it is repeated as the unknown
            ' in both the problem and step 1.
            sokan2 = hl + "^"
            sara = (ru + sa)

            ' Coefficients of ±1 print as the sign alone before hl. With ru = 2, sa = −5 and a =
            ' 1, sara = −3 gives "(x+1)^-3(x+1)". sokan = −10 then appends "-10", so the problem
            ' is "(x+1)^-3(x+1)-10=0".
            Select Case sara
                Case Is < -1
                    sokan2 = sokan2 + (ru + sa).ToString + hl
                Case -1
                    sokan2 = sokan2 + "-" + hl
                Case 0
                    sokan2 = sokan2
                Case 1
                    sokan2 = sokan2 + "+" + hl
                Case Is > 1
                    sokan2 = sokan2 + "+" + (ru + sa).ToString + hl
            End Select


            sokan = ru * sa
            ' After a middle term, a positive constant needs its own "+". A negative constant
            ' carries its "-" from ToString in both branches.
            If sara = 0 Then
                Select Case sokan
                    Case Is < 0
                        sokan2 = sokan2 + (ru * sa).ToString
                    Case 0
                        sokan2 = sokan2
                    Case Is > 0
                        sokan2 = sokan2 + (ru * sa).ToString
                End Select
            Else
                Select Case sokan
                    Case Is < 0
                        sokan2 = sokan2 + (ru * sa).ToString
                    Case 0
                        sokan2 = sokan2
                    Case Is > 0
                        sokan2 = sokan2 + "+" + (ru * sa).ToString
                End Select
            End If

            sokan2 = sokan2 + "=0"

            ' For the example the roots are −2−1 = −3 and 5−1 = 4, written "x=-3, x=4".
            s = k + "=" + (-1 * ru - 1 * a).ToString + ", " + k + "=" + (-1 * sa - 1 * a).ToString

            monst(i) = sokan2
            mkota(i) = s

            If ru < 0 Then
                laiu = ru.ToString
            Else
                laiu = "+" + ru.ToString
            End If

            If sa < 0 Then
                ss = sa.ToString
            Else
                ss = "+" + sa.ToString
            End If

            ' Step 1 keeps the binomial inside braces: "{(x+1)+2}{(x+1)-5}=0".
            stkota(i) = "{" + hl + laiu + "}" + "{" + hl + ss + "}" + "=0"


            ' Step 2 folds a into each factor, so 3 and −4 give "(x+3)(x-4)=0". A sum of zero
            ' leaves just the variable, as in "x(x-4)=0".
            Select Case a + ru
                Case Is < 0
                    laiu = "(" + k + (a + ru).ToString + ")"
                Case 0
                    laiu = k
                Case Is > 0
                    laiu = "(" + k + "+" + (a + ru).ToString + ")"
            End Select


            Select Case a + sa
                Case Is < 0
                    ss = "(" + k + (a + sa).ToString + ")"
                Case 0
                    ss = k
                Case Is > 0
                    ss = "(" + k + "+" + (a + sa).ToString + ")"
            End Select

            stkota(i + 10) = laiu + ss + "=0"
            stkota(i + 20) = s
            stkota(i + 30) = ""
        Next

        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Uses the same construction as Mon5 but forces sa = −ru, so there is no middle term. The
    ''' problem becomes (k+a)² − ru² = 0, solved by square roots, with roots −ru−a and ru−a.
    ''' </summary>
    Sub Mon6()

        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"

        For i As Integer = 1 To 10
            Dim ru, sa, a, sara, sokan As Integer
            Dim k, ss, hl, laiu, hu, sokan2, s As String
            Dim kai, kai2 As Boolean
            kai = False
            kai2 = False
            k = ""
            ss = ""
            hl = ""
            hu = ""
            laiu = ""
            sokan2 = ""
            s = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    k = "x"
                Case 1
                    k = "y"
                Case 2
                    k = "a"
            End Select

            ' The exit test needs ru + sa = 0 exactly, and with both values nonzero that already
            ' implies ru ≠ sa. The loop repeats until a draw lands on sa = −ru.
            Do
                ru = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then ru = -1 * ru
                sa = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then sa = -1 * sa
            Loop Until ru <> sa And ru + sa = 0

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Select Case a
                Case Is < 0
                    ss = a.ToString
                Case 0
                    ss = ""
                Case Is > 0
                    ss = "+" + a.ToString
            End Select

            '因数分解の式
            hl = "(" + k + ss + ")"
            sokan2 = hl + "^"
            sara = (ru + sa)

            Select Case sara
                Case Is < -1
                    sokan2 = sokan2 + (ru + sa).ToString + hl
                Case -1
                    sokan2 = sokan2 + "-" + hl
                Case 0
                    sokan2 = sokan2
                Case 1
                    sokan2 = sokan2 + "+" + hl
                Case Is > 1
                    sokan2 = sokan2 + "+" + (ru + sa).ToString + hl
            End Select


            ' sokan = −ru² is always negative and sara is 0, so the first branch appends the
            ' negative constant directly. For example, ru = 3 and a = 2 give "(x+2)^-9=0".
            sokan = ru * sa
            If sara = 0 Then
                Select Case sokan
                    Case Is < 0
                        sokan2 = sokan2 + (ru * sa).ToString
                    Case 0
                        sokan2 = sokan2
                    Case Is > 0
                        sokan2 = sokan2 + (ru * sa).ToString
                End Select
            Else
                Select Case sokan
                    Case Is < 0
                        sokan2 = sokan2 + (ru * sa).ToString
                    Case 0
                        sokan2 = sokan2
                    Case Is > 0
                        sokan2 = sokan2 + "+" + (ru * sa).ToString
                End Select
            End If

            sokan2 = sokan2 + "=0"

            ' With ru = 3, sa = −3 and a = 2 the answers are "x=-5, x=1".
            s = k + "=" + (-1 * ru - 1 * a).ToString + ", " + k + "=" + (-1 * sa - 1 * a).ToString

            monst(i) = sokan2
            mkota(i) = s

            If ru < 0 Then
                laiu = ru.ToString
            Else
                laiu = "+" + ru.ToString
            End If

            If sa < 0 Then
                ss = sa.ToString
            Else
                ss = "+" + sa.ToString
            End If

            ' Step 1 for the example is "{(x+2)+3}{(x+2)-3}=0".
            stkota(i) = "{" + hl + laiu + "}" + "{" + hl + ss + "}" + "=0"


            ' Step 2 for the example is "(x+5)(x-1)=0", and a sum of zero leaves the bare
            ' variable.
            Select Case a + ru
                Case Is < 0
                    laiu = "(" + k + (a + ru).ToString + ")"
                Case 0
                    laiu = k
                Case Is > 0
                    laiu = "(" + k + "+" + (a + ru).ToString + ")"
            End Select


            Select Case a + sa
                Case Is < 0
                    ss = "(" + k + (a + sa).ToString + ")"
                Case 0
                    ss = k
                Case Is > 0
                    ss = "(" + k + "+" + (a + sa).ToString + ")"
            End Select

            stkota(i + 10) = laiu + ss + "=0"
            stkota(i + 20) = s
            stkota(i + 30) = ""
        Next

        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

End Class
