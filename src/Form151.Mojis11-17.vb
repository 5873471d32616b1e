' Generates random square-root division drills for Form151. Each routine first sets mkind0 to 1
' and calls syoki(). Only after that does it write miti(1), the instruction in monst(0), the
' problem text in monst0, the simplified answer in mkota0, and up to three figure lines in stkota0
' to stkota2. The answers are reduced the same way in every routine: cancel the radicands' common
' factor by trial division, rewrite √(f/g) as √(f·g)/g, pull the largest square out of the root,
' then cancel the outside coefficient against the denominator. Routines that redraw numbers repeat
' until the remaining radicand or product is small enough. In Mojis13 to Mojis17 the figure shows
' the reduced fraction and a partly simplified form, and lines that would only repeat the answer
' or the previous line are emptied or replaced.
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Builds a quotient of two square roots whose answer is the root of a prime. a is one of the
    ''' eight primes from 2 to 19, b is one of the eleven primes from 2 to 31, and c = a·b, so √c ÷
    ''' √a = √b. For example, a = 7 and b = 13 give √91 ÷ √7 with answer √13.
    ''' </summary>
    Sub Mojis11()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c As Integer
        Dim kaitu As String = ""
        Dim kotae As String = ""

        ' The pair is redrawn until the product is at most 100, so a pair such as 19·31 = 589 just
        ' repeats the draw. a and b may be the same prime: 7 and 7 give √49 ÷ √7 = √7.
        Do

            Select Case rnd.Next(0, 8)
                Case 0 : a = 2
                Case 1 : a = 3
                Case 2 : a = 5
                Case 3 : a = 7
                Case 4 : a = 11
                Case 5 : a = 13
                Case 6 : a = 17
                Case 7 : a = 19
            End Select

            Select Case rnd.Next(0, 11)
                Case 0 : b = 2
                Case 1 : b = 3
                Case 2 : b = 5
                Case 3 : b = 7
                Case 4 : b = 11
                Case 5 : b = 13
                Case 6 : b = 17
                Case 7 : b = 19
                Case 8 : b = 23
                Case 9 : b = 29
                Case 10 : b = 31
            End Select

        Loop Until a * b < 101

        c = a * b

        ' By the arithmetic above, the &…& tokens enclose each radicand, so this text reads √c ÷
        ' √a.
        kaitu = "&" & c.ToString & "&÷&" & a.ToString & "&" 'ディフォルトのテキストボックス内の文
        kotae = "&" & b.ToString & "&"

        monst0 = kaitu
        mkota0 = kotae

        ' The first figure line shows the radicands combined as the fraction c/a, the second line
        ' is the answer, and the third line stays empty.
        stkota0 = "¶#" & c.ToString & "/" & a.ToString & "#" '図に表示する問題
        stkota1 = "&" & b.ToString & "&"
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' a and b are drawn from 2 to 9 and the dividend radicand is a²·b, so √b cancels and the
    ''' answer is the whole number a. For example, a = 3 and b = 5 give √45 ÷ √5, figure lines √9
    ''' and 3, and answer 3.
    ''' </summary>
    Sub Mojis12()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c As Integer
        Dim kaitu As String = ""
        Dim kotae As String = ""

        a = rnd.Next(2, 10)
        b = rnd.Next(2, 10)

        c = a * a * b

        kaitu = "&" & c.ToString & "&÷&" & b.ToString & "&" 'ディフォルトのテキストボックス内の文
        ' The answer has no root tokens because it is always the integer a.
        kotae = a.ToString

        monst0 = kaitu
        mkota0 = kotae

        stkota0 = "&" & (a * a).ToString & "&" '図に表示する問題
        stkota1 = a.ToString
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Asks for √a ÷ √b with a from 2 to 99 and b from 2 to 10. The result is written in simplest
    ''' radical form: an integer, a coefficient times a root, or a fraction over the reduced
    ''' denominator.
    ''' </summary>
    Sub Mojis13()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer
        Dim f, g, h, i, j, k, l As Integer
        Dim kaitu As String = ""
        Dim kotae As String = ""

        Dim mozi As String = ""
        Dim mozi2 As String = ""

        Dim y As Integer

        ' Each pass recomputes the answer from scratch, and the draw repeats until the square-free
        ' part d left under the root is below 100.
        Do

            a = rnd.Next(2, 100)
            b = rnd.Next(2, 11)

            kaitu = "&" & a.ToString & "&÷&" & b.ToString & "&"

            f = a
            g = b

            ' Trial division keeps the last y that divides both numbers, which is their greatest
            ' common divisor because b is at most 10. Dividing reduces a/b to f/g; the Double
            ' produced by / converts back to Integer exactly because c divides both.
            c = 1
            For y = 1 To 100
                If f Mod y = 0 And g Mod y = 0 Then
                    c = y
                End If
            Next y

            f = f / c
            g = g / c

            ' √(f/g) is rewritten as √(f·g)/g so that only the numerator holds a root.
            d = f * g

            ' c becomes the largest y with y² dividing d, and d keeps the square-free rest. For d
            ' = 24, c = 2 and d = 6; the limit 100 covers d up to 990.
            c = 1
            For y = 1 To 100
                If d Mod (y * y) = 0 Then
                    c = y
                End If
            Next y
            d = d / c / c

            ' The factor pulled out becomes the coefficient f and is cancelled against g. c still
            ' holds the square factor when this loop starts, but y = 1 always divides, so c ends
            ' as the common divisor; 10 is enough because g is at most 10.
            e = c
            f = e
            For y = 1 To 10
                If f Mod y = 0 And g Mod y = 0 Then
                    c = y
                End If
            Next y

            f = f / c
            g = g / c

            ' Worked example a = 24, b = 9: the gcd 3 gives 8/3, d = 24 becomes 2²·6, the
            ' coefficient 2 shares nothing with 3, and the answer is #2√6/3#, meaning 2√6 over 3.
            If g = 1 Then
                If d = 1 Then
                    kotae = f.ToString
                Else
                    If f = 1 Then
                        kotae = "&" & d.ToString & "&"
                    Else
                        kotae = f.ToString & "&" & d.ToString & "&"
                    End If
                End If
            Else
                If d = 1 Then
                    kotae = "#" & f.ToString & "/" & g.ToString & "#"
                Else
                    If f = 1 Then
                        kotae = "#√" & d.ToString & "/" & g.ToString & "#"
                    Else
                        kotae = "#" & f.ToString & "√" & d.ToString & "/" & g.ToString & "#"
                    End If
                End If
            End If


        Loop Until d < 100

        monst0 = kaitu
        mkota0 = kotae

        ' The figure is rebuilt from the reduced fraction a/b without rationalising. Numerator and
        ' denominator each have their largest square pulled out separately, giving h with
        ' remainder j and i with remainder k; y up to 10 covers every square up to 100.
        f = a
        g = b
        c = 1
        For y = 1 To 100
            If f Mod y = 0 And g Mod y = 0 Then
                c = y
            End If
        Next y

        f = f / c
        g = g / c

        c = 1
        For y = 1 To 10
            If f Mod (y * y) = 0 Then
                c = y
            End If
        Next y

        h = c
        j = f / c / c

        If h = 1 Then
            mozi = ""
        Else
            mozi = h.ToString
        End If

        c = 1
        For y = 1 To 10
            If g Mod (y * y) = 0 Then
                c = y
            End If
        Next y

        i = c
        k = g / c / c

        If i = 1 Then
            mozi2 = ""
        Else
            mozi2 = i.ToString
        End If


        ' The first figure line is the reduced fraction, written as a single radicand when the
        ' denominator is 1. For a = 24 and b = 9 it is 8/3.
        stkota0 = "¶#" & f.ToString & "/" & g.ToString & "#"

        If g = 1 Then
            stkota0 = "&" & f.ToString & "&"
        End If

        ' The branches below replace this default form when a coefficient or remainder is 1. For
        ' 8/3 it is built from h = 2, j = 2, i = 1 and k = 3.
        stkota1 = "Þ#" & mozi & "√" & j.ToString & "/" & mozi2 & "ß" & k.ToString & "#Ý"
        If k = 1 Then
            If i = 1 Then
                stkota1 = mozi & "&" & j.ToString & "&"
            Else
                stkota1 = "#" & mozi & "√" & j.ToString & "/" & mozi2 & "#"
            End If
        End If
        If j = 1 Then
            If h = 1 Then
                stkota1 = "Þ#1/" & mozi2 & "√" & k.ToString & "#Ý"
            Else
                stkota1 = "Þ#" & mozi & "/" & mozi2 & "√" & k.ToString & "#Ý"
            End If
        End If


        If k = 1 And j = 1 Then
            If i = 1 Then
                stkota1 = h.ToString
            End If

            If h = 1 Then
                If i = 1 Then
                    stkota1 = "1"
                Else
                    stkota1 = "#1/" & i.ToString & "#"
                End If
            Else
                If i = 1 Then
                    stkota1 = h.ToString
                Else
                    stkota1 = "#" & h.ToString & "/" & i.ToString & "#"
                End If
            End If

        End If

        ' The third line is the final answer and is not shown twice. If the first line already
        ' equals it, both later lines are emptied; if the second line equals it, only the third is
        ' emptied.
        stkota2 = kotae

        If stkota0 = kotae Then
            stkota1 = ""
            stkota2 = ""
        Else
            If stkota1 = kotae Then
                stkota2 = ""
            Else
                stkota2 = kotae
            End If
        End If

        If stkota1 = stkota2 Then
            stkota2 = ""
        End If

    End Sub


    ''' <summary>
    ''' Asks for c√a ÷ d√b with radicands from 2 to 20 and coefficients from 1 to 7, leaving a
    ''' coefficient of 1 out of the text. The answer in mozi2 is reduced as in Mojis13, with the
    ''' drawn coefficients folded in before the final cancellation.
    ''' </summary>
    Sub Mojis14()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, i, j, k, l, m, n As Integer '数
        Dim kaitu As String = "" '課題文
        Dim kotae As String = "" '答え
        Dim k1 As String = "" '計算記号
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim T As String = ""
        Dim TA As String = ""
        Dim y As Integer

        Dim mozi As String = "" '文字
        Dim mozi2 As String = ""

        a = rnd.Next(2, 21)
        b = rnd.Next(2, 21)
        c = rnd.Next(1, 8)
        d = rnd.Next(1, 8)

        If c = 1 Then
            k1 = "&" & a.ToString & "&"
        Else
            k1 = c.ToString & "&" & a.ToString & "&"
        End If

        If d = 1 Then
            k2 = "&" & b.ToString & "&"
        Else
            k2 = d.ToString & "&" & b.ToString & "&"
        End If

        kaitu = k1 & "÷" & k2

        f = a
        h = b

        ' Greatest common divisor of the radicands by trial division; 20 is enough because both
        ' are at most 20.
        e = 1
        For y = 1 To 20
            If f Mod y = 0 And h Mod y = 0 Then
                e = y
            End If
        Next y

        f = f / e
        h = h / e
        g = f * h

        ' The quotient is now √(f·h)/h, and e becomes the largest square root factor of f·h, which
        ' can reach the hundreds, hence the limit 100.
        e = 1
        For y = 1 To 100
            If g Mod (y * y) = 0 Then
                e = y
            End If
        Next y

        g = g / e / e

        ' The outside coefficient is e·c over h·d. e is not reset before the next loop, but y = 1
        ' always divides, so e ends as the common divisor.
        i = e
        f = i * c
        h = h * d

        For y = 1 To 100
            If f Mod y = 0 And h Mod y = 0 Then
                e = y
            End If
        Next y

        f = f / e
        h = h / e

        ' Example c = 3, a = 8, d = 2, b = 6: the radicands reduce to 4/3, √12 becomes 2√3, the
        ' coefficient 6 over denominator 6 cancels, and mozi2 is √3.
        If h = 1 Then
            If g = 1 Then
                mozi2 = f.ToString
            Else
                If f = 1 Then
                    mozi2 = "&" & g.ToString & "&"
                Else
                    mozi2 = f.ToString & "&" & g.ToString & "&"
                End If
            End If
        Else
            If g = 1 Then
                mozi2 = "#" & f.ToString & "/" & h.ToString & "#"
            Else
                If f = 1 Then
                    mozi2 = "#√" & g.ToString & "/" & h.ToString & "#"
                Else
                    mozi2 = "#" & f.ToString & "√" & g.ToString & "/" & h.ToString & "#"
                End If
            End If
        End If


        monst0 = kaitu
        mkota0 = mozi2

        ' The first figure line reduces the coefficients c/d and the radicands a/b separately,
        ' each by its own gcd, into j/k and l/m. In the example these are 3/2 and 4/3.
        e = 1
        For y = 1 To 100
            If c Mod y = 0 And d Mod y = 0 Then
                e = y
            End If
        Next y

        j = c / e
        k = d / e

        e = 1
        For y = 1 To 100
            If a Mod y = 0 And b Mod y = 0 Then
                e = y
            End If
        Next y

        l = a / e
        m = b / e

        If j = 1 Then
            T = ""
        Else
            T = j.ToString
        End If

        If l = 1 Then
            TA = ""
        Else
            TA = "√" & l.ToString
        End If

        If l = 1 And j = 1 Then
            TA = ""
            j = 1
        End If

        If k = 1 Then
            k3 = ""
        Else
            k3 = k.ToString
        End If

        ' When m is 1, k3 is written even if k is 1, so the figure keeps a denominator unless the
        ' later branches replace the line.
        If m = 1 Then
            mozi = ""
            k3 = k.ToString
        Else
            mozi = "√" & m.ToString
        End If

        If m = 1 And k = 1 Then
            mozi = ""
            k = 1
        End If
        ' For the example this gives 3√4 over 2√3; the following branches handle a radicand or
        ' coefficient of 1.
        stkota0 = "Þ#" & T & TA & "/" & k3 & mozi & "#Ý"

        If m = 1 Then
            stkota0 = "#" & T & TA & "/" & k3 & "#"
        End If

        If m = 1 And k = 1 Then
            If l = 1 Then
                stkota0 = T
            Else
                stkota0 = T & "&" & l.ToString & "&"
            End If
        End If

        If j = 1 And l = 1 Then
            If m = 1 Then
                stkota0 = "#1/" & k3 & "#"
            Else
                stkota0 = "Þ#1/" & k3 & mozi & "#Ý"
            End If
        End If

        ' The second line moves squares out of each radicand into its coefficient, so j and k grow
        ' while l and m shrink; y up to 20 covers squares up to 400. For the example, √4 becomes
        ' 2, giving 6 over 2√3.
        e = 1
        For y = 1 To 20
            If l Mod (y * y) = 0 Then
                e = y
            End If
        Next y

        l = l / e / e
        j = j * e

        e = 1
        For y = 1 To 20
            If m Mod (y * y) = 0 Then
                e = y
            End If
        Next y

        m = m / e / e
        k = k * e

        If j = 1 Then
            T = ""
        Else
            T = j.ToString
        End If

        If l = 1 Then
            TA = ""
        Else
            TA = "√" & l.ToString
        End If

        If l = 1 And j = 1 Then
            TA = ""
            T = "1"
        End If


        If k = 1 Then
            k3 = ""
        Else
            k3 = k.ToString
        End If

        If m = 1 Then
            mozi = ""
            k3 = k.ToString
        Else
            mozi = "√" & m.ToString
        End If

        If m = 1 And k = 1 Then
            mozi = ""
            k = 1
        End If
        stkota1 = "Þ#" & T & TA & "/" & k3 & mozi & "#Ý"
        If m = 1 Then
            stkota1 = "Þ#" & T & TA & "/" & k3 & "#Ý"
        End If
        If l = 1 Then
            stkota1 = "Þ#" & T & TA & "/" & k3 & mozi & "#Ý"
        End If
        If m = 1 And k = 1 Then
            If l = 1 Then
                stkota1 = T
            Else
                stkota1 = T & "&" & l.ToString & "&"
            End If
        End If

        ' The third line starts as the answer. A second line that merely repeats the first is
        ' replaced by the answer, and any line equal to the answer or to the line above it is
        ' emptied.
        stkota2 = mozi2

        If stkota0 = mozi2 Then
            stkota1 = ""
            stkota2 = ""
        Else
            If stkota1 = stkota0 Then
                stkota1 = mozi2
                stkota2 = ""
            Else
                stkota2 = mozi2
            End If
        End If

        If stkota1 = stkota2 Then
            stkota2 = ""
        End If

        If stkota0 = mozi2 Then
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Asks for √a ÷ √b ÷ √c with a from 2 to 99 and b and c from 2 to 10. The two divisors are
    ''' treated as one denominator b·c and simplified as in Mojis13.
    ''' </summary>
    Sub Mojis15()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, i, j, k, l, m, n As Integer '数
        Dim kaitu As String = "" '課題文
        Dim kotae As String = "" '答え
        Dim y As Integer

        Dim mozi As String = "" '文字
        Dim mozi2 As String = ""

        Dim moz As String = ""
        Dim moz2 As String = ""
        Dim moz3 As String = ""
        Dim moz4 As String = ""

        ' The draw repeats until the square-free remainder e is below 100; k keeps the square
        ' factor that becomes the outside coefficient.
        Do

            a = rnd.Next(2, 100)
            b = rnd.Next(2, 11)
            c = rnd.Next(2, 11)
            f = a
            g = b * c

            d = 1
            For y = 1 To 100
                If f Mod y = 0 And g Mod y = 0 Then
                    d = y
                End If
            Next y

            f = f / d
            g = g / d

            e = f * g

            d = 1
            For y = 1 To 100
                If e Mod (y * y) = 0 Then
                    d = y
                End If
            Next y

            e = e / d / d

            k = d

        Loop Until e < 100

        kaitu = "&" & a.ToString & "&÷&" & b.ToString & "&÷&" & c.ToString & "&"

        ' d is not reset here, but y = 1 always divides, so d ends as the gcd of the coefficient
        ' and the denominator.
        f = k
        For y = 1 To 100
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        ' Example a = 90, b = 2, c = 5: 90/10 reduces to 9/1, √9 becomes 3, and the answer mozi is
        ' 3.
        If g = 1 Then
            If e = 1 Then
                mozi = f.ToString
            Else
                If f = 1 Then
                    mozi = "&" & e.ToString & "&"
                Else
                    mozi = f.ToString & "&" & e.ToString & "&"
                End If
            End If
        Else
            If e = 1 Then
                mozi = "#" & f.ToString & "/" & g.ToString & "#"
            Else
                If f = 1 Then
                    mozi = "#√" & e.ToString & "/" & g.ToString & "#"
                Else
                    mozi = "#" & f.ToString & "√" & e.ToString & "/" & g.ToString & "#"
                End If
            End If
        End If
        monst0 = kaitu
        mkota0 = mozi

        ' The figure restarts from the reduced radicand fraction; for the example it is 9 over 1,
        ' so the first line is √9.
        f = a
        g = b * c
        d = 1
        For y = 1 To 100
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        stkota0 = "¶#" & f.ToString & "/" & g.ToString & "#"
        If g = 1 Then
            stkota0 = "&" & f.ToString & "&"
        End If

        ' Squares are pulled out of numerator and denominator separately, into h√j and i√k. A part
        ' is written as "1" only when both its coefficient and its root are 1.
        d = 1
        For y = 1 To 10
            If f Mod (y * y) = 0 Then
                d = y
            End If
        Next y

        h = d
        j = f / d / d

        If h = 1 Then
            moz = ""
        Else
            moz = h.ToString
        End If

        If j = 1 Then
            moz4 = ""
            If h = 1 Then
                moz4 = "1"
            End If
        Else
            moz4 = "√" & j.ToString
        End If


        d = 1
        For y = 1 To 10
            If g Mod (y * y) = 0 Then
                d = y
            End If
        Next y

        i = d
        k = g / d / d

        If i = 1 Then
            moz2 = ""
        Else
            moz2 = i.ToString
        End If

        If k = 1 Then
            moz3 = ""
            If i = 1 Then
                moz3 = "1"
            End If
        Else
            moz3 = "√" & k.ToString
        End If

        ' For the example, h = 3 and j = i = k = 1, so the last override leaves just 3.
        stkota1 = "Þ#" & moz & moz4 & "/" & moz2 & moz3 & "#Ý"
        If k = 1 And i <> 1 Then
            stkota1 = "#" & moz & moz4 & "/" & moz2 & moz3 & "#"
        End If
        If k = 1 And i = 1 Then
            stkota1 = moz & "&" & j.ToString & "&"
        End If
        If k = 1 And i = 1 And j = 1 Then
            stkota1 = moz
        End If

        If stkota0 = mozi Then
            stkota1 = ""
            stkota2 = ""
        End If

        ' The third line starts as the answer and is dropped when the second line already equals
        ' it. A second line equal to the first is replaced by the answer. For the example, stkota1
        ' is 3, so the figure reads √9 then 3.
        stkota2 = mozi

        If stkota1 = mozi Then
            stkota2 = ""
        End If

        If stkota0 = stkota1 Then
            stkota1 = mozi
            stkota2 = ""
        End If

        ' When the first line is itself the answer, both later lines end empty.
        If stkota0 = mozi Then
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Asks for √a ÷ √b × √m, or √a × √m ÷ √b, with each number from 2 to 20. The order does not
    ''' change the value √(a·m/b), which is simplified as in Mojis15.
    ''' </summary>
    Sub Mojis16()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, i, j, k, l, m, n As Integer '数
        Dim kaitu As String = "" '課題文
        Dim kotae As String = "" '答え
        Dim y As Integer

        Dim mozi As String = "" '文字
        Dim mozi2 As String = ""

        Dim moz As String = ""
        Dim moz2 As String = ""
        Dim moz3 As String = ""
        Dim moz4 As String = ""

        Do

            ' The multiplied radicands go to the numerator. A gcd search to 20 suffices because b
            ' is at most 20, and the square search to 100 covers f·g up to 8000.
            a = rnd.Next(2, 21)
            b = rnd.Next(2, 21)
            m = rnd.Next(2, 21)
            f = a * m
            g = b
            d = 1
            For y = 1 To 20
                If f Mod y = 0 And g Mod y = 0 Then
                    d = y
                End If
            Next y

            f = f / d
            g = g / d

            e = f * g

            d = 1
            For y = 1 To 100
                If e Mod (y * y) = 0 Then
                    d = y
                End If
            Next y

            e = e / d / d

            k = d

        Loop Until e < 100

        ' rnd.Next(0, 2) returns 0 or 1, so each order is chosen about half the time.
        If rnd.Next(0, 2) < 1 Then
            kaitu = "&" & a.ToString & "&÷&" & b.ToString & "&×&" & m.ToString & "&"
        Else
            kaitu = "&" & a.ToString & "&×&" & m.ToString & "&÷&" & b.ToString & "&"
        End If


        ' Example a = 6, b = 3, m = 2: 12/3 reduces to 4/1, √4 becomes 2, and the answer is 2.
        f = k

        For y = 1 To 100
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        If g = 1 Then
            If e = 1 Then
                mozi = f.ToString
            Else
                If f = 1 Then
                    mozi = "&" & e.ToString & "&"
                Else
                    mozi = f.ToString & "&" & e.ToString & "&"
                End If
            End If
        Else
            If e = 1 Then
                mozi = "#" & f.ToString & "/" & g.ToString & "#"
            Else
                If f = 1 Then
                    mozi = "#√" & e.ToString & "/" & g.ToString & "#"
                Else
                    mozi = "#" & f.ToString & "√" & e.ToString & "/" & g.ToString & "#"
                End If
            End If
        End If
        monst0 = kaitu
        mkota0 = mozi

        ' The figure shows the reduced radicand fraction, √4 in the example. Squares are then
        ' pulled out of the numerator (y up to 20, covering 400) and the denominator (y up to 10,
        ' covering 100) separately.
        f = a * m
        g = b
        d = 1
        For y = 1 To 100
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        stkota0 = "¶#" & f.ToString & "/" & g.ToString & "#"
        If g = 1 Then
            stkota0 = "&" & f.ToString & "&"
        End If

        d = 1
        For y = 1 To 20
            If f Mod (y * y) = 0 Then
                d = y
            End If
        Next y

        h = d
        j = f / d / d

        If h = 1 Then
            moz = ""
        Else
            moz = h.ToString
        End If

        If j = 1 Then
            moz4 = ""
            If h = 1 Then
                moz4 = "1"
            End If
        Else
            moz4 = "√" & j.ToString
        End If


        d = 1
        For y = 1 To 10
            If g Mod (y * y) = 0 Then
                d = y
            End If
        Next y

        i = d
        k = g / d / d

        If i = 1 Then
            moz2 = ""
        Else
            moz2 = i.ToString
        End If

        If k = 1 Then
            moz3 = ""
            If i = 1 Then
                moz3 = "1"
            End If
        Else
            moz3 = "√" & k.ToString
        End If

        stkota1 = "Þ#" & moz & moz4 & "/" & moz2 & moz3 & "#Ý"
        If k = 1 And i <> 1 Then
            stkota1 = "#" & moz & moz4 & "/" & moz2 & moz3 & "#"
        End If
        If k = 1 And i = 1 Then
            stkota1 = moz & "&" & j.ToString & "&"
        End If
        If k = 1 And i = 1 And j = 1 Then
            stkota1 = moz
        End If

        If stkota0 = mozi Then
            stkota1 = ""
            stkota2 = ""
        End If

        ' Lines are pruned as in Mojis15: an answer already shown by the second line is not
        ' repeated, and a first line equal to the answer leaves both later lines empty.
        stkota2 = mozi

        If stkota1 = mozi Then
            stkota2 = ""
        End If

        If stkota0 = stkota1 Then
            stkota1 = mozi
            stkota2 = ""
        End If

        If stkota0 = mozi Then
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Asks for j√a ÷ k√b × l√i in either order, with radicands from 2 to 20 and coefficients from
    ''' 1 to 7, leaving coefficients of 1 out of the text. The radicand part is simplified first as
    ''' in Mojis16; then the drawn coefficients join the pulled-out square and are cancelled against
    ''' the denominator.
    ''' </summary>
    Sub Mojis17()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, i, j, k, l, m, n, o, p As Integer '数
        Dim y As Integer
        Dim kaitu As String = "" '課題文
        Dim kotae As String = "" '答え
        Dim q, q2, q3 As String '計算記号
        Dim r As String = ""
        Dim r2 As String = ""
        Dim moz As String = "" '文字
        Dim moz2 As String = ""

        Dim moz3 As String = ""
        Dim moz4 As String = ""
        Dim moz5 As String = ""
        Dim moz6 As String = ""

        Do

            a = rnd.Next(2, 21)
            b = rnd.Next(2, 21)
            i = rnd.Next(2, 21)
            j = rnd.Next(1, 8)
            k = rnd.Next(1, 8)
            l = rnd.Next(1, 8)

            f = a * i
            g = b

            d = 1
            For y = 1 To 20
                If f Mod y = 0 And g Mod y = 0 Then
                    d = y
                End If
            Next y

            f = f / d
            g = g / d

            e = f * g

            d = 1
            For y = 1 To 100
                If e Mod (y * y) = 0 Then
                    d = y
                End If
            Next y

            e = e / d / d

            ' c keeps the square factor taken out of √(f·g), which later becomes part of the
            ' coefficient.
            c = d

        Loop Until e < 100

        If j = 1 Then
            moz3 = "&" & a.ToString & "&"
        Else
            moz3 = j.ToString & "&" & a.ToString & "&"
        End If

        If k = 1 Then
            moz4 = "&" & b.ToString & "&"
        Else
            moz4 = k.ToString & "&" & b.ToString & "&"
        End If

        If l = 1 Then
            moz5 = "&" & i.ToString & "&"
        Else
            moz5 = l.ToString & "&" & i.ToString & "&"
        End If

        If rnd.Next(0, 2) < 1 Then
            kaitu = moz3 & "÷" & moz4 & "×" & moz5
        Else
            kaitu = moz3 & "×" & moz5 & "÷" & moz4
        End If

        ' The total coefficient is c·j·l over g·k, and 140 bounds the denominator at 20·7. d is
        ' not reset, but y = 1 always divides, so d ends as the common divisor.
        f = c * j * l
        g = g * k

        For y = 1 To 140
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        ' Example j = 2, a = 6, k = 3, b = 2, l = 1, i = 3: the radicands 18/2 reduce to 9/1,
        ' giving c = 3 and e = 1. The coefficient 6/3 reduces to 2, so the answer is 2.
        If g = 1 Then
            If e = 1 Then
                moz2 = f.ToString
            Else
                If f = 1 Then
                    moz2 = "&" & e.ToString & "&"
                Else
                    moz2 = f.ToString & "&" & e.ToString & "&"
                End If
            End If
        Else
            If e = 1 Then
                moz2 = "#" & f.ToString & "/" & g.ToString & "#"
            Else
                If f = 1 Then
                    moz2 = "#√" & e.ToString & "/" & g.ToString & "#"
                Else
                    moz2 = "#" & f.ToString & "√" & e.ToString & "/" & g.ToString & "#"
                End If
            End If
        End If
        monst0 = kaitu
        mkota0 = moz2

        ' The figure keeps the coefficient and radicand fractions apart. h/o is (j·l)/k reduced,
        ' with the limit 50 above any possible k, and f/g is (a·i)/b reduced. For the example
        ' these are 2/3 and 9/1.
        f = j * l
        g = k
        d = 1
        For y = 1 To 50
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        h = f
        o = g

        f = a * i
        g = b
        d = 1
        For y = 1 To 20
            If f Mod y = 0 And g Mod y = 0 Then
                d = y
            End If
        Next y

        f = f / d
        g = g / d

        ' The first line leaves out parts equal to 1; the example gives 2/3 followed by √9.
        If o = 1 Then
            If g = 1 Then
                If h = 1 Then
                    If f = 1 Then
                        stkota0 = "1"
                    Else
                        stkota0 = "&" & f.ToString & "&"
                    End If
                Else
                    If f = 1 Then
                        stkota0 = h.ToString
                    Else
                        stkota0 = h.ToString & "&" & f.ToString & "&"
                    End If
                End If
            Else
                If h = 1 Then
                    stkota0 = "¶#" & f.ToString & "/" & g.ToString & "#"
                Else
                    stkota0 = h.ToString & "¶#" & f.ToString & "/" & g.ToString & "#"
                End If
            End If
        Else
            If g = 1 Then
                If f = 1 Then
                    stkota0 = "#" & h.ToString & "/" & o.ToString & "#"
                Else
                    stkota0 = "#" & h.ToString & "/" & o.ToString & "#&" & f.ToString & "&"
                End If
            Else
                stkota0 = "#" & h.ToString & "/" & o.ToString & "#¶#" & f.ToString & "/" & g.ToString & "#"
            End If
        End If

        ' The drawn i and j are no longer needed and are reused. The squares pulled from f and g
        ' become i and j and are multiplied into the coefficients h and o, with m and n as the
        ' leftover radicands.
        d = 1
        For y = 1 To 20
            If f Mod (y * y) = 0 Then
                d = y
            End If
        Next y

        m = f / d / d
        i = d

        d = 1
        For y = 1 To 20
            If g Mod (y * y) = 0 Then
                d = y
            End If
        Next y

        n = g / d / d
        j = d

        i = i * h
        j = j * o

        If i = 1 Then
            moz3 = ""
        Else
            moz3 = i.ToString
        End If

        If m = 1 Then
            moz4 = ""
            If i = 1 Then
                moz4 = "1"
            End If
        Else
            moz4 = "√" & m.ToString
        End If

        If j = 1 Then
            moz5 = ""
        Else
            moz5 = j.ToString
        End If

        If n = 1 Then
            moz6 = ""
            If j = 1 Then
                moz6 = "1"
            End If
        Else
            moz6 = "√" & n.ToString
        End If

        stkota1 = "Þ#" & moz3 & moz4 & "/" & moz5 & moz6 & "#Ý"
        If n = 1 Then
            stkota1 = "#" & i.ToString & "/" & j.ToString & "#&" & m.ToString & "&"
        End If
        If n = 1 And j <> 1 Then
            stkota1 = "#" & moz3 & moz4 & "/" & moz5 & moz6 & "#"
        End If
        If n = 1 And j = 1 Then
            stkota1 = moz3 & "&" & m.ToString & "&"
        End If
        If n = 1 And j = 1 And m = 1 Then
            stkota1 = moz3
        End If

        If stkota0 = moz2 Then
            stkota1 = ""
            stkota2 = ""
        End If

        ' Lines are pruned as in Mojis15: the answer is not repeated, and a first line equal to
        ' the answer clears the others.
        stkota2 = moz2

        If stkota1 = moz2 Then
            stkota2 = ""
        End If

        If stkota0 = stkota1 Then
            stkota1 = moz2
            stkota2 = ""
        End If

        If stkota0 = moz2 Then
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

End Class
