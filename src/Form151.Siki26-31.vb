' Generates random "expand the expression" exercises, one method per exercise type. Each call
' picks coefficients and a variable letter from rnd. It writes the problem text to monst0, worked
' steps to stkota0 (and in some methods stkota1/stkota2), and the expanded answer to mkota0. All
' five methods call syoki first and only then set miti(1), mkind0 and the instruction text in
' monst(0), so those writes follow syoki within a call. Answers follow (cX+b)(dX+a) = cdX^ +
' (ca+db)X + ba, where a trailing "^" marker follows the squared term, whose coefficient is c*d;
' coefficients of 1 and -1 print as the bare letter or "-", later positive terms get an explicit
' "+", zero terms are dropped, and fractions are written as "#n/d#".
Partial Public Class Form151
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Builds a perfect-square problem of the form (cX+b)^ with c from 2 to 9 and a single variable
    ''' letter.
    ''' </summary>
    Public Sub Siki26()
        syoki()
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e As Integer
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""
        Dim m4 As String = ""
        Dim m5 As String = ""
        Dim m6 As String = ""
        ' Picks one of four variable letters; the same letter m3 appears in every term of problem
        ' and answer.
        Select Case (rnd.Next(0, 4))
            Case 0
                m3 = "x"
            Case 1
                m3 = "a"
            Case 2
                m3 = "y"
            Case 3
                m3 = "b"
        End Select
        ' d equals c and a equals b, so both factors are identical. b is never zero, being 1 to 9
        ' with a random sign. Because c is at least 2, only the Case Is > 1 branch of the m1
        ' select is reached.
        c = rnd.Next(2, 10)
        d = c
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        a = b

        Select Case (c)
            Case Is < -1
                m1 = c.ToString + m3
            Case Is = -1
                m1 = "-" + m3
            Case Is = 1
                m1 = m3
            Case Is > 1
                m1 = c.ToString + m3
        End Select
        Select Case (d)
            Case Is < -1
                m2 = d.ToString + m3
            Case Is = -1
                m2 = "-" + m3
            Case Is = 1
                m2 = m3
            Case Is > 1
                m2 = d.ToString + m3
        End Select
        ' m4 carries its own sign ("+3" or "-3"), so it can be appended directly after m1 inside
        ' the parentheses.
        Select Case (b)
            Case Is < 0
                m4 = b.ToString
            Case Is = 0
                m4 = ""
            Case Is > 0
                m4 = "+" + b.ToString
        End Select
        Select Case (a)
            Case Is < 0
                m5 = a.ToString
            Case Is = 0
                m5 = ""
            Case Is > 0
                m5 = "+" + a.ToString
        End Select
        ' Example: c=3, b=-2 gives "(3x-2)^".
        monst0 = "(" + m1 + m4 + ")^"
        ' The step text uses only the magnitude of b and puts the sign of b on the middle term.
        ' For c=3, b=-2 it gives "(3x)^-2×2×3x+2^".
        If b < 0 Then
            stkota0 = "(" + m1 + ")^-2×" + System.Math.Abs(b).ToString() + "×" + m1 + "+" + System.Math.Abs(b).ToString() + "^"
        Else
            stkota0 = "(" + m1 + ")^+2×" + System.Math.Abs(b).ToString() + "×" + m1 + "+" + System.Math.Abs(b).ToString() + "^"
        End If
        ' c*d is the coefficient of the squared term. Here it is c squared, at least 4, so it
        ' always takes the Case Is > 1 branch.
        e = c * d
        Select Case (e)
            Case Is < -1
                m6 = e.ToString + m3 + "^"
            Case Is = -1
                m6 = "-" + m3 + "^"
            Case Is = 0
                m6 = ""
            Case Is = 1
                m6 = m3 + "^"
            Case Is > 1
                m6 = e.ToString + m3 + "^"
        End Select
        ' Middle coefficient c*a+d*b equals 2cb here. For c=3, b=-2 that is -12, giving "9x^-12x".
        e = c * a + d * b
        Select Case (e)
            Case Is < -1
                m6 = m6 + e.ToString + m3
            Case Is = -1
                m6 = m6 + "-" + m3
            Case Is = 0
                m6 = m6 + ""
            Case Is = 1
                m6 = m6 + "+" + m3
            Case Is > 1
                m6 = m6 + "+" + e.ToString + m3
        End Select
        ' b*a is b squared here, so it is always positive and gets a "+". The full example answer
        ' is "9x^-12x+4".
        e = b * a
        Select Case (e)
            Case Is < 0
                m6 = m6 + e.ToString()
            Case Is = 0
                m6 = m6
            Case Is > 0
                m6 = m6 + "+" + e.ToString()
        End Select
        ' The answer is also copied to stkota1, and stkota2 is cleared, so no value from an
        ' earlier call remains.
        mkota0 = m6
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a sum-times-difference problem (cX+b)(cX-b) with c from 2 to 9.
    ''' </summary>
    Public Sub Siki27()
        syoki()
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e As Integer
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""
        Dim m4 As String = ""
        Dim m5 As String = ""
        Dim m6 As String = ""
        Select Case (rnd.Next(0, 4))
            Case 0
                m3 = "x"
            Case 1
                m3 = "a"
            Case 2
                m3 = "y"
            Case 3
                m3 = "b"
        End Select
        c = rnd.Next(2, 10)
        d = c
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        ' a is the negation of b, so the two factors differ only in the sign of the constant.
        a = -1 * b

        Select Case (c)
            Case Is < -1
                m1 = c.ToString + m3
            Case Is = -1
                m1 = "-" + m3
            Case Is = 1
                m1 = m3
            Case Is > 1
                m1 = c.ToString + m3
        End Select
        Select Case (d)
            Case Is < -1
                m2 = d.ToString + m3
            Case Is = -1
                m2 = "-" + m3
            Case Is = 1
                m2 = m3
            Case Is > 1
                m2 = d.ToString + m3
        End Select
        Select Case (b)
            Case Is < 0
                m4 = b.ToString
            Case Is = 0
                m4 = ""
            Case Is > 0
                m4 = "+" + b.ToString
        End Select
        Select Case (a)
            Case Is < 0
                m5 = a.ToString
            Case Is = 0
                m5 = ""
            Case Is > 0
                m5 = "+" + a.ToString
        End Select
        ' Example: c=4, b=5 gives "(4x+5)(4x-5)". The first factor gets the original sign of b,
        ' which may be either sign.
        monst0 = "(" + m1 + m4 + ")(" + m2 + m5 + ")"
        ' The step shows the difference-of-squares form using |b|. For c=4, b=5 it gives
        ' "(4x)^-5^".
        stkota0 = "(" + m1 + ")^-" + System.Math.Abs(b).ToString() + "^"
        e = c * d
        Select Case (e)
            Case Is < -1
                m6 = e.ToString + m3 + "^"
            Case Is = -1
                m6 = "-" + m3 + "^"
            Case Is = 0
                m6 = ""
            Case Is = 1
                m6 = m3 + "^"
            Case Is > 1
                m6 = e.ToString + m3 + "^"
        End Select
        ' c*a+d*b = c*(-b)+c*b is always 0, so Case Is = 0 adds nothing. The example answer
        ' becomes "16x^-25".
        e = c * a + d * b
        Select Case (e)
            Case Is < -1
                m6 = m6 + e.ToString + m3
            Case Is = -1
                m6 = m6 + "-" + m3
            Case Is = 0
                m6 = m6 + ""
            Case Is = 1
                m6 = m6 + "+" + m3
            Case Is > 1
                m6 = m6 + "+" + e.ToString + m3
        End Select
        e = b * a
        Select Case (e)
            Case Is < 0
                m6 = m6 + e.ToString()
            Case Is = 0
                m6 = m6
            Case Is > 0
                m6 = m6 + "+" + e.ToString()
        End Select
        mkota0 = m6
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a two-letter problem (X+bY)(X+aY), with b and a chosen independently from ±1..9.
    ''' </summary>
    Public Sub Siki28()
        syoki()
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e As Integer
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""
        Dim m4, m5 As String
        Dim m6 As String = ""
        Dim m7 As String = ""
        m4 = ""
        Dim m8, m9 As String
        m8 = ""
        m9 = ""
        ' X and Y are chosen as a pair: x with y, or a with b.
        Select Case (rnd.Next(0, 2))
            Case 0
                m3 = "x"
                m4 = "y"
            Case 1
                m3 = "a"
                m4 = "b"
        End Select
        ' c and d are fixed at 1, so m1 and m2 are just the letter X.
        c = 1
        d = 1
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        ' a is drawn independently of b and may equal b, equal -b, or neither. The branch at the
        ' If a = b test below handles all three cases.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        Select Case (c)
            Case Is < -1
                m1 = c.ToString + m3
            Case Is = -1
                m1 = "-" + m3
            Case Is = 1
                m1 = m3
            Case Is > 1
                m1 = c.ToString + m3
        End Select
        Select Case (d)
            Case Is < -1
                m2 = d.ToString + m3
            Case Is = -1
                m2 = "-" + m3
            Case Is = 1
                m2 = m3
            Case Is > 1
                m2 = d.ToString + m3
        End Select
        ' m6 is the signed term that follows X inside a factor, such as "+3y" or "-3y". m8 is the
        ' same term for a product, with parentheses only when it is negative: "3y" or "(-3y)". A
        ' coefficient of ±1 prints as the bare letter.
        Select Case (b)
            Case Is < -1
                m6 = b.ToString + m4
                m8 = "(" + m6 + ")"
            Case Is = -1
                m6 = "-" + m4
                m8 = "(" + m6 + ")"
            Case Is = 1
                m6 = "+" + m4
                m8 = m4
            Case Is > 1
                m6 = "+" + b.ToString + m4
                m8 = b.ToString + m4
        End Select
        ' m7 and m9 are built the same way for a. m9 is only needed by the general-case step text
        ' below.
        Select Case (a)
            Case Is < -1
                m7 = a.ToString + m4
                m9 = "(" + m7 + ")"
            Case Is = -1
                m7 = "-" + m4
                m9 = "(" + m7 + ")"
            Case Is = 1
                m7 = "+" + m4
                m9 = m4
            Case Is > 1
                m7 = "+" + a.ToString + m4
                m9 = a.ToString + m4
        End Select

        ' a = b produces a square problem; b = -a produces a sum-times-difference; anything else
        ' produces a general product.
        If a = b Then
            monst0 = "(" + m1 + m6 + ")^"
            If b < 0 Then
                ' m6 is stripped of signs, so the magnitude appears in the step. For b=-3 this
                ' gives "x^-2×3y×x+(3y)^".
                stkota0 = m3 + "^-2×" + m6.Replace("+", "").Replace("-", "") + "×" + m3 + "+(" + m6.Replace("+", "").Replace("-", "") + ")^"
                ' For a coefficient of ±1 the Y term is the bare letter, so the step drops the
                ' parentheses around it: "x^+2×y×x+y^".
                If System.Math.Abs(b) = 1 Then
                    stkota0 = m3 + "^-2×" + m6.Replace("+", "").Replace("-", "") + "×" + m3 + "+" + m6.Replace("+", "").Replace("-", "") + "^"
                End If
            Else
                stkota0 = m3 + "^+2×" + m6.Replace("+", "").Replace("-", "") + "×" + m3 + "+(" + m6.Replace("+", "").Replace("-", "") + ")^"
                If System.Math.Abs(b) = 1 Then
                    stkota0 = m3 + "^+2×" + m6.Replace("+", "").Replace("-", "") + "×" + m3 + "+" + m6.Replace("+", "").Replace("-", "") + "^"
                End If
            End If
        Else
            monst0 = "(" + m1 + m6 + ")(" + m2 + m7 + ")"
            If b = -1 * a Then
                ' Example: b=3, a=-3 gives "x^-(3y)^", or "x^-y^" when |b| is 1.
                stkota0 = m3 + "^-(" + System.Math.Abs(b).ToString() + m4 + ")^"
                If System.Math.Abs(b) = 1 Then
                    stkota0 = m3 + "^-" + m4 + "^"
                End If
            Else
                ' Example: b=2, a=-5 gives m6="+2y", m7="-5y", m8="2y", m9="(-5y)". The step is
                ' "x^+(2y-5y)×x+2y×(-5y)".
                stkota0 = m3 + "^+(" + m6.Replace("+", "") + m7 + ")×" + m3 + "+" + m8 + "×" + m9

            End If
        End If

        ' m9 is reused here to build the answer. This must come after the step text above has
        ' consumed its factor value.
        e = c * d
        Select Case (e)
            Case Is < -1
                m9 = e.ToString + m3 + "^"
            Case Is = -1
                m9 = "-" + m3 + "^"
            Case Is = 0
                m9 = ""
            Case Is = 1
                m9 = m3 + "^"
            Case Is > 1
                m9 = e.ToString + m3 + "^"
        End Select
        ' With c=d=1 the middle coefficient is a+b, and the middle term carries both letters. For
        ' b=2, a=-5 it is -3, giving "x^-3xy".
        e = c * a + d * b
        Select Case (e)
            Case Is < -1
                m9 = m9 + e.ToString + m3 + m4
            Case Is = -1
                m9 = m9 + "-" + m3 + m4
            Case Is = 0
                m9 = m9 + ""
            Case Is = 1
                m9 = m9 + "+" + m3 + m4
            Case Is > 1
                m9 = m9 + "+" + e.ToString + m3 + m4
        End Select
        ' b*a is the coefficient of Y squared. For b=2, a=-5 the full answer is "x^-3xy-10y^".
        e = b * a
        Select Case (e)
            Case Is < -1
                m9 = m9 + e.ToString + m4 + "^"
            Case Is = -1
                m9 = m9 + "-" + m4 + "^"
            Case Is = 0
                m9 = m9 + ""
            Case Is = 1
                m9 = m9 + "+" + m4 + "^"
            Case Is > 1
                m9 = m9 + "+" + e.ToString + m4 + "^"
        End Select
        mkota0 = m9

        ' stkota1 is left empty when it would be identical to stkota0; otherwise it holds the
        ' expanded answer.
        If stkota0 = mkota0 Then
            stkota1 = ""
        Else
            stkota1 = mkota0
        End If

        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same three-case construction as Siki28, but the leading coefficient c is 2 to 9. It is
    ''' shared by both factors, so m1 and m2 are both "cX".
    ''' </summary>
    Public Sub Siki29()
        syoki()
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e As Integer
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""
        Dim m4, m5 As String
        Dim m6 As String = ""
        Dim m7 As String = ""
        m4 = ""
        Dim m8, m9 As String
        m8 = ""
        m9 = ""
        Select Case (rnd.Next(0, 2))
            Case 0
                m3 = "x"
                m4 = "y"
            Case 1
                m3 = "a"
                m4 = "b"
        End Select
        c = rnd.Next(2, 10)
        d = c
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        Select Case (c)
            Case Is < -1
                m1 = c.ToString + m3
            Case Is = -1
                m1 = "-" + m3
            Case Is = 1
                m1 = m3
            Case Is > 1
                m1 = c.ToString + m3
        End Select
        Select Case (d)
            Case Is < -1
                m2 = d.ToString + m3
            Case Is = -1
                m2 = "-" + m3
            Case Is = 1
                m2 = m3
            Case Is > 1
                m2 = d.ToString + m3
        End Select
        Select Case (b)
            Case Is < -1
                m6 = b.ToString + m4
                m8 = "(" + m6 + ")"
            Case Is = -1
                m6 = "-" + m4
                m8 = "(" + m6 + ")"
            Case Is = 1
                m6 = "+" + m4
                m8 = m4
            Case Is > 1
                m6 = "+" + b.ToString + m4
                m8 = b.ToString + m4
        End Select
        Select Case (a)
            Case Is < -1
                m7 = a.ToString + m4
                m9 = "(" + m7 + ")"
            Case Is = -1
                m7 = "-" + m4
                m9 = "(" + m7 + ")"
            Case Is = 1
                m7 = "+" + m4
                m9 = m4
            Case Is > 1
                m7 = "+" + a.ToString + m4
                m9 = a.ToString + m4
        End Select

        ' The step texts wrap m1 in parentheses because it now includes a coefficient.
        If a = b Then
            monst0 = "(" + m1 + m6 + ")^"
            If b < 0 Then
                stkota0 = "(" + m1 + ")^-2×" + m6.Replace("-", "").Replace("+", "") + "×" + m1 + "+(" + m6.Replace("-", "").Replace("+", "") + ")^"
                If System.Math.Abs(b) = 1 Then
                    stkota0 = "(" + m1 + ")^-2×" + m6.Replace("-", "").Replace("+", "") + "×" + m1 + "+" + m6.Replace("-", "").Replace("+", "") + "^"
                End If
            Else
                stkota0 = "(" + m1 + ")^+2×" + m6.Replace("-", "").Replace("+", "") + "×" + m1 + "+(" + m6.Replace("-", "").Replace("+", "") + ")^"
                If System.Math.Abs(b) = 1 Then
                    stkota0 = "(" + m1 + ")^+2×" + m6.Replace("-", "").Replace("+", "") + "×" + m1 + "+" + m6.Replace("-", "").Replace("+", "") + "^"
                End If
            End If
        Else
            monst0 = "(" + m1 + m6 + ")(" + m2 + m7 + ")"
            If b = -1 * a Then
                ' Example: c=3, b=2, a=-2 gives "(3x)^-(2y)^".
                stkota0 = "(" + m1 + ")^-(" + m6.Replace("-", "").Replace("+", "") + ")^"
                If System.Math.Abs(b) = 1 Then
                    stkota0 = "(" + m1 + ")^-" + m6.Replace("-", "").Replace("+", "") + "^"
                End If
            Else
                ' Example: c=3, b=2, a=-5 gives "(3x)^+(2y-5y)×3x+2y×(-5y)".
                stkota0 = "(" + m1 + ")^+(" + m6.Replace("+", "") + m7 + ")×" + m1 + "+" + m8 + "×" + m9

            End If
        End If

        e = c * d
        Select Case (e)
            Case Is < -1
                m9 = e.ToString + m3 + "^"
            Case Is = -1
                m9 = "-" + m3 + "^"
            Case Is = 0
                m9 = ""
            Case Is = 1
                m9 = m3 + "^"
            Case Is > 1
                m9 = e.ToString + m3 + "^"
        End Select
        ' For the same values the middle coefficient is 3*(-5)+3*2 = -9 and the last is -10. The
        ' answer is "9x^-9xy-10y^".
        e = c * a + d * b
        Select Case (e)
            Case Is < -1
                m9 = m9 + e.ToString + m3 + m4
            Case Is = -1
                m9 = m9 + "-" + m3 + m4
            Case Is = 0
                m9 = m9 + ""
            Case Is = 1
                m9 = m9 + "+" + m3 + m4
            Case Is > 1
                m9 = m9 + "+" + e.ToString + m3 + m4
        End Select
        e = b * a
        Select Case (e)
            Case Is < -1
                m9 = m9 + e.ToString + m4 + "^"
            Case Is = -1
                m9 = m9 + "-" + m4 + "^"
            Case Is = 0
                m9 = m9 + ""
            Case Is = 1
                m9 = m9 + "+" + m4 + "^"
            Case Is > 1
                m9 = m9 + "+" + e.ToString + m4 + "^"
        End Select
        mkota0 = m9

        If stkota0 = mkota0 Then
            stkota1 = ""
        Else
            stkota1 = mkota0
        End If

        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a product or square in x where a factor may be written with the constant first or
    ''' with a negated x. The step texts rewrite the problem into (x±n) form before expanding.
    ''' </summary>
    Public Sub Siki30()
        syoki()
        miti(1) = 1
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e As Integer
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""
        Dim m4 As String = ""
        Dim m5 As String = ""
        Dim m6 As String = ""
        Dim m7 As String = ""
        Dim m8, m9 As String
        Dim m10 As String = ""
        Dim m11 As String = ""
        Dim m12 As String = ""
        m8 = ""
        m9 = ""

        m3 = "x"
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        ' c is fixed at 1. d becomes -1 only when a is positive, so the second factor is x+a,
        ' x-|a| or a-x.
        c = 1

        If a > 0 Then
            If rnd.Next(0, 2) < 1 Then
                d = c
            Else
                d = -1 * c
            End If
        Else
            d = c
        End If

        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        m1 = m3

        Select Case (d)
            Case Is = -1
                m2 = "-" + m3
            Case Is = 1
                m2 = m3
        End Select
        Select Case (b)
            Case Is < 0
                m4 = b.ToString
            Case Is > 0
                m4 = "+" + b.ToString
        End Select
        Select Case (a)
            Case Is < 0
                m5 = a.ToString
            Case Is > 0
                m5 = "+" + a.ToString
        End Select
        ' m7 is the expansion of (x+b)(dx+a). m12 is the same polynomial with every sign flipped,
        ' for steps that factor out a minus sign.
        e = c * d
        Select Case (e)
            Case Is = -1
                m7 = "-" + m3 + "^"
                m12 = m3 + "^"
            Case Is = 1
                m7 = m3 + "^"
                m12 = "-" + m3 + "^"
        End Select
        ' Middle coefficient is a+d*b. Example: d=-1, a=3, b=2 gives 1, so m7 so far is "-x^+x"
        ' and m12 is "x^-x".
        e = c * a + d * b
        Select Case (e)
            Case Is < -1
                m7 = m7 + e.ToString + m3
                m12 = m12 + "+" + (-1 * e).ToString + m3
            Case Is = -1
                m7 = m7 + "-" + m3
                m12 = m12 + "+" + m3
            Case Is = 0
                m7 = m7 + ""
                m12 = m12 + ""
            Case Is = 1
                m7 = m7 + "+" + m3
                m12 = m12 + "-" + m3
            Case Is > 1
                m7 = m7 + "+" + e.ToString + m3
                m12 = m12 + "-" + e.ToString + m3
        End Select
        ' b and a are both nonzero, so the constant term is never dropped.
        e = b * a
        Select Case (e)
            Case Is < 0
                m7 = m7 + e.ToString
                m12 = m12 + "+" + (-1 * e).ToString
            Case Is > 0
                m7 = m7 + "+" + e.ToString
                m12 = m12 + "-" + e.ToString
        End Select
        mkota0 = m7

        ' Square case, when a equals b and d is 1.
        If a = b And c = d Then
            m11 = "(" + m1 + m4 + ")^"
            If b < 0 Then
                stkota0 = m1 + "^-2×" + m1 + "+" + m4.Replace("-", "").Replace("+", "") + "^"
            Else
                stkota0 = m1 + "^+2×" + m1 + "+" + m4.Replace("-", "").Replace("+", "") + "^"
            End If
            stkota1 = m7
            stkota2 = ""
            ' Because c is always 1 and b is never zero, exactly one of this block and the next
            ' runs. Together they replace every output set just above. Example: b=2 gives problem
            ' "(2+x)^", step "(x+2)^", then "x^+2×2×x+2^", then the answer.
            If c > 0 And b > 0 Then
                m11 = "(" + b.ToString + "+x)^"
                stkota0 = "(x+" + b.ToString + ")^"
                stkota1 = "x^+2×" + b.ToString + "×x+" + b.ToString + "^"
                stkota2 = m7
            End If
            If c > 0 And b < 0 Then
                m11 = "(" + b.ToString + "+x)^"
                stkota0 = "(x-" + System.Math.Abs(b).ToString + ")^"
                stkota1 = "x^-2×" + System.Math.Abs(b).ToString + "×x+" + System.Math.Abs(b).ToString + "^"
                stkota2 = m7
            End If
        Else
            ' m8 is the first factor as shown in the problem and m10 its x-first rewrite. For a
            ' positive b the problem writes "(b+x)"; for a negative b both read "(x-|b|)".
            If c > 0 And b > 0 Then
                m8 = "(" + b.ToString + "+x)"
                m10 = "(x+" + b.ToString + ")"
            End If
            If c > 0 And b < 0 Then
                m8 = "(" + m1 + m4 + ")"
                m10 = m8
            End If
            ' m9 and m6 play the same roles for the second factor. For d=-1 the problem shows
            ' "(a-x)" and the rewrite is "-(x-a)".
            If d > 0 And a > 0 Then
                m9 = "(" + a.ToString + "+x)"
                m6 = "(x+" + a.ToString + ")"
            End If
            If d > 0 And a < 0 Then
                m9 = "(" + m2 + m5 + ")"
                m6 = m9
            End If
            If d < 0 And a > 0 Then
                m9 = "(" + a.ToString + "-x)"
                m6 = "-(x-" + a.ToString + ")"
            End If
            ' These are the defaults. The blocks below replace them for the sign combinations that
            ' need an extra step.
            m11 = m8 + m9
            stkota0 = m6 + m10
            stkota1 = m7
            stkota2 = ""

            ' Example: d=-1, a=3, b=2 gives problem "(2+x)(3-x)" and step "-(x-3)(x+2)". Then
            ' comes "-(x^-x-6)", and finally "-x^+x+6".
            If d < 0 And a > 0 Then
                m11 = m8 + m9
                stkota0 = m6 + m10
                stkota1 = "-(" + m12 + ")"
                stkota2 = m7
            End If
            If d < 0 And a < 0 Then
                m11 = "-" + m8 + "(" + (-1 * a).ToString + "+x)"
                stkota0 = "-" + m10 + "(x" + a.ToString + ")"
                stkota1 = "-(" + m12 + ")"
                stkota2 = m7
            End If
            ' With both constants negative, the problem is shown as a negated product. For
            ' example, b=-4, a=-5 gives "-(x-4)(5-x)", whose rewrite is "(x-4)(x-5)".
            If c > 0 And b < 0 And d > 0 And a < 0 Then
                m11 = "-(x" + b.ToString + ")(" + (-1 * a).ToString + "-x)"
                stkota0 = "(x" + b.ToString + ")(x" + a.ToString + ")"
                stkota1 = m7
                stkota2 = ""
            End If
        End If

        ' monst0 is assigned only here, after whichever branch set m11.
        monst0 = m11
    End Sub
    ''' <summary>
    ''' Builds a problem (X+p)(X+q) where p and q are reduced fractions with denominators above 1,
    ''' and the expanded answer keeps fractional coefficients.
    ''' </summary>
    Public Sub Siki31()
        syoki()
        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"
        Dim a, b, c, d, e, f, g, h, i, j As Integer
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""
        Dim m4, m5 As String
        Dim m6 As String = ""
        Dim m7 As String = ""
        m4 = ""
        m5 = ""
        Select Case (rnd.Next(0, 4))
            Case 0
                m3 = "x"
            Case 1
                m3 = "a"
            Case 2
                m3 = "y"
            Case 3
                m3 = "b"
        End Select

        c = 1

        d = 1

        ' Draws numerator b (±1..9) and denominator h (2..10), then reduces them. The draw repeats
        ' whenever the reduced denominator is 1, so a whole number like 4/2 is never used.
        Do
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            h = rnd.Next(2, 11)
            e = b
            i = h
            j = 1
            ' Keeps the largest g from 1 to 10 that divides both values, which is their greatest
            ' common divisor here because |e| ≤ 9. Mod takes the sign of the dividend, so a
            ' negative e still gives 0 for its divisors.
            For g = 1 To 10
                If e Mod g = 0 And i Mod g = 0 Then
                    j = g
                End If
            Next
            ' The division is exact because j divides both values, so assigning the result back to
            ' Integer loses nothing. Example: -4/6 becomes -2/3.
            e = e / j
            i = i / j
            b = e
            h = i
        Loop Until i <> 1

        ' m4 is the signed fraction as it follows X, such as "-#2/3#". m6 is its form as a product
        ' operand. A negative m6 is also wrapped in the Í and Ì markers.
        If e < 0 Then
            m4 = "-#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#"
            m6 = "Í-#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#Ì"
        Else
            m4 = "+#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#"
            m6 = m4.Replace("+", "")
        End If

        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            f = rnd.Next(2, 11)
            e = a
            i = f
            j = 1
            For g = 1 To 10
                If e Mod g = 0 And i Mod g = 0 Then
                    j = g
                End If
            Next
            e = e / j
            i = i / j
            a = e
            f = i
        Loop Until i <> 1

        If e < 0 Then
            m5 = "-#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#"
            m7 = "Í-#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#Ì"
        Else
            m5 = "+#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#"
            m7 = m5.Replace("+", "")
        End If

        ' Fractions are compared by their reduced numerator and denominator, so equal values
        ' always match here.
        If b = a And h = f Then
            monst0 = "Í" + m3 + m4 + "ÌÒ"
            If b < 0 Then
                stkota0 = m3 + "^-2×" + m4.Replace("+", "").Replace("-", "") + "×" + m3 + "+Í" + m4.Replace("+", "").Replace("-", "") + "ÌÒ"
            Else
                stkota0 = m3 + "^+2×" + m4.Replace("+", "").Replace("-", "") + "×" + m3 + "+Í" + m4.Replace("+", "").Replace("-", "") + "ÌÒ"
            End If
        Else
            monst0 = "Í" + m3 + m4 + "ÌÍ" + m3 + m5 + "Ì"
            If b = -1 * a And h = f Then
                stkota0 = m3 + "^-Í" + m4.Replace("+", "").Replace("-", "") + "ÌÒ"
            Else
                ' General step: the sum of the two fractions times X, plus the product m6×m7.
                stkota0 = m3 + "^+Í" + m4.Replace("+", "") + m5 + "Ì×" + m3 + "+" + m6 + "×" + m7
            End If
        End If

        mkota0 = m3 + "^"
        ' The middle coefficient b/h + a/f is formed as (b*f + a*h)/(h*f). Example: 1/2 and -1/3
        ' give 1/6, so the answer gets "+#1/6#x".
        e = b * f + a * h
        i = f * h
        j = 1
        ' The search runs to 100 because h*f can reach 100. When e is 0, every g divides it, so j
        ' becomes i and i reduces to 1. That sends the zero case to the Case Is = 0 branch, which
        ' adds nothing.
        For g = 1 To 100
            If e Mod g = 0 And i Mod g = 0 Then
                j = g
            End If
        Next
        e = e / j
        i = i / j
        ' A whole-number coefficient prints as an ordinary integer term. Example: 1/2 + 1/2 gives
        ' 4/4, which reduces to 1 and prints "+x".
        If i = 1 Then
            Select Case (e)
                Case Is < -1
                    mkota0 = mkota0 + e.ToString + m3
                Case Is = -1
                    mkota0 = mkota0 + "-" + m3
                Case Is = 0
                    mkota0 = mkota0 + ""
                Case Is = 1
                    mkota0 = mkota0 + "+" + m3
                Case Is > 1
                    mkota0 = mkota0 + "+" + e.ToString + m3
            End Select
        Else
            If e = 0 Then
                mkota0 = mkota0 + ""
            Else
                If e < 0 Then
                    mkota0 = mkota0 + "-#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#" + m3
                Else
                    mkota0 = mkota0 + "+#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#" + m3
                End If
            End If
        End If

        ' The constant term is (b*a)/(h*f), reduced the same way. It is never zero because neither
        ' numerator is zero. Example: 1/2 and -1/3 give "-#1/6#", so the answer is
        ' "x^+#1/6#x-#1/6#".
        e = b * a
        i = h * f
        j = 1
        For g = 1 To 100
            If e Mod g = 0 And i Mod g = 0 Then
                j = g
            End If
        Next
        e = e / j
        i = i / j
        If i = 1 Then
            Select Case (e)
                Case Is < 0
                    mkota0 = mkota0 + e.ToString
                Case Is = 0
                    mkota0 = mkota0 + ""
                Case Is > 0
                    mkota0 = mkota0 + "+" + e.ToString
            End Select
        Else
            If e = 0 Then
                mkota0 = mkota0 + ""
            Else
                If e < 0 Then
                    mkota0 = mkota0 + "-#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#"
                Else
                    mkota0 = mkota0 + "+#" + System.Math.Abs(e).ToString + "/" + i.ToString + "#"
                End If
            End If
        End If
        ' The answer is copied to stkota1 and stkota2 is cleared, as in Siki26 and Siki27.
        stkota1 = mkota0
        stkota2 = ""

    End Sub
End Class
