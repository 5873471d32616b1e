' Generates random quadratic-equation exercises, one per method. Each method sets mkind0, calls
' syoki, sets miti(1) and the heading monst(0), then writes the problem to monst0, the answer to
' mkota0 and intermediate equations to stkota0–stkota3. The first three build equations solved by
' square roots: each splits the value of the squared unknown into an integer coefficient and a
' remaining factor by finding its largest square divisor. Mojis95 instead picks two points on a
' random parabola y=(b/a)x², builds the line through them, and asks for both intersection points.
Partial Public Class Form151
    Inherits Form

    Sub Mojis92()
        '3年4章279（2次関数のグラフと方程式③）
        'x^-b^=a^ の解き方

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim x, a, b, c, d, e, f As Integer
        Dim y As String = ""
        Dim max As String = ""
        Dim mon As String = ""
        Dim kts As String = ""
        Dim mot As String = ""
        ' The letter picked here is the unknown in every string this method builds, so the
        ' problem, the steps and the answer all use the same variable.
        Select Case rnd.Next(0, 3)
            Case 0
                mot = "x"
            Case 1
                mot = "y"
            Case 2
                mot = "a"
        End Select

        ' Both values are in 1..20, so f=a+b later is in 2..40, well inside the 400-step divisor
        ' search.
        b = rnd.Next(1, 21)
        a = rnd.Next(1, 21)

        ' Half the time the problem shows the form with b subtracted on the left, and stkota0
        ' holds the form with b moved across. Otherwise the problem already has that moved form
        ' and stkota0 is left empty.
        If rnd.Next(0, 2) < 1 Then
            mon = mot + "^-(&" + b.ToString + "&)^=(&" + a.ToString + "&)^"
            stkota0 = mot + "^=(&" + b.ToString + "&)^+(&" + a.ToString + "&)^"
        Else
            mon = mot + "^=(&" + b.ToString + "&)^+(&" + a.ToString + "&)^"
            stkota0 = ""
        End If

        ' f is the value of the unknown squared, which the answer must express as c times the
        ' square root of d.
        f = b + a
        e = 1
        ' The loop keeps overwriting e, so e ends as the largest x whose square divides f. For x
        ' above the square root of f, x*x exceeds f and the remainder is f, so those never match.
        ' Starting e at 1 covers an f with no square factor. Example: f=12 matches at 1 and 2,
        ' giving e=2.
        For x = 1 To 400
            If f Mod (x * x) = 0 Then
                e = x
            End If
        Next

        c = e
        ' d is what is left after removing e squared. The / operator yields a Double, but the
        ' division is exact because e*e divides f. For f=12, d=3.
        d = f / e / e

        ' Three answer shapes: d=1 means f is a perfect square (f=16 gives c=4 alone); c=1 shows
        ' only d (f=7); otherwise both appear (f=12 gives 2 and 3).
        If d = 1 Then
            kts = mot + "=Æ" + c.ToString
        Else
            If c = 1 Then
                kts = mot + "=Æ&" + d.ToString + "&"
            Else
                kts = mot + "=Æ" + c.ToString + "&" + d.ToString + "&"
            End If
        End If

        monst0 = mon
        mkota0 = kts

        ' The steps run from the summed value of the squared unknown to the final answer. stkota3
        ' is cleared so no leftover step follows.
        stkota1 = mot + "^=" + f.ToString
        stkota2 = kts
        stkota3 = ""

    End Sub

    Sub Mojis93()
        '3年4章280（2次関数のグラフと方程式④）

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim x, a, b, c, d, e, f As Integer
        Dim y As String = ""
        Dim max As String = ""
        Dim mon As String = ""
        Dim kts As String = ""
        Dim mot As String = ""
        Select Case rnd.Next(0, 3)
            Case 0
                mot = "x"
            Case 1
                mot = "y"
            Case 2
                mot = "a"
        End Select

        b = rnd.Next(1, 21)
        a = rnd.Next(1, 21)

        ' Cases 0 and 1 place the squared b and the a-term on different sides of the equation, and
        ' stkota0 shows them gathered on the right. Case 2 is already in that gathered form, so
        ' stkota0 is empty.
        Select Case rnd.Next(0, 3)
            Case 0
                mon = mot + "^-" + b.ToString + "^=(&" + a.ToString + "&)^"
                stkota0 = mot + "^=" + b.ToString + "^+(&" + a.ToString + "&)^"
            Case 1
                mon = mot + "^-(&" + a.ToString + "&)^=" + b.ToString + "^"
                stkota0 = mot + "^=" + b.ToString + "^+(&" + a.ToString + "&)^"
            Case 2
                mon = mot + "^=" + b.ToString + "^+(&" + a.ToString + "&)^"
                stkota0 = ""
        End Select

        ' f=b*b+a can reach 420 (b=20, a=20). The search still works because x*x passes f by x=21.
        ' Example: b=4, a=2 gives f=18, e=3, d=2.
        f = b * b + a
        e = 1

        For x = 1 To 400
            If f Mod (x * x) = 0 Then
                e = x
            End If
        Next

        c = e
        d = f / e / e

        If d = 1 Then
            kts = mot + "=Æ" + c.ToString
        Else
            If c = 1 Then
                kts = mot + "=Æ&" + d.ToString + "&"
            Else
                kts = mot + "=Æ" + c.ToString + "&" + d.ToString + "&"
            End If
        End If

        monst0 = mon
        mkota0 = kts

        ' b*b and a are shown unsummed first, then summed, then solved, which gives one more step
        ' than Mojis92.
        stkota1 = mot + "^=" + (b * b).ToString + "+" + a.ToString
        stkota2 = mot + "^=" + f.ToString
        stkota3 = kts

    End Sub

    Sub Mojis94()
        '3年4章281（2次関数のグラフと方程式⑤）

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim x, a, b, c, d, e, f, g, h, i, j As Integer
        Dim y As String = ""
        Dim max As String = ""
        Dim mon As String = ""
        Dim kts As String = ""
        Dim mot As String = ""
        Dim mot2 As String = ""
        Dim kot As String = ""
        Dim mon2 As String = ""

        Select Case rnd.Next(0, 3)
            Case 0
                mot = "x"
            Case 1
                mot = "y"
            Case 2
                mot = "a"
        End Select

        ' c+1>0 always holds since c>=1, so only a=c+1 forces a redraw. That keeps i=a-c-1
        ' nonzero, so the equation stays quadratic.
        Do
            a = rnd.Next(1, 20)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)

        Loop Until (c + 1 > 0 And a <> c + 1)

        ' kot holds b with its sign flipped, so the bracket reads the unknown minus b whatever the
        ' sign of b.
        If b < 0 Then
            kot = "+" + (-1 * b).ToString
        Else
            kot = "-" + b.ToString
        End If

        If a = 1 Then
            mon = "(" + mot + kot + ")^"
        Else
            mon = a.ToString + "(" + mot + kot + ")^"
        End If

        If c = 1 Then
            mon2 = ""
        Else
            mon2 = c.ToString
        End If

        ' The problem is a(mot-b)^2 = mot^2 + c·mot^2, that is a(mot-b)^2 = (c+1)mot^2.
        mot2 = mon + "=" + mot + "^+" + mon2 + mot + "^"

        ' Expanding gives roots (ab ± |b|·sqrt(a(c+1)))/(a-c-1). g=a(c+1) is split into d squared
        ' times f, the coefficient of the square root becomes e=d|b|, h=ab and i=a-c-1. g is at
        ' most 19*10=190, so the 200-step search covers it.
        g = a * (c + 1)
        d = 1
        For x = 1 To 200
            If g Mod (x * x) = 0 Then
                d = x
            End If
        Next

        f = g / d / d
        e = d * Math.Abs(b)
        h = a * b
        i = a - c - 1
        ' Negating both h and i makes the denominator positive without changing the roots. e stays
        ' as it is because it is the ± coefficient.
        If i < 0 Then
            h = -1 * h
            i = -1 * i
        End If

        ' Finds the largest common divisor of h, e and i so the single fraction can be reduced.
        ' |i| is at most 18, so a bound of 100 is ample.
        d = 1
        For x = 1 To 100
            If h Mod x = 0 And e Mod x = 0 And i Mod x = 0 Then
                d = x
            End If
        Next

        h = h / d
        e = e / d
        i = i / d

        ' f=1 means a(c+1) is a perfect square and both roots are rational. Example: a=9, c=3, b=1
        ' gives g=36, d=6, e=6, h=9, i=5, so the roots are 3/5 and 3.
        If f = 1 Then
            ' With denominator 1, the roots are the integers h-e and h+e, joined by the full-width
            ' comma.
            If i = 1 Then
                kts = mot + "=" + (h - e).ToString + "，" + mot + "=" + (h + e).ToString
            Else
                '片方の解
                g = h - e
                ' Each root is reduced on its own, because h-e and h+e can share different factors
                ' with i even after the joint reduction.
                j = i
                If j < 0 Then
                    g = -1 * g
                    j = -1 * j
                End If

                d = 1
                For x = 1 To 100
                    If g Mod x = 0 And j Mod x = 0 Then
                        d = x
                    End If
                Next

                g = g / d
                j = j / d

                If j = 1 Then
                    kts = mot + "=" + g.ToString + "，"
                Else
                    ' A zero numerator is written as 0 rather than as a fraction.
                    Select Case g
                        Case Is < 0
                            kts = mot + "=-#" + Math.Abs(g).ToString + "/" + j.ToString + "#，"
                        Case 0
                            kts = mot + "=0，"
                        Case Is > 0
                            kts = mot + "=#" + Math.Abs(g).ToString + "/" + j.ToString + "#，"
                    End Select
                End If

                '他方の解
                g = h + e
                j = i
                If j < 0 Then
                    g = -1 * g
                    j = -1 * j
                End If

                d = 1
                For x = 1 To 100
                    If g Mod x = 0 And j Mod x = 0 Then
                        d = x
                    End If
                Next

                g = g / d
                j = j / d

                If j = 1 Then
                    kts = kts + mot + "=" + g.ToString
                Else
                    Select Case g
                        Case Is < 0
                            kts = kts + mot + "=-#" + Math.Abs(g).ToString + "/" + j.ToString + "#"
                        Case 0
                            kts = kts + mot + "=0"
                        Case Is > 0
                            kts = kts + mot + "=#" + Math.Abs(g).ToString + "/" + j.ToString + "#"
                    End Select
                End If
            End If
        Else
            ' Irrational roots. Example: a=2, c=2, b=1 gives g=6, f=6, e=1, h=2, i=-1, flipped to
            ' h=-2, i=1, so the answer shows -2 with the square-root part of 6. The coefficient is
            ' dropped when e=1, and the # wrapping is added only when i>1.
            If i = 1 Then
                If e = 1 Then
                    kts = mot + "=" + h.ToString + "Æ&" + f.ToString + "&"
                Else
                    kts = mot + "=" + h.ToString + "Æ" + e.ToString + "&" + f.ToString + "&"
                End If
            Else
                If e = 1 Then
                    kts = mot + "=#" + h.ToString + "Æ&" + f.ToString + "&/" + i.ToString + "#"
                Else
                    kts = mot + "=#" + h.ToString + "Æ" + e.ToString + "&" + f.ToString + "&/" + i.ToString + "#"
                End If
            End If
        End If

        monst0 = mot2
        mkota0 = kts

    End Sub

    Sub Mojis95()
        '3年4章282（2次関数のグラフと方程式⑥）

        mkind0 = 5
        syoki()
        miti(1) = 5
        monst(0) = "次の方程式を解きなさい。"
        Dim a, b, c, d, e, f, g, i, j, k, l As Integer
        Dim mon, mon2, mon3, mon4, mon5, kta3, kta, kta2, mon6, kta4, kta5, kta6 As String

        ' Each pass rebuilds the whole problem from scratch, which is why every string is reset
        ' first. The loop repeats until the line's coefficients are small enough.
        Do
            '方程式の作成と解く
            mon = ""
            mon2 = ""
            mon3 = ""
            mon4 = ""
            mon5 = ""
            kta3 = ""
            kta = ""
            kta2 = ""
            kta4 = ""
            mon6 = ""
            kta5 = ""
            kta6 = ""

            ' The parabola coefficient is b/a: an integer, a unit fraction 1/a, or a general
            ' fraction. In the general case both values are at most 10, so dividing by the largest
            ' common divisor up to 10 fully reduces it.
            Select Case rnd.Next(0, 3)
                Case 0
                    b = rnd.Next(1, 10)
                    a = 1
                Case 1
                    b = 1
                    a = rnd.Next(2, 11)
                Case 2
                    b = rnd.Next(1, 11)
                    a = rnd.Next(1, 11)
                    i = b
                    j = a
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    b = i / g
                    a = j / g
            End Select

            ' Chooses the first intersection x=d/c, always positive: 50% an integer, 30% 1/c, 20%
            ' a reduced d/c. kta2 is its factor (cx-d), and kta5 is y=(b/a)(d/c)^2, reduced.
            Select Case rnd.Next(0, 10)
                Case 0 To 4
                    d = rnd.Next(1, 10)
                    c = 1
                    kta = "x=" + d.ToString
                    kta2 = "(x-" + d.ToString + ")"
                    ' Example: b=2, a=3, d=3 gives i=18, j=3, divisor 3, so y=6.
                    i = d * d * b
                    j = a
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g
                    If j = 1 Then
                        kta5 = "y=" + i.ToString
                    Else
                        kta5 = "y=#" + i.ToString + "/" + j.ToString + "#"
                    End If

                Case 5 To 7
                    d = 1
                    c = rnd.Next(2, 11)
                    kta = "x=#1/" + c.ToString + "#"
                    kta2 = "(" + c.ToString + "x-1)"
                    i = b
                    j = a * c * c
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g
                    If j = 1 Then
                        kta5 = "y=" + i.ToString
                    Else
                        kta5 = "y=#" + i.ToString + "/" + j.ToString + "#"
                    End If

                Case 8 To 9
                    d = rnd.Next(1, 11)
                    c = rnd.Next(1, 11)
                    i = d
                    j = c
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    d = i / g
                    c = j / g
                    If c = 1 Then
                        kta = "x=" + d.ToString
                        kta2 = "(x-" + d.ToString + ")"
                    Else
                        kta = "x=#" + d.ToString + "/" + c.ToString + "#"
                        kta2 = "(" + c.ToString + "x-" + d.ToString + ")"
                    End If
                    i = b * d * d
                    j = a * c * c
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g

                    ' One pass divides only by the largest common divisor up to 10, so a larger
                    ' common factor needs further passes. Example: 144 and 36 give 9 first (16,
                    ' 4), then 4 (4, 1).
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g

                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g

                    If j = 1 Then
                        kta5 = "y=" + i.ToString
                    Else
                        kta5 = "y=#" + i.ToString + "/" + j.ToString + "#"
                    End If
            End Select

            '2次方程式の解

            Select Case rnd.Next(0, 10)
                ' The second intersection is x=-e/f, always negative, with the same 50/30/20
                ' split. kta4 is its factor (fx+e), and kta6 is its y value. The two roots have
                ' opposite signs, so they never coincide.
                Case 0 To 4
                    e = rnd.Next(1, 10)
                    f = 1
                    mon6 = "x=-" + e.ToString
                    kta4 = "(x+" + e.ToString + ")"
                    i = e * e * b
                    j = a
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g
                    If j = 1 Then
                        kta6 = "y=" + i.ToString
                    Else
                        kta6 = "y=#" + i.ToString + "/" + j.ToString + "#"
                    End If

                Case 5 To 7
                    e = 1
                    f = rnd.Next(2, 11)
                    mon6 = "x=-#1/" + f.ToString + "#"
                    kta4 = "(" + f.ToString + "x+1)"
                    i = b
                    j = a * f * f
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g
                    If j = 1 Then
                        kta6 = "y=" + i.ToString
                    Else
                        kta6 = "y=#" + i.ToString + "/" + j.ToString + "#"
                    End If

                Case 8 To 9
                    e = rnd.Next(1, 11)
                    f = rnd.Next(1, 11)
                    i = e
                    j = f
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    e = i / g
                    f = j / g
                    If f = 1 Then
                        mon6 = "x=-" + e.ToString
                        kta4 = "(x+" + e.ToString + ")"
                    Else
                        mon6 = "x=-#" + e.ToString + "/" + f.ToString + "#"
                        kta4 = "(" + f.ToString + "x+" + e.ToString + ")"
                    End If
                    i = e * e * b
                    j = f * f * a
                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g

                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g

                    g = 1
                    For x = 1 To 10
                        If i Mod x = 0 And j Mod x = 0 Then
                            g = x
                        End If
                    Next
                    i = i / g
                    j = j / g

                    If j = 1 Then
                        kta6 = "y=" + i.ToString
                    Else
                        kta6 = "y=#" + i.ToString + "/" + j.ToString + "#"
                    End If

            End Select

            ' stkota0 starts as the parabola's right side. Subtracting the line's terms afterward
            ' builds parabola minus line, which equals 0 at the intersections.
            If a = 1 Then
                If b = 1 Then
                    mon2 = "y=x^"
                Else
                    mon2 = "y=" + b.ToString + "x^"
                End If
            Else
                mon2 = "y=#" + b.ToString + "/" + a.ToString + "#x^"
            End If
            stkota0 = mon2.Replace("y=", "")

            'mon2の式の中にx^とy=があるのでstkota0でで変数待避
            '傾きを求める
            i = b * (d * f - e * c)
            j = a * c * f
            g = 1
            For x = 1 To 10
                If i Mod x = 0 And j Mod x = 0 Then
                    g = x
                End If
            Next
            i = i / g
            j = j / g

            g = 1
            For x = 1 To 10
                If i Mod x = 0 And j Mod x = 0 Then
                    g = x
                End If
            Next
            i = i / g
            j = j / g

            g = 1
            For x = 1 To 10
                If i Mod x = 0 And j Mod x = 0 Then
                    g = x
                End If
            Next
            i = i / g
            j = j / g

            ' A slope of ±1 drops the digit. A slope of 0 leaves mon3 as "y=" so the intercept
            ' follows with no sign. stkota0 always gets the opposite sign of each line term.
            If j = 1 Then
                If i = 1 Then
                    mon3 = "y=x"
                    stkota0 = stkota0 + "-x"
                Else
                    If i = -1 Then
                        mon3 = "y=-x"
                        stkota0 = stkota0 + "+x"
                    Else
                        If i = 0 Then
                            mon3 = "y="
                            stkota0 = stkota0
                        Else
                            mon3 = "y=" + i.ToString + "x"
                            If i < 0 Then
                                stkota0 = stkota0 + "+" + (-1 * i).ToString + "x"
                            Else
                                stkota0 = stkota0 + "-" + i.ToString + "x"
                            End If
                        End If
                    End If
                End If

            Else
                If i = 0 Then
                    mon3 = "y="
                    stkota0 = stkota0
                Else
                    If i < 0 Then
                        mon3 = "y=-#" + (-1 * i).ToString + "/" + j.ToString + "#x"
                        stkota0 = stkota0 + "+#" + (-1 * i).ToString + "/" + j.ToString + "#x"
                    Else
                        mon3 = "y=#" + i.ToString + "/" + j.ToString + "#x"
                        stkota0 = stkota0 + "-#" + i.ToString + "/" + j.ToString + "#x"
                    End If
                End If

            End If

            ' The slope is saved in k and l because i and j are reused for the intercept and all
            ' four are checked at the loop end.
            k = i
            l = j

            '常数項を求める（キレイな数になるまで計算を繰り返す）
            i = b * d * e
            j = a * c * f
            g = 1
            For x = 1 To 10
                If i Mod x = 0 And j Mod x = 0 Then
                    g = x
                End If
            Next
            i = i / g
            j = j / g

            g = 1
            For x = 1 To 10
                If i Mod x = 0 And j Mod x = 0 Then
                    g = x
                End If
            Next
            i = i / g
            j = j / g

            g = 1
            For x = 1 To 10
                If i Mod x = 0 And j Mod x = 0 Then
                    g = x
                End If
            Next
            i = i / g
            j = j / g


            If mon3 = "y=" Then
                If j = 1 Then
                    mon3 = mon3 + i.ToString
                    stkota0 = stkota0 + "-" + i.ToString
                Else
                    mon3 = mon3 + "#" + i.ToString + "/" + j.ToString + "#"
                    stkota0 = stkota0 + "-#" + i.ToString + "/" + j.ToString + "#"
                End If
            Else
                If j = 1 Then
                    mon3 = mon3 + "+" + i.ToString
                    stkota0 = stkota0 + "-" + i.ToString
                Else
                    mon3 = mon3 + "+#" + i.ToString + "/" + j.ToString + "#"
                    stkota0 = stkota0 + "-#" + i.ToString + "/" + j.ToString + "#"
                End If
            End If


        Loop Until j < 21 And Math.Abs(i) < 50 And Math.Abs(k) < 21 And Math.Abs(l) < 50

        ' The loop ends only when the intercept's denominator is below 21 and its numerator's size
        ' below 50, and the slope's numerator size is below 21 and its denominator below 50.
        stkota0 = stkota0 + "=0"

        ' stkota1 is (cx-d)(fx+e) expanded: cf·x^2 + (ce-df)x - de. For c=f=1, d=2, e=3 it reads
        ' x^+x-6=0, which matches stkota0 in that example.
        If f * c = 1 Then
            stkota1 = "x^"
        Else
            stkota1 = (f * c).ToString + "x^"
        End If

        Select Case e * c - d * f
            Case Is < -1
                stkota1 = stkota1 + (e * c - d * f).ToString + "x"
            Case -1
                stkota1 = stkota1 + "-x"
            Case 0
                stkota1 = stkota1
            Case 1
                stkota1 = stkota1 + "+x"
            Case Is > 1
                stkota1 = stkota1 + "+" + (e * c - d * f).ToString + "x"
        End Select

        stkota1 = stkota1 + "-" + (e * d).ToString
        stkota1 = stkota1 + "=0"
        ' The factored form comes next, then both x values, giving the steps from rearranged
        ' equation to roots.
        stkota2 = kta2 + kta4 + "=0"
        stkota3 = kta + "，" + mon6

        ' The backslash joins the two equations of the problem, and the answer lists x and y for
        ' each intersection point, also joined by a backslash.
        mon = mon2 + "\" + mon3
        mon5 = kta + "，" + kta5
        kta3 = mon6 + "，" + kta6
        mon4 = mon5 + "\" + kta3

        ' When the unsimplified and expanded forms read the same, later steps move up one place so
        ' no step repeats.
        If stkota0 = stkota1 Then '例えばa= -b　など
            stkota1 = stkota2
            stkota2 = stkota3
            stkota3 = ""
        End If

        monst0 = mon
        mkota0 = mon4

    End Sub

End Class
