' Generates one random exercise per call and leaves it in shared fields. Mojis45 through Mojis48
' build arithmetic problems on terms wrapped in "&" markers. Mojis49 through Mojis56 build
' quadratic equations with integer roots in a letter chosen at random among x, y and a. Each
' method sets mkind0, calls syoki, then sets miti(1) and the instruction text in monst(0). It then
' picks random numbers under rejection loops and writes the problem to monst0, the expected answer
' to mkota0 and step strings to the stkota fields. The instruction strings read "Compute the
' following." and "Solve the following quadratic equation."
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Written only by the equation builders: Mojis49 to Mojis52 put the final answer here, Mojis53
    ''' to Mojis56 set it empty, and Mojis45 to Mojis48 leave it untouched.
    ''' </summary>
    Public stkota3 As String

    ''' <summary>
    ''' Builds a product of the form (P+Q)(P-Q), where P is the sum of two distinct wrapped values
    ''' from {1,2,3,5,7,11,13} and Q is the wrapped sum of those values; the answer is "2&amp;"
    ''' followed by a*b and "&amp;".
    ''' </summary>
    Sub Mojis45()

        ' mkind0 is 1 in the four arithmetic builders and 4 in the equation builders, with miti(1)
        ' set to 2 and 4 respectively.
        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer
        Dim aa As String = ""
        Dim bb As String = ""
        Dim cc As String = ""
        Dim dd As String = ""
        Dim ee As String = ""
        Dim ff As String = ""
        Dim mei As String = ""
        Dim kota As String = ""

        ' Rejection loop that repeats until a and b differ and c = a+b is not a perfect square,
        ' since d = 1 exactly when c equals e*e; for example a=3, b=1 gives c=4, e=2, d=1 and is
        ' redrawn.
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    a = 1
                Case 1
                    a = 2
                Case 2
                    a = 3
                Case 3
                    a = 5
                Case 4
                    a = 7
                Case 5
                    a = 11
                Case 6
                    a = 13
            End Select

            Select Case rnd.Next(0, 7)
                Case 0
                    b = 1
                Case 1
                    b = 2
                Case 2
                    b = 3
                Case 3
                    b = 5
                Case 4
                    b = 7
                Case 5
                    b = 11
                Case 6
                    b = 13
            End Select
            c = a + b

            ' e ends as the largest i whose square divides c; c is at most 26, so only i up to 5
            ' can match. For c=12, i=1 and i=2 divide, giving e=2.
            e = 1
            For i As Integer = 1 To 26
                If c Mod (i * i) = 0 Then
                    e = i
                End If
            Next

            ' "/" yields a Double that is converted back to Integer on assignment; because e*e
            ' divides c the quotient is exact, e.g. 12/2/2 = 3.
            d = c / e / e
        Loop Until d <> 1 And a <> b

        ' Assigning the Integer 1 to a String stores "1", so a value of 1 appears bare rather than
        ' wrapped in "&" markers.
        If a = 1 Then
            aa = 1
        Else
            aa = "&" & a.ToString & "&"
        End If
        If b = 1 Then
            bb = 1
        Else
            bb = "&" & b.ToString & "&"
        End If
        ' cc is c wrapped as "&c&" when no square factor above 1 was found, otherwise e followed
        ' by the wrapped d; a=5, b=7 gives c=12 and cc="2&3&".
        If c = 1 Then
            cc = 1
        Else
            If e = 1 Then
                cc = "&" & c.ToString & "&"
            Else
                cc = e.ToString & "&" & d.ToString & "&"
            End If
        End If

        ' Chooses one of several orderings of the same terms for the displayed problem; the step
        ' strings below use one fixed grouping whatever was chosen.
        Select Case rnd.Next(0, 5)
            Case 0
                kota = "(" & aa & "+" & bb & "+" & cc & ")(" & aa & "+" & bb & "-" & cc & ")"
            Case 1
                kota = "(" & aa & "+" & bb & "+" & cc & ")(" & bb & "+" & aa & "-" & cc & ")"
            Case 2
                kota = "(" & cc & "+" & bb & "+" & aa & ")(" & aa & "-" & cc & "+" & bb & ")"
            Case 3
                kota = "(" & cc & "+" & aa & "+" & bb & ")(" & aa & "+" & bb & "-" & cc & ")"
            Case 4
                kota = "(" & cc & "+" & bb & "+" & aa & ")(" & aa & "-" & cc & "+" & bb & ")"
        End Select
        ' Worked example a=5, b=7: stkota0 is "{(&5&+&7&)+2&3&}{(&5&+&7&)-2&3&}", stkota1 is
        ' "(&5&+&7&)^-12" and the answer is "2&35&".
        stkota0 = "{(" & aa & "+" & bb & ")+" & cc & "}{(" & aa & "+" & bb & ")-" & cc & "}"
        stkota1 = "(" & aa & "+" & bb & ")^-" & c.ToString
        mei = "2&" & (a * b).ToString & "&"
        ' The last step string equals the answer stored in mkota0.
        stkota2 = mei
        monst0 = kota
        mkota0 = mei

    End Sub

    ''' <summary>
    ''' Same pattern as Mojis45 with b fixed at 1 and an extra first factor: the problem multiplies
    ''' (ee+dd+ff) by a reordered (aa+bb-cc), where ee is a bare, dd is a wrapped and ff is a*(a+1)
    ''' wrapped; the answer is the plain number 2*a.
    ''' </summary>
    Sub Mojis46()

        mkind0 = 1
        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer
        Dim aa As String = ""
        Dim bb As String = ""
        Dim cc As String = ""
        Dim dd As String = ""
        Dim ee As String = ""
        Dim ff As String = ""
        Dim kota As String = ""
        Dim mei As String = ""
        ' Repeats until a+1 is not a perfect square, so draws of a=3 (c=4) and a=8 (c=9) are
        ' rejected.
        Do
            Select Case rnd.Next(0, 10)
                Case 0
                    a = 2
                Case 1
                    a = 3
                Case 2
                    a = 5
                Case 3
                    a = 6
                Case 4
                    a = 7
                Case 5
                    a = 8
                Case 6
                    a = 10
                Case 7
                    a = 11
                Case 8
                    a = 12
                Case 9
                    a = 13
            End Select

            b = 1
            c = a + b

            e = 1
            For i As Integer = 1 To 26
                If c Mod (i * i) = 0 Then
                    e = i
                End If
            Next

            d = c / e / e
        Loop Until d <> 1

        If a = 1 Then
            aa = 1
        Else
            aa = "&" & a.ToString & "&"
        End If
        If b = 1 Then
            bb = 1
        Else
            bb = "&" & b.ToString & "&"
        End If
        If c = 1 Then
            cc = 1
        Else
            If e = 1 Then
                cc = "&" & c.ToString & "&"
            Else
                cc = e.ToString & "&" & d.ToString & "&"
            End If
        End If

        ' For a=5: dd="&5&", ee="5", ff="&30&", and cc="&6&" since 6 has no square factor above 1.
        dd = "&" & a.ToString & "&"
        ee = a.ToString
        ff = "&" & (c * a).ToString & "&"
        Select Case rnd.Next(0, 5)
            Case 0
                kota = "(" & ee & "+" & dd & "+" & ff & ")(" & aa & "+" & bb & "-" & cc & ")"
            Case 1
                kota = "(" & ee & "+" & dd & "+" & ff & ")(" & bb & "+" & aa & "-" & cc & ")"
            Case 2
                kota = "(" & ff & "+" & dd & "+" & ee & ")(" & aa & "-" & cc & "+" & bb & ")"
            Case 3
                kota = "(" & ff & "+" & ee & "+" & dd & ")(" & aa & "+" & bb & "-" & cc & ")"
            Case 4
                kota = "(" & ff & "+" & dd & "+" & ee & ")(" & aa & "-" & cc & "+" & bb & ")"
        End Select
        ' The answer is the plain integer 2*a, e.g. "10" for a=5.
        mei = (2 * a).ToString
        monst0 = kota
        mkota0 = mei

        ' The steps put the wrapped a in front of the grouped product; for a=5 stkota0 is
        ' "&5&{(&5&+1)+&6&}{(&5&+1)-&6&}".
        stkota0 = "&" & a.ToString & "&" & "{(" & aa & "+" & bb & ")+" & cc & "}{(" & aa & "+" & bb & ")-" & cc & "}"
        stkota1 = "&" & a.ToString & "&" & "{(" & aa & "+" & bb & ")^-" & c.ToString & "}"
        stkota2 = mei

    End Sub

    ''' <summary>
    ''' Builds "(&amp;c&amp;+a)(&amp;c&amp;+b)-(&amp;c&amp;+f)^" with c drawn from a list containing
    ''' no perfect squares; the answer is the constant a*b-f*f followed by the coefficient a+b-2f on
    ''' the wrapped c, matching the expansion c+(a+b)w+ab-(c+2fw+f*f) when w*w equals c.
    ''' </summary>
    Sub Mojis47()

        mkind0 = 1

        syoki()

        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim aa As String = ""
        Dim bb As String = ""
        Dim cc As String = ""
        Dim dd As String = ""
        Dim ee As String = ""
        Dim mei As String = ""

        Select Case rnd.Next(0, 10)
            Case 0
                c = 2
            Case 1
                c = 3
            Case 2
                c = 5
            Case 3
                c = 6
            Case 4
                c = 7
            Case 5
                c = 10
            Case 6
                c = 11
            Case 7
                c = 13
            Case 8
                c = 14
            Case 9
                c = 15
        End Select

        ' a, b and f each range over ±1..±10, never 0, and the loop repeats until all three
        ' differ.
        Do
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                f = -1 * f
            End If
        Loop Until a <> b And f <> a And f <> b

        ' Signed text: negative numbers carry their own minus and positive ones get "+"; none of
        ' these values is 0, so the zero branches are not taken.
        Select Case a
            Case Is < 0
                aa = a.ToString
            Case 0
                aa = ""
            Case Is > 0
                aa = "+" & a.ToString
        End Select

        Select Case b
            Case Is < 0
                bb = b.ToString
            Case 0
                bb = ""
            Case Is > 0
                bb = "+" & b.ToString
        End Select

        Select Case f
            Case Is < 0
                cc = f.ToString
            Case 0
                cc = ""
            Case Is > 0
                cc = "+" & f.ToString
        End Select
        dd = "&" & c.ToString & "&"

        ee = "(" & dd & aa & ")(" & dd & bb & ")-(" & dd & cc & ")^"

        ' d is the constant part; it becomes the empty string when zero so that the wrapped term
        ' can lead the answer.
        d = (a * b - f * f)
        If d = 0 Then
            mei = ""
        Else
            mei = d.ToString
        End If

        ' e is the coefficient on the wrapped c. Worked example c=3, a=2, b=-5, f=1: d=-11, e=-5,
        ' so mei is "-11-5&3&". If d and e are both 0 the answer is "0".
        e = a + b - 2 * f
        ' When the constant is empty the wrapped term leads, so a positive coefficient gets no "+"
        ' and a coefficient of 1 shows only "&c&". After a nonzero constant, positive coefficients
        ' are prefixed with "+" and a zero coefficient adds nothing.
        If d = 0 Then
            Select Case e
                Case Is < -1
                    mei = e.ToString & "&" & c.ToString & "&"
                Case -1
                    mei = "-&" & c.ToString & "&"
                Case 0
                    mei = "0"
                Case 1
                    mei = "&" & c.ToString & "&"
                Case Is > 1
                    mei = e.ToString & "&" & c.ToString & "&"
            End Select
        Else
            Select Case e
                Case Is < -1
                    mei &= e.ToString & "&" & c.ToString & "&"
                Case -1
                    mei &= "-&" & c.ToString & "&"
                Case 0
                    mei &= ""
                Case 1
                    mei &= "+&" & c.ToString & "&"
                Case Is > 1
                    mei &= "+" & e.ToString & "&" & c.ToString & "&"
            End Select
        End If

        monst0 = ee
        mkota0 = mei


        ' aa, bb and cc are reused for the expanded step: the coefficient a+b on the wrapped c,
        ' the signed product a*b (never zero), and 2*f, which is even and nonzero so only its "<
        ' -1" or "> 1" branches occur.
        Select Case a + b
            Case Is < -1
                aa = (a + b).ToString & "&" & c.ToString & "&"
            Case -1
                aa = "-&" & c.ToString & "&"
            Case 0
                aa = ""
            Case 1
                aa = "+&" & c.ToString & "&"
            Case Is > 1
                aa = "+" & (a + b).ToString & "&" & c.ToString & "&"
        End Select
        If a * b < 0 Then
            bb = (a * b).ToString
        Else
            bb = "+" & (a * b).ToString
        End If

        Select Case 2 * f
            Case Is < -1
                cc = (2 * f).ToString & "&" & c.ToString & "&"
            Case -1
                cc = "-&" & c.ToString & "&"
            Case 0
                cc = ""
            Case 1
                cc = "+&" & c.ToString & "&"
            Case Is > 1
                cc = "+" & (2 * f).ToString & "&" & c.ToString & "&"
        End Select

        ' For c=3, a=2, b=-5, f=1 this yields "3-3&3&-10-(3+2&3&+1)", and stkota1 then holds the
        ' answer.
        stkota0 = c.ToString & aa & bb & "-(" & c.ToString & cc & "+" & (f * f).ToString & ")"
        stkota1 = mei
        If stkota0 = ee Then
            stkota0 = mei
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Builds a difference of two caret-marked terms "(&amp;b&amp;+a)^-(&amp;b&amp;+e)^"; the
    ''' answer is the constant a*a-e*e followed by the coefficient 2a-2e on the wrapped b.
    ''' </summary>
    Sub Mojis48()

        mkind0 = 1
        syoki()


        miti(1) = 2
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer
        Dim aa As String = ""
        Dim bb As String = ""
        Dim cc As String = ""
        Dim dd As String = ""
        Dim ee As String = ""

        Select Case rnd.Next(0, 10)
            Case 0
                b = 2
            Case 1
                b = 3
            Case 2
                b = 5
            Case 3
                b = 6
            Case 4
                b = 7
            Case 5
                b = 10
            Case 6
                b = 11
            Case 7
                b = 13
            Case 8
                b = 14
            Case 9
                b = 15
        End Select

        ' a and e range over ±1..±10 and must differ, so d = 2a-2e is even and nonzero and only
        ' the "< -1" and "> 1" coefficient branches apply.
        Do
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If
        Loop Until e <> a

        Select Case a
            Case Is < 0
                aa = a.ToString
            Case 0
                aa = ""
            Case Is > 0
                aa = "+" & a.ToString
        End Select

        Select Case e
            Case Is < 0
                cc = e.ToString
            Case 0
                cc = ""
            Case Is > 0
                cc = "+" & e.ToString
        End Select
        bb = "&" & b.ToString & "&"

        dd = "(" & bb & aa & ")^-(" & bb & cc & ")^"

        ' c is zero exactly when e = -a, and the constant is then omitted. Example b=2, a=3, e=-1:
        ' c=8, d=8, answer "8+8&2&".
        c = (a * a - e * e)
        If c = 0 Then
            ee = ""
        Else
            ee = c.ToString
        End If

        d = 2 * a - 2 * e
        If c = 0 Then
            Select Case d
                Case Is < -1
                    ee = d.ToString & "&" & b.ToString & "&"
                Case -1
                    ee = "-&" & b.ToString & "&"
                Case 0
                    ee = "0"
                Case 1
                    ee = "&" & b.ToString & "&"
                Case Is > 1
                    ee = d.ToString & "&" & b.ToString & "&"
            End Select
        Else
            Select Case d
                Case Is < -1
                    ee &= d.ToString & "&" & b.ToString & "&"
                Case -1
                    ee &= "-&" & b.ToString & "&"
                Case 0
                    ee &= ""
                Case 1
                    ee &= "+&" & b.ToString & "&"
                Case Is > 1
                    ee &= "+" & d.ToString & "&" & b.ToString & "&"
            End Select
        End If

        monst0 = dd
        mkota0 = ee

        ' stkota0 must be built here, before cc is overwritten below with the text of a+e for the
        ' factored step.
        stkota0 = "{(" & bb & aa & ")-(" & bb & cc & ")}{(" & bb & aa & ")+(" & bb & cc & ")}"
        ' cc holds a+e without a "+" sign because it opens a parenthesis in stkota1; for a=3, e=-1
        ' it is "2", and stkota1 becomes "4(2+2&2&)".
        Select Case a + e
            Case Is < 0
                cc = (a + e).ToString
            Case 0
                cc = ""
            Case Is > 0
                cc = (a + e).ToString
        End Select
        stkota1 = (a - e).ToString & "(" & cc & "+2" & bb & ")"
        ' The overrides run in order and the cc = "" check comes last, so a+e = 0 always yields
        ' "(a-e)×2&b&" even when a-e is ±1; otherwise a-e of 1 drops the coefficient and -1
        ' becomes a leading minus.
        If a - e = 1 Then
            stkota1 = cc & "+2" & bb
        End If
        If a - e = -1 Then
            stkota1 = "-(" & (a + e).ToString & "+2" & bb & ")"
        End If
        If cc = "" Then
            stkota1 = (a - e).ToString & "×2" & bb
        End If
        ' stkota2 repeats the answer unless stkota1 already reads the same.
        stkota2 = ee
        If stkota1 = ee Then
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Builds "kv(v+y)=0" with k in 1..9 and y in ±1..±9, whose roots are 0 and -y.
    ''' </summary>
    Sub Mojis49()

        mkind0 = 4
        syoki()
        miti(1) = 4
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String
        ' Runs ten times, but each pass overwrites every output field, so only the tenth draw is
        ' kept.
        For ppp As Integer = 1 To 10

            xx = ""
            yy = ""
            zz = ""
            x1 = ""
            x1x = ""
            x2x = ""
            x0x = ""
            a0x1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    xx = "x"
                Case 1
                    xx = "y"
                Case 2
                    xx = "a"
            End Select

            ' x is 1..9, so only the "= 1" and "> 1" branches apply: 1 gives the bare letter,
            ' otherwise the number is prefixed. y is never 0.
            x = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                y = -1 * y
            End If
            Select Case x
                Case Is < -1
                    x1 = x.ToString & xx
                Case -1
                    x1 = "-" & xx
                Case 1
                    x1 = xx
                Case Is > 1
                    x1 = x.ToString & xx
            End Select
            ' x1x must be taken before x1 is extended with the parenthesised factor. Example x=3,
            ' y=-4, letter x: x1x is "3x=0", x1 is "3x(x-4)=0", x2x is "x-4=0", answer "x=0, x=4".
            x1x = x1 & "=0"
            Select Case y
                Case Is < 0
                    zz = y.ToString
                Case 0
                    zz = ""
                Case Is > 0
                    zz = "+" & y.ToString
            End Select
            x1 &= "(" & xx & zz & ")=0"
            x2x = xx & zz & "=0"

            a0x1 = xx & "=0, " & xx & "=" & (-1 * y).ToString

            monst0 = x1
            mkota0 = a0x1

            stkota0 = ""
            stkota1 = x1
            stkota2 = x1x & "，" & x2x
            stkota3 = a0x1
        Next

    End Sub

    ''' <summary>
    ''' Builds "(v+x)(v+y)=0" with distinct roots -x and -y; stkota2 splits it into the two linear
    ''' equations joined by a full-width comma.
    ''' </summary>
    Sub Mojis50()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String


        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        ' Requiring |x| ≠ |y| excludes both a repeated root (y = x, built by Mojis51) and y = -x
        ' (built by Mojis52). Example x=2, y=-5 with letter y: "(y+2)(y-5)=0", answer "y=-2, y=5".
        Do
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                x = -1 * x
            End If
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                y = -1 * y
            End If
        Loop Until Math.Abs(x) <> Math.Abs(y)

        Select Case x
            Case Is < 0
                zz = x.ToString
            Case 0
                zz = ""
            Case Is > 0
                zz = "+" & x.ToString
        End Select
        x1x = xx & zz & "=0"

        Select Case y
            Case Is < 0
                yy = y.ToString
            Case 0
                yy = ""
            Case Is > 0
                yy = "+" & y.ToString
        End Select
        x2x = xx & yy & "=0"

        x1 = "(" & xx & zz & ")(" & xx & yy & ")=0"

        a0x1 = xx & "=" & (-1 * x).ToString & ", " & xx & "=" & (-1 * y).ToString

        monst0 = x1
        mkota0 = a0x1

        stkota0 = ""
        stkota1 = x1
        stkota2 = x1x & "，" & x2x
        stkota3 = a0x1

    End Sub

    ''' <summary>
    ''' Repeated-root case: x ranges over ±1..±20 and the problem is "(v+x)^=0" with the single root
    ''' -x; for x=-7 and letter a it is "(a-7)^=0" with answer "a=7".
    ''' </summary>
    Sub Mojis51()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String

        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        x = rnd.Next(1, 21)
        If rnd.Next(0, 2) < 1 Then
            x = -1 * x
        End If
        ' y mirrors x; yy is built from it, but only zz feeds the output strings.
        y = x

        Select Case x
            Case Is < 0
                zz = x.ToString
            Case 0
                zz = ""
            Case Is > 0
                zz = "+" & x.ToString
        End Select

        Select Case y
            Case Is < 0
                yy = y.ToString
            Case 0
                yy = ""
            Case Is > 0
                yy = "+" & y.ToString
        End Select

        x2x = xx & zz & "=0"

        x1 = "(" & xx & zz & ")^=0"

        a0x1 = xx & "=" & (-1 * x).ToString

        monst0 = x1
        mkota0 = a0x1

        stkota0 = ""
        stkota1 = x1
        stkota2 = x2x
        stkota3 = a0x1

    End Sub

    ''' <summary>
    ''' Factors differing only in sign: y = -x with x in ±1..±9, so x=3 gives "(x+3)(x-3)=0" and
    ''' "x=-3, x=3".
    ''' </summary>
    Sub Mojis52()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String


        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        x = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x = -1 * x
        End If
        y = -1 * x
        Select Case x
            Case Is < 0
                zz = x.ToString
            Case 0
                zz = ""
            Case Is > 0
                zz = "+" & x.ToString
        End Select

        Select Case y
            Case Is < 0
                yy = y.ToString
            Case 0
                yy = ""
            Case Is > 0
                yy = "+" & y.ToString
        End Select

        x1x = xx & zz & "=0"

        x2x = xx & yy & "=0"

        x1 = "(" & xx & zz & ")(" & xx & yy & ")=0"

        a0x1 = xx & "=" & (-1 * x).ToString & ", " & xx & "=" & (-1 * y).ToString

        monst0 = x1
        mkota0 = a0x1

        stkota0 = ""
        stkota1 = x1
        stkota2 = x1x & "，" & x2x
        stkota3 = a0x1

    End Sub

    ''' <summary>
    ''' Shows the expanded trinomial and expects the roots: for roots -x and -y the problem is v^
    ''' plus (x+y)v plus x*y, set equal to 0.
    ''' </summary>
    Sub Mojis53()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y, z As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String

        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        ' |x| ≠ |y| keeps x+y nonzero, so the middle term is always present; x*y is never 0
        ' either.
        Do
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                x = -1 * x
            End If
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                y = -1 * y
            End If
        Loop Until Math.Abs(x) <> Math.Abs(y)

        x1 = xx & "^"

        ' A middle coefficient of 1 or -1 is written as just its sign. Example x=2, y=-5: z=-3
        ' adds "-3x", then z=-10 adds "-10", giving "x^-3x-10=0".
        z = x + y
        Select Case z
            Case Is < -1
                x1 &= z.ToString & xx
            Case -1
                x1 &= "-" & xx
            Case 0
                x1 &= ""
            Case 1
                x1 &= "+" & xx
            Case Is > 1
                x1 &= "+" & z.ToString & xx
        End Select

        z = x * y
        Select Case z
            Case Is < 0
                x1 &= z.ToString
            Case 0
                x1 &= ""
            Case Is > 0
                x1 &= "+" & z.ToString
        End Select

        Select Case x
            Case Is < 0
                zz = xx & x.ToString
            Case 0
                zz = xx
            Case Is > 0
                zz = xx & "+" & x.ToString
        End Select

        Select Case y
            Case Is < 0
                yy = xx & y.ToString
            Case 0
                yy = xx
            Case Is > 0
                yy = xx & "+" & y.ToString
        End Select

        x1 &= "=0"

        a0x1 = xx & "=" & (-1 * x).ToString & ", " & xx & "=" & (-1 * y).ToString

        monst0 = x1
        mkota0 = a0x1

        ' Steps: the factored form "(x+2)(x-5)=0", the split "x+2=0，x-5=0", then the answer;
        ' stkota3 is cleared.
        stkota0 = "(" & zz & ")(" & yy & ")=0"
        stkota1 = zz & "=0，" & yy & "=0"
        stkota2 = a0x1
        stkota3 = ""

    End Sub

    ''' <summary>
    ''' Repeated-root expansion: y = x gives middle coefficient 2x (even, never ±1) and a positive
    ''' constant x*x; x=-3 yields "x^-6x+9=0", step "(x-3)^=0", answer "x=3".
    ''' </summary>
    Sub Mojis54()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y, z As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String

        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        x = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x = -1 * x
        End If
        y = x

        x1 = xx & "^"

        z = x + y
        Select Case z
            Case Is < -1
                x1 &= z.ToString & xx
            Case -1
                x1 &= "-" & xx
            Case 0
                x1 &= ""
            Case 1
                x1 &= "+" & xx
            Case Is > 1
                x1 &= "+" & z.ToString & xx
        End Select

        z = x * y
        Select Case z
            Case Is < 0
                x1 &= z.ToString
            Case 0
                x1 &= ""
            Case Is > 0
                x1 &= "+" & z.ToString
        End Select

        Select Case x
            Case Is < 0
                zz = xx & x.ToString
            Case 0
                zz = xx
            Case Is > 0
                zz = xx & "+" & x.ToString
        End Select

        x1 &= "=0"

        a0x1 = xx & "=" & (-1 * x).ToString

        monst0 = x1
        mkota0 = a0x1

        stkota0 = "(" & zz & ")^=0"
        stkota1 = zz & "=0"
        stkota2 = a0x1
        stkota3 = ""

    End Sub

    ''' <summary>
    ''' Difference of squares: y = -x makes x+y zero, so the middle term is dropped and the constant
    ''' is -x*x; x=7 yields "x^-49=0", steps "(x+7)(x-7)=0" and "x+7=0，x-7=0", answer "x=-7, x=7".
    ''' </summary>
    Sub Mojis55()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y, z As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String

        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        x = rnd.Next(1, 21)
        If rnd.Next(0, 2) < 1 Then
            x = -1 * x
        End If
        y = -1 * x

        x1 = xx & "^"

        z = x + y
        Select Case z
            Case Is < -1
                x1 &= z.ToString & xx
            Case -1
                x1 &= "-" & xx
            Case 0
                x1 &= ""
            Case 1
                x1 &= "+" & xx
            Case Is > 1
                x1 &= "+" & z.ToString & xx
        End Select

        z = x * y
        Select Case z
            Case Is < 0
                x1 &= z.ToString
            Case 0
                x1 &= ""
            Case Is > 0
                x1 &= "+" & z.ToString
        End Select

        x1 &= "=0"

        a0x1 = xx & "=" & (-1 * x).ToString & ", " & xx & "=" & (-1 * y).ToString

        monst0 = x1
        mkota0 = a0x1

        Select Case x
            Case Is < 0
                zz = xx & x.ToString
            Case 0
                zz = xx
            Case Is > 0
                zz = xx & "+" & x.ToString
        End Select

        Select Case y
            Case Is < 0
                yy = xx & y.ToString
            Case 0
                yy = xx
            Case Is > 0
                yy = xx & "+" & y.ToString
        End Select

        stkota0 = "(" & zz & ")(" & yy & ")=0"
        stkota1 = zz & "=0，" & yy & "=0"
        stkota2 = a0x1
        stkota3 = ""

    End Sub

    ''' <summary>
    ''' Like Mojis50 but with a leading integer factor that the step strings drop.
    ''' </summary>
    Sub Mojis56()

        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x, y, z As Integer
        Dim xx, yy, zz, x1, x1x, x2x, x0x, a0x1, kota, mei As String

        xx = ""
        yy = ""
        zz = ""
        x1 = ""
        x1x = ""
        x2x = ""
        x0x = ""
        a0x1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xx = "x"
            Case 1
                xx = "y"
            Case 2
                xx = "a"
        End Select

        Do
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                x = -1 * x
            End If
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                y = -1 * y
            End If
        Loop Until Math.Abs(x) <> Math.Abs(y)

        ' z comes from ±1..±9 with 1 remapped to 10, so the factor is never 1; -1 is shown as a
        ' lone minus. Example z=3, x=4, y=-2, letter a: "3(a+4)(a-2)=0", answer "a=-4, a=2".
        z = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            z = -1 * z
        End If
        If z = 1 Then
            z = 10
        End If
        Select Case z
            Case Is < -1
                zz = z.ToString
            Case -1
                zz = "-"
            Case 1
                zz = ""
            Case Is > 1
                zz = z.ToString
        End Select

        Select Case x
            Case Is < 0
                x1x = x.ToString
            Case 0
                x1x = ""
            Case Is > 0
                x1x = "+" & x.ToString
        End Select

        Select Case y
            Case Is < 0
                yy = y.ToString
            Case 0
                yy = ""
            Case Is > 0
                yy = "+" & y.ToString
        End Select

        ' x1x is reused here as the signed text of x, not as an equation.
        x1 = zz & "(" & xx & x1x & ")(" & xx & yy & ")=0"

        a0x1 = xx & "=" & (-1 * x).ToString & ", " & xx & "=" & (-1 * y).ToString

        monst0 = x1
        mkota0 = a0x1


        stkota0 = "(" & xx & x1x & ")(" & xx & yy & ")=0"
        stkota1 = xx & x1x & "=0，" & xx & yy & "=0"
        stkota2 = a0x1
        stkota3 = ""

    End Sub

End Class
