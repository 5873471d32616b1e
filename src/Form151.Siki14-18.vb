' Five routines each build one random algebra exercise in which a polynomial is divided by a
' divisor. Each writes the problem text to monst0, an answer string to mkota0 and a worked string
' to stkota0, after calling syoki and setting miti(1), mkind0 and monst(0). Siki14 to Siki17
' divide by a monomial with a fractional coefficient, and their worked string is the same sum
' rewritten as a multiplication by the reciprocal. Siki18 divides a polynomial by (x + c). It
' fills stkota4 to stkota8 with the intermediate rows of that division. Imports System.Math lets
' Siki17 call Abs without a prefix.
Imports System.Math

Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Of the methods here, only Siki18 assigns stkota4 to stkota8. The other methods leave
    ''' whatever an earlier Siki18 call stored.
    ''' </summary>
    Public stkota4 As String
    Public stkota5 As String
    Public stkota6 As String
    Public stkota7 As String
    Public stkota8 As String
    ''' <summary>
    ''' The divisor here is a reduced fraction a/b times both variables. The two dividend
    ''' coefficients are multiples of a, so dividing each term gives integer coefficients b*c and
    ''' b*d2.
    ''' </summary>
    Sub Siki14()
        syoki()

        miti(1) = 2

        mkind0 = 1

        monst(0) = "次の計算をしなさい。"

        'xとyの係数
        '2つの(x*y)の係数は異なる分数
        Dim a, b, c, d, a2, b2, d2, d3 As Integer
        Dim monst1, monst2, monst3, monst4, monst5, monst6 As String
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst5 = ""
        monst6 = ""


        ' The variable pair is chosen once and reused in the problem, the reciprocal and the
        ' answer, so all three use the same letters.
        Select Case rnd.Next(0, 2)
            Case 0
                monst3 = "x"
                monst4 = "y"
            Case 1
                monst3 = "a"
                monst4 = "b"
        End Select


        ' The numerator a is drawn from ±1..9 and the denominator b from 1..10, then reduced. The
        ' draw repeats while the reduced denominator is 1, so the divisor is never a whole number.
        ' For example, 4/2 reduces to 2/1 and is redrawn, while -6/4 becomes -3/2 and is kept.
        Do
            a = rnd.Next(1, 10)
            b = rnd.Next(1, 11)

            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            'OK！

            a2 = a
            b2 = b


            Dim gcm2, gcm3 As Integer
            gcm2 = 1
            ' A trial of every divisor from 1 to 10 keeps the largest one that divides both
            ' values. This is enough because |a| is at most 9. The zero test still works for
            ' negative a, because Mod of a multiple is 0 whatever its sign.
            For gcm3 = 1 To 10
                If (a2 Mod gcm3 = 0) And (b2 Mod gcm3 = 0) Then
                    gcm2 = gcm3
                End If
            Next gcm3
            ' gcm2 divides both values exactly, so the floating result of / converts back to an
            ' Integer with no rounding.
            a = a2 / gcm2
            b = b2 / gcm2
        Loop While b = 1

        ' Because d = c*a and d3 = d2*a with a non-zero, the draw repeats only when c equals d2.
        ' This keeps the two terms' coefficients different.
        Do
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            '↓
            d = c * a

            d2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d2 = -1 * d2
            End If
            d3 = d2 * a
            If d = d3 Then
            Else
                Exit Do
            End If
        Loop

        'x aの場合分け
        Select Case a
            ' monst5 is the divisor as shown in the problem: numerator/denominator between #
            ' marks, followed by the variables. monst6 is its reciprocal, with the variables moved
            ' under b and wrapped in Í-…Ì when negative. For a = -3, b = 2 with x, y, monst5 is
            ' "-#3/2#xy" and monst6 is "Í-#2/3xy#Ì".
            Case Is < -1

                monst5 = "-#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + monst3 + monst4
                monst6 = "Í-#" + b.ToString + "/" + Math.Abs(a).ToString + monst3 + monst4 + "#Ì"
            Case -1
                ' When |a| is 1, the divisor is written at random either with the variables in the
                ' numerator or as 1/b followed by the variables.
                If rnd.Next(0, 2) < 1 Then
                    monst5 = "-#" + monst3 + monst4 + "/" + b.ToString + "#"
                Else
                    monst5 = "-#1/" + b.ToString + "#" + monst3 + monst4
                End If
                monst6 = "Í-#" + b.ToString + "/" + monst3 + monst4 + "#Ì"
            Case 1
                If rnd.Next(0, 2) < 1 Then
                    monst5 = "#" + monst3 + monst4 + "/" + b.ToString + "#"
                Else
                    monst5 = "#1/" + b.ToString + "#" + monst3 + monst4
                End If

                monst6 = "#" + b.ToString + "/" + monst3 + monst4 + "#"
            Case Is > 1
                monst5 = "#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + monst3 + monst4
                monst6 = "#" + b.ToString + "/" + Math.Abs(a).ToString + monst3 + monst4 + "#"

        End Select

        'x^2 dの場合分け
        Select Case d
            ' The leading term prints no "+" when positive and prints no digit for ±1. For
            ' example, d = -6 gives "-6x^y" and d = 1 gives "x^y".
            Case Is < -1


                monst1 = d.ToString + monst3 + "^" + monst4

            Case -1
                monst1 = "-" + monst3 + "^" + monst4
            Case 1
                monst1 = monst3 + "^" + monst4
            Case Is > 1
                monst1 = d.ToString + monst3 + "^" + monst4
        End Select
        'x d3の場合分け
        Select Case d3
            ' As the second term, a positive d3 gets an explicit "+". d3 is never 0 because d2 and
            ' a are non-zero.
            Case Is < -1
                monst2 = d3.ToString + monst3 + monst4
            Case -1
                monst2 = "-" + monst3 + monst4
            Case 1
                monst2 = "+" + monst3 + monst4
            Case Is > 1
                monst2 = "+" + d3.ToString + monst3 + monst4
        End Select
        'x 分数方の場合分け
        If a < 0 Then
            ' A negative divisor is wrapped in Í…Ì, so the division sign is not followed directly
            ' by a minus.
            monst0 = "(" + monst1 + monst2 + ")÷Í" + monst5 + "Ì"
        Else
            monst0 = "(" + monst1 + monst2 + ")÷" + monst5
        End If

        'x　x^2 f1 f2
        Select Case b * c
            ' The answer divides each coefficient by a/b. Tracing d = -6, d3 = 3, a = -3, b = 2 (c
            ' = 2, d2 = -1): b*c = 4 gives "4x", and b*d2 = -2 appends "-2", giving mkota0 =
            ' "4x-2".
            Case Is < -1
                mkota0 = (b * c).ToString + monst3
            Case -1
                mkota0 = "-" + monst3
            Case 1
                mkota0 = monst3
            Case Is > 1
                mkota0 = (b * c).ToString + monst3

        End Select
        'x 
        Select Case b * d2
            Case Is < 0
                mkota0 = mkota0 + (b * d2).ToString
            Case 0
                mkota0 = mkota0
            Case Is > 0
                mkota0 = mkota0 + "+" + (b * d2).ToString
        End Select

        'x
        stkota0 = monst1 + "×" + monst6 + monst2 + "×" + monst6
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Siki15 uses the same scheme with three dividend terms and a divisor containing only the
    ''' first variable. The answer coefficients are b*c, b*d2 and b*e2.
    ''' </summary>
    Sub Siki15()
        syoki()

        miti(1) = 2

        mkind0 = 1

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, a2, b2, d2, e2, gcm2, gcm3 As Integer
        Dim monst1, monst2, monst3, monst4, monst5, monst6, monst7 As String
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst5 = ""
        monst6 = ""
        monst7 = ""


        Select Case rnd.Next(0, 2)
            Case 0
                monst3 = "x"
                monst4 = "y"
            Case 1
                monst3 = "a"
                monst4 = "b"
        End Select

        ' This draws and reduces the divisor fraction exactly as Siki14 does, redrawing whenever
        ' the reduced denominator is 1.
        Do
            a = rnd.Next(1, 10)
            b = rnd.Next(1, 11)

            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If


            a2 = a
            b2 = b

            gcm2 = 1
            For gcm3 = 1 To 10
                If (a2 Mod gcm3 = 0) And (b2 Mod gcm3 = 0) Then
                    gcm2 = gcm3
                End If
            Next gcm3
            a = a2 / gcm2
            b = b2 / gcm2
        Loop While b = 1

        Do
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            '↓
            d = c * a

            d2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d2 = -1 * d2
            End If
            '↓
            e = d2 * a

            e2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e2 = -1 * e2
            End If
            '←-
            f = e2 * a
            ' Since d, e and f are c, d2 and e2 scaled by the same non-zero a, requiring them
            ' pairwise different means the three drawn multipliers differ.
            If (Not (d = e) And Not (d = f) And Not (e = f)) Then
                Exit Do
            End If
        Loop


        'x aの場合分け
        Select Case a
            Case Is < -1

                monst5 = "-#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + monst3
                monst7 = "Í-#" + b.ToString + "/" + Math.Abs(a).ToString + monst3 + "#Ì"
            Case -1
                If rnd.Next(0, 2) < 1 Then
                    monst5 = "-#" + monst3 + "/" + b.ToString + "#"
                Else
                    monst5 = "-#1/" + b.ToString + "#" + monst3
                End If
                monst7 = "Í-#" + b.ToString + "/" + monst3 + "#Ì"
            Case 1
                If rnd.Next(0, 2) < 1 Then
                    monst5 = "#" + monst3 + "/" + b.ToString + "#"
                Else
                    monst5 = "#1/" + b.ToString + "#" + monst3
                End If

                monst7 = "#" + b.ToString + "/" + monst3 + "#"
            Case Is > 1
                monst5 = "#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + monst3
                monst7 = "#" + b.ToString + "/" + Math.Abs(a).ToString + monst3 + "#"

        End Select

        'x^2 dの場合分け
        Select Case d
            Case Is < -1
                monst1 = d.ToString + monst3 + "^" + monst4
            Case -1
                monst1 = "-" + monst3 + "^" + monst4
            Case 1
                monst1 = monst3 + "^" + monst4
            Case Is > 1
                monst1 = d.ToString + monst3 + "^" + monst4
        End Select

        Select Case e
            ' The middle term carries both variables followed by the ^ marker. It always shows its
            ' sign because it follows the leading term.
            Case Is < -1
                monst2 = e.ToString + monst3 + monst4 + "^"
            Case -1
                monst2 = "-" + monst3 + monst4 + "^"
            Case 1
                monst2 = "+" + monst3 + monst4 + "^"
            Case Is > 1
                monst2 = "+" + e.ToString + monst3 + monst4 + "^"
        End Select

        Select Case f
            Case Is < -1
                monst6 = f.ToString + monst3
            Case -1
                monst6 = "-" + monst3
            Case 1
                monst6 = "+" + monst3
            Case Is > 1
                monst6 = "+" + f.ToString + monst3
        End Select
        'x 分数方の場合分け
        If a < 0 Then
            monst0 = "(" + monst1 + monst2 + monst6 + ")÷Í" + monst5 + "Ì"
        Else
            monst0 = "(" + monst1 + monst2 + monst6 + ")÷" + monst5
        End If

        'x　x^2 f1 f2
        Select Case b * c
            ' Each answer term is a dividend coefficient divided by a/b. For example, a = 2, b =
            ' 3, c = 1, d2 = -2, e2 = 3 gives "3xy", then "-6y^", then "+9".
            Case Is < -1
                mkota0 = (b * c).ToString + monst3 + monst4
            Case -1
                mkota0 = "-" + monst3 + monst4
            Case 1
                mkota0 = monst3 + monst4
            Case Is > 1
                mkota0 = (b * c).ToString + monst3 + monst4
        End Select

        Select Case b * d2
            Case Is < -1
                mkota0 = mkota0 + (b * d2).ToString + monst4 + "^"
            Case -1
                mkota0 = mkota0 + "-" + monst4 + "^"
            Case 1
                mkota0 = mkota0 + "+" + monst4 + "^"
            Case Is > 1
                mkota0 = mkota0 + "+" + (b * d2).ToString + monst4 + "^"
        End Select

        'x
        Select Case b * e2
            ' b*e2 cannot be 0, so the constant is always appended with its sign.
            Case Is < 0
                mkota0 = mkota0 + (b * e2).ToString
            Case 0
                mkota0 = mkota0
            Case Is > 0
                mkota0 = mkota0 + "+" + (b * e2).ToString
        End Select

        'x
        stkota0 = monst1 + "×" + monst7 + monst2 + "×" + monst7 + monst6 + "×" + monst7
        stkota1 = mkota0
        stkota2 = ""



    End Sub
    ''' <summary>
    ''' Here the divisor fraction c/d is drawn independently of the dividend coefficients a and b.
    ''' Each answer coefficient a*d/c or b*d/c may therefore be a fraction, and is reduced and
    ''' formatted separately.
    ''' </summary>
    Sub Siki16()
        syoki()

        miti(1) = 2

        mkind0 = 1

        monst(0) = "次の計算をしなさい。"


        '数字1 数字2
        'x yの係数
        '~2つの分数（y）
        '数字 分数（x+y）
        Dim a, b, c, d, e, f As Integer
        Dim monst1, monst2, monst3, monst4, monst5, monst6 As String
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst5 = ""
        monst6 = ""


        Select Case rnd.Next(0, 2)
            Case 0
                monst3 = "x"
                monst4 = "y"
            Case 1
                monst3 = "a"
                monst4 = "b"
        End Select

        Dim gcm1, gcm2 As Integer
        ' This has the same draw-and-reduce rule as the earlier methods, with c as the signed
        ' numerator and d as the denominator. The draw repeats until the reduced d is greater than
        ' 1.
        Do
            c = rnd.Next(1, 10)
            d = rnd.Next(1, 11)
            '↓
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            e = c
            f = d
            gcm1 = 1
            For gcm2 = 1 To 10
                If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                    gcm1 = gcm2
                End If
            Next gcm2
            c = e / gcm1
            d = f / gcm1
        Loop While d = 1

        ' a and b are each drawn from ±1..9, and the pair is redrawn only while they are equal.
        Do
            a = rnd.Next(1, 10)
            '↑
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            '↓


            b = rnd.Next(1, 10)
            '↑
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            ' Only a = b is rejected, so a = -b is accepted.
            If (a = b) Then
            Else
                Exit Do
            End If
        Loop

        'x cの場合分け
        Select Case c
            Case Is < -1

                monst5 = "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + monst3
                monst6 = "Í-#" + d.ToString + "/" + Math.Abs(c).ToString + monst3 + "#Ì"
            Case -1
                If rnd.Next(0, 2) < 1 Then
                    monst5 = "-#" + monst3 + "/" + d.ToString + "#"
                Else
                    monst5 = "-#1/" + d.ToString + "#" + monst3
                End If
                monst6 = "Í-#" + d.ToString + "/" + monst3 + "#Ì"
            Case 1
                If rnd.Next(0, 2) < 1 Then
                    monst5 = "#" + monst3 + "/" + d.ToString + "#"
                Else
                    monst5 = "#1/" + d.ToString + "#" + monst3
                End If

                monst6 = "#" + d.ToString + "/" + monst3 + "#"
            Case Is > 1
                monst5 = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + monst3
                monst6 = "#" + d.ToString + "/" + Math.Abs(c).ToString + monst3 + "#"

        End Select

        'x a ~の場合分け
        Select Case a
            Case Is < -1
                monst1 = a.ToString + monst3 + "^"
            Case -1
                monst1 = "-" + monst3 + "^"
            Case 1
                monst1 = monst3 + "^"
            Case Is > 1
                monst1 = a.ToString + monst3 + "^"
        End Select
        '     monst2 
        Select Case b
            Case Is < -1
                monst2 = b.ToString + monst3 + monst4

            Case -1
                monst2 = "-" + monst3 + monst4
            Case 1
                monst2 = "+" + monst3 + monst4
            Case Is > 1
                monst2 = "+" + b.ToString + monst3 + monst4

        End Select
        'x 分数方の場合分け
        If c < 0 Then
            monst0 = "(" + monst1 + monst2 + ")÷Í" + monst5 + "Ì"
        Else
            monst0 = "(" + monst1 + monst2 + ")÷" + monst5
        End If

        'x
        e = a * d
        f = c
        ' The sign is moved onto the numerator so that f is positive. The f = 1 test and the
        ' "#e/f#" format then need only check e's sign.
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If
        '↓
        gcm1 = 1

        ' |f| is at most 9, so no common divisor exceeds 9, and the 1-to-10 trial always finds the
        ' largest one.
        For gcm2 = 1 To 10
            If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                gcm1 = gcm2
            End If
        Next gcm2

        e = e / gcm1
        f = f / gcm1

        ' A reduced denominator of 1 prints an integer coefficient. Otherwise the coefficient is
        ' printed as a fraction between # marks, with the minus outside them. For example, c = -2,
        ' d = 3, a = 4 gives -12/2, which reduces to -6 and prints "-6x".
        If f = 1 Then
            Select Case (e)
                Case Is < -1
                    mkota0 = e.ToString + monst3
                Case -1
                    mkota0 = "-" + monst3
                Case 1
                    mkota0 = monst3
                Case Is > 1
                    mkota0 = e.ToString + monst3
            End Select
        Else
            ' e is a*d with both factors non-zero, so this empty branch is not reached with the
            ' values drawn above.
            If e = 0 Then
                mkota0 = ""
            Else
                If e < 0 Then
                    mkota0 = "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst3
                Else
                    mkota0 = "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst3
                End If
            End If
        End If


        ' The second term repeats the same reduction for b*d/c. Being appended, it prints "+" when
        ' positive. For example, b = -3, c = -2, d = 3 gives 9/2, which prints "+#9/2#y".
        e = b * d
        f = c
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If
        '↓
        gcm1 = 1
        For gcm2 = 1 To 10
            If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                gcm1 = gcm2
            End If
        Next gcm2

        e = e / gcm1
        f = f / gcm1

        If f = 1 Then
            Select Case (e)
                Case Is < -1
                    mkota0 = mkota0 + e.ToString + monst4
                Case -1
                    mkota0 = mkota0 + "-" + monst4
                Case 1
                    mkota0 = mkota0 + "+" + monst4
                Case Is > 1
                    mkota0 = mkota0 + "+" + e.ToString + monst4
            End Select
        Else
            If e = 0 Then
                mkota0 = mkota0 + ""
            Else
                If e < 0 Then
                    mkota0 = mkota0 + "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst4
                Else
                    mkota0 = mkota0 + "+#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst4
                End If

            End If
        End If


        ' The worked form multiplies both dividend terms by the reciprocal monst6 of c/d.
        stkota0 = monst1 + "×" + monst6 + monst2 + "×" + monst6
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Siki17 extends Siki16 with a constant dividend term c2. Its quotient c2*d/c is reduced and
    ''' printed like the others, but with no variable.
    ''' </summary>
    Sub Siki17()
        syoki()

        miti(1) = 2

        mkind0 = 1

        monst(0) = "次の計算をしなさい。"


        '数字1 数字2
        'x yの係数
        '~2つの分数（y）
        '数字 分数（x+y）
        Dim a, b, c, d, e, f, c2 As Integer
        Dim monst1, monst2, monst3, monst4, monst6, monst7, monst8 As String
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst6 = ""
        monst7 = ""
        monst8 = ""


        Select Case rnd.Next(0, 2)
            Case 0
                monst3 = "x"
                monst4 = "y"
            Case 1
                monst3 = "a"
                monst4 = "b"
        End Select

        Dim gcm1, gcm2 As Integer
        Do
            c = rnd.Next(1, 10)
            d = rnd.Next(1, 11)
            '↓
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            e = c
            f = d
            gcm1 = 1
            For gcm2 = 1 To 10
                If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                    gcm1 = gcm2
                End If
            Next gcm2
            c = e / gcm1
            d = f / gcm1
        Loop While d = 1

        Do
            a = rnd.Next(1, 10)
            '↑
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            '↓
            b = rnd.Next(1, 10)
            '↑
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            'x 7-2
            c2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c2 = -1 * c2
            End If

            ' The three coefficients must differ in absolute value, not just in value, so a = 3
            ' with c2 = -3 forces a redraw.
            If (Not (Abs(a) = Abs(b)) And Not (Abs(a) = Abs(c2)) And Not (Abs(c2) = Abs(b))) Then
                Exit Do
            End If
        Loop

        'x cの場合分け
        Select Case c
            Case Is < -1

                monst6 = "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + monst3
                monst7 = "Í-#" + d.ToString + "/" + Math.Abs(c).ToString + monst3 + "#Ì"
            Case -1
                If rnd.Next(0, 2) < 1 Then
                    monst6 = "-#" + monst3 + "/" + d.ToString + "#"
                Else
                    monst6 = "-#1/" + d.ToString + "#" + monst3
                End If
                monst7 = "Í-#" + d.ToString + "/" + monst3 + "#Ì"
            Case 1
                If rnd.Next(0, 2) < 1 Then
                    monst6 = "#" + monst3 + "/" + d.ToString + "#"
                Else
                    monst6 = "#1/" + d.ToString + "#" + monst3
                End If

                monst7 = "#" + d.ToString + "/" + monst3 + "#"
            Case Is > 1
                monst6 = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + monst3
                monst7 = "#" + d.ToString + "/" + Math.Abs(c).ToString + monst3 + "#"

        End Select

        'x a ~の場合分け
        Select Case a
            Case Is < -1
                monst1 = a.ToString + monst3 + "^"
            Case -1
                monst1 = "-" + monst3 + "^"
            Case 1
                monst1 = monst3 + "^"
            Case Is > 1
                monst1 = a.ToString + monst3 + "^"
        End Select
        '     monst2 
        Select Case b
            Case Is < -1
                monst2 = b.ToString + monst3 + monst4

            Case -1
                monst2 = "-" + monst3 + monst4
            Case 1
                monst2 = "+" + monst3 + monst4
            Case Is > 1
                monst2 = "+" + b.ToString + monst3 + monst4

        End Select

        ' The constant term carries only the first variable, and it always shows its sign because
        ' it is the last term inside the parentheses.
        Select Case c2
            Case Is < -1
                monst8 = c2.ToString + monst3
            Case -1
                monst8 = "-" + monst3
            Case 1
                monst8 = "+" + monst3
            Case Is > 1
                monst8 = "+" + c2.ToString + monst3
        End Select

        'x 分数方の場合分け
        If c < 0 Then
            monst0 = "(" + monst1 + monst2 + monst8 + ")÷Í" + monst6 + "Ì"
        Else
            monst0 = "(" + monst1 + monst2 + monst8 + ")÷" + monst6
        End If


        'x

        e = a * d
        f = c
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If

        gcm1 = 1

        For gcm2 = 1 To 10
            If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                gcm1 = gcm2
            End If
        Next gcm2

        e = e / gcm1
        f = f / gcm1


        If f = 1 Then
            Select Case (e)
                Case Is < -1
                    mkota0 = e.ToString + monst3
                Case -1
                    mkota0 = "-" + monst3
                Case 1
                    mkota0 = monst3
                Case Is > 1
                    mkota0 = e.ToString + monst3
            End Select
        Else
            If e = 0 Then
                mkota0 = ""
            Else
                If e < 0 Then
                    mkota0 = "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst3
                Else
                    mkota0 = "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst3
                End If
            End If
        End If


        e = b * d
        f = c
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If
        '↓
        gcm1 = 1
        For gcm2 = 1 To 10
            If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                gcm1 = gcm2
            End If
        Next gcm2

        e = e / gcm1
        f = f / gcm1

        If f = 1 Then
            Select Case (e)
                Case Is < -1
                    mkota0 = mkota0 + e.ToString + monst4
                Case -1
                    mkota0 = mkota0 + "-" + monst4
                Case 1
                    mkota0 = mkota0 + "+" + monst4
                Case Is > 1
                    mkota0 = mkota0 + "+" + e.ToString + monst4
            End Select
        Else
            If e = 0 Then
                mkota0 = mkota0 + ""
            Else
                If e < 0 Then
                    mkota0 = mkota0 + "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst4
                Else
                    mkota0 = mkota0 + "+#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + monst4
                End If

            End If
        End If

        ' The third quotient term is formatted like the others, but prints no variable and drops
        ' the ±1 special cases, since a bare 1 or -1 must still show its digit.
        e = c2 * d
        f = c
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If


        gcm1 = 1
        For gcm2 = 1 To 10
            If (e Mod gcm2 = 0) And (f Mod gcm2 = 0) Then
                gcm1 = gcm2
            End If
        Next gcm2
        e = e / gcm1
        f = f / gcm1
        ' When f is 1, the integer is appended with its sign. For example, c2 = 4, c = 2, d = 3
        ' gives 12/2, which reduces to 6 and appends "+6".
        If f = 1 Then
            Select Case (e)
                Case Is < 0
                    mkota0 = mkota0 + e.ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + e.ToString
            End Select
        Else
            If e = 0 Then
                mkota0 = mkota0 + ""
            Else
                If e < 0 Then
                    mkota0 = mkota0 + "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#"
                Else
                    mkota0 = mkota0 + "+#" + Math.Abs(e).ToString + "/" + f.ToString + "#"
                End If

            End If
        End If


        ' Each of the three terms is followed by "×" and the reciprocal monst7.
        stkota0 = monst1 + "×" + monst7 + monst2 + "×" + monst7 + monst8 + "×" + monst7
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Siki18 builds a dividend by multiplying the answer polynomial (coefficients 1, a, b) by
    ''' (variable + c), so the division by (variable + c) always comes out exact. The answer goes to
    ''' stkota0, and the rows of the division go to stkota4 to stkota8.
    ''' </summary>
    Sub Siki18()
        syoki()

        miti(1) = 3

        mkind0 = 1

        monst(0) = "次の計算をしなさい。"


        'x^a ~　定数　(x+定数)　-10∼10までの数字


        Dim a, b, c As Integer
        Dim monst1, monst2, monst3, monst4, monst5, monst6, monst7 As String
        '新規
        Dim monst8 As String
        monst1 = ""
        monst2 = ""
        monst3 = ""
        '新規
        monst4 = ""
        monst5 = ""
        monst6 = ""
        monst7 = ""

        Select Case rnd.Next(0, 2)
            Case 0
                monst3 = "x"
            Case 1
                monst3 = "a"
        End Select

        ' a and b range from -10 to 9 and may be 0. c ranges over ±1..9 and is never 0, so the
        ' divisor always has a constant.
        a = rnd.Next(0, 20) - 10
        b = rnd.Next(0, 20) - 10
        c = rnd.Next(1, 10)

        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If


        'x c 新たに定数の場合分けを設定
        Select Case c
            ' There is no ±1 special case here because the constant stands alone without a
            ' variable.
            Case Is < 0
                '↓
                monst4 = c.ToString
            Case 0
                monst4 = ""
            Case Is > 0
                monst4 = "+" + c.ToString

        End Select
        '↓
        monst7 = "(" + monst3 + monst4 + ")"


        'x a ~の場合分け
        Select Case a
            ' a's term follows the leading term of the answer, so it prints "+" when positive and
            ' is dropped when a is 0. The answer is the variable with ^, then this term, then b's
            ' term.
            Case Is < -1
                monst1 = a.ToString + monst3
            Case -1
                monst1 = "-" + monst3
            Case 0
                monst1 = ""
            Case 1
                monst1 = "+" + monst3
            Case Is > 1
                monst1 = "+" + a.ToString + monst3
        End Select
        '     monst2 
        Select Case b
            Case Is < 0
                monst2 = b.ToString
            Case 0
                monst2 = ""
            Case Is > 0
                monst2 = "+" + b.ToString

        End Select
        'x 
        mkota0 = monst3 + "^" + monst1 + monst2
        '↓
        monst6 = monst3 + "~"
        ' The dividend's coefficients are those of (1, a, b) times (1, c): a+c, b+a*c and c*b. For
        ' example, a = 2, b = -3, c = 1 gives "x~+3x^-x-3". A zero coefficient drops its whole
        ' term.
        Select Case a + c
            Case Is < -1
                monst6 = monst6 + (a + c).ToString + monst3 + "^"

            Case -1
                monst6 = monst6 + "-" + monst3 + "^"
            Case 0
                monst6 = monst6 + ""

            Case 1
                monst6 = monst6 + "+" + monst3 + "^"
            Case Is > 1
                monst6 = monst6 + "+" + (a + c).ToString + monst3 + "^"

        End Select

        ' The Select tests b + c*a while the printed value is b + a*c. Both are the same product,
        ' so the chosen branch matches what is printed.
        Select Case b + c * a
            Case Is < -1
                monst6 = monst6 + (b + a * c).ToString + monst3
            Case -1
                monst6 = monst6 + "-" + monst3
            Case 0
                monst6 = monst6 + ""
            Case 1
                monst6 = monst6 + "+" + monst3
            Case Is > 1
                monst6 = monst6 + "+" + (b + a * c).ToString + monst3
        End Select

        Select Case c * b
            Case Is < 0
                monst6 = monst6 + (c * b).ToString
            Case 0
                monst6 = monst6 + ""
            Case Is > 0
                monst6 = monst6 + "+" + (c * b).ToString
        End Select
        'OK

        'x
        monst0 = "(" + monst6 + ")÷" + monst7

        'x  stkota0の整理
        stkota0 = mkota0
        ' For this problem the answer is placed in stkota0, not stkota1. stkota1 and stkota2 are
        ' blanked.
        stkota1 = ""
        stkota2 = ""
        ' This line reads monst6 while it still holds the dividend. monst6 is overwritten from the
        ' stkota7 step onward, so this line must stay above that point.
        stkota4 = monst3 + monst4 + ")" + monst6
        ' stkota5 is the divisor times the leading term, i.e. the variable with ~, then c times
        ' the variable with ^. c is never 0, so one of these four branches always runs.
        Select Case c
            Case Is < -1
                stkota5 = monst3 + "~" + c.ToString + monst3 + "^"
            Case -1
                stkota5 = monst3 + "~-" + monst3 + "^"
            Case 1
                stkota5 = monst3 + "~+" + monst3 + "^"
            Case Is > 1
                stkota5 = monst3 + "~+" + c.ToString + monst3 + "^"
        End Select
        'stkota6
        '新stkota6
        monst5 = ""
        ' monst5 starts as a's term with no leading "+", because it begins a new row. A zero
        ' coefficient becomes three spaces rather than an empty string.
        Select Case a
            Case Is < -1
                monst5 = (a).ToString + monst3 + "^"
            Case -1
                monst5 = "-" + monst3 + "^"
            Case 0
                monst5 = "   "
            Case 1
                monst5 = monst3 + "^"
            Case Is > 1
                monst5 = (a).ToString + monst3 + "^"
        End Select
        monst6 = ""
        ' stkota7 is a's term times the divisor: monst5 followed by c*a times the variable. For a
        ' = 2, c = 1 this gives "2x^+2x". monst5 must not be extended before this line.
        Select Case c * a
            Case Is < -1
                monst6 = monst5 + (c * a).ToString + monst3
            Case -1
                monst6 = monst5 + "-" + monst3
            Case 0
                monst6 = monst5 + "   "
            Case 1
                monst6 = monst5 + "+" + monst3
            Case Is > 1
                monst6 = monst5 + "+" + (c * a).ToString + monst3
        End Select
        stkota7 = monst6


        ' The same monst5 is then extended with the remaining dividend terms b+a*c and c*b to form
        ' stkota6. For example, a = 2, b = -3, c = 1 gives "2x^-x-3".
        Select Case b + c * a
            Case Is < -1
                monst5 = monst5 + (b + a * c).ToString + monst3
            Case -1
                monst5 = monst5 + "-" + monst3
            Case 0
                monst5 = monst5 + "   "
            Case 1
                monst5 = monst5 + "+" + monst3
            Case Is > 1
                monst5 = monst5 + "+" + (b + a * c).ToString + monst3
        End Select

        Select Case c * b
            Case Is < 0
                monst5 = monst5 + (c * b).ToString
            Case 0
                monst5 = monst5
            Case Is > 0
                monst5 = monst5 + "+" + (c * b).ToString
        End Select
        stkota6 = monst5

        'stkota8
        monst8 = ""
        ' stkota8 is b times the divisor: b times the variable, then c*b. For b = -3, c = 1 this
        ' gives "-3x-3". If b is 0, the row is three spaces with nothing appended.
        Select Case b
            Case Is < -1
                monst8 = (b).ToString + monst3
            Case -1
                monst8 = "-" + monst3
            Case 0
                monst8 = "   "
            Case 1
                monst8 = monst3
            Case Is > 1
                monst8 = (b).ToString + monst3
        End Select
        '   monst7 
        monst7 = ""
        Select Case c * b
            Case Is < 0
                monst7 = monst8 + (c * b).ToString
            Case 0
                monst7 = monst8
            Case Is > 0
                monst7 = monst8 + "+" + (c * b).ToString
        End Select
        stkota8 = monst7
    End Sub
End Class
