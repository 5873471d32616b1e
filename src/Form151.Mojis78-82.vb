' Generates quadratic-equation exercises. Each of the five routines sets mkind0, calls syoki, sets
' miti(1) and the instruction in monst(0), and draws a variable name and coefficients from the
' shared rnd. It then writes the equation to monst0, the final answer to mkota0, and worked steps
' to stkota0 to stkota3. Mojis78 to Mojis80 pose equations solved as −aa/bb plus or minus the
' square root of the right side. Mojis81 and Mojis82 use the quadratic formula on a general
' trinomial. All arithmetic stays in integers, with fractions and radicals written as marker
' strings.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Builds a problem whose roots are −aa/bb ± ii√g, where c = ii²·g and g is not a perfect
    ''' square, so the answer is always irrational.
    ''' </summary>
    Sub Mojis78()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim aa, bb, c, d, e, f, g, h, ii As Integer
        Dim ga As Integer
        Dim cx As String = ""
        Dim ch As String = ""
        Dim todais As String
        Dim kotaes As String
        Dim kotaex As String = ""
        todais = ""
        kotaes = ""
        ' The unknown is written as x, y or a, with equal chance, and the same letter is used in
        ' every output string.
        Select Case rnd.Next(0, 3)
            Case 0
                cx = "x"
            Case 1
                cx = "y"
            Case 2
                cx = "a"
        End Select
        ' Each pass redraws everything. The exit test ii < 50 holds on the first pass, because ii
        ' is at most 25.
        Do
            Do
                ' aa is a signed value in −10..−1 or 1..10, and bb is in 1..10.
                aa = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then aa = -1 * aa
                bb = rnd.Next(1, 11)
                e = aa
                f = bb
                d = 1
                ' The largest i that divides both is their greatest common divisor. Searching only
                ' up to 10 is enough because |aa| and bb are at most 10. VB's Mod gives 0 for
                ' exact divisors of negative numbers too.
                For i = 1 To 10
                    If e Mod i = 0 And f Mod i = 0 Then d = i
                Next
                ' "/" produces a Double, but d divides both values exactly, so converting back to
                ' Integer loses nothing.
                aa = e / d
                bb = f / d
            Loop Until bb <> 1
            Do
                c = rnd.Next(1, 626)

                d = 1
                ' d becomes the largest i with i² dividing c, so c = d²·g and g has no square
                ' factor above 1. For example, c = 12 gives d = 2 and g = 3. 25² = 625 covers the
                ' whole range of c.
                For i = 1 To 25
                    If c Mod (i * i) = 0 Then d = i
                Next

                g = c / d / d
                ii = d


            Loop Until g < 41 And g <> 1
            ' ch is the signed fraction added to the unknown in the problem. kotaex is its
            ' negation, which is the midpoint of the two roots and is used in the step text.
            If aa < 0 Then
                ch = "-#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
                kotaex = "#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
            Else
                ch = "+#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
                kotaex = "-#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
            End If

            ' A coin flip chooses between showing the right side as c and showing it as "− c = 0".
            ' Only the second form gets the "= c" rearrangement as a first step in stkota0.
            If rnd.Next(0, 2) < 1 Then
                todais = "Í" & cx & ch & "ÌÒ" & "=" & c.ToString
                stkota0 = ""
            Else
                todais = "Í" & cx & ch & "ÌÒ" & "-" & c.ToString & "=0"
                stkota0 = "Í" & cx & ch & "ÌÒ" & "=" & c.ToString
            End If

            ' For a perfect-square c, the roots (−aa − ii·bb)/bb and (−aa + ii·bb)/bb are
            ' rational. Each is reduced separately, and is printed as an integer when its
            ' denominator becomes 1.
            If g = 1 Then
                If bb = 1 Then
                    kotaes = cx & "=" & (-1 * aa - ii).ToString & "," & " " & cx & "=" & (-1 * aa + ii).ToString
                Else
                    e = -1 * aa - ii * bb
                    f = bb
                    d = 1
                    ' e can be large, but the divisor also has to divide f = bb ≤ 10, so a search
                    ' up to 10 finds the full reduction.
                    For i = 1 To 10
                        If e Mod i = 0 And f Mod i = 0 Then d = i
                    Next
                    e = e / d
                    f = f / d
                    If f = 1 Then
                        kotaes = cx & "=" & e.ToString & "," & " "
                    Else
                        If e < 0 Then
                            kotaes = cx & "=-#" & Math.Abs(e).ToString & "/" & f.ToString & "#, "
                        Else
                            kotaes = cx & "=#" & Math.Abs(e).ToString & "/" & f.ToString & "#, "
                        End If
                    End If
                    e = -1 * aa + ii * bb
                    f = bb
                    d = 1
                    For i = 1 To 10
                        If e Mod i = 0 And f Mod i = 0 Then d = i
                    Next
                    e = e / d
                    f = f / d
                    If f = 1 Then
                        kotaes = kotaes & cx & "=" & e.ToString

                    Else
                        If e < 0 Then
                            kotaes = kotaes & cx & "=-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                        Else
                            kotaes = kotaes & cx & "=#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                        End If
                    End If
                End If

            Else


                ' Irrational case. With bb = 1 the answer is −aa followed by the radical term, and
                ' a coefficient ii of 1 is left out.
                If bb = 1 Then
                    If ii = 1 Then
                        kotaes = cx & "=" & (-1 * aa).ToString & "Æ&" & g.ToString & "&"
                    Else
                        kotaes = cx & "=" & (-1 * aa).ToString & "Æ" & ii.ToString & "&" & g.ToString & "&"
                    End If
                Else

                    ' The root is (−aa ± ii·bb·√g)/bb, so the outer numbers aa, ii·bb and bb are
                    ' divided by a shared factor. Example: aa = 3, bb = 2, c = 12 gives ii = 2, g
                    ' = 3, e = 4, f = 2 and a shared factor of 1. The answer is "x=#-3Æ4√3/2#".
                    e = ii * bb
                    f = bb
                    d = 1
                    For i = 1 To 10
                        If e Mod i = 0 And f Mod i = 0 And aa Mod i = 0 Then d = i
                    Next
                    e = e / d
                    f = f / d
                    aa = aa / d

                    ' A denominator of 1 drops the fraction form, and a radical coefficient of ±1
                    ' drops the number in front of the root.
                    If f = 1 Then
                        If e = 1 Or e = -1 Then
                            kotaes = cx & "=" & (-1 * aa).ToString & "Æ&" & g.ToString & "&"
                        Else
                            kotaes = cx & "=" & (-1 * aa).ToString & "Æ" & Math.Abs(e).ToString & "&" & g.ToString & "&"
                        End If

                    Else
                        If e = 1 Or e = -1 Then
                            kotaes = cx & "=#" & (-1 * aa).ToString & "Æ√" & g.ToString & "/" & f.ToString & "#"
                        Else
                            kotaes = cx & "=#" & (-1 * aa).ToString & "Æ" & Math.Abs(e).ToString & "√" & g.ToString & "/" & f.ToString & "#"
                        End If
                    End If


                End If

            End If
        Loop Until ii < 50


        ' The problem text and final answer go to monst0 and mkota0. The step strings follow.
        monst0 = todais
        mkota0 = kotaes
        ' The step keeps the unreduced midpoint kotaex next to ii and g. The next two checks
        ' overwrite it when ii = 1 (no coefficient) or g = 1 (no radical).
        stkota1 = cx & "=" & kotaex & "Æ" & ii.ToString & "&" & g.ToString & "&"
        If ii = 1 Then
            stkota1 = cx & "=" & kotaex & "Æ&" & g.ToString & "&"
        End If
        If g = 1 Then
            stkota1 = cx & "=" & kotaex & "Æ" & ii.ToString
        End If
        ' The last step repeats the final answer, and stkota3 is cleared so it holds nothing from
        ' an earlier problem.
        stkota2 = kotaes
        stkota3 = ""


    End Sub
    ''' <summary>
    ''' Same construction as Mojis78, but c is forced to be a perfect square, so both roots are
    ''' rational and are listed separately.
    ''' </summary>
    Sub Mojis79()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim aa, bb, c, d, e, f, g, h, ii As Integer
        Dim ga As Integer
        Dim cx As String = ""
        Dim ch As String = ""
        Dim todais As String
        Dim kotaes As String
        Dim kotaex As String = ""
        todais = ""
        kotaes = ""
        Select Case rnd.Next(0, 3)
            Case 0
                cx = "x"
            Case 1
                cx = "y"
            Case 2
                cx = "a"
        End Select
        Do
            Do
                aa = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then aa = -1 * aa
                bb = rnd.Next(1, 11)
                e = aa
                f = bb
                d = 1
                For i = 1 To 10
                    If e Mod i = 0 And f Mod i = 0 Then d = i
                Next
                aa = e / d
                bb = f / d
            Loop Until bb <> 1
            ' The exit test needs g = 1, so only the squares 1, 4, …, 625 are accepted, and ii =
            ' √c ranges from 1 to 25.
            Do
                c = rnd.Next(1, 626)

                d = 1
                For i = 1 To 25
                    If c Mod (i * i) = 0 Then d = i
                Next

                g = c / d / d
                ii = d


            Loop Until g < 40 And g = 1
            If aa < 0 Then
                ch = "-#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
                kotaex = "#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
            Else
                ch = "+#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
                kotaex = "-#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
            End If

            If rnd.Next(0, 2) < 1 Then
                todais = "Í" & cx & ch & "ÌÒ" & "=" & c.ToString
                stkota0 = ""
            Else
                todais = "Í" & cx & ch & "ÌÒ" & "-" & c.ToString & "=0"
                stkota0 = "Í" & cx & ch & "ÌÒ" & "=" & c.ToString
            End If

            ' Example: aa = −1, bb = 3, c = 16 gives ii = 4. The roots are (1 − 12)/3 and (1 +
            ' 12)/3. These print as "x=-#11/3#, " followed by "x=#13/3#".
            If g = 1 Then
                If bb = 1 Then
                    kotaes = cx & "=" & (-1 * aa - ii).ToString & "," & " " & cx & "=" & (-1 * aa + ii).ToString
                Else
                    e = -1 * aa - ii * bb
                    f = bb
                    d = 1
                    ' |e| can reach 10 + 25·10 = 260, but any common divisor must also divide f =
                    ' bb ≤ 10.
                    For i = 1 To 10
                        If e Mod i = 0 And f Mod i = 0 Then d = i
                    Next
                    e = e / d
                    f = f / d
                    If f = 1 Then
                        kotaes = cx & "=" & e.ToString & "," & " "
                    Else
                        If e < 0 Then
                            kotaes = cx & "=-#" & Math.Abs(e).ToString & "/" & f.ToString & "#, "
                        Else
                            kotaes = cx & "=#" & Math.Abs(e).ToString & "/" & f.ToString & "#, "
                        End If
                    End If
                    e = -1 * aa + ii * bb
                    f = bb
                    d = 1
                    For i = 1 To 10
                        If e Mod i = 0 And f Mod i = 0 Then d = i
                    Next
                    e = e / d
                    f = f / d
                    If f = 1 Then
                        kotaes = kotaes & cx & "=" & e.ToString

                    Else
                        If e < 0 Then
                            kotaes = kotaes & cx & "=-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                        Else
                            kotaes = kotaes & cx & "=#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                        End If
                    End If
                End If

            Else


                If bb = 1 Then
                    If ii = 1 Then
                        kotaes = cx & "=" & (-1 * aa).ToString & "Æ&" & g.ToString & "&"
                    Else
                        kotaes = cx & "=" & (-1 * aa).ToString & "Æ" & ii.ToString & "&" & g.ToString & "&"
                    End If
                Else

                    e = ii * bb
                    f = bb
                    d = 1
                    For i = 1 To 10
                        If e Mod i = 0 And f Mod i = 0 And aa Mod i = 0 Then d = i
                    Next
                    e = e / d
                    f = f / d
                    aa = aa / d

                    If f = 1 Then
                        If e = 1 Or e = -1 Then
                            kotaes = cx & "=" & (-1 * aa).ToString & "Æ&" & g.ToString & "&"
                        Else
                            kotaes = cx & "=" & (-1 * aa).ToString & "Æ" & Math.Abs(e).ToString & "&" & g.ToString & "&"
                        End If

                    Else
                        If e = 1 Or e = -1 Then
                            kotaes = cx & "=#" & (-1 * aa).ToString & "Æ√" & g.ToString & "/" & f.ToString & "#"
                        Else
                            kotaes = cx & "=#" & (-1 * aa).ToString & "Æ" & Math.Abs(e).ToString & "√" & g.ToString & "/" & f.ToString & "#"
                        End If
                    End If


                End If

            End If
        Loop Until ii < 50


        monst0 = todais
        mkota0 = kotaes
        ' The step shows the midpoint with ii beside it before the two roots are combined into
        ' single fractions.
        stkota1 = cx & "=" & kotaex & "Æ" & ii.ToString
        stkota2 = kotaes
        stkota3 = ""


    End Sub
    ''' <summary>
    ''' Variant whose right side is a reduced fraction c/d. √(c/d) is rewritten as l√h/f, and the
    ''' roots are −aa/bb ± l√h/f.
    ''' </summary>
    Sub Mojis80()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim aa, bb, c, d, e, f, g, h, ii, j, k, l, m As Integer
        Dim cx As String = ""
        Dim ch As String = ""
        Dim fu As String = ""
        Dim todais As String
        Dim kotaes As String
        Dim kotaex As String = ""
        Dim fux As String = ""
        todais = ""
        kotaes = ""

        Select Case rnd.Next(0, 3)
            Case 0
                cx = "x"
            Case 1
                cx = "y"
            Case 2
                cx = "a"
        End Select


        Do
            Do
                aa = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then aa = -1 * aa
                bb = rnd.Next(1, 11)
                ' Same signed-fraction draw as in Mojis78, reduced through ii, k and g. Those
                ' variables are reused later for other values.
                ii = aa
                k = bb
                g = 1
                For i = 1 To 10
                    If ii Mod i = 0 And k Mod i = 0 Then g = i
                Next
                aa = ii / g
                bb = k / g
            Loop Until bb <> 1
            Do
                ' c is in 1..200 and d is in 2..15. They are divided by their common factor, and a
                ' denominator of 1 is rejected, so the right side is always a proper fraction.
                Do
                    c = rnd.Next(1, 201)
                    d = rnd.Next(2, 16)
                    g = 1
                    For i = 1 To 15
                        If c Mod i = 0 And d Mod i = 0 Then g = i
                    Next
                    c = c / g
                    d = d / g
                Loop Until d <> 1
                ' √(c/d) equals √(c·d)/d. e can reach 200·15 = 3000, and 54² = 2916 lets the
                ' square search cover it.
                e = c * d

                g = 1
                For i = 1 To 54
                    If e Mod (i * i) = 0 Then g = i
                Next

                h = e / g / g
                ' The square factor l and the denominator d are divided by their common factor,
                ' giving √(c/d) = l√h/f. Example: c = 8, d = 3 gives e = 24, l = 2, h = 6, f = 3,
                ' so the root is 2√6/3.
                l = g
                ii = l
                f = d
                g = 1
                For i = 1 To 15
                    If ii Mod i = 0 And f Mod i = 0 Then g = i
                Next
                l = ii / g
                f = f / g

            Loop Until h < 40

            If aa < 0 Then
                ch = "-#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
                kotaex = "#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
            Else
                ch = "+#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
                kotaex = "-#" & Math.Abs(aa).ToString & "/" & bb.ToString & "#"
            End If

            If d = 1 Then
                fu = c.ToString


            Else
                ' The right side is written as the fraction string "#c/d#".
                fu = "#" & c.ToString & "/" & d.ToString & "#"

            End If
            If rnd.Next(0, 2) < 1 Then
                todais = "Í" & cx & ch & "ÌÒ" & "=" & fu
                stkota0 = ""
            Else
                todais = "Í" & cx & ch & "ÌÒ" & "-" & fu & "=0"
                stkota0 = "Í" & cx & ch & "ÌÒ" & "=" & fu
            End If

            ' When h = 1 the roots are (−aa·f ∓ bb·l)/(bb·f). The search runs to 150 because bb·f
            ' can be as large as 10·15. Example: aa = 1, bb = 2, c/d = 1/4 gives the roots −1 and
            ' 0. For a zero numerator, every i divides 0, so the denominator reduces to 1.
            If h = 1 Then
                ii = -1 * aa * f - bb * l
                k = bb * f
                g = 1
                For i = 1 To 150
                    If ii Mod i = 0 And k Mod i = 0 Then g = i
                Next
                ii = ii / g
                k = k / g
                If k = 1 Then
                    kotaes = cx & "=" & ii.ToString & "," & " "
                Else
                    If ii < 0 Then
                        kotaes = cx & "=-#" & Math.Abs(ii).ToString & "/" & k.ToString & "#, "
                    Else
                        kotaes = cx & "=#" & Math.Abs(ii).ToString & "/" & k.ToString & "#, "
                    End If
                End If
                ii = -1 * aa * f + bb * l
                k = bb * f
                g = 1
                For i = 1 To 150
                    If ii Mod i = 0 And k Mod i = 0 Then g = i
                Next
                ii = ii / g
                k = k / g
                If k = 1 Then
                    kotaes = kotaes & cx & "=" & ii.ToString

                Else
                    If ii < 0 Then
                        kotaes = kotaes & cx & "=-#" & Math.Abs(ii).ToString & "/" & k.ToString & "#"
                    Else
                        kotaes = kotaes & cx & "=#" & Math.Abs(ii).ToString & "/" & k.ToString & "#"
                    End If

                End If

            Else

                ' Irrational case (j ± ii·√h)/k with j = −aa·f, ii = l·bb and k = bb·f, divided by
                ' a shared factor up to 10. Example: aa = 1, bb = 2, c/d = 8/3 gives
                ' "x=#-3Æ4√6/6#".
                j = -1 * aa * f
                ii = l * bb
                k = bb * f
                g = 1
                For i = 1 To 10
                    If ii Mod i = 0 And k Mod i = 0 And j Mod i = 0 Then g = i
                Next
                ii = ii / g
                k = k / g
                j = j / g
                If k = 1 Then
                    If ii = 1 Or ii = -1 Then
                        kotaes = cx & "=" & j.ToString & "Æ&" & h.ToString & "&"
                    Else
                        kotaes = cx & "=" & j.ToString & "Æ" & Math.Abs(ii).ToString & "&" & h.ToString & "&"
                    End If

                Else

                    If ii = 1 Or ii = -1 Then
                        kotaes = cx & "=#" & j.ToString & "Æ√" & h.ToString & "/" & k.ToString & "#"
                    Else
                        kotaes = cx & "=#" & j.ToString & "Æ" & Math.Abs(ii).ToString & "√" & h.ToString & "/" & k.ToString & "#"
                    End If

                End If

            End If
        Loop Until l < 50

        monst0 = todais
        mkota0 = kotaes


        ' The default step shows √(c×d)/d with c and d as drawn. The checks that follow replace it
        ' with simpler forms.
        stkota1 = cx & "=" & kotaex & "Æ#&" & c.ToString & "×" & d.ToString & "&/" & d.ToString & "#"
        ' h and l are reused for the square factorisation of c alone. This must stay after kotaes
        ' is built, because it overwrites the values the answer used. 26² exceeds the largest c of
        ' 200.
        g = 1
        For i = 1 To 26
            If c Mod (i * i) = 0 Then g = i
        Next
        h = c / g / g
        l = g

        If l <> 1 Then
            stkota1 = cx & "=" & kotaex & "Æ#" & l.ToString & "&" & h.ToString & "&" & "×" & "&" & d.ToString & "&" & "/" & d.ToString & "#"

        End If

        ' For d = 4 or d = 9, the root of the denominator is whole, so the step divides by 2 or 3
        ' and leaves only c under the root.
        If d = 4 Then
            stkota1 = cx & "=" & kotaex & "Æ#&" & c.ToString & "&/2#"

            If l <> 1 Then
                stkota1 = cx & "=" & kotaex & "Æ#" & l.ToString & "&" & h & "&" & "/2#"
            End If

        End If

        If d = 9 Then
            stkota1 = cx & "=" & kotaex & "Æ#&" & c.ToString & "&/3#"

            If l <> 1 Then
                stkota1 = cx & "=" & kotaex & "Æ#" & l.ToString & "&" & h & "&" & "/3#"
            End If

        End If

        ' h = 1 means c is a perfect square l². Only √d stays under a root, and it vanishes
        ' entirely for d = 4 or 9.
        If h = 1 Then
            stkota1 = cx & "=" & kotaex & "Æ#" & l.ToString & "×" & "&" & d.ToString & "&" & "/" & d.ToString & "#"

            If d = 4 Then
                stkota1 = cx & "=" & kotaex & "Æ#" & l.ToString & "/2#"
            End If

            If d = 9 Then
                stkota1 = cx & "=" & kotaex & "Æ#" & l.ToString & "/3#"
            End If




        End If

        stkota2 = kotaes
        stkota3 = ""



    End Sub


    ''' <summary>
    ''' Solves a·x² + b·x + c = 0 with the quadratic formula, using the reduced coefficients aa, bb
    ''' and c. The answer is either two reduced rational roots, one double root, or a radical form.
    ''' </summary>
    Sub Mojis81()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim aa, bb, c, d, e, f, g, h, ii, j, k, l, m As Integer
        Dim cx As String = ""
        Dim ch As String = ""
        Dim fu As String = ""
        Dim ga As String = ""
        Dim hh As String = ""
        Dim kotaex As String = ""
        Dim kotaex1 As String = ""
        Dim kotaex2 As String = ""

        Select Case rnd.Next(0, 3)
            Case 0
                cx = "x"
            Case 1
                cx = "y"
            Case 2
                cx = "a"
        End Select


        Do
            Do
                ' aa is in 1..10, bb is a signed value in 1..29 and c is a signed value in 1..99.
                ' All three are divided by their largest common factor, which the search to 10
                ' finds because it must divide aa.
                aa = rnd.Next(1, 11) 'x2の係数
                bb = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then bb = -1 * bb
                c = rnd.Next(1, 100)
                If rnd.Next(0, 2) < 1 Then c = -1 * c

                g = 1
                For i = 1 To 10
                    If aa Mod i = 0 And bb Mod i = 0 And c Mod i = 0 Then g = i
                Next
                aa = aa / g
                bb = bb / g
                c = c / g

                '平方根の中を計算


                k = bb * bb - 4 * aa * c

            Loop Until k >= 0



            ' The equation text leaves out a coefficient of 1 on the square term and writes signs
            ' explicitly, so a negative term needs no leading "+".
            If aa = 1 Then
                ch = cx & "^"

            Else
                ch = aa.ToString & cx & "^"
            End If

            If bb < -1 Then
                fu = bb.ToString & cx
            ElseIf bb = -1 Then
                fu = "-" & cx
            ElseIf bb = 0 Then
                fu = ""
            ElseIf bb = 1 Then
                fu = "+" & cx
            ElseIf bb > 1 Then
                fu = "+" & bb.ToString & cx
            End If


            If c < 0 Then
                ga = c.ToString
            ElseIf c = 0 Then
                ga = ""
            ElseIf c > 0 Then
                ga = "+" & c.ToString
            End If

            hh = ch & fu & ga & "=0"


            ' The discriminant k = bb² − 4·aa·c is split into j²·ii. k is at most 29² + 4·10·99 =
            ' 4801, and 69² already exceeds that. For k = 0, every i divides 0, so ii and j are
            ' set to 1 and 0 directly.
            g = 1
            For i = 1 To 100
                If k Mod (i * i) = 0 Then g = i
            Next

            ii = k / g / g
            j = g
            If k = 0 Then
                ii = 1
                j = 0
            End If

        Loop Until ii < 100

        ' The roots are (e ± d·√ii)/f with e = −bb, d = j and f = 2·aa, divided by one shared
        ' factor. When d = 0 the factor comes from e and f alone, because 0 is divisible by every
        ' i.
        e = -1 * bb
        d = j
        f = 2 * aa
        g = 1
        For i = 1 To 100
            If e Mod i = 0 And d Mod i = 0 And f Mod i = 0 Then g = i
        Next
        e = e / g
        d = d / g
        f = f / g

        If ii = 1 Then
            ' When ii = 1 the roots (e − d)/f and (e + d)/f are rational and each is reduced on
            ' its own. d is not negative, so the smaller root comes first. Example: x² − 5x + 6 = 0
            ' gives 2 and 3.
            k = e - d
            l = f
            g = 1
            For i = 1 To 100
                If k Mod i = 0 And l Mod i = 0 Then g = i
            Next
            k = k / g
            l = l / g
            If l = 1 Then
                kotaex1 = cx & "=" & k.ToString & "," & " "
            Else

                Select Case k
                    Case < 0
                        kotaex1 = cx & "=-#" & Math.Abs(k).ToString & "/" & l.ToString & "#, "
                    Case = 0
                        kotaex1 = cx & "=0, "
                    Case > 0
                        kotaex1 = cx & "=#" & Math.Abs(k).ToString & "/" & l.ToString & "#, "
                End Select

            End If

            k = e + d
            l = f
            g = 1
            For i = 1 To 100
                If k Mod i = 0 And l Mod i = 0 Then g = i
            Next
            k = k / g
            l = l / g
            If l = 1 Then
                kotaex2 = cx & "=" & k.ToString
            Else

                Select Case k
                    Case < 0
                        kotaex2 = cx & "=-#" & Math.Abs(k).ToString & "/" & l.ToString & "#"
                    Case 0
                        kotaex2 = cx & "=0"
                    Case > 0
                        kotaex2 = cx & "=#" & Math.Abs(k).ToString & "/" & l.ToString & "#"
                End Select

            End If

            kotaex = kotaex1 & kotaex2
            If d = 0 Then kotaex = kotaex2

        Else
            ' Irrational answers. A denominator of 1 drops the fraction form, and a radical
            ' coefficient of 1 drops the number. Example: x² + 2x − 1 gives k = 8, j = 2, ii = 2,
            ' then e = −1, d = 1, f = 1, so the answer is "x=-1Æ&2&".
            If f = 1 Then
                If d = 1 Or d = -1 Then
                    kotaex = cx & "=" & e.ToString & "Æ" & "&" & ii.ToString & "&"
                Else
                    kotaex = cx & "=" & e.ToString & "Æ" & d.ToString & "&" & ii.ToString & "&"
                End If

            Else

                If d = 1 Or d = -1 Then
                    kotaex = cx & "=#" & e.ToString & "Æ√" & Math.Abs(ii).ToString & "/" & f.ToString & "#"

                Else

                    kotaex = cx & "=#" & e.ToString & "Æ" & d.ToString & "√" & Math.Abs(ii).ToString & "/" & f.ToString & "#"
                End If

            End If

        End If
        monst0 = hh
        mkota0 = kotaex
        ' The substitution step uses the reduced coefficients, the same ones shown in the
        ' equation. It prints |bb| for the squared term and wraps a negative c in brackets after
        ' the multiplication sign.
        If c < 0 Then
            stkota0 = cx & "=#" & (-1 * bb).ToString & "Æ" & "&" & Math.Abs(bb).ToString & "^" & "-4" & "×" & aa.ToString & "×" & "(" & c.ToString & ")" & "&" & "/2×" & aa.ToString & "#"
        ElseIf c = 0 Then
            stkota0 = cx & "=#" & (-1 * bb).ToString & "Æ" & Math.Abs(bb).ToString & "/2×" & aa.ToString & "#"
        ElseIf c > 0 Then
            stkota0 = cx & "=#" & (-1 * bb).ToString & "Æ" & "&" & Math.Abs(bb).ToString & "^" & "-4" & "×" & aa.ToString & "×" & c.ToString & "&" & "/2×" & aa.ToString & "#"
        End If

        ' The second step shows the discriminant's value and 2·aa with no simplification. The
        ' reduced answer is then repeated in stkota2.
        stkota1 = cx & "=" & "#" & (-1 * bb).ToString & "Æ" & "&" & (bb * bb - 4 * aa * c).ToString & "&" & "/" & (2 * aa).ToString & "#"

        stkota2 = kotaex
        stkota3 = ""


    End Sub
    ''' <summary>
    ''' Same quadratic-formula routine as Mojis81, but the leading coefficient is fixed at 1. The
    ''' denominator 2·aa is therefore 2 and reduces either to 1 or stays 2.
    ''' </summary>
    Sub Mojis82()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim aa, bb, c, d, e, f, g, h, ii, j, k, l, m As Integer
        Dim cx As String = ""
        Dim ch As String = ""
        Dim fu As String = ""
        Dim ga As String = ""
        Dim hh As String = ""
        Dim kotaex As String = ""
        Dim kotaex1 As String = ""
        Dim kotaex2 As String = ""

        Select Case rnd.Next(0, 3)
            Case 0
                cx = "x"
            Case 1
                cx = "y"
            Case 2
                cx = "a"
        End Select
        Do

            Do
                aa = 1

                bb = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then bb = -1 * bb
                c = rnd.Next(1, 100)
                If rnd.Next(0, 2) < 1 Then c = -1 * c


                ' With aa = 1, the only common factor is 1, so bb and c keep the values drawn.
                g = 1
                For i = 1 To 10
                    If aa Mod i = 0 And bb Mod i = 0 And c Mod i = 0 Then g = i
                Next
                aa = aa / g
                bb = bb / g
                c = c / g

                '平方根の中を計算


                k = bb * bb - 4 * aa * c

            Loop Until k >= 0



            If aa = 1 Then
                ch = cx & "^"

            Else
                ch = aa.ToString & cx & "^"
            End If

            If bb < -1 Then
                fu = bb.ToString & cx
            ElseIf bb = -1 Then
                fu = "-" & cx
            ElseIf bb = 0 Then
                fu = ""
            ElseIf bb = 1 Then
                fu = "+" & cx
            ElseIf bb > 1 Then
                fu = "+" & bb.ToString & cx
            End If


            If c < 0 Then
                ga = c.ToString
            ElseIf c = 0 Then
                ga = ""
            ElseIf c > 0 Then
                ga = "+" & c.ToString
            End If

            hh = ch & fu & ga & "=0"




            g = 1
            For i = 1 To 100
                If k Mod (i * i) = 0 Then g = i
            Next


            ii = k / g / g
            j = g
            If k = 0 Then
                ii = 1
                j = 0
            End If

        Loop Until ii < 100

        e = -1 * bb
        d = j
        ' f starts at 2 and becomes 1 exactly when e and d are both even, which makes the roots e
        ' ± d√ii free of fractions.
        f = 2 * aa
        g = 1
        For i = 1 To 100
            If e Mod i = 0 And d Mod i = 0 And f Mod i = 0 Then g = i
        Next
        e = e / g
        d = d / g
        f = f / g

        ' With f = 1 and ii = 1, the roots are the integers e − d and e + d. A zero discriminant
        ' needs an even bb, so f always reduces to 1 then. The d = 0 single-root case therefore
        ' arises only here.
        If f = 1 Then
            If ii = 1 Then
                kotaex = cx & "=" & (e - d).ToString & "," & " " & cx & "=" & (e + d).ToString
                If d = 0 Then kotaex = cx & "=" & e.ToString

            Else
                If d = 1 Or d = -1 Then
                    kotaex = cx & "=" & e.ToString & "Æ" & "&" & ii.ToString & "&"
                Else
                    kotaex = cx & "=" & e.ToString & "Æ" & d.ToString & "&" & ii.ToString & "&"
                End If

            End If
        Else
            ' f = 2 with a rational discriminant. Each root (e ∓ d)/2 is reduced separately.
            ' Example: x² + 3x − 4 gives e = −3 and d = 5, so the answer is "x=-4, x=1".
            If ii = 1 Then
                k = e - d
                l = f
                g = 1
                ' The denominator l is 2, so any common divisor is at most 2 and a search to 20 is
                ' enough.
                For i = 1 To 20
                    If k Mod i = 0 And l Mod i = 0 Then g = i
                Next
                k = k / g
                l = l / g
                If l = 1 Then
                    kotaex1 = cx & "=" & k & "," & " "
                Else
                    If k < 0 Then
                        kotaex1 = cx & "=-#" & Math.Abs(k).ToString & "/" & l.ToString & "#, "

                    Else
                        kotaex1 = cx & "=#" & Math.Abs(k).ToString & "/" & l.ToString & "#, "

                    End If
                End If

                k = e + d
                l = f
                g = 1
                For i = 1 To 20
                    If k Mod i = 0 And l Mod i = 0 Then g = i
                Next
                k = k / g
                l = l / g
                If l = 1 Then
                    kotaex2 = cx & "=" & k & ""

                Else
                    If k < 0 Then
                        kotaex2 = cx & "=-#" & Math.Abs(k).ToString & "/" & l.ToString & "#"

                    Else
                        kotaex2 = cx & "=#" & Math.Abs(k).ToString & "/" & l.ToString & "#"

                    End If
                End If

                kotaex = kotaex1 & kotaex2
            Else

                ' With f = 2 and ii > 1, the answer stays as a single fraction over 2, and a
                ' radical coefficient of 1 is left out.
                If d = 1 Or d = -1 Then
                    kotaex = cx & "=#" & e.ToString & "Æ√" & Math.Abs(ii).ToString & "/" & f.ToString & "#"

                Else

                    kotaex = cx & "=#" & e.ToString & "Æ" & d.ToString & "√" & Math.Abs(ii).ToString & "/" & f.ToString & "#"
                End If

            End If
        End If
        monst0 = hh
        mkota0 = kotaex

        ' Same substitution and discriminant steps as in Mojis81, shown with aa printed as 1.
        If c < 0 Then
            stkota0 = cx & "=#" & (-1 * bb).ToString & "Æ" & "&" & Math.Abs(bb).ToString & "^" & "-4" & "×" & aa.ToString & "×" & "(" & c.ToString & ")" & "&" & "/2×" & aa.ToString & "#"
        ElseIf c = 0 Then
            stkota0 = cx & "=#" & (-1 * bb).ToString & "Æ" & Math.Abs(bb).ToString & "/2×" & aa.ToString & "#"
        ElseIf c > 0 Then
            stkota0 = cx & "=#" & (-1 * bb).ToString & "Æ" & "&" & Math.Abs(bb).ToString & "^" & "-4" & "×" & aa.ToString & "×" & c.ToString & "&" & "/2×" & aa.ToString & "#"
        End If

        stkota1 = cx & "=" & "#" & (-1 * bb).ToString & "Æ" & "&" & (bb * bb - 4 * aa * c).ToString & "&" & "/" & (2 * aa).ToString & "#"

        stkota2 = kotaex
        stkota3 = ""

    End Sub
End Class
