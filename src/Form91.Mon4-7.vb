' Generates four sets of ten practice problems on combining and simplifying square-root
' expressions and draws them as numbered rows. Each Mon method follows the same path: it calls
' syoki, clears the drawing area, and builds each problem from random coefficients and radicands.
' It stores the problem markup in monst(q), the answer in mkota(q), and a worked step plus the
' answer in stkota(q), stkota(q + 10) and stkota(q + 20), then renders the heading and rows
' through Gyou2. Problem and step strings are assembled term by term in the same random order so
' they stay aligned. The step strings rewrite a number between two & marks, such as &a*a*c&, as
' |a| followed by &c&, so an & pair marks a radicand.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds terms worth a√c, b√c and e√d, with the b term written as a fraction with numerator
    ''' |c*b| over c. The answer collects like terms into (a+b)√c and e√d.
    ''' </summary>
    Sub mon4()
        syoki()
        miti(1) = 2
        ' Paints a white 600 by 610 rectangle so the previous set does not show through the new
        ' rows.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For q = 1 To 10
            Dim a, b, c, d, e, f As Integer, syoko, bunbo, shon, buns As String
            Dim akotae As String, bunbun As String, bunbo1 As String, fraction As String, akotaebunsi As String


            ' VB.NET locals declared inside a loop body keep their value from the previous
            ' iteration unless they are initialized. Clearing every string here stops a term built
            ' for one problem from leaking into the next.
            syoko = ""
            bunbun = ""
            akotaebunsi = ""
            bunbo1 = ""
            shon = ""
            bunbo = ""
            buns = ""
            fraction = ""
            akotae = ""

            ' c and d come from {2,3,5,6,7,10,14,15}, none of which is divisible by 4 or 9. The
            ' loop repeats until they differ, so the answer always holds two unlike radicals.
            Do

                Select Case rnd.Next(0, 8)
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
                        c = 14
                    Case 7
                        c = 15

                End Select
                Select Case rnd.Next(0, 8)
                    Case 0
                        d = 2
                    Case 1
                        d = 3
                    Case 2
                        d = 5
                    Case 3
                        d = 6
                    Case 4
                        d = 7
                    Case 5
                        d = 10
                    Case 6
                        d = 14
                    Case 7
                        d = 15

                End Select

            Loop Until c <> d
            ' a is a nonzero value in -10..10, redrawn until a*a*c is below 100. For example, c =
            ' 15 allows only |a| = 1 or 2, because 9*15 = 135 is too large. The same rule bounds e
            ' against d in the next loop.
            Do
                a = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
            Loop Until a * a * c < 100
            Do
                e = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
            Loop Until e * e * d < 100

            ' b has no bound because it only scales the fraction numerator, so |c*b| can reach
            ' 150.
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            ' These are the unsigned problem forms: √(a²c), √(e²d), and the fraction term. Signs
            ' are prefixed later, depending on which term ends up first.
            syoko = "&" & (a * a * c).ToString & "&"
            bunbo1 = "&" & (e * e * d).ToString & "&"
            ' The marker placed before the denominator depends on whether c has one digit or two.
            ' Every c in the set has at most two digits.
            If c.ToString.Length = 1 Then
                bunbun = "Þ#" & Math.Abs(c * b).ToString & "/ß" & c.ToString & "#Ý"
            Else
                bunbun = "Þ#" & Math.Abs(c * b).ToString & "/á" & c.ToString & "#Ý"
            End If

            ' These are the step forms of each term after the square factor is pulled out. A
            ' coefficient of 1 is dropped, so √(1·c) becomes &c& instead of 1&c&.
            If Math.Abs(a) = 1 Then
                shon = "&" & c.ToString & "&"
            Else
                shon = Math.Abs(a).ToString & "&" & c.ToString & "&"
            End If
            If Math.Abs(e) = 1 Then
                bunbo = "&" & d.ToString & "&"
            Else
                bunbo = Math.Abs(e).ToString & "&" & d.ToString & "&"
            End If
            If Math.Abs(b) = 1 Then
                buns = "&" & c.ToString & "&"
            Else
                buns = Math.Abs(b).ToString & "&" & c.ToString & "&"
            End If
            ' The fraction term is never placed first in this method, so it and its step form
            ' always carry an explicit sign.
            If b < 0 Then
                bunbun = "-" & bunbun
                buns = "-" & buns
            Else
                bunbun = "+" & bunbun
                buns = "+" & buns
            End If
            ' A coin flip picks whether the e term or the a term leads. The leading term keeps
            ' only a "-" sign and omits "+", while the trailing term must always show its sign.
            ' That is why each branch prefixes signs differently.
            If rnd.Next(0, 2) < 1 Then
                If e < 0 Then
                    bunbo1 = "-" & bunbo1
                    bunbo = "-" & bunbo
                Else
                    bunbo1 = bunbo1
                    bunbo = bunbo
                End If
                If a < 0 Then
                    syoko = "-" & syoko
                    shon = "-" & shon
                Else
                    syoko = "+" & syoko
                    shon = "+" & shon
                End If

                ' This picks the order of the two trailing terms. The step string in stkota(q)
                ' uses the same order so each step term lines up with its problem term.
                If rnd.Next(0, 2) < 1 Then

                    fraction = bunbo1 & syoko & bunbun
                    stkota(q) = bunbo & shon & buns
                Else

                    fraction = bunbo1 & bunbun & syoko
                    stkota(q) = bunbo & buns & shon
                End If
            Else
                If e < 0 Then
                    bunbo1 = "-" & bunbo1
                    bunbo = "-" & bunbo
                Else
                    bunbo1 = "+" & bunbo1
                    bunbo = "+" & bunbo
                End If
                If a < 0 Then
                    syoko = "-" & syoko
                    shon = "-" & shon
                Else
                    syoko = syoko
                    shon = shon
                End If

                If rnd.Next(0, 2) < 1 Then
                    fraction = syoko & bunbo1 & bunbun
                    stkota(q) = shon & bunbo & buns
                Else
                    fraction = syoko & bunbun & bunbo1
                    stkota(q) = shon & buns & bunbo
                End If
            End If
            ' The answer lists the term with the smaller radicand first. For example, with c = 6,
            ' d = 2, e = -3, a = 2, b = -2, the sum f is 0. Only "-3&2&" remains, because the f =
            ' 0 case appends nothing.
            If d < c Then

                Select Case e
                    Case < -1
                        akotae = e.ToString & "&" & d.ToString & "&"
                    Case -1
                        akotae = "-&" & d.ToString & "&"
                    Case 1
                        akotae = "&" & d.ToString & "&"
                    Case > 1
                        akotae = e.ToString & "&" & d.ToString & "&"
                End Select
                f = a + b
                Select Case f
                    Case < -1
                        akotae = akotae & f.ToString & "&" & c.ToString & "&"
                    Case -1
                        akotae = akotae & "-&" & c.ToString & "&"
                    Case 0
                        akotae = akotae
                    Case 1
                        akotae = akotae & "+&" & c.ToString & "&"
                    Case > 1
                        akotae = akotae & "+" & f.ToString & "&" & c.ToString & "&"
                End Select
            Else
                ' Here the √c term leads. If f is 0, akotae starts empty and the e term arrives
                ' with "+", which the StartsWith check below removes. For example, f = 0 and e = 4
                ' give "+4&d&", which becomes "4&d&".
                f = a + b
                Select Case f
                    Case < -1
                        akotae = f.ToString & "&" & c.ToString & "&"
                    Case -1
                        akotae = "-&" & c.ToString & "&"
                    Case 0
                        akotae = ""
                    Case 1
                        akotae = "&" & c.ToString & "&"
                    Case > 1
                        akotae = f.ToString & "&" & c.ToString & "&"
                End Select
                Select Case e
                    Case < -1
                        akotae = akotae & e.ToString & "&" & d.ToString & "&"
                    Case -1
                        akotae = akotae & "-&" & d.ToString & "&"
                    Case 1
                        akotae = akotae & "+&" & d.ToString & "&"
                    Case > 1
                        akotae = akotae & "+" & e.ToString & "&" & d.ToString & "&"
                End Select
                If akotae.StartsWith("+") Then akotae = akotae.Substring(1)
            End If
            ' monst holds the problem and mkota the answer shown on screen, while stkota(q + 10)
            ' keeps a second copy of the answer after the step.
            monst(q) = fraction
            mkota(q) = akotae
            stkota(q + 10) = akotae

            ' When the step text is identical to the problem, the answer moves up into stkota(q)
            ' and the two later slots are blanked.
            If stkota(q) = fraction Then
                stkota(q) = akotae
                stkota(q + 10) = ""
                stkota(q + 20) = ""
            End If

        Next
        ' Row 0 holds the instruction at size 15. The ten problems follow at size 30, spaced 55
        ' units apart starting at 55.
        Gyou2(0, 0, monst(0), 15)
        For q = 1 To 10
            ' With RadioButton5 checked, each row also shows "=" and the answer, which gives an
            ' answer-key view of the same set.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q) & "=" & mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q), 30)
            End If

        Next
        ' Assigns img to the picture box only after all eleven rows have been drawn.
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Adds a second fraction term worth h√d, given as |d*h| over d, to the three terms used in
    ''' mon4. The answer collects (a+b)√c and (e+h)√d.
    ''' </summary>
    Sub Mon5()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For q = 1 To 10
            Dim a, b, c, d, e, f, h, bikie As Integer, syoko1, bunbun1, syoko, bunbo1, bunbun2, shon1, shon2, buns11, buns22,
bunbo, syoko2 As String

            syoko1 = ""
            bunbun1 = ""
            syoko = ""
            bunbo1 = ""
            bunbun2 = ""
            shon1 = ""
            shon2 = ""
            buns11 = ""
            buns22 = ""
            bunbo = ""
            syoko2 = ""


            Do

                Select Case rnd.Next(0, 8)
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
                        c = 14
                    Case 7
                        c = 15

                End Select
                Select Case rnd.Next(0, 8)
                    Case 0
                        d = 2
                    Case 1
                        d = 3
                    Case 2
                        d = 5
                    Case 3
                        d = 6
                    Case 4
                        d = 7
                    Case 5
                        d = 10
                    Case 6
                        d = 14
                    Case 7
                        d = 15

                End Select

            Loop Until c <> d
            Do
                a = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
            Loop Until a * a * c < 100
            Do
                e = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
            Loop Until e * e * d < 100
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            ' h has the same -10..10 nonzero range as b and no bound, since it only scales the
            ' second fraction numerator.
            h = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                h = -1 * h
            End If

            syoko1 = "&" & (a * a * c).ToString & "&"
            bunbo1 = "&" & (e * e * d).ToString & "&"
            If c.ToString.Length = 1 Then
                bunbun1 = "Þ#" & Math.Abs(c * b).ToString & "/ß" & c.ToString & "#Ý"
            Else
                bunbun1 = "Þ#" & Math.Abs(c * b).ToString & "/á" & c.ToString & "#Ý"
            End If
            ' The second fraction uses d as its denominator, with the same one-digit or two-digit
            ' marker choice as the first.
            If d.ToString.Length = 1 Then
                bunbun2 = "Þ#" & Math.Abs(d * h).ToString & "/ß" & d.ToString & "#Ý"
            Else
                bunbun2 = "Þ#" & Math.Abs(d * h).ToString & "/á" & d.ToString & "#Ý"
            End If

            syoko1 = "&" & (a * a * c).ToString & "&"
            bunbo1 = "&" & (e * e * d).ToString & "&"
            If c.ToString.Length = 1 Then
                bunbun1 = "Þ#" & Math.Abs(c * b).ToString & "/ß" & c.ToString & "#Ý"
            Else
                bunbun1 = "Þ#" & Math.Abs(c * b).ToString & "/á" & c.ToString & "#Ý"
            End If

            ' These are the step forms. shon1 is the simplified √(a²c), shon2 the simplified
            ' √(e²d), and buns11 and buns22 the two fractions rewritten as |b|√c and |h|√d.
            If Math.Abs(a) = 1 Then
                shon1 = "&" & c.ToString & "&"
            Else
                shon1 = Math.Abs(a).ToString & "&" & c.ToString & "&"
            End If
            If Math.Abs(e) = 1 Then
                shon2 = "&" & d.ToString & "&"
            Else
                shon2 = Math.Abs(e).ToString & "&" & d.ToString & "&"
            End If
            If Math.Abs(b) = 1 Then
                buns11 = "&" & c.ToString & "&"
            Else
                buns11 = Math.Abs(b).ToString & "&" & c.ToString & "&"
            End If
            If Math.Abs(h) = 1 Then
                buns22 = "&" & d.ToString & "&"
            Else
                buns22 = Math.Abs(h).ToString & "&" & d.ToString & "&"
            End If

            ' Neither fraction is ever placed first in this method, so both always carry explicit
            ' signs.
            If h < 0 Then
                bunbun2 = "-" & bunbun2
                buns22 = "-" & buns22
            Else
                bunbun2 = "+" & bunbun2
                buns22 = "+" & buns22
            End If
            If b < 0 Then
                bunbun1 = "-" & bunbun1
                buns11 = "-" & buns11
            Else
                bunbun1 = "+" & bunbun1
                buns11 = "+" & buns11
            End If

            ' The leading term is chosen as either the e term or the a term, with the same sign
            ' rules as mon4.
            If rnd.Next(0, 2) < 1 Then
                If e < 0 Then
                    bunbo1 = "-" & bunbo1
                    shon2 = "-" & shon2
                Else
                    bunbo1 = bunbo1
                    shon2 = shon2
                End If
                If a < 0 Then
                    syoko1 = "-" & syoko1
                    shon1 = "-" & shon1
                Else
                    syoko1 = "+" & syoko1
                    shon1 = "+" & shon1
                End If

                ' The six cases cover all 3! orderings of the three trailing terms. Each step
                ' string repeats the same order as its problem string.
                Select Case rnd.Next(0, 6)

                    Case 0
                        bunbo = bunbo1 & syoko1 & bunbun1 & bunbun2
                        stkota(q) = shon2 & shon1 & buns11 & buns22
                    Case 1
                        bunbo = bunbo1 & syoko1 & bunbun2 & bunbun1
                        stkota(q) = shon2 & shon1 & buns22 & buns11
                    Case 2
                        bunbo = bunbo1 & bunbun2 & syoko1 & bunbun1
                        stkota(q) = shon2 & buns22 & shon1 & buns11
                    Case 3
                        bunbo = bunbo1 & bunbun2 & bunbun1 & syoko1
                        stkota(q) = shon2 & buns22 & buns11 & shon1
                    Case 4
                        bunbo = bunbo1 & bunbun1 & syoko1 & bunbun2
                        stkota(q) = shon2 & buns11 & shon1 & buns22
                    Case 5
                        bunbo = bunbo1 & bunbun1 & bunbun2 & syoko1
                        stkota(q) = shon2 & buns11 & buns22 & shon1
                End Select
            Else
                If e < 0 Then
                    bunbo1 = "-" & bunbo1
                    shon2 = "-" & shon2
                Else
                    bunbo1 = "+" & bunbo1
                    shon2 = "+" & shon2
                End If
                If a < 0 Then
                    syoko1 = "-" & syoko1
                    shon1 = "-" & shon1
                Else
                    syoko1 = syoko1
                    shon1 = shon1
                End If

                Select Case rnd.Next(0, 6)
                    Case 0
                        bunbo = syoko1 & bunbo1 & bunbun1 & bunbun2
                        stkota(q) = shon1 & shon2 & buns11 & buns22
                    Case 1
                        bunbo = syoko1 & bunbo1 & bunbun2 & bunbun1
                        stkota(q) = shon1 & shon2 & buns22 & buns11
                    Case 2
                        bunbo = syoko1 & bunbun2 & bunbo1 & bunbun1
                        stkota(q) = shon1 & buns22 & shon2 & buns11
                    Case 3
                        bunbo = syoko1 & bunbun2 & bunbun1 & bunbo1
                        stkota(q) = shon1 & buns22 & buns11 & shon2
                    Case 4
                        bunbo = syoko1 & bunbun1 & bunbun2 & bunbo1
                        stkota(q) = shon1 & buns11 & buns22 & shon2
                    Case 5
                        bunbo = syoko1 & bunbun1 & bunbo1 & bunbun2
                        stkota(q) = shon1 & buns11 & shon2 & buns22
                End Select

            End If
            ' Radicand order follows mon4, but here either coefficient sum can be zero, so the
            ' term with the larger radicand is built in two ways. If the other sum is 0, it stands
            ' alone with no leading "+". If both sums are 0, the answer is "0".
            If d < c Then

                bikie = e + h
                Select Case bikie
                    Case < -1
                        syoko2 = bikie.ToString & "&" & d.ToString & "&"
                    Case -1
                        syoko2 = "-&" & d.ToString & "&"
                    Case 0
                        syoko2 = ""
                    Case 1
                        syoko2 = "&" & d.ToString & "&"
                    Case > 1
                        syoko2 = bikie.ToString & "&" & d.ToString & "&"
                End Select
                f = a + b
                ' For example, d = 2 < c = 3, e = 3, h = -3, a = 1, b = 1: bikie is 0, so the
                ' answer becomes "2&3&" rather than a string starting with "+".
                If bikie = 0 Then
                    Select Case f
                        Case < -1
                            syoko2 = f.ToString & "&" & c.ToString & "&"
                        Case -1
                            syoko2 = "-&" & c.ToString & "&"
                        Case 0
                            syoko2 = "0"
                        Case 1
                            syoko2 = "&" & c.ToString & "&"
                        Case > 1
                            syoko2 = f.ToString & "&" & c.ToString & "&"

                    End Select
                Else
                    Select Case f
                        Case < -1
                            syoko2 = syoko2 & f.ToString & "&" & c.ToString & "&"
                        Case -1
                            syoko2 = syoko2 & "-&" & c.ToString & "&"
                        Case 0
                            syoko2 = syoko2
                        Case 1
                            syoko2 = syoko2 & "+&" & c.ToString & "&"
                        Case > 1
                            syoko2 = syoko2 & "+" & f.ToString & "&" & c.ToString & "&"

                    End Select
                End If
            Else
                f = a + b
                Select Case f
                    Case < -1
                        syoko2 = f.ToString & "&" & c.ToString & "&"
                    Case -1
                        syoko2 = "-&" & c.ToString & "&"
                    Case 0
                        syoko2 = ""
                    Case 1
                        syoko2 = "&" & c.ToString & "&"
                    Case > 1
                        syoko2 = f.ToString & "&" & c.ToString & "&"
                End Select
                bikie = e + h
                ' This mirrors the d < c branch. When f is 0, the √d term is written without a
                ' leading "+", and if bikie is also 0 the result is "0".
                If f = 0 Then
                    Select Case bikie
                        Case < -1
                            syoko2 = bikie.ToString & "&" & d.ToString & "&"
                        Case -1
                            syoko2 = "-&" & d.ToString & "&"
                        Case 0
                            syoko2 = "0"
                        Case 1
                            syoko2 = "&" & d.ToString & "&"
                        Case > 1
                            syoko2 = bikie.ToString & "&" & d.ToString & "&"

                    End Select
                Else
                    Select Case bikie
                        Case < -1
                            syoko2 = syoko2 & bikie.ToString & "&" & d.ToString & "&"
                        Case -1
                            syoko2 = syoko2 & "-&" & d.ToString & "&"
                        Case 0
                            syoko2 = syoko2
                        Case 1
                            syoko2 = syoko2 & "+&" & d.ToString & "&"
                        Case > 1
                            syoko2 = syoko2 & "+" & bikie.ToString & "&" & d.ToString & "&"

                    End Select
                End If
            End If
            monst(q) = bunbo
            mkota(q) = syoko2
            stkota(q + 10) = syoko2

            If stkota(q) = bunbo Then
                stkota(q) = syoko2
                stkota(q + 10) = ""
                stkota(q + 20) = ""
            End If

        Next
        Gyou2(0, 0, monst(0), 15)
        For q = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q) & "=" & mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Problems combine a term of the form √(e²c/d) with a√(cd) and a fraction of |cd*b| over cd.
    ''' The answer expresses the total as a multiple of √(cd), reduced to lowest terms over d.
    ''' </summary>
    Sub Mon6()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For q = 1 To 10
            Dim a, b, c, d, e, f, bunbo, bikie, y As Integer, syoko, bunbun, bunshi2, bunpei, bunbo1, bunshi, bunsu1,
syoko1, bunsu As String

            syoko = ""
            bunbun = ""
            bunshi2 = ""
            bunpei = ""
            bunsu1 = ""
            bunsu = ""
            syoko1 = ""
            bunbo1 = ""
            bunshi = ""

            ' Each case picks an ordered pair of distinct primes from {2,3,5,7}. Each case also
            ' caps e so that e*e*c stays below 100; for example, c = 2 allows e up to 7, giving
            ' 98.
            Select Case rnd.Next(0, 12)

                Case 0
                    c = 2
                    d = 3
                    e = rnd.Next(1, 8)
                Case 1
                    c = 2
                    d = 5
                    e = rnd.Next(1, 8)
                Case 2
                    c = 2
                    d = 7
                    e = rnd.Next(1, 8)
                Case 3
                    c = 3
                    d = 5
                    e = rnd.Next(1, 6)
                Case 4
                    c = 3
                    d = 7
                    e = rnd.Next(1, 6)
                Case 5
                    c = 5
                    d = 7
                    e = rnd.Next(1, 4)
                Case 6
                    c = 3
                    d = 2
                    e = rnd.Next(1, 6)
                Case 7
                    c = 5
                    d = 2
                    e = rnd.Next(1, 4)
                Case 8
                    c = 7
                    d = 2
                    e = rnd.Next(1, 4)
                Case 9
                    c = 5
                    d = 3
                    e = rnd.Next(1, 4)
                Case 10
                    c = 7
                    d = 3
                    e = rnd.Next(1, 4)
                Case 11
                    c = 7
                    d = 5
                    e = rnd.Next(1, 4)
            End Select
            ' bunbo is the common radicand c*d. For example, c = 2 and d = 3 give 6.
            bunbo = c * d
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            Else
                e = e
            End If
            ' a is redrawn until a*a*bunbo is below 100. For bunbo = 35, this leaves only |a| = 1.
            Do

                a = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
            Loop Until a * a * bunbo < 100
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            ' The radicand and fraction strings follow the mon4 pattern, with bunbo playing the
            ' role of c.
            syoko = "&" & (a * a * bunbo).ToString & "&"
            If bunbo.ToString.Length = 1 Then
                bunbun = "Þ#" & Math.Abs(bunbo * b).ToString & "/ß" & bunbo.ToString & "#Ý"
            Else
                bunbun = "Þ#" & Math.Abs(bunbo * b).ToString & "/á" & bunbo.ToString & "#Ý"
            End If

            If Math.Abs(b) = 1 Then
                bunsu = "&" & bunbo.ToString & "&"
            Else
                bunsu = Math.Abs(b).ToString & "&" & bunbo.ToString & "&"
            End If
            If b < 0 Then
                bunbun = "-" & bunbun
                bunsu = "-" & bunsu
            Else
                bunbun = "+" & bunbun
                bunsu = "+" & bunsu
            End If
            ' bunpei is the problem form of the e term, written as e*e*c over d under its own
            ' marker. For example, e = 2, c = 3, d = 5 gives 12 over 5.
            bunpei = "¶#" & (e * e * c).ToString & "/" & d.ToString & "#"

            If Math.Abs(a) = 1 Then
                bunsu1 = "&" & bunbo.ToString & "&"
            Else
                bunsu1 = Math.Abs(a).ToString & "&" & bunbo.ToString & "&"
            End If
            ' This is the step form of the e term: √(e²c/d) equals |e|/d·√(cd). With e = 2, c = 3,
            ' d = 5, that is 2/5 followed by &15&.
            syoko1 = "#" & Math.Abs(e).ToString & "/" & d.ToString & "#" & "&" & bunbo.ToString & "&"

            ' Only the e term or the a term can lead, so the fraction term always keeps its
            ' explicit sign.
            If rnd.Next(0, 2) < 1 Then

                If e < 0 Then

                    bunpei = "-" & bunpei
                    syoko1 = "-" & syoko1
                Else

                    bunpei = bunpei
                    syoko1 = syoko1
                End If

                If a < 0 Then
                    syoko = "-" & syoko
                    bunsu1 = "-" & bunsu1
                Else
                    syoko = "+" & syoko
                    bunsu1 = "+" & bunsu1
                End If
                If rnd.Next(0, 2) < 1 Then

                    bunbo1 = bunpei & syoko & bunbun
                    stkota(q) = syoko1 & bunsu1 & bunsu
                Else
                    bunbo1 = bunpei & bunbun & syoko
                    stkota(q) = syoko1 & bunsu & bunsu1
                End If
            Else
                If e < 0 Then
                    bunpei = "-" & bunpei
                    syoko1 = "-" & syoko1
                Else
                    bunpei = "+" & bunpei
                    syoko1 = "+" & syoko1
                End If

                If a < 0 Then
                    syoko = "-" & syoko
                    bunsu1 = "-" & bunsu1
                Else
                    syoko = syoko
                    bunsu1 = bunsu1
                End If
                If rnd.Next(0, 2) < 1 Then

                    bunbo1 = syoko & bunpei & bunbun
                    stkota(q) = bunsu1 & syoko1 & bunsu
                Else
                    bunbo1 = syoko & bunbun & bunpei
                    stkota(q) = bunsu1 & bunsu & syoko1
                End If
            End If

            ' Over the common denominator d, the three coefficients of √(cd) add to (e + a*d +
            ' b*d)/d. For example, c = 2, d = 3, e = 1, a = 1, b = 1 give f = 7.
            f = e + (b * d) + (a * d)
            bikie = d
            y = 1
            ' y ends as the largest w up to 100 that divides both f and d. Since d is at most 7,
            ' that is their greatest common divisor. If f is 0, every w divides it, so y becomes d
            ' and the answer reduces to "0".
            For w = 1 To 100

                If f Mod w = 0 And bikie Mod w = 0 Then

                    y = w

                End If
            Next
            ' y divides both values exactly, so the floating division stored back in an Integer
            ' loses nothing.
            f = f / y
            bikie = bikie / y
            ' When the denominator reduces to 1, the answer is a plain multiple of √(cd). For
            ' example, c = 2, d = 3, e = 3, a = -1, b = 1 give f = 3, y = 3, and the answer "&6&".
            If bikie = 1 Then
                Select Case f
                    Case < -1
                        bunshi = f.ToString & "&" & bunbo.ToString & "&"
                    Case -1
                        bunshi = "-&" & bunbo.ToString & "&"
                    Case 0
                        bunshi = "0"
                    Case 1
                        bunshi = "&" & bunbo.ToString & "&"
                    Case > 1
                        bunshi = f.ToString & "&" & bunbo.ToString & "&"
                End Select
            Else
                ' Otherwise the answer is written as a fraction with f√(cd) over the reduced
                ' denominator, with the sign placed before the fraction. The earlier example with
                ' f = 7 gives "#7√6/3#".
                Select Case f
                    Case < -1
                        bunshi = "-#" & Math.Abs(f).ToString & "√" & bunbo.ToString & "/" & bikie.ToString & "#"

                    Case -1
                        bunshi = "-#√" & bunbo.ToString & "/" & bikie.ToString & "#"


                    Case 0
                        bunshi = "0"

                    Case 1
                        bunshi = "#√" & bunbo.ToString & "/" & bikie.ToString & "#"

                    Case > 1
                        bunshi = "#" & f.ToString & "√" & bunbo.ToString & "/" & bikie.ToString & "#"
                End Select

            End If

            monst(q) = bunbo1
            mkota(q) = bunshi
            stkota(q + 10) = bunshi

            If stkota(q) = bunbo1 Then
                stkota(q) = bunshi
                stkota(q + 10) = ""
                stkota(q + 20) = ""
            End If


        Next
        Gyou2(0, 0, monst(0), 15)
        For q = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q) & "=" & mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Problems have the form √a(√b ± √c), with the √a factor shown either before or after the
    ''' brackets. The answer expands and simplifies both products.
    ''' </summary>
    Sub Mon7()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For q = 1 To 10
            Dim a, b, c, d, e, bikie, abikie, abikie2, f As Integer, syoko, b1, a1, syoko1, bunpei, bunpei2, bunbun, kotae As String

            syoko = ""
            b1 = ""
            a1 = ""
            syoko1 = ""
            bunpei = ""
            bunpei2 = ""
            bunbun = ""
            kotae = ""
            ' Allowed values are 2, 3, 5, 6, 7, 8, 10, 12, 14, 15, 18 and 20. The skipped values
            ' 4, 9 and 16 are perfect squares, and 11, 13, 17 and 19 are primes.
            Do
                a = rnd.Next(2, 21)
            Loop Until ((a <> 4) And (a <> 9) And (a <> 11) And (a <> 13) And (a <> 16) And (a <> 17) And (a <> 19))

            ' b and c are redrawn together until they differ, so the two bracketed radicals are
            ' never identical.
            Do
                Do
                    b = rnd.Next(2, 21)
                Loop Until (b <> 4) And (b <> 9) And (b <> 11) And (b <> 13) And (b <> 16) And (b <> 17) And (b <> 19)
                Do
                    c = rnd.Next(2, 21)
                Loop Until (c <> 4) And (c <> 9) And (c <> 11) And (c <> 13) And (c <> 16) And (c <> 17) And (c <> 19)
            Loop Until b <> c


            syoko = "&" & a.ToString & "&"
            b1 = "&" & b.ToString & "&"
            a1 = "&" & c.ToString & "&"
            ' e is the numeric sign of the second term, +1 or -1. It is used only when the two
            ' simplified products turn out to be like terms.
            If rnd.Next(0, 2) < 1 Then
                e = -1
                syoko1 = "-"

            Else
                e = 1
                syoko1 = "+"
            End If
            ' The step string distributes √a over the brackets and keeps the factor on the same
            ' side as in the problem. One layout gives √a√b ± √a√c, the other √b√a ± √c√a.
            If rnd.Next(0, 2) < 1 Then
                bunbun = syoko & "(" & b1 & syoko1 & a1 & ")"
                stkota(q) = syoko & b1 & syoko1 & syoko & a1
            Else
                bunbun = "(" & b1 & syoko1 & a1 & ")" & "×" & syoko
                stkota(q) = b1 & syoko & syoko1 & a1 & syoko
            End If

            d = a * b
            bikie = 1
            ' bikie ends as the largest w up to 20 whose square divides a*b. Since a*b is at most
            ' 400, w = 20 covers every case. For example, a = 2, b = 6 give 12, w = 2, and bunpei
            ' becomes "2&3&".
            For w = 1 To 20

                If d Mod (w * w) = 0 Then
                    bikie = w
                End If

            Next
            d = d / bikie / bikie
            abikie = bikie

            ' If the whole product is a perfect square, the term is just the integer. For example,
            ' a = 2, b = 8 give 16, so the term is "4".
            If d = 1 Then
                bunpei = abikie.ToString
            Else

                If abikie = 1 Then
                    bunpei = "&" & d.ToString & "&"
                Else
                    bunpei = abikie.ToString & "&" & d.ToString & "&"

                End If
            End If

            ' The same extraction is applied to a*c. The resulting string bunpei2 always begins
            ' with the sign from syoko1.
            f = a * c
            bikie = 1
            For w = 1 To 20

                If f Mod (w * w) = 0 Then
                    bikie = w
                End If

            Next
            f = f / bikie / bikie
            abikie2 = bikie

            If f = 1 Then
                bunpei2 = syoko1 & abikie2.ToString
            Else

                If abikie2 = 1 Then
                    bunpei2 = syoko1 & "&" & f.ToString & "&"
                Else

                    bunpei2 = syoko1 & abikie2.ToString & "&" & f.ToString & "&"
                End If
            End If

            ' By default the two simplified products are joined as they are. For example, a = 2, b
            ' = 3, c = 5 with "+" give "&6&+&10&".
            kotae = bunpei & bunpei2
            ' Equal leftover radicands make the terms like, so their coefficients are combined.
            ' For example, a = 2, b = 3, c = 12 with "-" give √6 - 2√6, and the answer becomes
            ' "-&6&".
            If d = f Then
                kotae = (abikie + abikie2 * e).ToString & "&" & d.ToString & "&"
                If abikie + abikie2 * e = 1 Then kotae = "&" & d.ToString & "&"
                If abikie + abikie2 * e = -1 Then kotae = "-&" & d.ToString & "&"
            End If
            ' When both products are perfect squares, the answer is just the signed integer sum.
            ' This replaces the string built in the previous branch, since d = f = 1 also passes
            ' that test.
            If d = 1 And f = 1 Then
                kotae = (abikie + abikie2 * e).ToString
            End If
            ' Storage and rendering follow the same layout as the other three methods.
            monst(q) = bunbun
            mkota(q) = kotae
            stkota(q + 10) = kotae

            If stkota(q) = bunbun Then
                stkota(q) = kotae
                stkota(q + 10) = ""
                stkota(q + 20) = ""
            End If

        Next
        Gyou2(0, 0, monst(0), 15)
        For q = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q) & "=" & mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" & q.ToString & ") " & monst(q), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
End Class
