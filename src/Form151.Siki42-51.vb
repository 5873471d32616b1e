' Generates random factoring exercises for the form. Each Siki method calls syoki, sets miti(1),
' mkind0 and the prompt in monst(0), then draws integers from rnd and retries until they fit that
' exercise's pattern. From those integers it builds two strings by concatenation: the expanded
' polynomial, stored in monst0, and its factored form, stored in mkota0 and in stkota0 or stkota1,
' with unused stkota slots set empty. Signs are placed by hand: a leading term gets no plus, a
' later positive term gets one, a coefficient of magnitude 1 shows only its sign, and a zero term
' is dropped. A squared letter is written as the letter followed by "^", and fractions as a sign
' then #numerator/denominator#.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a common-factor exercise: a monomial a·sx times a trinomial (c·sx + b·sy + d),
    ''' expanded into three terms, with the largest shared factor then moved out of the parentheses.
    ''' </summary>
    Sub Siki42()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim x, a, b, c, d, e, f, g, h, i As Integer
        Dim sx, sy, sxa, sxb, sya, syb, syc As String
        Dim sb, sa, sc, sd As String
        Dim s0, s1, s2 As String
        Dim s3, s4, s5 As String
        sxa = ""
        sxb = ""
        sb = ""
        sa = ""
        sc = ""
        s3 = ""
        s4 = ""
        s5 = ""
        ' Two letter pairs are possible, x with y or a with b, so the same code serves both
        ' spellings.
        Select Case rnd.Next(0, 2)
            Case 0
                sx = "x"
                sy = "y"
            Case 1
                sx = "a"
                sy = "b"
        End Select
        ' a and c are distinct values in 1..9, so the leading coefficient a*c is at least 2 and
        ' the first term always shows a number.
        Do
            a = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
        Loop Until a <> c
        ' b must differ from c before any sign flip, so the two coefficients inside the
        ' parentheses never start equal.
        Do
            b = rnd.Next(1, 10)
        Loop Until b <> c
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' d is compared with b after b may have been negated, so a positive d may equal the
        ' magnitude of a negative b.
        Do
            d = rnd.Next(1, 10)
        Loop Until d <> b And d <> c
        If rnd.Next(0, 2) < 1 Then d = -1 * d
        ' First expanded term a*c followed by the squared letter; as the leading term it gets no
        ' "+" when positive.
        e = a * c
        Select Case e
            Case Is < -1
                s3 = e.ToString & sx & "^"
            Case -1
                s3 = "-" & sx & "^"
            Case 1
                s3 = sx & "^"
            Case Is > 1
                s3 = e.ToString & sx & "^"
        End Select
        ' Middle term a*b times both letters; it follows another term, so a positive value needs
        ' an explicit "+", and ±1 keeps only the sign.
        e = a * b
        Select Case e
            Case Is < -1
                s3 = s3 & e.ToString & sx & sy
            Case -1
                s3 = s3 & "-" & sx & sy
            Case 1
                s3 = s3 & "+" & sx & sy
            Case Is > 1
                s3 = s3 & "+" & e.ToString & sx & sy
        End Select
        ' Last term a*d times sx, formatted with the same sign and unit-coefficient rules as the
        ' middle term.
        e = a * d
        Select Case e
            Case Is < -1
                s3 = s3 & e.ToString & sx
            Case -1
                s3 = s3 & "-" & sx
            Case 1
                s3 = s3 & "+" & sx
            Case Is > 1
                s3 = s3 & "+" & e.ToString & sx
        End Select

        ' h ends as the largest i in 1..10 dividing c, b and d; the loop runs upward and keeps the
        ' last hit, and Mod gives a zero remainder regardless of sign, so negative b or d still
        ' count.
        e = c
        f = b
        g = d
        h = 1 'c・b・dのGCM
        For i = 1 To 10
            If e Mod i = 0 And f Mod i = 0 And g Mod i = 0 Then
                h = i
            End If
        Next
        ' Dividing by h is exact because h divides all three, and multiplying a by h keeps the
        ' product unchanged. Example: a=2, c=4, b=-6, d=8 gives h=2, so c=2, b=-3, d=4, a=4.
        c = c / h
        b = b / h
        d = d / h
        a = a * h

        ' Outer factor a·sx, written without a leading "+" since it begins the answer.
        e = a
        Select Case e
            Case Is < -1
                sxa = e.ToString & sx
            Case -1
                sxa = "-" & sx
            Case 1
                sxa = sx
            Case Is > 1
                sxa = e.ToString & sx
        End Select

        ' c·sx opens the parentheses, so it carries a sign only when negative.
        e = c
        Select Case e
            Case Is < -1
                sya = e.ToString & sx
            Case -1
                sya = "-" & sx
            Case 1
                sya = sx
            Case Is > 1
                sya = e.ToString & sx
        End Select

        ' b·sy follows c·sx, so positive values get "+" and a magnitude of 1 shows only the sign.
        e = b
        Select Case e
            Case Is < -1
                sxb = e.ToString & sy
            Case -1
                sxb = "-" & sy
            Case 1
                sxb = "+" & sy
            Case Is > 1
                sxb = "+" & e.ToString & sy
        End Select

        ' Constant d ends the parentheses; a zero would be left out entirely.
        e = d
        Select Case e
            Case Is < 0
                sc = e.ToString
            Case Is = 0
                sc = ""
            Case Is > 0
                sc = "+" & e.ToString
        End Select
        ' With the example above this gives "4x(2x-3y+4)", while the question s3 is
        ' "8x^-12xy+16x".
        s5 = sxa & "(" & sya & sxb & sc & ")"

        ' The expanded text is the question; the factored text goes to both answer fields and the
        ' other two slots are cleared.
        monst0 = s3
        mkota0 = s5
        stkota0 = s5
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a trinomial sx^ + (a+b)sx + ab whose answer is (sx+a)(sx+b), with a and b signed
    ''' integers of magnitude 1..9.
    ''' </summary>
    Sub Siki43()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d As Integer
        Dim sxa, sxb, sx, sb, sa, ssb, ssa As String
        Dim sc, ss As String
        Dim s0, s1, s2 As String
        Dim s3, s4, s5 As String
        sxa = ""
        sxb = ""
        sx = ""
        sb = ""
        sa = ""
        ssb = ""
        ssa = ""
        sc = ""
        ss = ""
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        ' One letter of three is chosen and used in both the question and the answer.
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        ' Redrawing until |a| differs from |b| rules out a=b (a perfect square) and a=-b (a
        ' difference of squares), so the middle coefficient a+b is never zero.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
        Loop Until Math.Abs(a) <> Math.Abs(b)
        ' d is the middle coefficient; ±1 keeps only the sign and positive values get "+" because
        ' the squared term comes first.
        d = a + b
        Select Case d
            Case Is < -1
                ssb = d.ToString & sx
            Case -1
                ssb = "-" & sx
            Case 0
                ssb = ""
            Case 1
                ssb = "+" & sx
            Case Is > 1
                ssb = "+" & d.ToString & sx
        End Select
        ' c=a*b is the constant; a and b are both nonzero, so it is never zero.
        c = a * b
        Select Case c
            Case Is < 0
                ssa = c.ToString
            Case Is = 0
                ssa = ""
            Case Is > 0
                ssa = "+" & c.ToString
        End Select
        ' Question text, e.g. a=3, b=-5 gives d=-2, c=-15 and "x^-2x-15".
        sc = sx & "^" & ssb & ssa
        ' Each factor constant carries an explicit sign since it follows the letter inside its
        ' parentheses.
        Select Case a
            Case Is < 0
                sxa = a.ToString
            Case Is = 0
                sxa = ""
            Case Is > 0
                sxa = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                sxb = b.ToString
            Case Is = 0
                sxb = ""
            Case Is > 0
                sxb = "+" & b.ToString
        End Select
        ' Answer for the same example is "(x+3)(x-5)"; the factor order follows the draw order of
        ' a and b.
        sa = "(" & sx & sxa & ")"
        sb = "(" & sx & sxb & ")"
        ss = sa & sb
        monst0 = sc
        mkota0 = ss
        stkota0 = ss
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a perfect-square trinomial sx^ + 2a·sx + a² whose answer is (sx+a)^, with a signed
    ''' and of magnitude 1..9.
    ''' </summary>
    Sub Siki44()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d As Integer
        Dim sxa, sxb, sx, sb, sa, ssb, ssa As String
        Dim sc, ss As String
        Dim s0, s1, s2 As String
        Dim s3, s4, s5 As String
        sxa = ""
        sxb = ""
        sx = ""
        sb = ""
        sa = ""
        ssb = ""
        ssa = ""
        sc = ""
        ss = ""
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        ' Setting b equal to a makes the middle coefficient d=2a (never zero) and the constant
        ' c=a² (always positive).
        b = a
        d = a + b
        Select Case d
            Case Is < -1
                ssb = d.ToString & sx
            Case -1
                ssb = "-" & sx
            Case 0
                ssb = ""
            Case 1
                ssb = "+" & sx
            Case Is > 1
                ssb = "+" & d.ToString & sx
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                ssa = c.ToString
            Case Is = 0
                ssa = ""
            Case Is > 0
                ssa = "+" & c.ToString
        End Select
        ' Example: a=-4 gives d=-8 and c=16, so the question is "x^-8x+16".
        sc = sx & "^" & ssb & ssa
        Select Case a
            Case Is < 0
                sxa = a.ToString
            Case Is = 0
                sxa = ""
            Case Is > 0
                sxa = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                sxb = b.ToString
            Case Is = 0
                sxb = ""
            Case Is > 0
                sxb = "+" & b.ToString
        End Select
        ' The answer is the single factor followed by "^", e.g. "(x-4)^".
        ss = "(" & sx & sxa & ")^"
        monst0 = sc
        mkota0 = ss
        stkota0 = ss
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a difference of squares sx^ - a² whose answer is (sx+a)(sx-a), with a signed and of
    ''' magnitude 1..15.
    ''' </summary>
    Sub Siki45()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d As Integer
        Dim sxa, sxb, sx, sb, sa, ssb, ssa As String
        Dim sc, ss As String
        Dim s0, s1, s2 As String
        Dim s3, s4, s5 As String
        sxa = ""
        sxb = ""
        sx = ""
        sb = ""
        sa = ""
        ssb = ""
        ssa = ""
        sc = ""
        ss = ""
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        a = rnd.Next(1, 16)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        ' b=-a makes the middle coefficient zero, so ssb is empty and the question has only two
        ' terms; the constant a*b is -a².
        b = -1 * a
        d = a + b
        Select Case d
            Case Is < -1
                ssb = d.ToString & sx
            Case -1
                ssb = "-" & sx
            Case 0
                ssb = ""
            Case 1
                ssb = "+" & sx
            Case Is > 1
                ssb = "+" & d.ToString & sx
        End Select
        c = a * b
        Select Case c
            Case Is < 0
                ssa = c.ToString
            Case Is = 0
                ssa = ""
            Case Is > 0
                ssa = "+" & c.ToString
        End Select
        ' Example: a=7 gives c=-49 and the question "x^-49".
        sc = sx & "^" & ssb & ssa
        Select Case a
            Case Is < 0
                sxa = a.ToString
            Case Is = 0
                sxa = ""
            Case Is > 0
                sxa = "+" & a.ToString
        End Select
        Select Case b
            Case Is < 0
                sxb = b.ToString
            Case Is = 0
                sxb = ""
            Case Is > 0
                sxb = "+" & b.ToString
        End Select
        ' The answer for a=7 is "(x+7)(x-7)"; a negative a puts the minus factor first, e.g.
        ' "(x-7)(x+7)".
        sa = "(" & sx & sxa & ")"
        sb = "(" & sx & sxb & ")"
        ss = sa & sb
        monst0 = sc
        mkota0 = ss
        stkota0 = ss
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a monic quadratic with fractional roots: the answer is (sx + a/c)(sx + b/d) and the
    ''' question expands it to sx^ + (a/c + b/d)sx + ab/(cd), each coefficient reduced to lowest
    ''' terms.
    ''' </summary>
    Sub Siki46()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, e, f, g As Integer
        Dim sxa, sxb, sxc, sxd, sx, s1 As String
        Dim s2, s3, s4 As String
        sxa = ""
        sxb = ""
        sxc = ""
        sxd = ""
        sx = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        Dim cp1 As Boolean
        ' Each pass draws both fractions, reduces them and checks them; the loop repeats until the
        ' pair is acceptable.
        Do
            cp1 = False
            a = rnd.Next(1, 10)
            c = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' g ends as the largest h in 1..10 dividing both a and c; c is at most 10, so no
            ' common divisor is missed, and a/c becomes a reduced fraction.
            e = a
            f = c
            g = 1 'aとcのGCM
            For h As Integer = 1 To 10
                If e Mod h = 0 And f Mod h = 0 Then
                    g = h
                End If
            Next
            a = e / g
            c = f / g

            ' Same draw and reduction for the second fraction b/d.
            b = rnd.Next(1, 10)
            d = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            e = b
            f = d
            g = 1 'bとdのGCM
            For h As Integer = 1 To 10
                If e Mod h = 0 And f Mod h = 0 Then
                    g = h
                End If
            Next
            b = e / g
            d = f / g
            ' cp1 flags b/d equal to -(a/c), which would make the quadratic a difference of
            ' squares.
            If b = -1 * a And d = c Then
                cp1 = True
            End If
        Loop Until a * d <> b * c And d <> 1 And c <> 1 And cp1 = False
        ' A fraction is written as its sign followed by #|a|/c#, so the sign always sits outside
        ' the # pair.
        If c = 1 Then
            Select Case a
                Case Is < 0
                    sxa = a.ToString
                Case Is = 0
                    sxa = ""
                Case Is > 0
                    sxa = "+" & a.ToString
            End Select
        Else
            If a = 0 Then
                sxa = ""
            Else
                If a < 0 Then
                    sxa = "-#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                Else
                    sxa = "+#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                End If
            End If
        End If

        If d = 1 Then
            Select Case b
                Case Is < 0
                    sxb = b.ToString
                Case Is = 0
                    sxb = ""
                Case Is > 0
                    sxb = "+" & b.ToString
            End Select
        Else
            If b = 0 Then
                sxb = ""
            Else
                If b < 0 Then
                    sxb = "-#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                Else
                    sxb = "+#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                End If
            End If
        End If

        ' The answer puts each factor between the same pair of marker characters, with the letter
        ' and its signed fraction inside.
        s4 = "Í" & sx & sxa & "ÌÍ" & sx & sxb & "Ì"

        ' Middle coefficient a/c + b/d = (a*d + b*c)/(c*d). Since c*d is at most 100, scanning h
        ' up to 100 finds the full common divisor; if e is 0, every h divides it, so g becomes f,
        ' f reduces to 1 and the term is dropped.
        e = a * d + b * c
        f = c * d
        g = 1 'eとfのGCM
        For h As Integer = 1 To 100
            If e Mod h = 0 And f Mod h = 0 Then
                g = h
            End If
        Next
        e = e / g
        f = f / g
        ' A reduced denominator of 1 means a whole coefficient, formatted like an integer term
        ' with ±1 showing only the sign.
        If f = 1 Then
            Select Case e
                Case Is < -1
                    sxc = e.ToString & sx
                Case -1
                    sxc = "-" & sx
                Case 0
                    sxc = ""
                Case 1
                    sxc = "+" & sx
                Case Is > 1
                    sxc = "+" & e.ToString & sx
            End Select
        Else
            If e = 0 Then
                sxc = ""
            Else
                If e < 0 Then
                    sxc = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & sx
                Else
                    sxc = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & sx
                End If
            End If
        End If

        ' Constant term a*b/(c*d), reduced the same way and written without the letter.
        e = a * b
        f = c * d
        g = 1 'eとfのGCM
        For h As Integer = 1 To 100
            If e Mod h = 0 And f Mod h = 0 Then
                g = h
            End If
        Next
        e = e / g
        f = f / g
        If f = 1 Then
            Select Case e
                Case Is < 0
                    sxd = e.ToString
                Case Is = 0
                    sxd = ""
                Case Is > 0
                    sxd = "+" & e.ToString
            End Select
        Else
            If e = 0 Then
                sxd = ""
            Else
                If e < 0 Then
                    sxd = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                Else
                    sxd = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If
        End If
        ' Example: a=1, c=2, b=-1, d=3 gives the answer "Íx+#1/2#ÌÍx-#1/3#Ì"; the middle is
        ' (3-2)/6 and the constant -1/6, so the question is "x^+#1/6#x-#1/6#".
        s2 = sx & "^" & sxc & sxd
        monst0 = s2
        mkota0 = s4
        stkota0 = s4
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a perfect square with a fractional constant: the answer is (sx + a/c) squared, and
    ''' the question is sx^ + (2a/c)sx + a²/c², both reduced.
    ''' </summary>
    Sub Siki47()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Dim a, b, c, d, e, f, g As Integer
        Dim sxa, sxb, sxc, sxd, sx, s1 As String
        Dim s2, s3, s4 As String
        sxa = ""
        sxb = ""
        sxc = ""
        sxd = ""
        sx = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        ' a is signed with magnitude 1..19 and c is in 1..10; after reducing a/c, the draw is
        ' repeated until the denominator is above 1.
        Do
            a = rnd.Next(1, 20)
            c = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = a
            f = c
            g = 1 'aとcのGCM
            For h As Integer = 1 To 10
                If e Mod h = 0 And f Mod h = 0 Then
                    g = h
                End If
            Next
            a = e / g
            c = f / g
            ' Equal second fraction (b=a, d=c) lets the shared expansion code below produce a
            ' square.
            b = a
            d = c
        Loop Until c <> 1

        If c = 1 Then
            Select Case a
                Case Is < 0
                    sxa = a.ToString
                Case Is = 0
                    sxa = ""
                Case Is > 0
                    sxa = "+" & a.ToString
            End Select
        Else
            If a = 0 Then
                sxa = ""
            Else
                If a < 0 Then
                    sxa = "-#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                Else
                    sxa = "+#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                End If
            End If
        End If

        ' The answer is the single wrapped factor followed by one more marker character.
        s4 = "Í" & sx & sxa & "ÌÒ"

        ' The middle term is 2ac/c², which reduces to 2a/c; c² is at most 100, so the scan to 100
        ' covers it. Example: a=3, c=2 gives 12/4, reduced by 4 to a whole 3, written "+3x".
        e = a * d + b * c
        f = c * d
        g = 1 'eとfのGCM
        For h As Integer = 1 To 100
            If e Mod h = 0 And f Mod h = 0 Then
                g = h
            End If
        Next
        e = e / g
        f = f / g
        If f = 1 Then
            Select Case e
                Case Is < -1
                    sxc = e.ToString & sx
                Case -1
                    sxc = "-" & sx
                Case 0
                    sxc = ""
                Case 1
                    sxc = "+" & sx
                Case Is > 1
                    sxc = "+" & e.ToString & sx
            End Select
        Else
            If e = 0 Then
                sxc = ""
            Else
                If e < 0 Then
                    sxc = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & sx
                Else
                    sxc = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & sx
                End If
            End If
        End If

        ' Constant a²/c², which is positive and stays a fraction because a/c is already reduced
        ' and c is above 1, e.g. "+#9/4#".
        e = a * b
        f = c * d
        g = 1 'eとfのGCM
        For h As Integer = 1 To 100
            If e Mod h = 0 And f Mod h = 0 Then
                g = h
            End If
        Next
        e = e / g
        f = f / g
        If f = 1 Then
            Select Case e
                Case Is < 0
                    sxd = e.ToString
                Case Is = 0
                    sxd = ""
                Case Is > 0
                    sxd = "+" & e.ToString
            End Select
        Else
            If e = 0 Then
                sxd = ""
            Else
                If e < 0 Then
                    sxd = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                Else
                    sxd = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If
        End If
        ' For a=3, c=2 the question is "x^+3x+#9/4#".
        s2 = sx & "^" & sxc & sxd
        monst0 = s2
        mkota0 = s4
        stkota0 = s4
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a difference of squares with a fractional constant: the answer is (sx + a/c)(sx -
    ''' a/c) and the question is sx^ - a²/c².
    ''' </summary>
    Sub Siki48()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Dim a, b, c, d, e, f, g As Integer
        Dim sxa, sxb, sxc, sxd, sx, s1 As String
        Dim s2, s3, s4 As String
        sxa = ""
        sxb = ""
        sxc = ""
        sxd = ""
        sx = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        Do
            a = rnd.Next(1, 20)
            c = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = a
            f = c
            g = 1 'aとcのGCM
            For h As Integer = 1 To 10
                If e Mod h = 0 And f Mod h = 0 Then
                    g = h
                End If
            Next
            a = e / g
            c = f / g
            ' b=-a with d=c gives opposite fractions; a*d ≠ b*c then holds for any nonzero a, so
            ' the exit test depends on c being above 1.
            b = -1 * a
            d = c
        Loop Until a * d <> b * c And d <> 1 And c <> 1

        If c = 1 Then
            Select Case a
                Case Is < 0
                    sxa = a.ToString
                Case Is = 0
                    sxa = ""
                Case Is > 0
                    sxa = a.ToString
            End Select
        Else
            If a = 0 Then
                sxa = ""
            Else
                If a < 0 Then
                    sxa = "-#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                Else
                    sxa = "+#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                End If
            End If
        End If

        ' Second factor uses the negated fraction, so its sign is opposite to the first factor's.
        If d = 1 Then
            Select Case b
                Case Is < 0
                    sxb = b.ToString
                Case Is = 0
                    sxb = ""
                Case Is > 0
                    sxb = b.ToString
            End Select
        Else
            If b = 0 Then
                sxb = ""
            Else
                If b < 0 Then
                    sxb = "-#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                Else
                    sxb = "+#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                End If
            End If
        End If

        s4 = "Í" & sx & sxa & "ÌÍ" & sx & sxb & "Ì"

        ' The middle numerator is a*c - a*c = 0; every h divides 0, so g becomes f, f reduces to
        ' 1, e is 0 and sxc stays empty.
        e = a * d + b * c
        f = c * d
        g = 1 'eとfのGCM
        For h As Integer = 1 To 100
            If e Mod h = 0 And f Mod h = 0 Then
                g = h
            End If
        Next
        e = e / g
        f = f / g
        If f = 1 Then
            Select Case e
                Case Is < -1
                    sxc = e.ToString & sx
                Case -1
                    sxc = "-" & sx
                Case 0
                    sxc = ""
                Case 1
                    sxc = "+" & sx
                Case Is > 1
                    sxc = "+" & e.ToString & sx
            End Select
        Else
            If e = 0 Then
                sxc = ""
            Else
                If e < 0 Then
                    sxc = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & sx
                Else
                    sxc = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & sx
                End If
            End If
        End If

        ' Constant -a²/c², always negative, e.g. a=5, c=3 gives "-#25/9#".
        e = a * b
        f = c * d
        g = 1 'eとfのGCM
        For h As Integer = 1 To 100
            If e Mod h = 0 And f Mod h = 0 Then
                g = h
            End If
        Next
        e = e / g
        f = f / g
        If f = 1 Then
            Select Case e
                Case Is < 0
                    sxd = e.ToString
                Case Is = 0
                    sxd = ""
                Case Is > 0
                    sxd = "+" & e.ToString
            End Select
        Else
            If e = 0 Then
                sxd = ""
            Else
                If e < 0 Then
                    sxd = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                Else
                    sxd = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If
        End If
        s2 = sx & "^" & sxc & sxd
        s2 = sx & "^" & sxc & sxd
        ' For a=5, c=3 the question is "x^-#25/9#" and the answer is "Íx+#5/3#ÌÍx-#5/3#Ì".
        monst0 = s2
        mkota0 = s4
        stkota0 = s4
        stkota1 = ""
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a monic trinomial with its terms shown out of the usual order; the answer is
    ''' (sx+a)(sx+b), and stkota0 holds the same trinomial in standard order.
    ''' </summary>
    Sub Siki49()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Dim sxa, sxb, sx, sxc As String
        Dim s1, s2, s3, s4, s5, s6, s7 As String
        Dim a, b, c, d As Integer
        Dim cp1 As Boolean
        cp1 = True
        sxa = ""
        sxb = ""
        sx = ""
        sxc = ""
        s5 = ""
        s6 = ""
        s7 = ""
        s4 = ""
        s3 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        ' Draws are repeated until |a| ≠ |b| (so the sum d is never zero) and the sum and product
        ' are not both negative.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            d = a + b
            c = a * b
            ' cp1 rejects the case where both the middle coefficient and the constant are
            ' negative.
            If d < 0 And c < 0 Then
                cp1 = False
            Else
                cp1 = True
            End If
        Loop Until Math.Abs(a) <> Math.Abs(b) And cp1 = True
        ' sxa is the middle term without its sign, for the reordered question; s6 is the signed
        ' version for the standard-order form.
        Select Case d
            Case Is < -1
                sxa = Math.Abs(d).ToString & sx
                s6 = d.ToString & sx
            Case -1
                sxa = sx
                s6 = "-" & sx
            Case 0
                sxa = ""
                s6 = ""
            Case 1
                sxa = sx
                s6 = "+" & sx
            Case Is > 1
                sxa = d.ToString & sx
                s6 = "+" & d.ToString & sx
        End Select

        ' sxc holds the constant's magnitude and s5 its signed form; c is a product of two nonzero
        ' values, so it is never zero.
        Select Case c
            Case Is < 0
                sxc = Math.Abs(c).ToString
                s5 = c.ToString
            Case 0
                sxc = ""
                s5 = ""
            Case Is > 0
                sxc = Math.Abs(c).ToString
                s5 = "+" & c.ToString
        End Select

        ' This default order is always replaced below: d and c are both nonzero and the
        ' both-negative case is rejected, so one of the three sign branches always applies.
        s4 = sx & "^" & sxa & sxc

        ' Both positive: every term is joined with "+". Example: a=3, b=4 gives d=7, c=12 and, for
        ' the first arrangement, "12+7x+x^".
        If d > 0 And c > 0 Then
            Select Case rnd.Next(0, 4)
                Case 0
                    s4 = sxc & "+" & sxa & "+" & sx & "^"
                Case 1
                    s4 = sxa & "+" & sxc & "+" & sx & "^"
                Case 2
                    s4 = sxa & "+" & sx & "^+" & sxc
                Case 3
                    s4 = sxa & "+" & sx & "^+" & sxc
            End Select
        End If

        ' Positive middle, negative constant: the minus sign goes in front of the constant's
        ' magnitude, e.g. a=5, b=-2 gives "3x-10+x^" or "3x+x^-10".
        If d > 0 And c < 0 Then
            If rnd.Next(0, 2) < 1 Then
                s4 = sxa & "-" & sxc & "+" & sx & "^"
            Else
                s4 = sxa & "+" & sx & "^-" & sxc
            End If

        End If

        ' Negative middle, positive constant: the minus sign goes in front of the middle term,
        ' e.g. a=-2, b=-3 gives "6-5x+x^" or "6+x^-5x".
        If d < 0 And c > 0 Then
            If rnd.Next(0, 2) < 1 Then
                s4 = sxc & "-" & sxa & "+" & sx & "^"
            Else
                s4 = sxc & "+" & sx & "^-" & sxa
            End If
        End If

        Select Case a
            Case Is < 0
                s1 = a.ToString
            Case Is = 0
                s1 = ""
            Case Is > 0
                s1 = "+" & a.ToString
        End Select

        Select Case b
            Case Is < 0
                s2 = b.ToString
            Case Is = 0
                s2 = ""
            Case Is > 0
                s2 = "+" & b.ToString
        End Select
        ' Answer for the first example is "(x+3)(x+4)".
        s7 = "(" & sx & s1 & ")(" & sx & s2 & ")"

        ' The shuffled text is the question, the standard-order trinomial goes to stkota0, and the
        ' factored form goes to both mkota0 and stkota1.
        monst0 = s4
        mkota0 = s7
        stkota0 = sx & "^" & s6 & s5
        stkota1 = s7
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a perfect-square trinomial shown with its terms reordered; the answer is (sx+a)^ and
    ''' stkota0 holds the standard-order trinomial.
    ''' </summary>
    Sub Siki50()
        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Dim sxa, sxb, sx, sxc As String
        Dim s1, s2, s3, s4, s5, s6, s7 As String
        Dim a, b, c, d As Integer
        Dim cp1 As Boolean
        cp1 = False
        sxa = ""
        sxb = ""
        sx = ""
        sxc = ""
        s5 = ""
        s6 = ""
        s7 = ""
        s4 = ""
        s3 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        ' With b=a, c=a² is always positive and d=2a is never zero, so cp1 becomes True and the
        ' first draw is accepted.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = a
            d = a + b
            c = a * b

            If d > 0 And c > 0 Then
                cp1 = True
            Else
                If d < 0 And c > 0 Then
                    cp1 = True
                Else
                    cp1 = False
                End If
            End If

        Loop Until cp1 = True
        ' Same split as the previous method: the unsigned middle term goes to the reordered
        ' question and the signed one to the standard form.
        Select Case d
            Case Is < -1
                sxa = Math.Abs(d).ToString & sx
                s6 = d.ToString & sx
            Case -1
                sxa = sx
                s6 = "-" & sx
            Case 0
                sxa = ""
                s6 = ""
            Case 1
                sxa = sx
                s6 = "+" & sx
            Case Is > 1
                sxa = d.ToString & sx
                s6 = "+" & d.ToString & sx
        End Select

        Select Case c
            Case Is < 0
                sxc = Math.Abs(c).ToString
                s5 = c.ToString
            Case 0
                sxc = ""
                s5 = ""
            Case Is > 0
                sxc = Math.Abs(c).ToString
                s5 = "+" & c.ToString
        End Select

        s4 = sx & "^" & sxa & sxc

        ' Positive a: all terms are joined with "+", e.g. a=2 gives "4+4x+x^" or "4x+4+x^".
        If d > 0 And c > 0 Then
            Select Case rnd.Next(0, 4)
                Case 0
                    s4 = sxc & "+" & sxa & "+" & sx & "^"
                Case 1
                    s4 = sxa & "+" & sxc & "+" & sx & "^"
                Case 2
                    s4 = sxa & "+" & sx & "^+" & sxc
                Case 3
                    s4 = sxa & "+" & sx & "^+" & sxc
            End Select
        End If

        ' Negative a: the minus sign goes before the middle term, e.g. a=-3 gives "9-6x+x^" or
        ' "9+x^-6x", with stkota0 "x^-6x+9".
        If d < 0 And c > 0 Then
            If rnd.Next(0, 2) < 1 Then
                s4 = sxc & "-" & sxa & "+" & sx & "^"
            Else
                s4 = sxc & "+" & sx & "^-" & sxa
            End If
        End If

        Select Case a
            Case Is < 0
                s1 = a.ToString
            Case Is = 0
                s1 = ""
            Case Is > 0
                s1 = "+" & a.ToString
        End Select

        Select Case b
            Case Is < 0
                s2 = b.ToString
            Case Is = 0
                s2 = ""
            Case Is > 0
                s2 = "+" & b.ToString
        End Select
        ' The answer is the single factor followed by "^", e.g. "(x-3)^".
        s7 = "(" & sx & s1 & ")^"

        monst0 = s4
        mkota0 = s7
        stkota0 = sx & "^" & s6 & s5
        stkota1 = s7
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a difference of squares between a perfect-square number and the squared letter,
    ''' written in one of two orders, each with its own factored answer.
    ''' </summary>
    Sub Siki51()

        Call syoki()
        miti(1) = 2 '式　回答の数
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"
        Dim sxa, sxb As String
        Dim sx, stmp As String
        Dim s3, s4 As String
        Dim a As Integer
        sxa = ""
        sxb = ""
        sx = ""
        s4 = ""
        s3 = ""
        stmp = ""
        Select Case rnd.Next(0, 3)
            Case 0
                sx = "x"
            Case 1
                sx = "y"
            Case 2
                sx = "a"
        End Select
        ' a is in 1..19 and stmp holds a² as text, so the constant is always a perfect square.
        a = rnd.Next(1, 20)
        stmp = (a * a).ToString
        sxa = a.ToString
        ' Number-first form: a=6 gives "36-x^" with the answer "(6+x)(6-x)", which is the only
        ' stored answer form.
        If rnd.Next(0, 2) < 1 Then
            s4 = stmp & "-" & sx & "^"
            s3 = "(" & sxa & "+" & sx & ")(" & sxa & "-" & sx & ")"
            stkota0 = s3
            stkota1 = ""
            stkota2 = ""
        Else
            ' Letter-negative form: a=6 gives "-36+x^"; stkota0 gets the standard order "x^-36"
            ' and stkota1 gets "(x+6)(x-6)".
            s4 = "-" & stmp & "+" & sx & "^"
            s3 = "(" & sx & "+" & sxa & ")(" & sx & "-" & sxa & ")"
            stkota0 = sx & "^-" & stmp
            stkota1 = s3
            stkota2 = ""
        End If

        ' Both branches finish by storing the chosen question and its factored answer.
        monst0 = s4
        mkota0 = s3

    End Sub
    '-----------------------------------------------------------------
End Class
