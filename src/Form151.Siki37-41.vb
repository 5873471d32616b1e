' Builds random algebra drills: Siki37 to Siki39 pose an expression to expand, and Siki40 and
' Siki41 pose a two-term polynomial to factor. Each drill calls syoki first. It then fills shared
' form fields: monst(0) gets the Japanese instruction, monst0 the problem text, mkota0 the answer,
' and stkota0 to stkota2 the intermediate working (the factoring drills leave the last two empty).
' All randomness comes from the form's rnd. In the built strings a bare "^" after a variable or
' group marks its square, as in "3x^" for 3x², and "#n/d#" writes the fraction n/d.
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Poses e(v+b)(v+a) − (cv+d)² in v, which is x or a. It expands the expression by coefficient:
    ''' v² gets e−c², v gets e(b+a)−2cd, and the constant gets eab−d².
    ''' </summary>
    Sub Siki37()
        Call syoki()
        Dim a, b, c, d, e, f As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String = ""
        Dim s0, s00 As String
        Dim as0 As String = ""
        Dim as1 As String = ""
        Dim as2 As String = ""
        Dim as3 As String = ""
        s0 = ""
        s00 = ""
        ' The expansion drills set mkind0 = 2; the factoring drills below set 3.
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        'y *******************************
        Select Case rnd.Next(0, 2)
            Case 0 : s3 = "x"
            Case 1 : s3 = "a"
        End Select
        Do
            Do
                c = rnd.Next(1, 6)
                d = rnd.Next(1, 6) : If rnd.Next(0, 2) < 1 Then d = -1 * d
            Loop Until c <> d
            e = rnd.Next(1, 7)
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        Loop While e = c * c And -2 * c * d + e * (b + a) = 0 And e * b * a = d * d
        Select Case c
            Case Is < -1 : s1 = c.ToString & s3
            Case -1 : s1 = "-" & s3
            Case 1 : s1 = s3
            Case Is > 1 : s1 = c.ToString & s3
        End Select
        Select Case d
            Case Is < 0 : s2 = d.ToString
            Case 0 : s2 = ""
            Case Is > 0 : s2 = "+" & d.ToString
        End Select
        ' e is at least 1, so e = 1 gives no leading factor, as in "(x+2)(x-3)-…".
        Select Case e
            Case Is < -1 : s6 = e.ToString
            Case -1 : s6 = "-"
            Case 0 : s6 = ""
            Case 1 : s6 = ""
            Case Is > 1 : s6 = e.ToString
        End Select

        Select Case b
            Case Is < 0 : s4 = b.ToString
            Case 0 : s4 = ""
            Case Is > 0 : s4 = "+" & b.ToString
        End Select
        Select Case a
            Case Is < 0 : s5 = a.ToString
            Case 0 : s5 = ""
            Case Is > 0 : s5 = "+" & a.ToString
        End Select
        ' With c=2, d=-3, e=4, b=1, a=-2 and v=x, this gives "4(x+1)(x-2)-(2x-3)^".
        s00 = s6 & "(" & s3 & s4 & ")(" & s3 & s5 & ")-(" & s1 & s2 & ")^"
        ' f is reused for each coefficient in turn. A zero v² coefficient leaves s0 empty, so the
        ' next term starts with its own sign.
        f = e - c * c
        Select Case f
            Case Is < -1 : s0 = f.ToString & s3 & "^"
            Case -1 : s0 = "-" & s3 & "^"
            Case 0 : s0 = ""
            Case 1 : s0 = s3 & "^"
            Case Is > 1 : s0 = f.ToString & s3 & "^"
        End Select
        ' In the example, 4−4=0 drops the v² term, −2·2·(−3)+4·(−1)=8 gives "+8x", and
        ' 4·1·(−2)−9=−17 then gives "+8x-17".
        f = -2 * c * d + e * (b + a)
        Select Case f
            Case Is < -1 : s0 = s0 & f.ToString & s3
            Case -1 : s0 = s0 & "-" & s3
            Case 0 : s0 = s0
            Case 1 : s0 = s0 & "+" & s3
            Case Is > 1 : s0 = s0 & "+" & f.ToString & s3
        End Select
        f = e * b * a - d * d
        Select Case f
            Case Is < 0 : s0 = s0 & f.ToString
            Case 0 : s0 = s0
            Case Is > 0 : s0 = s0 & "+" & f.ToString
        End Select

        ' mkota0 can still be rewritten at the end when a leading "+" is dropped.
        monst0 = s00
        mkota0 = s0

        '誘導*************************************
        s00 = s6 & "(" & s3 & s4 & ")(" & s3 & s5 & ")-(" & s1 & s2 & ")^"
        ' as0 is (v+b)(v+a) multiplied out, v² + (b+a)v + ba, still without the factor e.
        Select Case b + a
            Case Is < -1 : as0 = s3 & "^" & (b + a).ToString & s3
            Case -1 : as0 = s3 & "^-" & s3
            Case 0 : as0 = s3 & "^"
            Case 1 : as0 = s3 & "^+" & s3
            Case Is > 1 : as0 = s3 & "^+" & (b + a).ToString & s3
        End Select
        Select Case b * a
            Case Is < 0 : as0 = as0 & (b * a).ToString
            Case 0 : as0 = as0
            Case Is > 0 : as0 = as0 & "+" & (b * a).ToString
        End Select
        ' as1 is e times as0. No e = 0 case is needed because e is at least 1.
        Select Case e
            Case Is < -1 : as1 = e.ToString & s3 & "^"
            Case -1 : as1 = "-" & s3 & "^"
            Case 1 : as1 = s3 & "^"
            Case Is > 1 : as1 = e.ToString & s3 & "^"

        End Select
        Select Case e * (b + a)
            Case Is < -1 : as1 = as1 & (e * (b + a)).ToString & s3
            Case -1 : as1 = as1 & "-" & s3
            Case 0 : as1 = as1
            Case 1 : as1 = as1 & "+" & s3
            Case Is > 1 : as1 = as1 & "+" & (e * (b + a)).ToString & s3
        End Select
        Select Case e * b * a
            Case Is < 0 : as1 = as1 & (e * b * a).ToString
            Case 0 : as1 = as1
            Case Is > 0 : as1 = as1 & "+" & (e * b * a).ToString
        End Select
        ' as2 is (cv+d)² expanded, and as3 is the same with every sign flipped, so appending as3
        ' to as1 removes the parentheses. c is at least 1, so c² is 1 or more.
        Select Case c * c
            Case 1 : as2 = s3 & "^" : as3 = "-" & s3 & "^"
            Case Is > 1 : as2 = (c * c).ToString & s3 & "^" : as3 = "-" & (c * c).ToString & s3 & "^"
        End Select
        Select Case 2 * c * d
            Case Is < -1 : as2 = as2 & (2 * c * d).ToString & s3 : as3 = as3 & "+" & (-2 * c * d).ToString & s3
            Case -1 : as2 = as2 & "-" & s3 : as3 = as3 & "+" & s3
            Case 0 : as2 = as2 : as3 = as3
            Case 1 : as2 = as2 & "+" & s3 : as3 = as3 & "-" & s3
            Case Is > 1 : as2 = as2 & "+" & (2 * c * d).ToString & s3 : as3 = as3 & (-2 * c * d).ToString & s3
        End Select
        ' d is never zero, so d² is positive and always follows "+" in as2 and "-" in as3.
        as2 = as2 & "+" & (d * d).ToString
        as3 = as3 & "-" & (d * d).ToString
        ' The three working steps are e(…)−(…), then the bracket-free sum, then the collected
        ' result s0.
        stkota0 = s6 & "(" & as0 & ")-(" & as2 & ")"
        stkota1 = as1 & as3
        stkota2 = s0
        ' When c² = e the v² term cancels and s0 begins with the v term's sign. A leading "+" is
        ' dropped from the answer and the last step, turning "+8x-17" into "8x-17". The redraw
        ' loop keeps s0 non-empty, so Substring(0, 1) has a character to read.
        If c * c = e Then
            If s0.Substring(0, 1) = "+" Then
                s0 = s0.Substring(1)
                mkota0 = s0
                stkota2 = s0

            End If
        End If
    End Sub

    ''' <summary>
    ''' Poses (cv+b)² − (dv+a)² and expands it to (c²−d²)v² + (2cb−2da)v + (b²−a²).
    ''' </summary>
    Sub Siki38()
        Call syoki()
        Dim a, b, c, d, e As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s0, s00 As String
        Dim as0 As String = ""
        Dim as1 As String = ""
        Dim as2 As String = ""
        s0 = ""
        s00 = ""
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        'y *******************************
        Select Case rnd.Next(0, 2)
            Case 0 : s3 = "x"
            Case 1 : s3 = "a"
        End Select
        ' c and d are distinct values in 1..5, so c²−d² is nonzero and the answer always has a v²
        ' term.
        Do
            c = rnd.Next(1, 6)
            d = rnd.Next(1, 6)
        Loop Until c <> d
        b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case c
            Case Is < -1 : s1 = c.ToString & s3
            Case -1 : s1 = "-" & s3
            Case 1 : s1 = s3
            Case Is > 1 : s1 = c.ToString & s3
        End Select
        Select Case d
            Case Is < -1 : s2 = d.ToString & s3
            Case -1 : s2 = "-" & s3
            Case 1 : s2 = s3
            Case Is > 1 : s2 = d.ToString & s3
        End Select
        Select Case b
            Case Is < 0 : s4 = b.ToString
            Case 0 : s4 = ""
            Case Is > 0 : s4 = "+" & b.ToString
        End Select
        Select Case a
            Case Is < 0 : s5 = a.ToString
            Case 0 : s5 = ""
            Case Is > 0 : s5 = "+" & a.ToString
        End Select
        s00 = "(" & s1 & s4 & ")^-(" & s2 & s5 & ")^"
        ' Example: c=3, b=2, d=1, a=-4 gives 9−1=8, so "8x^". Then 12−(−8)=20 gives "+20x", and
        ' 4−16=−12 completes "8x^+20x-12".
        e = c * c - d * d
        Select Case e
            Case Is < -1 : s0 = e.ToString & s3 & "^"
            Case -1 : s0 = "-" & s3 & "^"
            Case 0 : s0 = ""
            Case 1 : s0 = s3 & "^"
            Case Is > 1 : s0 = e.ToString & s3 & "^"
        End Select
        e = 2 * c * b - 2 * d * a
        Select Case e
            Case Is < -1 : s0 = s0 & e.ToString & s3
            Case -1 : s0 = s0 & "-" & s3
            Case 0 : s0 = s0
            Case 1 : s0 = s0 & "+" & s3
            Case Is > 1 : s0 = s0 & "+" & e.ToString & s3
        End Select
        e = b * b - a * a
        Select Case e
            Case Is < 0 : s0 = s0 & e.ToString
            Case 0 : s0 = s0
            Case Is > 0 : s0 = s0 & "+" & e.ToString
        End Select
        If s0 = "" Then s0 = "0"
        monst0 = s00
        mkota0 = s0
        'x *******************************
        '誘導*************************************
        s00 = "(" & s1 & s4 & ")^-(" & s2 & s5 & ")^"

        ' as0 is (cv+b)² expanded. b is nonzero and c ≥ 1, so 2cb is never zero, and b² always
        ' follows "+".
        Select Case c * c
            Case 1 : as0 = s3 & "^"
            Case Is > 1 : as0 = (c * c).ToString & s3 & "^"
        End Select

        Select Case 2 * c * b
            Case Is < -1 : as0 = as0 & (2 * c * b).ToString & s3
            Case -1 : as0 = as0 & "-" & s3
            Case 1 : as0 = as0 & "+" & s3
            Case Is > 1 : as0 = as0 & "+" & (2 * c * b).ToString & s3
        End Select
        as0 = as0 & "+" & (b * b).ToString

        ' as1 is (dv+a)² expanded, and as2 is its term-by-term negation, used in the bracket-free
        ' step stkota1.
        Select Case d * d
            Case 1 : as1 = s3 & "^" : as2 = "-" & s3 & "^"
            Case Is > 1 : as1 = (d * d).ToString & s3 & "^" : as2 = "-" & (d * d).ToString & s3 & "^"
        End Select

        Select Case 2 * d * a
            Case Is < -1 : as1 = as1 & (2 * d * a).ToString & s3 : as2 = as2 & "+" & (-2 * d * a).ToString & s3
            Case -1 : as1 = as1 & "-" & s3 : as2 = as2 & "+" & s3
            Case 1 : as1 = as1 & "+" & s3 : as2 = as2 & "-" & s3
            Case Is > 1 : as1 = as1 & "+" & (2 * d * a).ToString & s3 : as2 = as2 & "-" & (2 * d * a).ToString & s3
        End Select
        as1 = as1 & "+" & (a * a).ToString
        as2 = as2 & "-" & (a * a).ToString

        stkota0 = "(" & as0 & ")-(" & as1 & ")"
        stkota1 = as0 & as2
        stkota2 = s0
        If c * c = d * d Then
            If s0.Substring(0, 1) = "+" Then
                s0 = s0.Substring(1)
                mkota0 = s0
                stkota2 = s0

            End If
        End If

    End Sub

    ''' <summary>
    ''' Poses (kv + l/m)² − (v + b/h)(dv + a/f) with three random proper fractions, wrapped in the
    ''' Í, Ì and Ò marker characters. It expands each coefficient over a common denominator and
    ''' reduces it. The whole draw repeats until the reduced numbers stay small.
    ''' </summary>
    Sub Siki39()
        Call syoki()
        Dim a, b, c, d, e, f, g, h, i, j, j1, k, l, m As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String = ""
        Dim s7 As String = ""
        Dim s0, s00 As String
        Dim as0 As String = ""
        Dim as1 As String = ""
        Dim as2 As String = ""
        Dim as3 As String = ""
        s0 = ""
        s00 = ""
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        'y *******************************
        Select Case rnd.Next(0, 4)
            Case 0 : s5 = "x"
            Case 1 : s5 = "a"
            Case 2 : s5 = "y"
            Case 3 : s5 = "b"
        End Select
        Do
            Do
                c = 1
                d = rnd.Next(1, 6)
                ' k (1..3) is the leading coefficient of the squared group, and d (1..5) that of
                ' the last factor.
                k = rnd.Next(1, 4)
                Select Case k
                    Case 1 : s7 = s5
                    Case Is > 1 : s7 = k.ToString & s5
                End Select
                Select Case d
                    Case 1 : s2 = s5
                    Case Is > 1 : s2 = d.ToString & s5
                End Select
                ' Draws a numerator of ±1..9 and a denominator of 2..10. j ends as the largest j1
                ' up to 10 dividing both, which is their gcd since |l| ≤ 9. VB's Mod keeps the
                ' dividend's sign, so negative numerators still test as divisible. Example: −6/8
                ' reduces to −3/4, written "-#3/4#". 4/2 reduces to denominator 1, so the draw
                ' repeats.
                Do
                    l = rnd.Next(1, 10)         'ぶんし
                    If rnd.Next(0, 2) < 1 Then
                        l = -1 * l
                    End If
                    m = rnd.Next(2, 11)         'ぶんぼ
                    e = l : i = m
                    j = 1
                    For j1 = 1 To 10
                        If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
                    Next
                    ' "/" yields a Double that is converted back to Integer. j divides both
                    ' exactly, so no rounding occurs.
                    e = e / j : i = i / j
                    l = e
                    m = i
                Loop Until i <> 1
                If e < 0 Then
                    s6 = "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                Else
                    s6 = "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                End If
                ' Same drawing and reduction for b/h, then for a/f.
                Do
                    b = rnd.Next(1, 10)         'ぶんし
                    If rnd.Next(0, 2) < 1 Then
                        b = -1 * b
                    End If
                    h = rnd.Next(2, 11)         'ぶんぼ
                    e = b : i = h
                    j = 1
                    For j1 = 1 To 10
                        If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
                    Next
                    e = e / j : i = i / j
                    b = e
                    h = i
                Loop Until i <> 1
                If e < 0 Then
                    s3 = "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                Else
                    s3 = "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                End If
                Do
                    a = rnd.Next(1, 10)         'ぶんし
                    If rnd.Next(0, 2) < 1 Then
                        a = -1 * a
                    End If
                    f = rnd.Next(2, 11)         'ぶんぼ
                    e = a : i = f
                    j = 1
                    For j1 = 1 To 10
                        If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
                    Next
                    e = e / j : i = i / j
                    a = e
                    f = i
                Loop Until i <> 1
                If e < 0 Then
                    s4 = "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                Else
                    s4 = "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                End If
                ' When both second-group fractions match and d = 1, the two identical factors are
                ' written once, closed like the first group, rather than as a product of two
                ' groups.
                If b = a And h = f And d = 1 Then
                    s00 = "Í" & s7 & s6 & "ÌÒ-Í" & s5 & s3 & "ÌÒ"
                Else
                    s00 = "Í" & s7 & s6 & "ÌÒ-Í" & s5 & s3 & "ÌÍ" & s2 & s4 & "Ì"
                End If

                ' The v² coefficient is the integer k²−d. Every case assigns s0, so each retry of
                ' the loop rebuilds s0 from scratch.
                e = k * k - d
                Select Case e
                    Case Is < -1 : s0 = e.ToString & s5 & "^"
                    Case -1 : s0 = "-" & s5 & "^"
                    Case 0 : s0 = ""
                    Case 1 : s0 = s5 & "^"
                    Case Is > 1 : s0 = e.ToString & s5 & "^"
                End Select
                ' The v coefficient is 2kl/m − (bd/h + a/f) over the common denominator fhm. It is
                ' reduced by the largest common divisor up to 1000, written as an integer when the
                ' denominator becomes 1, and omitted when zero.
                e = 2 * l * k * h * f - (b * f * d + a * h) * m
                i = f * h * m
                j = 1
                For j1 = 1 To 1000
                    If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
                Next
                e = e / j : i = i / j
                If i = 1 Then
                    Select Case e
                        Case Is < -1 : s0 = s0 & e.ToString & s5
                        Case -1 : s0 = s0 & "-" & s5
                        Case 0 : s0 = s0
                        Case 1 : s0 = s0 & "+" & s5
                        Case Is > 1 : s0 = s0 & "+" & e.ToString & s5
                    End Select
                Else
                    If e <> 0 Then
                        If e < 0 Then
                            s0 = s0 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
                        Else
                            s0 = s0 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
                        End If
                    End If
                End If
            Loop Until e < 100 And i < 100
            ' The constant is l²/m² − ba/(hf) = (l²hf − bam²)/(m²hf), reduced by the largest
            ' common divisor up to 10000. The outer loop also demands a non-empty s0.
            e = l * l * h * f - b * a * m * m
            i = m * m * h * f
            j = 1
            For j1 = 1 To 10000
                If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
            Next
            e = e / j : i = i / j
            If i = 1 Then
                Select Case e
                    Case Is < 0 : s0 = s0 & e.ToString
                    Case 0 : s0 = s0
                    Case Is > 0 : s0 = s0 & "+" & e.ToString
                End Select
            Else
                If e <> 0 Then
                    If e < 0 Then
                        s0 = s0 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                    Else
                        s0 = s0 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                    End If
                End If
            End If
        Loop Until e < 100 And i < 100 And s0 <> ""
        monst0 = s00
        mkota0 = s0
        'x *******************************
        '誘導*************************************

        Select Case k * k
            ' s1 is (kv + l/m)² expanded: k²v², then 2kl/m·v, then l²/m².
            Case 1 : s1 = s5 & "^"
            Case Is > 1 : s1 = (k * k).ToString & s5 & "^"
        End Select
        'y *******

        e = 2 * l * k
        ' 2lk/m is reduced the same way. l is never zero, so no zero case is needed.
        i = m
        j = 1
        For j1 = 1 To 100
            If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
        Next
        e = e / j : i = i / j
        If i = 1 Then
            Select Case e
                Case Is < -1 : s1 = s1 & e.ToString & s5
                Case -1 : s1 = s1 & "-" & s5
                Case 1 : s1 = s1 & "+" & s5
                Case Is > 1 : s1 = s1 & "+" & e.ToString & s5
            End Select
        Else
            If e < 0 Then
                s1 = s1 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
            Else
                s1 = s1 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
            End If
            If e = 0 Then
                s1 = s1
            End If
        End If
        ' l/m is already in lowest terms with m ≥ 2, so l²/m² needs no reduction and is never an
        ' integer.
        s1 = s1 & "+#" & (l * l).ToString & "/" & (m * m).ToString & "#"

        ' s2 is (v + b/h)(dv + a/f) expanded, and s3 is the same with each sign flipped.
        Select Case d
            Case 1 : s2 = s5 & "^" : s3 = "-" & s5 & "^"
            Case Is > 1 : s2 = d.ToString & s5 & "^" : s3 = "-" & d.ToString & s5 & "^"
        End Select

        ' The v coefficient is a/f + bd/h = (ha + bdf)/(hf), reduced before formatting.
        e = h * a + b * d * f
        i = h * f
        j = 1
        For j1 = 1 To 100
            If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
        Next
        e = e / j : i = i / j
        If i = 1 Then
            Select Case e
                Case Is < -1 : s2 = s2 & e.ToString & s5 : s3 = s3 & "+" & Math.Abs(e).ToString & s5
                Case -1 : s2 = s2 & "-" & s5 : s3 = s3 & "+" & s5
                Case 0 : s2 = s2 : s3 = s3
                Case 1 : s2 = s2 & "+" & s5 : s3 = s3 & "-" & s5
                Case Is > 1 : s2 = s2 & "+" & e.ToString & s5 : s3 = s3 & "-" & Math.Abs(e).ToString & s5
            End Select
        Else
            If e < 0 Then
                s2 = s2 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
                s3 = s3 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
            Else
                s2 = s2 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
                s3 = s3 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#" & s5
            End If
            If e = 0 Then
                s2 = s2
            End If
        End If

        ' The constant of the product is ba/(hf).
        e = b * a
        i = h * f
        j = 1
        For j1 = 1 To 100
            If e Mod j1 = 0 And i Mod j1 = 0 Then j = j1
        Next
        e = e / j : i = i / j
        If i = 1 Then
            Select Case e
                Case Is < 0 : s2 = s2 & e.ToString : s3 = s3 & "+" & Math.Abs(e).ToString
                Case 0 : s2 = s2 : s3 = s3
                Case Is > 0 : s2 = s2 & "+" & e.ToString : s3 = s3 & "-" & Math.Abs(e).ToString
            End Select
        Else
            If e < 0 Then
                s2 = s2 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                s3 = s3 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
            Else
                s2 = s2 & "+#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
                s3 = s3 & "-#" & Math.Abs(e).ToString & "/" & i.ToString & "#"
            End If
            If e = 0 Then
                s2 = s2
                s3 = s3
            End If
        End If
        ' The steps are both expansions inside the marker characters, then s1 followed by the
        ' negated s3, then the collected answer.
        stkota0 = "Í" & s1 & "Ì-Í" & s2 & "Ì"
        stkota1 = s1 & s3
        stkota2 = s0
        ' Example: k=1, d=1, l/m=1/2, b/h=1/3, a/f=−1/2. The v² term cancels, and (12+2)/12
        ' reduces to 7/6. The constant (6+4)/24 reduces to 5/12. So "+#7/6#x+#5/12#" loses its
        ' leading "+". s0 is non-empty here because the loop requires it.
        If k * k = d Then
            If s0.Substring(0, 1) = "+" Then
                s0 = s0.Substring(1)
                mkota0 = s0
                stkota2 = s0

            End If
        End If

    End Sub
    ''' <summary>
    ''' Poses acv² + abv for factoring. The answer takes the gcd of c and b into the outer factor,
    ''' giving a'v(c'v + b').
    ''' </summary>
    Sub Siki40()
        Call syoki()
        Dim a, b, c, d, e, f, j1 As Integer
        Dim s2, s3, s4 As String
        Dim s1 As String = ""
        s2 = "" : s3 = "" : s4 = ""
        Dim s5 As String = ""                       '|x^2+|
        Dim s6 As String = ""

        s5 = "" : s6 = ""
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Select Case rnd.Next(0, 3)
            Case 0 : s1 = "x"
            Case 1 : s1 = "y"
            Case 2 : s1 = "a"
        End Select
        'y *******************************
        Do
            ' a and c are distinct values in 1..9. b is drawn in 1..9 different from c before its
            ' sign is chosen, so |b| ≠ c.
            a = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
        Loop Until a <> c
        Do
            b = rnd.Next(1, 10)
        Loop Until b <> c
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' The v² coefficient is ac and the v coefficient is ab. Since b is nonzero, both terms are
        ' always present.
        d = a * c
        Select Case d
            Case Is < -1 : s5 = d.ToString & s1 & "^"
            Case -1 : s5 = "-" & s1 & "^"
            Case 1 : s5 = s1 & "^"
            Case Is > 1 : s5 = d.ToString & s1 & "^"
        End Select
        d = a * b
        Select Case d
            Case Is < -1 : s5 = s5 & d.ToString & s1
            Case -1 : s5 = s5 & "-" & s1
            Case 1 : s5 = s5 & "+" & s1
            Case Is > 1 : s5 = s5 & "+" & d.ToString & s1
        End Select
        ' f is the largest j1 up to 10 dividing both c and b, which is their gcd because both have
        ' magnitude ≤ 9. Example: a=2, c=6, b=−4 gives the problem "12x^-8x" and f=2. Then c=3,
        ' b=−2, a=4, and the answer is "4x(3x-2)".
        d = c : e = b : f = 1
        For j1 = 1 To 10
            If d Mod j1 = 0 And e Mod j1 = 0 Then f = j1
        Next
        ' f divides c and b exactly, so these divisions lose nothing, and multiplying a by f keeps
        ' the product unchanged.
        c = c / f : b = b / f
        a = a * f

        d = a
        Select Case d
            Case Is < -1 : s2 = d.ToString & s1
            Case -1 : s2 = "-" & s1
            Case 1 : s2 = s1
            Case Is > 1 : s2 = d.ToString & s1
        End Select
        d = c
        Select Case d
            Case Is < -1 : s4 = d.ToString & s1
            Case -1 : s4 = "-" & s1
            Case 1 : s4 = s1
            Case Is > 1 : s4 = d.ToString & s1
        End Select
        d = b
        Select Case d
            Case Is < 0 : s3 = d.ToString
            Case 0 : s3 = ""
            Case Is > 0 : s3 = "+" & d.ToString
        End Select
        ' The answer doubles as the only working step, so the other two steps are left empty.
        s6 = s2 & "(" & s4 & s3 & ")"

        monst0 = s5
        mkota0 = s6
        stkota0 = s6
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Works like Siki40 with a second variable w (y or b): it poses acv²w + abvw² and answers
    ''' a'vw(c'v + b'w). The same numbers give "12x^y-8xy^" and "4xy(3x-2y)".
    ''' </summary>
    Sub Siki41()
        Call syoki()
        Dim a, b, c, d, e, f, j1 As Integer
        Dim s2, s3, s4 As String
        Dim s1 As String = ""
        Dim s8 As String = ""
        s2 = "" : s3 = "" : s4 = ""
        Dim s5 As String = ""                       '|x^2+|
        Dim s6 As String = ""

        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Select Case rnd.Next(0, 2)
            Case 0 : s1 = "x" : s8 = "y"
            Case 1 : s1 = "a" : s8 = "b"
        End Select
        'y *******************************
        Do
            a = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
        Loop Until a <> c
        Do
            b = rnd.Next(1, 10)
        Loop Until b <> c
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        d = a * c
        Select Case d
            Case Is < -1 : s5 = d.ToString & s1 & "^" & s8
            Case -1 : s5 = "-" & s1 & "^" & s8
            Case 1 : s5 = s1 & "^" & s8
            Case Is > 1 : s5 = d.ToString & s1 & "^" & s8
        End Select
        d = a * b
        Select Case d
            Case Is < -1 : s5 = s5 & d.ToString & s1 & s8 & "^"
            Case -1 : s5 = s5 & "-" & s1 & s8 & "^"
            Case 1 : s5 = s5 & "+" & s1 & s8 & "^"
            Case Is > 1 : s5 = s5 & "+" & d.ToString & s1 & s8 & "^"
        End Select
        d = c : e = b : f = 1
        For j1 = 1 To 10
            If d Mod j1 = 0 And e Mod j1 = 0 Then f = j1
        Next
        c = c / f : b = b / f
        a = a * f

        d = a
        Select Case d
            Case Is < -1 : s2 = d.ToString & s1 & s8
            Case -1 : s2 = "-" & s1 & s8
            Case 1 : s2 = s1 & s8
            Case Is > 1 : s2 = d.ToString & s1 & s8
        End Select
        d = c
        Select Case d
            Case Is < -1 : s4 = d.ToString & s1
            Case -1 : s4 = "-" & s1
            Case 1 : s4 = s1
            Case Is > 1 : s4 = d.ToString & s1
        End Select
        ' b is never zero. A coefficient of ±1 is written as a bare "+y" or "-y".
        d = b
        Select Case d
            Case Is < -1 : s3 = d.ToString & s8
            Case -1 : s3 = "-" & s8
            Case 1 : s3 = "+" & s8
            Case Is > 1 : s3 = "+" & d.ToString & s8
        End Select
        s6 = s2 & "(" & s4 & s3 & ")"
        monst0 = s5
        mkota0 = s6
        stkota0 = s6
        stkota1 = ""
        stkota2 = ""
    End Sub
End Class
