' Generates sets of ten quadratic-equation exercises, each set built by one MonN routine. Each
' routine first calls syoki, which sets Button12's visibility from RadioButton6 and blanks the
' shared step array stkota. It then draws random coefficients until they fit that set's answer
' shape. The equation goes in monst(k), the answer in mkota(k), and the working steps in stkota at
' k, k+10, k+20 and k+30. The strings use inline markup, such as #n/d# around a fraction and ^
' after a term for its square; they are passed to Gyou2, and img is then assigned to
' PictureBox1.Image.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows Button12 only while RadioButton6 is checked, then blanks stkota(1) through
    ''' stkota(100). Every MonN calls this first, so step strings from an earlier set cannot survive
    ''' into slots the new set leaves untouched.
    ''' </summary>
    Public Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If

        For i As Integer = 1 To 100
            stkota(i) = ""
        Next

    End Sub


    ''' <summary>
    ''' Factors num by trial division over the 29 primes held in soin(2..30) and returns the factors
    ''' joined by "×". For each prime, the exponent found is stored in skoho and that power is
    ''' divided out of num before the next prime is tried. Example: 360 yields exponents 3, 2 and 1
    ''' for 2, 3 and 5, giving "2~×3^×5". A cofactor made of primes above 109 is left out of the
    ''' result, and num = 0 makes every prime reach its exponent cap.
    ''' </summary>
    Function Soinsubunkai(ByVal num As Integer) As String


        Dim soin(30) As Int64, suu As Int32, sasa As Int32, sskoho As Int32, skoho(30) As Int32

        ' Prime list starts at index 2, so soin(i) is the (i−1)-th prime; indexes 0 and 1 are
        ' never set.
        soin(2) = 2
        soin(3) = 3
        soin(4) = 5
        soin(5) = 7
        soin(6) = 11
        soin(7) = 13
        soin(8) = 17
        soin(9) = 19
        soin(10) = 23
        soin(11) = 29
        soin(12) = 31
        soin(13) = 37
        soin(14) = 41
        soin(15) = 43
        soin(16) = 47
        soin(17) = 53
        soin(18) = 59
        soin(19) = 61
        soin(20) = 67
        soin(21) = 71
        soin(22) = 73
        soin(23) = 79
        soin(24) = 83
        soin(25) = 89
        soin(26) = 97
        soin(27) = 101
        soin(28) = 103
        soin(29) = 107
        soin(30) = 109

        For i As Integer = 2 To 30
            skoho(i) = 0
        Next

        suu = 0

        ' sskoho is the highest exponent tested for each prime.
        For i As Integer = 2 To 30
            Select Case i
                Case 2 : sskoho = 20
                Case 3 : sskoho = 13
                Case 4 : sskoho = 9
                Case 5 : sskoho = 8
                Case 6 To 11 : sskoho = 6
                Case 12 To 26 : sskoho = 6
                Case 26 To 30 : sskoho = 6
            End Select
            suu = 0
            ' soin(i)^j divides num for every j up to the true exponent, so the last j that passes
            ' is the exponent itself, capped at sskoho. ^ yields a Double, so this Mod works in
            ' floating point.
            For j As Integer = 1 To sskoho
                If (num Mod (soin(i) ^ j) = 0) Then suu = j
            Next j
            If (suu = 0) Then
                sasa = num
                skoho(i) = 0
            Else
                ' The division is exact, so the Double result converts back to the integer sasa
                ' without loss, and num carries only the cofactor on to the next prime.
                sasa = num / (soin(i) ^ suu)
                skoho(i) = suu
            End If
            num = sasa
        Next

        ' The first factor found gets no leading "×" and later ones do. Exponent 2 is marked "^"
        ' and 3 is marked "~"; higher exponents are rewritten as a square of a power of p, with an
        ' extra "×p" when the exponent is odd.
        Soinsubunkai = ""
        For i As Integer = 2 To 30
            If (skoho(i) <> 0) Then
                If (Soinsubunkai = "") Then   '1個目
                    Select Case skoho(i)
                        Case 1 : Soinsubunkai = soin(i).ToString
                        Case 2 : Soinsubunkai = soin(i).ToString & "^"
                        Case 3 : Soinsubunkai = soin(i).ToString & "~"
                        Case 4
                            If soin(i) = 2 Then
                                Soinsubunkai = "4^"
                            ElseIf soin(i) = 3 Then
                                Soinsubunkai = "9^"
                            Else
                                Soinsubunkai = soin(i).ToString & "¡"
                            End If
                        ' Exponent 5 is written as the square of p² times p; for 2 that is "4^×2",
                        ' i.e. 16 × 2 = 32.
                        Case 5 : If soin(i) = 2 Then
                                Soinsubunkai = "4^×2"
                            ElseIf soin(i) = 3 Then
                                Soinsubunkai = "9^×3"
                            Else
                                Soinsubunkai = (soin(i) * soin(i)).ToString & "^×" & soin(i)
                            End If

                        Case 6
                            If soin(i) = 2 Then
                                Soinsubunkai = "8^"
                            ElseIf soin(i) = 3 Then
                                Soinsubunkai = "27^"
                            Else
                                Soinsubunkai = (soin(i) * soin(i) * soin(i)).ToString & "^"
                            End If
                        Case Else
                            ' For exponents 7 and up the squared base is p^(e\2), plus one more p
                            ' when e is odd. For example, 2^9 gives "16^×2", since 16² × 2 = 512.
                            Soinsubunkai = CLng(soin(i) ^ (skoho(i) \ 2)).ToString & "^"
                            If skoho(i) Mod 2 = 1 Then Soinsubunkai = Soinsubunkai & "×" & soin(i)

                    End Select
                Else
                    Select Case skoho(i)
                        Case 1 : Soinsubunkai = Soinsubunkai & "×" & soin(i).ToString
                        Case 2 : Soinsubunkai = Soinsubunkai & "×" & soin(i).ToString & "^"
                        Case 3 : Soinsubunkai = Soinsubunkai & "×" & soin(i).ToString & "~"
                        Case 4
                            If soin(i) = 2 Then
                                Soinsubunkai = Soinsubunkai & "×4^"
                            ElseIf soin(i) = 3 Then
                                Soinsubunkai = Soinsubunkai & "×9^"
                            Else
                                Soinsubunkai = Soinsubunkai & "×" & soin(i).ToString & "¡"
                            End If
                        Case 5
                            If soin(i) = 2 Then
                                Soinsubunkai = Soinsubunkai & "×4^×2"
                            ElseIf soin(i) = 3 Then
                                Soinsubunkai = Soinsubunkai & "×9^×3"
                            Else
                                Soinsubunkai = Soinsubunkai & "×" & (soin(i) * soin(i)).ToString & "^×" & soin(i)
                            End If
                        Case 6
                            If soin(i) = 2 Then
                                Soinsubunkai = Soinsubunkai & "×8^"
                            ElseIf soin(i) = 3 Then
                                Soinsubunkai = Soinsubunkai & "×27^"
                            Else
                                Soinsubunkai = Soinsubunkai & "×" & (soin(i) * soin(i) * soin(i)).ToString & "^"
                            End If
                        Case Else
                            Soinsubunkai = Soinsubunkai & "×" & CLng(soin(i) ^ (skoho(i) \ 2)).ToString & "^"
                            If skoho(i) Mod 2 = 1 Then Soinsubunkai = Soinsubunkai & "×" & soin(i)
                    End Select

                End If
            End If

        Next


    End Function

    ''' <summary>
    ''' Builds ten equations of the form (a/f·x + b/h)² = 0, printed in expanded form, each with the
    ''' double root −b·f/(h·a). Example: a=1, f=2, b=1, h=3 gives "#1/4#x^+#1/3#x+#1/9#=0" with
    ''' answer "x=-#2/3#".
    ''' </summary>
    Sub Mon1()

        syoki()

        miti(1) = 3 'min

        g.FillRectangle(Brushes.White, 0, 0, 600, 600 + 10)

        Dim a, b, c, d, e, f, h As Integer


        monst(0) = "次の2次方程式を解きなさい。"

        For k As Integer = 1 To 10
            Dim inzu As Boolean = False
            Dim mt As String = "", mk As String = "", kx As String = "", tx As String = "", kdou As String = "", mtype As String = "", stx As String = ""

            ' The letter of the unknown is picked at random from x, y and a for each problem.
            Select Case rnd.Next(0, 3)
                Case 0 : kx = "x" : Case 1 : kx = "y" : Case 2 : kx = "a"
            End Select
            ' Retries until the reduced denominator f is not 1, so the leading coefficient a²/f²
            ' is always a fraction.
            Do
                a = rnd.Next(1, 11) : f = rnd.Next(1, 11) : c = a : d = f : e = 1
                ' Divides a and f by their greatest common divisor; the search up to 20 finds it
                ' as long as both values are at most 20.
                For i As Integer = 1 To 20
                    If c Mod i = 0 And d Mod i = 0 Then e = i
                Next
                a = c / e : f = d / e
            Loop Until f <> 1

            ' b may be made negative, and a negative remainder still tests as nonzero. The exit
            ' condition needs h ≠ 1 and |a·h| ≠ |b·f|, the latter meaning |a/f| ≠ |b/h|.
            Do
                b = rnd.Next(1, 11) : h = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then b = -1 * b

                c = b : d = h : e = 1
                For i As Integer = 1 To 20
                    If c Mod i = 0 And d Mod i = 0 Then e = i
                Next
                b = c / e : h = d / e
            Loop Until h <> 1 And Math.Abs(a * h) <> Math.Abs(b * f)


            ' Middle coefficient 2ab/(fh) in lowest terms. With f and h at most 10, fh is at most
            ' 100, so the divisor search up to 100 is enough.
            c = 2 * (a * b) : d = f * h
            e = 1
            For i As Integer = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then e = i
            Next
            c = c / e : d = d / e

            ' A whole middle coefficient is printed without a denominator, and 1 and −1 are shown
            ' as just the sign.
            If (d = 1) Then
                Select Case c
                    Case Is < -1 : kdou = c.ToString & kx
                    Case -1 : kdou = "-" & kx
                    Case 0 : kdou = ""
                    Case 1 : kdou = "+" & kx
                    Case Is > 1 : kdou = "+" & c.ToString & kx
                End Select
            Else
                If c = 0 Then
                    kdou = ""
                ElseIf c < 0 Then
                    kdou = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & kx
                Else
                    kdou = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & kx
                End If
            End If

            ' The constant b²/h² is always written as a fraction with a plus sign: h ≠ 1 keeps h²
            ' above 1, and a square is never negative.
            tx = "+#" & Math.Abs(b * b).ToString & "/" & (h * h).ToString & "#"
            mt = "#" & Math.Abs(a * a).ToString & "/" & (f * f).ToString & "#" & kx & "^" & kdou &
                tx & "=0"

            ' Root = −(b/h) ÷ (a/f) = −b·f/(h·a). The sign is moved to the numerator and the
            ' fraction reduced before formatting.
            c = -1 * b * f : e = h * a


            If e < 0 Then
                c = -1 * c : e = -1 * e
            End If

            d = 1
            For i As Integer = 1 To 100
                If c Mod i = 0 And e Mod i = 0 Then d = i
            Next
            c = c / d : e = e / d

            If e = 1 Then
                kdou = c.ToString
            ElseIf c < 0 Then
                kdou = "-#" & Math.Abs(c).ToString & "/" & e.ToString & "#"
            Else
                kdou = "#" & Math.Abs(c).ToString & "/" & e.ToString & "#"
            End If

            mk = kx & "=" & kdou
            ' In this set slot k holds no step, k+10 holds the factored square, k+20 the answer,
            ' and k+30 stays blank.
            monst(k) = mt : mkota(k) = mk : stkota(k) = ""


            ' inzu stays True only when both f and h are 1. Then the factored form is wrapped as
            ' "(…)^"; otherwise the Í…ÌÒ wrapper is used.
            If f = 1 Then
                If a = 1 Then
                    stx = kx
                Else
                    stx = a.ToString & kx
                End If
                inzu = True
            Else
                stx = "#" & a.ToString & "/" & f.ToString & "#" & kx
            End If

            If (h = 1) Then
                If b < 0 Then
                    kdou = b.ToString
                Else
                    kdou = "+" & b.ToString
                End If
                If inzu = True Then inzu = True
            Else
                If (b < 0) Then
                    kdou = "-#" & Math.Abs(b).ToString & "/" & h.ToString & "#"
                Else
                    kdou = "+#" & Math.Abs(b).ToString & "/" & h.ToString & "#"
                End If
                If inzu = True Then inzu = False
            End If

            If (inzu = True) Then
                stkota(k + 10) = "(" & stx & kdou & ")^=0"
            Else
                stkota(k + 10) = "Í" & stx & kdou & "ÌÒ=0"
            End If

            stkota(k + 20) = mk
            stkota(k + 30) = ""

        Next

        ' Row i gets the second argument 55·i (55 to 550). The answer is drawn by a second call at
        ' 400 only when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten equations d·x² − d·b = 0 where b = c²·a and a comes from 2, 3, 5, 7, 10, 11, 14,
    ''' 15. None of these has a square factor, so the answer ±c√a is already simplified. Example:
    ''' a=3, c=2, d=5 gives "5x^-60=0", step "x^=12" and answer "x=Æ2&amp;3&amp;".
    ''' </summary>
    Sub Mon2()

        syoki()

        miti(1) = 3 'min

        g.FillRectangle(Brushes.White, 0, 0, 600, 600 + 10)

        Dim a As Integer, b As Integer, c As Integer, d As Integer, kx As String = "", mt As String = "", mk As String = ""
        monst(0) = "次の2次方程式を解きなさい。"

        For k As Integer = 1 To 10
            kx = ""
            mk = ""
            mt = ""
            Select Case rnd.Next(0, 3)
                Case 0 : kx = "x" : Case 1 : kx = "y" : Case 2 : kx = "a"
            End Select
            ' Redraws a and c until c²·a stays under 100.
            Do
                Select Case rnd.Next(0, 8)
                    Case 0 : a = 2
                    Case 1 : a = 3
                    Case 2 : a = 5
                    Case 3 : a = 7
                    Case 4 : a = 10
                    Case 5 : a = 11
                    Case 6 : a = 14
                    Case 7 : a = 15
                End Select
                c = rnd.Next(1, 10) : b = c * c * a
            Loop Until b < 100
            ' d is limited so that the printed constant d·b is also under 100; d = 1 always
            ' qualifies because b < 100.
            Do
                d = rnd.Next(1, 10)
            Loop Until d * b < 100

            ' With d = 1 the coefficient is omitted and the constant is b itself.
            If d = 1 Then
                mt = kx & "^-" & b.ToString & "=0"
            Else
                mt = d.ToString & kx & "^-" & (d * b).ToString & "=0"
            End If
            ' A c of 1 is not written before the root part of the answer.
            If (c = 1) Then
                mk = kx & "=Æ&" & a.ToString & "&"
            Else
                mk = kx & "=Æ" & c.ToString & "&" & a.ToString & "&"
            End If
            monst(k) = mt : mkota(k) = mk : stkota(k) = ""
            ' The step divides through by d, leaving x² = c²·a.
            stkota(k + 10) = kx & "^=" & ((c * c) * a).ToString
            stkota(k + 20) = mk
            stkota(k + 30) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If


        Next

        PictureBox1.Image = img

    End Sub


    ''' <summary>
    ''' Builds ten equations a·x² − b = 0 whose answers are ±h√f/d in simplest form. Draws are
    ''' rejected when f is 1 (rational root), when d is 1 (no denominator left) or when f reaches
    ''' 100. Example: a=6, b=10 gives step "x^=#5/3#"; √60 = 2√15 and 2/6 reduces to 1/3, so the
    ''' answer is "x=Æ#√15/3#".
    ''' </summary>
    Sub Mon3()

        syoki()

        miti(1) = 3 'min

        g.FillRectangle(Brushes.White, 0, 0, 600, 600 + 10)

        Dim b As Integer, c As Integer, d As Integer, kx As String = "", mt As String = "", mk As String = ""
        Dim a As Integer, e As Integer, f As Integer, h As Integer, i As Integer, j As Integer

        monst(0) = "次の2次方程式を解きなさい。"

        For kk As Integer = 1 To 10
            kx = ""
            mk = ""
            mt = ""
            Select Case rnd.Next(0, 3)
                Case 0 : kx = "x" : Case 1 : kx = "y" : Case 2 : kx = "a"
            End Select
            Do
                a = rnd.Next(1, 21)
                b = rnd.Next(1, 100)
                ' i/j is b/a in lowest terms, used for the x² step; the divisor search up to 20
                ' covers any a of at most 20.
                c = b : d = a : e = 1
                For p As Integer = 1 To 20
                    If c Mod p = 0 And d Mod p = 0 Then e = p
                Next
                i = c / e : j = d / e

                ' √(b/a) = √(a·b)/a, so the square part of a·b is pulled out: e ends as the
                ' largest r with r² dividing a·b, leaving f = a·b/r² under the root and h = r
                ' outside.
                c = c * d : e = 1
                For r As Integer = 1 To 100
                    If c Mod (r * r) = 0 Then e = r
                Next
                f = c / e / e : h = e


                ' Reduces the outer factor h against the denominator a, so the answer's
                ' coefficient and denominator share no factor up to 20.
                c = h : d = d : e = 1
                For t As Integer = 1 To 20
                    If c Mod t = 0 And d Mod t = 0 Then e = t
                Next
                h = c / e : d = d / e

            Loop Until f <> 1 And d <> 1 And f < 100

            If a = 1 Then
                mt = kx & "^-" & b.ToString & "=0"
            Else
                mt = a.ToString & kx & "^-" & b.ToString & "=0"
            End If

            ' When h reduces to 1, no coefficient is written before the root sign.
            If h = 1 Then
                mk = kx & "=Æ#√" & f.ToString & "/" & d.ToString & "#"
            Else
                mk = kx & "=Æ#" & h.ToString & "√" & f.ToString & "/" & d.ToString & "#"
            End If
            monst(kk) = mt : mkota(kk) = mk : stkota(kk) = ""
            stkota(kk + 10) = kx & "^=#" & i.ToString & "/" & j.ToString & "#"
            stkota(kk + 20) = mk
            stkota(kk + 30) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        ' i is the method-level variable used in the generation loop, reused here as the row
        ' counter once generation is done.
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If


        Next

        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Builds ten equations (x + d)² = b with b = c²·a built as in Mon2, so the answer is x = −d ±
    ''' c√a. Half the time the equation is shown as (x + d)² − b = 0, and slot ii then holds the
    ''' rearranged (x + d)² = b; otherwise slot ii is blank. Example: a=2, c=3, d=−4 gives b=18 and
    ''' answer "x=4Æ3&amp;2&amp;".
    ''' </summary>
    Sub mon4()

        syoki()

        miti(1) = 3 'min

        g.FillRectangle(Brushes.White, 0, 0, 600, 600 + 10)

        Dim b As Integer, c As Integer, d As Integer, kx As String = "", mt As String = "", mk As String = "", kdou As String = ""
        Dim a As Integer
        monst(0) = "次の2次方程式を解きなさい。"

        For ii As Integer = 1 To 10
            kx = ""
            kdou = ""
            mk = ""
            mt = ""
            Select Case rnd.Next(0, 3)
                Case 0 : kx = "x" : Case 1 : kx = "y" : Case 2 : kx = "a"
            End Select
            Do
                Select Case rnd.Next(0, 8)
                    Case 0 : a = 2
                    Case 1 : a = 3
                    Case 2 : a = 5
                    Case 3 : a = 7
                    Case 4 : a = 10
                    Case 5 : a = 11
                    Case 6 : a = 14
                    Case 7 : a = 15
                End Select
                c = rnd.Next(1, 10) : b = c * c * a
            Loop Until b < 100

            ' d's sign is flipped on a random branch before it is written into the bracket.
            d = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If


            ' kdou carries d with its sign so it can follow the variable directly, e.g. "+3" or
            ' "-4".
            If d < 0 Then
                kdou = d.ToString
            Else
                kdou = "+" & d.ToString
            End If

            If (c = 1) Then
                mk = kx & "=" & (-1 * d).ToString & "Æ&" & a.ToString & "&"
            Else
                mk = kx & "=" & (-1 * d).ToString & "Æ" & c.ToString & "&" & a.ToString & "&"
            End If

            If rnd.Next(0, 2) < 1 Then
                mt = "(" & kx & kdou & ")^-" & b.ToString & "=0"
                stkota(ii) = "(" & kx & kdou & ")^=" & b.ToString
            Else
                mt = "(" & kx & kdou & ")^=" & b.ToString
                stkota(ii) = ""
            End If
            monst(ii) = mt : mkota(ii) = mk

            ' The step takes the root of b as printed; √b is only simplified into c√a in the
            ' answer at slot ii+20.
            stkota(ii + 10) = kx & kdou & "=Æ&" & b.ToString & "&"
            stkota(ii + 20) = mk
            stkota(ii + 30) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If


        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Builds ten equations (x + a)² = b where b is a perfect square c², so the two roots −a − c
    ''' and −a + c are integers, listed separately. Unlike the other sets this fills four step
    ''' slots, ending with the answer at k+30. Example: a=3, b=49 gives c=7 and answer "x=-10, x=4".
    ''' </summary>
    Sub Mon5()

        syoki()

        miti(1) = 3 'min

        g.FillRectangle(Brushes.White, 0, 0, 600, 600 + 10)

        Dim a As Integer, b As Integer, c As Integer, d As Integer, kx As String = "", mt As String = "", mk As String = "", kdou As String
        monst(0) = "次の2次方程式を解きなさい。"

        For k As Integer = 1 To 10
            kx = ""
            mk = ""
            mt = ""
            kdou = ""
            Dim toke As String = ""
            Select Case rnd.Next(0, 3)
                Case 0 : kx = "x" : Case 1 : kx = "y" : Case 2 : kx = "a"
            End Select

            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' c becomes the largest i up to 25 whose square divides b. d = b/c² equals 1 only when
            ' b is itself a square, so the loop retries until it is.
            Do
                b = rnd.Next(1, 626) : c = 1
                For i As Integer = 1 To 25
                    If b Mod (i * i) = 0 Then c = i
                Next
                d = b / c / c
            Loop Until d = 1

            If a < 0 Then
                kdou = a.ToString
            Else
                kdou = "+" & a.ToString
            End If
            ' toke is −a as text, used for the step x = −a ± c at slot k+20.
            toke = (-1 * a).ToString

            mk = kx & "=" & (-1 * a - c).ToString & ", " & kx & "=" & (-1 * a + c).ToString
            If rnd.Next(0, 2) < 1 Then
                mt = "(" & kx & kdou & ")^=" & b.ToString
                stkota(k) = ""
            Else
                mt = "(" & kx & kdou & ")^-" & b.ToString & "=0"
                stkota(k) = "(" & kx & kdou & ")^=" & b.ToString
            End If

            monst(k) = mt : mkota(k) = mk

            stkota(k + 10) = kx & kdou & "=Æ&" & b.ToString & "&"
            stkota(k + 20) = kx & "=" & toke & "Æ" & c.ToString
            stkota(k + 30) = mk

        Next

        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten equations (x + a/b)² = c where a/b is a non-integer fraction in lowest terms and
    ''' c is a non-square whose square-free part h is below 41, so the roots are (−a ± i·b√h)/b.
    ''' Example: a=1, b=2, c=12 gives i=2 and h=3, problem "Íx+#1/2#ÌÒ=12", step
    ''' "x=-#1/2#Æ2&amp;3&amp;" and answer "x=#-1Æ4√3/2#".
    ''' </summary>
    Sub Mon6()

        syoki()

        miti(1) = 3 'min

        g.FillRectangle(Brushes.White, 0, 0, 600, 600 + 10)

        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, h As Integer, i As Integer
        Dim kx As String = "", mt As String = "", mk As String = "", mk1 As String = "", kdou As String
        monst(0) = "次の2次方程式を解きなさい。"

        For k As Integer = 1 To 10
            kx = ""
            mk = ""
            mt = ""
            mk1 = ""
            kdou = ""
            Select Case rnd.Next(0, 3)
                Case 0 : kx = "x" : Case 1 : kx = "y" : Case 2 : kx = "a"
            End Select
            Do
                ' Reduces a/b, where a may be negative, and retries until the denominator is not
                ' 1; divisors up to 10 cover every common factor of values no larger than 10.
                Do
                    a = rnd.Next(1, 11)
                    If rnd.Next(0, 2) < 1 Then
                        a = -1 * a
                    End If
                    b = rnd.Next(1, 11)
                    e = a : f = b : d = 1
                    For j As Integer = 1 To 10
                        If e Mod j = 0 And f Mod j = 0 Then d = j
                    Next
                    a = e / d : b = f / d
                Loop Until b <> 1

                ' d, copied to i, is the largest j up to 25 with j² dividing c, and h = c/d² is
                ' what remains under the root. The loop requires that remainder to be neither 1
                ' nor above 40.
                Do
                    c = rnd.Next(1, 626)
                    d = 1
                    For j As Integer = 1 To 25
                        If c Mod (j * j) = 0 Then d = j
                    Next
                    h = c / d / d
                    i = d
                Loop Until h < 41 And h <> 1

                ' kdou is +a/b as it appears inside the bracket, and mk1 is its negation, the
                ' value the two roots are centred on.
                If a < 0 Then
                    kdou = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    mk1 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                Else
                    kdou = "+#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    mk1 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                End If

                ' The form is chosen at random; only the "−c = 0" form gets the rearranged
                ' equation as a step in slot k.
                If rnd.Next(0, 2) < 1 Then
                    mt = "Í" & kx & kdou & "ÌÒ=" & c.ToString
                    stkota(k) = ""
                Else
                    mt = "Í" & kx & kdou & "ÌÒ-" & c.ToString & "=0"
                    stkota(k) = "Í" & kx & kdou & "ÌÒ=" & c.ToString
                End If

                If h = 1 Then
                    If b = 1 Then
                        mk = kx & "=" & (-1 * a - i).ToString & ", " & kx & "=" & (-1 * a + i).ToString
                    Else
                        e = (-1 * a - (i * b)) : f = b
                        d = 1
                        For j As Integer = 1 To 10
                            If e Mod j = 0 And f Mod j = 0 Then d = j
                        Next
                        e = e / d : f = f / d

                        If f = 1 Then
                            mk = kx & "=" & e.ToString & ", "
                        ElseIf e < 0 Then
                            mk = kx & "=-#" & Math.Abs(e).ToString & "/" & f.ToString & "#, "
                        Else
                            mk = kx & "=#" & Math.Abs(e).ToString & "/" & f.ToString & "#, "
                        End If
                        e = (-1 * a + (i * b)) : f = b
                        d = 1
                        For j As Integer = 1 To 10
                            If e Mod j = 0 And f Mod j = 0 Then d = j
                        Next
                        e = e / d : f = f / d

                        If f = 1 Then
                            mk = mk & kx & "=" & e.ToString
                        ElseIf e < 0 Then
                            mk = mk & kx & "=-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                        Else
                            mk = mk & kx & "=#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                        End If
                    End If
                Else
                    If b = 1 Then
                        If i = 1 Then
                            mk = kx & "=" & (-1 * a).ToString & "Æ&" & h.ToString & "&"
                        Else
                            mk = kx & "=" & (-1 * a).ToString & "Æ" & i.ToString & "&" & h.ToString & "&"
                        End If
                    Else
                        ' Over the common denominator b the roots are (−a ± i·b√h)/b, so a factor
                        ' shared by a, i·b and b is cancelled from all three before formatting.
                        e = (i * b) : f = b
                        d = 1
                        For j As Integer = 1 To 10
                            If e Mod j = 0 And f Mod j = 0 And a Mod j = 0 Then d = j
                        Next
                        e = e / d : f = f / d : a = a / d
                        If f = 1 Then
                            ' A coefficient of ±1 in front of the root is not written.
                            If e = 1 Or e = -1 Then
                                mk = kx & "=" & (-1 * a).ToString & "Æ&" & h.ToString & "&"
                            Else
                                mk = kx & "=" & (-1 * a).ToString & "Æ" & Math.Abs(e).ToString & "&" & h.ToString & "&"
                            End If
                        Else
                            If e = 1 Or e = -1 Then
                                mk = kx & "=#" & (-1 * a).ToString & "Æ√" & h.ToString & "/" & f.ToString & "#"
                            Else
                                mk = kx & "=#" & (-1 * a).ToString & "Æ" & Math.Abs(e).ToString & "√" & h.ToString & "/" & f.ToString & "#"

                            End If
                        End If

                    End If
                End If
            Loop Until i < 50

            monst(k) = mt : mkota(k) = mk

            ' The step keeps the fraction −a/b and the unsimplified i√h. The two Ifs that follow
            ' replace it when i is 1 (no coefficient) or h is 1 (no root).
            stkota(k + 10) = kx & "=" & mk1 & "Æ" & i.ToString & "&" & h.ToString & "&"
            If i = 1 Then
                stkota(k + 10) = kx & "=" & mk1 & "Æ&" & h.ToString & "&"
            End If
            If h = 1 Then
                stkota(k + 10) = kx & "=" & mk1 & "Æ" & i.ToString
            End If
            stkota(k + 20) = mk
            stkota(k + 30) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If


        Next

        PictureBox1.Image = img
    End Sub


End Class
