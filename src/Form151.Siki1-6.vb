' Generates random practice problems that multiply a monomial or a reduced fraction by a two- or
' three-term polynomial, and holds a helper that writes an integer's prime factorization in a
' compact text notation. Each of the six generators first calls syoki to blank the step strings.
' It then draws its numbers from the shared rnd and writes the problem into monst0, the expanded
' answer into mkota0 and stkota1, and the term-by-term distributed product into stkota0. The
' public fields are the only output, so a caller must read them after a generator returns and
' before the next call overwrites them. In both the factorization and the answers, a trailing ^
' after a base marks a square and × joins factors.
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Shared by every generator: Next(1, 10) yields 1 to 9 (the upper bound is exclusive), and
    ''' Next(0, 2) yields 0 or 1, which the code uses as a coin flip for signs and for the choice of
    ''' letters.
    ''' </summary>
    Dim rnd As New Random()

    ''' <summary>
    ''' Divides out, in turn, each of the primes 2 to 109 as often as it divides, records the power,
    ''' and then writes the powers in the ^ / ~ / ¡ notation joined by ×. For example, 360 gives
    ''' "2~×3^×5", and 1 gives an empty string. Whatever remains of num after the prime 109 is not
    ''' written into the result.
    ''' </summary>
    Function Soinsubunkai(ByVal num As Integer) As String
        '素因数分解して返す関数
        Dim i, j, k As Integer
        ' Indices 0 and 1 are left unused, so prime(2) through prime(30) hold the 29 primes in
        ' ascending order and exponent(i) holds the power found for prime(i).
        Dim prime(30) As Long
        Dim exponent(30) As Integer
        prime(2) = 2
        prime(3) = 3
        prime(4) = 5
        prime(5) = 7
        prime(6) = 11
        prime(7) = 13
        prime(8) = 17
        prime(9) = 19
        prime(10) = 23
        prime(11) = 29
        prime(12) = 31
        prime(13) = 37
        prime(14) = 41
        prime(15) = 43
        prime(16) = 47
        prime(17) = 53
        prime(18) = 59
        prime(19) = 61
        prime(20) = 67
        prime(21) = 71
        prime(22) = 73
        prime(23) = 79
        prime(24) = 83
        prime(25) = 89
        prime(26) = 97
        prime(27) = 101
        prime(28) = 103
        prime(29) = 107
        prime(30) = 109
        For i = 2 To 30
            exponent(i) = 0
        Next i
        Dim count2 As Integer
        Dim l As Integer
        Dim exponent2 As Integer
        count2 = 0
        For i = 2 To 30

            ' Caps how many powers of each prime are tested, e.g. 2 up to 2^20 = 1048576 and 7 up
            ' to 7^8. Index 26 (the prime 97) is matched by Case 12 To 26 first, because the first
            ' matching case wins, so only indices 27 to 30 get 3.
            Select Case i
                Case 2 'prime(i)=2
                    exponent2 = 20
                Case 3 'prime(i) = 3
                    exponent2 = 13
                Case 4 'prime(i) = 5
                    exponent2 = 9
                Case 5 'prime(i) = 7
                    exponent2 = 8
                Case 6 To 11
                    exponent2 = 6
                Case 12 To 26
                    exponent2 = 4
                Case 26 To 30
                    exponent2 = 3
            End Select

            count2 = 0
            ' ^ binds tighter than Mod, so this tests num Mod (prime^j) in Double arithmetic. If
            ' p^j divides num, every lower power does too, so the last j that passes is the full
            ' multiplicity. For 360 and the prime 2, j = 1, 2 and 3 pass and 16 leaves 8, so
            ' count2 = 3.
            For j = 1 To exponent2
                If (num Mod prime(i) ^ j = 0) Then
                    count2 = j
                End If
            Next j
            If (count2 = 0) Then
                l = num
                exponent(i) = 0
            Else '割り切れるとき
                ' The division is done in Double and converted back to Integer; it is exact
                ' because p^count2 divides num. Replacing num with the cofactor (360 becomes 45)
                ' makes the later primes test only what is left.
                l = num / prime(i) ^ count2
                exponent(i) = count2
            End If
            num = l
        Next i

        Dim list As String
        list = ""
        ' The first factor written gets no leading ×, and every later one is prefixed with ×.
        ' Because the loop runs in index order, the factors come out in ascending prime order.
        For i = 2 To 30
            If (exponent(i) <> 0) Then
                If (list = "") Then
                    If (exponent(i) = 1) Then
                        list = prime(i).ToString
                    End If
                    If (exponent(i) > 1) Then
                        Select Case exponent(i)
                            Case 2
                                ' A base followed by ^ means its square, and a base followed by ~
                                ' means its cube, so 3 squared is written "3^".
                                list = prime(i).ToString & "^"
                            Case 3
                                list = prime(i).ToString & "~"
                            Case 4
                                ' A fourth power of 2 or 3 is written as the square of 4 or 9,
                                ' since 2^4 = 4^2 and 3^4 = 9^2. Larger primes get the base
                                ' followed by ¡ instead.
                                If (prime(i) = 2) Then
                                    list = "4^"
                                ElseIf (prime(i) = 3) Then
                                    list = "9^"
                                Else
                                    list = prime(i).ToString & "¡"
                                End If
                            ' A fifth power is written as the square of p² times p, e.g. 5^5
                            ' becomes "25^×5" and 3^5 becomes "9^×3".
                            Case 5
                                If (prime(i) = 2) Then
                                    list = "4^×2"
                                ElseIf (prime(i) = 3) Then
                                    list = "9^×3"
                                Else
                                    list = (prime(i) * prime(i)).ToString & "^×" & prime(i)
                                End If
                            ' A sixth power is written as the square of p³, e.g. 5^6 becomes
                            ' "125^".
                            Case 6
                                If (prime(i) = 2) Then
                                    list = "8^"
                                ElseIf (prime(i) = 3) Then
                                    list = "27^"
                                Else
                                    list = (prime(i) * prime(i) * prime(i)).ToString & "^"
                                End If
                            Case Else
                                ' From exponent 7 on, the square of prime^(exponent\2), times the
                                ' prime once more when the exponent is odd: 2^7 gives "8^×2".
                                list = CLng(prime(i) ^ (exponent(i) \ 2)).ToString & "^"
                                If exponent(i) Mod 2 = 1 Then list = list & "×" & prime(i)
                        End Select

                    End If
                Else
                    ' Same notation as the first-factor branch above, except that each piece
                    ' starts with × so that it appends to what is already in list.
                    If (exponent(i) = 1) Then
                        list = list & "×" & prime(i).ToString
                    End If
                    If (exponent(i) > 1) Then
                        Select Case exponent(i)
                            Case 2
                                list = list & "×" & prime(i).ToString & "^"
                            Case 3
                                list = list & "×" & prime(i).ToString & "~"
                            Case 4
                                If (prime(i) = 2) Then
                                    list = list & "×4^"
                                ElseIf (prime(i) = 3) Then
                                    list = list & "×9^"
                                Else
                                    list = list & "×" & prime(i).ToString & "¡"
                                End If
                            Case 5
                                If (prime(i) = 2) Then
                                    list = list & "×4^×2"
                                ElseIf (prime(i) = 3) Then
                                    list = list & "×9^×3"
                                Else
                                    list = list & "×" & (prime(i) * prime(i)).ToString & "^×" & prime(i)
                                End If
                            Case 6
                                If (prime(i) = 2) Then
                                    list = list & "×8^"
                                ElseIf (prime(i) = 3) Then
                                    list = list & "×27^"
                                Else
                                    list = list & "×" & (prime(i) * prime(i) * prime(i)).ToString & "^"
                                End If
                            Case Else
                                ' Same rule as the first-factor Case Else. For example, 3^8
                                ' appends "×81^", because 81 = 3^(8\2) and 8 is even, so no extra
                                ' factor of 3 is added.
                                list = list & "×" & CLng(prime(i) ^ (exponent(i) \ 2)).ToString & "^"
                                If exponent(i) Mod 2 = 1 Then list = list & "×" & prime(i)
                        End Select

                    End If
                End If
            End If
        Next i
        Return list
    End Function

    ''' <summary>
    ''' Blanks every step string so that text left over from the previous problem cannot appear
    ''' alongside the new one; each generator calls this before it writes anything.
    ''' </summary>
    Sub syoki()
        stkota0 = "" : stkota1 = "" : stkota2 = "" : stkota3 = "" : stkota4 = ""
        stkota5 = "" : stkota6 = "" : stkota7 = "" : stkota8 = ""
    End Sub
    ''' <summary>
    ''' Each generator writes only monst(0), the instruction line, and miti(1) in these arrays; the
    ''' other slots are left as they are.
    ''' </summary>
    Public monst(20) As String
    Public miti(20) As Integer
    ''' <summary>
    ''' monst0 receives the problem expression, mkota0 the expanded answer, stkota0 the distributed
    ''' intermediate step, and stkota1 a copy of the answer.
    ''' </summary>
    Public monst0, mkota0, stkota0, stkota1, stkota2, mkind0 As String
    ''' <summary>
    ''' Builds a problem of the form a·x times (x·x + y·y), with the monomial on the left, e.g.
    ''' "-3x(2x-5y)" with the answer "-6x^+15xy".
    ''' </summary>
    Sub Siki1()
        syoki()
        miti(1) = 2

        ' The integer 1 is assigned to a String field, so mkind0 holds "1".
        mkind0 = (1)
        ' The instruction reads "Compute the following."
        monst(0) = "次の計算をしなさい。"
        Dim x, y, a As Integer
        Dim xstr, ystr As String
        Dim amst As String
        amst = ""
        Dim xstr0, ystr0 As String
        Dim amstr0, [cstr], cstr0 As String
        xstr = ""
        ystr = ""
        amst = ""
        xstr0 = ""
        ystr0 = ""
        [cstr] = ""
        cstr0 = ""
        amstr0 = ""
        ' A coin flip picks the pair of letters used in the problem, either x and y or a and b.
        Select Case rnd.Next(0, 2)
            Case 0
                xstr = "x"
                ystr = "y"

            Case 1

                xstr = "a"
                ystr = "b"

        End Select
        ' a comes from ±1 to ±9, and a positive 1 is replaced by 10. The coefficient can therefore
        ' be -9 to -1 or 2 to 10, and it is never 0 or +1.
        a = rnd.Next(1, 10)
        If (rnd.Next(0, 2) < 1) Then
            a = -1 * a
        End If
        If (a = 1) Then
            a = 10
        End If
        ' x is always positive and y takes a random sign. The draw repeats while x = y, so the two
        ' inner coefficients can only coincide when y came out positive and equal to x.
        Do
            x = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                y = -1 * y
            End If
        Loop While (x = y)

        ' amst is the monomial as written inline (coefficient plus letter, with 1 omitted). amstr0
        ' is the same text, bracketed when negative, for use after ×, e.g. "-3x" and "(-3x)".
        Select Case a
            Case Is < -1
                amst = a.ToString & xstr
                amstr0 = "(" & amst & ")"
            Case -1
                amst = "-" & xstr
                amstr0 = "(" & amst & ")"
            Case 1

                amst = xstr
                amstr0 = amst
            Case Is > 1

                amst = a.ToString & xstr
                amstr0 = amst
        End Select
        ' Because x is drawn from 1 to 9, the leading term has no sign and [cstr] always equals
        ' xstr0.
        Select Case x
            Case Is < -1
                xstr0 = x.ToString & xstr
                [cstr] = "(" & xstr0 & ")"
            Case -1
                xstr0 = "-" & xstr
                [cstr] = "(" & xstr0 & ")"
            Case 1

                xstr0 = xstr
                [cstr] = xstr0
            Case Is > 1
                xstr0 = x.ToString & xstr
                [cstr] = xstr0
        End Select
        ' ystr0 carries an explicit sign so that it can follow the first term inside the bracket.
        ' cstr0 drops the + and brackets a negative value for use after ×: y = -5 gives "-5y" and
        ' "(-5y)".
        Select Case y
            Case Is < -1
                ystr0 = y.ToString & ystr
                cstr0 = "(" & ystr0 & ")"
            Case -1
                ystr0 = "-" & ystr
                cstr0 = "(" & ystr0 & ")"
            Case 1
                ystr0 = "+" & ystr
                cstr0 = ystr
            Case Is > 1
                ystr0 = "+" & y.ToString & ystr
                cstr0 = y.ToString & ystr
        End Select



        ' With a = -3, x = 2, y = -5 and the letters x and y, this gives "-3x(2x-5y)".
        monst0 = amst & "(" & xstr0 & ystr0 & ")"
        ' First answer term is a·x times the letter squared. a·x is never 0, and a coefficient of
        ' ±1 drops its digit, so -6 gives "-6x^".
        Select Case a * x
            Case Is < -1
                mkota0 = (a * x).ToString & xstr & "^"
            Case -1
                mkota0 = "-" & xstr & "^"
            Case 1
                mkota0 = xstr & "^"
            Case Is > 1
                mkota0 = (a * x).ToString & xstr & "^"

        End Select
        ' Second answer term always carries its own sign so that it can be appended directly: a·y
        ' = 15 gives "+15xy", so the answer becomes "-6x^+15xy".
        Select Case a * y
            Case Is < -1
                mkota0 = mkota0 & (a * y).ToString & xstr & ystr
            Case -1
                mkota0 = mkota0 & "-" & xstr & ystr
            Case 1
                mkota0 = mkota0 & "+" & xstr & ystr
            Case Is > 1
                mkota0 = mkota0 & "+" & (a * y).ToString & xstr & ystr

        End Select

        ' Writes each product of the distribution separately, e.g. "-3x×2x+(-3x)×(-5y)",
        ' bracketing the negative factors that follow ×.
        stkota0 = amst & "×" & [cstr] & "+" & amstr0 & "×" & cstr0

        ' The final step shown is the same text as the answer; stkota2 stays empty.
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Same numbers and answer as Siki1, but the polynomial is written first and the monomial after
    ''' ×.
    ''' </summary>
    Sub Siki2()
        syoki()
        miti(1) = 2

        mkind0 = (1)
        monst(0) = "次の計算をしなさい。"
        Dim x, y, a As Integer
        Dim xstr, ystr As String
        Dim amst As String
        amst = ""
        Dim xstr0, ystr0 As String
        Dim amstr0, [cstr], cstr0 As String
        xstr = ""
        ystr = ""
        amst = ""
        xstr0 = ""
        ystr0 = ""
        [cstr] = ""
        cstr0 = ""
        amstr0 = ""
        Select Case rnd.Next(0, 2)
            Case 0
                xstr = "x"
                ystr = "y"

            Case 1

                xstr = "a"
                ystr = "b"

        End Select
        a = rnd.Next(1, 10)
        If (rnd.Next(0, 2) < 1) Then
            a = -1 * a
        End If
        If (a = 1) Then
            a = 10
        End If
        Do
            x = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                y = -1 * y
            End If
        Loop While (x = y)

        Select Case a
            Case Is < -1
                amst = a.ToString & xstr
                amstr0 = "(" & amst & ")"
            Case -1
                amst = "-" & xstr
                amstr0 = "(" & amst & ")"
            Case 1

                amst = xstr
                amstr0 = amst
            Case Is > 1

                amst = a.ToString & xstr
                amstr0 = amst
        End Select
        Select Case x
            Case Is < -1
                xstr0 = x.ToString & xstr
                [cstr] = "(" & xstr0 & ")"
            Case -1
                xstr0 = "-" & xstr
                [cstr] = "(" & xstr0 & ")"
            Case 1

                xstr0 = xstr
                [cstr] = xstr0
            Case Is > 1
                xstr0 = x.ToString & xstr
                [cstr] = xstr0
        End Select
        Select Case y
            Case Is < -1
                ystr0 = y.ToString & ystr
                cstr0 = "(" & ystr0 & ")"
            Case -1
                ystr0 = "-" & ystr
                cstr0 = "(" & ystr0 & ")"
            Case 1
                ystr0 = "+" & ystr
                cstr0 = ystr
            Case Is > 1
                ystr0 = "+" & y.ToString & ystr
                cstr0 = y.ToString & ystr
        End Select

        ' A negative monomial after × is bracketed: "(2x-5y)×(-3x)". A positive one is not:
        ' "(2x-5y)×4x".
        If (a < 0) Then
            monst0 = "(" & xstr0 & ystr0 & ")" & "×" & "(" & amst & ")"
        Else
            monst0 = "(" & xstr0 & ystr0 & ")" & "×" & amst
        End If

        Select Case a * x
            Case Is < -1
                mkota0 = (a * x).ToString & xstr & "^"
            Case -1
                mkota0 = "-" & xstr & "^"
            Case 1
                mkota0 = xstr & "^"
            Case Is > 1
                mkota0 = (a * x).ToString & xstr & "^"

        End Select
        Select Case a * y
            Case Is < -1
                mkota0 = mkota0 & (a * y).ToString & xstr & ystr
            Case -1
                mkota0 = mkota0 & "-" & xstr & ystr
            Case 1
                mkota0 = mkota0 & "+" & xstr & ystr
            Case Is > 1
                mkota0 = mkota0 & "+" & (a * y).ToString & xstr & ystr

        End Select

        ' Each term keeps the sign it had in the bracket, so there is no explicit + between the
        ' two products: "2x×(-3x)-5y×(-3x)".
        stkota0 = (xstr0 & "×" & amstr0 & ystr0 & "×" & amstr0)


        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Extends Siki1 with a constant term b inside the bracket. The answer gains a·b times the
    ''' first letter alone.
    ''' </summary>
    Sub siki3()
        syoki()
        miti(1) = 2

        mkind0 = (1)
        monst(0) = "次の計算をしなさい。"
        Dim x, y, a, b As Integer
        Dim xstr, ystr As String
        Dim amst As String
        amst = ""
        Dim xstr0, ystr0 As String
        Dim amstr0, [cstr], cstr0 As String
        Dim bmst, bmstr0, bmstr00 As String
        xstr = ""
        ystr = ""
        amst = ""
        xstr0 = ""
        ystr0 = ""
        [cstr] = ""
        cstr0 = ""
        amstr0 = ""
        bmst = ""
        bmstr0 = ""
        bmstr00 = ""
        Select Case rnd.Next(0, 2)
            Case 0
                xstr = "x"
                ystr = "y"

            Case 1

                xstr = "a"
                ystr = "b"

        End Select
        a = rnd.Next(1, 10)
        If (rnd.Next(0, 2) < 1) Then
            a = -1 * a
        End If
        If (a = 1) Then
            a = 10
        End If
        ' Redraws until x, y and b are pairwise distinct. And does not short-circuit, so all three
        ' comparisons are evaluated on every pass.
        Do
            x = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                y = -1 * y
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If

        Loop While Not (x <> y And y <> b And b <> x)

        Select Case a
            Case Is < -1
                amst = a.ToString & xstr
                amstr0 = "(" & amst & ")"
            Case -1
                amst = "-" & xstr
                amstr0 = "(" & amst & ")"
            Case 1

                amst = xstr
                amstr0 = amst
            Case Is > 1

                amst = a.ToString & xstr
                amstr0 = amst
        End Select
        Select Case x
            Case Is < -1
                xstr0 = x.ToString & xstr
                [cstr] = "(" & xstr0 & ")"
            Case -1
                xstr0 = "-" & xstr
                [cstr] = "(" & xstr0 & ")"
            Case 1

                xstr0 = xstr
                [cstr] = xstr0
            Case Is > 1
                xstr0 = x.ToString & xstr
                [cstr] = xstr0
        End Select
        Select Case y
            Case Is < -1
                ystr0 = y.ToString & ystr
                cstr0 = "(" & ystr0 & ")"
            Case -1
                ystr0 = "-" & ystr
                cstr0 = "(" & ystr0 & ")"
            Case 1
                ystr0 = "+" & ystr
                cstr0 = ystr
            Case Is > 1
                ystr0 = "+" & y.ToString & ystr
                cstr0 = y.ToString & ystr
        End Select

        ' b is drawn from ±1 to ±9, so it is never 0. bmst is the signed inline form ("+4" or
        ' "-4"), and bmstr00 is the form for use after × ("4" or "(-4)").
        Select Case b
            Case Is < 0
                bmst = b.ToString

                bmstr00 = "(" & bmst & ")"
            Case 0
                bmst = ""


            Case Is > 0
                bmst = "+" & b.ToString
                bmstr00 = b.ToString

        End Select



        ' With a = -3, x = 2, y = -5 and b = 4, the problem is "-3x(2x-5y+4)".
        monst0 = (amst & "(" & xstr0 & ystr0 & bmst & ")")
        Select Case a * x
            Case Is < -1
                mkota0 = (a * x).ToString & xstr & "^"
            Case -1
                mkota0 = "-" & xstr & "^"
            Case 1
                mkota0 = xstr & "^"
            Case Is > 1
                mkota0 = (a * x).ToString & xstr & "^"

        End Select
        Select Case a * y
            Case Is < -1
                mkota0 = mkota0 & (a * y).ToString & xstr & ystr
            Case -1
                mkota0 = mkota0 & "-" & xstr & ystr
            Case 1
                mkota0 = mkota0 & "+" & xstr & ystr
            Case Is > 1
                mkota0 = mkota0 & "+" & (a * y).ToString & xstr & ystr

        End Select
        ' The cases for -1 and 1 come before Is < 0 and Is > 0 because the first matching case
        ' wins. This makes a·b = -1 write "-x" rather than "-1x", while a·b = -12 writes "-12x",
        ' giving "-6x^+15xy-12x".
        Select Case a * b
            Case -1
                mkota0 = mkota0 & "-" & xstr
            Case 1
                mkota0 = mkota0 & "+" & xstr
            Case Is < 0
                mkota0 = mkota0 & (a * b).ToString & xstr

            Case 0
                mkota0 = mkota0

            Case Is > 0
                mkota0 = mkota0 & "+" & (a * b).ToString & xstr

        End Select

        ' Gives "-3x×2x+(-3x)×(-5y)+(-3x)×4" for the numbers above.
        stkota0 = (amst & "×" & xstr0 & "+" & amstr0 & "×" & cstr0 & "+" & amstr0 & "×" & bmstr00)


        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Same as siki3, but the three-term polynomial is written first and the monomial after ×.
    ''' </summary>
    Sub Siki4()
        syoki()
        miti(1) = 2

        mkind0 = (1)
        monst(0) = "次の計算をしなさい。"
        Dim x, y, a, b As Integer
        Dim xstr, ystr As String
        Dim amst As String
        amst = ""
        Dim xstr0, ystr0 As String
        Dim amstr0, [cstr], cstr0 As String
        Dim bmst, bmstr0, bmstr00 As String
        xstr = ""
        ystr = ""
        amst = ""
        xstr0 = ""
        ystr0 = ""
        [cstr] = ""
        cstr0 = ""
        amstr0 = ""
        bmst = ""
        bmstr0 = ""
        bmstr00 = ""
        Select Case rnd.Next(0, 2)
            Case 0
                xstr = "x"
                ystr = "y"

            Case 1

                xstr = "a"
                ystr = "b"

        End Select
        a = rnd.Next(1, 10)
        If (rnd.Next(0, 2) < 1) Then
            a = -1 * a
        End If
        If (a = 1) Then
            a = 10
        End If
        Do
            x = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                y = -1 * y
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If

        Loop While Not (x <> y And y <> b And b <> x)

        Select Case a
            Case Is < -1
                amst = a.ToString & xstr
                amstr0 = "(" & amst & ")"
            Case -1
                amst = "-" & xstr
                amstr0 = "(" & amst & ")"
            Case 1

                amst = xstr
                amstr0 = amst
            Case Is > 1

                amst = a.ToString & xstr
                amstr0 = amst
        End Select
        Select Case x
            Case Is < -1
                xstr0 = x.ToString & xstr
                [cstr] = "(" & xstr0 & ")"
            Case -1
                xstr0 = "-" & xstr
                [cstr] = "(" & xstr0 & ")"
            Case 1

                xstr0 = xstr
                [cstr] = xstr0
            Case Is > 1
                xstr0 = x.ToString & xstr
                [cstr] = xstr0
        End Select
        Select Case y
            Case Is < -1
                ystr0 = y.ToString & ystr
                cstr0 = "(" & ystr0 & ")"
            Case -1
                ystr0 = "-" & ystr
                cstr0 = "(" & ystr0 & ")"
            Case 1
                ystr0 = "+" & ystr
                cstr0 = ystr
            Case Is > 1
                ystr0 = "+" & y.ToString & ystr
                cstr0 = y.ToString & ystr
        End Select

        Select Case b
            Case Is < 0
                bmst = b.ToString

                bmstr00 = "(" & bmst & ")"
            Case 0
                bmst = ""


            Case Is > 0
                bmst = "+" & b.ToString
                bmstr00 = b.ToString

        End Select
        ' Gives "(2x-5y+4)×(-3x)" for a = -3, and no bracket when a is positive.
        If (a < 0) Then
            monst0 = "(" & xstr0 & ystr0 & bmst & ")" & "×" & "(" & amst & ")"
        Else
            monst0 = "(" & xstr0 & ystr0 & bmst & ")" & "×" & amst
        End If


        Select Case a * x
            Case Is < -1
                mkota0 = (a * x).ToString & xstr & "^"
            Case -1
                mkota0 = "-" & xstr & "^"
            Case 1
                mkota0 = xstr & "^"
            Case Is > 1
                mkota0 = (a * x).ToString & xstr & "^"

        End Select
        Select Case a * y
            Case Is < -1
                mkota0 = mkota0 & (a * y).ToString & xstr & ystr
            Case -1
                mkota0 = mkota0 & "-" & xstr & ystr
            Case 1
                mkota0 = mkota0 & "+" & xstr & ystr
            Case Is > 1
                mkota0 = mkota0 & "+" & (a * y).ToString & xstr & ystr

        End Select
        Select Case a * b
            Case -1
                mkota0 = mkota0 & "-" & xstr
            Case 1
                mkota0 = mkota0 & "+" & xstr
            Case Is < 0
                mkota0 = mkota0 & (a * b).ToString & xstr

            Case 0
                mkota0 = mkota0

            Case Is > 0
                mkota0 = mkota0 & "+" & (a * b).ToString & xstr

        End Select

        ' Each product keeps its bracket sign, so the step reads "2x×(-3x)-5y×(-3x)+4×(-3x)".
        stkota0 = (xstr0 & "×" & amstr0 & ystr0 & "×" & amstr0 & bmst & "×" & amstr0)


        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds a fraction times a binomial, e.g. "-#3/4#x(8x-4y)", where the # pair delimits the
    ''' fraction. The inner coefficients are multiples of the denominator, so the answer has integer
    ''' coefficients.
    ''' </summary>
    Sub Siki5()
        syoki()
        miti(1) = 2

        mkind0 = (1)
        monst(0) = "次の計算をしなさい。"
        Dim x, y, a, b As Integer
        Dim xstr, ystr As String
        Dim amst As String
        amst = ""
        Dim atstr, bunsist, bunsistr0 As String
        Dim amstr0, cstr0 As String
        xstr = ""
        ystr = ""
        amst = ""
        atstr = ""
        bunsist = ""
        bunsistr0 = ""
        cstr0 = ""
        amstr0 = ""
        Select Case rnd.Next(0, 2)
            Case 0
                xstr = "x"
                ystr = "y"

            Case 1

                xstr = "a"
                ystr = "b"

        End Select
        Dim sisuu, bunsi, bunbo, hosuu, ho, i As Integer
        ' Draws a fraction with a denominator from 2 to 10, divides both parts by their largest
        ' common divisor, and redraws if the reduced denominator is 1. For example, -6/4 reduces
        ' by 2 to -3/4, while 3/3 reduces to 1/1 and is redrawn.
        Do
            bunbo = rnd.Next(2, 11)
            bunsi = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                bunsi = -1 * bunsi
            End If
            sisuu = bunsi '指数
            hosuu = bunbo '底数
            ho = 1
            ' Scanning 1 to 10 is enough to find the greatest common divisor because the
            ' numerator's absolute value is at most 9. Mod keeps the dividend's sign, so a
            ' negative numerator still tests as divisible.
            For i = 1 To 10
                If sisuu Mod i = 0 And hosuu Mod i = 0 Then
                    ho = i
                End If
            Next
            ' The division is done in Double and converted back to Integer; it is exact because ho
            ' divides both numbers.
            bunsi = sisuu / ho
            bunbo = hosuu / ho
        Loop While bunbo = 1
        ' x and b are a and y scaled by the denominator, so the products bunsi·a and bunsi·y equal
        ' the fraction times x and b exactly. For example, -3/4 with a = 2 and y = -1 gives x = 8
        ' and b = -4. The draw repeats while the two inner coefficients are equal.
        Do
            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            x = a * bunbo

            y = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                y = -1 * y
            End If
            b = y * bunbo
        Loop While (x = b)


        ' When the numerator is ±1, the letter goes inside the numerator ("-#x/4#"); otherwise it
        ' follows the fraction ("-#3/4#x"). bunsistr0 wraps a negative fraction in Í and Ì, the
        ' form used after × and after +.
        Select Case bunsi
            Case Is < -1
                bunsist = "-#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#" & xstr
                bunsistr0 = "Í" & bunsist & "Ì"
            Case -1
                bunsist = "-#" & xstr & "/" & bunbo.ToString & "#"
                bunsistr0 = "Í" & bunsist & "Ì"
            Case 1
                bunsist = "#" & xstr & "/" & bunbo.ToString & "#"
                bunsistr0 = bunsist

            Case Is > 1

                bunsist = "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#" & xstr
                bunsistr0 = bunsist
        End Select

        ' The inline monomial is built from x, the already-scaled coefficient, not from a. Its
        ' bracketed form amstr0 is used after ×.
        Select Case x
            Case Is < -1
                amst = x.ToString & xstr
                amstr0 = "(" & amst & ")"
            Case -1
                amst = "-" & xstr
                amstr0 = "(" & amst & ")"
            Case 1
                amst = xstr
                amstr0 = amst
            Case Is > 1

                amst = x.ToString & xstr
                amstr0 = amst
        End Select

        Select Case b
            Case Is < -1
                atstr = b.ToString & ystr
                cstr0 = "(" & atstr & ")"
            Case -1
                atstr = "-" & ystr
                cstr0 = "(" & atstr & ")"
            Case 1
                atstr = "+" & ystr
                cstr0 = ystr
            Case Is > 1

                atstr = "+" & b.ToString & ystr
                cstr0 = b.ToString & ystr
        End Select


        ' Gives "-#3/4#x(8x-4y)" for the numbers above.
        monst0 = bunsist & "(" & amst & atstr & ")"

        ' bunsi·a equals bunsi·x/bunbo, so -3·2 = -6 gives "-6x^". The second term, bunsi·y = 3,
        ' gives "+3xy".
        Select Case bunsi * a
            Case Is < -1
                mkota0 = (bunsi * a).ToString & xstr & "^"
            Case -1
                mkota0 = "-" & xstr & "^"
            Case 1
                mkota0 = xstr & "^"
            Case Is > 1

                mkota0 = (bunsi * a).ToString & xstr & "^"

        End Select
        Select Case bunsi * y
            Case Is < -1
                mkota0 = mkota0 & (bunsi * y).ToString & xstr & ystr
            Case -1
                mkota0 = mkota0 & "-" & xstr & ystr

            Case 1
                mkota0 = mkota0 & "+" & xstr & ystr

            Case Is > 1
                mkota0 = mkota0 & "+" & (bunsi * y).ToString & xstr & ystr
        End Select


        ' Gives "-#3/4#x×8x+Í-#3/4#xÌ×(-4y)" for the numbers above.
        stkota0 = (bunsist & "×" & amstr0 & "+" & bunsistr0 & "×" & cstr0)


        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Same drawing and answer as Siki5, but the binomial is written first and the fraction after
    ''' ×.
    ''' </summary>
    Sub Siki6()
        syoki()
        miti(1) = 2

        mkind0 = (1)
        monst(0) = "次の計算をしなさい。"
        Dim x, y, a, b As Integer
        Dim xstr, ystr As String
        Dim amst As String
        amst = ""
        Dim atstr, bunsist, bunsistr0 As String
        Dim amstr0, cstr0 As String
        xstr = ""
        ystr = ""
        amst = ""
        atstr = ""
        bunsist = ""
        bunsistr0 = ""
        cstr0 = ""
        amstr0 = ""
        Select Case rnd.Next(0, 2)
            Case 0
                xstr = "x"
                ystr = "y"

            Case 1

                xstr = "a"
                ystr = "b"

        End Select
        Dim sisuu, bunsi, bunbo, hosuu, ho, i As Integer
        Do
            bunbo = rnd.Next(2, 11)
            bunsi = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                bunsi = -1 * bunsi
            End If
            sisuu = bunsi '指数
            hosuu = bunbo '底数
            ho = 1
            For i = 1 To 10
                If sisuu Mod i = 0 And hosuu Mod i = 0 Then
                    ho = i
                End If
            Next
            bunsi = sisuu / ho
            bunbo = hosuu / ho
        Loop While bunbo = 1
        Do
            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            x = a * bunbo

            y = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                y = -1 * y
            End If
            b = y * bunbo
        Loop While (x = b)


        Select Case bunsi
            Case Is < -1
                bunsist = "-#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#" & xstr
                bunsistr0 = "Í" & bunsist & "Ì"
            Case -1
                bunsist = "-#" & xstr & "/" & bunbo.ToString & "#"
                bunsistr0 = "Í" & bunsist & "Ì"
            Case 1
                bunsist = "#" & xstr & "/" & bunbo.ToString & "#"
                bunsistr0 = bunsist

            Case Is > 1

                bunsist = "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#" & xstr
                bunsistr0 = bunsist
        End Select

        Select Case x
            Case Is < -1
                amst = x.ToString & xstr
                amstr0 = "(" & amst & ")"
            Case -1
                amst = "-" & xstr
                amstr0 = "(" & amst & ")"
            Case 1
                amst = xstr
            Case Is > 1

                amst = x.ToString & xstr
        End Select

        Select Case b
            Case Is < -1
                atstr = b.ToString & ystr
                cstr0 = "(" & atstr & ")"
            Case -1
                atstr = "-" & ystr
                cstr0 = "(" & atstr & ")"
            Case 1
                atstr = "+" & ystr
                cstr0 = ystr
            Case Is > 1

                atstr = "+" & b.ToString & ystr
                cstr0 = b.ToString & ystr
        End Select

        ' A negative fraction after × gets the Í…Ì wrapping, e.g. "(8x-4y)×Í-#3/4#xÌ".
        If (bunsi < 0) Then
            monst0 = "(" & amst & atstr & ")" & "×" & "Í" & bunsist & "Ì"
        Else
            monst0 = "(" & amst & atstr & ")" & "×" & bunsist
        End If

        Select Case bunsi * a
            Case Is < -1
                mkota0 = (bunsi * a).ToString & xstr & "^"
            Case -1
                mkota0 = "-" & xstr & "^"
            Case 1
                mkota0 = xstr & "^"
            Case Is > 1

                mkota0 = (bunsi * a).ToString & xstr & "^"

        End Select
        Select Case bunsi * y
            Case Is < -1
                mkota0 = mkota0 & (bunsi * y).ToString & xstr & ystr
            Case -1
                mkota0 = mkota0 & "-" & xstr & ystr

            Case 1
                mkota0 = mkota0 & "+" & xstr & ystr

            Case Is > 1
                mkota0 = mkota0 & "+" & (bunsi * y).ToString & xstr & ystr
        End Select


        ' Each product keeps its bracket sign from amst and atstr: "8x×Í-#3/4#xÌ-4y×Í-#3/4#xÌ".
        stkota0 = (amst & "×" & bunsistr0 & atstr & "×" & bunsistr0)


        stkota1 = mkota0
        stkota2 = ""

    End Sub


End Class
