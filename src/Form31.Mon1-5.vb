Option Strict On

Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the step lines for a new sheet and shows Button12 only when RadioButton6 is checked.
    ''' stkota must hold at least 101 entries, since indices 1 to 100 are cleared.
    ''' </summary>
    Sub syoki()

        ' Button12 is hidden on every call before the check, so a button shown for an earlier
        ' sheet does not stay visible once RadioButton6 is no longer checked.
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If
        ' Only slots 1 to 100 are reset to empty text, and index 0 is left as it was. The
        ' generators below write steps to slots 1 to 10, answers to 11 to 20 and blanks to 21 to
        ' 30, so slots above 30 stay empty after any of them runs.
        For i = 1 To 100
            stkota(i) = ""
        Next
    End Sub
    ''' <summary>
    ''' Fills ten problems of the form (k1·x+k3)(k1·x+k4) with differing constants, then draws them.
    ''' monst(i), mkota(i), stkota(i), stkota(i+10) and stkota(i+20) all belong to problem i.
    ''' </summary>
    Sub Mon1()

        ' syoki runs first, so step lines from the previous sheet are wiped before the ten new
        ' problems overwrite slots 1 to 30.
        syoki()
        miti(1) = 2
        ' Clears the whole drawing area so nothing from a previous sheet stays visible.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' monst(0) holds the instruction line, which asks the student to expand the expressions.
        ' monst(1) to monst(10) hold the problems themselves.
        monst(0) = "次の式を展開しなさい。"

        For i = 1 To 10

            ' These strings are declared inside the loop with an empty start value, so each
            ' problem begins with fresh text and no piece of the previous problem carries over
            ' into the next.
            Dim sikis As String = ""
            Dim sikis2 As String = ""
            Dim kijiton As String = ""
            Dim kijiton2 As String = ""

            Dim wa5 As String = ""
            Dim wa2 As String = ""
            Dim wa3 As String = ""


            ' One letter is drawn per problem and used in both factors, the step line and the
            ' answer, so a single problem never mixes letters. Random.Next(0, 4) yields 0 to 3,
            ' one value per case.
            Select Case rnd.Next(0, 4)
                Case 0
                    kijiton = "x"
                Case 1
                    kijiton = "a"
                Case 2
                    kijiton = "y"
                Case 3
                    kijiton = "b"
            End Select

            Dim k1, k2, k3, k4, wa As Integer
            ' Random.Next excludes its upper bound, so k1 is 2 to 9 and k3 and k4 are 1 to 9. Each
            ' constant gets a minus sign half the time, so neither constant is ever zero.
            k1 = rnd.Next(2, 10)
            ' Both factors share the same leading coefficient, so the leading term of the answer
            ' is k1 squared and the middle term is k1·(k3+k4).
            k2 = k1
            ' The loop draws both constants again until they differ, so k3 = k4, the perfect
            ' square handled by Mon2, never appears here. Opposite constants still pass:
            ' (4x+3)(4x-3) makes the middle coefficient zero and gives the answer "16x^-9".
            Do
                k3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    k3 *= -1
                End If
                k4 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    k4 *= -1
                End If
            Loop Until k3 <> k4
            ' k1 is at least 2 here, so the text is always digits followed by the letter, e.g.
            ' k1=3 and x give "3x". sikis2 gets the same text from k2 below.
            Select Case k1
                Case Is < -1
                    sikis = k1.ToString & kijiton
                Case = -1
                    sikis = "-" & kijiton
                Case = 1
                    sikis = kijiton
                Case Is > 1
                    sikis = k1.ToString & kijiton
            End Select
            Select Case k2
                Case Is < -1
                    sikis2 = k2.ToString & kijiton
                Case = -1
                    sikis2 = "-" & kijiton
                Case = 1
                    sikis2 = kijiton
                Case Is > 1
                    sikis2 = k2.ToString & kijiton
            End Select
            ' The constant is written two ways. kijiton2 carries its sign for the problem text
            ' ("+2" or "-2"). wa2 is the factor used in the product term, bare when positive ("2")
            ' and bracketed when negative ("(-2)").
            Select Case k3
                Case Is < 0
                    kijiton2 = k3.ToString
                    wa2 = "(" & kijiton2 & ")"
                Case = 0
                    kijiton2 = ""
                    wa2 = ""
                Case Is > 0
                    kijiton2 = "+" & k3.ToString
                    wa2 = k3.ToString
            End Select
            ' k4 gets the same two forms. wa5 is signed for the problem text and for the sum in
            ' the step line, and wa3 is bare or bracketed for the product. Example k4=-5 gives wa5
            ' "-5" and wa3 "(-5)".
            Select Case k4
                Case Is < 0
                    wa5 = k4.ToString
                    wa3 = "(" & wa5 & ")"
                Case = 0
                    wa5 = ""
                    wa3 = ""
                Case Is > 0
                    wa5 = "+" & k4.ToString
                    wa3 = k4.ToString
            End Select
            ' Example k1=3, x, k3=2, k4=-5: sikis "3x", kijiton2 "+2", sikis2 "3x" and wa5 "-5"
            ' give the problem "(3x+2)(3x-5)".
            monst(i) = "(" & sikis & kijiton2 & ")(" & sikis2 & wa5 & ")"
            ' Step line for the product rule: (3x+2)(3x-5) gives "(3x)^+(2-5)×3x+2×(-5)". The
            ' leading "+" of k3 is removed inside the sum, and a negative k4 is bracketed in wa3.
            stkota(i) = "(" & sikis & ")^+" & "(" & kijiton2.Replace("+", "") & wa5 & ")×" & sikis & "+" & wa2 & "×" & wa3
            ' From here on, sikis2 is reused to build the answer term by term. The second factor's
            ' text is no longer needed because monst(i) already holds it.
            wa = k1 * k2
            ' The leading coefficient is k1 squared, 4 to 81, and is never zero.
            Select Case wa
                Case Is < -1
                    sikis2 = wa.ToString & kijiton & "^"
                Case = -1
                    sikis2 = "-" & kijiton & "^"
                Case = 0
                    sikis2 = ""
                Case = 1
                    sikis2 = kijiton & "^"
                Case Is > 1
                    sikis2 = wa.ToString & kijiton & "^"

            End Select
            ' Middle coefficient of (k1·x+k3)(k2·x+k4). Example k1=k2=3, k3=2, k4=-5: 3×(-5)+3×2 =
            ' -9, written "-9x". A zero coefficient adds nothing.
            wa = k1 * k4 + k2 * k3
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton
            End Select
            ' Both constants are nonzero, so the constant term is never zero. A positive product
            ' needs an explicit "+", while a negative one brings its own minus sign from ToString.
            wa = k3 * k4
            Select Case wa
                Case Is < 0
                    sikis2 = sikis2 & wa.ToString
                Case = 0
                    sikis2 = sikis2
                Case Is > 0
                    sikis2 = sikis2 & "+" & wa.ToString
            End Select
            ' Continuing the example, the answer reads "9x^-9x-10". A "^" after a letter marks its
            ' square, and the constant 2×(-5) carries its own minus sign.
            mkota(i) = sikis2
            ' The answer is copied into slot i+10 and slot i+20 is set empty, giving every problem
            ' the same three-slot layout in stkota.
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""

        Next
        ' The heading is passed to Gyou2 at (0, 0) with 15 as its last argument, while each
        ' problem row below passes 30.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' With RadioButton5 checked, each line also shows "=" and the answer. Rows are 55
            ' apart starting at y = 55, so the tenth lands at 550, inside the 610 cleared height.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        ' img is assigned to PictureBox1 only after the heading and all ten rows have been passed
        ' to Gyou2.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Perfect squares (k1·x+k3)^ with k4 = k3. Example k1=2, k3=-3: "(2x-3)^", step
    ''' "(2x)^-2×3×2x+3^", answer "4x^-12x+9".
    ''' </summary>
    Sub Mon2()

        ' Mon2 prepares the sheet the same way as Mon1: step lines are cleared, Button12's
        ' visibility is set and the 600 by 610 area is painted white before any drawing.
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"

        For i = 1 To 10

            Dim sikis As String = ""
            Dim sikis2 As String = ""
            Dim kijiton As String = ""
            Dim kijiton2 As String = ""

            Dim wa5 As String = ""


            ' As in Mon1, one of four letters is chosen for the whole problem.
            Select Case rnd.Next(0, 4)
                Case 0
                    kijiton = "x"
                Case 1
                    kijiton = "a"
                Case 2
                    kijiton = "y"
                Case 3
                    kijiton = "b"
            End Select

            Dim k1, k2, k3, k4, wa As Integer
            ' k1 is 2 to 9, and k3 is 1 to 9 with a random sign. There is no retry loop here
            ' because equal constants are exactly what this method needs.
            k1 = rnd.Next(2, 10)
            k2 = k1
            k3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k3 *= -1
            End If
            ' Equal constants make the middle coefficient 2·k1·k3 and the constant k3 squared,
            ' always positive.
            k4 = k3

            Select Case k1
                Case Is < -1
                    sikis = k1.ToString & kijiton
                Case = -1
                    sikis = "-" & kijiton
                Case = 1
                    sikis = kijiton
                Case Is > 1
                    sikis = k1.ToString & kijiton
            End Select
            Select Case k2
                Case Is < -1
                    sikis2 = k2.ToString & kijiton
                Case = -1
                    sikis2 = "-" & kijiton
                Case = 1
                    sikis2 = kijiton
                Case Is > 1
                    sikis2 = k2.ToString & kijiton
            End Select
            ' kijiton2 gives the signed constant inside the bracket, e.g. k3=-3 yields "-3" and
            ' the problem "(2x-3)^".
            Select Case k3
                Case Is < 0
                    kijiton2 = k3.ToString
                Case = 0
                    kijiton2 = ""
                Case Is > 0
                    kijiton2 = "+" & k3.ToString
            End Select
            Select Case k4
                Case Is < 0
                    wa5 = k4.ToString
                Case = 0
                    wa5 = ""
                Case Is > 0
                    wa5 = "+" & k4.ToString
            End Select
            ' Only the first factor is written, followed by "^" for the square, so the second
            ' factor's text in sikis2 is not part of the problem.
            monst(i) = "(" & sikis & kijiton2 & ")^"
            ' The sign of the doubled term follows k3, while the constant is written as |k3|
            ' squared. The step therefore always adds or subtracts a positive quantity.
            If k3 < 0 Then
                stkota(i) = "(" & sikis & ")^" & "-2×" & Math.Abs(k3).ToString & "×" & sikis & "+" & Math.Abs(k3).ToString & "^"
            Else
                stkota(i) = "(" & sikis & ")^" & "+2×" & Math.Abs(k3).ToString & "×" & sikis & "+" & Math.Abs(k3).ToString & "^"
            End If

            ' k1·k1 is 4 to 81, so the leading term is always digits, the letter and "^", e.g.
            ' "4x^".
            wa = k1 * k2
            Select Case wa
                Case Is < -1
                    sikis2 = wa.ToString & kijiton & "^"
                Case = -1
                    sikis2 = "-" & kijiton & "^"
                Case = 0
                    sikis2 = ""
                Case = 1
                    sikis2 = kijiton & "^"
                Case Is > 1
                    sikis2 = wa.ToString & kijiton & "^"

            End Select
            ' With k4 = k3 this equals 2·k1·k3. For k1=2 and k3=-3 it is -12, appended as "-12x"
            ' because the negative value prints its own minus sign.
            wa = k1 * k4 + k2 * k3
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton
            End Select
            ' k3 squared is 1 to 81 and always positive, so the constant is always appended with
            ' "+", e.g. "+9".
            wa = k3 * k4
            Select Case wa
                Case Is < 0
                    sikis2 = sikis2 & wa.ToString
                Case = 0
                    sikis2 = sikis2
                Case Is > 0
                    sikis2 = sikis2 & "+" & wa.ToString
            End Select
            ' The answer is stored in mkota(i) and again in slot i+10 of stkota, next to the step
            ' line in slot i.
            mkota(i) = sikis2
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        ' Rows are drawn exactly as in Mon1, with "=" and the answer added only when RadioButton5
        ' is checked.
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Sum-and-difference products with k4 = -k3. The middle coefficient k1·(k3+k4) is always zero
    ''' and the constant -k3² is always negative. Example k1=5, k3=4: "(5x+4)(5x-4)" gives
    ''' "25x^-16".
    ''' </summary>
    Sub Mon3()

        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"

        For i = 1 To 10

            Dim sikis As String = ""
            Dim sikis2 As String = ""
            Dim kijiton As String = ""
            Dim kijiton2 As String = ""

            Dim wa5 As String = ""


            Select Case rnd.Next(0, 4)
                Case 0
                    kijiton = "x"
                Case 1
                    kijiton = "a"
                Case 2
                    kijiton = "y"
                Case 3
                    kijiton = "b"
            End Select

            Dim k1, k2, k3, k4, wa As Integer
            k1 = rnd.Next(2, 10)
            k2 = k1
            ' k3 is 1 to 9 with a random sign, and k4 is then set to its negative. The two factors
            ' therefore always have opposite constants, and neither constant is zero.
            k3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k3 *= -1
            End If
            k4 = -1 * k3

            Select Case k1
                Case Is < -1
                    sikis = k1.ToString & kijiton
                Case = -1
                    sikis = "-" & kijiton
                Case = 1
                    sikis = kijiton
                Case Is > 1
                    sikis = k1.ToString & kijiton
            End Select
            Select Case k2
                Case Is < -1
                    sikis2 = k2.ToString & kijiton
                Case = -1
                    sikis2 = "-" & kijiton
                Case = 1
                    sikis2 = kijiton
                Case Is > 1
                    sikis2 = k2.ToString & kijiton
            End Select
            ' Because k4 = -k3, kijiton2 and wa5 always have opposite signs. For example, k3=4
            ' gives "+4" and "-4", producing "(5x+4)(5x-4)".
            Select Case k3
                Case Is < 0
                    kijiton2 = k3.ToString
                Case = 0
                    kijiton2 = ""
                Case Is > 0
                    kijiton2 = "+" & k3.ToString
            End Select
            Select Case k4
                Case Is < 0
                    wa5 = k4.ToString
                Case = 0
                    wa5 = ""
                Case Is > 0
                    wa5 = "+" & k4.ToString
            End Select
            monst(i) = "(" & sikis & kijiton2 & ")" & "(" & sikis2 & wa5 & ")"
            ' The step states the difference of squares directly, using |k3| so the sign of k3
            ' does not matter.
            stkota(i) = "(" & sikis & ")^-" & Math.Abs(k3).ToString & "^"

            ' k1 squared becomes the leading term, e.g. 25 for k1=5 is written "25x^".
            wa = k1 * k2
            Select Case wa
                Case Is < -1
                    sikis2 = wa.ToString & kijiton & "^"
                Case = -1
                    sikis2 = "-" & kijiton & "^"
                Case = 0
                    sikis2 = ""
                Case = 1
                    sikis2 = kijiton & "^"
                Case Is > 1
                    sikis2 = wa.ToString & kijiton & "^"

            End Select
            ' This is always zero here since k4 = -k3. The Case = 0 branch leaves sikis2
            ' unchanged, so the answer has no single-letter term.
            wa = k1 * k4 + k2 * k3
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton
            End Select
            ' k3·k4 = -k3² runs from -1 to -81, so it is appended with its own minus sign, e.g.
            ' "-16".
            wa = k3 * k4
            Select Case wa
                Case Is < 0
                    sikis2 = sikis2 & wa.ToString
                Case = 0
                    sikis2 = sikis2
                Case Is > 0
                    sikis2 = sikis2 & "+" & wa.ToString
            End Select
            ' The answer fills mkota(i) and slot i+10, and slot i+20 is cleared, matching the
            ' layout used by Mon1 and Mon2.
            mkota(i) = sikis2
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Two letters, x and y or a and b, with k1 fixed at 1. Equal constants give a square, opposite
    ''' constants a difference of squares, and anything else the general product.
    ''' </summary>
    Sub mon4()

        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"

        For i = 1 To 10

            Dim sikis As String = ""
            Dim sikis2 As String = ""
            Dim kijiton As String = ""
            Dim kijiton2 As String = ""
            Dim kijiton3 As String = ""

            Dim wa6 As String = ""
            Dim wa4 As String = ""
            Dim wa3 As String = ""


            ' Only two letter pairs exist: x with y, or a with b. The first letter carries the
            ' leading term, and the second goes with the constants.
            Select Case rnd.Next(0, 2)
                Case 0
                    kijiton = "x"
                    kijiton2 = "y"
                Case 1
                    kijiton = "a"
                    kijiton2 = "b"
            End Select

            Dim k1, k2, k3, k4, wa As Integer
            ' With k1 = 1 the first letter has no coefficient, so step lines start with the bare
            ' letter, as in "x^".
            k1 = 1
            k2 = k1
            ' Both constants are 1 to 9 with random signs and, unlike in Mon1, are not redrawn
            ' when equal. The equality and opposite-sign checks below choose the form of the step
            ' line instead.
            k3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k3 *= -1
            End If
            k4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k4 *= -1
            End If
            ' k1 and k2 are both 1, so sikis and sikis2 are the bare letter, e.g. "x".
            Select Case k1
                Case Is < -1
                    sikis = k1.ToString & kijiton
                Case = -1
                    sikis = "-" & kijiton
                Case = 1
                    sikis = kijiton
                Case Is > 1
                    sikis = k1.ToString & kijiton
            End Select
            Select Case k2
                Case Is < -1
                    sikis2 = k2.ToString & kijiton
                Case = -1
                    sikis2 = "-" & kijiton
                Case = 1
                    sikis2 = kijiton
                Case Is > 1
                    sikis2 = k2.ToString & kijiton
            End Select
            ' kijiton3 is the signed second term for the problem text, and wa6 is the factor for
            ' the product term, bracketed when negative. A coefficient of ±1 is dropped: k3=-1
            ' gives "-y" and "(-y)", while k3=3 gives "+3y" and "3y".
            Select Case k3
                Case Is < -1
                    kijiton3 = k3.ToString & kijiton2
                    wa6 = "(" & kijiton3 & ")"
                Case = -1
                    kijiton3 = "-" & kijiton2
                    wa6 = "(" & kijiton3 & ")"
                Case = 1
                    kijiton3 = "+" & kijiton2
                    wa6 = kijiton2
                Case Is > 1
                    kijiton3 = "+" & k3.ToString & kijiton2
                    wa6 = k3.ToString & kijiton2
            End Select
            ' k4 gets the same forms. wa4 is signed for the problem and the sum, and wa3 is used
            ' in the product. Example k4=-5 with b gives "-5b" and "(-5b)".
            Select Case k4
                Case Is < -1
                    wa4 = k4.ToString & kijiton2
                    wa3 = "(" & wa4 & ")"
                Case = -1
                    wa4 = "-" & kijiton2
                    wa3 = "(" & wa4 & ")"
                Case = 1
                    wa4 = "+" & kijiton2
                    wa3 = kijiton2
                Case Is > 1
                    wa4 = "+" & k4.ToString & kijiton2
                    wa3 = k4.ToString & kijiton2
            End Select
            ' With equal constants, the problem is written as the square of the first factor, e.g.
            ' k3=k4=-3 gives "(x-3y)^".
            If k3 = k4 Then
                monst(i) = "(" & sikis & kijiton3 & ")^"
                If k3 < 0 Then
                    ' Stripping both signs leaves the bare term, so k3=-3 yields the step
                    ' "x^-2×3y×x+(3y)^". The minus in the middle term is written into the text
                    ' directly because k3 is negative in this branch.
                    stkota(i) = kijiton & "^" & "-2×" & kijiton3.Replace("+", "").Replace("-", "") & "×" & kijiton & "+(" & kijiton3.Replace("+", "").Replace("-", "") & ")^"
                    ' For |k3| = 1 the second term is just the letter, so it is squared without
                    ' brackets: "+y^" instead of "+(y)^".
                    If Math.Abs(k3) = 1 Then
                        stkota(i) = kijiton & "^" & "-2×" & kijiton3.Replace("+", "").Replace("-", "") & "×" & kijiton & "+" & kijiton3.Replace("+", "").Replace("-", "") & "^"
                    End If
                Else
                    ' This is the positive case of the same step, e.g. k3=2 gives
                    ' "x^+2×2y×x+(2y)^", or "x^+2×y×x+y^" once |k3| = 1 is handled below.
                    stkota(i) = kijiton & "^" & "+2×" & kijiton3.Replace("+", "").Replace("-", "") & "×" & kijiton & "+(" & kijiton3.Replace("+", "").Replace("-", "") & ")^"
                    If Math.Abs(k3) = 1 Then
                        stkota(i) = kijiton & "^" & "+2×" & kijiton3.Replace("+", "").Replace("-", "") & "×" & kijiton & "+" & kijiton3.Replace("+", "").Replace("-", "") & "^"
                    End If
                End If
            Else
                monst(i) = "(" & sikis & kijiton3 & ")(" & sikis2 & wa4 & ")"
                ' When k3 = -k4 the middle coefficient vanishes, so the step goes straight to the
                ' difference of the two squares.
                If k3 = -1 * k4 Then
                    ' Abs(k3) is written with the letter, e.g. "-(3y)^". For |k3| = 1 this would
                    ' read "(1y)^", so the next lines replace it with "-y^".
                    stkota(i) = kijiton & "^" & "-(" & Math.Abs(k3).ToString & kijiton2 & ")^"
                    If Math.Abs(k3) = 1 Then
                        stkota(i) = kijiton & "^" & "-" & kijiton2 & "^"
                    End If
                Else
                    ' Example k3=2, k4=-5 with a and b: "(a+2b)(a-5b)" gives step
                    ' "a^+(2b-5b)×a+2b×(-5b)" and answer "a^-3ab-10b^".
                    stkota(i) = kijiton & "^" & "+(" & kijiton3.Replace("+", "") & wa4 & ")×" & kijiton & "+" & wa6 & "×" & wa3
                End If
            End If
            ' k1·k2 is 1 here, so the leading term is the bare letter with "^", e.g. "x^".
            wa = k1 * k2
            Select Case wa
                Case Is < -1
                    sikis2 = wa.ToString & kijiton & "^"
                Case = -1
                    sikis2 = "-" & kijiton & "^"
                Case = 0
                    sikis2 = ""
                Case = 1
                    sikis2 = kijiton & "^"
                Case Is > 1
                    sikis2 = wa.ToString & kijiton & "^"

            End Select
            ' With k1 = k2 = 1 the middle coefficient is k3+k4, written in front of both letters,
            ' e.g. "-3ab".
            wa = k1 * k4 + k2 * k3
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton & kijiton2
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton & kijiton2
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton & kijiton2
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton & kijiton2
            End Select
            ' The constant of the product goes with the second letter squared. For example, k3=2
            ' and k4=-5 give -10, written "-10b^", while ±1 prints just the letter.
            wa = k3 * k4
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton2 & "^"
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton2 & "^"
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton2 & "^"
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton2 & "^"
            End Select
            mkota(i) = sikis2
            ' With k1 fixed at 1, a difference of squares with |k3| = 1 gives the same text for
            ' the step and the answer, e.g. "x^-y^". The answer line is then left empty so it is
            ' not printed twice.
            If stkota(i) = mkota(i) Then
                stkota(i + 10) = ""
            Else
                stkota(i + 10) = mkota(i)
            End If

            stkota(i + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Same three cases as mon4, but k1 runs from 2 to 9, so the first term carries a coefficient
    ''' and is bracketed when squared in the steps. Example k1=3, k3=k4=-2: "(3x-2y)^", step
    ''' "(3x)^-2×2y×3x+(2y)^", answer "9x^-12xy+4y^".
    ''' </summary>
    Sub Mon5()

        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"

        For i = 1 To 10

            Dim sikis As String = ""
            Dim sikis2 As String = ""
            Dim kijiton As String = ""
            Dim kijiton2 As String = ""
            Dim kijiton3 As String = ""

            Dim wa6 As String = ""
            Dim wa4 As String = ""
            Dim wa3 As String = ""


            Select Case rnd.Next(0, 2)
                Case 0
                    kijiton = "x"
                    kijiton2 = "y"
                Case 1
                    kijiton = "a"
                    kijiton2 = "b"
            End Select

            Dim k1, k2, k3, k4, wa As Integer
            ' k1 is 2 to 9 here, so sikis is a coefficient with its letter, e.g. "3x", and the
            ' step lines bracket it as "(3x)^".
            k1 = rnd.Next(2, 10)
            k2 = k1
            ' Both constants are 1 to 9 with random signs and may be equal or opposite. The
            ' branches below then pick the square, the difference of squares or the general
            ' product.
            k3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k3 *= -1
            End If
            k4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k4 *= -1
            End If
            Select Case k1
                Case Is < -1
                    sikis = k1.ToString & kijiton
                Case = -1
                    sikis = "-" & kijiton
                Case = 1
                    sikis = kijiton
                Case Is > 1
                    sikis = k1.ToString & kijiton
            End Select
            Select Case k2
                Case Is < -1
                    sikis2 = k2.ToString & kijiton
                Case = -1
                    sikis2 = "-" & kijiton
                Case = 1
                    sikis2 = kijiton
                Case Is > 1
                    sikis2 = k2.ToString & kijiton
            End Select
            ' These are the same signed and product forms as in mon4. For example, k3=-2 with y
            ' gives kijiton3 "-2y" and wa6 "(-2y)", while k3=1 gives "+y" and "y".
            Select Case k3
                Case Is < -1
                    kijiton3 = k3.ToString & kijiton2
                    wa6 = "(" & kijiton3 & ")"
                Case = -1
                    kijiton3 = "-" & kijiton2
                    wa6 = "(" & kijiton3 & ")"
                Case = 1
                    kijiton3 = "+" & kijiton2
                    wa6 = kijiton2
                Case Is > 1
                    kijiton3 = "+" & k3.ToString & kijiton2
                    wa6 = k3.ToString & kijiton2
            End Select
            Select Case k4
                Case Is < -1
                    wa4 = k4.ToString & kijiton2
                    wa3 = "(" & wa4 & ")"
                Case = -1
                    wa4 = "-" & kijiton2
                    wa3 = "(" & wa4 & ")"
                Case = 1
                    wa4 = "+" & kijiton2
                    wa3 = kijiton2
                Case Is > 1
                    wa4 = "+" & k4.ToString & kijiton2
                    wa3 = k4.ToString & kijiton2
            End Select
            ' With equal constants, the problem is written as a square, e.g. k1=3, k3=k4=-2 gives
            ' "(3x-2y)^".
            If k3 = k4 Then
                monst(i) = "(" & sikis & kijiton3 & ")^"
                If k3 < 0 Then
                    stkota(i) = "(" & sikis & ")^" & "-2×" & kijiton3.Replace("-", "").Replace("+", "") & "×" & sikis & "+(" & kijiton3.Replace("-", "").Replace("+", "") & ")^"
                    ' For |k3| = 1 the bare letter is squared without brackets, e.g. k3=-1 gives
                    ' "(3x)^-2×y×3x+y^".
                    If Math.Abs(k3) = 1 Then
                        stkota(i) = "(" & sikis & ")^" & "-2×" & kijiton3.Replace("-", "").Replace("+", "") & "×" & sikis & "+" & kijiton3.Replace("-", "").Replace("+", "") & "^"
                    End If
                Else
                    stkota(i) = "(" & sikis & ")^" & "+2×" & kijiton3.Replace("-", "").Replace("+", "") & "×" & sikis & "+(" & kijiton3.Replace("-", "").Replace("+", "") & ")^"
                    If Math.Abs(k3) = 1 Then
                        stkota(i) = "(" & sikis & ")^" & "+2×" & kijiton3.Replace("-", "").Replace("+", "") & "×" & sikis & "+" & kijiton3.Replace("-", "").Replace("+", "") & "^"
                    End If
                End If
            Else
                monst(i) = "(" & sikis & kijiton3 & ")(" & sikis2 & wa4 & ")"
                ' Opposite constants give a difference of squares: (3x+2y)(3x-2y) has step
                ' "(3x)^-(2y)^" and answer "9x^-4y^".
                If k3 = -1 * k4 Then
                    stkota(i) = "(" & sikis & ")^-(" & kijiton3.Replace("-", "").Replace("+", "") & ")^"
                    ' With |k3| = 1 the second square is just the letter, e.g. "(3x)^-y^".
                    If Math.Abs(k3) = 1 Then
                        stkota(i) = "(" & sikis & ")^-" & kijiton3.Replace("-", "").Replace("+", "") & "^"
                    End If
                Else
                    ' This is the general product. Example k1=3, k3=2, k4=-5 with x and y gives
                    ' the step "(3x)^+(2y-5y)×3x+2y×(-5y)" and the answer "9x^-9xy-10y^".
                    stkota(i) = "(" & sikis & ")^+(" & kijiton3.Replace("+", "") & wa4 & ")×" & sikis & "+" & wa6 & "×" & wa3
                End If
            End If
            ' k1 squared, 4 to 81, gives the leading term, e.g. "9x^" for k1=3.
            wa = k1 * k2
            Select Case wa
                Case Is < -1
                    sikis2 = wa.ToString & kijiton & "^"
                Case = -1
                    sikis2 = "-" & kijiton & "^"
                Case = 0
                    sikis2 = ""
                Case = 1
                    sikis2 = kijiton & "^"
                Case Is > 1
                    sikis2 = wa.ToString & kijiton & "^"

            End Select
            ' The middle coefficient is k1·(k3+k4), followed by both letters. For example,
            ' 3×(-5)+3×2 = -9 becomes "-9xy", and opposite constants give zero, so nothing is
            ' added.
            wa = k1 * k4 + k2 * k3
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton & kijiton2
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton & kijiton2
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton & kijiton2
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton & kijiton2
            End Select
            ' The constant k3·k4 belongs to the second letter squared. A product of ±1 prints just
            ' the letter, as in "-y^".
            wa = k3 * k4
            Select Case wa
                Case Is < -1
                    sikis2 = sikis2 & wa.ToString & kijiton2 & "^"
                Case = -1
                    sikis2 = sikis2 & "-" & kijiton2 & "^"
                Case = 0
                    sikis2 = sikis2
                Case = 1
                    sikis2 = sikis2 & "+" & kijiton2 & "^"
                Case Is > 1
                    sikis2 = sikis2 & "+" & wa.ToString & kijiton2 & "^"
            End Select
            ' The answer is stored in mkota(i), and slot i+10 receives it unless it matches the
            ' step line, using the same comparison as mon4.
            mkota(i) = sikis2
            If stkota(i) = mkota(i) Then
                stkota(i + 10) = ""
            Else
                stkota(i + 10) = mkota(i)
            End If
            stkota(i + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
End Class
