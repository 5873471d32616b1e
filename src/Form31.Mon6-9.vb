' Builds ten-problem worksheets for expanding products of two binomials, one method per problem
' style. Each MonN calls syoki, sets miti(1) and clears a 600×610 area through g. Then, for z = 1
' to 10, it draws random coefficients and stores the problem text in monst(z), the expanded answer
' in mkota(z), and intermediate forms in stkota(z), stkota(z+10) and stkota(z+20). It ends by
' drawing the heading and the ten rows with Gyou2 and assigning img to PictureBox1. Fractions are
' written as #numerator/denominator# and reduced by scanning divisors upward, keeping the last one
' that divides both parts.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Math
Partial Public Class Form31
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Integer version: each problem is the product (c·x+b)(d·x+a), with c fixed at 1 and d equal
    ''' to 1 or -1, so the leading coefficient of the expansion is ±1.
    ''' </summary>
    Public Sub Mon6()
        'instanceの初期化    問題作成2
        syoki()
        ' Mon6 stores 1 in miti(1), where Mon7, Mon8 and Mon9 store 2.
        miti(1) = 1
        ' The white fill covers every row drawn below: the heading at y 0 and ten rows from y 55
        ' to y 550.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        ' Each pass builds problem z completely and writes its slots in monst, mkota and stkota.
        ' Slots z+10 and z+20 never collide with another problem, because z runs only from 1 to
        ' 10.
        For z As Integer = 1 To 10

            Dim mm As String = ""
            Dim nn As String = ""
            Dim kk As String = ""
            Dim pp As String = ""
            Dim qq As String = ""
            Dim ss As String = ""
            Dim tt As String = ""
            Dim ww As String = ""
            Dim xx As String = ""
            Dim vv As String = ""
            Dim uu As String = ""
            Dim oo As String = ""

            ' The variable is always x here. Mon7 to Mon9 pick it at random.
            kk = "x"
            Dim a, b, c, d, e As Integer
            '    (ax+b)(cx+d)
            a = rnd.Next(1, 10)
            ' rnd.Next(1, 10) yields 1 to 9, so a lands in -9..-1 or 1..9 and is never zero.
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If

            c = 1

            ' d can only become -1 when a is positive. With negative a, d stays 1, so a factor
            ' like (a-x) with negative a is never produced.
            If a > 0 Then
                If rnd.Next(0, 2) < 1 Then
                    d = c
                Else
                    d = -1 * c
                End If
            Else
                d = c
            End If


            ' b has the same range as a: nonzero, between -9 and 9.
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            mm = kk

            ' nn is the variable part of the second factor, carrying the sign of d.
            If d = -1 Then
                nn = "-" & kk
            ElseIf d = 1 Then
                nn = kk
            End If

            ' Because b and a are never zero, exactly one case in each Select runs. pp and qq
            ' therefore always get an explicit sign.
            Select Case b
                Case Is < 0
                    pp = b.ToString
                Case Is > 0
                    pp = "+" & b.ToString
            End Select

            Select Case a
                Case Is < 0
                    qq = a.ToString
                Case Is > 0
                    qq = "+" & a.ToString
            End Select

            'x^
            e = c * d
            If e = -1 Then
                vv = "-" & kk & "^"
                uu = kk & "^"
            ElseIf e = 1 Then
                vv = kk & "^"
                uu = "-" & kk & "^"
            End If
            'x
            e = c * a + d * b
            Select Case e
                Case Is < -1
                    vv = vv & e.ToString & kk
                    uu = uu & "+" & (-1 * e).ToString & kk
                Case Is = -1
                    vv = vv & "-" & kk
                    uu = uu & "+" & kk
                Case Is = 0
                    vv = vv & ""
                    uu = uu & ""
                Case Is = 1
                    vv = vv & "+" & kk
                    uu = uu & "-" & kk
                Case Is > 1
                    vv = vv & "+" & e.ToString & kk
                    uu = uu & "-" & e.ToString & kk
            End Select
            '定数項

            e = b * a
            Select Case e
                Case Is < 0
                    vv = vv & e.ToString
                    uu = uu & "+" & (-1 * e).ToString
                Case Is > 0
                    vv = vv & "+" & e.ToString
                    uu = uu & "-" & e.ToString
            End Select

            ' mkota(z) holds the expanded form whichever branch below builds the problem text.
            mkota(z) = vv


            ' This is the perfect-square case. It needs a=b and d=1, since c is 1.
            If a = b And c = d Then

                ' These first strings are replaced below. c is always 1 and b is never zero, so
                ' exactly one of the next two blocks runs.
                oo = "(" & mm & pp & ")^"

                If b < 0 Then
                    stkota(z) = mm & "^-2×" & mm & "+" & pp.Replace("-", "").Replace("+", "") & "^"
                Else
                    stkota(z) = mm & "^+2×" & mm & "+" & pp.Replace("-", "").Replace("+", "") & "^"
                End If
                stkota(z + 10) = vv
                stkota(z + 20) = ""

                ' Example with b=4: the problem reads "(4+x)^", the first step "(x+4)^", the
                ' second "x^+2×4×x+4^", and the third is the expansion vv.
                If c > 0 And b > 0 Then
                    oo = "(" & b.ToString & "+x)^"
                    stkota(z) = "(x+" & b.ToString & ")^"
                    stkota(z + 10) = "x^+2×" & b.ToString & "×x+" & b.ToString & "^"

                    stkota(z + 20) = vv
                End If

                ' Example with b=-3: the problem reads "(-3+x)^", which is rewritten as "(x-3)^".
                ' Abs drops the sign in the middle-term and square steps.
                If c > 0 And b < 0 Then
                    oo = "(" & b.ToString & "+x)^"
                    stkota(z) = "(x-" & Abs(b).ToString & ")^"
                    stkota(z + 10) = "x^-2×" & Abs(b).ToString & "×x+" & Abs(b).ToString & "^"
                    stkota(z + 20) = vv
                End If
            Else


                ' xx is the first factor as shown in the problem and ss the form with x first. A
                ' positive constant is shown before x, and a negative one after it.
                Select Case c
                    Case Is > 0
                        Select Case b
                            Case Is > 0
                                xx = "(" & b.ToString & "+x)"
                                ss = "(x+" & b.ToString & ")"
                        End Select
                End Select
                Select Case c
                    Case Is > 0
                        Select Case b
                            Case Is < 0
                                xx = "(" & mm & pp & ")"
                                ss = (xx)
                        End Select
                End Select


                ' ww and tt do the same for the second factor. With d=-1 and a=3, the problem
                ' shows "(3-x)" and tt takes out the minus as "-(x-3)".
                Select Case d
                    Case Is > 0
                        Select Case a
                            Case Is > 0
                                ww = "(" & a.ToString & "+x)"
                                tt = "(x+" & a.ToString & ")"
                        End Select
                End Select
                Select Case d
                    Case Is > 0
                        Select Case a
                            Case Is < 0
                                ww = "(" & nn & qq & ")"
                                tt = (ww)
                        End Select
                End Select
                Select Case d
                    Case Is < 0
                        Select Case a
                            Case Is > 0
                                ww = "(" & a.ToString & "-x)"
                                tt = "-(x-" & a.ToString & ")"
                        End Select
                End Select

                ' Default layout: the problem is xx&ww, the first step the reordered factors, the
                ' second step the answer, and the third slot is empty.
                oo = xx & ww
                stkota(z) = tt & ss
                stkota(z + 10) = vv
                stkota(z + 20) = ""

                ' Example a=3, d=-1, b=2: the problem is "(2+x)(3-x)", step one "-(x-3)(x+2)",
                ' step two "-(x^-x-6)" built from uu, and step three vv, "-x^+x+6".
                If d < 0 And a > 0 Then
                    oo = xx & ww
                    stkota(z) = tt & ss
                    stkota(z + 10) = "-(" + uu + ")"
                    stkota(z + 20) = vv
                End If

                If d < 0 And a < 0 Then
                    oo = "-" & xx & "(" & (-1 * a).ToString & "+x)"
                    stkota(z) = "-" & ss & "(x" & a.ToString & ")"
                    stkota(z + 10) = "-(" + uu + ")"
                    stkota(z + 20) = vv
                End If


                ' When both constants are negative, the problem is rewritten with a leading minus.
                ' For b=-3 and a=-4 it shows "-(x-3)(4-x)", and step one restates it as
                ' "(x-3)(x-4)"; these are equal because -(4-x) = x-4.
                If c > 0 And b < 0 And d > 0 And a < 0 Then
                    oo = "-(x" & b.ToString & ")(" & (-1 * a).ToString & "-x)"
                    stkota(z) = "(x" & b.ToString & ")(x" & a.ToString & ")"
                    stkota(z + 10) = vv
                    stkota(z + 20) = ""
                End If

            End If

            ' oo holds the problem text from whichever branch above set it last.
            monst(z) = oo
        Next
        ' The heading is drawn at size 15. Problem rows are 55 pixels apart at size 30, each
        ' prefixed with its number in parentheses.
        Gyou2(0, 0, monst(0), 15)
        For i14 As Integer = 1 To 10
            ' When RadioButton5 is checked, each row also shows "=" followed by the expanded
            ' answer, so the same problems can be drawn with or without answers.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14) & "=" & mkota(i14), 30)
            Else
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14), 30)
            End If
        Next
        ' The drawing done through g is shown by assigning the shared img to PictureBox1.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Fraction version: both constants are fractions in lowest terms with a denominator from 2 to
    ''' 10 that is not 1 after reduction. The variable coefficient in both factors is 1.
    ''' </summary>
    Public Sub Mon7()
        'instanceの初期化   問題作成3
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"


        For z As Integer = 1 To 10

            Dim mm As String = ""
            Dim nn As String = ""
            Dim kk As String = ""
            Dim pp As String = ""
            Dim qq As String = ""
            Dim ss As String = ""
            Dim oo As String = ""
            Dim ww As String = ""
            Dim xx As String = ""
            Dim vv As String = ""
            Dim uu As String = ""

            Dim a, b, c, d, e, f, h, i, j As Integer


            ' The variable letter is chosen once per problem and used in both the problem and the
            ' answer.
            Select Case rnd.Next(0, 4)
                Case 0
                    kk = "x"
                Case 1
                    kk = "a"
                Case 2
                    kk = "y"
                Case 3
                    kk = "b"
            End Select
            '(ax+b)(cx+d)
            c = 1
            d = 1

            ' Draws b/h and reduces it by the largest common divisor up to 10. That bound is
            ' enough because |b| ≤ 9 and h ≤ 10. A negative b still tests correctly, since only a
            ' zero remainder matters.
            Do
                b = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    b = -1 * b
                End If
                h = rnd.Next(2, 11)
                e = b
                i = h
                j = 1
                For y As Integer = 1 To 10
                    If e Mod y = 0 And i Mod y = 0 Then
                        j = y
                    End If
                Next
                ' "/" gives a Double here. j divides exactly, so the value stored back into the
                ' Integer is exact. Example: -6/4 gives j=2 and -3/2, while 4/2 reduces to 2/1 and
                ' is redrawn by Loop Until.
                e = e / j
                i = i / j
                b = e
                h = i
            Loop Until i <> 1

            ' nn is the signed fraction that follows the variable in the factor. uu is the same
            ' value for use in a product: unsigned when positive, and wrapped in the Í and Ì
            ' characters when negative.
            If (e < 0) Then
                nn = "-#" & Abs(e).ToString & "/" & i.ToString & "#"
                uu = "Í-#" & Abs(e).ToString & "/" & i.ToString & "#Ì"
            Else
                nn = "+#" & Abs(e).ToString & "/" & i.ToString & "#"
                uu = nn.Replace("+", "")
            End If


            ' The second constant a/f is drawn and reduced the same way, and also must not reduce
            ' to a whole number.
            Do
                a = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    a = -1 * a
                End If
                f = rnd.Next(2, 11)
                e = a
                i = f
                j = 1
                For y As Integer = 1 To 10
                    If e Mod y = 0 And i Mod y = 0 Then
                        j = y
                    End If
                Next
                e = e / j
                i = i / j
                a = e
                f = i
            Loop Until i <> 1


            ' oo and ww play the roles of nn and uu for the second constant.
            If e < 0 Then
                oo = "-#" & Abs(e).ToString & "/" & i.ToString & "#"
                ww = "Í-#" & Abs(e).ToString & "/" & i.ToString & "#Ì"
            Else
                oo = "+#" & Abs(e).ToString & "/" & i.ToString & "#"
                ww = oo.Replace("+", "")
            End If

            ' Equal fractions give a square problem. stkota(z) becomes the variable squared, plus
            ' or minus 2 times |b/h| times the variable, plus the square of |b/h|.
            If b = a And h = f Then
                xx = "Í" & kk & nn & "ÌÒ"
                If b < 0 Then
                    stkota(z) = kk & "^-2×" & nn.Replace("+", "").Replace("-", "") & "×" & kk & "+Í" & nn.Replace("+", "").Replace("-", "") & "ÌÒ"
                Else
                    stkota(z) = kk & "^+2×" & nn.Replace("+", "").Replace("-", "") & "×" & kk & "+Í" & nn.Replace("+", "").Replace("-", "") & "ÌÒ"
                End If
            Else
                xx = "Í" & kk & nn & "ÌÍ" & kk & oo & "Ì"
                ' Opposite fractions give a difference of squares. The middle term cancels, so the
                ' step is just the variable squared minus the fraction squared.
                If b = -1 * a And h = f Then
                    stkota(z) = kk & "^-Í" & nn.Replace("+", "").Replace("-", "") & "ÌÒ"
                Else
                    ' In the general case the step shows the variable squared, plus the sum of the
                    ' two fractions times the variable, plus their product uu×ww.
                    stkota(z) = kk & "^+Í" & nn.Replace("+", "") & oo & "Ì×" & kk & "+" & uu & "×" & ww
                End If
            End If
            vv = kk & "^"
            ' The variable coefficient is b/h + a/f = (b·f + a·h)/(f·h). Because f·h ≤ 100,
            ' scanning to 100 finds the full common divisor. Example: -3/4 and 1/2 give e=-2, i=8,
            ' j=2, so vv gains "-#1/4#" and the variable.
            e = b * f + a * h
            i = f * h
            j = 1
            For y As Integer = 1 To 100
                If e Mod y = 0 And i Mod y = 0 Then
                    j = y
                End If
            Next
            e = e / j
            i = i / j
            ' A zero sum is divisible by every y, so j ends equal to i and i becomes 1. That sends
            ' it to this branch, which appends nothing. Example: 1/2 + 1/2 gives 4/4, which
            ' reduces to 1, so "+" and the variable are appended.
            If i = 1 Then
                Select Case e
                    Case Is < -1
                        vv = vv & e.ToString & kk
                    Case Is = -1
                        vv = vv & "-" & kk
                    Case Is = 0
                        vv = vv & ""
                    Case Is = 1
                        vv = vv & "+" & kk
                    Case Is > 1
                        vv = vv & "+" & e.ToString & kk
                End Select
            Else
                If e = 0 Then
                    vv = vv & ""
                Else
                    If e < 0 Then
                        vv = vv & "-#" & Abs(e).ToString & "/" & i.ToString & "#" & kk
                    Else
                        vv = vv & "+#" & Abs(e).ToString & "/" & i.ToString & "#" & kk
                    End If
                End If
            End If


            ' The constant term is (b·a)/(h·f). It is never zero because neither constant is zero.
            ' Example: -3/4 · 1/2 gives -3/8, so "-#3/8#" is appended.
            e = b * a
            i = h * f
            j = 1
            For y As Integer = 1 To 100
                If e Mod y = 0 And i Mod y = 0 Then
                    j = y
                End If
            Next
            e = e / j
            i = i / j
            If i = 1 Then
                Select Case e
                    Case Is < 0
                        vv = vv & e.ToString
                    Case Is = 0
                        vv = vv & ""
                    Case Is > 0
                        vv = vv & "+" & e.ToString
                End Select
            Else
                If e = 0 Then
                    vv = vv & ""
                Else
                    If e < 0 Then
                        vv = vv & "-#" & Abs(e).ToString & "/" & i.ToString & "#"
                    Else
                        vv = vv & "+#" & Abs(e).ToString & "/" & i.ToString & "#"
                    End If
                End If
            End If

            ' The expanded answer fills both mkota(z) and the second step, and the third step is
            ' left empty.
            monst(z) = xx
            mkota(z) = vv
            stkota(z + 10) = vv
            stkota(z + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For i14 As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14) & "=" & mkota(i14), 30)
            Else
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Perfect-square version: the second constant is copied from the first, so every problem is
    ''' the square of the variable plus one non-integer fraction.
    ''' </summary>
    Public Sub Mon8()
        'instanceの初期化   問題作成3
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"


        For z As Integer = 1 To 10

            Dim kk As String = ""
            Dim ll As String = ""
            Dim mm As String = ""
            Dim nn As String = ""
            Dim oo As String = ""
            Dim pp As String = ""
            Dim qq As String = ""
            Dim rr As String = ""
            Dim ss As String = ""


            Dim a, b, c, d, e, f, h, i, j As Integer


            Select Case rnd.Next(0, 4)
                Case 0
                    mm = "x"
                Case 1
                    mm = "a"
                Case 2
                    mm = "y"
                Case 3
                    mm = "b"
            End Select
            '(ax+b)(cx+d)
            c = 1
            d = 1

            Do
                b = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    b = -1 * b
                End If
                h = rnd.Next(2, 11)
                e = b
                i = h
                j = 1
                For y As Integer = 1 To 10
                    If e Mod y = 0 And i Mod y = 0 Then
                        j = y
                    End If
                Next
                ' Only e and i are reduced. b and h keep their drawn values, so nn shows lowest
                ' terms while the expansion below works from the unreduced pair. The later
                ' reductions still give the same result.
                e = e / j
                i = i / j

            Loop Until i <> 1

            If (e < 0) Then
                nn = "-#" & Abs(e).ToString & "/" & i.ToString & "#"
            Else
                nn = "+#" & Abs(e).ToString & "/" & i.ToString & "#"
            End If


            ' Copying b and h into a and f makes both factors identical, so the first branch of
            ' the next If is taken.
            a = b
            f = h
            oo = nn

            If b = a And h = f Then
                ss = "Í" & mm & nn & "ÌÒ"

                If b < 0 Then
                    stkota(z) = mm & "^-2×" & nn.Replace("+", "").Replace("-", "") & "×" & mm & "+Í" & nn.Replace("+", "").Replace("-", "") & "ÌÒ"
                Else
                    stkota(z) = mm & "^+2×" & nn.Replace("+", "").Replace("-", "") & "×" & mm & "+Í" & nn.Replace("+", "").Replace("-", "") & "ÌÒ"
                End If


            Else
                ss = "Í" & mm & nn & "ÌÍ" & mm & oo & "Ì"

            End If

            rr = mm & "^"
            ' The middle coefficient is 2b/h, computed as 2·b·h/h². Since h² ≤ 100, scanning to
            ' 100 covers the divisor. Example: b=-6, h=4 gives -48/16, which reduces to -3/1, so
            ' "-3" and the variable are appended; nn had shown "-#3/2#".
            e = b * f + a * h
            i = f * h
            j = 1
            For y As Integer = 1 To 100
                If e Mod y = 0 And i Mod y = 0 Then
                    j = y
                End If
            Next
            e = e / j
            i = i / j
            If i = 1 Then
                Select Case e
                    Case Is < -1
                        rr = rr & e.ToString & mm
                    Case Is = -1
                        rr = rr & "-" & mm
                    Case Is = 0
                        rr = rr & ""
                    Case Is = 1
                        rr = rr & "+" & mm
                    Case Is > 1
                        rr = rr & "+" & e.ToString & mm
                End Select
            Else
                If e = 0 Then
                    rr = rr & ""
                Else
                    If e < 0 Then
                        rr = rr & "-#" & Abs(e).ToString & "/" & i.ToString & "#" & mm
                    Else
                        rr = rr & "+#" & Abs(e).ToString & "/" & i.ToString & "#" & mm
                    End If
                End If
            End If


            ' The constant term is b²/h². With b=-6 and h=4 it is 36/16, which reduces by 4 to
            ' 9/4.
            e = b * a
            i = h * f
            j = 1
            For y As Integer = 1 To 100
                If e Mod y = 0 And i Mod y = 0 Then
                    j = y
                End If
            Next
            e = e / j
            i = i / j
            If i = 1 Then
                Select Case e
                    Case Is < 0
                        rr = rr & e.ToString
                    Case Is = 0
                        rr = rr & ""
                    Case Is > 0
                        rr = rr & "+" & e.ToString
                End Select
            Else
                If e = 0 Then
                    rr = rr & ""
                Else
                    If e < 0 Then
                        rr = rr & "-#" & Abs(e).ToString & "/" & i.ToString & "#"
                    Else
                        rr = rr & "+#" & Abs(e).ToString & "/" & i.ToString & "#"
                    End If
                End If
            End If

            ' stkota(z) was set in the square branch above. The answer goes to mkota(z) and to the
            ' second step.
            monst(z) = ss
            mkota(z) = rr
            stkota(z + 10) = rr
            stkota(z + 20) = ""
        Next

        Gyou2(0, 0, monst(0), 15)
        For i14 As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14) & "=" & mkota(i14), 30)
            Else
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Fractional-coefficient version: each problem is (c/d·v + b/j)(c/d·v + a/i), with the same
    ''' positive leading fraction in both factors. The outer loop redraws all three fractions until
    ''' the reduced variable coefficient has numerator and denominator below 100.
    ''' </summary>
    Public Sub Mon9()
        'instanceの初期化   問題作成4
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"


        For z As Integer = 1 To 10

            Dim kk As String = ""
            Dim ll As String = ""
            Dim mm As String = ""
            Dim nn As String = ""
            Dim oo As String = ""
            Dim pp As String = ""
            Dim qq As String = ""
            Dim rr As String = ""
            Dim ss As String = ""
            Dim tt As String = ""
            Dim uu As String = ""
            Dim vv As String = ""
            Dim ww As String = ""


            Dim a, b, c, d, e, f, h, i, j, k, l As Integer

            Select Case rnd.Next(0, 4)
                Case 0
                    nn = "x"
                Case 1
                    nn = "a"
                Case 2
                    nn = "y"
                Case 3
                    nn = "b"
            End Select

            Do
                ' The leading fraction c/d uses c from 1 to 9 and d from 2 to 10. It is reduced
                ' and redrawn until it is not a whole number.
                Do
                    c = rnd.Next(1, 10)
                    d = rnd.Next(2, 11)
                    h = c
                    k = d
                    l = 1
                    For y As Integer = 1 To 10
                        If h Mod y = 0 And k Mod y = 0 Then
                            l = y
                        End If
                    Next
                    c = h / l
                    d = k / l
                Loop Until d <> 1
                ' f/e keeps a copy of c/d for writing the second factor.
                f = c
                e = d

                ' The two constants b/j and a/i are drawn exactly as in Mon7. qq/ww and rr/vv are
                ' their signed and product forms.
                Do
                    b = rnd.Next(1, 10)
                    If (rnd.Next(0, 2) < 1) Then
                        b = -1 * b
                    End If
                    j = rnd.Next(2, 11)
                    h = b
                    k = j
                    l = 1
                    For y As Integer = 1 To 10
                        If h Mod y = 0 And k Mod y = 0 Then
                            l = y
                        End If
                    Next
                    h = h / l
                    k = k / l
                    b = h
                    j = k
                Loop Until k <> 1

                If h < 0 Then
                    qq = "-#" & Abs(h).ToString & "/" & k.ToString & "#"
                    ww = "Í" & qq & "Ì"
                Else
                    qq = "+#" & Abs(h).ToString & "/" & k.ToString & "#"
                    ww = qq.Replace("+", "")
                End If

                Do
                    a = rnd.Next(1, 10)
                    If (rnd.Next(0, 2) < 1) Then
                        a = -1 * a
                    End If
                    i = rnd.Next(2, 11)
                    h = a
                    k = i
                    l = 1
                    For y As Integer = 1 To 10
                        If h Mod y = 0 And k Mod y = 0 Then
                            l = y
                        End If
                    Next
                    h = h / l
                    k = k / l
                    a = h
                    i = k
                Loop Until k <> 1
                If h < 0 Then
                    rr = "-#" & Abs(h).ToString & "/" & k.ToString & "#"
                    vv = "Í" & rr & "Ì"
                Else
                    rr = "+#" & Abs(h).ToString & "/" & k.ToString & "#"
                    vv = rr.Replace("+", "")
                End If

                ' The square, difference-of-squares and general steps match Mon7, with the
                ' variable replaced by the leading fraction times the variable.
                If b = a And j = i Then
                    uu = "Í" & "#" & c.ToString & "/" & d.ToString & "#" & nn & qq & "ÌÒ"
                    If b < 0 Then
                        stkota(z) = "Í" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "ÌÒ-2×" & qq.Replace("+", "").Replace("-", "") & "×" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "+Í" & qq.Replace("+", "").Replace("-", "") & "ÌÒ"
                    Else
                        stkota(z) = "Í" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "ÌÒ+2×" & qq.Replace("+", "").Replace("-", "") & "×" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "+Í" & qq.Replace("+", "").Replace("-", "") & "ÌÒ"
                    End If
                Else
                    uu = "Í" & "#" & c.ToString & "/" & d.ToString & "#" & nn & qq & "ÌÍ" & "#" & f.ToString & "/" & e.ToString & "#" & nn & rr & "Ì"

                    If b = -1 * a And j = i Then
                        stkota(z) = "Í" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "ÌÒ-Í" & qq.Replace("+", "").Replace("-", "") & "ÌÒ"
                    Else
                        stkota(z) = "Í" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "ÌÒ+Í" & qq.Replace("+", "") & rr & "Ì×" & "#" & c.ToString & "/" & d.ToString & "#" & nn & "+" & ww & "×" & vv
                    End If

                End If

                ' c and d are coprime, so c² and d² are coprime too. The squared coefficient is
                ' therefore already in lowest terms.
                tt = "#" & (c * c).ToString & "/" & (d * d).ToString & "#" & nn & "^"

                ' The variable coefficient is (b/j + a/i)·c/d = (b·i + a·j)·c/(i·j·d). Because
                ' i·j·d ≤ 1000, scanning to 1000 covers it. Example: 1/2, 1/3, 1/4 give h=7, k=24.
                ' The loop exits only when h < 100 and k < 100, a bound that any negative h meets.
                h = (b * i + a * j) * c
                k = i * j * d
                l = 1
                For y As Integer = 1 To 1000
                    If h Mod y = 0 And k Mod y = 0 Then
                        l = y
                    End If
                Next
                h = h / l
                k = k / l
            Loop Until h < 100 And k < 100


            ' As in Mon7, a zero middle coefficient leaves k at 1 and appends nothing.
            If k = 1 Then
                Select Case h
                    Case Is < -1
                        tt = tt & h.ToString & nn
                    Case Is = -1
                        tt = tt & "-" & nn
                    Case Is = 0
                        tt = tt & ""
                    Case Is = 1
                        tt = tt & "+" & nn
                    Case Is > 1
                        tt = tt & "+" & h.ToString & nn
                End Select
            Else
                If h = 0 Then
                    tt = tt & ""
                Else
                    If h < 0 Then
                        tt = tt & "-" & "#" & Abs(h).ToString & "/" & k.ToString & "#" & nn
                    Else
                        tt = tt & "+" & "#" & Abs(h).ToString & "/" & k.ToString & "#" & nn
                    End If
                End If
            End If


            ' The constant term is (b·a)/(j·i) and does not involve c/d. Example: 1/3 · 1/4 gives
            ' 1/12, so "+#1/12#" is appended.
            h = b * a
            k = j * i
            l = 1
            For y As Integer = 1 To 100
                If h Mod y = 0 And k Mod y = 0 Then
                    l = y
                End If
            Next
            h = h / l
            k = k / l
            If k = 1 Then
                Select Case h
                    Case Is < 0
                        tt = tt & h.ToString
                    Case Is = 0
                        tt = tt & ""
                    Case Is > 0
                        tt = tt & "+" & h.ToString
                End Select
            Else
                If h = 0 Then
                    tt = tt & ""
                Else
                    If h < 0 Then
                        tt = tt & "-" & "#" & Abs(h).ToString & "/" & k.ToString & "#"
                    Else
                        tt = tt & "+" & "#" & Abs(h).ToString & "/" & k.ToString & "#"
                    End If
                End If
            End If

            ' uu is the problem text, and tt is both the answer and the second step.
            monst(z) = uu
            mkota(z) = tt
            stkota(z + 10) = tt
            stkota(z + 20) = ""
        Next

        ' Drawing and publishing work the same way as in Mon6, Mon7 and Mon8.
        Gyou2(0, 0, monst(0), 15)
        For i14 As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14) & "=" & mkota(i14), 30)
            Else
                Gyou2(0, 55 * (i14 - 1) + 55, "(" & i14.ToString & ") " & monst(i14), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

End Class
