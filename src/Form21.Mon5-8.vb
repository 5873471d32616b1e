' Builds four kinds of ten-question algebra worksheets: a three-term polynomial divided by a
' fractional monomial, an expanded product divided by a binomial, a binomial times a binomial to
' expand, and a binomial times a trinomial to expand. Each Mon method calls syoki and clears the
' area drawn through g. Then, for k = 1 to 10, it draws random coefficients and fills monst(k)
' with the question, mkota(k) with the answer and stkota at offsets of k with working-step
' strings. Finally it draws the heading and ten rows with Gyou2 and shows img in PictureBox1. The
' strings carry marker characters (#, ^, ~, Í, Ì) that are passed to Gyou2 as they are, so new
' terms must use the same markers.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ten questions of the form (a·v^ + b·vw + c·v) ÷ (i/j)·v, where v and w are x and y or a and
    ''' b. Dividing by the fraction means multiplying by j/i, so the answer is (a·j/i)v + (b·j/i)w +
    ''' c·j/i, with each coefficient reduced separately.
    ''' </summary>
    Public Sub Mon5()
        Dim i, j, k As Integer
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, p, q As Integer
        Dim sentence2, sentence3 As String
        Dim a1k, a2k, a3k, a4k, a7k As String
        k = 1
        Do
            sentence2 = ""
            sentence3 = ""
            a1k = ""
            a2k = ""
            a3k = ""
            a4k = ""
            a7k = ""
            ' Picks the variable pair used for the whole question. The first variable appears in
            ' every dividend term and in the divisor; the second appears only in the middle term.
            Select Case rnd.Next(0, 2)
                Case 0
                    sentence2 = "x"
                    sentence3 = "y"
                Case 1
                    sentence2 = "a"
                    sentence3 = "b"
            End Select


            ' Chooses the divisor coefficient i/j as a reduced fraction: i is ±1..9 and j is
            ' 1..10, both divided by their largest common divisor. The draw repeats while the
            ' reduced denominator is 1, so the divisor is never a whole number. Example: i=-4, j=6
            ' gives x=2, so i=-2 and j=3. i=3, j=3 reduces to j=1 and is redrawn.
            Do
                i = rnd.Next(1, 10)
                j = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    i = -1 * i
                End If
                p = i : q = j

                Dim x As Integer = 1
                For z As Integer = 1 To 10
                    ' VB's Mod takes the sign of the dividend, so a negative p still gives 0 for
                    ' its divisors. The last z that divides both values is kept, which makes it
                    ' the largest common divisor up to 10.
                    If p Mod z = 0 And q Mod z = 0 Then
                        x = z
                    End If
                Next
                ' The division is floating point and is converted back to Integer. The result is
                ' exact because x divides both p and q.
                i = p / x
                j = q / x
            Loop While j = 1


            ' Draws three nonzero dividend coefficients and repeats until their absolute values
            ' all differ.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
            Loop While Math.Abs(a) = Math.Abs(b) Or Math.Abs(a) = Math.Abs(c) Or Math.Abs(c) = Math.Abs(b)

            ' a3k is the divisor as it appears in the question. a2k is its reciprocal (j over i
            ' and the variable), used in the working step. For i = ±1, the divisor is written at
            ' random either as the variable over j or as 1/j followed by the variable. Negative
            ' values start with "-", and a negative a2k is also wrapped in Í...Ì.
            Select Case i
                Case Is < -1
                    a3k = "-#" & Math.Abs(i).ToString & "/" & j.ToString & "#" & sentence2
                    a2k = "Í-#" & j.ToString & "/" & Math.Abs(i).ToString & sentence2 & "#Ì"
                Case -1
                    If rnd.Next(0, 2) < 1 Then
                        a3k = "-#" & sentence2 & "/" & j.ToString & "#"
                    Else
                        a3k = "-#1/" & j.ToString & "#" & sentence2
                    End If
                    a2k = "Í-#" & j.ToString & "/" & sentence2 & "#Ì"
                Case 1
                    If rnd.Next(0, 2) < 1 Then
                        a3k = "#" & sentence2 & "/" & j.ToString & "#"
                    Else
                        a3k = "#1/" & j.ToString & "#" & sentence2
                    End If
                    a2k = "#" & j.ToString & "/" & sentence2 & "#"
                Case Is > 1
                    a3k = "#" & Math.Abs(i).ToString & "/" & j.ToString & "#" & sentence2
                    a2k = "#" & j.ToString & "/" & Math.Abs(i).ToString & sentence2 & "#"
            End Select


            ' This is the first term inside the parentheses, so a positive value gets no "+". A
            ' coefficient of ±1 is written as the bare variable or "-" and the variable.
            Select Case a
                Case Is < -1
                    a1k = a.ToString & sentence2 & "^"
                Case -1
                    a1k = "-" & sentence2 & "^"
                Case 1
                    a1k = sentence2 & "^"
                Case Is > 1
                    a1k = a.ToString & sentence2 & "^"
            End Select


            ' The middle and last dividend terms always carry an explicit sign because they follow
            ' another term.
            Select Case b
                Case Is < -1
                    a4k = b.ToString & sentence2 & sentence3
                Case -1
                    a4k = "-" & sentence2 & sentence3
                Case 1
                    a4k = "+" & sentence2 & sentence3
                Case Is > 1
                    a4k = "+" & b.ToString & sentence2 & sentence3
            End Select


            Select Case c
                Case Is < -1
                    a7k = c.ToString & sentence2
                Case -1
                    a7k = "-" & sentence2
                Case 1
                    a7k = "+" & sentence2
                Case Is > 1
                    a7k = "+" & c.ToString & sentence2
            End Select


            ' A negative divisor is wrapped in Í...Ì after the ÷ sign; a positive divisor is
            ' appended as it is.
            If i < 0 Then
                monst(k) = "(" & a1k & a4k & a7k & ")÷Í" & a3k & "Ì"
            Else
                monst(k) = "(" & a1k & a4k & a7k & ")÷" & a3k
            End If

            ' a*j/i
            p = a * j : q = i
            ' Moves the sign to the numerator so the denominator is positive before reducing.
            ' Example: a=4, j=3, i=-2 gives p=12 and q=-2, then p=-12 and q=2, which reduces by 2
            ' to -6/1 and is written "-6" followed by the first variable.
            If q < 0 Then
                p = -1 * p : q = -1 * q
            End If
            Dim xxx As Integer = 1
            ' Searching for common divisors up to 10 is enough here, because q equals |i|, which
            ' is at most 9.
            For z As Integer = 1 To 10
                If p Mod z = 0 And q Mod z = 0 Then
                    xxx = z
                End If
            Next
            p = p / xxx
            q = q / xxx

            ' A denominator of 1 gives an integer coefficient, and ±1 lose the digit. Otherwise
            ' the coefficient is written as #p/q# before the variable. This is the first answer
            ' term, so a positive value gets no "+".
            If q = 1 Then
                Select Case p
                    Case Is < -1
                        mkota(k) = p.ToString & sentence2
                    Case -1
                        mkota(k) = "-" & sentence2
                    Case 1
                        mkota(k) = sentence2
                    Case Is > 1
                        mkota(k) = p.ToString & sentence2
                End Select

            Else
                If p = 0 Then
                    mkota(k) = ""
                Else
                    If p < 0 Then
                        mkota(k) = "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#" & sentence2
                    Else
                        mkota(k) = "#" & Math.Abs(p).ToString & "/" & q.ToString & "#" & sentence2
                    End If

                End If
            End If

            ' b*j/i
            p = b * j : q = i

            ' Same sign move and reduction as the first term, applied to b·j/i. The result takes
            ' the second variable and is appended with an explicit "+" or "-".
            If q < 0 Then
                p = -1 * p : q = -1 * q
            End If
            xxx = 1
            For z As Integer = 1 To 10
                If p Mod z = 0 And q Mod z = 0 Then
                    xxx = z
                End If
            Next
            p = p / xxx
            q = q / xxx

            If q = 1 Then
                Select Case p
                    Case Is < -1
                        mkota(k) = mkota(k) & p.ToString & sentence3
                    Case -1
                        mkota(k) = mkota(k) & "-" & sentence3
                    Case 1
                        mkota(k) = mkota(k) & "+" & sentence3
                    Case Is > 1
                        mkota(k) = mkota(k) & "+" & p.ToString & sentence3
                End Select

            Else
                If p = 0 Then
                    mkota(k) = mkota(k) & ""
                Else
                    If p < 0 Then
                        mkota(k) = mkota(k) & "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#" & sentence3
                    Else
                        mkota(k) = mkota(k) & "+#" & Math.Abs(p).ToString & "/" & q.ToString & "#" & sentence3
                    End If

                End If
            End If

            ' c*j/i
            p = c * j : q = i

            ' Dividing c·v by the divisor leaves the constant c·j/i, so no variable follows it. A
            ' zero result would add nothing.
            If q < 0 Then
                p = -1 * p : q = -1 * q
            End If
            xxx = 1
            For z As Integer = 1 To 10
                If p Mod z = 0 And q Mod z = 0 Then
                    xxx = z
                End If
            Next
            p = p / xxx
            q = q / xxx

            If q = 1 Then
                Select Case p
                    Case Is < 0
                        mkota(k) = mkota(k) & p.ToString
                    Case 0
                        mkota(k) = mkota(k)
                    Case Is > 0
                        mkota(k) = mkota(k) & "+" & p.ToString
                End Select

            Else
                If p = 0 Then
                    mkota(k) = mkota(k) & ""
                Else
                    If p < 0 Then
                        mkota(k) = mkota(k) & "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
                    Else
                        mkota(k) = mkota(k) & "+#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
                    End If

                End If
            End If
            ' Working step: each dividend term is followed by "×" and the reciprocal a2k, which
            ' turns the division into multiplication. Slot k+10 repeats the answer and slot k+20
            ' is cleared.
            stkota(k) = a1k & "×" & a2k & a4k & "×" & a2k & a7k & "×" & a2k
            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""


            k = k + 1
        Loop While k <= 10

        ' Draws the heading at the origin, then one row per question every 55 units starting at
        ' y=55. The heading uses 15 as the last argument and the rows use 30.
        Call Gyou2(0, 0, monst(0), 15)
        For k = 1 To 10
            ' When RadioButton5 is checked, the answer follows "=" on the same row; otherwise only
            ' the numbered question is drawn.
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 30)
            Else
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Builds (expanded product) ÷ (v + p), where the quotient v^ + i·v + j is the answer. It also
    ''' stores the lines of a long-division layout in stkota at offsets 40 to 80.
    ''' </summary>
    Public Sub Mon6()
        Dim i, j, k As Integer
        syoki()
        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim p As Integer
        Dim sentence3 As String
        Dim a1k, a2k, a3k, a4k, a5k, a11k As String
        k = 1
        Do
            sentence3 = ""
            a1k = ""
            a2k = ""
            a3k = ""
            a4k = ""
            a5k = ""
            a11k = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    sentence3 = "x"
                Case 1
                    sentence3 = "a"
            End Select

            ' i and j range over -10..9 and can be 0. p is ±1..9 and is never 0, so the divisor
            ' always has a constant term.
            i = rnd.Next(0, 20) - 10 : j = rnd.Next(0, 20) - 10 : p = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                p = -1 * p
            End If

            Select Case p
                Case Is < 0
                    a5k = p.ToString
                Case 0
                    a5k = ""
                Case Is > 0
                    a5k = "+" & p.ToString
            End Select

            ' The divisor string keeps its parentheses. a5k is reused at slot k+40 after the bare
            ' variable.
            a2k = "(" & sentence3 & a5k & ")"

            ' i and j become the second and third answer terms, so both carry an explicit sign. A
            ' zero coefficient drops the term entirely.
            Select Case i
                Case Is < -1
                    a1k = i.ToString & sentence3
                Case -1
                    a1k = "-" & sentence3
                Case 0
                    a1k = ""
                Case 1
                    a1k = "+" & sentence3
                Case > 1
                    a1k = "+" & i.ToString & sentence3
            End Select

            Select Case j
                Case Is < 0
                    a4k = j.ToString
                Case 0
                    a4k = ""
                Case > 0
                    a4k = "+" & j.ToString
            End Select
            mkota(k) = sentence3 & "^" & a1k & a4k

            ' The dividend coefficients come from multiplying (v + p)(v^ + i·v + j): 1, then i+p,
            ' then j+p·i, then p·j. Any coefficient that comes out 0 is left out. Example: i=2,
            ' j=-3, p=1 gives 3, -1 and -3, so the question is (x~+3x^-x-3)÷(x+1) and the answer
            ' is x^+2x-3.
            a11k = sentence3 & "~"
            Select Case i + p
                Case < -1
                    a11k = a11k & (i + p).ToString & sentence3 & "^"
                Case -1
                    a11k = a11k & "-" & sentence3 & "^"
                Case 0
                    a11k = a11k
                Case 1
                    a11k = a11k & "+" & sentence3 & "^"
                Case Is > 1
                    a11k = a11k & "+" & (i + p).ToString & sentence3 & "^"
            End Select

            Select Case j + p * i
                Case < -1
                    a11k = a11k & (j + i * p).ToString & sentence3
                Case -1
                    a11k = a11k & "-" & sentence3
                Case 0
                    a11k = a11k
                Case 1
                    a11k = a11k & "+" & sentence3
                Case Is > 1
                    a11k = a11k & "+" & (j + i * p).ToString & sentence3
            End Select

            Select Case p * j
                Case <0
                    a11k = a11k & (p * j).ToString
                Case 0
                    a11k = a11k
                Case >0
                    a11k = a11k & "+" & (p * j).ToString
            End Select

            ' Slot k+40 holds the divisor's tail, ")" and the dividend together, for the division
            ' layout. Slots k+10 and k+20 are cleared.
            monst(k) = "(" & a11k & ")÷" & a2k
            stkota(k) = mkota(k)
            stkota(k + 10) = ""
            stkota(k + 20) = ""
            stkota(k + 40) = sentence3 & a5k & ")" & a11k

            ' First partial product: the leading quotient term times the divisor, v~ + p·v^. p is
            ' never 0, so this Select has no zero case.
            Select Case p
                Case < -1
                    stkota(k + 50) = sentence3 & "~" & p.ToString & sentence3 & "^"
                Case -1
                    stkota(k + 50) = sentence3 & "~-" & sentence3 & "^"
                Case 1
                    stkota(k + 50) = sentence3 & "~+" & sentence3 & "^"
                Case > 1
                    stkota(k + 50) = sentence3 & "~+" & p.ToString & sentence3 & "^"
            End Select


            ' Slot k+60 is the remainder after subtracting the first product: i·v^ + (j+p·i)·v +
            ' p·j. Here a zero term is written as three spaces instead of being dropped.
            a1k = ""
            Select Case i
                Case Is < -1
                    a1k = i.ToString & sentence3 & "^"
                Case -1
                    a1k = "-" & sentence3 & "^"
                Case 0
                    a1k = "   "
                Case 1
                    a1k = sentence3 & "^"
                Case > 1
                    a1k = i.ToString & sentence3 & "^"
            End Select

            ' Slot k+70 is the second partial product, i·v times the divisor: i·v^ + p·i·v. It is
            ' built on a copy of the i·v^ text before a1k is extended.
            a2k = ""
            Select Case p * i
                Case Is < -1
                    a2k = a1k & (p * i).ToString & sentence3
                Case -1
                    a2k = a1k & "-" & sentence3
                Case 0
                    a2k = a1k & "   "
                Case 1
                    a2k = a1k & "+" & sentence3
                Case Is > 1
                    a2k = a1k & "+" & (p * i).ToString & sentence3
            End Select
            stkota(k + 70) = a2k

            ' Extends the i·v^ text with the remaining terms to finish the remainder line for slot
            ' k+60. This step must come after slot k+70 has taken its copy.
            Select Case j + p * i
                Case Is < -1
                    a1k = a1k & (j + i * p).ToString & sentence3
                Case -1
                    a1k = a1k & "-" & sentence3
                Case 0
                    a1k = a1k & "   "
                Case 1
                    a1k = a1k & "+" & sentence3
                Case > 1
                    a1k = a1k & "+" & (j + i * p).ToString & sentence3
            End Select

            Select Case p * j
                Case < 0
                    a1k = a1k & (p * j).ToString
                Case 0
                    a1k = a1k
                Case > 0
                    a1k = a1k & "+" & (p * j).ToString
            End Select
            stkota(k + 60) = a1k

            ' Slot k+80 is j·v + p·j. It is both the last remainder and the third partial product,
            ' so the division ends with nothing left over.
            Select Case j
                Case Is < -1
                    a2k = j.ToString & sentence3
                Case -1
                    a2k = "-" & sentence3
                Case 0
                    a2k = "   "
                Case 1
                    a2k = sentence3
                Case > 1
                    a2k = j.ToString & sentence3
            End Select

            Select Case p * j
                Case < 0
                    a2k = a2k & (p * j).ToString
                Case 0
                    a2k = a2k
                Case > 0
                    a2k = a2k & "+" & (p * j).ToString
            End Select
            stkota(k + 80) = a2k


            k = k + 1
        Loop While k <= 10

        Call Gyou2(0, 0, monst(0), 15)
        For k = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 30)
            Else
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k), 30)
            End If
        Next

        PictureBox1.Image = img


    End Sub
    ''' <summary>
    ''' Ten questions expanding (a·v + d)(b·w + e). The answer is ab·vw + ae·v + bd·w + de, and the
    ''' second factor is distributed in slot k as the working step.
    ''' </summary>
    Public Sub Mon7()
        Dim k As Integer
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e As Integer
        Dim a1k, a2k, a3k, a4k, a5k, a6k, a7k As String
        k = 1
        Do
            a1k = ""
            a2k = ""
            a3k = ""
            a4k = ""
            a5k = ""
            a6k = ""
            a7k = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    a3k = "x"
                    a4k = "y"
                Case 1
                    a3k = "a"
                    a4k = "b"
            End Select

            ' a and b are drawn as positive only; d and e get a random sign.
            a = rnd.Next(1, 10) : b = rnd.Next(1, 10)
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If

            Select Case a
                Case Is < -1
                    a1k = a.ToString & a3k
                Case -1
                    a1k = "-" & a3k
                Case 1
                    a1k = a3k
                Case Is > 1
                    a1k = a.ToString & a3k
            End Select

            Select Case b
                Case Is < -1
                    a2k = b.ToString & a4k
                Case -1
                    a2k = "-" & a4k
                Case 1
                    a2k = a4k
                Case Is > 1
                    a2k = b.ToString & a4k
            End Select

            Select Case d
                Case Is < 0
                    a5k = d.ToString
                Case 0
                    a5k = ""
                Case Is > 0
                    a5k = "+" & d.ToString
            End Select

            Select Case e
                Case Is < 0
                    a6k = e.ToString
                Case 0
                    a6k = ""
                Case Is > 0
                    a6k = "+" & e.ToString
            End Select

            monst(k) = "(" & a1k & a5k & ")(" & a2k & a6k & ")"


            ' The terms are appended in the order vw, v, w, constant. Every product is nonzero, so
            ' no term disappears. Example: a=2, d=-3, b=1, e=4 gives the question (2x-3)(y+4) and
            ' the answer 2xy+8x-3y-12.
            c = a * b
            Select Case c
                Case Is < -1
                    a7k = c.ToString & a3k & a4k
                Case -1
                    a7k = "-" & a3k & a4k
                Case 0
                    a7k = ""
                Case 1
                    a7k = a3k & a4k
                Case Is > 1
                    a7k = c.ToString & a3k & a4k
            End Select

            c = a * e
            Select Case c
                Case Is < -1
                    a7k = a7k & c.ToString & a3k
                Case -1
                    a7k = a7k & "-" & a3k
                Case 0
                    a7k = a7k & ""
                Case 1
                    a7k = a7k & "+" & a3k
                Case Is > 1
                    a7k = a7k & "+" & c.ToString & a3k
            End Select

            c = b * d
            Select Case c
                Case Is < -1
                    a7k = a7k & c.ToString & a4k
                Case -1
                    a7k = a7k & "-" & a4k
                Case 0
                    a7k = a7k & ""
                Case 1
                    a7k = a7k & "+" & a4k
                Case Is > 1
                    a7k = a7k & "+" & c.ToString & a4k
            End Select

            c = d * e
            Select Case c
                Case Is < 0
                    a7k = a7k & c.ToString
                Case 0
                    a7k = a7k
                Case Is > 0
                    a7k = a7k & "+" & c.ToString
            End Select
            mkota(k) = a7k
            ' The working step multiplies each term of the first factor by the whole second
            ' factor. When d is ±1 the digit is dropped, so the step reads "+(...)" or "-(...)".
            ' With the example above it is 2x(y+4)-3(y+4).
            stkota(k) = a1k & "(" & a2k & a6k & ")" & a5k & "(" & a2k & a6k & ")"
            If a5k = "+1" Then
                stkota(k) = a1k & "(" & a2k & a6k & ")+(" & a2k & a6k & ")"
            End If
            If a5k = "-1" Then
                stkota(k) = a1k & "(" & a2k & a6k & ")-(" & a2k & a6k & ")"
            End If
            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""

            k = k + 1
        Loop While k <= 10

        Call Gyou2(0, 0, monst(0), 15)
        For k = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 30)
            Else
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Ten questions expanding (c·v + b)(e·v + d·w + a), with c in 1..9 and b, d, a and e in ±1..9.
    ''' The answer is ce·v^ + cd·vw + (ca+eb)·v + db·w + ba.
    ''' </summary>
    Sub Mon8()

        Dim k As Integer
        syoki()

        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim a1k, a2k, a3k, a4k, a5k, a6k, a7k, a8k As String
        k = 1
        Do
            a1k = ""
            a2k = ""
            a3k = ""
            a4k = ""
            a5k = ""
            a6k = ""
            a7k = ""
            a8k = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    a4k = "x"
                    a5k = "y"
                Case 1
                    a4k = "a"
                    a5k = "b"
            End Select

            c = rnd.Next(1, 10)
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If

            Select Case c
                Case Is < -1
                    a1k = c.ToString & a4k
                Case -1
                    a1k = "-" & a4k
                Case 1
                    a1k = a4k
                Case Is > 1
                    a1k = c.ToString & a4k
            End Select

            Select Case d
                Case Is < -1
                    a2k = d.ToString & a5k
                Case -1
                    a2k = "-" & a5k
                Case 1
                    a2k = "+" & a5k
                Case Is > 1
                    a2k = "+" & d.ToString & a5k
            End Select

            Select Case b
                Case Is < 0
                    a6k = b.ToString
                Case 0
                    a6k = ""
                Case Is > 0
                    a6k = "+" & b.ToString
            End Select

            Select Case a
                Case Is < 0
                    a7k = a.ToString
                Case 0
                    a7k = ""
                Case Is > 0
                    a7k = "+" & a.ToString
            End Select

            Select Case e
                Case Is < -1
                    a8k = e.ToString & a4k
                Case -1
                    a8k = "-" & a4k
                Case 1
                    a8k = a4k
                Case Is > 1
                    a8k = e.ToString & a4k
            End Select

            ' The two factors are shown in random order. The working step always distributes the
            ' binomial's terms c·v and b over the trinomial, and a b of ±1 is written as a bare
            ' sign.
            If rnd.Next(0, 2) < 1 Then
                monst(k) = "(" & a1k & a6k & ")(" & a8k & a2k & a7k & ")"
                stkota(k) = a1k & "(" & a8k & a2k & a7k & ")" & a6k & "(" & a8k & a2k & a7k & ")"
                If a6k = "+1" Then
                    stkota(k) = a1k & "(" & a8k & a2k & a7k & ")+(" & a8k & a2k & a7k & ")"
                End If
                If a6k = "-1" Then
                    stkota(k) = a1k & "(" & a8k & a2k & a7k & ")-(" & a8k & a2k & a7k & ")"
                End If
            Else
                monst(k) = "(" & a8k & a2k & a7k & ")(" & a1k & a6k & ")"
                stkota(k) = a1k & "(" & a8k & a2k & a7k & ")" & a6k & "(" & a8k & a2k & a7k & ")"
                If a6k = "+1" Then
                    stkota(k) = a1k & "(" & a8k & a2k & a7k & ")+(" & a8k & a2k & a7k & ")"
                End If
                If a6k = "-1" Then
                    stkota(k) = a1k & "(" & a8k & a2k & a7k & ")-(" & a8k & a2k & a7k & ")"
                End If
            End If

            ' From here a8k is reused to collect the answer, so the question and stkota(k) have to
            ' be built before this point. The leading product c·e can be negative but is never 0.
            f = c * e
            Select Case f
                Case Is < -1
                    a8k = f.ToString & a4k & "^"
                Case -1
                    a8k = "-" & a4k & "^"
                Case 0
                    a8k = ""
                Case 1
                    a8k = a4k & "^"
                Case Is > 1
                    a8k = f.ToString & a4k & "^"
            End Select

            f = c * d
            Select Case f
                Case Is < -1
                    a8k = a8k & f.ToString & a4k & a5k
                Case -1
                    a8k = a8k & "-" & a4k & a5k
                Case 0
                    a8k = a8k
                Case 1
                    a8k = a8k & "+" & a4k & a5k
                Case Is > 1
                    a8k = a8k & "+" & f.ToString & a4k & a5k
            End Select

            ' The v terms combine c·a from the first factor and e·b from the second, and they can
            ' cancel. Example: c=3, a=2, e=6, b=-1 gives 6-6=0, and the v term is omitted.
            f = c * a + e * b
            Select Case f
                Case Is < -1
                    a8k = a8k & f.ToString & a4k
                Case -1
                    a8k = a8k & "-" & a4k
                Case 0
                    a8k = a8k & ""
                Case 1
                    a8k = a8k & "+" & a4k
                Case Is > 1
                    a8k = a8k & "+" & f.ToString & a4k
            End Select

            f = d * b
            Select Case f
                Case Is < -1
                    a8k = a8k & f.ToString & a5k
                Case -1
                    a8k = a8k & "-" & a5k
                Case 0
                    a8k = a8k & ""
                Case 1
                    a8k = a8k & "+" & a5k
                Case Is > 1
                    a8k = a8k & "+" & f.ToString & a5k
            End Select


            ' The constant term b·a is always nonzero and is appended with an explicit sign.
            f = b * a
            Select Case f
                Case Is < 0
                    a8k = a8k & f.ToString
                Case 0
                    a8k = a8k
                Case Is > 0
                    a8k = a8k & "+" & f.ToString
            End Select
            mkota(k) = a8k

            ' Slot k+10 repeats the answer for the working display and slot k+20 is cleared, as in
            ' the other question types.
            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""

            k = k + 1
        Loop While k <= 10

        Call Gyou2(0, 0, monst(0), 15)
        For k = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k) & "=" & mkota(k), 30)
            Else
                Call Gyou2(0, 55 * (k - 1) + 55, "(" & k.ToString & ") " & monst(k), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub
End Class
