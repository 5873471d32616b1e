' Builds random exercises in expanding squares and products of brackets. Each method calls
' syoki(), sets miti(1) and mkind0 to 2, and puts the Japanese instruction to expand the
' expression in monst(0). It then picks a letter, draws integer or fractional coefficients and
' works out every coefficient of the expansion directly, then leaves the problem in monst0 and the
' collected answer in mkota0. Working steps go in stkota0 to stkota2. Fractions are written as
' "#numerator/denominator#", and a bare "^" after a letter or bracket marks the square. Each
' signed term carries its own sign, so the pieces join by plain concatenation.
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Squares a letter plus a signed proper fraction, for example x plus 1/2, and writes the
    ''' expansion with every fraction reduced.
    ''' </summary>
    Sub Siki32()
        syoki()
        Dim b1, b2, s, t As String
        Dim a, b, c1, c2, n, m, e1, e2, k As Integer
        b1 = "" : b2 = "" : s = "" : t = ""

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim kh As String = ""

        ' The letter is drawn from four choices, and all the terms of the expression use it.
        Select Case rnd.Next(0, 4)
            Case 0
                kh = "x"
            Case 1
                kh = "a"
            Case 2
                kh = "y"
            Case 3
                kh = "b"
        End Select

        c1 = 1 : c2 = 1
        ' Draws a from ±1..9 and e1 from 2..10, then reduces a/e1 by the largest common divisor up
        ' to 10, which is enough because |a| ≤ 9. It repeats until the reduced denominator is not
        ' 1, so the constant is never a whole number. For a=4, e1=8, k=4 gives 1/2; a=5, e1=5
        ' reduces to 1/1 and is drawn again. a and e1 themselves stay unreduced.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e1 = rnd.Next(2, 11)
            n = a
            m = e1
            k = 1
            For i As Integer = 1 To 10
                ' VB Mod on a negative dividend still returns 0 when it divides evenly, so the
                ' sign of n does not affect the divisor search.
                If n Mod i = 0 And m Mod i = 0 Then
                    k = i
                End If
            Next
            ' k divides both values exactly, so the "/" result converts back to Integer without
            ' rounding.
            n = n / k
            m = m / k
        Loop Until m <> 1

        If n < 0 Then
            b1 = "-#" & Math.Abs(n).ToString & "/" & m.ToString & "#"
        Else
            b1 = "+#" & Math.Abs(n).ToString & "/" & m.ToString & "#"
        End If

        ' The second factor copies the first, which makes the product a square.
        b = a
        e2 = e1
        b2 = b1
        If a = b And e1 = e2 Then

            t = "Í" & kh & b1 & "ÌÒ"

            ' The working step is written as letter^ ±2×|c|×letter + (|c|) squared, where c is the
            ' constant. Replace strips b1's sign to give the magnitude, and the sign of a chooses
            ' between the minus and plus form.
            If a < 0 Then
                stkota0 = kh & "^-2×" & b1.Replace("+", "").Replace("-", "") & "×" & kh & "+Í" & b1.Replace("+", "").Replace("-", "") & "ÌÒ"
            Else
                stkota0 = kh & "^+2×" & b1.Replace("+", "").Replace("-", "") & "×" & kh & "+Í" & b1.Replace("+", "").Replace("-", "") & "ÌÒ"
            End If

        Else
            t = "Í" & kh & b1 & "ÌÍ" & kh & b2 & "Ì"
        End If

        b2 = kh & "^"

        ' Coefficient of the letter: a/e1 + b/e2 over a common denominator, which here is 2a·e1
        ' over e1². For a=4, e1=8 that is 64/64; k=64 reduces it to 1/1, which prints "+x". m is
        ' at most 100, so the divisor loop up to 100 reaches the gcd.
        n = a * e2 + b * e1
        m = e2 * e1
        k = 1
        For i As Integer = 1 To 100
            If n Mod i = 0 And m Mod i = 0 Then
                k = i
            End If
        Next
        n = n / k
        m = m / k
        ' A whole-number coefficient of ±1 prints only the sign and the letter, and 0 prints
        ' nothing. A fraction keeps its sign in front of the # markers.
        If m = 1 Then
            Select Case n
                Case Is < -1
                    b2 &= n.ToString & kh
                Case -1
                    b2 &= "-" & kh
                Case 0
                    b2 &= ""
                Case 1
                    b2 &= "+" & kh
                Case Is > 1
                    b2 &= "+" & n.ToString & kh
            End Select
        Else
            If n = 0 Then
                b2 = b2
            ElseIf n < 0 Then
                b2 &= "-#" & Math.Abs(n).ToString & "/" & m.ToString & "#" & kh
            Else
                b2 &= "+#" & Math.Abs(n).ToString & "/" & m.ToString & "#" & kh
            End If
        End If

        ' Constant term a·b/(e1·e2). For a=4, e1=8 that is 16/64, which reduces to 1/4, so the
        ' full answer is "x^+x+#1/4#".
        n = a * b
        m = e2 * e1
        k = 1
        For i As Integer = 1 To 100
            If n Mod i = 0 And m Mod i = 0 Then
                k = i
            End If
        Next
        n = n / k
        m = m / k
        If m = 1 Then
            Select Case n
                Case Is < 0
                    b2 &= n.ToString
                Case 0
                    b2 &= ""
                Case Is > 0
                    b2 &= "+" & n.ToString
            End Select
        Else
            If n = 0 Then
                b2 = b2
            ElseIf n < 0 Then
                b2 &= "-#" & Math.Abs(n).ToString & "/" & m.ToString & "#"
            Else
                b2 &= "+#" & Math.Abs(n).ToString & "/" & m.ToString & "#"
            End If
        End If


        ' The same answer string serves as mkota0 and as stkota1, and stkota2 is cleared because
        ' this exercise has no further step.
        monst0 = t
        mkota0 = b2
        stkota1 = b2
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Same exercise with a positive fractional coefficient b/f on the letter and separate signed
    ''' constants a/h and g/m in the two factors. Depending on the constants it yields a square, a
    ''' difference of squares or a general product.
    ''' </summary>
    Sub Siki33()
        syoki()
        Dim b1, b2, s, t As String
        Dim b, c, d, e, f, a, h, i, j, g, m As Integer

        b1 = "" : b2 = "" : s = "" : t = ""
        Dim b3, b4 As String
        b3 = "" : b4 = "" : t = "" : s = ""


        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim kh As String = ""

        Select Case rnd.Next(0, 4)
            Case 0
                kh = "x"
            Case 1
                kh = "a"
            Case 2
                kh = "y"
            Case 3
                kh = "b"
        End Select

        ' Everything, including the problem and step strings, is regenerated until the reduced
        ' coefficient of the letter has numerator and denominator below 100.
        Do
            ' b/f is reduced and redrawn while f is 1, and b stays positive. c and d copy it, so
            ' both factors share the same coefficient on the letter.
            Do
                b = rnd.Next(1, 10)
                f = rnd.Next(2, 11)
                e = b
                j = f
                i = 1
                For ix As Integer = 1 To 10
                    If e Mod ix = 0 And j Mod ix = 0 Then
                        i = ix
                    End If
                Next
                b = e / i
                f = j / i
            Loop Until f <> 1
            c = b
            d = f
            ' Unlike Siki32, a and h are overwritten with their reduced values, so later tests
            ' such as a = g compare fractions in lowest terms.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                h = rnd.Next(2, 11)
                e = a
                j = h
                i = 1
                For ix As Integer = 1 To 10
                    If e Mod ix = 0 And j Mod ix = 0 Then
                        i = ix
                    End If
                Next
                e = e / i
                j = j / i
                a = e
                h = j
            Loop Until j <> 1
            ' b3 (and b4 below) is the constant written as a factor: negative values are wrapped
            ' in Í…Ì, and positive values lose the leading "+". They feed the product term of the
            ' general step.
            If e < 0 Then
                b1 = "-#" & Math.Abs(e).ToString & "/" & j.ToString & "#"
                b3 = "Í" & b1 & "Ì"
            Else
                b1 = "+#" & Math.Abs(e).ToString & "/" & j.ToString & "#"
                b3 = b1.Replace("+", "")
            End If

            Do
                g = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    g = -1 * g
                End If
                m = rnd.Next(2, 11)
                e = g
                j = m
                i = 1
                For ix As Integer = 1 To 10
                    If e Mod ix = 0 And j Mod ix = 0 Then
                        i = ix
                    End If
                Next
                e = e / i
                j = j / i
                g = e
                m = j
            Loop Until j <> 1

            If e < 0 Then
                b2 = "-#" & Math.Abs(e).ToString & "/" & j.ToString & "#"
                b4 = "Í" & b2 & "Ì"
            Else
                b2 = "+#" & Math.Abs(e).ToString & "/" & j.ToString & "#"
                b4 = b2.Replace("+", "")
            End If

            ' Equal constants make a square, and the step string follows the Siki32 pattern with
            ' #b/f#letter as the first term.
            If a = g And h = m Then
                s = "Í#" & b.ToString & "/" & f.ToString & "#" & kh & b1 & "ÌÒ"
                If a < 0 Then
                    stkota0 = "Í#" & b.ToString & "/" & f.ToString & "#" & kh & "ÌÒ-2×" & b1.Replace("+", "").Replace("-", "") & "×#" & b.ToString & "/" & f.ToString & "#" & kh & "+Í" & b1.Replace("+", "").Replace("-", "") & "ÌÒ"
                Else
                    stkota0 = "Í#" & b.ToString & "/" & f.ToString & "#" & kh & "ÌÒ+2×" & b1.Replace("+", "").Replace("-", "") & "×#" & b.ToString & "/" & f.ToString & "#" & kh & "+Í" & b1.Replace("+", "").Replace("-", "") & "ÌÒ"
                End If
            Else
                s = "Í#" & b.ToString & "/" & f.ToString & "#" & kh & b1 & "ÌÍ#" & c.ToString & "/" & d.ToString & "#" & kh & b2 & "Ì"
                ' With both fractions reduced, a = −g and h = m means the constants are opposite,
                ' so the step is the difference of squares (first term)^ − (|a/h|)^.
                If a = -1 * g And h = m Then
                    stkota0 = "Í#" & b.ToString & "/" & f.ToString & "#" & kh & "ÌÒ-Í" & b1.Replace("+", "").Replace("-", "") & "ÌÒ"
                Else
                    ' General step: (first term)^ + (a/h + g/m)×(first term) + b3×b4, with the sum
                    ' written by joining the two signed fractions.
                    stkota0 = "Í#" & b.ToString & "/" & f.ToString & "#" & kh & "ÌÒ+Í" & b1.Replace("+", "") & b2 & "Ì×#" & b.ToString & "/" & f.ToString & "#" & kh & "+" & b3 & "×" & b4
                End If
            End If

            ' The square coefficient b²/f² needs no reduction, because b/f is already in lowest
            ' terms.
            t = "#" & (b * b).ToString & "/" & (f * f).ToString & "#" & kh & "^"

            ' Coefficient (a/h + g/m)·(b/f) = (a·m + g·h)·b/(h·m·f). The denominator can reach
            ' 1000, hence the loop to 1000. For b/f=1/2, a/h=1/3, g/m=1/4: e=7, j=24 and gcd 1,
            ' giving "+#7/24#".
            e = (a * m + g * h) * b
            j = m * h * f
            i = 1

            For ix As Integer = 1 To 1000
                If e Mod ix = 0 And j Mod ix = 0 Then
                    i = ix
                End If
            Next
            e = e / i

            j = j / i

        Loop Until e < 100 And j < 100

        ' Opposite constants give e = 0, and nothing is appended for the middle term.
        If j = 1 Then
            Select Case e
                Case Is < -1
                    t &= e.ToString & kh
                Case -1
                    t &= "-" & kh
                Case 0
                    t &= ""
                Case 1
                    t &= "+" & kh
                Case Is > 1
                    t &= "+" & e.ToString & kh
            End Select
        Else
            If e = 0 Then
                t = t
            ElseIf e < 0 Then
                t &= "-#" & Math.Abs(e).ToString & "/" & j.ToString & "#" & kh
            Else
                t &= "+#" & Math.Abs(e).ToString & "/" & j.ToString & "#" & kh
            End If
        End If

        ' Constant a·g/(h·m), whose denominator is at most 100. For 1/3 and 1/4 this gives
        ' "+#1/12#".
        e = a * g
        j = h * m
        i = 1

        For ix As Integer = 1 To 100
            If e Mod ix = 0 And j Mod ix = 0 Then
                i = ix
            End If
        Next
        e = e / i
        j = j / i
        If j = 1 Then
            Select Case e
                Case Is < 0
                    t &= e.ToString
                Case 0
                    t &= ""
                Case Is > 0
                    t &= "+" & e.ToString
            End Select
        Else
            If e = 0 Then
                t = t
            ElseIf e < 0 Then
                t &= "-#" & Math.Abs(e).ToString & "/" & j.ToString & "#"
            Else
                t &= "+#" & Math.Abs(e).ToString & "/" & j.ToString & "#"
            End If
        End If

        monst0 = s
        mkota0 = t
        stkota1 = t
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Squares a trinomial p1·n + p2·n2 + a in two letters with integer coefficients.
    ''' </summary>
    Sub Siki34()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim m, p1, p2, p3, a As Integer
        Dim b, n, n2, n3, m1, m2 As String
        Dim a1, a2, a3, a4, a5, a6 As String
        n = "" : a1 = "" : a2 = "" : a3 = "" : a4 = "" : a5 = "" : a6 = "" : n2 = "" : m1 = "" : m2 = "" : n3 = ""

        Select Case rnd.Next(0, 2)
            Case 0
                n = "x"
                n2 = "y"
            Case 1
                n = "a"
                n2 = "b"
        End Select

        ' p1 is 1..4 and p2 is ±1..5; for p1 of 3 or 4, p2 is drawn again until it differs from
        ' p1.
        p1 = rnd.Next(1, 5)

        If p1 > 2 Then
            Do
                p2 = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    p2 = -1 * p2
                End If
            Loop Until p1 <> p2
        Else
            p2 = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                p2 = -1 * p2
            End If
        End If

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        ' Setting p3 equal to a lets the product formula below give the square: (a+p3) becomes 2a
        ' and a·p3 becomes a².
        p3 = a

        Select Case p1
            Case Is < -1
                a1 = p1.ToString & n
                a4 = "(" & a1 & ")"
            Case -1
                a1 = "-" & n
                a4 = "(" & a1 & ")"
            Case 1
                a1 = n
                a4 = a1
            Case Is > 1
                a1 = p1.ToString & n
                a4 = a1
        End Select

        Select Case p2
            Case Is < -1
                a2 = p2.ToString & n2
                a5 = "(" & a2 & ")"
            Case -1
                a2 = "-" & n2
                a5 = "(" & a2 & ")"
            Case 1
                a2 = "+" & n2
                a5 = n2
            Case Is > 1
                a2 = "+" & p2.ToString & n2
                a5 = p2.ToString & n2
        End Select

        Select Case a
            Case Is < 0
                a3 = a.ToString
                a6 = "(" & a3 & ")"
            Case 0
                a3 = ""
                a6 = ""
            Case Is > 0
                a3 = "+" & a.ToString
                a6 = a.ToString
        End Select

        Select Case p3
            Case Is < 0
                a4 = p3.ToString
            Case 0
                a4 = ""
            Case Is > 0
                a4 = "+" & p3.ToString
        End Select


        m2 = "(" & a1 & a2 & a3 & ")^"


        ' The terms are appended in the order n², n·n2, n2², n, n2 and constant, and zero
        ' coefficients are skipped. For p1=2, p2=−1, a=3 with x, y the problem is "(2x-y+3)^" and
        ' the answer "4x^-4xy+y^+12x-6y+9".
        m = p1 * p1
        Select Case m
            Case Is < -1
                m1 = m.ToString & n & "^"
            Case -1
                m1 = "-" & n & "^"
            Case 0
                m1 = ""
            Case 1
                m1 = n & "^"

            Case Is > 1
                m1 = m.ToString & n & "^"
        End Select

        m = 2 * p1 * p2
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n & n2
            Case -1
                m1 = m1 & "-" & n & n2
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n & n2
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n & n2
        End Select

        m = p2 * p2
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n2 & "^"
            Case -1
                m1 = m1 & "-" & n2 & "^"
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n2 & "^"
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n2 & "^"
        End Select

        m = (a + p3) * p1
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n
            Case -1
                m1 = m1 & "-" & n
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n
        End Select

        m = (a + p3) * p2
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n2
            Case -1
                m1 = m1 & "-" & n2
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n2
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n2
        End Select

        m = a * p3
        Select Case m
            Case Is < 0
                m1 = m1 & m.ToString
            Case 0
                m1 = m1 & ""
            Case Is > 0
                m1 = m1 & "+" & m.ToString
        End Select


        monst0 = m2
        mkota0 = m1
        ' The step treats p1·n + p2·n2 as one block. For the example that gives
        ' "(2x-y)^+2×3×(2x-y)+3^", and a negative a switches the sign to "-2×".
        If a < 0 Then
            stkota0 = "(" & a1 & a2 & ")^-2×" & a3.Replace("+", "").Replace("-", "") & "×(" & a1 & a2 & ")+" & a3.Replace("+", "").Replace("-", "") & "^"
        Else
            stkota0 = "(" & a1 & a2 & ")^+2×" & a3.Replace("+", "").Replace("-", "") & "×(" & a1 & a2 & ")+" & a3.Replace("+", "").Replace("-", "") & "^"
        End If

        stkota1 = m1
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Multiplies two trinomials that share p1·n + p2·n2 and differ only in their constants a and
    ''' p3.
    ''' </summary>
    Sub Siki35()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim m, p1, p2, p3, a As Integer
        Dim b, n, n2, n3, m1, m2 As String
        Dim a1, a2, a3, a4, a5, a6 As String
        n = "" : a1 = "" : a2 = "" : a3 = "" : a4 = "" : a5 = "" : a6 = "" : n2 = "" : m1 = "" : m2 = "" : n3 = ""

        Select Case rnd.Next(0, 2)
            Case 0
                n = "x"
                n2 = "y"
            Case 1
                n = "a"
                n2 = "b"
        End Select

        p1 = rnd.Next(1, 5)

        If p1 > 2 Then
            Do
                p2 = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    p2 = -1 * p2
                End If
            Loop Until p1 <> p2
        Else
            p2 = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                p2 = -1 * p2
            End If
        End If


        ' Redraws until p3 differs from a, so the product is never a square.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            p3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                p3 = -1 * p3
            End If
        Loop Until p3 <> a

        Select Case p1
            Case Is < -1
                a1 = p1.ToString & n
            Case -1
                a1 = "-" & n
            Case 1
                a1 = n
            Case Is > 1
                a1 = p1.ToString & n
        End Select

        Select Case p2
            Case Is < -1
                a2 = p2.ToString & n2
            Case -1
                a2 = "-" & n2
            Case 1
                a2 = "+" & n2
            Case Is > 1
                a2 = "+" & p2.ToString & n2
        End Select

        ' a3 and a4 are the signed constants for inside the brackets. a6 and a5 hold the same
        ' values unsigned, or in parentheses when negative, for the product in the step string.
        Select Case a
            Case Is < 0
                a3 = a.ToString
                a6 = "(" & a3 & ")"
            Case 0
                a3 = ""
                a6 = ""
            Case Is > 0
                a3 = "+" & a.ToString
                a6 = a.ToString
        End Select

        Select Case p3
            Case Is < 0
                a4 = p3.ToString
                a5 = "(" & a4 & ")"
            Case 0
                a4 = ""
                a5 = ""
            Case Is > 0
                a4 = "+" & p3.ToString
                a5 = p3.ToString
        End Select

        m2 = "(" & a1 & a2 & a3 & ")(" & a1 & a2 & a4 & ")"
        m = p1 * p1
        Select Case m
            Case Is < -1
                m1 = m.ToString & n & "^"
            Case -1
                m1 = "-" & n & "^"
            Case 0
                m1 = ""
            Case 1
                m1 = n & "^"
            Case Is > 1
                m1 = m.ToString & n & "^"
        End Select

        m = 2 * p1 * p2
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n & n2
            Case -1
                m1 = m1 & "-" & n & n2
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n & n2
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n & n2
        End Select

        m = p2 * p2
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n2 & "^"
            Case -1
                m1 = m1 & "-" & n2 & "^"
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n2 & "^"
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n2 & "^"
        End Select

        ' The cross terms use the sum of the constants: (a+p3)·p1 for n and (a+p3)·p2 for n2. For
        ' p1=p2=1, a=3, p3=−5 the answer is "x^+2xy+y^-2x-2y-15".
        m = (a + p3) * p1
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n
            Case -1
                m1 = m1 & "-" & n
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n
        End Select

        m = (a + p3) * p2
        Select Case m
            Case Is < -1
                m1 = m1 & m.ToString & n2
            Case -1
                m1 = m1 & "-" & n2
            Case 0
                m1 = m1 & ""
            Case 1
                m1 = m1 & "+" & n2
            Case Is > 1
                m1 = m1 & "+" & m.ToString & n2
        End Select

        m = a * p3
        Select Case m
            Case Is < 0
                m1 = m1 & m.ToString
            Case 0
                m1 = m1 & ""
            Case Is > 0
                m1 = m1 & "+" & m.ToString
        End Select

        monst0 = m2
        mkota0 = m1

        ' Opposite constants give a difference of squares, "(x+y)^-3^". Otherwise the step reads
        ' "(x+y)^+(3-5)×(x+y)+3×(-5)" for the example above.
        If a = -1 * p3 Then
            stkota0 = "(" & a1 & a2 & ")^-" & a3.Replace("+", "").Replace("-", "") & "^"
        Else
            stkota0 = "(" & a1 & a2 & ")^+(" & a3.Replace("+", "") & a4 & ")×(" & a1 & a2 & ")+" & a6 & "×" & a5
        End If

        stkota1 = m1
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Expands (p1·x + p2)^ + p3·(x + p4)(x + p5) and collects like terms. It also records the
    ''' square expanded and the product expanded as intermediate steps.
    ''' </summary>
    Sub Siki36()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim n1, n2, m0, m1, m2, m3, s, t1, t2, t3 As String
        Dim a, b, c, p1, p2, p3, p4, p5 As Integer
        n1 = "" : n2 = "" : m0 = "" : m1 = "" : m2 = "" : m3 = "" : t1 = "" : t2 = "" : t3 = "" : s = ""

        Select Case rnd.Next(0, 2)
            Case 0
                n1 = "x"
            Case 1
                n1 = "a"
        End Select

        ' The draw is repeated only when all three collected coefficients are zero, so the answer
        ' always has at least one term.
        Do
            Do
                p1 = rnd.Next(1, 6)
                p2 = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    p2 = -1 * p2
                End If
            Loop Until p1 <> p2

            p3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                p3 = -1 * p3
            End If

            p4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                p4 = -1 * p4
            End If

            p5 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                p5 = -1 * p5
            End If
        Loop While p1 * p1 + p3 = 0 And 2 * p1 * p2 + p3 * (p4 + p5) = 0 And p2 * p2 + p3 * p4 * p5 = 0

        Select Case p1
            Case Is < -1
                m1 = p1.ToString & n1
            Case -1
                m1 = "-" & n1
            Case 1
                m1 = n1
            Case Is > 1
                m1 = p1.ToString & n1
        End Select

        Select Case p2
            Case Is < 0
                m2 = p2.ToString
            Case 0
                m2 = ""
            Case Is > 0
                m2 = "+" & p2.ToString
        End Select

        ' p3 is printed as a multiplier in front of the bracket, so ±1 shows only its sign.
        Select Case p3
            Case Is < -1
                m0 = p3.ToString
            Case -1
                m0 = "-"
            Case 0
                m0 = ""
            Case 1
                m0 = "+"
            Case Is > 1
                m0 = "+" & p3.ToString
        End Select

        Select Case p4
            Case Is < 0
                m3 = p4.ToString
            Case 0
                m3 = ""
            Case Is > 0
                m3 = "+" & p4.ToString
        End Select

        Select Case p5
            Case Is < 0
                n2 = p5.ToString
            Case 0
                n2 = ""
            Case Is > 0
                n2 = "+" & p5.ToString
        End Select

        ' For p1=2, p2=1, p3=−1, p4=2, p5=3 the problem is "(2x+1)^-(x+2)(x+3)".
        t2 = "(" & m1 & m2 & ")^" & m0 & "(" & n1 & m3 & ")(" & n1 & n2 & ")"

        'x^2
        a = p1 * p1 + p3
        ' Collected coefficients: p1²+p3 for the square, 2p1p2 + p3(p4+p5) for x, and p2² + p3p4p5
        ' for the constant. The example gives 3, −1 and −5, so t1 is "3x^-x-5".
        Select Case a
            Case Is < -1
                t1 = a.ToString & n1 & "^"
            Case -1
                t1 = "-" & n1 & "^"
            Case 0
                t1 = ""
            Case 1
                t1 = n1 & "^"
            Case Is > 1
                t1 = a.ToString & n1 & "^"
        End Select
        'x
        a = 2 * p1 * p2 + p3 * (p4 + p5)

        Select Case a
            Case Is < -1
                t1 = t1 & a.ToString & n1
            Case -1
                t1 = t1 & "-" & n1
            Case 0
                t1 = t1
            Case 1
                t1 = t1 & "+" & n1
            Case Is > 1
                t1 = t1 & "+" & a.ToString & n1
        End Select
        '定数項
        a = p2 * p2 + p3 * p4 * p5
        Select Case a
            Case Is < 0
                t1 = t1 & a.ToString
            Case 0
                t1 = t1
            Case Is > 0
                t1 = t1 & "+" & a.ToString
        End Select

        monst0 = t2
        mkota0 = t1

        'x^2
        If p1 * p1 = 1 Then
            ' t2 is reused for the expanded square alone. p1² is at least 1, so one branch always
            ' writes the square term; the example gives "4x^+4x+1".
            t2 = n1 & "^"
        ElseIf p1 * p1 > 1 Then
            t2 = (p1 * p1).ToString & n1 & "^"
        End If
        'x
        If 2 * p1 * p2 < -1 Then
            t2 = t2 & (2 * p1 * p2).ToString & n1
        ElseIf 2 * p1 * p2 = -1 Then
            t2 = t2 & "-" & n1
        ElseIf 2 * p1 * p2 = 1 Then
            t2 = t2 & "+" & n1
        ElseIf 2 * p1 * p2 > 1 Then
            t2 = t2 & "+" & (2 * p1 * p2).ToString & n1
        End If

        ' p2² is always positive, so a fixed "+" is correct.
        t2 = t2 & "+" & (p2 * p2).ToString
        ' t3 keeps the product expanded inside a bracket behind p3's sign, as in "-(x^+5x+6)". s
        ' distributes p3 through it, giving "-x^-5x-6".
        t3 = m0 & "(" & n1 & "^"
        If p3 < -1 Then
            s = p3.ToString & n1 & "^"
        ElseIf p3 = -1 Then
            s = "-" & n1 & "^"
        ElseIf p3 = 1 Then
            s = "+" & n1 & "^"
        ElseIf p3 > 1 Then
            s = "+" & p3.ToString & n1 & "^"
        End If
        'x
        If p4 + p5 < -1 Then
            t3 = t3 & (p4 + p5) & n1
        ElseIf p4 + p5 = -1 Then
            t3 = t3 & "-" & n1
        ElseIf p4 + p5 = 1 Then
            t3 = t3 & "+" & n1
        ElseIf p4 + p5 > 1 Then
            t3 = t3 & "+" & (p4 + p5).ToString & n1
        End If

        If p3 * (p4 + p5) < -1 Then
            s = s & (p3 * (p4 + p5)).ToString & n1
        ElseIf p3 * (p4 + p5) = -1 Then
            s = s & "-" & n1
        ElseIf p3 * (p4 + p5) = 1 Then
            s = s & "+" & n1
        ElseIf p3 * (p4 + p5) > 1 Then
            s = s & "+" & (p3 * (p4 + p5)).ToString & n1
        End If

        If p4 * p5 < 0 Then
            t3 = t3 & (p4 * p5).ToString & ")"
        ElseIf p4 * p5 = 0 Then
            t3 = t3 & ")"
        ElseIf p4 * p5 > 0 Then
            t3 = t3 & "+" & (p4 * p5).ToString & ")"
        End If
        '定数項
        If p3 * p4 * p5 < 0 Then
            s = s & (p3 * p4 * p5).ToString
        ElseIf p3 * p4 * p5 = 0 Then
            s = s
        ElseIf p3 * p4 * p5 > 0 Then
            s = s & "+" & (p3 * p4 * p5).ToString
        End If

        ' The steps are stored in order: square and product expanded, then p3 distributed, then
        ' collected.
        stkota0 = t2 & t3
        stkota1 = t2 & s
        stkota2 = t1

        ' When p1² = −p3 the square term cancels, so t1 starts with the next term's sign, and a
        ' leading "+" is removed from both stored copies. Because of the redraw loop t1 has at
        ' least one character here.
        If p1 * p1 = -1 * p3 Then
            If t1.Substring(0, 1) = "+" Then
                t1 = t1.Substring(1)
                mkota0 = t1
                stkota2 = t1
            End If
        End If

    End Sub
End Class
