' Generates randomized algebra and arithmetic exercises on the form. Each public Sub draws numbers
' from rnd and redraws in Do loops until they fit its pattern. It then writes the question text to
' monst0, the final answer to mkota0, and up to three worked steps to stkota0–stkota2, with the
' instruction sentence in monst(0). Each Sub calls syoki() before it writes miti, monst and these
' result fields. The strings carry inline markers for display elsewhere: #num/den# for a fraction,
' &n& around a number whose answer is its square root, ^ after a squared term, and Í…Ì in place of
' round brackets.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a difference of two fourth powers with coefficients (ax/kx)^4 and (ay/ky)^4, and
    ''' expects the full factorization (p+q)(p−q)(p²+q²), where p and q are the first-power terms.
    ''' </summary>
    Public Sub Siki71()        'x^4-y^4 因数分解 完成

        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim ax, ay, kx, ky, px, py, kyu, bun As Integer
        Dim monst1, monst2, mkota1 As String
        Dim fra As Boolean = False
        Dim sx, sy, tx, ty, soy, soe As String
        sx = ""
        soy = ""
        soe = ""
        sy = ""
        tx = ""
        ty = ""
        mkota1 = ""
        monst1 = ""

        '①xを作る
        Select Case rnd.Next(0, 3)
            ' Only three letter pairs occur: x/y, a/b and a/x. sx always holds the first letter,
            ' which is the minuend.
            Case 0
                sx = "x"
                sy = "y"
            Case 1
                sx = "a"
                sy = "b"
            Case 2
                sx = "a"
                sy = "x"
        End Select

        ' Each coefficient is ax/kx (or ay/ky). It is a whole number from 1 to 3 in three cases
        ' out of seven, otherwise one of 1/2, 1/3, 2/3 or 3/2. All of these are already in lowest
        ' terms, so the #num/den# text built later never needs reducing.
        Do
            '②数を作る
            Select Case rnd.Next(0, 7)
                Case 0 To 2
                    ax = rnd.Next(1, 4)
                    kx = 1
                Case 3
                    ax = 1
                    kx = 2
                Case 4
                    ax = 1
                    kx = 3
                Case 5
                    ax = 2
                    kx = 3
                Case 6
                    ax = 3
                    kx = 2
            End Select

            Select Case rnd.Next(0, 7)
                Case 0 To 2
                    ay = rnd.Next(1, 4)
                    ky = 1
                Case 3
                    ay = 1
                    ky = 2
                Case 4
                    ay = 1
                    ky = 3
                Case 5
                    ay = 2
                    ky = 3
                Case 6
                    ay = 3
                    ky = 2
            End Select

            ' Cross-multiplying rejects equal ratios, such as 2/1 against 2/1 or 1/1 against 1/1,
            ' so the two terms never carry the same coefficient and the draw repeats until they
            ' differ.
            If ax * ky = ay * kx Then Continue Do
            Exit Do
        Loop

        '③式を作る
        kyu = ax * ax * ax * ax
        bun = kx * kx * kx * kx
        ' The question term uses the fourth power of the coefficient. It is left out when it
        ' equals 1, shown as a plain integer when the denominator is 1, and otherwise shown as
        ' #num/den#. For example, ax=2 and kx=3 give #16/81#.
        If bun = 1 Then
            If kyu = 1 Then
                mkota1 = sx & "¡"
            Else
                mkota1 = kyu.ToString & sx & "¡"
            End If
        Else
            mkota1 = "#" & kyu.ToString & "/" & bun.ToString & "#" & sx & "¡"
        End If

        ' The second term gets the same treatment and is always subtracted.
        kyu = ay * ay * ay * ay
        bun = ky * ky * ky * ky
        If bun = 1 Then
            If kyu = 1 Then
                mkota1 = mkota1 & "-" & sy & "¡"
            Else
                mkota1 = mkota1 & "-" & kyu.ToString & sy & "¡"
            End If
        Else
            mkota1 = mkota1 & "-#" & kyu.ToString & "/" & bun.ToString & "#" & sy & "¡"
        End If


        '@因数分解の公式つくり
        '   (x^2+y^2)(x^2-y^2)
        '   (x^2+y^2)(x+y)(x-y)

        kyu = ax
        ' soy and soe are the first-power terms, using the coefficients themselves, while tx and
        ' ty use the squared coefficients. Any fractional coefficient sets fra. Because kyu is
        ' never below 1, the two Case arms cover every value.
        bun = kx
        If bun = 1 Then
            Select Case kyu
                Case 1
                    soy = sx
                Case Is > 1
                    soy = kyu.ToString & sx
            End Select
        Else
            soy = "#" & kyu.ToString & "/" & bun.ToString & "#" & sx
            fra = True
        End If
        kyu = ay
        bun = ky
        If bun = 1 Then
            Select Case kyu
                Case 1
                    soe = sy
                Case Is > 1
                    soe = kyu.ToString & sy
            End Select
        Else
            soe = "#" & kyu.ToString & "/" & bun.ToString & "#" & sy
            fra = True
        End If

        kyu = ax * ax
        bun = kx * kx
        If bun = 1 Then
            Select Case kyu
                Case 1
                    tx = sx & "^"
                Case Is > 1
                    tx = kyu.ToString & sx & "^"
            End Select
        Else
            tx = "#" & kyu.ToString & "/" & bun.ToString & "#" & sx & "^"
            fra = True
        End If

        kyu = ay * ay
        bun = ky * ky
        If bun = 1 Then
            Select Case kyu
                Case 1
                    ty = sy & "^"
                Case Is > 1
                    ty = kyu.ToString & sy & "^"
            End Select
        Else
            ty = "#" & kyu.ToString & "/" & bun.ToString & "#" & sy & "^"
            fra = True
        End If


        ' When any fraction is present, Í and Ì replace the round brackets. Worked case with ax=2,
        ' kx=1, ay=1, ky=3 and x/y: the question is 16x¡-#1/81#y¡, the answer is
        ' Í2x+#1/3#yÌÍ2x-#1/3#yÌÍ4x^+#1/9#y^Ì, and the middle step is Í4x^-#1/9#y^ÌÍ4x^+#1/9#y^Ì.
        If fra Then
            monst1 = "Í" & soy & "+" & soe & "ÌÍ" & soy & "-" & soe & "ÌÍ" & tx & "+" & ty & "Ì"
            stkota0 = "Í" & tx & "-" & ty & "ÌÍ" & tx & "+" & ty & "Ì"
        Else
            monst1 = "(" & soy & "+" & soe & ")(" & soy & "-" & soe & ")(" & tx & "+" & ty & ")"
            stkota0 = "(" & tx & "-" & ty & ")(" & tx & "+" & ty & ")"
        End If

        ' The local names are crossed: mkota1 holds the question and monst1 the answer. stkota0 is
        ' the difference-of-squares step, stkota1 repeats the full answer, and there is no third
        ' step.
        monst0 = mkota1
        mkota0 = monst1
        stkota1 = monst1
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds an expression whose factorization (x+ay+b)(x+ay+d) comes from substituting u = x+ay.
    ''' The question disguises it as (x−ay)² + 4a·xy + (b+d)(x+ay) + bd, using (x+ay)² = (x−ay)² +
    ''' 4axy.
    ''' </summary>
    Public Sub Siki72()      '置き換えを使う因数分解 完成

        syoki()
        miti(1) = 2
        mkind0 = 3
        monst(0) = "次の式を因数分解しなさい。"

        Dim a, b, c, d, t1, t2, t, ta, gse, sem As Integer
        Dim sx, sy, tx, ty As String
        Dim mota, mkota1 As String

        mota = ""
        sx = ""
        sy = ""
        tx = ""
        ty = ""
        Dim o1, o2, o3 As String
        mkota1 = ""
        o1 = ""
        o2 = ""
        o3 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                mota = "x"
                o1 = "y"
            Case 1
                mota = "a"
                o1 = "b"
            Case 2
                mota = "a"
                o1 = "x"
        End Select

        ' a, b and d are each drawn from ±1 to ±9 and are never zero.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then d = -1 * d
        ' c = −a, so sy starts the square (x−ay)^; for example, a=2 gives (x-2y)^.
        c = -1 * a
        Select Case c
            Case Is < -1
                sx = c.ToString & o1
            Case -1
                sx = "-" & o1
            Case 1
                sx = "+" & o1
            Case Is > 1
                sx = "+" & c.ToString & o1
        End Select
        sy = "(" & mota & sx & ")^"

        ' t becomes the largest i up to 40 that divides 4a, b+d and (b+d)a. When b+d is 0, the
        ' last two values are 0, so t becomes |4a| (at most 36) and t1 ends up as ±1. The
        ' divisions below are exact because t divides each value.
        t1 = 4 * a
        t2 = b + d
        ta = (b + d) * a
        t = 1
        For i = 1 To 40
            If t1 Mod i = 0 And t2 Mod i = 0 And ta Mod i = 0 Then t = i Else Continue For
        Next
        t1 = t1 / t
        t2 = t2 / t
        ta = ta / t

        ' With no common factor, the middle part is written as x(4ay+(b+d)) followed by (b+d)a·y.
        ' For example, a=-1, b=2, d=1 give -x(4y-3)-3y, and the question becomes
        ' (x+y)^-x(4y-3)-3y+2.
        If t = 1 Then
            gse = 4 * a
            sem = b + d
            'gse=4a sem=b+d
            t = 1
            For i = 1 To 40
                If gse Mod i = 0 And sem Mod i = 0 Then t = i Else Continue For
            Next
            gse = gse / t
            sem = sem / t
            ' A negative 4a flips both gse and sem and turns into a leading minus, so the bracket
            ' always opens with a positive coefficient.
            If gse < 0 Then
                gse = -1 * gse
                sem = -1 * sem
                tx = "-"
            Else
                tx = "+"
            End If


            If sem = 0 Then
                tx = tx & gse.ToString & mota & o1
            Else
                If t = 1 Then
                    tx = tx & mota & "(" & gse.ToString & o1
                    If gse = 1 Then
                        tx = tx & mota & "(" & o1
                    End If
                    Select Case sem
                        Case Is < 0
                            tx = tx & sem.ToString & ")"
                        Case Is > 0
                            tx = tx & "+" & sem.ToString & ")"
                    End Select
                Else
                    tx = tx & t.ToString & mota & "(" & gse.ToString & o1
                    If gse = 1 Then
                        tx = tx & t.ToString & mota & "(" & o1
                    End If
                    Select Case sem
                        Case Is < 0
                            tx = tx & sem.ToString & ")"
                        Case Is > 0
                            tx = tx & "+" & sem.ToString & ")"
                    End Select
                End If
            End If
            ' The (b+d)a·y term completes the (b+d)(x+ay) part outside the bracket.
            c = (b + d) * a
            Select Case c
                Case Is < -1
                    sx = c.ToString & o1
                Case -1
                    sx = "-" & o1
                Case 0
                    sx = ""
                Case 1
                    sx = "+" & o1
                Case Is > 1
                    sx = "+" & c.ToString & o1
            End Select
            tx = tx & sx
        Else
            ' Here the common factor t is pulled out. t1, t2 and ta are flipped so the first is
            ' positive, and the sign of a (the same as the sign of 4a) goes in front of t.
            ' Example: a=2, b=3, d=1 give 8, 4 and 8, which share t=4, producing +4(2xy+x+2y).
            If t1 < 0 Then
                t1 = -1 * t1
                t2 = -1 * t2
                ta = -1 * ta
            End If
            c = t1
            Select Case c
                Case Is < -1
                    sx = c.ToString & mota & o1
                Case -1
                    sx = "-" & mota & o1
                Case 0
                    sx = ""
                Case 1
                    sx = mota & o1
                Case Is > 1
                    sx = c.ToString & mota & o1
            End Select
            tx = sx
            c = t2
            Select Case c
                Case Is < -1
                    sx = c.ToString & mota
                Case -1
                    sx = "-" & mota
                Case 0
                    sx = ""
                Case 1
                    sx = "+" & mota
                Case Is > 1
                    sx = "+" & c.ToString & mota
            End Select
            tx = tx & sx
            c = ta
            Select Case c
                Case Is < -1
                    sx = c.ToString & o1
                Case -1
                    sx = "-" & o1
                Case 0
                    sx = ""
                Case 1
                    sx = "+" & o1
                Case Is > 1
                    sx = "+" & c.ToString & o1
            End Select
            tx = tx & sx
            ' When b+d is 0, only the xy term is left, so no bracket is written; for example, a=-9
            ' gives -36xy.
            If (b + d) = 0 Then
                If a < 0 Then
                    tx = "-" & t.ToString & tx
                Else
                    tx = "+" & t.ToString & tx
                End If
            Else
                If a < 0 Then
                    tx = "-" & t.ToString & "(" & tx & ")"
                Else
                    tx = "+" & t.ToString & "(" & tx & ")"
                End If
            End If
        End If

        sy = sy & tx
        ' bd closes the question. Since b and d are nonzero, it is always appended with its sign.
        c = b * d
        Select Case c
            Case Is < 0
                sy = sy & c.ToString
            Case 0
                sy = sy
            Case Is > 0
                sy = sy & "+" & c.ToString
        End Select

        ' sx now holds +a·y for the factored answer, the opposite sign of the −a·y used inside the
        ' question's square.
        c = a
        Select Case c
            Case Is < -1
                sx = c.ToString & o1
            Case -1
                sx = "-" & o1
            Case 1
                sx = "+" & o1
            Case Is > 1
                sx = "+" & c.ToString & o1
        End Select
        c = b
        Select Case c
            Case Is < 0
                o2 = c.ToString
            Case 0
                o2 = ""
            Case Is > 0
                o2 = "+" & c.ToString
        End Select
        c = d
        Select Case c
            Case Is < 0
                o3 = c.ToString
            Case 0
                o3 = ""
            Case Is > 0
                o3 = "+" & c.ToString
        End Select

        ' The answer is (x+ay+b)(x+ay+d). When b equals d, it collapses to the square (x+ay+b)^.
        mkota1 = "(" & mota & sx & o2 & ")(" & mota & sx & o3 & ")" '49ページ
        If b = d Then

            mkota1 = "(" & mota & sx & o2 & ")^"
        End If


        monst0 = sy
        mkota0 = mkota1


        ' stkota0, the first worked step, is the fully expanded form x^ + 2axy + a²y^ + (b+d)x +
        ' (b+d)ay + bd.
        ty = mota & "^"
        Select Case 2 * a
            Case Is < 0
                ty = ty & (2 * a).ToString & mota & o1
            Case 0
                ty = ty
            Case Is > 0
                ty = ty & "+" & (2 * a).ToString & mota & o1
        End Select


        ' a² is at least 1, so the y^ term is always present, with no coefficient shown when a is
        ' ±1.
        Select Case a * a
            Case 1
                ty = ty & "+" & o1 & "^"
            Case Is > 1
                ty = ty & "+" & (a * a).ToString & o1 & "^"
        End Select

        Select Case b + d
            Case Is < -1
                ty = ty & (b + d).ToString & mota
            Case -1
                ty = ty & "-" & mota
            Case 0
                ty = ty
            Case 1
                ty = ty & "+" & mota
            Case Is > 1
                ty = ty & "+" & (b + d).ToString & mota
        End Select

        Select Case (b + d) * a
            Case Is < -1
                ty = ty & ((b + d) * a).ToString & o1
            Case -1
                ty = ty & "-" & o1
            Case 0
                ty = ty
            Case 1
                ty = ty & "+" & o1
            Case Is > 1
                ty = ty & "+" & ((b + d) * a).ToString & o1
        End Select


        Select Case d * b
            Case Is < 0
                ty = ty & (b * d).ToString
            Case 0
                ty = ty
            Case Is > 0
                ty = ty & "+" & (b * d).ToString
        End Select

        stkota0 = ty

        ' stkota1 rewrites the expression around (x+ay) as (x+ay)^ + (b+d)(x+ay) + bd, ready for
        ' substitution, and stkota2 is the answer. For a=-1, b=2, d=1 this step reads
        ' (x-y)^+3(x-y)+2.
        Select Case b + d
            Case Is < -1
                o2 = (b + d).ToString & "(" & mota & sx & ")"
            Case -1
                o2 = "-" & "(" & mota & sx & ")"
            Case 0
                o2 = ""
            Case 1
                o2 = "+" & "(" & mota & sx & ")"
            Case Is > 1
                o2 = "+" & (b + d).ToString & "(" & mota & sx & ")"
        End Select

        Select Case d * b
            Case Is < 0
                o3 = (b * d).ToString
            Case 0
                o3 = ""
            Case Is > 0
                o3 = "+" & (b * d).ToString
        End Select

        stkota1 = "(" & mota & sx & ")^" & o2 & o3
        stkota2 = mkota1

    End Sub

    ''' <summary>
    ''' Squares a root: the question is (&amp;n&amp;)^ or (-&amp;n&amp;)^, optionally negated, and
    ''' the answer is n or −n. The sign drawn for ta changes only the question text, since squaring
    ''' the negative root still gives n. For example, ta=-7 in case 1 gives -(-&amp;7&amp;)^ with
    ''' answer -7.
    ''' </summary>
    Public Sub Mojis1()      '累乗の計算 完成
        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta As Integer
        Dim monst1, mkota1 As String

        monst1 = ""
        mkota1 = ""

        Select Case rnd.Next(0, 2)
            Case 0
                ta = rnd.Next(1, 31)
                If rnd.Next(0, 2) < 1 Then ta = -1 * ta
                If ta < 0 Then
                    monst1 = "(-&" & Math.Abs(ta).ToString & "&)^"
                Else
                    monst1 = "(&" & Math.Abs(ta).ToString & "&)^"
                End If
                mkota1 = Math.Abs(ta).ToString
            Case 1
                ta = rnd.Next(1, 31)
                If rnd.Next(0, 2) < 1 Then ta = -1 * ta
                If ta < 0 Then
                    monst1 = "-(-&" & Math.Abs(ta).ToString & "&)^"
                Else
                    monst1 = "-(&" & Math.Abs(ta).ToString & "&)^"
                End If
                mkota1 = "-" & Math.Abs(ta).ToString
        End Select

        monst0 = monst1
        mkota0 = mkota1
        stkota0 = mkota1
        stkota1 = ""
        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Asks for the root of a perfect square. ta from 1 to 30 is squared inside &amp;…&amp;, so
    ''' &amp;144&amp; has answer 12 and -&amp;144&amp; has answer -12.
    ''' </summary>
    Public Sub Mojis2()       '2乗の計算 完成

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta As Integer
        Dim monst1, mkota1 As String

        monst1 = ""
        mkota1 = ""

        ta = rnd.Next(1, 31)
        If rnd.Next(0, 2) < 1 Then
            monst1 = "&" & (ta * ta).ToString & "&"
            mkota1 = ta.ToString
        Else
            monst1 = "-&" & (ta * ta).ToString & "&"
            mkota1 = "-" & ta.ToString
        End If

        monst0 = monst1
        mkota0 = mkota1
        stkota0 = mkota1
        stkota1 = ""
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' ta/so is divided by the largest i up to 30 that divides both. For example 4/6 becomes 2/3,
    ''' so the question shows 4/9 and the answer is 2/3.
    ''' </summary>
    Public Sub Mojis3()       '分数の2乗 完成

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta, so, xta, xso, kyu, bun As Integer
        Dim monst1, mkota1 As String

        monst1 = ""
        mkota1 = ""

        ' Draws repeat while the reduced denominator is 1, so the answer is always a fraction with
        ' a denominator above 1. Because both values are at most 30, the loop up to 30 always
        ' finds their full common divisor.
        Do
            ta = rnd.Next(1, 31)
            so = rnd.Next(1, 31)
            xta = ta
            xso = so
            bun = 1

            For i = 1 To 30
                If xta Mod i = 0 And xso Mod i = 0 Then bun = i Else Continue For
            Next
            xta = xta / bun
            xso = xso / bun
            If xso = 1 Then Continue Do Else Exit Do
        Loop

        ' ¶ precedes the squared fraction in the question. All three result fields carry the same
        ' reduced fraction, and there are no further steps.
        monst1 = "¶#" & (xta * xta).ToString & "/" & (xso * xso).ToString & "#"
        mkota1 = "#" & xta.ToString & "/" & xso.ToString & "#"

        monst0 = monst1
        mkota0 = mkota1
        stkota0 = mkota1
        stkota1 = ""
        stkota2 = ""
    End Sub

    Public Sub Mojis4()       '小数点の移動の計算 2乗 完成

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta As Integer
        Dim monst1, mkota1 As String

        monst1 = ""
        mkota1 = ""

        ' 10, 20 and 30 are redrawn, so ta always has a nonzero last digit.
        Do
            ta = rnd.Next(1, 31)
            If ta <> 10 And ta <> 20 And ta <> 30 Then Exit Do Else Continue Do
        Loop

        ' Case 0 turns ta=13 into the question &1.69& with answer 1.3. Case 1 gives &0.0169& with
        ' answer 0.13. Both use Double division and ToString, so the decimal separator follows the
        ' current culture.
        Select Case rnd.Next(0, 2)
            Case 0
                monst1 = "&" & (ta * ta / 100).ToString & "&"
                mkota1 = (ta / 10).ToString
            Case 1
                monst1 = "&" & (ta * ta / 10000).ToString & "&"
                mkota1 = (ta / 100).ToString
        End Select

        monst0 = monst1
        mkota0 = mkota1
        stkota0 = mkota1
        stkota1 = ""
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same reduced-fraction draw as Mojis3, but the question shows the fraction itself
    ''' after ¶, inside Í…Ì and followed by Ò. The answer is that fraction unchanged, for example
    ''' 2/3 for the question Í¶#2/3#ÌÒ.
    ''' </summary>
    Public Sub Mojis5()       '分数の2乗-1 完成

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta, so, xta, xso, kyu, bun As Integer
        Dim monst1, mkota1 As String

        monst1 = ""
        mkota1 = ""

        Do
            ta = rnd.Next(1, 31)
            so = rnd.Next(1, 31)
            xta = ta
            xso = so
            bun = 1

            For i = 1 To 30
                If xta Mod i = 0 And xso Mod i = 0 Then bun = i Else Continue For
            Next
            xta = xta / bun
            xso = xso / bun
            If xso = 1 Then Continue Do Else Exit Do
        Loop

        monst1 = "Í¶#" & xta.ToString & "/" & xso.ToString & "#ÌÒ"
        mkota1 = "#" & xta.ToString & "/" & xso.ToString & "#"

        monst0 = monst1
        mkota0 = mkota1
        stkota0 = mkota1
        stkota1 = ""
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Multiplies two roots &amp;ta&amp;×&amp;so&amp;, each taken from 2 to 30.
    ''' </summary>
    Public Sub Mojis6()       '分母=平方の数 完成 2乗の積

        mkind0 = 1

        syoki()


        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta, so, xta, xso, xso2, bun, bun2 As Integer

        Dim monst1, mkota1 As String

        monst1 = ""
        mkota1 = ""


        Do
            ta = rnd.Next(2, 31)
            so = rnd.Next(2, 31)
            xso = ta * so
            bun = 1

            ' Mod binds more loosely than *, so this tests xso Mod (i*i). bun ends as the largest
            ' i up to 30 whose square divides xso. Products reach at most 900 = 30², so every
            ' square factor is within range.
            For i = 1 To 30
                If xso Mod i * i = 0 Then bun = i Else Continue For
            Next
            xso = xso / bun / bun
            bun2 = bun
            ' Any pair whose product has a square factor is redrawn, for example 2×8=16 with bun
            ' 4. Only square-free products such as 3×5=15 survive, which gives the answer &15&.
            If bun2 <> 1 Then Continue Do Else Exit Do

        Loop

        If xso = 1 Then
            mkota1 = bun2.ToString
        Else
            If bun2 = 1 Then
                mkota1 = "&" & xso.ToString & "&"
            Else
                If bun2 = 1 Then
                    mkota1 = "&" & xso.ToString & "&"
                Else
                    mkota1 = bun2.ToString & "&" & xso.ToString & "&"
                End If
            End If
        End If
        monst1 = "&" & ta.ToString & "&" & "×" & "&" & so.ToString & "&"

        monst0 = monst1
        mkota0 = mkota1
        stkota0 = mkota1
        stkota1 = ""
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Multiplies two roots whose product is a perfect square, for example &amp;2&amp;×&amp;8&amp;
    ''' = 4, and fills in worked steps.
    ''' </summary>
    Public Sub Mojis7()        '　平方数を作る逆さん分を掛け算にして、因数分解　２１

        mkind0 = 1

        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim ta1, so1, ta2, so2, xt1, xs1, bun, xt2, xs2, kyu As Integer

        Dim monst2, mkota2, sbatu1, sbatu2, sbatu3, sbatu4 As String

        monst2 = ""
        mkota2 = ""

        Do
            ' A factor is redrawn when it is itself a perfect square (xt1 reduces to 1), though it
            ' may still contain a square factor, as 8 or 50 do.
            Do
                ta1 = rnd.Next(2, 51)
                xt1 = ta1
                bun = 1

                For i = 1 To 30
                    If xt1 Mod i * i = 0 Then bun = i Else Continue For
                Next
                xt1 = xt1 / bun / bun

                If xt1 = 1 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Loop


            Do
                so1 = rnd.Next(2, 51)
                xs1 = so1
                bun = 1

                For i = 1 To 30
                    If xs1 Mod i * i = 0 Then bun = i Else Continue For
                Next
                xs1 = xs1 / bun / bun

                If xs1 = 1 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Loop

            ' The pair is kept only if the product reduces to 1 and the two numbers differ. Roots
            ' above 30 are out of reach: 32×50=1600 gives bun 20 and xt2 4, so that pair is
            ' redrawn.
            xt2 = ta1 * so1
            bun = 1

            For i = 1 To 30
                If xt2 Mod i * i = 0 Then bun = i Else Continue For
            Next
            xt2 = xt2 / bun / bun
            kyu = bun
            If Not (xt2 = 1 And ta1 <> so1) Then Continue Do
            Exit Do
        Loop

        monst2 = "&" & ta1.ToString & "&" & "×" & "&" & so1.ToString & "&"

        ' kyu is the root of the product and is the answer. If the text built with Soinsubunkai
        ' equals the question, the first step shows the answer directly and the other steps are
        ' blank. Otherwise the second step is &kyu^& and the third is the answer.
        If xt2 = 1 Then
            mkota2 = kyu.ToString
            stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"
            If stkota0 = monst2 Then
                stkota0 = mkota2
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = "&" & kyu.ToString & "^" & "&"
                stkota2 = mkota2
            End If

        Else
            If kyu = 1 Then
                mkota2 = "&" & xt2.ToString & "&"
                stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"
                If stkota0 = monst2 Then
                    stkota0 = mkota2
                    stkota1 = ""
                    stkota2 = ""
                Else
                    stkota1 = mkota2
                    stkota2 = ""
                End If

            Else
                If kyu = 1 Then
                    mkota2 = "&" & xt2.ToString & "&"
                    stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"
                    If stkota0 = monst2 Then
                        stkota0 = mkota2
                        stkota1 = ""
                        stkota2 = ""
                    Else
                        stkota1 = mkota2
                        stkota2 = ""
                    End If
                Else
                    mkota2 = kyu.ToString & "&" & xt2.ToString & "&"
                    stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"
                    stkota1 = "&" & kyu.ToString & "^×" & xt2.ToString & "&"
                    stkota2 = mkota2
                End If
            End If
        End If

        monst0 = monst2
        mkota0 = mkota2

    End Sub

    ''' <summary>
    ''' Multiplies two roots that are not perfect squares and whose product simplifies to
    ''' k&amp;r&amp;, with k above 1, r above 1 and r below 100.
    ''' </summary>
    Public Sub Mojis8()      'ルートの分解  一番上のやつ 2乗 完成

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta1, so1, ta2, so2, xt1, xs1, bun, xt2, xs2, kyu As Integer
        Dim monst2, mkota2, sbatu1, sbatu2, sbatu3, sbatu4 As String

        monst2 = ""
        mkota2 = ""

        Do
            Do
                Do
                    ta1 = rnd.Next(2, 51)
                    xt1 = ta1
                    bun = 1

                    For i = 1 To 30
                        If xt1 Mod i * i = 0 Then bun = i Else Continue For
                    Next
                    xt1 = xt1 / bun / bun

                    If xt1 = 1 Then
                        Continue Do
                    Else
                        Exit Do
                    End If
                Loop

                Do
                    so1 = rnd.Next(2, 51)
                    xs1 = so1
                    bun = 1

                    For i = 1 To 30
                        If xs1 Mod i * i = 0 Then bun = i Else Continue For
                    Next
                    xs1 = xs1 / bun / bun

                    If xs1 = 1 Then
                        Continue Do
                    Else
                        Exit Do
                    End If
                Loop

                xt2 = ta1 * so1
                bun = 1

                ' i runs to 50 because the product can reach 50×49=2450, which is below 2500, so
                ' bun is the largest i whose square divides it. Example: 6×10=60 gives bun 2 and
                ' xt2 15.
                For i = 1 To 50
                    If xt2 Mod i * i = 0 Then bun = i Else Continue For
                Next
                xt2 = xt2 / bun / bun
                kyu = bun

                ' Products that are perfect squares and products that are square-free are both
                ' redrawn.
                If kyu <> 1 And xt2 <> 1 Then
                    Exit Do
                Else
                    Continue Do
                End If


            Loop

            ' The answer is k&r& with middle step &k^×r&; for example, 2&15& follows &2^×15&.
            If xt2 = 1 Then
                mkota2 = kyu.ToString

            Else
                If kyu = 1 Then
                    mkota2 = "&" & xt2.ToString & "&"
                    stkota1 = "&" & xt2.ToString & "^" & "&"
                    stkota2 = mkota2
                Else

                    If kyu = 1 Then
                        mkota2 = "&" & xt2.ToString & "&"
                        stkota1 = "&" & xt2.ToString & "^" & "&"
                        stkota2 = mkota2
                    Else
                        mkota2 = kyu.ToString & "&" & xt2.ToString & "&"
                        stkota1 = "&" & kyu.ToString & "^" & "×" & xt2.ToString & "&"
                        stkota2 = mkota2
                    End If
                End If
            End If

            ' monst2 is rebuilt on each pass, and the outer loop repeats the whole draw until the
            ' leftover radicand is below 100.
            monst2 = "&" & ta1.ToString & "&" & "×" & "&" & so1.ToString & "&"

        Loop Until xt2 < 100


        monst0 = monst2
        mkota0 = mkota2
        ' stkota0 is set once, after the loop, from the final pair.
        stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"

    End Sub

    ''' <summary>
    ''' Applies the same simplification with coefficients mae1 and mae2 (1 to 6) in front of roots
    ''' from 2 to 18 that are not perfect squares. The coefficient in the answer, bu2, is
    ''' bun·mae1·mae2.
    ''' </summary>
    Public Sub Mojis9()      'ルートの分解 ルートの前に数がある 2乗

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim ta1, so1, ta2, so2, xt1, xs1, bun, xt2, xs2, bu2, mae1, mae2, kotae1, kotae2 As Integer
        Dim monst1, monst2, mkota1, mkota2, sbatu1, sbatu2, sbatu3, sbatu4 As String

        monst1 = ""
        monst2 = ""
        mkota2 = ""
        sbatu1 = ""

        Do
            mae1 = rnd.Next(1, 7)
            Do
                ta1 = rnd.Next(2, 19)
                xt1 = ta1
                bun = 1

                For i = 1 To 10
                    If xt1 Mod i * i = 0 Then bun = i Else Continue For
                Next
                xt1 = xt1 / bun / bun

                If xt1 = 1 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Loop

            mae2 = rnd.Next(1, 7)
            Do
                so1 = rnd.Next(2, 19)
                xs1 = so1
                bun = 1

                For i = 1 To 10
                    If xs1 Mod i * i = 0 Then bun = i Else Continue For
                Next
                xs1 = xs1 / bun / bun

                If xs1 = 1 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Loop

            ' A coefficient of 1 is left out of the question text.
            If mae1 = 1 Then
                monst1 = "&" & ta1.ToString & "&"
            Else
                monst1 = mae1.ToString & "&" & ta1.ToString & "&"
            End If
            If mae2 = 1 Then
                monst2 = "&" & so1.ToString & "&"
            Else
                monst2 = mae2.ToString & "&" & so1.ToString & "&"
            End If

            sbatu1 = monst1 & "×" & monst2
            ' stkota0 puts the combined coefficient mae1·mae2 before the Soinsubunkai text and
            ' omits it when it is 1.
            If mae1 * mae2 = 1 Then
                stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"
            Else
                stkota0 = (mae1 * mae2).ToString & "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "&"
            End If
            xt2 = ta1 * so1
            bun = 1

            ' Products are at most 18×17=306, so i up to 100 covers every square factor.
            For i = 1 To 100
                If xt2 Mod i * i = 0 Then bun = i Else Continue For
            Next
            xt2 = xt2 / bun / bun
            bu2 = bun * mae1 * mae2

            ' For a perfect-square product, the answer is the whole number bu2, and the middle
            ' step keeps mae1·mae2 outside the squared bun.
            If xt2 = 1 Then
                mkota2 = bu2.ToString

                If mae1 * mae2 = 1 Then
                    stkota1 = "&" & bu2.ToString & "^" & "&"
                    stkota2 = mkota2
                Else
                    stkota1 = (mae1 * mae2).ToString & "&" & (bu2 / mae1 / mae2).ToString & "^" & "&"
                    stkota2 = mkota2
                End If

            Else
                If bu2 = 1 Then
                    mkota2 = "&" & xt2.ToString & "&"
                    stkota1 = mkota2
                    stkota2 = ""
                Else
                    ' Example 2&6&×3&10&: 60 reduces to bun 2 and xt2 15, so bu2 is 12 and the
                    ' answer is 12&15&, with middle step 6&2^×15&. The radicand expression
                    ' (60·4·9)/12/12 = 15 equals that same xt2.
                    mkota2 = bu2.ToString & "&" & xt2.ToString & "&"
                    stkota1 = (mae1 * mae2).ToString & "&" & (bu2 / mae1 / mae2).ToString & "^" & "×" & ((ta1 * so1 * mae1 * mae1 * mae2 * mae2) / bu2 / bu2) & "&"
                    stkota2 = mkota2
                    ' When bun is 1, no square was pulled out, so the middle step is just
                    ' mae1·mae2&xt2&. A step that then reads the same as the answer is dropped.
                    If bu2 / mae1 / mae2 = 1 Then
                        stkota1 = (mae1 * mae2).ToString & "&" & ((ta1 * so1 * mae1 * mae1 * mae2 * mae2) / bu2 / bu2) & "&"
                        If stkota1 = mkota2 Then
                            stkota2 = ""
                        Else
                            stkota2 = mkota2
                        End If
                        If mae1 * mae2 = 1 Then
                            stkota1 = mkota2
                            stkota2 = ""
                        End If
                    End If
                End If

            End If

        Loop Until xt2 < 100

        ' Draws such as 13×17=221 leave a radicand of 100 or more and are repeated by the Loop
        ' Until. Only sbatu1 and mkota2 from the final pass become the question and answer.
        monst0 = sbatu1
        mkota0 = mkota2

    End Sub
    ''' <summary>
    ''' Multiplies three roots from 2 to 10, none of them a perfect square, and simplifies the
    ''' product.
    ''' </summary>
    Public Sub Mojis10()      'ルートの分解　3つバージョン     2乗

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim ta1, so1, sank1, xt1, xs1, xsan1, bun, xt2, xs2, xsan2, kyu As Integer
        Dim monst1, monst2, mkota1, mkota2, sbatu1, sbatu2, sbatu3, sbatu4 As String

        monst1 = ""
        monst2 = ""
        mkota1 = ""
        mkota2 = ""
        sbatu1 = ""


        ' Each of the three draws is repeated while its value is a perfect square, such as 4 or 9.
        Do
            ta1 = rnd.Next(2, 11)
            xt1 = ta1
            bun = 1
            For i = 1 To 11
                If xt1 Mod i * i = 0 Then bun = i Else Continue For
            Next
            xt1 = xt1 / bun / bun
            If xt1 = 1 Then Continue Do Else Exit Do
        Loop

        Do
            so1 = rnd.Next(2, 11)
            xs1 = so1
            bun = 1
            For i = 1 To 10
                If xs1 Mod i * i = 0 Then bun = i Else Continue For
            Next
            xs1 = xs1 / bun / bun
            If xs1 = 1 Then Continue Do Else Exit Do
        Loop

        Do
            sank1 = rnd.Next(2, 11)
            xsan1 = sank1
            bun = 1
            For i = 1 To 10
                If xsan1 Mod i * i = 0 Then bun = i Else Continue For
            Next
            xsan1 = xsan1 / bun / bun
            If xsan1 = 1 Then Continue Do Else Exit Do
        Loop

        monst2 = "&" & ta1.ToString & "&" & "×" & "&" & so1.ToString & "&" & "×" & "&" & sank1.ToString & "&"
        stkota0 = "&" & Soinsubunkai(ta1) & "×" & Soinsubunkai(so1) & "×" & Soinsubunkai(sank1) & "&"

        xt2 = ta1 * so1 * sank1
        bun = 1

        ' Products reach at most 10·10·10=1000, below 35², so i up to 35 covers them. For example,
        ' 2, 3 and 6 make 36, giving answer 6 with step &6^&; 2, 5 and 6 make 60, giving 2&15&
        ' after &2^×15&.
        For i = 1 To 35
            If xt2 Mod i * i = 0 Then bun = i Else Continue For
        Next

        xt2 = xt2 / bun / bun

        kyu = bun

        If xt2 = 1 Then
            mkota2 = kyu.ToString
            stkota1 = "&" & kyu.ToString & "^" & "&"
            stkota2 = mkota2

        Else
            ' When the product is square-free, the middle step equals the answer and the last step
            ' is left blank.
            If kyu = 1 Then
                mkota2 = "&" & xt2.ToString & "&"
                stkota1 = mkota2
                stkota2 = ""
            Else
                mkota2 = kyu.ToString & "&" & xt2.ToString & "&"
                stkota1 = "&" & kyu.ToString & "^" & "×" & xt2.ToString & "&"
                stkota2 = mkota2
            End If
        End If


        monst0 = monst2
        mkota0 = mkota2

    End Sub
End Class
