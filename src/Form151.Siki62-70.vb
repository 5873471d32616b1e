' Generates randomized factoring exercises, one pattern per SikiNN method, and returns each
' problem and its factored answer as plain strings. Every method runs in the same order: it calls
' syoki() first, sets miti(1), mkind0 and the prompt in monst(0), then draws letters and nonzero
' integer coefficients from the shared rnd. It then writes the expanded expression to monst0, the
' final factorization to mkota0 and usually stkota1, an intermediate step to stkota0, and clears
' stkota2. A "^" after a term marks it as squared, as the coefficients computed around it show.
' Signs follow one convention: negatives rely on ToString's minus, positives get "+", a
' coefficient of ±1 becomes a bare sign, and zero terms vanish.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Builds the difference of squares (x+e)^2-(by+a)^2 and its factors (x+by+(e+a))(x-by+(e-a)).
    ''' For example, e=3, a=-2, b=1 with x and y give "(x+3)^-(y-2)^" and the answer
    ''' "(x+y+1)(x-y+5)".
    ''' </summary>
    Sub Siki62()
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, e As Integer
        Dim bunbo1, bunsi1, aaa, bbb, buf, st0, st1, st2, st3, bunbo2 As String
        Dim buf0, buf1, buf2, buf3, buf4 As String

        bunbo1 = ""
        bunsi1 = ""
        aaa = ""
        bbb = ""
        buf = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        bunbo2 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""


        ' Picks the letter pair: aaa is the letter inside the first square and buf2 the letter
        ' inside the second.
        Select Case rnd.Next(0, 3)
            Case 0
                aaa = "x"
                buf2 = "y"
            Case 1
                aaa = "a"
                buf2 = "b"
            Case 2
                aaa = "a"
                buf2 = "x"
        End Select


        ' e and a are nonzero in -9..9 with a random sign. b stays positive in 1..9, so only the
        ' two cases below are needed, and a coefficient of 1 leaves the bare letter.
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)

        Select Case e
            Case Is < 0
                buf3 = e.ToString
            Case 0
                buf3 = ""
            Case Is > 0
                buf3 = "+" & e.ToString
        End Select
        ' The trailing "^-" squares the first group and supplies the minus that joins the second
        ' squared group, which is appended at st3.
        bbb = "(" & aaa & buf3 & ")^-"

        Select Case b
            Case 1
                bunbo2 = ""
            Case Is > 1
                bunbo2 = b.ToString
        End Select


        Select Case a
            Case Is < 0
                buf1 = a.ToString
            Case 0
                buf1 = ""
            Case Is > 0
                buf1 = "+" & a.ToString
        End Select
        bunsi1 = "(" & bunbo2 & buf2 & buf1 & ")^"

        st3 = bbb & bunsi1

        ' The sum factor X+Y gets the constant e+a. A constant of zero leaves only the letters,
        ' e.g. "(x+y)".
        c = e + a
        Select Case c
            Case Is < 0
                buf = c.ToString
            Case 0
                buf = ""
            Case Is > 0
                buf = "+" & c.ToString
        End Select
        st2 = "(" & aaa & "+" & bunbo2 & buf2 & buf & ")"

        ' In the difference factor X-Y, subtracting by+a turns the constant into e-a. The middle
        ' "-" is written literally because b is positive.
        c = e - a
        Select Case c
            Case Is < 0
                buf = c.ToString
            Case 0
                buf = ""
            Case Is > 0
                buf = "+" & c.ToString
        End Select
        st2 = st2 & "(" & aaa & "-" & bunbo2 & buf2 & buf & ")"


        monst0 = st3
        mkota0 = st2
        ' The intermediate step keeps the original groups before their constants are combined,
        ' e.g. "{(x+3)+(y-2)}{(x+3)-(y-2)}".
        stkota0 = "{(" & aaa & buf3 & ")+(" & bunbo2 & buf2 & buf1 & ")}{(" & aaa & buf3 & ")-(" & bunbo2 & buf2 & buf1 & ")}"
        stkota1 = st2
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds (x+ey)^2+(a+b)(x+ey)y+ab·y^2, treating (x+ey) as one block, with the answer
    ''' (x+(a+e)y)(x+(b+e)y). For example, e=2, a=-3, b=1 give "(x+2y)^-2(x+2y)y-3y^" and the answer
    ''' "(x-y)(x+3y)".
    ''' </summary>
    Sub Siki63()
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e As Integer
        Dim bunbo1, bunsi1, aaa, bbb, buf, st0, st1, st2, st3, bunbo2 As String
        Dim buf0, buf1, buf2, buf3, buf4 As String

        bunbo1 = ""
        bunsi1 = ""
        aaa = ""
        bbb = ""
        buf = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        bunbo2 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""


        ' bunbo1 is the lead letter and buf4 is the second letter, which every non-lead term
        ' carries.
        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
                buf4 = "y"
            Case 1
                bunbo1 = "a"
                buf4 = "b"
            Case 2
                bunbo1 = "a"
                buf4 = "x"
        End Select


        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        ' e is never 0 here, so bbb always contains the buf4 term. An e of ±1 shows only the sign
        ' before the letter.
        Select Case e
            Case Is < -1
                buf0 = e.ToString & buf4
            Case -1
                buf0 = "-" & buf4
            Case 0
                buf0 = ""
            Case 1
                buf0 = "+" & buf4
            Case Is > 1
                buf0 = "+" & e.ToString & buf4
        End Select
        bbb = "(" & bunbo1 & buf0 & ")"

        ' The middle coefficient a+b multiplies the whole block and buf4. If a+b is 0, the term is
        ' dropped entirely.
        c = a + b
        Select Case c
            Case Is < -1
                buf = c.ToString & bbb & buf4
            Case -1
                buf = "-" & bbb & buf4
            Case 0
                buf = ""
            Case 1
                buf = "+" & bbb & buf4
            Case Is > 1
                buf = "+" & c.ToString & bbb & buf4
        End Select

        ' This is the last term, ab·y^2. A product of ±1 shows only the sign, and larger positive
        ' products fall to the Is > 0 case.
        c = a * b
        Select Case c
            Case Is < -1
                buf3 = c.ToString & buf4 & "^"
            Case -1
                buf3 = "-" & buf4 & "^"
            Case 0
                buf3 = ""
            Case 1
                buf3 = "+" & buf4 & "^"
            Case Is > 0
                buf3 = "+" & c.ToString & buf4 & "^"
        End Select

        st3 = bbb & "^" & buf & buf3
        ' Each factor's second-letter coefficient is the block's e plus a or b. A sum of 0
        ' collapses that factor to the bare lead letter without parentheses.
        c = a + e

        If c < -1 Then
            st0 = "(" & bunbo1 & (a + e).ToString & buf4 & ")"

        ElseIf c = -1 Then
            st0 = "(" & bunbo1 & "-" & buf4 & ")"
        ElseIf c = 0 Then
            st0 = bunbo1
        ElseIf c = 1 Then
            st0 = "(" & bunbo1 & "+" & buf4 & ")"
        ElseIf c > 1 Then
            st0 = "(" & bunbo1 & "+" & (a + e).ToString & buf4 & ")"
        End If

        c = b + e
        If c < -1 Then
            st1 = "(" & bunbo1 & (b + e).ToString & buf4 & ")"

        ElseIf c = -1 Then
            st1 = "(" & bunbo1 & "-" & buf4 & ")"
        ElseIf c = 0 Then
            st1 = bunbo1
        ElseIf c = 1 Then
            st1 = "(" & bunbo1 & "+" & buf4 & ")"
        ElseIf c > 1 Then
            st1 = "(" & bunbo1 & "+" & (b + e).ToString & buf4 & ")"
        End If

        ' The shorter factor string is written first, and a tie keeps the a+e factor first. The
        ' answer order therefore follows string length, not the values.
        If st0.Length < st1.Length Then
            st2 = st0 & st1
        ElseIf st1.Length < st0.Length Then
            st2 = st1 & st0
        Else
            st2 = st0 & st1
        End If
        ' Equal a and b make both factors identical, so the answer is rewritten as the square of
        ' the first factor.
        If a = b Then
            st2 = st0 & "^"
        End If

        monst0 = st3
        mkota0 = st2

        ' st0 and st1 are reused here to hold a and b alone as signed coefficients for the
        ' intermediate step. Because a and b are never 0, no zero case is reached.
        Select Case a
            Case Is < -1
                st0 = a.ToString
            Case -1
                st0 = "-"
            Case 1
                st0 = "+"
            Case Is > 1
                st0 = "+" & a.ToString
        End Select

        Select Case b
            Case Is < -1
                st1 = b.ToString
            Case -1
                st1 = "-"
            Case 1
                st1 = "+"
            Case Is > 1
                st1 = "+" & b.ToString
        End Select

        ' The intermediate step is {(x+ey)+ay}{(x+ey)+by}, e.g. "{(x+2y)-3y}{(x+2y)+y}" for the
        ' example above.
        stkota0 = "{" & bbb & st0 & buf4 & "}{" & bbb & st1 & buf4 & "}"
        stkota1 = st2
        stkota2 = ""


    End Sub
    ''' <summary>
    ''' Builds a perfect-square trinomial with fractional coefficients: (a/f·x ± b/i)^2 = a²/f²·x² ±
    ''' 2ab/(fi)·x + b²/i². Each fraction is written as "#numerator/denominator#". For example,
    ''' a/f=3/4 and b/i=-2/3 give "#9/16#x^-x+#4/9#".
    ''' </summary>
    Sub Siki64()
        '2次の項の係数が全て分数で定数を因数分解する。
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e, f, g, i As Integer
        Dim bunbo1, bunsi1, st0, st1, st2, st3, st4 As String
        Dim buf0, buf1, buf2, buf3, buf4 As String

        bunbo1 = ""
        bunsi1 = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
            Case 1
                bunbo1 = "y"
            Case 2
                bunbo1 = "a"
        End Select

        ' Draws a/f and reduces it by the largest common divisor from 1 to 20, which covers values
        ' up to 10. It retries until the reduced denominator is not 1, so the leading coefficient
        ' is never a whole number.
        Do
            a = rnd.Next(1, 11)

            f = rnd.Next(1, 11)

            c = a
            d = f
            e = 1
            For i = 1 To 20
                If c Mod i = 0 And d Mod i = 0 Then
                    e = i
                End If
            Next
            ' The "/" yields a Double that is stored back into an Integer. Because e divides both
            ' values exactly, nothing is rounded.
            a = c / e
            f = d / e

        Loop Until f <> 1

        buf4 = "#" & a.ToString & "/" & f.ToString & "#" & bunbo1

        ' Applies the same reduction to the signed constant b/i, again requiring a denominator
        ' other than 1. It also rejects draws where a·i and b·f have equal magnitude, i.e. where
        ' |b/i| equals a/f.
        Do
            b = rnd.Next(1, 11)
            i = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = b
            d = i
            e = 1
            For g = 1 To 20
                If c Mod g = 0 And d Mod g = 0 Then
                    e = g
                End If
            Next
            b = c / e
            i = d / e
        Loop Until i <> 1 And Math.Abs(a * i) <> Math.Abs(b * f) 'x^係数*定数<>x係数*y^係数

        ' buf3 holds |b|/i without its sign, and buf1 holds the sign separately, for use in the
        ' expansion written to stkota0.
        buf3 = "#" & Math.Abs(b).ToString & "/" & i.ToString & "#"

        If b < 0 Then
            buf1 = "-"
        Else
            buf1 = "+"
        End If


        ' Reduces the middle coefficient 2ab/(fi) by searching divisors up to 100. Since d is at
        ' most 100, the greatest common divisor is always found. For 3/4 and -2/3, c=-12 and d=12
        ' reduce by 12 to -1/1.
        c = 2 * (a * b)
        d = f * i
        e = 1
        For g = 1 To 100
            If c Mod g = 0 And d Mod g = 0 Then
                e = g
            End If
        Next
        c = c / e
        d = d / e

        ' A reduced denominator of 1 prints as an integer coefficient, with ±1 as a bare sign,
        ' e.g. "-x". Otherwise the fraction is printed with its sign outside the # marks.
        If d = 1 Then
            Select Case c
                Case Is < -1
                    buf2 = c.ToString & bunbo1
                Case -1
                    buf2 = "-" & bunbo1
                Case 0
                    buf2 = ""
                Case 1
                    buf2 = "+" & bunbo1
                Case Is > 1
                    buf2 = "+" & c.ToString & bunbo1
            End Select
        Else
            If c = 0 Then
                buf2 = ""
            Else
                If c < 0 Then
                    buf2 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & bunbo1
                Else
                    buf2 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & bunbo1
                End If

            End If
        End If


        ' The constant b²/i² is always positive, so its sign is fixed at "+".
        buf0 = "+#" & Math.Abs(b * b).ToString & "/" & (i * i).ToString & "#"

        st3 = "#" & Math.Abs(a * a).ToString & "/" & (f * f).ToString & "#" & bunbo1 & "^" & buf2 & buf0

        ' buf4 is rebuilt with the same value it held earlier. The answer st0 wraps a/f·x plus the
        ' signed b/i in the marker characters that stkota0 also uses.
        buf4 = "#" & a.ToString & "/" & f.ToString & "#" & bunbo1
        If b < 0 Then
            st1 = "-#" & Math.Abs(b).ToString & "/" & i.ToString & "#"
        Else
            st1 = "+#" & Math.Abs(b).ToString & "/" & i.ToString & "#"
        End If


        st0 = "Í" & buf4 & st1 & "ÌÒ"
        monst0 = st3
        mkota0 = st0

        ' stkota0 spells out the square expansion: the square of buf4, then b's sign with "2×",
        ' |b|/i, "×" and buf4, then plus the square of |b|/i.
        stkota0 = "Í" & buf4 & "ÌÒ" & buf1 & "2×" & buf3 & "×" & buf4 & "+Í" & buf3 & "ÌÒ"
        stkota1 = st0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Factors by a common binomial. One arrangement is x(y+a)+b(y+a), answered by (x+b)(y+a); the
    ''' other swaps the letters' roles, y(x+a)+b(x+a), answered by (x+a)(y+b). For example, a=3,
    ''' b=-1 in the first arrangement give "x(y+3)-(y+3)" and the answer "(x-1)(y+3)".
    ''' </summary>
    Sub Siki65()
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b As Integer
        Dim bunbo1, bunsi1, st0, st1, st2, st3, st4, st5, st6 As String
        Dim buf0, buf1, buf2, buf3, buf4 As String

        bunbo1 = ""
        bunsi1 = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        st5 = ""
        st6 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
                buf3 = "y"
            Case 1
                bunbo1 = "a"
                buf3 = "b"
            Case 2
                bunbo1 = "a"
                buf3 = "x"

        End Select

        ' a and b are nonzero values in -10..10.
        a = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        b = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        Select Case a
            Case Is < 0
                buf0 = a.ToString
            Case 0
                buf0 = ""
            Case Is > 0
                buf0 = "+" & a.ToString
        End Select


        ' b is formatted as a coefficient, so ±1 becomes a bare sign placed directly before "(" in
        ' the problem.
        Select Case b
            Case Is < -1
                buf1 = b.ToString
            Case -1
                buf1 = "-"
            Case 0
                buf1 = ""
            Case 1
                buf1 = "+"
            Case Is > 1
                buf1 = "+" & b.ToString
        End Select

        If rnd.Next(0, 2) < 1 Then
            st6 = bunbo1 & "(" & buf3 & buf0 & ")" & buf1 & "(" & buf3 & buf0 & ")"
            st5 = "(" & bunbo1 & buf1 & ")(" & buf3 & buf0 & ")"
            ' A bare sign cannot stand as the constant inside a factor, so when b is ±1 the answer
            ' is rewritten with an explicit 1.
            If b = -1 Then
                st5 = "(" & bunbo1 & "-1)(" & buf3 & buf0 & ")"
            End If
            If b = 1 Then
                st5 = "(" & bunbo1 & "+1)(" & buf3 & buf0 & ")"
            End If
        Else
            st6 = buf3 & "(" & bunbo1 & buf0 & ")" & buf1 & "(" & bunbo1 & buf0 & ")"
            st5 = "(" & bunbo1 & buf0 & ")(" & buf3 & buf1 & ")"
            ' Applies the same explicit-1 rewrite to the swapped arrangement.
            If b = -1 Then
                st5 = "(" & bunbo1 & buf0 & ")(" & buf3 & "-1)"
            End If
            If b = 1 Then
                st5 = "(" & bunbo1 & buf0 & ")(" & buf3 & "+1)"
            End If
        End If

        monst0 = st6
        mkota0 = st5

        ' The answer itself serves as the intermediate step here, and stkota1 is left empty.
        stkota0 = st5
        stkota1 = ""
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Works like Siki65, except the second group is expanded. The problem is x(y+a)+by+ab,
    ''' answered by (x+b)(y+a), or y(x+a)+bx+ab, answered by (x+a)(y+b). For example, a=-2, b=4 give
    ''' "x(y-2)+4y-8", which factors to "(x+4)(y-2)".
    ''' </summary>
    Sub Siki66()
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c As Integer
        Dim bunbo1, bunsi1, buf0, buf1, buf2, buf3, buf4, st0, st1, st2, st3, st4 As String

        bunbo1 = ""
        bunsi1 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
                buf3 = "y"
            Case 1
                bunbo1 = "a"
                buf3 = "b"
            Case 2
                bunbo1 = "a"
                buf3 = "x"
        End Select

        a = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        Select Case a
            Case Is < 0
                buf0 = a.ToString
            Case 0
                buf0 = ""
            Case Is > 0
                buf0 = "+" & a.ToString
        End Select

        Select Case b
            Case Is < -1
                buf1 = b.ToString
            Case -1
                buf1 = "-"
            Case 0
                buf1 = ""
            Case 1
                buf1 = "+"
            Case Is > 1
                buf1 = "+" & b.ToString
        End Select

        ' buf4 is the constant ab produced by distributing b over the common binomial. Since a and
        ' b are nonzero, it never vanishes.
        c = b * a
        Select Case c
            Case Is < 0
                buf4 = c.ToString
            Case 0
                buf4 = ""
            Case Is > 0
                buf4 = "+" & c.ToString
        End Select


        If rnd.Next(0, 2) < 1 Then
            st3 = bunbo1 & "(" & buf3 & buf0 & ")" & buf1 & buf3 & buf4
            st2 = "(" & bunbo1 & buf1 & ")" & "(" & buf3 & buf0 & ")"
            ' A b of ±1 leaves a bare sign in buf1, so the answer factor gets an explicit 1
            ' instead.
            If b = -1 Then
                st2 = "(" & bunbo1 & "-1)" & "(" & buf3 & buf0 & ")"
            End If
            If b = 1 Then
                st2 = "(" & bunbo1 & "+1)" & "(" & buf3 & buf0 & ")"

            End If
            ' The intermediate step regroups the expanded terms into the common-binomial form,
            ' e.g. "x(y-2)+4(y-2)".
            stkota0 = bunbo1 & "(" & buf3 & buf0 & ")" & buf1 & "(" & buf3 & buf0 & ")"
        Else
            st3 = buf3 & "(" & bunbo1 & buf0 & ")" & buf1 & bunbo1 & buf4
            st2 = "(" & bunbo1 & buf0 & ")" & "(" & buf3 & buf1 & ")"
            If b = -1 Then
                st2 = "(" & bunbo1 & buf0 & ")" & "(" & buf3 & "-1)"

            End If
            If b = 1 Then
                st2 = "(" & bunbo1 & buf0 & ")" & "(" & buf3 & "+1)"

            End If
            ' Applies the same regrouping to the swapped arrangement, with the common binomial
            ' built on bunbo1.
            stkota0 = buf3 & "(" & bunbo1 & buf0 & ")" & buf1 & "(" & bunbo1 & buf0 & ")"

        End If

        monst0 = st3
        mkota0 = st2
        stkota1 = st2
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Factors by cross multiplication: (ax+b)(dx+c) expands to ad·x²+(ac+bd)x+bc. For example,
    ''' after reduction a=1, b=-3, d=2, c=1 give "2x^-5x-3" and the answer "(x-3)(2x+1)".
    ''' </summary>
    Sub Siki67()
        ' 3年－１５－１
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"


        Dim a, b, c, d, e, f, g, h, i As Integer
        Dim bunbo1, bunsi1, st0, st1, st2, st3 As String
        Dim buf0, buf1, buf2, buf3, buf4, st4 As String
        bunbo1 = ""
        bunsi1 = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""
        st4 = ""

        '複数項　たすきがけ
        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
            Case 1
                bunbo1 = "y"
            Case 2
                bunbo1 = "a"
        End Select

        ' a is positive and b is signed. Both are divided by their largest common divisor up to
        ' 10, so the factor (ax+b) has no common number left to take out; for example, 2 and -6
        ' become 1 and -3.
        a = rnd.Next(1, 11)
        b = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        f = a
        g = b
        e = 1
        For h = 1 To 10
            If f Mod h = 0 And g Mod h = 0 Then
                e = h
            End If
        Next
        a = f / e
        b = g / e

        ' Applies the same reduction to the second factor dx+c; for example, 4 and 2 become 2 and
        ' 1.
        d = rnd.Next(1, 11)
        c = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        f = d
        g = c
        e = 1
        For h = 1 To 10
            If f Mod h = 0 And g Mod h = 0 Then
                e = h
            End If
        Next
        d = f / e
        c = g / e


        ' a and d are positive, so ad is at least 1 and only the cases 1 and above arise.
        Select Case a * d
            Case 1
                st3 = bunbo1 & "^"
            Case Is > 1
                st3 = (a * d).ToString & bunbo1 & "^"
        End Select


        ' From here e holds the middle coefficient ac+bd instead of the divisor. If it is 0, the x
        ' term is left out.
        e = a * c + b * d


        Select Case e
            Case Is < -1
                buf4 = e.ToString & bunbo1
            Case -1
                buf4 = "-" & bunbo1
            Case 0
                buf4 = ""
            Case 1
                buf4 = "+" & bunbo1
            Case Is > 1
                buf4 = "+" & e.ToString & bunbo1
        End Select

        st3 = st3 & buf4

        Select Case b * c
            Case Is < 0
                st3 = st3 & (b * c).ToString
            Case 0
                st3 = st3
            Case Is > 0
                st3 = st3 & "+" & (b * c).ToString
        End Select

        Select Case b
            Case Is < 0
                buf0 = b.ToString
            Case 0
                buf0 = ""
            Case Is > 0
                buf0 = "+" & b.ToString
        End Select

        ' In the first factor, an a of 1 must appear as the bare letter, so the version with an
        ' explicit "1" is replaced right after.
        st1 = "(" & a.ToString & bunbo1 & buf0 & ")("
        If a = 1 Then
            st1 = "(" & bunbo1 & buf0 & ")("
        End If

        Select Case c
            Case Is < 0
                buf1 = c.ToString
            Case 0
                buf1 = ""
            Case Is > 0
                buf1 = "+" & c.ToString
        End Select


        If d = 1 Then
            st1 = st1 & bunbo1 & buf1 & ")"
        Else
            st1 = st1 & d.ToString & bunbo1 & buf1 & ")"
        End If

        ' Identical factors collapse to a square. The second check drops the leading 1 when a is
        ' 1.
        If a = d And b = c Then
            st1 = "(" & a.ToString & bunbo1 & buf0 & ")^"

        End If
        If a = d And b = c And a = 1 Then
            st1 = "(" & bunbo1 & buf0 & ")^"

        End If

        monst0 = st3
        mkota0 = st1


        ' For the intermediate step, c is reformatted as a coefficient with ±1 as a bare sign.
        ' buf2 and buf3 hold d and a, with a value of 1 shown as nothing.
        Select Case c
            Case Is < -1
                buf1 = c.ToString
            Case -1
                buf1 = "-"
            Case 1
                buf1 = "+"
            Case Is > 1
                buf1 = "+" & c.ToString
        End Select

        Select Case d
            Case 1
                buf2 = ""
            Case Is > 1
                buf2 = d.ToString
        End Select

        Select Case a
            Case 1
                buf3 = ""
            Case Is > 1
                buf3 = a.ToString
        End Select


        ' The intermediate step is dx(ax+b)+c(ax+b), e.g. "2x(x-3)+(x-3)" for the example above.
        stkota0 = buf2 & bunbo1 & "(" & buf3 & bunbo1 & buf0 & ")" & buf1 & "(" & buf3 & bunbo1 & buf0 & ")"

        stkota1 = st1
        stkota2 = ""


    End Sub
    ''' <summary>
    ''' Expands (x+ay)(x+ay+b) into x²+2a·xy+a²y²+bx+ab·y, and the answer keeps (x+ay) as one block.
    ''' For example, a=-3, b=2 give "x^-6xy+9y^+2x-6y", which factors to "(x-3y)(x-3y+2)".
    ''' </summary>
    Sub Siki68()
        '3年－１３－１
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c As Integer
        Dim bunbo1, bunsi1, buf0, buf1, buf2, buf3, buf4, st0, st1, st2, st3 As String

        bunbo1 = ""
        bunsi1 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
                buf3 = "y"
            Case 1
                bunbo1 = "a"
                buf3 = "b"
            Case 2
                bunbo1 = "a"
                buf3 = "x"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        st2 = bunbo1 & "^"


        ' 2a has a magnitude of at least 2, so its number is always printed.
        c = 2 * a
        Select Case c
            Case Is < -1
                st2 = st2 & (c).ToString & bunbo1 & buf3
            Case -1
                st2 = st2 & "-" & bunbo1 & buf3
            Case 1
                st2 = st2 & "+" & bunbo1 & buf3
            Case Is > 1
                st2 = st2 & "+" & (c).ToString & bunbo1 & buf3
        End Select

        ' The a²·y² coefficient is always positive. An a² of 1 shows only the letter.
        If a * a = 1 Then
            st2 = st2 & "+" & buf3 & "^"
        Else
            st2 = st2 & "+" & (a * a).ToString & buf3 & "^"
        End If

        c = b
        Select Case c
            Case Is < -1
                st2 = st2 & (c).ToString & bunbo1
            Case -1
                st2 = st2 & "-" & bunbo1
            Case 1
                st2 = st2 & "+" & bunbo1
            Case Is > 1
                st2 = st2 & "+" & (c).ToString & bunbo1
        End Select

        c = a * b
        Select Case c
            Case Is < -1
                st2 = st2 & (c).ToString & buf3
            Case -1
                st2 = st2 & "-" & buf3
            Case 1
                st2 = st2 & "+" & buf3
            Case Is > 1
                st2 = st2 & "+" & (c).ToString & buf3
        End Select

        ' buf2 is the block's signed ay term, shared by both factors and by the intermediate step.
        c = a
        Select Case c
            Case Is < -1
                buf2 = (c).ToString & buf3
            Case -1
                buf2 = "-" & buf3
            Case 1
                buf2 = "+" & buf3
            Case Is > 1
                buf2 = "+" & (c).ToString & buf3
        End Select

        c = b
        Select Case c
            Case Is < 0
                buf4 = (c).ToString
            Case 0
                buf4 = ""
            Case Is > 0
                buf4 = "+" & (c).ToString
        End Select

        st1 = "(" & bunbo1 & buf2 & ")(" & bunbo1 & buf2 & buf4 & ")"
        monst0 = st2
        mkota0 = st1

        ' buf4 is rebuilt with b as a coefficient, with ±1 as a bare sign, for stkota0. This
        ' happens after st1 has already used b's constant form.
        Select Case b
            Case Is < -1
                buf4 = (b).ToString
            Case -1
                buf4 = "-"
            Case 1
                buf4 = "+"
            Case Is > 1
                buf4 = "+" & (b).ToString
        End Select
        ' The intermediate step is (x+ay)^+b(x+ay), e.g. "(x-3y)^+2(x-3y)".
        stkota0 = "(" & bunbo1 & buf2 & ")^" & buf4 & "(" & bunbo1 & buf2 & ")"

        stkota1 = st1
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Expands (x+ay+b)(x+ay+d) as (x+ay)²+(b+d)(x+ay)+bd. For example, a=2, b=-1, d=4 give
    ''' "x^+4xy+4y^+3x+6y-4", which factors to "(x+2y-1)(x+2y+4)".
    ''' </summary>
    Sub Siki69()
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d As Integer
        Dim bunbo1, bunsi1, buf0, buf1, buf2, buf3, buf5, st0, st1, st2, st3, st4, st5 As String

        bunbo1 = ""
        bunsi1 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf5 = ""
        st0 = ""
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        st5 = ""


        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
                buf3 = "y"
            Case 1
                bunbo1 = "a"
                buf3 = "b"
            Case 2
                bunbo1 = "a"
                buf3 = "x"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If

        st5 = bunbo1 & "^"

        c = 2 * a
        Select Case c
            Case Is < -1
                st5 = st5 & (c).ToString & bunbo1 & buf3
            Case -1
                st5 = st5 & "-" & bunbo1 & buf3
            Case 1
                st5 = st5 & "+" & bunbo1 & buf3
            Case Is > 1
                st5 = st5 & "+" & (c).ToString & bunbo1 & buf3
        End Select

        If a * a = 1 Then
            st5 = st5 & "+" & buf3 & "^"
        Else
            st5 = st5 & "+" & (a * a).ToString & buf3 & "^"
        End If

        ' If b+d is 0, no case matches, so both the x term and buf5 stay empty. The same happens
        ' below for a(b+d), which then drops the y term.
        c = b + d
        Select Case c
            Case Is < -1
                st5 = st5 & (c).ToString & bunbo1
                buf5 = (c).ToString
            Case -1
                st5 = st5 & "-" & bunbo1
                buf5 = "-"
            Case 1
                st5 = st5 & "+" & bunbo1
                buf5 = "+"
            Case Is > 1
                st5 = st5 & "+" & (c).ToString & bunbo1
                buf5 = "+" & (c).ToString
        End Select
        c = a * (b + d)
        Select Case c
            Case Is < -1
                st5 = st5 & (c).ToString & buf3
            Case -1
                st5 = st5 & "-" & buf3
            Case 1
                st5 = st5 & "+" & buf3
            Case Is > 1
                st5 = st5 & "+" & (c).ToString & buf3
        End Select

        ' bd is never 0 because b and d are nonzero. buf0 keeps the signed constant for the
        ' intermediate step.
        c = b * d
        Select Case c
            Case Is < 0
                st5 = st5 & (c).ToString
                buf0 = (c).ToString
            Case 0
                st5 = st5
                buf0 = ""
            Case Is > 0
                st5 = st5 & "+" & (c).ToString
                buf0 = "+" & (c).ToString
        End Select


        ' buf1, the signed ay term, must be built while buf3 still holds the second letter.
        c = a
        Select Case c
            Case Is < -1
                buf1 = (c).ToString & buf3
            Case -1
                buf1 = "-" & buf3
            Case 1
                buf1 = "+" & buf3
            Case Is > 1
                buf1 = "+" & (c).ToString & buf3
        End Select

        c = b
        Select Case c
            Case Is < 0
                buf2 = (c).ToString
            Case 0
                buf2 = ""

            Case Is > 0
                buf2 = "+" & (c).ToString
        End Select


        ' From here on, buf3 holds the signed constant d instead of the letter. Any later code
        ' that needs the letter must take it before this point.
        c = d
        Select Case c
            Case Is < 0
                buf3 = (c).ToString
            Case 0
                buf3 = ""
            Case Is > 0
                buf3 = "+" & (c).ToString
        End Select

        st4 = "(" & bunbo1 & buf1 & buf2 & ")(" & bunbo1 & buf1 & buf3 & ")"
        ' Equal constants give identical factors, so the answer is written as a square.
        If b = d Then
            st4 = "(" & bunbo1 & buf1 & buf2 & ")^"

        End If

        monst0 = st5
        mkota0 = st4

        ' The intermediate step is (x+ay)^+(b+d)(x+ay)+bd, e.g. "(x+2y)^+3(x+2y)-4". When b+d is
        ' 0, the If leaves out the middle term.
        stkota0 = "(" & bunbo1 & buf1 & ")^" & If(buf5 = "", "", buf5 & "(" & bunbo1 & buf1 & ")") & buf0
        stkota1 = st4
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Factors out the common letter first: x³+2a·x²y+a²·xy²+bx²+ab·xy = x(x+ay)(x+ay+b). The "~"
    ''' after the first letter marks the degree-three term, matching that product. For example, a=1,
    ''' b=-5 give "x~+2x^y+xy^-5x^-5xy" and the answer "x(x+y)(x+y-5)".
    ''' </summary>
    Sub Siki70()
        '複数項　類題
        syoki()
        miti(1) = 2
        mkind0 = 3


        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b As Integer
        Dim bunbo1, bunsi1, buf0, buf1, buf2, buf3, st2, st3 As String

        bunbo1 = ""
        bunsi1 = ""
        buf0 = ""
        buf1 = ""
        buf2 = ""
        buf3 = ""
        st2 = ""
        st3 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                bunbo1 = "x"
                buf2 = "y"
            Case 1
                bunbo1 = "a"
                buf2 = "b"
            Case 2
                bunbo1 = "a"
                buf2 = "x"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        buf0 = bunbo1 & "~"

        ' "^" follows the letter it squares, so "x^y" is x²y and, in the next term, "xy^" is xy².
        Select Case 2 * a
            Case Is < -1
                buf0 = buf0 & (2 * a).ToString & bunbo1 & "^" & buf2
            Case -1
                buf0 = buf0 & "-" & bunbo1 & "^" & buf2
            Case 1
                buf0 = buf0 & "+" & bunbo1 & "^" & buf2
            Case Is > 1
                buf0 = buf0 & "+" & (2 * a).ToString & bunbo1 & "^" & buf2
        End Select

        If a * a = 1 Then
            buf0 = buf0 & "+" & bunbo1 & buf2 & "^"
        Else
            buf0 = buf0 & "+" & (a * a).ToString & bunbo1 & buf2 & "^"
        End If

        ' b multiplies x², so its term ends with the lead letter squared.
        Select Case b
            Case Is < -1
                buf0 = buf0 & (b).ToString & bunbo1 & "^"
            Case -1
                buf0 = buf0 & "-" & bunbo1 & "^"
            Case 1
                buf0 = buf0 & "+" & bunbo1 & "^"
            Case Is > 1
                buf0 = buf0 & "+" & (b).ToString & bunbo1 & "^"
        End Select


        Select Case a * b
            Case Is < -1
                buf0 = buf0 & (a * b).ToString & bunbo1 & buf2
            Case -1
                buf0 = buf0 & "-" & bunbo1 & buf2
            Case 1
                buf0 = buf0 & "+" & bunbo1 & buf2
            Case Is > 1
                buf0 = buf0 & "+" & (a * b).ToString & bunbo1 & buf2
        End Select


        ' buf1 is the signed ay term inside the block, and buf3 becomes the signed constant b for
        ' the second factor.
        Select Case a
            Case Is < -1
                buf1 = (a).ToString & buf2
            Case -1
                buf1 = "-" & buf2
            Case 1
                buf1 = "+" & buf2
            Case Is > 1
                buf1 = "+" & (a).ToString & buf2
        End Select

        Select Case b
            Case Is < 0
                buf3 = (b).ToString

            Case 0
                buf3 = ""
            Case Is > 0
                buf3 = "+" & (b).ToString
        End Select

        ' The answer is the lead letter times (x+ay) times (x+ay+b).
        st2 = bunbo1 & "(" & bunbo1 & buf1 & ")(" & bunbo1 & buf1 & buf3 & ")"
        monst0 = buf0
        mkota0 = st2

        ' buf3 is reformatted with b as a coefficient of the block, with ±1 as a bare sign, for
        ' the intermediate step.
        Select Case b
            Case Is < -1
                buf3 = (b).ToString
            Case -1
                buf3 = "-"
            Case 1
                buf3 = "+"
            Case Is > 1
                buf3 = "+" & (b).ToString
        End Select

        ' The intermediate step is x{(x+ay)^+b(x+ay)}, e.g. "x{(x+y)^-5(x+y)}" for the example
        ' above.
        stkota0 = bunbo1 & "{(" & bunbo1 & buf1 & ")^" & buf3 & "(" & bunbo1 & buf1 & ")}"
        stkota1 = st2
        stkota2 = ""

    End Sub
End Class
