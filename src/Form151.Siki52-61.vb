' Generates random factorisation exercises, one kind per method, by choosing integer roots and a
' letter, expanding the product into question text, and assembling the factored answer and a
' worked step as strings. Each method first calls syoki, sets miti(1) and mkind0, and puts the
' instruction "Factorise the following expression" in monst(0). It then writes the expanded
' expression to monst0, the answer to mkota0, the step and the answer to stkota0 and stkota1, and
' leaves stkota2 empty. The methods never call one another and share only these fields and rnd. In
' every string a trailing "^" after a letter or bracket stands where its square goes, and each
' term carries its own sign so the pieces can simply be concatenated.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a common factor e times a trinomial with two distinct roots. Trace a = 3, b = -1, e =
    ''' 2, letter x: the question is "2x^+4x-6", the step is "2(x^+2x-3)" and the answer is
    ''' "2(x+3)(x-1)".
    ''' </summary>
    Sub Siki52()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
            Case 1
                m = "y"
            Case 2
                m = "a"
        End Select

        ' Redraws until |a| <> |b|. This excludes a = b, the repeated bracket that Siki54 builds,
        ' and a = -b, the empty middle term that Siki55 builds, so here a+b is never 0 and the
        ' question always has three terms.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
        Loop Until Math.Abs(a) <> Math.Abs(b)
        ' e is the common factor pulled out in the step. Its lower bound of 2 means k1 is always
        ' printed, so this method has no blanking of a coefficient of 1 as the later ones do.
        e = rnd.Next(2, 10)
        ' The question's middle coefficient is e(a+b). Coefficients of 1 and -1 are written as a
        ' bare sign before the letter, so the text reads "-x" rather than "-1x".
        d = (a + b) * e
        Select Case d
            Case Is < -1
                m1 = d.ToString & m
            Case -1
                m1 = "-" & m
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & m
            Case Is > 1
                m1 = "+" & d.ToString & m
        End Select
        ' d is reused for the unscaled a+b, which is the middle term inside the step's bracket.
        d = (a + b)
        Select Case d
            Case Is < -1
                m0 = d.ToString & m
            Case -1
                m0 = "-" & m
            Case 0
                m0 = ""
            Case 1
                m0 = "+" & m
            Case Is > 1
                m0 = "+" & d.ToString & m
        End Select
        ' c = e·ab is the question's constant, and c is then reused for ab, the constant in the
        ' step bracket. Only positives get a "+" added, because ToString already gives negatives
        ' their "-".
        c = a * b * e
        Select Case c
            Case Is < 0
                m2 = c.ToString
            Case 0
                m2 = ""
            Case Is > 0
                m2 = "+" & c.ToString
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m3 = c.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & c.ToString
        End Select
        k1 = e.ToString

        k = k1 & m & "^" & m1 & m2
        Select Case a
            Case Is < 0
                k0 = a.ToString
            Case 0
                k0 = ""
            Case Is > 0
                k0 = "+" & a.ToString
        End Select
        ' m1 is reused here. Its question value is already inside k, so it now holds b's signed
        ' constant for the second bracket of the answer.
        Select Case b
            Case Is < 0
                m1 = b.ToString
            Case 0
                m1 = ""
            Case Is > 0
                m1 = "+" & b.ToString
        End Select
        mk = k1 & "(" & m & k0 & ")(" & m & m1 & ")"

        monst0 = k
        mkota0 = mk
        stkota0 = k1 & "(" & m & "^" & m0 & m3 & ")"
        stkota1 = mk
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Follows the same common-factor pattern as Siki52, but the common factor is e times the
    ''' letter in km, and the main letter comes from x, y or b so the two never coincide. Example a
    ''' = 2, b = -5, e = 1: the question is "ax^-3ax-10a", the step is "a(x^-3x-10)" and the answer
    ''' is "a(x+2)(x-5)".
    ''' </summary>
    Sub Siki53()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, km, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        km = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
                km = "a"
            Case 1
                m = "y"
                km = "a"
            Case 2
                m = "b"
                km = "a"
        End Select

        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
        Loop Until Math.Abs(a) <> Math.Abs(b)
        e = rnd.Next(1, 10)
        d = (a + b) * e
        Select Case d
            Case Is < -1
                m1 = d.ToString & km & m
            Case -1
                m1 = "-" & km & m
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & km & m
            Case Is > 1
                m1 = "+" & d.ToString & km & m
        End Select
        d = (a + b)
        Select Case d
            Case Is < -1
                m0 = d.ToString & m
            Case -1
                m0 = "-" & m
            Case 0
                m0 = ""
            Case 1
                m0 = "+" & m
            Case Is > 1
                m0 = "+" & d.ToString & m
        End Select
        c = a * b * e
        Select Case c
            Case Is < -1
                m2 = c.ToString & km
            Case -1
                m2 = "-" & km
            Case 0
                m2 = ""
            Case 1
                m2 = "+" & km

            ' Select Case stops at the first matching case, so c of 0 and 1 are caught above. This
            ' branch only receives c of 2 or more and gives, for example, "+18a".
            Case Is > -1
                m2 = "+" & c.ToString & km
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m3 = c.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & c.ToString
        End Select
        k1 = e.ToString
        ' e can be 1 here, and that coefficient is blanked so the factor reads "a" rather than
        ' "1a".
        If e = 1 Then k1 = ""

        k = k1 & km & m & "^" & m1 & m2
        Select Case a
            Case Is < 0
                k0 = a.ToString
            Case 0
                k0 = ""
            Case Is > 0
                k0 = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                m1 = b.ToString
            Case 0
                m1 = ""
            Case Is > 0
                m1 = "+" & b.ToString
        End Select

        mk = k1 & km & "(" & m & k0 & ")(" & m & m1 & ")"
        monst0 = k
        mkota0 = mk
        stkota0 = k1 & km & "(" & m & "^" & m0 & m3 & ")"
        stkota1 = mk
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds the perfect-square case: b is set equal to a, so d = 2a is never 0 and c = e·a² is
    ''' always positive. Trace a = -3, e = 2: the question is "2ax^-12ax+18a", the step is
    ''' "2a(x^-6x+9)" and the answer is "2a(x-3)^".
    ''' </summary>
    Sub Siki54()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, km, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        km = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
                km = "a"
            Case 1
                m = "y"
                km = "a"
            Case 2
                m = "b"
                km = "a"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a *= -1
        End If
        b = a

        e = rnd.Next(1, 10)
        d = (a + b) * e
        Select Case d
            Case Is < -1
                m1 = d.ToString & km & m
            Case -1
                m1 = "-" & km & m
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & km & m
            Case Is > 1
                m1 = "+" & d.ToString & km & m
        End Select
        d = (a + b)
        Select Case d
            Case Is < -1
                m0 = d.ToString & m
            Case -1
                m0 = "-" & m
            Case 0
                m0 = ""
            Case 1
                m0 = "+" & m
            Case Is > 1
                m0 = "+" & d.ToString & m
        End Select
        c = a * b * e
        Select Case c
            Case Is < -1
                m2 = c.ToString & km
            Case -1
                m2 = "-" & km
            Case 0
                m2 = ""
            Case 1
                m2 = "+" & km

            Case Is > -1
                m2 = "+" & c.ToString & km
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m3 = c.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & c.ToString
        End Select
        k1 = e.ToString
        If e = 1 Then k1 = ""

        k = k1 & km & m & "^" & m1 & m2
        Select Case a
            Case Is < 0
                k0 = a.ToString
            Case 0
                k0 = ""
            Case Is > 0
                k0 = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                m1 = b.ToString
            Case 0
                m1 = ""
            Case Is > 0
                m1 = "+" & b.ToString
        End Select

        ' Because a = b, the answer writes the bracket once and adds "^", instead of writing two
        ' equal brackets.
        mk = k1 & km & "(" & m & k0 & ")^"
        monst0 = k
        mkota0 = mk
        stkota0 = k1 & km & "(" & m & "^" & m0 & m3 & ")"
        stkota1 = mk
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds a difference of squares: with b = -a, d is 0, so the middle term is empty in both the
    ''' question and the step, while c = -e·a² is always negative. Trace a = 4, e = 3: the question
    ''' is "3ax^-48a", the step is "3a(x^-16)" and the answer is "3a(x+4)(x-4)".
    ''' </summary>
    Sub Siki55()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, km, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        km = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
                km = "a"
            Case 1
                m = "y"
                km = "a"
            Case 2
                m = "b"
                km = "a"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a *= -1
        End If
        ' b is the negation of a, so k0 and the reused m1 always carry opposite signs, which gives
        ' pairs such as "(x+4)(x-4)".
        b = -1 * a
        e = rnd.Next(1, 10)
        d = (a + b) * e
        Select Case d
            Case Is < -1
                m1 = d.ToString & km & m
            Case -1
                m1 = "-" & km & m
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & km & m
            Case Is > 1
                m1 = "+" & d.ToString & km & m
        End Select
        d = (a + b)
        Select Case d
            Case Is < -1
                m0 = d.ToString & m
            Case -1
                m0 = "-" & m
            Case 0
                m0 = ""
            Case 1
                m0 = "+" & m
            Case Is > 1
                m0 = "+" & d.ToString & m
        End Select
        c = a * b * e
        Select Case c
            Case Is < -1
                m2 = c.ToString & km
            Case -1
                m2 = "-" & km
            Case 0
                m2 = ""
            Case 1
                m2 = "+" & km

            Case Is > -1
                m2 = "+" & c.ToString & km
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m3 = c.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & c.ToString
        End Select
        k1 = e.ToString
        If e = 1 Then k1 = ""

        k = k1 & km & m & "^" & m1 & m2
        Select Case a
            Case Is < 0
                k0 = a.ToString
            Case 0
                k0 = ""
            Case Is > 0
                k0 = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                m1 = b.ToString
            Case 0
                m1 = ""
            Case Is > 0
                m1 = "+" & b.ToString
        End Select

        mk = k1 & km & "(" & m & k0 & ")(" & m & m1 & ")"
        monst0 = k
        mkota0 = mk
        stkota0 = k1 & km & "(" & m & "^" & m0 & m3 & ")"
        stkota1 = mk
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds a common factor of e times the letter itself. Every question term has one more power
    ''' of the letter than the step does: the leading term ends in "~", the middle term in "^", and
    ''' the last term in the bare letter. a and b are drawn without the |a| &lt;&gt; |b| loop, so
    ''' equal or opposite roots can occur. Trace a = 2, b = -3, e = 1, letter x: the question is
    ''' "x~-x^-6x", the step is "x(x^-x-6)" and the answer is "x(x+2)(x-3)".
    ''' </summary>
    Sub Siki56()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
            Case 1
                m = "y"
            Case 2
                m = "b"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a *= -1
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b *= -1
        End If

        e = rnd.Next(1, 10)
        ' When a = -b, d is 0 and the question has only two terms, but the answer still keeps two
        ' brackets.
        d = (a + b) * e
        Select Case d
            Case Is < -1
                m1 = d.ToString & m & "^"
            Case -1
                m1 = "-" & m & "^"
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & m & "^"
            Case Is > 1
                m1 = "+" & d.ToString & m & "^"
        End Select
        d = (a + b)
        Select Case d
            Case Is < -1
                m0 = d.ToString & m
            Case -1
                m0 = "-" & m
            Case 0
                m0 = ""
            Case 1
                m0 = "+" & m
            Case Is > 1
                m0 = "+" & d.ToString & m
        End Select
        c = a * b * e
        Select Case c
            Case Is < -1
                m2 = c.ToString & m
            Case -1
                m2 = "-" & m
            Case 0
                m2 = ""
            Case 1
                m2 = "+" & m
            ' This branch is reached only for c of 2 or more, because 0 and 1 match the earlier
            ' cases first.
            Case Is > -1
                m2 = "+" & c.ToString & m
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m3 = c.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & c.ToString
        End Select
        k1 = e.ToString
        If e = 1 Then k1 = ""

        k = k1 & m & "~" & m1 & m2
        Select Case a
            Case Is < 0
                k0 = a.ToString
            Case 0
                k0 = ""
            Case Is > 0
                k0 = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                m1 = b.ToString
            Case 0
                m1 = ""
            Case Is > 0
                m1 = "+" & b.ToString
        End Select

        mk = k1 & m & "(" & m & k0 & ")(" & m & m1 & ")"
        ' When a = b the two brackets would be equal, so the bracket is written once, followed by
        ' "^".
        If a = b Then mk = k1 & m & "(" & m & k0 & ")^"
        monst0 = k
        mkota0 = mk
        stkota0 = k1 & m & "(" & m & "^" & m0 & m3 & ")"
        stkota1 = mk
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a perfect square with a leading coefficient: the answer is (a·m + b) squared, where a
    ''' is at least 2 and a and b share no factor. The step spells out the square-of-sum expansion.
    ''' Trace draws 6 and -4, which reduce to 3 and -2: the question is "9x^-12x+4", the step is
    ''' "(3x)^+2×(-2)×3x+(-2)^" and the answer is "(3x-2)^".
    ''' </summary>
    Sub Siki57()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e, f, i As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
            Case 1
                m = "y"
            Case 2
                m = "a"
        End Select

        ' Both draws are divided by the largest c up to 20 that divides them, which is their
        ' greatest common divisor while a stays at most 20. A pair whose reduced a is 1, or whose
        ' reduced magnitudes sum to 18 or more, is redrawn. For example, 4 and 8 reduce to 1 and 2
        ' and are rejected.
        Do
            a = rnd.Next(2, 21)
            b = rnd.Next(1, 21)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            e = a
            f = b
            i = 1
            For c = 1 To 20
                ' Mod is only compared with 0, so the sign Mod gives for a negative f does not
                ' matter.
                If e Mod c = 0 And f Mod c = 0 Then
                    i = c
                End If
            Next
            ' e / i is a floating division, but i divides e and f exactly, so the assignment back
            ' to Integer is exact.
            a = e / i
            b = f / i
        Loop Until a > 1 And (Math.Abs(a) + Math.Abs(b)) < 18

        ' b is never 0 after the draw, so the middle term 2ab always appears, and c = b² is
        ' positive, so the constant always gets "+".
        d = 2 * a * b
        Select Case d
            Case Is < -1
                m1 = d.ToString & m
            Case -1
                m1 = "-" & m
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & m
            Case Is > 1
                m1 = "+" & d.ToString & m
        End Select

        c = b * b
        m2 = "+" & c.ToString
        mk0 = (a * a).ToString & m & "^" & m1 & m2
        k0 = a.ToString & m
        Select Case b
            Case Is < 0
                m3 = b.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & b.ToString
        End Select

        mk = "(" & k0 & m3 & ")^"
        monst0 = mk0
        mkota0 = mk
        ' In the step, a negative b is bracketed so that "2×(-2)" and "(-2)^" read correctly,
        ' while a positive b is written bare.
        Select Case b
            Case Is < 0
                m1 = "(" & b.ToString & ")"
            Case 0
                m1 = ""
            Case Is > 0
                m1 = b.ToString
        End Select

        ms = "(" & a.ToString & m & ")^+2×" & m1 & "×" & a.ToString & m & "+" & m1 & "^"
        stkota0 = ms
        stkota1 = mk
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Follows the same pattern as Siki57, but b multiplies a second letter k1, giving (a·m + b·k1)
    ''' squared. Trace a = 3, b = -1, letters x and y: the question is "9x^-6xy+y^", the step is
    ''' "(3x)^+2×(-y)×3x+(-y)^" and the answer is "(3x-y)^".
    ''' </summary>
    Sub Siki58()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e, f, i As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        k1 = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
                k1 = "y"
            Case 1
                m = "a"
                k1 = "b"
            Case 2
                m = "a"
                k1 = "x"
        End Select

        Do
            a = rnd.Next(2, 21)
            b = rnd.Next(1, 21)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            e = a
            f = b
            i = 1
            For c = 1 To 20
                If e Mod c = 0 And f Mod c = 0 Then
                    i = c
                End If
            Next
            a = e / i
            b = f / i
        Loop Until a > 1 And (Math.Abs(a) + Math.Abs(b)) < 18

        d = 2 * a * b
        Select Case d
            Case Is < -1
                m1 = d.ToString & m & k1
            Case -1
                m1 = "-" & m & k1
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & m & k1
            Case Is > 1
                m1 = "+" & d.ToString & m & k1
        End Select

        c = b * b
        m2 = "+" & c.ToString & k1 & "^"
        ' A square coefficient of 1 is dropped so the last term reads "+y^" rather than "+1y^".
        If c = 1 Then
            m2 = "+" & k1 & "^"
        End If
        mk0 = (a * a).ToString & m & "^" & m1 & m2
        k0 = a.ToString & m
        Select Case b
            Case Is < -1
                m3 = b.ToString & k1
            Case -1
                m3 = "-" & k1
            Case 0
                m3 = ""
            Case 1
                m3 = "+" & k1
            Case Is > 1
                m3 = "+" & b.ToString & k1
        End Select

        mk = "(" & k0 & m3 & ")^"
        monst0 = mk0
        mkota0 = mk
        ' m3 is the factor in the middle product and ms1 is the base of the last square. They
        ' differ only for b above 1, where ms1 is bracketed so that "(2y)^" squares the
        ' coefficient too, while "2×2y×3x" needs no bracket.
        Select Case b
            Case Is < -1
                m3 = "(" & b.ToString & k1 & ")"
                ms1 = "(" & b.ToString & k1 & ")"
            Case -1
                m3 = "(-" & k1 & ")"
                ms1 = "(-" & k1 & ")"
            Case 0
                m3 = ""
                ms1 = ""
            Case 1
                m3 = k1
                ms1 = k1
            Case Is > 1
                m3 = b.ToString & k1
                ms1 = "(" & b.ToString & k1 & ")"
        End Select

        ms = "(" & a.ToString & m & ")^+2×" & m3 & "×" & a.ToString & m & "+" & ms1 & "^"
        stkota0 = ms
        stkota1 = mk
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a substitution case: the bracket k = (m+e) is treated as one unknown. The question is
    ''' k squared plus (a+b)k plus ab, and the answer folds e into each root. Trace letter x, e = 2,
    ''' a = -2, b = 5: the question is "(x+2)^+3(x+2)-10", the step is "{(x+2)-2}{(x+2)+5}" and the
    ''' answer is "x(x+7)".
    ''' </summary>
    Sub Siki59()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, km, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        km = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
            Case 1
                m = "y"
            Case 2
                m = "a"
        End Select
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e *= -1
        End If
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
        Loop Until Math.Abs(a) <> Math.Abs(b)
        Select Case e
            Case Is < 0
                m3 = e.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & e.ToString
        End Select

        ' k is the substituted block, for example "(x+2)". e is never 0 after its draw, so m3
        ' always carries a signed constant.
        k = "(" & m & m3 & ")"
        d = (a + b)
        Select Case d
            Case Is < -1
                m1 = d.ToString & k
            Case -1
                m1 = "-" & k
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & k
            Case Is > 1
                m1 = "+" & d.ToString & k
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m2 = c.ToString
            Case 0
                m2 = ""
            Case Is > 0
                m2 = "+" & c.ToString
        End Select
        ms = k & "^" & m1 & m2
        '======================
        If a + e < 0 Then
            m0 = "(" & m & (a + e).ToString & ")"
        ElseIf a + e = 0 Then
            m0 = m
        ElseIf a + e > 0 Then
            m0 = "(" & m & "+" & (a + e).ToString & ")"
        End If
        If b + e < 0 Then
            m1 = "(" & m & (b + e).ToString & ")"
        ElseIf b + e = 0 Then
            m1 = m
        ElseIf b + e > 0 Then
            m1 = "(" & m & "+" & (b + e).ToString & ")"
        End If
        ' The shorter factor goes first, so a bare letter comes before a bracket, giving "x(x+7)"
        ' rather than "(x+7)x". When the lengths are equal, the a-factor stays first.
        If m0.Length() < m1.Length() Then
            mk0 = m0 & m1
        Else
            If m1.Length < m0.Length() Then
                mk0 = m1 & m0
            Else
                mk0 = m0 & m1
            End If
        End If

        monst0 = ms
        mkota0 = mk0
        '============================
        Select Case a
            Case Is < 0
                m0 = "{" & k & a.ToString & "}"
            Case 0
                m0 = "{" & k & "}"
            Case Is > 0
                m0 = "{" & k & "+" & a.ToString & "}"
        End Select
        Select Case b
            Case Is < 0
                m1 = "{" & k & b.ToString & "}"
            Case 0
                m1 = "{" & k & "}"
            Case Is > 0
                m1 = "{" & k & "+" & b.ToString & "}"
        End Select
        stkota0 = m0 & m1
        stkota1 = mk0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a substitution with a repeated root: b = a, so the question is k squared plus 2a·k
    ''' plus a², and the answer is the single bracket (m+e+a) followed by "^". Trace letter y, e =
    ''' -4, a = 1: the question is "(y-4)^+2(y-4)+1", the step is "{(y-4)+1}^" and the answer is
    ''' "(y-3)^".
    ''' </summary>
    Sub Siki60()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, km, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        km = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
            Case 1
                m = "y"
            Case 2
                m = "a"
        End Select
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e *= -1
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a *= -1
        End If
        b = a
        Select Case e
            Case Is < 0
                m3 = e.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & e.ToString
        End Select

        k = "(" & m & m3 & ")"
        d = (a + b)
        Select Case d
            Case Is < -1
                m1 = d.ToString & k
            Case -1
                m1 = "-" & k
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & k
            Case Is > 1
                m1 = "+" & d.ToString & k
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m2 = c.ToString
            Case 0
                m2 = ""
            Case Is > 0
                m2 = "+" & c.ToString
        End Select
        ms = k & "^" & m1 & m2
        '======================
        If a + e < 0 Then
            m0 = "(" & m & (a + e).ToString & ")"
        ElseIf a + e = 0 Then
            m0 = m
        ElseIf a + e > 0 Then
            m0 = "(" & m & "+" & (a + e).ToString & ")"
        End If

        ' If a + e is 0, m0 is the bare letter, so the answer becomes, for example, "x^".
        mk0 = m0 & "^"

        monst0 = ms
        mkota0 = mk0
        '============================
        If a < 0 Then
            m0 = "{" & k & a.ToString & "}^"
        ElseIf a = 0 Then
            m0 = k & "^"
        ElseIf a > 0 Then
            m0 = "{" & k & "+" & a.ToString & "}^"
        End If
        stkota0 = m0
        stkota1 = mk0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds a substitution difference of squares: b = -a, so the middle term is empty and the
    ''' question is k squared minus a². Trace letter x, e = 3, a = -5: the question is "(x+3)^-25",
    ''' the step is "{(x+3)-5}{(x+3)+5}" and the answer is "(x-2)(x+8)".
    ''' </summary>
    Sub Siki61()
        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim m0, k0, m1, k1, m2, m3, ms, mk As String
        Dim m, k, km, mm, mn, mk0, mt, ms1 As String
        m0 = ""
        m1 = ""
        m = ""
        km = ""
        m2 = ""
        m3 = ""
        mm = ""
        mn = ""
        Select Case rnd.Next(0, 3)
            Case 0
                m = "x"
            Case 1
                m = "y"
            Case 2
                m = "a"
        End Select
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e *= -1
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a *= -1
        End If
        b = -1 * a
        Select Case e
            Case Is < 0
                m3 = e.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & e.ToString
        End Select

        k = "(" & m & m3 & ")"
        d = (a + b)
        Select Case d
            Case Is < -1
                m1 = d.ToString & k
            Case -1
                m1 = "-" & k
            Case 0
                m1 = ""
            Case 1
                m1 = "+" & k
            Case Is > 1
                m1 = "+" & d.ToString & k
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                m2 = c.ToString
            Case 0
                m2 = ""
            Case Is > 0
                m2 = "+" & c.ToString
        End Select
        ms = k & "^" & m1 & m2
        '======================
        If a + e < 0 Then
            m0 = "(" & m & (a + e).ToString & ")"
        ElseIf a + e = 0 Then
            m0 = m
        ElseIf a + e > 0 Then
            m0 = "(" & m & "+" & (a + e).ToString & ")"
        End If
        If b + e < 0 Then
            m1 = "(" & m & (b + e).ToString & ")"
        ElseIf b + e = 0 Then
            m1 = m
        ElseIf b + e > 0 Then
            m1 = "(" & m & "+" & (b + e).ToString & ")"
        End If
        ' Uses the same ordering as Siki59, with the answer held in k1. With e = 5 and a = -5, the
        ' a-factor collapses to "x" and is placed before "(x+10)", giving "x(x+10)".
        If m0.Length() < m1.Length() Then
            k1 = m0 & m1
        Else
            If m1.Length < m0.Length() Then
                k1 = m1 & m0
            Else
                k1 = m0 & m1
            End If
        End If

        monst0 = ms
        mkota0 = k1
        '============================
        Select Case a
            Case Is < 0
                m0 = a.ToString
            Case 0
                m0 = ""
            Case Is > 0
                m0 = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                m1 = b.ToString
            Case 0
                m1 = ""
            Case Is > 0
                m1 = "+" & b.ToString
        End Select
        ' a and b are never 0 here, so each brace always holds k followed by a signed constant,
        ' and the two constants are opposites.
        stkota0 = "{" & k & m0 & "}" & "{" & k & m1 & "}"
        stkota1 = k1
        stkota2 = ""
    End Sub
End Class
