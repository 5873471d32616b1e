Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Builds one factored-form quadratic problem. It picks a letter s, nonzero integers a and b,
    ''' and a nonzero multiplier d, then writes the expanded form of d(s+a)(s+b)=0 into monst0 and
    ''' its roots into mkota0. It writes three solving steps into stkota0 to stkota2 and leaves
    ''' stkota3 empty.
    ''' </summary>
    Sub Mojis57()
        mkind0 = 4

        syoki()
        miti(1) = 4

        ' monst(0) gets the fixed instruction line asking to solve the quadratic equation, while
        ' the equation itself is stored in monst0 further down.
        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d As Integer
        Dim bb, ab, ap, mp As String
        Dim s As String = ""

        bb = ""
        ab = ""
        ap = ""
        mp = ""

        Dim abp, bbp, amp As String

        abp = ""
        bbp = ""
        amp = ""

        ' The chosen letter only appears in the output strings and never enters the arithmetic, so
        ' an s of "a" does not clash with the integer a.
        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        ' The loop ends only when |a| ≠ |b|. This keeps the roots -a and -b distinct and makes a+b
        ' nonzero, so the s term of s^ + (a+b)s + ab never drops out.
        Do
            a = rnd.Next(1, 10)
            ' The coin flip on rnd.Next(0, 2) negates a, so a ends in -9..-1 or 1..9 and is never
            ' 0. b and d below are drawn the same way.
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
        Loop While Math.Abs(a) = Math.Abs(b)

        ' d scales every coefficient of the expanded equation, so the roots depend on a and b
        ' alone and d only changes how the problem looks.
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If

        ' A d of 1 becomes 10, so a positive leading coefficient is never 1. A d of -1 is kept and
        ' prints as "-s^".
        If d = 1 Then
            d = 10
        End If

        Select Case d
            Case Is < -1
                ' The "^" with no exponent marks the square in the output text, so mp starts like
                ' "4x^" or "-2x^".
                mp = d.ToString + s + "^"
            Case -1
                mp = "-" + s + "^"
            Case 1
                mp = s + "^"
            Case Is > 1
                mp = d.ToString + s + "^"
        End Select

        ' Expanding d(s+a)(s+b) gives d·s^ + d(a+b)s + d·a·b. Example: a=2, b=-3, d=4 gives
        ' "4x^-4x-24=0" with roots x=-2, x=3.
        c = (a + b) * d

        ' A coefficient of -1 or 1 drops its digit, so c = 1 writes "+x". A negative c carries its
        ' own minus from ToString, and a positive c gets an explicit "+" because it follows the
        ' leading term. Example: a=-1, b=4, d=-2 gives c=3*(-2)=-6 and appends "-6x".
        Select Case c
            Case Is < -1
                mp = mp + c.ToString + s

            Case -1
                mp = mp + "-" + s

            Case 0
                mp = mp + ""
            Case 1
                mp = mp + "+" + s

            Case Is > 1
                mp = mp + "+" + c.ToString + s

        End Select

        ' a, b and d are all nonzero, so the constant term here is never 0.
        c = a * b * d
        ' Continuing the example a=-1, b=4, d=-2: the constant is -1*4*(-2)=8, so mp becomes
        ' "-2x^-6x+8", and after "=0" the roots are x=1 and x=-4.
        Select Case c
            Case Is < 0
                mp = mp + c.ToString
            Case 0
                mp = mp + ""
            Case Is > 0
                mp = mp + "+" + c.ToString
        End Select

        mp = mp + "=0"

        ' Each factor is (s+a) or (s+b), so the roots are the negated values of a and b.
        amp = s + "=" + (-1 * a).ToString + ", " + s + "=" + (-1 * b).ToString

        ' monst0 holds the expanded equation and mkota0 the roots. The factor strings below are
        ' built from the same a and b, so all outputs describe one equation.
        monst0 = mp
        mkota0 = amp

        ' ab and bb are the two factors as text, s followed by the signed number. Example: a=-1
        ' and b=4 give "x-1" and "x+4".
        Select Case a
            Case Is < 0
                ab = s + a.ToString
            Case 0
                ab = s
            Case Is > 0
                ab = s + "+" + a.ToString
        End Select

        Select Case b
            Case Is < 0
                bb = s + b.ToString
            Case 0
                bb = s
            Case Is > 0
                bb = s + "+" + b.ToString
        End Select

        ' d is written with ToString in every case, so d=-1 shows as "-1(...)" and d=10 as
        ' "10(...)". stkota1 sets each factor to zero with the two equations joined by a
        ' full-width comma, and stkota2 repeats the roots text.
        stkota0 = d.ToString + "(" + ab + ")(" + bb + ")"
        stkota1 = ab + "=0" + "，" + bb + "=0"
        stkota2 = amp

        stkota3 = ""

    End Sub


    ''' <summary>
    ''' Builds a problem whose left side is (s+c)(s+d) and whose right side is a linear expression,
    ''' both chosen so that moving everything left gives s^+(a+b)s+ab=0. The roots -a and -b go to
    ''' mkota0. stkota0 to stkota3 hold the moved-over form, the collected form, the factored form
    ''' and the roots, in that order.
    ''' </summary>
    Sub Mojis58()
        mkind0 = 4

        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d, re, rp As Integer

        Dim kda, kdb As Boolean

        kda = False
        kdb = False

        Dim amp, bmp As String

        amp = ""
        bmp = ""

        Dim ab1, ab0, bb1, bb0, am0, ap0, bp0, ba0 As String

        ab1 = ""
        ab0 = ""
        bb1 = ""
        bb0 = ""
        am0 = ""
        ap0 = ""
        bp0 = ""
        ba0 = ""

        Dim s As String = ""
        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        '2つの整数a, bを求める
        Do
            ' As in Mojis57, the |a| ≠ |b| test keeps the two roots distinct and a+b nonzero.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
        Loop While Math.Abs(a) = Math.Abs(b)

        ' Repeats until |c| ≠ |d|, c*d ≠ a*b and c+d ≠ a+b. This makes both re and rp nonzero, so
        ' the right side always has an s term and a constant.
        Do
            'a,b以外の整数c, dを求める
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

        Loop While Not (Not Math.Abs(c) = Math.Abs(d) And Not a * b = c * d And Not a + b = c + d)


        ' c and d are nonzero, so ab1 and bb1 always hold a signed number.
        Select Case c
            Case Is < 0
                ab1 = c.ToString
            Case 0
                ab1 = ""
            Case Is > 0
                ab1 = "+" + c.ToString
        End Select

        Select Case d
            Case Is < 0
                bb1 = d.ToString
            Case 0
                bb1 = ""
            Case Is > 0
                bb1 = "+" + d.ToString
        End Select

        ' Example: c=1, d=-4 makes this "(x+1)(x-4)=".
        amp = "(" + s + ab1 + ")(" + s + bb1 + ")="


        ' Moving re*s + rp to the left side must leave s^ + (a+b)s + ab, so re and rp are the
        ' coefficient differences between (s+c)(s+d) and (s+a)(s+b). Example: a=2, b=3, c=1, d=-4
        ' gives re=-8, rp=-10 and "(x+1)(x-4)=-8x-10", whose roots are x=-2 and x=-3.
        re = c + d - (a + b)

        ' amp gets the term as it stands on the right side. ap0 gets it with the sign flipped, as
        ' it appears after moving it to the left side in stkota0.
        Select Case re
            Case Is < -1
                amp = amp + re.ToString() + s
                ap0 = "+" + (-1 * re).ToString + s
            Case -1
                amp = amp + "-" + s
                ap0 = "+" + s

            Case 0
                amp = amp + ""
                ap0 = ""
            ' As the first term on the right, re = 1 is written as bare s with no "+", while its
            ' moved copy ap0 becomes "-s". re > 1 likewise has no "+" in amp.
            Case 1
                amp = amp + s
                ap0 = "-" + s

            Case Is > 1
                amp = amp + re.ToString() + s
                ap0 = "-" + re.ToString + s
        End Select

        rp = c * d - a * b
        ' When re = 0 the constant starts the right side, so a positive rp is written without a
        ' leading "+".
        If re = 0 Then
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        Else
            ' Here the constant follows a nonzero s term, so a positive rp needs "+". With the
            ' example values, rp = -10 gives "(x+1)(x-4)=-8x-10".
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + "+" + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        End If

        ' The roots come straight from a and b, because the equation is built to reduce to
        ' (s+a)(s+b)=0. c and d never appear in the answer.
        bmp = s + "=" + (-1 * a).ToString + ", " + s + "=" + (-1 * b).ToString

        monst0 = amp
        mkota0 = bmp

        ' am0 and ba0 are the expanded left side s^+(c+d)s+cd. Because |c| ≠ |d|, c+d is never 0.
        ' With c=1, d=-4, am0 is "-3x" and ba0 is "-4".
        Select Case c + d
            Case Is < -1
                am0 = (c + d).ToString + s
            Case -1
                am0 = "-" + s
            Case 0
                am0 = ""
            Case 1
                am0 = "+" + s
            Case Is > 1
                am0 = "+" + (c + d).ToString + s
        End Select

        ' c and d are both nonzero, so c*d is never 0 and ba0 always holds a term.
        If c * d < 0 Then
            ba0 = (c * d).ToString
        Else
            ba0 = "+" + (c * d).ToString
        End If

        If c * d = 0 Then
            ba0 = ""
        End If

        ' ap0 and bp0 are reused below for stkota1 and stkota2, so this line must stay above those
        ' assignments. Example with the values above: "x^-3x-4+8x+10=0".
        stkota0 = s + "^" + am0 + ba0 + ap0 + bp0 + "=0"

        ' From here ap0 and bp0 are overwritten with the collected coefficients a+b and ab, so
        ' stkota1 reads "x^+5x+6=0" for a=2, b=3. The terms of stkota0 always add up to this,
        ' since (c+d)-re = a+b and cd-rp = ab.
        Select Case a + b
            Case Is < -1
                ap0 = (a + b).ToString + s
            Case -1
                ap0 = "-" + s
            Case 0
                ap0 = ""
            Case 1
                ap0 = "+" + s
            Case Is > 1
                ap0 = "+" + (a + b).ToString + s
        End Select

        If a * b < 0 Then
            bp0 = (a * b).ToString
        Else
            bp0 = "+" + (a * b).ToString
        End If

        If (a * b) = 0 Then
            bp0 = ""
        End If

        stkota1 = s + "^" + ap0 + bp0 + "=0"

        ' ap0 and bp0 are reused a third time as the signed a and b, giving stkota2 such as
        ' "(x+2)(x+3)=0". stkota3 then repeats the roots.
        Select Case a
            Case Is < 0
                ap0 = a.ToString
            Case 0
                ap0 = ""
            Case Is > 0
                ap0 = "+" + a.ToString
        End Select

        Select Case b
            Case Is < 0
                bp0 = b.ToString
            Case 0
                bp0 = ""
            Case Is > 0
                bp0 = "+" + b.ToString
        End Select

        stkota2 = "(" + s + ap0 + ")(" + s + bp0 + ")=0"

        stkota3 = bmp

    End Sub

    ''' <summary>
    ''' Same layout and outputs as Mojis58, except that c and d are chosen with c*d = a*b. After
    ''' moving the right side over, only s terms are collected in stkota0 and the constant is
    ''' already final.
    ''' </summary>
    Sub Mojis59()
        mkind0 = 4

        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d, re, rp As Integer

        Dim kda, kdb As Boolean

        kda = False
        kdb = False

        Dim amp, bmp As String

        amp = ""
        bmp = ""

        Dim ab1, ab0, bb1, bb0, am0, ap0, bp0, ba0 As String

        ab1 = ""
        ab0 = ""
        bb1 = ""
        bb0 = ""
        am0 = ""
        ap0 = ""
        bp0 = ""
        ba0 = ""

        Dim s As String = ""
        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        '2つの整数a, bを求める
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
        Loop While Math.Abs(a) = Math.Abs(b)

        ' Repeats until |c| ≠ |d|, c*d = a*b and c+d ≠ a+b. So rp below is always 0 and re never
        ' is, and the right side holds only an s term. Example: a=2, b=3, c=1, d=6 gives
        ' "(x+1)(x+6)=2x".
        Do
            'a,b以外の整数c, dを求める
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

        Loop While Not (Not Math.Abs(c) = Math.Abs(d) And a * b = c * d And Not a + b = c + d)


        ' The loop above can always end: c=-a, d=-b has the same product as a and b, a different
        ' sum because a+b is nonzero, and |c| ≠ |d|.
        Select Case c
            Case Is < 0
                ab1 = c.ToString
            Case 0
                ab1 = ""
            Case Is > 0
                ab1 = "+" + c.ToString
        End Select

        Select Case d
            Case Is < 0
                bb1 = d.ToString
            Case 0
                bb1 = ""
            Case Is > 0
                bb1 = "+" + d.ToString
        End Select

        amp = "(" + s + ab1 + ")(" + s + bb1 + ")="


        re = c + d - (a + b)

        ' With rp always 0 here, amp ends after the s term. For a=2, b=3, c=1, d=6, re = 7-5 = 2
        ' and ap0 = "-2x".
        Select Case re
            Case Is < -1
                amp = amp + re.ToString() + s
                ap0 = "+" + (-1 * re).ToString + s
            Case -1
                amp = amp + "-" + s
                ap0 = "+" + s

            Case 0
                amp = amp + ""
                ap0 = ""
            Case 1
                amp = amp + s
                ap0 = "-" + s

            Case Is > 1
                amp = amp + re.ToString() + s
                ap0 = "-" + re.ToString + s
        End Select

        rp = c * d - a * b
        If re = 0 Then
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        Else
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + "+" + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        End If

        bmp = s + "=" + (-1 * a).ToString + ", " + s + "=" + (-1 * b).ToString

        monst0 = amp
        mkota0 = bmp

        Select Case c + d
            Case Is < -1
                am0 = (c + d).ToString + s
            Case -1
                am0 = "-" + s
            Case 0
                am0 = ""
            Case 1
                am0 = "+" + s
            Case Is > 1
                am0 = "+" + (c + d).ToString + s
        End Select

        If c * d < 0 Then
            ba0 = (c * d).ToString
        Else
            ba0 = "+" + (c * d).ToString
        End If

        If c * d = 0 Then
            ba0 = ""
        End If

        ' With those values, am0 is "+7x", ba0 is "+6", ap0 is "-2x" and bp0 is empty, so stkota0
        ' is "x^+7x+6-2x=0" and stkota1 collects it to "x^+5x+6=0".
        stkota0 = s + "^" + am0 + ba0 + ap0 + bp0 + "=0"

        Select Case a + b
            Case Is < -1
                ap0 = (a + b).ToString + s
            Case -1
                ap0 = "-" + s
            Case 0
                ap0 = ""
            Case 1
                ap0 = "+" + s
            Case Is > 1
                ap0 = "+" + (a + b).ToString + s
        End Select

        If a * b < 0 Then
            bp0 = (a * b).ToString
        Else
            bp0 = "+" + (a * b).ToString
        End If

        If (a * b) = 0 Then
            bp0 = ""
        End If

        stkota1 = s + "^" + ap0 + bp0 + "=0"

        Select Case a
            Case Is < 0
                ap0 = a.ToString
            Case 0
                ap0 = ""
            Case Is > 0
                ap0 = "+" + a.ToString
        End Select

        Select Case b
            Case Is < 0
                bp0 = b.ToString
            Case 0
                bp0 = ""
            Case Is > 0
                bp0 = "+" + b.ToString
        End Select

        stkota2 = "(" + s + ap0 + ")(" + s + bp0 + ")=0"

        stkota3 = bmp

    End Sub

    ''' <summary>
    ''' Same layout as Mojis58, but a, b, c and d range up to 29 in size and c+d = a+b. The right
    ''' side is then a lone constant, and stkota0 only merges constants.
    ''' </summary>
    Sub Mojis60()
        mkind0 = 4

        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d, re, rp As Integer

        Dim kda, kdb As Boolean

        kda = False
        kdb = False

        Dim amp, bmp As String

        amp = ""
        bmp = ""

        Dim ab1, ab0, bb1, bb0, am0, ap0, bp0, ba0 As String

        ab1 = ""
        ab0 = ""
        bb1 = ""
        bb0 = ""
        am0 = ""
        ap0 = ""
        bp0 = ""
        ba0 = ""

        Dim s As String = ""
        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        '2つの整数a, bを求める
        Do
            ' The loop also rejects |a+b| above 55. Among 1..29, 56 = 27+29 is the only sum of two
            ' different sizes, so for that sum the search below could find no pair with another
            ' product. 55 = 26+29 = 27+28 still offers two pairs.
            a = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
        Loop While Math.Abs(a) = Math.Abs(b) Or Math.Abs(a + b) > 55

        ' Repeats until |c| ≠ |d|, c*d ≠ a*b and c+d = a+b. So re is always 0 and rp never is, and
        ' the right side holds only a constant. Example: a=2, b=3, c=1, d=4 gives "(x+1)(x+4)=-2".
        Do
            'a,b以外の整数c, dを求める
            c = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            d = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

        Loop While Not (Not Math.Abs(c) = Math.Abs(d) And Not a * b = c * d And a + b = c + d)


        Select Case c
            Case Is < 0
                ab1 = c.ToString
            Case 0
                ab1 = ""
            Case Is > 0
                ab1 = "+" + c.ToString
        End Select

        Select Case d
            Case Is < 0
                bb1 = d.ToString
            Case 0
                bb1 = ""
            Case Is > 0
                bb1 = "+" + d.ToString
        End Select

        amp = "(" + s + ab1 + ")(" + s + bb1 + ")="


        re = c + d - (a + b)

        ' re is always 0 here, so no s term is written and ap0 stays empty. The first rp branch
        ' below then puts the constant straight after "=". Example: a=2, b=3, c=1, d=4 gives rp =
        ' 4-6 = -2.
        Select Case re
            Case Is < -1
                amp = amp + re.ToString() + s
                ap0 = "+" + (-1 * re).ToString + s
            Case -1
                amp = amp + "-" + s
                ap0 = "+" + s

            Case 0
                amp = amp + ""
                ap0 = ""
            Case 1
                amp = amp + s
                ap0 = "-" + s

            Case Is > 1
                amp = amp + re.ToString() + s
                ap0 = "-" + re.ToString + s
        End Select

        rp = c * d - a * b
        If re = 0 Then
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        Else
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + "+" + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        End If

        bmp = s + "=" + (-1 * a).ToString + ", " + s + "=" + (-1 * b).ToString

        monst0 = amp
        mkota0 = bmp

        Select Case c + d
            Case Is < -1
                am0 = (c + d).ToString + s
            Case -1
                am0 = "-" + s
            Case 0
                am0 = ""
            Case 1
                am0 = "+" + s
            Case Is > 1
                am0 = "+" + (c + d).ToString + s
        End Select

        If c * d < 0 Then
            ba0 = (c * d).ToString
        Else
            ba0 = "+" + (c * d).ToString
        End If

        If c * d = 0 Then
            ba0 = ""
        End If

        ' With those values, stkota0 is "x^+5x+4+2=0". am0 already equals the final s coefficient,
        ' and only the constants 4 and 2 merge into 6.
        stkota0 = s + "^" + am0 + ba0 + ap0 + bp0 + "=0"

        Select Case a + b
            Case Is < -1
                ap0 = (a + b).ToString + s
            Case -1
                ap0 = "-" + s
            Case 0
                ap0 = ""
            Case 1
                ap0 = "+" + s
            Case Is > 1
                ap0 = "+" + (a + b).ToString + s
        End Select

        If a * b < 0 Then
            bp0 = (a * b).ToString
        Else
            bp0 = "+" + (a * b).ToString
        End If

        If (a * b) = 0 Then
            bp0 = ""
        End If

        stkota1 = s + "^" + ap0 + bp0 + "=0"

        Select Case a
            Case Is < 0
                ap0 = a.ToString
            Case 0
                ap0 = ""
            Case Is > 0
                ap0 = "+" + a.ToString
        End Select

        Select Case b
            Case Is < 0
                bp0 = b.ToString
            Case 0
                bp0 = ""
            Case Is > 0
                bp0 = "+" + b.ToString
        End Select

        stkota2 = "(" + s + ap0 + ")(" + s + bp0 + ")=0"

        stkota3 = bmp

    End Sub

    ''' <summary>
    ''' Same layout as Mojis58, but d is set equal to c, so the left side is the square of one
    ''' binomial.
    ''' </summary>
    Sub Mojis61()
        mkind0 = 4

        syoki()

        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d, re, rp As Integer

        Dim kda, kdb As Boolean

        kda = False
        kdb = False

        Dim amp, bmp As String

        amp = ""
        bmp = ""

        Dim ab1, ab0, bb1, bb0, am0, ap0, bp0, ba0 As String

        ab1 = ""
        ab0 = ""
        bb1 = ""
        bb0 = ""
        am0 = ""
        ap0 = ""
        bp0 = ""
        ba0 = ""

        Dim s As String = ""
        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        '2つの整数a, bを求める
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
        Loop While Math.Abs(a) = Math.Abs(b)

        ' Because d = c, the loop only repeats while c*c = a*b or 2c = a+b, so re and rp below are
        ' both nonzero.
        Do
            'a,b以外の整数c, dを求める
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            ' c is nonzero, and at most two values satisfy c*c = a*b and at most one satisfies 2c
            ' = a+b. So at least 15 of the 18 possible c pass and the loop ends.
            d = c

        Loop While Not (Not a * b = c * d And Not a + b = c + d)


        Select Case c
            Case Is < 0
                ab1 = c.ToString
            Case 0
                ab1 = ""
            Case Is > 0
                ab1 = "+" + c.ToString
        End Select

        Select Case d
            Case Is < 0
                bb1 = d.ToString
            Case 0
                bb1 = ""
            Case Is > 0
                bb1 = "+" + d.ToString
        End Select

        ' Since d = c, the left side is written as the square (s+c)^ rather than as two factors.
        ' Example: a=2, b=3, c=1 gives "(x+1)^=-3x-5".
        amp = "(" + s + ab1 + ")^="

        ' With d = c, re is 2c-(a+b) and rp below is c*c-a*b. The loop above keeps both of them
        ' nonzero.
        re = c + d - (a + b)

        Select Case re
            Case Is < -1
                amp = amp + re.ToString() + s
                ap0 = "+" + (-1 * re).ToString + s
            Case -1
                amp = amp + "-" + s
                ap0 = "+" + s

            Case 0
                amp = amp + ""
                ap0 = ""
            Case 1
                amp = amp + s
                ap0 = "-" + s

            Case Is > 1
                amp = amp + re.ToString() + s
                ap0 = "-" + re.ToString + s
        End Select

        rp = c * d - a * b
        If re = 0 Then
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        Else
            Select Case rp
                Case Is < 0
                    amp = amp + rp.ToString
                    bp0 = "+" + (-1 * rp).ToString
                Case 0
                    amp = amp + ""
                    bp0 = ""
                Case Is > 0
                    amp = amp + "+" + rp.ToString
                    bp0 = "-" + rp.ToString
            End Select
        End If

        bmp = s + "=" + (-1 * a).ToString + ", " + s + "=" + (-1 * b).ToString

        monst0 = amp
        mkota0 = bmp

        ' c+d is 2c here, so am0 is an even coefficient such as "+2x" for c=1. ba0 is c*c, always
        ' positive and written with "+".
        Select Case c + d
            Case Is < -1
                am0 = (c + d).ToString + s
            Case -1
                am0 = "-" + s
            Case 0
                am0 = ""
            Case 1
                am0 = "+" + s
            Case Is > 1
                am0 = "+" + (c + d).ToString + s
        End Select

        If c * d < 0 Then
            ba0 = (c * d).ToString
        Else
            ba0 = "+" + (c * d).ToString
        End If

        If c * d = 0 Then
            ba0 = ""
        End If

        ' Example: a=2, b=3, c=1 give re=-3 and rp=-5, so stkota0 is "x^+2x+1+3x+5=0" and stkota1
        ' is "x^+5x+6=0".
        stkota0 = s + "^" + am0 + ba0 + ap0 + bp0 + "=0"

        Select Case a + b
            Case Is < -1
                ap0 = (a + b).ToString + s
            Case -1
                ap0 = "-" + s
            Case 0
                ap0 = ""
            Case 1
                ap0 = "+" + s
            Case Is > 1
                ap0 = "+" + (a + b).ToString + s
        End Select

        If a * b < 0 Then
            bp0 = (a * b).ToString
        Else
            bp0 = "+" + (a * b).ToString
        End If

        If (a * b) = 0 Then
            bp0 = ""
        End If

        stkota1 = s + "^" + ap0 + bp0 + "=0"

        Select Case a
            Case Is < 0
                ap0 = a.ToString
            Case 0
                ap0 = ""
            Case Is > 0
                ap0 = "+" + a.ToString
        End Select

        Select Case b
            Case Is < 0
                bp0 = b.ToString
            Case 0
                bp0 = ""
            Case Is > 0
                bp0 = "+" + b.ToString
        End Select

        stkota2 = "(" + s + ap0 + ")(" + s + bp0 + ")=0"

        stkota3 = bmp

    End Sub


    ''' <summary>
    ''' Builds a problem of the form (s+a)^ = b*b, with a in ±1..15 and b in 1..15. It is solved by
    ''' difference of squares, and the roots are -a+b and -a-b.
    ''' </summary>
    Sub Mojis62()
        mkind0 = 4

        syoki()

        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c As Integer
        Dim bb, ab, ap As String

        Dim kda, kdb As Boolean

        kda = False
        kdb = False

        Dim s As String = ""

        bb = ""
        ab = ""
        ap = ""

        Dim abp, bbp, amp As String

        abp = ""
        bbp = ""
        amp = ""

        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        '2つの整数a, bを求める
        a = rnd.Next(1, 16)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        ' b is never negated, so -a+b is always the larger root and comes first in abp.
        b = rnd.Next(1, 16)

        Select Case a
            Case Is < 0
                ab = a.ToString
            Case 0
                ab = ""
            Case Is > 0
                ab = "+" + a.ToString
        End Select

        ' c is b*b, always at least 1, so bb holds its plain digits. The equation text below
        ' computes b*b again, and bb is later overwritten for stkota1.
        c = b * b

        Select Case c
            Case Is < 0
                bb = c.ToString
            Case 0
                bb = "0"
            Case Is > 0
                bb = c.ToString
        End Select

        ' The equation is (s+a)^ = b*b. b runs from 1 to 15 and is always positive, so the roots
        ' -a+b and -a-b are always distinct. Example: a=2, b=3 gives "(x+2)^=9" with x=1, x=-5.
        amp = "(" + s + ab + ")^=" + (b * b).ToString

        abp = s + "=" + (-1 * a + b).ToString + ", " + s + "=" + (-1 * a - b).ToString

        monst0 = amp
        mkota0 = abp

        ' This is the difference of squares (s+a)^ - b*b = (s+a+b)(s+a-b). The numbers are left
        ' uncombined here, as in "(x+2+3)(x+2-3)=0".
        stkota0 = "(" + s + ab + "+" + b.ToString + ")(" + s + ab + "-" + b.ToString + ")=0"

        ' ab and bb are reused here for the combined numbers a+b and a-b. With a=2, b=3 they are
        ' "+5" and "-1", giving "(x+5)(x-1)=0". Only one of a+b and a-b can be 0, because b is
        ' nonzero.
        Select Case a + b
            Case Is < 0
                ab = (a + b).ToString
            Case 0
                ab = ""
            Case Is > 0
                ab = "+" + (a + b).ToString
        End Select

        Select Case a - b
            Case Is < 0
                bb = (a - b).ToString
            Case 0
                bb = ""
            Case Is > 0
                bb = "+" + (a - b).ToString
        End Select

        stkota1 = "(" + s + ab + ")(" + s + bb + ")=0"

        ' When a+b or a-b is 0, that factor reduces to s and the step is written as s(...).
        ' Example: a=-3, b=3 gives "x(x-6)=0".
        If a + b = 0 Then
            stkota1 = s + "(" + s + bb + ")=0"
        End If

        ' Example: a=3, b=3 gives "x(x+6)=0", with roots x=0 and x=-6.
        If a - b = 0 Then
            stkota1 = s + "(" + s + ab + ")=0"
        End If

        ' stkota2 repeats the roots, and stkota3 stays empty because this problem has one step
        ' fewer.
        stkota2 = abp

        stkota3 = ""

    End Sub

    ''' <summary>
    ''' Builds a problem of the form (s+a)^ = b(s+a), with a and b in ±1..9. It is solved by moving
    ''' the right side over and factoring out (s+a), which keeps both roots -a and b-a.
    ''' </summary>
    Sub Mojis63()
        mkind0 = 4

        syoki()

        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b As Integer
        Dim ab, bb, amp, abp, bbp, bap As String

        Dim s As String = ""

        ab = ""
        bb = ""
        amp = ""
        abp = ""
        bbp = ""
        bap = ""

        Select Case rnd.Next(0, 3)
            Case 0
                s = "x"
            Case 1
                s = "y"
            Case 2
                s = "a"
        End Select

        '2つの整数a, bを求める
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        Select Case a
            Case Is < 0
                ab = a.ToString
            Case 0
                ab = ""
            Case Is > 0
                ab = "+" + a.ToString
        End Select

        ' bb is b as a coefficient in front of the bracket: empty for 1, "-" for -1, and the
        ' signed digits otherwise. bap is -b with its sign, so b=-1 gives "+1". Since b is drawn
        ' from ±1..9, these four cases cover every value.
        Select Case b
            Case Is < -1
                bb = b.ToString
                bap = "+" + (-1 * b).ToString
            Case -1
                bb = "-"
                bap = "+1"
            Case 1
                bb = ""
                bap = "-1"
            Case Is > 1
                bb = b.ToString
                bap = "-" + b.ToString
        End Select

        ' The equation is (s+a)^ = b(s+a). A b of 1 drops the coefficient and a b of -1 shows only
        ' "-". b is never 0.
        amp = "(" + s + ab + ")^=" + bb + "(" + s + ab + ")"

        ' The roots are -a and b-a. They always differ because b is never 0.
        abp = s + "=" + (-1 * a).ToString + ", " + s + "=" + (b - a).ToString

        ' Example: a=3, b=-1 gives "(x+3)^=-(x+3)", with roots x=-3 and x=-4.
        monst0 = amp
        mkota0 = abp

        ' Moving the right side over and taking out (s+a) leaves (s+a)(s+a-b)=0, and bap holds -b
        ' with its sign. Example: a=2, b=5 gives "(x+2)(x+2-5)=0", then "(x+2)(x-3)=0", with roots
        ' x=-2, x=3.
        stkota0 = "(" + s + ab + ")(" + s + ab + bap + ")=0"

        ' When a = b, the second factor is just s, so the step is written s(s+a)=0.
        Select Case a - b
            Case Is < 0
                ' A negative a-b carries its own minus from ToString. The positive branch below
                ' adds the "+" itself.
                stkota1 = "(" + s + ab + ")(" + s + (a - b).ToString + ")=0"
            Case 0
                stkota1 = s + "(" + s + ab + ")=0"
            ' Continuing a=3, b=-1: stkota0 is "(x+3)(x+3+1)=0", and a-b=4 makes this
            ' "(x+3)(x+4)=0".
            Case Is > 0
                stkota1 = "(" + s + ab + ")(" + s + "+" + (a - b).ToString + ")=0"
        End Select

        ' stkota2 repeats the roots text from abp, and stkota3 is left empty.
        stkota2 = abp

        stkota3 = ""

    End Sub

End Class
