' Generates the four sets of ten random practice problems for Form21, each dividing a polynomial
' by a monomial with a fractional coefficient, and draws them onto the form's picture. Each
' generator first calls syoki to reset the extra button and the step-text table. It then fills
' monst with the problem text, mkota with the answer, and stkota with the working lines and
' answers. Finally it draws a heading and the ten rows with Gyou2 and assigns img to PictureBox1.
' All four share the same pattern: pick a reduced fraction that is not an integer, pick signed
' coefficients, then format the terms with sign-aware string rules.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared reset run at the start of every generator: Button12 is visible only while
    ''' RadioButton6 is checked, and all stkota entries are emptied so that no text from an earlier
    ''' problem set survives.
    ''' </summary>
    Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If

        ' Clears slots 1 to 100, which covers the 1–30 range each generator writes (working lines
        ' at 1–10, answers at 11–20, empty strings at 21–30).
        For kazu1 As Integer = 1 To 100
            stkota(kazu1) = ""
        Next


    End Sub

    ''' <summary>
    ''' Builds problems of the form (c·s3 with "~" + d·s3·s4) ÷ (e/f)·s3, where c and d are
    ''' multiples of e, so dividing leaves the integer coefficients f·a and f·b.
    ''' </summary>
    Sub Mon1()
        syoki()
        miti(1) = 2

        ' Paints a 600×610 white block so the previous set is erased; this covers the heading at
        ' y=0 and the last problem row at y=550.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer

        Dim e As Integer
        Dim f As Integer

        Dim s1 As String

        Dim s2 As String
        Dim s3 As String
        Dim s4 As String

        Dim yobi As Integer
        Dim yobi2 As Integer

        Dim GCD As Integer

        Dim w0 As String
        Dim w00 As String


        For kazu1 = 1 To 10
            s1 = ""
            s2 = ""
            s3 = ""
            s4 = ""
            w0 = ""
            w00 = ""

            ' Each problem independently uses either the x/y pair or the a/b pair as its two
            ' variable letters.
            Select Case rnd.Next(0, 2)
                Case 0
                    s3 = "x"
                    s4 = "y"
                Case 1
                    s3 = "a"
                    s4 = "b"
            End Select


            ' Draws the divisor's coefficient as a fraction e/f with |e| in 1..9, f in 1..10 and a
            ' random sign on e, then reduces it. It retries while the reduced denominator is 1, so
            ' the divisor is never a whole number, e.g. e=6, f=4 reduces to 3/2 and is kept, but
            ' e=4, f=2 reduces to 2/1 and is redrawn.
            Do
                e = rnd.Next(1, 10)
                f = rnd.Next(1, 11)

                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If

                yobi = e
                yobi2 = f

                GCD = 1

                ' Keeps the largest k in 1..10 that divides both values. Because |e|≤9 and f≤10,
                ' every common divisor is in that range, so this is the true GCD. VB's Mod gives 0
                ' for a negative dividend that is exactly divisible, so a negative e reduces
                ' correctly.
                For kazu2 = 1 To 10
                    If yobi Mod kazu2 = 0 And yobi2 Mod kazu2 = 0 Then
                        GCD = kazu2
                    End If
                Next
                ' "/" yields a Double that is stored back into an Integer; GCD divides both
                ' values, so the result is exact.
                e = yobi / GCD
                f = yobi2 / GCD


            Loop Until f <> 1


            ' a and b are signed values in ±1..9, and the numerator coefficients are multiples of
            ' e so that the division cancels e. Because e is never 0, requiring c≠d is the same as
            ' requiring a≠b, which keeps the two terms' coefficients different.
            Do

                a = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                c = a * e

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

                d = b * e


            Loop Until c <> d



            ' w0 is the divisor as written in the problem. w00 is its reciprocal f/e, with s3
            ' moved into the denominator, and is used in the working line. When |e|=1, the numeral
            ' 1 is dropped and the letter takes its place in the numerator.
            Select Case e
                Case Is < -1
                    w0 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & s3
                    w00 = "Í-#" & f.ToString & "/" & Math.Abs(e).ToString & s3 & "#Ì"
                Case -1
                    w0 = "-#" & s3 & "/" & f.ToString & "#"
                    w00 = "Í-#" & f.ToString & "/" & s3 & "#Ì"
                Case 1
                    w0 = "#" & s3 & "/" & f.ToString & "#"
                    w00 = "#" & f.ToString & "/" & s3 & "#"
                Case Is > 1
                    w0 = "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & s3
                    w00 = "#" & f.ToString & "/" & Math.Abs(e).ToString & s3 & "#"
            End Select


            ' Coefficients ±1 are written as a bare sign or nothing, so -1 gives "-x" rather than
            ' "-1x"; other values use ToString, which already supplies the minus sign.
            Select Case c
                Case Is < -1
                    s1 = c.ToString & s3 & "~"

                Case -1
                    s1 = "-" & s3 & "~"
                Case 1
                    s1 = s3 & "~"
                Case Is > 1
                    s1 = c.ToString & s3 & "~"
            End Select

            ' The second term needs an explicit "+" when positive because it follows the first
            ' term inside the parentheses.
            Select Case d
                Case Is < -1
                    s2 = d.ToString & s3 & s4

                Case -1
                    s2 = "-" & s3 & s4
                Case 1
                    s2 = "+" & s3 & s4
                Case Is > 1
                    s2 = "+" & d.ToString & s3 & s4
            End Select

            ' A negative divisor is wrapped in the Í…Ì markers; a positive one is appended
            ' directly after ÷.
            If e < 0 Then
                monst(kazu1) = "(" & s1 & s2 & ")÷Í" & w0 & "Ì"
            Else
                monst(kazu1) = "(" & s1 & s2 & ")÷" & w0
            End If


            ' Dividing c = a·e by e/f leaves f·a, and likewise f·b for the second term. For
            ' example, a=2, b=-3, e=3, f=2 gives c=6, d=-9 and the answer "4x^-6y"; f·a is never
            ' 0, so one of the four cases always applies.
            Select Case f * a
                Case Is < -1
                    mkota(kazu1) = (f * a).ToString & s3 & "^"

                Case -1
                    mkota(kazu1) = "-" & s3 & "^"
                Case 1
                    mkota(kazu1) = s3 & "^"
                Case Is > 1
                    mkota(kazu1) = (f * a).ToString & s3 & "^"
            End Select
            Select Case f * b
                Case Is < -1
                    mkota(kazu1) = mkota(kazu1) & (f * b).ToString & s4

                Case -1
                    mkota(kazu1) = mkota(kazu1) & "-" & s4
                Case 1
                    mkota(kazu1) = mkota(kazu1) & "+" & s4
                Case Is > 1
                    mkota(kazu1) = mkota(kazu1) & "+" & (f * b).ToString & s4
            End Select

            ' The working line multiplies each numerator term by the reciprocal w00. The answer is
            ' stored ten slots later, and the third block is left empty.
            stkota(kazu1) = s1 & "×" & w00 & s2 & "×" & w00
            stkota(kazu1 + 10) = mkota(kazu1)
            stkota(kazu1 + 20) = ""
        Next

        ' The heading is drawn at the top at size 15. The ten problems follow at y = 55, 110, …,
        ' 550 at size 30.
        Gyou2(0, 0, monst(0), 15)
        For kazu1 = 1 To 10

            ' When RadioButton5 is checked, each row also shows "=" and its answer.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1) & "=" & mkota(kazu1), 30)

            Else
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1), 30)

            End If
        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Same flow as Mon1, but the divisor carries both letters (s3·s4), the first term is s3 "^"
    ''' s4, and the quotient is f·a·s3 plus the constant f·b.
    ''' </summary>
    Sub Mon2()
        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer

        Dim e As Integer
        Dim f As Integer

        Dim s1 As String

        Dim s2 As String
        Dim s3 As String
        Dim s4 As String

        Dim yobi As Integer
        Dim yobi2 As Integer

        Dim GCD As Integer

        Dim w0 As String
        Dim w00 As String


        For kazu1 = 1 To 10
            s1 = ""
            s2 = ""
            s3 = ""
            s4 = ""
            w0 = ""
            w00 = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    s3 = "x"
                    s4 = "y"
                Case 1
                    s3 = "a"
                    s4 = "b"
            End Select


            Do
                e = rnd.Next(1, 10)
                f = rnd.Next(1, 11)

                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If

                yobi = e
                yobi2 = f

                GCD = 1

                For kazu2 = 1 To 10
                    If yobi Mod kazu2 = 0 And yobi2 Mod kazu2 = 0 Then
                        GCD = kazu2
                    End If
                Next
                e = yobi / GCD
                f = yobi2 / GCD


            Loop Until f <> 1


            Do

                a = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                c = a * e

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

                d = b * e


            Loop Until c <> d



            Select Case e
                Case Is < -1
                    w0 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & s3 & s4
                    w00 = "Í-#" & f.ToString & "/" & Math.Abs(e).ToString & s3 & s4 & "#Ì"
                Case -1
                    ' For a unit coefficient the letters are placed at random either in the
                    ' numerator ("#xy/f#") or after "#1/f#". Both forms are the same value, so
                    ' they give the same problem a different look.
                    If rnd.Next(0, 2) < 1 Then
                        w0 = "-#" & s3 & s4 & "/" & f.ToString & "#"
                    Else
                        w0 = "-#1/" & f.ToString & "#" & s3 & s4
                    End If

                    w00 = "Í-#" & f.ToString & "/" & s3 & s4 & "#Ì"
                Case 1
                    If rnd.Next(0, 2) < 1 Then
                        w0 = "#" & s3 & s4 & "/" & f.ToString & "#"
                    Else
                        w0 = "#1/" & f.ToString & "#" & s3 & s4
                    End If

                    w00 = "#" & f.ToString & "/" & s3 & s4 & "#"
                Case Is > 1
                    w0 = "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & s3 & s4
                    w00 = "#" & f.ToString & "/" & Math.Abs(e).ToString & s3 & s4 & "#"
            End Select


            Select Case c
                Case Is < -1
                    s1 = c.ToString & s3 & "^" & s4

                Case -1
                    s1 = "-" & s3 & "^" & s4
                Case 1
                    s1 = s3 & "^" & s4
                Case Is > 1
                    s1 = c.ToString & s3 & "^" & s4
            End Select

            Select Case d
                Case Is < -1
                    s2 = d.ToString & s3 & s4

                Case -1
                    s2 = "-" & s3 & s4
                Case 1
                    s2 = "+" & s3 & s4
                Case Is > 1
                    s2 = "+" & d.ToString & s3 & s4
            End Select

            If e < 0 Then
                monst(kazu1) = "(" & s1 & s2 & ")÷Í" & w0 & "Ì"
            Else
                monst(kazu1) = "(" & s1 & s2 & ")÷" & w0
            End If


            ' The first term's answer drops the "^" marker and s4 entirely, leaving only f·a·s3.
            Select Case f * a
                Case Is < -1
                    mkota(kazu1) = (f * a).ToString & s3

                Case -1
                    mkota(kazu1) = "-" & s3
                Case 1
                    mkota(kazu1) = s3
                Case Is > 1
                    mkota(kazu1) = (f * a).ToString & s3
            End Select
            ' The second answer term is a plain number f·b, so only the sign decides whether a "+"
            ' is needed.
            Select Case f * b
                Case Is < 0
                    mkota(kazu1) = mkota(kazu1) & (f * b).ToString
                Case 0
                    mkota(kazu1) = mkota(kazu1)
                Case Is > 0
                    mkota(kazu1) = mkota(kazu1) & "+" & (f * b).ToString
            End Select

            stkota(kazu1) = s1 & "×" & w00 & s2 & "×" & w00
            stkota(kazu1 + 10) = mkota(kazu1)
            stkota(kazu1 + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For kazu1 = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1) & "=" & mkota(kazu1), 30)

            Else
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1), 30)

            End If
        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Three-term version: (c·s3^s4 + d·s3s4^ + e·s3) ÷ (g1/h1)·s3. The fraction and the multiplier
    ''' choice work as in Mon1, with g1 and h1 in the roles of e and f.
    ''' </summary>
    Sub Mon3()
        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer

        Dim e As Integer

        Dim g1 As Integer
        Dim h1 As Integer

        Dim i As Integer


        Dim s1 As String

        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        Dim s6 As String

        Dim yobi As Integer
        Dim yobi2 As Integer

        Dim GCD As Integer

        Dim w0 As String


        For kazu1 = 1 To 10
            s1 = ""
            s2 = ""
            s3 = ""
            s4 = ""
            s5 = ""
            s6 = ""
            w0 = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    s3 = "x"
                    s4 = "y"
                Case 1
                    s3 = "a"
                    s4 = "b"
            End Select


            Do
                g1 = rnd.Next(1, 10)
                h1 = rnd.Next(1, 11)

                If rnd.Next(0, 2) < 1 Then
                    g1 = -1 * g1
                End If

                yobi = g1
                yobi2 = h1

                GCD = 1

                For kazu2 = 1 To 10
                    If yobi Mod kazu2 = 0 And yobi2 Mod kazu2 = 0 Then
                        GCD = kazu2
                    End If
                Next
                g1 = yobi / GCD
                h1 = yobi2 / GCD


            Loop Until h1 <> 1


            Do

                a = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                c = a * g1

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

                d = b * g1


                ' A third multiplier i gives the last term e = i·g1. The retry condition below
                ' requires c, d and e to be pairwise different, which is the same as a, b and i
                ' being distinct.
                i = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    i = -1 * i
                End If

                e = i * g1

            Loop Until c <> d And c <> e And d <> e



            Select Case g1
                Case Is < -1
                    s5 = "-#" & Math.Abs(g1).ToString & "/" & h1.ToString & "#" & s3
                    s6 = "Í-#" & h1.ToString & "/" & Math.Abs(g1).ToString & s3 & "#Ì"
                Case -1
                    If rnd.Next(0, 2) < 1 Then
                        s5 = "-#" & s3 & "/" & h1.ToString & "#"
                    Else
                        s5 = "-#1/" & h1.ToString & "#" & s3
                    End If
                    s6 = "Í-#" & h1.ToString & "/" & s3 & "#Ì"
                Case 1
                    If rnd.Next(0, 2) < 1 Then
                        s5 = "#" & s3 & "/" & h1.ToString & "#"
                    Else
                        s5 = "#1/" & h1.ToString & "#" & s3
                    End If
                    s6 = "#" & h1.ToString & "/" & s3 & "#"
                Case Is > 1
                    s5 = "#" & Math.Abs(g1).ToString & "/" & h1.ToString & "#" & s3
                    s6 = "#" & h1.ToString & "/" & Math.Abs(g1).ToString & s3 & "#"
            End Select


            Select Case c
                Case Is < -1
                    s1 = c.ToString & s3 & "^" & s4

                Case -1
                    s1 = "-" & s3 & "^" & s4
                Case 1
                    s1 = s3 & "^" & s4
                Case Is > 1
                    s1 = c.ToString & s3 & "^" & s4
            End Select

            Select Case d
                Case Is < -1
                    s2 = d.ToString & s3 & s4 & "^"

                Case -1
                    s2 = "-" & s3 & s4 & "^"
                Case 1
                    s2 = "+" & s3 & s4 & "^"
                Case Is > 1
                    s2 = "+" & d.ToString & s3 & s4 & "^"
            End Select


            ' w0 here is the third numerator term (a multiple of s3 with a leading sign), not the
            ' divisor; the divisor text is s5, and s6 is its reciprocal.
            Select Case e
                Case Is < -1
                    w0 = e.ToString & s3

                Case -1
                    w0 = "-" & s3
                Case 1
                    w0 = "+" & s3
                Case Is > 1
                    w0 = "+" & e.ToString & s3
            End Select

            If g1 < 0 Then
                monst(kazu1) = "(" & s1 & s2 & w0 & ")÷Í" & s5 & "Ì"
            Else
                monst(kazu1) = "(" & s1 & s2 & w0 & ")÷" & s5
            End If


            ' The answer terms are h1·a·s3s4, h1·b·s4 with "^", and the constant h1·i. For
            ' example, g1=-1, h1=2, a=3, b=1, i=-4 gives "6xy+2y^-8".
            Select Case h1 * a
                Case Is < -1
                    mkota(kazu1) = (h1 * a).ToString & s3 & s4

                Case -1
                    mkota(kazu1) = "-" & s3 & s4
                Case 1
                    mkota(kazu1) = s3 & s4
                Case Is > 1
                    mkota(kazu1) = (h1 * a).ToString & s3 & s4
            End Select
            Select Case h1 * b
                Case Is < -1
                    mkota(kazu1) = mkota(kazu1) & (h1 * b).ToString & s4 & "^"

                Case -1
                    mkota(kazu1) = mkota(kazu1) & "-" & s4 & "^"
                Case 1
                    mkota(kazu1) = mkota(kazu1) & "+" & s4 & "^"
                Case Is > 1
                    mkota(kazu1) = mkota(kazu1) & "+" & (h1 * b).ToString & s4 & "^"
            End Select
            Select Case h1 * i
                Case Is < 0
                    mkota(kazu1) = mkota(kazu1) & (h1 * i).ToString
                Case 0
                    mkota(kazu1) = mkota(kazu1)
                Case Is > 0
                    mkota(kazu1) = mkota(kazu1) & "+" & (h1 * i).ToString
            End Select

            ' The working line applies the reciprocal s6 to each of the three numerator terms.
            stkota(kazu1) = s1 & "×" & s6 & s2 & "×" & s6 & w0 & "×" & s6
            stkota(kazu1 + 10) = mkota(kazu1)
            stkota(kazu1 + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For kazu1 = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1) & "=" & mkota(kazu1), 30)

            Else
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1), 30)

            End If
        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Here the numerator coefficients a and b are not multiples of the divisor, so the quotient
    ''' coefficients a·d/c and b·d/c are reduced fractions that may or may not be integers.
    ''' </summary>
    Sub mon4()
        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer

        Dim s1 As String

        Dim s2 As String
        Dim s3 As String
        Dim s4 As String

        Dim yobi As Integer
        Dim yobi2 As Integer

        Dim GCD As Integer

        Dim w0 As String
        Dim w00 As String


        For kazu1 = 1 To 10
            s1 = ""
            s2 = ""
            s3 = ""
            s4 = ""
            w0 = ""
            w00 = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    s3 = "x"
                    s4 = "y"
                Case 1
                    s3 = "a"
                    s4 = "b"
            End Select


            ' c/d is the divisor's reduced fraction, built with the same draw, GCD reduction and
            ' retry-while-denominator-is-1 rule as the other generators.
            Do
                c = rnd.Next(1, 10)
                d = rnd.Next(1, 11)

                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If

                yobi = c
                yobi2 = d

                GCD = 1

                For kazu2 = 1 To 10
                    If yobi Mod kazu2 = 0 And yobi2 Mod kazu2 = 0 Then
                        GCD = kazu2
                    End If
                Next
                c = yobi / GCD
                d = yobi2 / GCD


            Loop Until d <> 1


            ' a and b are drawn freely in ±1..9; the only condition is that they differ.
            Do

                a = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
            Loop Until a <> b



            Select Case c
                Case Is < -1
                    w0 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & s3
                    w00 = "Í-#" & d.ToString & "/" & Math.Abs(c).ToString & s3 & "#Ì"
                Case -1
                    If rnd.Next(0, 2) < 1 Then
                        w0 = "-#" & s3 & "/" & d.ToString & "#"
                    Else
                        w0 = "-#1/" & d.ToString & "#" & s3
                    End If

                    w00 = "Í-#" & d.ToString & "/" & s3 & "#Ì"
                Case 1
                    If rnd.Next(0, 2) < 1 Then
                        w0 = "#" & s3 & "/" & d.ToString & "#"
                    Else
                        w0 = "#1/" & d.ToString & "#" & s3
                    End If

                    w00 = "#" & d.ToString & "/" & s3 & "#"
                Case Is > 1
                    w0 = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & s3
                    w00 = "#" & d.ToString & "/" & Math.Abs(c).ToString & s3 & "#"
            End Select


            Select Case a
                Case Is < -1
                    s1 = a.ToString & s3 & "^"

                Case -1
                    s1 = "-" & s3 & "^"

                Case 1
                    s1 = s3 & "^"

                Case Is > 1
                    s1 = a.ToString & s3 & "^"
            End Select


            Select Case b
                Case Is < -1
                    s2 = b.ToString & s3 & s4

                Case -1
                    s2 = "-" & s3 & s4

                Case 1
                    s2 = "+" & s3 & s4

                Case Is > 1
                    s2 = "+" & b.ToString & s3 & s4
            End Select

            If c < 0 Then
                monst(kazu1) = "(" & s1 & s2 & ")÷Í" & w0 & "Ì"
            Else
                monst(kazu1) = "(" & s1 & s2 & ")÷" & w0
            End If

            Dim s6 As Integer
            Dim s7 As Integer

            ' Dividing by c/d means multiplying by d/c, so the first answer coefficient starts as
            ' the fraction s6/s7 = a·d / c.
            s6 = a * d
            s7 = c

            ' Moves the sign to the numerator so the denominator is always positive; for example,
            ' 6/(-3) becomes -6/3.
            If s7 < 0 Then
                s6 = -1 * s6
                s7 = -1 * s7
            End If
            GCD = 1
            Dim j As Integer


            ' s7 = |c| ≤ 9, so every common divisor is at most 9 and the 1..10 scan finds the GCD
            ' even though s6 can reach 90. For example, a=3, d=2, c=-3 gives s6=-6, s7=3, GCD 3,
            ' and a result of -2/1.
            For j = 1 To 10
                If s6 Mod j = 0 And s7 Mod j = 0 Then
                    GCD = j
                End If
            Next
            s6 = s6 / GCD
            s7 = s7 / GCD

            ' A denominator of 1 is written as an integer coefficient, using the same ±1 rule as
            ' elsewhere; any other denominator is written as a "#n/d#" fraction with the sign in
            ' front.
            If s7 = 1 Then
                Select Case s6

                    Case Is < -1
                        mkota(kazu1) = s6.ToString & s3

                    Case -1
                        mkota(kazu1) = "-" & s3

                    Case 1
                        mkota(kazu1) = s3

                    Case Is > 1
                        mkota(kazu1) = s6.ToString & s3
                End Select


            Else
                If s6 = 0 Then
                    mkota(kazu1) = ""
                Else
                    If s6 < 0 Then
                        mkota(kazu1) = "-#" & Math.Abs(s6).ToString & "/" & s7.ToString & "#" & s3
                    Else
                        mkota(kazu1) = "#" & Math.Abs(s6).ToString & "/" & s7.ToString & "#" & s3
                    End If
                End If

            End If

            ' Second term b·d/c, normalized and reduced the same way; for example, b=-2, d=2, c=-3
            ' gives 4/3 and the text "+#4/3#y".
            s6 = b * d
            s7 = c

            If s7 < 0 Then
                s6 = -1 * s6
                s7 = -1 * s7
            End If
            GCD = 1

            For j = 1 To 10
                If s6 Mod j = 0 And s7 Mod j = 0 Then
                    GCD = j
                End If
            Next
            s6 = s6 / GCD
            s7 = s7 / GCD

            If s7 = 1 Then
                Select Case s6

                    Case Is < -1
                        mkota(kazu1) = mkota(kazu1) & s6.ToString & s4

                    Case -1
                        mkota(kazu1) = mkota(kazu1) & "-" & s4

                    Case 1
                        mkota(kazu1) = mkota(kazu1) & "+" & s4

                    Case Is > 1
                        mkota(kazu1) = mkota(kazu1) & "+" & s6.ToString & s4
                End Select

            Else
                If s6 = 0 Then
                    mkota(kazu1) = mkota(kazu1) & ""


                Else
                    If s6 < 0 Then
                        mkota(kazu1) = mkota(kazu1) & "-#" & Math.Abs(s6).ToString & "/" & s7.ToString & "#" & s4
                    Else
                        ' A positive second term needs a leading "+" to join it to the first term;
                        ' a negative one gets "-" before the fraction.
                        mkota(kazu1) = mkota(kazu1) & "+#" & Math.Abs(s6).ToString & "/" & s7.ToString & "#" & s4
                    End If

                End If

            End If

            ' The working line and the answer storage follow the same layout as in Mon1.
            stkota(kazu1) = s1 & "×" & w00 & s2 & "×" & w00
            stkota(kazu1 + 10) = mkota(kazu1)
            stkota(kazu1 + 20) = ""
        Next

        ' Drawing is the same as in the other generators: the heading first, then ten rows 55
        ' pixels apart, with answers appended when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For kazu1 = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1) & "=" & mkota(kazu1), 30)

            Else
                Gyou2(0, 55 * (kazu1 - 1) + 55, "(" & kazu1.ToString & ") " & monst(kazu1), 30)

            End If
        Next

        PictureBox1.Image = img

    End Sub
End Class
