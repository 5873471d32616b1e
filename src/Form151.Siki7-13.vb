' Generates randomized polynomial multiplication and division drill problems for this form, one
' per Siki method from 7 to 13. Each method calls syoki, sets miti(1) to 2 and mkind0 to 1, and
' puts the instruction text in monst(0). It then picks integer or reduced-fraction factors so that
' every answer has integer coefficients. Output goes to shared members: monst0 receives the
' problem text, stkota0 a term-by-term working line, stkota1 the answer built in mkota0, and
' stkota2 is set to empty text. A random choice picks one of two letter pairs, and coefficients of
' ±1 are printed as a bare sign or left out.
Option Strict Off
Option Explicit On
Partial Public Class Form151
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a fraction × trinomial problem: (rax/rbz)·x multiplies (ray·x + rbx·y + rcy). The
    ''' answer is the expanded product, with an x·x term, an xy term and an x term.
    ''' </summary>
    Public Sub Siki7()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"

        Dim rax, ray, rbx, rbz, rcy As Integer
        Dim rax1, ray1, rbx1, rcy1 As String
        Dim rax2, ray2 As String
        Dim tf32ayb, tf32ayb1, tf32ayb2, tf32ayb3 As String
        ' Every text piece starts empty, so a piece that a Select Case does not set joins the
        ' output as nothing.
        rax2 = ""
        ray2 = ""
        rax1 = ""
        ray1 = ""
        rbx1 = ""
        tf32ayb3 = ""
        tf32ayb2 = ""
        tf32ayb1 = ""
        tf32ayb = ""
        rcy1 = ""

        ' rnd.Next(0, 2) yields 0 or 1, because the upper bound is exclusive as with
        ' System.Random. It chooses the letter pair: rax2 appears in every term, while ray2
        ' appears only in the middle one.
        Select Case rnd.Next(0, 2)
            Case 0
                rax2 = "x"
                ray2 = "y"
            Case 1
                rax2 = "a"
                ray2 = "b"
        End Select

        Dim raa, rab, rac, tf32a, tf32b, tf32m, i As Integer

        ' Picks a fraction rax/rbz with numerator ±1..9 and denominator 2..10 and reduces it to
        ' lowest terms. It retries while the reduced denominator is 1, so the multiplier is never
        ' a whole number.
        Do
            rbz = rnd.Next(2, 11)
            rax = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                rax = -1 * rax
            End If

            ' tf32a and tf32b keep the unreduced pair, so the divisor search reads fixed values
            ' before rax and rbz are overwritten.
            tf32a = rax
            tf32b = rbz
            tf32m = 1
            ' Keeps the largest i up to 10 that divides both numbers; since |rax| is at most 9,
            ' this is their full greatest common divisor. VB Mod gives 0 for a divisor of a
            ' negative number too. Example: rax = -6 and rbz = 8 give tf32m = 2.
            For i = 1 To 10
                If tf32a Mod i = 0 And tf32b Mod i = 0 Then
                    tf32m = i
                End If
            Next
            ' The division is exact, and with Option Strict Off the Double result is stored back
            ' as Integer. Continuing the example, -6/8 becomes -3/4. A draw of 4/2 would become
            ' 2/1, and the loop would draw again.
            rax = tf32a / tf32m
            rbz = tf32b / tf32m

        Loop While rbz = 1


        ' Each bracket coefficient is a nonzero multiple of rbz, so multiplying by rax/rbz cancels
        ' the denominator and leaves rax·raa, rax·rab and rax·rac. The loop repeats until raa, rab
        ' and rac are pairwise different.
        Do
            raa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                raa = -1 * raa
            End If
            ray = raa * rbz
            rab = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                rab = -1 * rab
            End If
            rbx = rab * rbz
            rac = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                rac = -1 * rac
            End If
            rcy = rac * rbz
        Loop Until raa <> rab And rab <> rac And raa <> rac

        '次数の係数１は書かないよね

        Select Case rax
            ' rax1 is the fraction, with # around numerator/denominator. The letter follows it, or
            ' sits in the numerator when |rax| is 1 (for example -#x/4#). tf32ayb is the same
            ' text, wrapped in Í and Ì when negative, for use after × in the working line.
            Case Is < -1
                rax1 = "-#" & Math.Abs(rax).ToString & "/" & rbz.ToString & "#" & rax2
                tf32ayb = "Í" & rax1 & "Ì"
            Case Is = -1
                rax1 = "-#" & rax2 & "/" & rbz.ToString & "#"
                tf32ayb = "Í" & rax1 & "Ì"
            Case Is = 1
                rax1 = "#" & rax2 & "/" & rbz.ToString & "#"
                tf32ayb = rax1
            Case Is > 1
                rax1 = "#" & Math.Abs(rax).ToString & "/" & rbz.ToString & "#" & rax2
                tf32ayb = rax1
        End Select


        ' ray1 leads the bracket, so a positive value gets no plus sign; tf32ayb1 puts a negative
        ' one in parentheses for the working line.
        Select Case ray
            Case Is < -1
                ray1 = ray.ToString & rax2
                tf32ayb1 = "(" & ray1 & ")"
            Case Is = -1
                ray1 = "-" & rax2
                tf32ayb1 = "(" & ray1 & ")"
            Case Is = 1
                ray1 = rax2
                tf32ayb1 = ray1
            Case Is > 1
                ray1 = ray.ToString & rax2
                tf32ayb1 = ray1
        End Select

        ' rbx1 follows another term and so carries an explicit + when positive; tf32ayb2 drops
        ' that sign for use as a standalone factor.
        Select Case rbx
            Case Is < -1
                rbx1 = rbx.ToString & ray2
                tf32ayb2 = "(" & rbx1 & ")"
            Case Is = -1
                rbx1 = "-" & ray2
                tf32ayb2 = "(" & rbx1 & ")"
            Case Is = 1
                rbx1 = "+" & ray2
                tf32ayb2 = ray2
            Case Is > 1
                rbx1 = "+" & rbx.ToString & ray2
                tf32ayb2 = rbx.ToString & ray2
        End Select

        ' The constant term has no letter, so a value of ±1 is printed as a number rather than as
        ' a bare sign.
        Select Case rcy
            Case Is < 0
                rcy1 = rcy.ToString
                tf32ayb3 = "(" & rcy1 & ")"
            Case Is = 0
                rcy1 = ""
                tf32ayb3 = ""
            Case Is > 0
                rcy1 = "+" & rcy.ToString
                tf32ayb3 = rcy.ToString
        End Select

        ' Example: rax = 3, rbz = 4, raa = 2, rab = -1 and rac = 3 give #3/4#x(8x-4y+12).
        monst0 = rax1 & "(" & ray1 & rbx1 & rcy1 & ")"

        ' Builds the answer term by term. The x·x coefficient rax·raa gets ^ after the letter,
        ' then rax·rab goes on xy and rax·rac on x. The example above gives 6x^-3xy+9x.
        Select Case rax * raa
            Case Is < -1
                mkota0 = (rax * raa).ToString & rax2 & "^"
            Case Is = -1
                mkota0 = "-" & rax2 & "^"
            Case Is = 1
                mkota0 = rax2 & "^"
            Case Is > 1
                mkota0 = (rax * raa).ToString & rax2 & "^"
        End Select

        Select Case rax * rab
            Case Is < -1
                mkota0 = mkota0 & (rax * rab).ToString & rax2 & ray2
            Case Is = -1
                mkota0 = mkota0 & "-" & rax2 & ray2
            Case Is = 1
                mkota0 = mkota0 & "+" & rax2 & ray2
            Case Is > 1
                mkota0 = mkota0 & "+" & (rax * rab).ToString & rax2 & ray2
        End Select

        Select Case rax * rac
            Case Is < -1
                mkota0 = mkota0 & (rax * rac).ToString & rax2
            Case Is = -1
                mkota0 = mkota0 & "-" & rax2
            Case Is = 0
                mkota0 = mkota0
            Case Is = 1
                mkota0 = mkota0 & "+" & rax2
            Case Is > 1
                mkota0 = mkota0 & "+" & (rax * rac).ToString & rax2
        End Select

        ' The working line distributes the fraction over each term. The first product uses rax1
        ' unwrapped, and later ones use tf32ayb, so a negative multiplier after + appears inside
        ' its markers.
        stkota0 = rax1 & "×" & tf32ayb1 & "+" & tf32ayb & "×" & tf32ayb2 & "+" & tf32ayb & "×" & tf32ayb3

        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same generation and answer as Siki7, with the factors swapped: the trinomial comes
    ''' first and is multiplied by the fraction, so only the problem and working text differ.
    ''' </summary>
    Public Sub Siki8()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"

        Dim rax, ray, rbx, rbz, rcy As Integer
        Dim rax1, ray1, rbx1, rcy1 As String
        Dim rax2, ray2 As String
        Dim tf32ayb, tf32ayb1, tf32ayb2, tf32ayb3 As String
        rax2 = ""
        ray2 = ""
        rax1 = ""
        ray1 = ""
        rbx1 = ""
        tf32ayb3 = ""
        tf32ayb2 = ""
        tf32ayb1 = ""
        tf32ayb = ""
        rcy1 = ""

        Select Case rnd.Next(0, 2)
            Case 0
                rax2 = "x"
                ray2 = "y"
            Case 1
                rax2 = "a"
                ray2 = "b"
        End Select

        Dim raa, rab, rac, tf32a, tf32b, tf32m, i As Integer

        ' Same reduction and retry as in Siki7, so the reduced denominator rbz is at least 2.
        Do
            rbz = rnd.Next(2, 11)
            rax = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                rax = -1 * rax
            End If

            tf32a = rax
            tf32b = rbz
            tf32m = 1
            For i = 1 To 10
                If tf32a Mod i = 0 And tf32b Mod i = 0 Then
                    tf32m = i
                End If
            Next
            rax = tf32a / tf32m
            rbz = tf32b / tf32m

        Loop While rbz = 1


        ' Same pairwise-distinct draw as Siki7; each bracket coefficient is a multiple of rbz, so
        ' the products are integers.
        Do
            raa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                raa = -1 * raa
            End If
            ray = raa * rbz
            rab = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                rab = -1 * rab
            End If
            rbx = rab * rbz
            rac = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                rac = -1 * rac
            End If
            rcy = rac * rbz
        Loop Until raa <> rab And rab <> rac And raa <> rac

        '次数の係数１は書かないよね

        Select Case rax
            Case Is < -1
                rax1 = "-#" & Math.Abs(rax).ToString & "/" & rbz.ToString & "#" & rax2
                tf32ayb = "Í" & rax1 & "Ì"
            Case Is = -1
                rax1 = "-#" & rax2 & "/" & rbz.ToString & "#"
                tf32ayb = "Í" & rax1 & "Ì"
            Case Is = 1
                rax1 = "#" & rax2 & "/" & rbz.ToString & "#"
                tf32ayb = rax1
            Case Is > 1
                rax1 = "#" & Math.Abs(rax).ToString & "/" & rbz.ToString & "#" & rax2
                tf32ayb = rax1
        End Select


        Select Case ray
            Case Is < -1
                ray1 = ray.ToString & rax2
                tf32ayb1 = "(" & ray1 & ")"
            Case Is = -1
                ray1 = "-" & rax2
                tf32ayb1 = "(" & ray1 & ")"
            Case Is = 1
                ray1 = rax2
                tf32ayb1 = ray1
            Case Is > 1
                ray1 = ray.ToString & rax2
                tf32ayb1 = ray1
        End Select

        Select Case rbx
            Case Is < -1
                rbx1 = rbx.ToString & ray2
                tf32ayb2 = "(" & rbx1 & ")"
            Case Is = -1
                rbx1 = "-" & ray2
                tf32ayb2 = "(" & rbx1 & ")"
            Case Is = 1
                rbx1 = "+" & ray2
                tf32ayb2 = ray2
            Case Is > 1
                rbx1 = "+" & rbx.ToString & ray2
                tf32ayb2 = rbx.ToString & ray2
        End Select

        Select Case rcy
            Case Is < 0
                rcy1 = rcy.ToString
                tf32ayb3 = "(" & rcy1 & ")"
            Case Is = 0
                rcy1 = ""
                tf32ayb3 = ""
            Case Is > 0
                rcy1 = "+" & rcy.ToString
                tf32ayb3 = rcy.ToString
        End Select

        ' Because the fraction now follows ×, a negative multiplier is wrapped in Í and Ì; a
        ' positive one is appended unchanged.
        If rax < 0 Then
            monst0 = "(" & ray1 & rbx1 & rcy1 & ")×Í" & rax1 & "Ì"
        Else
            monst0 = "(" & ray1 & rbx1 & rcy1 & ")×" & rax1
        End If

        Select Case rax * raa
            Case Is < -1
                mkota0 = (rax * raa).ToString & rax2 & "^"
            Case Is = -1
                mkota0 = "-" & rax2 & "^"
            Case Is = 1
                mkota0 = rax2 & "^"
            Case Is > 1
                mkota0 = (rax * raa).ToString & rax2 & "^"
        End Select

        Select Case rax * rab
            Case Is < -1
                mkota0 = mkota0 & (rax * rab).ToString & rax2 & ray2
            Case Is = -1
                mkota0 = mkota0 & "-" & rax2 & ray2
            Case Is = 1
                mkota0 = mkota0 & "+" & rax2 & ray2
            Case Is > 1
                mkota0 = mkota0 & "+" & (rax * rab).ToString & rax2 & ray2
        End Select

        Select Case rax * rac
            Case Is < -1
                mkota0 = mkota0 & (rax * rac).ToString & rax2
            Case Is = -1
                mkota0 = mkota0 & "-" & rax2
            Case Is = 0
                mkota0 = mkota0
            Case Is = 1
                mkota0 = mkota0 & "+" & rax2
            Case Is > 1
                mkota0 = mkota0 & "+" & (rax * rac).ToString & rax2
        End Select

        ' Each signed bracket term is multiplied by the fraction. ray1 has no leading +, while
        ' rbx1 and rcy1 carry their own signs, so no + is inserted between the products.
        stkota0 = ray1 & "×" & tf32ayb & rbx1 & "×" & tf32ayb & rcy1 & "×" & tf32ayb

        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Divides a binomial by a monomial: (a·x^ + b·xy) ÷ c·x, with a = d·c and b = e·c, so the
    ''' quotient d·x + e·y always has integer coefficients.
    ''' </summary>
    Public Sub Siki9()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e As Integer

        Dim x1, y1, z1, x, y, z As String
        x1 = ""
        y1 = ""
        x = ""
        y = ""
        z1 = ""
        z = ""

        Select Case rnd.Next(0, 2)
            Case 0
                x = "x"
                y = "y"

            Case 1
                x = "a"
                y = "b"
        End Select

        ' Draws d and e from ±1..9 until their absolute values differ, so the two quotient
        ' coefficients never share a magnitude.
        Do
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If

        Loop While Math.Abs(d) = Math.Abs(e)


        ' c is drawn once after the loop and may match d or e in size; only d and e must differ.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        ' Example: d = 3, e = -2 and c = -4 give a = -12 and b = 8, the problem (-12x^+8xy)÷(-4x)
        ' and the answer 3x-2y.
        a = d * c
        b = e * c

        Select Case a
            Case Is < -1
                x1 = a.ToString & x & "^"

            Case Is = -1
                x1 = "-" & x & "^"

            Case Is = 1
                x1 = x & "^"

            Case Is > 1
                x1 = a.ToString & x & "^"
        End Select
        Select Case b
            Case Is < -1
                y1 = b.ToString & x & y

            Case Is = -1
                y1 = "-" & x & y

            Case Is = 1
                y1 = "+" & x & y

            Case Is > 1
                y1 = "+" & b.ToString & x & y
        End Select

        ' A negative divisor is put in parentheses because it follows ÷; a divisor of 1 shows only
        ' the letter.
        Select Case c
            Case Is < -1
                z1 = "(" & c.ToString & x & ")"

            Case Is = -1
                z1 = "(-" & x & ")"

            Case Is = 1
                z1 = x

            Case Is > 1
                z1 = c.ToString & x
        End Select

        monst0 = "(" & x1 & y1 & ")÷" & z1

        ' The leading answer term has no + sign; the second term supplies its own sign.
        Select Case d
            Case Is < -1
                mkota0 = d.ToString & x

            Case Is = -1
                mkota0 = "-" & x

            Case Is = 1
                mkota0 = x

            Case Is > 1
                mkota0 = d.ToString & x
        End Select
        Select Case e
            Case Is < -1
                mkota0 = mkota0 & e.ToString & y

            Case Is = -1
                mkota0 = mkota0 & "-" & y

            Case Is = 1
                mkota0 = mkota0 & "+" & y

            Case Is > 1
                mkota0 = mkota0 & "+" & e.ToString & y
        End Select

        ' The working line divides each dividend term separately by the same divisor text z1.
        stkota0 = x1 & "÷" & z1 & y1 & "÷" & z1
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Like Siki9, but the second dividend term has only x, so dividing by c·x leaves a constant:
    ''' (a·yx + b·x) ÷ c·x gives d·y + e. The letter pairs here are x with a or b with a, and y is
    ''' always a.
    ''' </summary>
    Public Sub Siki10()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer

        Dim x1, y1, z1, x, y, z As String
        x1 = ""
        y1 = ""
        x = ""
        y = ""
        z1 = ""
        z = ""

        Select Case rnd.Next(0, 2)
            Case 0
                x = "x"
                y = "a"

            Case 1
                x = "b"
                y = "a"
        End Select

        Do
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If

        Loop While Math.Abs(d) = Math.Abs(e)


        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        ' Example: d = 2, e = -5 and c = 3 give a = 6 and b = -15, the problem (6ax-15x)÷3x and
        ' the answer 2a-5.
        a = d * c
        b = e * c

        Select Case a
            Case Is < -1
                x1 = a.ToString & y & x

            Case Is = -1
                x1 = "-" & y & x

            Case Is = 1
                x1 = y & x

            Case Is > 1
                x1 = a.ToString & y & x
        End Select
        Select Case b
            Case Is < -1
                y1 = b.ToString & x

            Case Is = -1
                y1 = "-" & x

            Case Is = 1
                y1 = "+" & x

            Case Is > 1
                y1 = "+" & b.ToString & x
        End Select

        Select Case c
            Case Is < -1
                z1 = "(" & c.ToString & x & ")"

            Case Is = -1
                z1 = "(-" & x & ")"

            Case Is = 1
                z1 = x

            Case Is > 1
                z1 = c.ToString & x
        End Select

        monst0 = "(" & x1 & y1 & ")÷" & z1

        Select Case d
            Case Is < -1
                mkota0 = d.ToString & y

            Case Is = -1
                mkota0 = "-" & y

            Case Is = 1
                mkota0 = y

            Case Is > 1
                mkota0 = d.ToString & y
        End Select
        ' The constant e is printed as a number even when it is ±1, and positive values get an
        ' explicit +.
        Select Case e
            Case Is < 0
                mkota0 += e.ToString

            Case Is = 0
                mkota0 = mkota0

            Case Is > 0
                mkota0 = mkota0 & "+" & e.ToString
        End Select

        stkota0 = x1 & "÷" & z1 & y1 & "÷" & z1
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Divides a trinomial by a monomial: (a·x^ + b·xy + h·x) ÷ c·x, with a, b and h equal to d, e
    ''' and f times c, giving the quotient d·x + e·y + f.
    ''' </summary>
    Public Sub Siki11()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h As Integer
        Dim r1x, r1y, r1z, rx, ry, rz As String
        r1x = ""
        r1y = ""
        r1z = ""
        rx = ""
        ry = ""
        rz = ""
        Select Case rnd.Next(0, 2)
            Case 0
                rx = "x"
                ry = "y"
            Case 1
                rx = "a"
                ry = "b"
        End Select

        ' Retries until |d|, |e| and |f| are pairwise different.
        Do
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                f = -1 * f
            End If

        Loop Until Math.Abs(d) <> Math.Abs(e) And Math.Abs(d) <> Math.Abs(f) And Math.Abs(f) <> Math.Abs(e)

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        ' Example: d = 2, e = -3, f = 5 and c = -1 give a = -2, b = 3 and h = -5, the problem
        ' (-2x^+3xy-5x)÷(-x) and the answer 2x-3y+5.
        a = d * c
        b = e * c
        h = f * c


        Select Case a
            Case Is < -1
                r1x = a.ToString & rx & "^"
            Case Is = -1
                r1x = "-" & rx & "^"
            Case Is = 1
                r1x = rx & "^"
            Case Is > 1
                r1x = a.ToString & rx & "^"
        End Select
        Select Case b
            Case Is < -1
                r1y = b.ToString & rx & ry
            Case Is = -1
                r1y = "-" & rx & ry
            Case Is = 1
                r1y = "+" & rx & ry
            Case Is > 1
                r1y = "+" & b.ToString & rx & ry
        End Select
        ' rz holds the h·x term of the dividend, not the divisor; the divisor text is r1z.
        Select Case h
            Case Is < -1
                rz = h.ToString & rx
            Case Is = -1
                rz = "-" & rx
            Case Is = 1
                rz = "+" & rx
            Case Is > 1
                rz = "+" & h.ToString & rx
        End Select
        Select Case c
            Case Is < -1
                r1z = "(" & c.ToString & rx & ")"
            Case Is = -1
                r1z = "(-" & rx & ")"
            Case Is = 1
                r1z = rx
            Case Is > 1
                r1z = c.ToString & rx
        End Select


        monst0 = "(" & r1x & r1y & rz & ")÷" & r1z
        Select Case d
            Case Is < -1
                mkota0 = d.ToString & rx
            Case Is = -1
                mkota0 = "-" & rx
            Case Is = 1
                mkota0 = rx
            Case Is > 1
                mkota0 = d.ToString & rx
        End Select
        Select Case e
            Case Is < -1
                mkota0 = mkota0 & e.ToString & ry
            Case Is = -1
                mkota0 = mkota0 & "-" & ry
            Case Is = 1
                mkota0 = mkota0 & "+" & ry
            Case Is > 1
                mkota0 = mkota0 & "+" & e.ToString & ry
        End Select
        ' The constant f is printed as a number even for ±1, with an explicit + when positive.
        Select Case f
            Case Is < 0
                mkota0 += f.ToString

            Case Is = 0
                mkota0 = mkota0

            Case Is > 0
                mkota0 = mkota0 & "+" & f.ToString

        End Select


        ' The working line divides each of the three dividend terms by the same divisor text r1z.
        stkota0 = r1x & "÷" & r1z & r1y & "÷" & r1z & rz & "÷" & r1z
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Divides by a fractional monomial: (ray·x^ + rby·xy) ÷ (rax/raz)·x. Because ray and rby are
    ''' multiples of rax, the quotient raz·raa·x + raz·rab·y has integer coefficients; the working
    ''' line multiplies by the reciprocal.
    ''' </summary>
    Public Sub Siki12()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"
        Dim rax, ray, raz, rby As Integer

        Dim rax1, ray1, rbx1 As String

        rax1 = ""
        ray1 = ""
        rbx1 = ""

        Dim rax2, ray2 As String

        rax2 = ""
        ray2 = ""
        Dim tf32rightdore As String

        tf32rightdore = ""

        Select Case rnd.Next(0, 2)
            Case 0
                rax2 = "x"
                ray2 = "y"
            Case 1
                rax2 = "a"
                ray2 = "b"
        End Select


        Dim raa, rab, h2a, h2b, h2m As Integer
        ' Same reduction as Siki7, except raz is drawn from 1 to 10. A raw 1, or any fraction that
        ' reduces to a whole number, is rejected by the loop condition.
        Do
            rax = rnd.Next(1, 10)
            raz = rnd.Next(1, 11)

            If rnd.Next(0, 2) < 1 Then
                rax = -1 * rax
            End If
            h2a = rax
            h2b = raz
            h2m = 1
            For i = 1 To 10
                If h2a Mod i = 0 And h2b Mod i = 0 Then
                    h2m = i
                End If
            Next
            rax = h2a / h2m
            raz = h2b / h2m
        Loop While raz = 1


        ' ray = raa·rax and rby = rab·rax. Since rax is nonzero, ray equals rby exactly when raa
        ' equals rab, which the loop rejects.
        Do
            raa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                raa = -1 * raa
            End If
            ray = raa * rax

            rab = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                rab = -1 * rab
            End If
            rby = rab * rax
        Loop While ray = rby


        '次数の係数１は書かないよね

        Select Case rax
            ' rax1 is the divisor fraction. tf32rightdore is its reciprocal raz/|rax|, with the
            ' letter after |rax| in the denominator, wrapped in Í and Ì when negative.
            Case Is < -1
                rax1 = "-#" & Math.Abs(rax).ToString & "/" & raz.ToString & "#" & rax2
                tf32rightdore = "Í-#" & raz.ToString & "/" & Math.Abs(rax).ToString & rax2 & "#Ì"

            Case Is = -1
                ' When |rax| is 1, a coin flip chooses between the letter in the numerator (#x/3#)
                ' and the letter after the fraction (#1/3#x); both give the same divisor.
                If rnd.Next(0, 2) < 1 Then
                    rax1 = "-#" & rax2 & "/" & raz.ToString & "#"
                Else
                    rax1 = "-#1/" & raz.ToString & "#" & rax2
                End If
                tf32rightdore = "Í-#" & raz.ToString & "/" & rax2 & "#Ì"
            Case Is = 1
                If rnd.Next(0, 2) < 1 Then
                    rax1 = "#" & rax2 & "/" & raz.ToString & "#"
                Else
                    rax1 = "#1/" & raz.ToString & "#" & rax2
                End If
                tf32rightdore = "#" & raz.ToString & "/" & rax2 & "#"
            Case Is > 1
                rax1 = "#" & Math.Abs(rax).ToString & "/" & raz.ToString & "#" & rax2
                tf32rightdore = "#" & raz.ToString & "/" & Math.Abs(rax).ToString & rax2 & "#"
        End Select

        Select Case ray
            Case Is < -1
                ray1 = ray.ToString & rax2 & "^"
            Case Is = -1
                ray1 = "-" & rax2 & "^"
            Case Is = 1
                ray1 = rax2 & "^"
            Case Is > 1
                ray1 = ray.ToString & rax2 & "^"
        End Select

        Select Case rby
            Case Is < -1
                rbx1 = rby.ToString & rax2 & ray2
            Case Is = -1
                rbx1 = "-" & rax2 & ray2
            Case Is = 1
                rbx1 = "+" & rax2 & ray2
            Case Is > 1
                rbx1 = "+" & rby.ToString & rax2 & ray2
        End Select


        ' A negative divisor follows ÷, so it is wrapped in Í and Ì.
        If rax < 0 Then
            monst0 = "(" & ray1 & rbx1 & ")÷Í" & rax1 & "Ì"
        Else
            monst0 = "(" & ray1 & rbx1 & ")÷" & rax1
        End If

        ' Each quotient coefficient is raz times the random factor, because (raa·rax)·(raz/rax) =
        ' raa·raz. Example: rax = -2, raz = 3, raa = 4 and rab = -1 give ray = -8 and rby = 2, the
        ' problem (-8x^+2xy)÷Í-#2/3#xÌ and the answer 12x-3y.
        Select Case raz * raa
            Case Is < -1
                mkota0 = (raz * raa).ToString & rax2
            Case Is = -1
                mkota0 = "-" & rax2
            Case Is = 1
                mkota0 = rax2
            Case Is > 1
                mkota0 = (raz * raa).ToString & rax2
        End Select

        Select Case raz * rab
            Case Is < -1
                mkota0 = mkota0 & (raz * rab).ToString & ray2
            Case Is = -1
                mkota0 = mkota0 & "-" & ray2
            Case Is = 1
                mkota0 = mkota0 & "+" & ray2
            Case Is > 1
                mkota0 = mkota0 & "+" & (raz * rab).ToString & ray2
        End Select

        ' The working line multiplies each dividend term by the reciprocal text, not by the
        ' divisor.
        stkota0 = ray1 & "×" & tf32rightdore & rbx1 & "×" & tf32rightdore
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds the same construction as Siki12, with three differences: the first dividend term is
    ''' marked with ~ instead of ^, the first answer term carries ^, and a divisor of ±1 always puts
    ''' the letter in the numerator.
    ''' </summary>
    Public Sub Siki13()
        syoki()
        miti(1) = 2
        mkind0 = 1
        monst(0) = "次の計算をしなさい。"
        Dim rax, ray, raz, rby As Integer

        Dim rax1, ray1, rbx1 As String

        rax1 = ""
        ray1 = ""
        rbx1 = ""

        Dim rax2, ray2 As String

        rax2 = ""
        ray2 = ""
        Dim tf32rightdore As String

        tf32rightdore = ""

        Select Case rnd.Next(0, 2)
            Case 0
                rax2 = "x"
                ray2 = "y"
            Case 1
                rax2 = "a"
                ray2 = "b"
        End Select


        Dim raa, rab, h2a, h2b, h2m As Integer
        ' Same reduced-fraction draw and retry as in Siki12.
        Do
            rax = rnd.Next(1, 10)
            raz = rnd.Next(1, 11)

            If rnd.Next(0, 2) < 1 Then
                rax = -1 * rax
            End If
            h2a = rax
            h2b = raz
            h2m = 1
            For i = 1 To 10
                If h2a Mod i = 0 And h2b Mod i = 0 Then
                    h2m = i
                End If
            Next
            rax = h2a / h2m
            raz = h2b / h2m
        Loop While raz = 1


        ' Same draw as Siki12; the loop rejects raa equal to rab, so the two dividend coefficients
        ' differ.
        Do
            raa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                raa = -1 * raa
            End If
            ray = raa * rax

            rab = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                rab = -1 * rab
            End If
            rby = rab * rax
        Loop While ray = rby


        '次数の係数１は書かないよね

        Select Case rax
            Case Is < -1
                rax1 = "-#" & Math.Abs(rax).ToString & "/" & raz.ToString & "#" & rax2
                tf32rightdore = "Í-#" & raz.ToString & "/" & Math.Abs(rax).ToString & rax2 & "#Ì"

            Case Is = -1
                rax1 = "-#" & rax2 & "/" & raz.ToString & "#"
                tf32rightdore = "Í-#" & raz.ToString & "/" & rax2 & "#Ì"
            Case Is = 1
                rax1 = "#" & rax2 & "/" & raz.ToString & "#"
                tf32rightdore = "#" & raz.ToString & "/" & rax2 & "#"
            Case Is > 1
                rax1 = "#" & Math.Abs(rax).ToString & "/" & raz.ToString & "#" & rax2
                tf32rightdore = "#" & raz.ToString & "/" & Math.Abs(rax).ToString & rax2 & "#"
        End Select

        ' The first dividend term ends in ~ here, where Siki12 uses ^.
        Select Case ray
            Case Is < -1
                ray1 = ray.ToString & rax2 & "~"
            Case Is = -1
                ray1 = "-" & rax2 & "~"
            Case Is = 1
                ray1 = rax2 & "~"
            Case Is > 1
                ray1 = ray.ToString & rax2 & "~"
        End Select

        Select Case rby
            Case Is < -1
                rbx1 = rby.ToString & rax2 & ray2
            Case Is = -1
                rbx1 = "-" & rax2 & ray2
            Case Is = 1
                rbx1 = "+" & rax2 & ray2
            Case Is > 1
                rbx1 = "+" & rby.ToString & rax2 & ray2
        End Select


        If rax < 0 Then
            monst0 = "(" & ray1 & rbx1 & ")÷Í" & rax1 & "Ì"
        Else
            monst0 = "(" & ray1 & rbx1 & ")÷" & rax1
        End If

        ' The first quotient term ends in ^ here, unlike in Siki12, while its coefficient is still
        ' raz·raa.
        Select Case raz * raa
            Case Is < -1
                mkota0 = (raz * raa).ToString & rax2 & "^"
            Case Is = -1
                mkota0 = "-" & rax2 & "^"
            Case Is = 1
                mkota0 = rax2 & "^"
            Case Is > 1
                mkota0 = (raz * raa).ToString & rax2 & "^"
        End Select

        Select Case raz * rab
            Case Is < -1
                mkota0 = mkota0 & (raz * rab).ToString & ray2
            Case Is = -1
                mkota0 = mkota0 & "-" & ray2
            Case Is = 1
                mkota0 = mkota0 & "+" & ray2
            Case Is > 1
                mkota0 = mkota0 & "+" & (raz * rab).ToString & ray2
        End Select

        ' As in Siki12, each dividend term is multiplied by the reciprocal text tf32rightdore.
        stkota0 = ray1 & "×" & tf32rightdore & rbx1 & "×" & tf32rightdore
        stkota1 = mkota0
        stkota2 = ""
    End Sub
End Class
