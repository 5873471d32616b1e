' Generates worksheets of ten random square-root calculation problems, with answers and working
' steps, and draws them onto a shared bitmap. Each Mon routine first calls syoki, clears a 600 by
' 610 area of g to white and sets miti(1). It then fills the shared arrays: monst(0) is the
' heading, monst(1 to 10) the problems, mkota(1 to 10) the answers, and stkota(li), stkota(li+10)
' and stkota(li+20) up to three working lines per problem. Last, it passes the rows to Gyou2 and
' assigns img to PictureBox1. Mon5 and Mon6 multiply and divide radicals and simplify them, while
' Mon7 and Mon8 add like radical terms. In the strings, a number between & marks is a radicand and
' #p/q# is a fraction, as the answers built from a coefficient, a reduced radicand and a
' denominator show.
Partial Public Class Form81
    Inherits Form

    ''' <summary>
    ''' Builds ten problems of the form j√a ÷ k√b × l√i, in either order. Each one is rewritten as
    ''' (j·l/k)·√(a·i/b), and the square-free part of the root is taken out to get the answer.
    ''' Example: a=2, b=3, i=6 and j=k=l=1 give 12/3, which reduces to 4/1. Then d=4 gives c=2, so
    ''' d=1 and e=2, and the answer v is "2".
    ''' </summary>
    Public Sub Mon5()'  数計算
        syoki()
        miti(1) = 22
        ' Blanks the drawing area so the heading and the ten rows drawn at the end sit on white.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r As Integer
        Dim s, t, u, v, w, x, y, z, aa As String
        For li = 1 To 10
            ' Every string is reset on each pass so that no piece of the previous problem leaks
            ' into the concatenations below.
            s = ""
            t = ""
            u = ""
            w = ""
            v = ""
            aa = ""
            z = ""
            x = ""
            y = ""
            ' Radicands are drawn from 2 to 20 and coefficients from 1 to 7. The loop redraws all
            ' six until the simplified radicand d is below 100.
            Do
                a = rnd.Next(2, 21)
                b = rnd.Next(2, 21)
                i = rnd.Next(2, 21)

                j = rnd.Next(1, 8)
                k = rnd.Next(1, 8)
                l = rnd.Next(1, 8)

                f = a * i
                h = b

                c = 1
                ' Because h=b is at most 20, any common divisor of f and h is at most 20. The last
                ' li2 that divides both is therefore their gcd, and dividing by it keeps the
                ' fraction's value.
                For li2 = 1 To 20
                    If f Mod li2 = 0 And h Mod li2 = 0 Then
                        c = li2
                    End If
                Next li2
                f = f / c
                h = h / c

                ' √(f/h) equals √(f·h)/h. This loop keeps the largest c (up to 100) whose square
                ' divides d, so d/c² is the part left under the root and e=c moves outside it.
                d = f * h
                c = 1
                For li2 = 1 To 100
                    If d Mod (li2 * li2) = 0 Then
                        c = li2
                    End If
                Next li2
                d = d / c / c
                e = c
            Loop Until d < 100

            ' A coefficient of 1 is left out, so the term shows only the radicand between & marks.
            If j = 1 Then
                s = "&" & a.ToString("") & "&"
            Else
                s = j.ToString("") & "&" & a.ToString("") & "&"
            End If
            If k = 1 Then
                t = "&" & b.ToString("") & "&"
            Else
                t = k.ToString("") & "&" & b.ToString("") & "&"
            End If
            If l = 1 Then
                u = "&" & i.ToString("") & "&"
            Else
                u = l.ToString("") & "&" & i.ToString("") & "&"
            End If

            ' A coin flip chooses whether the division or the multiplication comes first. Both
            ' orders have the same value, so the answer computed below fits either one.
            If rnd.Next(0, 2) < 1 Then
                w = s & "÷" & t & "×" & u
            Else
                w = s & "×" & u & "÷" & t
            End If

            ' The answer's coefficient is e·j·l over h·k. c is not reset here, but li2=1 always
            ' divides, so c ends as the largest common divisor up to 100.
            f = e * j * l
            h = h * k

            For li2 = 1 To 100
                If f Mod li2 = 0 And h Mod li2 = 0 Then
                    c = li2
                End If
            Next li2
            f = f / c
            h = h / c


            ' Chooses the answer's shape: a whole number, a root, a coefficient times a root, or
            ' one of these over h. Inside a fraction, the root is written with √ rather than &
            ' marks.
            If h = 1 Then
                If d = 1 Then
                    v = f.ToString("")
                Else
                    If f = 1 Then
                        v = "&" & d.ToString("") & "&"
                    Else
                        v = f.ToString("") & "&" & d.ToString("") & "&"
                    End If
                End If
            Else
                If d = 1 Then
                    v = "#" & f.ToString("") & "/" & h.ToString("") & "#"
                Else
                    If f = 1 Then
                        v = "#√" & d.ToString("") & "/" & h.ToString("") & "#"
                    Else
                        v = "#" & f.ToString("") & "√" & d.ToString("") & "/" & h.ToString("") & "#"
                    End If
                End If
            End If
            monst(li) = w
            mkota(li) = v

            ' The first working line begins with the rational coefficient q/r = j·l/k in lowest
            ' terms. j·l is at most 49, so divisors up to 50 are enough.
            f = j * l
            h = k

            c = 1
            For li2 = 1 To 50
                If f Mod li2 = 0 And h Mod li2 = 0 Then
                    c = li2
                End If
            Next li2
            f = f / c
            h = h / c

            q = f
            r = h

            ' f and h were overwritten by the answer, so the reduced fraction a·i/b is rebuilt
            ' here for the working lines.
            f = a * i
            h = b

            c = 1
            For li2 = 1 To 20
                If f Mod li2 = 0 And h Mod li2 = 0 Then
                    c = li2
                End If
            Next li2
            f = f / c
            h = h / c

            ' stkota(li) shows the coefficient q/r, then ¶ and the reduced fraction f/h when h is
            ' not 1. When h is 1, the fraction collapses to a root of f.
            If r = 1 Then
                If h = 1 Then
                    If q = 1 Then
                        If f = 1 Then
                            stkota(li) = "1"
                        Else
                            stkota(li) = "&" & f.ToString("") & "&"
                        End If
                    Else
                        If f = 1 Then
                            stkota(li) = q.ToString("")
                        Else
                            stkota(li) = q.ToString("") & "&" & f.ToString("") & "&"
                        End If
                    End If
                Else
                    If q = 1 Then
                        stkota(li) = "¶#" & f.ToString("") & "/" & h.ToString("") & "#"
                    Else
                        stkota(li) = q.ToString("") & "¶#" & f.ToString("") & "/" & h.ToString("") & "#"
                    End If
                End If
            Else
                If h = 1 Then
                    If f = 1 Then
                        stkota(li) = "#" & q.ToString("") & "/" & r.ToString("") & "#"
                    Else
                        stkota(li) = "#" & q.ToString("") & "/" & r.ToString("") & "#&" & f.ToString("") & "&"
                    End If

                Else
                    stkota(li) = "#" & q.ToString("") & "/" & r.ToString("") & "#¶#" & f.ToString("") & "/" & h.ToString("") & "#"
                End If
            End If

            ' Splits the numerator as m²·o and the denominator as n²·p by taking the largest
            ' square factor. f and h are at most 400, so squares up to 20² cover them.
            c = 1
            For li2 = 1 To 20
                If f Mod (li2 * li2) = 0 Then
                    c = li2
                End If
            Next li2
            o = f / c / c
            m = c
            c = 1
            For li2 = 1 To 20
                If h Mod (li2 * li2) = 0 Then
                    c = li2
                End If
            Next li2
            p = h / c / c
            n = c

            ' Multiplies in q and r so that the second line reads (m√o)/(n√p) with the whole
            ' coefficient included.
            m = m * q
            n = n * r

            ' A coefficient of 1 becomes an empty string. "1" is kept only when both the
            ' coefficient and the root vanish, so that neither side of the fraction is empty.
            If m = 1 Then
                x = ""
            Else
                x = m.ToString("")
            End If
            If o = 1 Then
                aa = ""
                If m = 1 Then aa = "1"
            Else
                aa = "√" & o.ToString("")
            End If
            If n = 1 Then
                y = ""
            Else
                y = n.ToString("")
            End If
            If p = 1 Then
                z = ""
                If n = 1 Then z = "1"
            Else
                z = "√" & p.ToString("")
            End If


            ' When a root remains in the denominator (p not 1), the line is wrapped in Þ and Ý
            ' marks. Otherwise the following lines replace it with m√o/n, or with m√o when n is 1.
            stkota(li + 10) = "Þ#" & x & aa & "/" & y & z & "#Ý"
            If p = 1 Then stkota(li + 10) = "#" & m.ToString("") & "/" & n.ToString("") & "#&" & o.ToString("") & "&"
            If p = 1 And n <> 1 Then stkota(li + 10) = "#" & x & aa & "/" & y & z & "#"
            If p = 1 And n = 1 Then stkota(li + 10) = x & "&" & o.ToString("") & "&"
            If p = 1 And n = 1 And o = 1 Then stkota(li + 10) = x
            ' Working lines that would repeat are dropped. After these steps, if the first line
            ' equals the answer, both later slots are empty. If the second equals the answer, the
            ' third is empty. If the first equals the second, the second becomes the answer and
            ' the third is empty.
            If stkota(li) = v Then
                stkota(li + 10) = ""
                stkota(li + 20) = ""
            End If
            stkota(li + 20) = v
            If stkota(li + 10) = v Then stkota(li + 20) = ""
            If stkota(li) = stkota(li + 10) Then
                stkota(li + 10) = v
                stkota(li + 20) = ""
            End If
            If stkota(li) = v Then
                stkota(li + 10) = ""
                stkota(li + 20) = ""
            End If
        Next li

        ' The heading goes at y=0. Row li goes at y=55·li, so row 10 lands at 550, inside the
        ' 610-high area. When RadioButton5 is checked, each row also shows "=" and its answer.
        Gyou2(0, 0, monst(0), 15)
        For li = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li) & "=" & mkota(li), 30)
            Else
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li), 30)
            End If
        Next li
        ' Assigning img makes the picture box show everything drawn on g.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems of the form j√a ÷ k√b ÷ l√i. Each equals (j/(k·l))·√(a/(b·i)) and is
    ''' simplified the same way as in Mon5. Example: a=8, b=2, i=2 and j=k=l=1 give 8/4, which
    ''' reduces to 2/1. d=2 has no square factor, and the answer is √2.
    ''' </summary>
    Public Sub Mon6()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r As Integer
        Dim s, t, u, v, w, x, y, z, aa As String
        For li = 1 To 10
            s = ""
            t = ""
            u = ""
            w = ""
            v = ""
            x = ""
            y = ""
            z = ""
            aa = ""
            ' a ranges over 2 to 99, while b and i range over 2 to 10, so the denominator b·i is
            ' at most 100.
            Do
                a = rnd.Next(2, 100)
                b = rnd.Next(2, 11)
                i = rnd.Next(2, 11)

                j = rnd.Next(1, 8)
                k = rnd.Next(1, 8)
                l = rnd.Next(1, 8)

                f = a
                h = b * i

                ' Only divisors up to 20 are tried, although h can reach 100. The fraction keeps
                ' its value either way, because the square extraction below works on f·h whatever
                ' its size.
                c = 1
                For li2 = 1 To 20
                    If f Mod li2 = 0 And h Mod li2 = 0 Then
                        c = li2
                    End If
                Next li2
                f = f / c
                h = h / c

                d = f * h
                c = 1
                ' Takes the largest square factor c² of f·h, with c up to 100, so that √(f/h)
                ' becomes e√d/h. The loop retries until d is below 100.
                For li2 = 1 To 100
                    If d Mod (li2 * li2) = 0 Then
                        c = li2
                    End If
                Next li2
                d = d / c / c
                e = c
            Loop Until d < 100

            If j = 1 Then
                s = "&" & a.ToString("") & "&"
            Else
                s = j.ToString("") & "&" & a.ToString("") & "&"
            End If
            If k = 1 Then
                t = "&" & b.ToString("") & "&"
            Else
                t = k.ToString("") & "&" & b.ToString("") & "&"
            End If
            If l = 1 Then
                u = "&" & i.ToString("") & "&"
            Else
                u = l.ToString("") & "&" & i.ToString("") & "&"
            End If

            ' Both operators here are divisions, so the term order does not matter.
            w = s & "÷" & t & "÷" & u

            ' The answer's coefficient is e·j over h·k·l, reduced by the largest common divisor up
            ' to 100.
            f = e * j
            h = h * k * l

            For li2 = 1 To 100
                If f Mod li2 = 0 And h Mod li2 = 0 Then
                    c = li2
                End If
            Next li2
            f = f / c
            h = h / c


            If h = 1 Then
                If d = 1 Then
                    v = f.ToString("")
                Else
                    If f = 1 Then
                        v = "&" & d.ToString("") & "&"
                    Else
                        v = f.ToString("") & "&" & d.ToString("") & "&"
                    End If
                End If
            Else
                If d = 1 Then
                    v = "#" & f.ToString("") & "/" & h.ToString("") & "#"
                Else
                    If f = 1 Then
                        v = "#√" & d.ToString("") & "/" & h.ToString("") & "#"
                    Else
                        v = "#" & f.ToString("") & "√" & d.ToString("") & "/" & h.ToString("") & "#"
                    End If
                End If
            End If
            monst(li) = w
            mkota(li) = v

            ' The rational part of the first working line is j/(k·l) in lowest terms. k·l is at
            ' most 49, so divisors up to 50 suffice.
            f = j
            h = k * l

            c = 1
            For li2 = 1 To 50
                If f Mod li2 = 0 And h Mod li2 = 0 Then
                    c = li2
                End If
            Next li2
            f = f / c
            h = h / c

            q = f
            r = h

            ' Here divisors up to 100 are tried, and h=b·i is at most 100, so this copy of a/(b·i)
            ' is in lowest terms.
            f = a
            h = b * i

            c = 1
            For li2 = 1 To 100
                If f Mod li2 = 0 And h Mod li2 = 0 Then
                    c = li2
                End If
            Next li2
            f = f / c
            h = h / c

            If r = 1 Then
                If h = 1 Then
                    If q = 1 Then
                        If f = 1 Then
                            stkota(li) = "1"
                        Else
                            stkota(li) = "&" & f.ToString("") & "&"
                        End If
                    Else
                        If f = 1 Then
                            stkota(li) = q.ToString("")
                        Else
                            stkota(li) = q.ToString("") & "&" & f.ToString("") & "&"
                        End If
                    End If
                Else
                    If q = 1 Then
                        stkota(li) = "¶#" & f.ToString("") & "/" & h.ToString("") & "#"
                    Else
                        stkota(li) = q.ToString("") & "¶#" & f.ToString("") & "/" & h.ToString("") & "#"
                    End If
                End If
            Else
                If h = 1 Then
                    If f = 1 Then
                        stkota(li) = "#" & q.ToString("") & "/" & r.ToString("") & "#"
                    Else
                        stkota(li) = "#" & q.ToString("") & "/" & r.ToString("") & "#&" & f.ToString("") & "&"
                    End If

                Else
                    stkota(li) = "#" & q.ToString("") & "/" & r.ToString("") & "#¶#" & f.ToString("") & "/" & h.ToString("") & "#"
                End If
            End If

            ' Unlike Mon5, m and n here are the numerator's coefficient and radicand, and o and p
            ' are the denominator's.
            c = 1
            For li2 = 1 To 20
                If f Mod (li2 * li2) = 0 Then
                    c = li2
                End If
            Next li2
            n = f / c / c
            m = c
            c = 1
            For li2 = 1 To 20
                If h Mod (li2 * li2) = 0 Then
                    c = li2
                End If
            Next li2
            p = h / c / c
            o = c

            m = m * q
            o = o * r

            If m = 1 Then
                x = ""
            Else
                x = m.ToString("")
            End If
            If n = 1 Then
                y = ""
                If m = 1 Then y = "1"
            Else
                y = "√" & n.ToString("")
            End If
            If o = 1 Then
                z = ""
            Else
                z = o.ToString("")
            End If
            If p = 1 Then
                aa = ""
                If o = 1 Then aa = "1"
            Else
                aa = "√" & p.ToString("")
            End If


            ' Uses the same layout rules as in Mon5, with x y over z aa. The Þ and Ý marks appear
            ' only while the denominator keeps a root.
            stkota(li + 10) = "Þ#" & x & y & "/" & z & aa & "#Ý"
            If p = 1 Then stkota(li + 10) = "#" & m.ToString("") & "/" & o.ToString("") & "#&" & n.ToString("") & "&"
            If p = 1 And o <> 1 Then stkota(li + 10) = "#" & x & y & "/" & z & aa & "#"
            If p = 1 And o = 1 Then stkota(li + 10) = x & "&" & n.ToString("") & "&"
            If p = 1 And o = 1 And n = 1 Then stkota(li + 10) = x
            ' Applies the same duplicate removal as in Mon5, so the working never repeats the
            ' answer or the first line.
            If stkota(li) = v Then
                stkota(li + 10) = ""
                stkota(li + 20) = ""
            End If
            stkota(li + 20) = v
            If stkota(li + 10) = v Then stkota(li + 20) = ""
            If stkota(li) = stkota(li + 10) Then
                stkota(li + 10) = v
                stkota(li + 20) = ""
            End If
            If stkota(li) = v Then
                stkota(li + 10) = ""
                stkota(li + 20) = ""
            End If
        Next li

        ' Rows are placed 55 apart starting at y=55, and the answer is appended only when
        ' RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For li = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li) & "=" & mkota(li), 30)
            Else
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li), 30)
            End If
        Next li
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems a√c + b√c, where both terms share the radicand c. The answer is (a+b)√c.
    ''' Example: a=3, b=-5, c=2 gives the problem "3&amp;2&amp;-5&amp;2&amp;", the answer
    ''' "-2&amp;2&amp;" and the working line "(3-5)&amp;2&amp;".
    ''' </summary>
    Public Sub Mon7()' 項
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim e, f, h, i, j, k As String
        For li = 1 To 10
            e = ""
            f = ""
            j = ""
            k = ""
            h = ""
            i = ""
            ' c is picked from 13 square-free values, so √c never needs further simplifying.
            Select Case rnd.Next(0, 13)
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
                Case 10
                    c = 17
                Case 11
                    c = 19
                Case 12
                    c = 21
            End Select


            ' a and b are nonzero, between -10 and 10, each with a random sign.
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then b = -1 * b

            ' The first term has no leading sign when positive. A coefficient of -1 shows as a
            ' bare "-", and 1 shows nothing.
            Select Case a
                Case Is < -1
                    e = a.ToString("") & "&" & c.ToString("") & "&"
                Case -1
                    e = "-&" & c.ToString("") & "&"
                Case 0
                    e = "0"
                Case 1
                    e = "&" & c.ToString("") & "&"
                Case Is > 1
                    e = a.ToString("") & "&" & c.ToString("") & "&"
            End Select
            j = a.ToString("")
            ' The second term carries an explicit "+" when positive, so concatenating it straight
            ' after e reads correctly.
            Select Case b
                Case Is < -1
                    f = b.ToString("") & "&" & c.ToString("") & "&"
                Case -1
                    f = "-&" & c.ToString("") & "&"
                Case 0
                    f = "0"
                Case 1
                    f = "+&" & c.ToString("") & "&"
                Case Is > 1
                    f = "+" & b.ToString("") & "&" & c.ToString("") & "&"
            End Select
            ' k is b with its sign, for the factored working line.
            If b > 0 Then
                k = "+" & b.ToString("")
            Else
                k = b.ToString("")
            End If
            h = e & f
            ' d=a+b can be zero, as with 4 and -4, and then the answer is just "0".
            d = a + b
            Select Case d
                Case Is < -1
                    i = d.ToString("") & "&" & c.ToString("") & "&"
                Case -1
                    i = "-&" & c.ToString("") & "&"
                Case 0
                    i = "0"
                Case 1
                    i = "&" & c.ToString("") & "&"
                Case Is > 1
                    i = d.ToString("") & "&" & c.ToString("") & "&"
            End Select
            monst(li) = h
            mkota(li) = i
            ' The first working line is the factored form (a+b)√c, the second is the answer, and
            ' no third line is used.
            stkota(li) = "(" & j & k & ")" & "&" & c.ToString("") & "&"
            stkota(li + 10) = mkota(li)
            stkota(li + 20) = ""


        Next li

        Gyou2(0, 0, monst(0), 15)
        For li = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li) & "=" & mkota(li), 30)
            Else
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li), 30)
            End If
        Next li
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems with two like terms in √c and one term in √d. The answer combines the √c
    ''' terms into e√c and lists the term with the smaller radicand first.
    ''' </summary>
    Public Sub Mon8()' 項
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim h, i, j, k, l, m, n As String
        For li = 1 To 10
            h = ""
            i = ""
            j = ""
            m = ""
            n = ""
            k = ""
            l = ""
            ' c and d are redrawn until they differ, so the √d term never merges with the √c
            ' terms.
            Do
                Select Case rnd.Next(0, 13)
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
                    Case 10
                        c = 17
                    Case 11
                        c = 19
                    Case 12
                        c = 21
                End Select
                Select Case rnd.Next(0, 13)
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
                        d = 11
                    Case 7
                        d = 13
                    Case 8
                        d = 14
                    Case 9
                        d = 15
                    Case 10
                        d = 17
                    Case 11
                        d = 19
                    Case 12
                        d = 21
                End Select
            Loop Until c <> d

            ' All three coefficients are nonzero values between -10 and 10, each with a random
            ' sign.
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then f = -1 * f

            Select Case a
                Case Is < -1
                    h = a.ToString("") & "&" & c.ToString("") & "&"
                Case -1
                    h = "-&" & c.ToString("") & "&"
                Case 0
                    h = "0"
                Case 1
                    h = "&" & c.ToString("") & "&"
                Case Is > 1
                    h = a.ToString("") & "&" & c.ToString("") & "&"
            End Select
            m = a.ToString("")
            Select Case b
                Case Is < -1
                    i = b.ToString("") & "&" & c.ToString("") & "&"
                Case -1
                    i = "-&" & c.ToString("") & "&"
                Case 0
                    i = "0"
                Case 1
                    i = "+&" & c.ToString("") & "&"
                Case Is > 1
                    i = "+" & b.ToString("") & "&" & c.ToString("") & "&"
            End Select
            If b > 0 Then
                n = "+" & b.ToString("")
            Else
                n = b.ToString("")
            End If
            ' j is the √d term with its sign, and it is reused unchanged in the working line.
            Select Case f
                Case Is < -1
                    j = f.ToString("") & "&" & d.ToString("") & "&"
                Case -1
                    j = "-&" & d.ToString("") & "&"
                Case 0
                    j = ""
                Case 1
                    j = "+&" & d.ToString("") & "&"
                Case Is > 1
                    j = "+" & f.ToString("") & "&" & d.ToString("") & "&"
            End Select

            ' A coin flip puts the √d term either between the two √c terms or at the end.
            If rnd.Next(0, 2) < 1 Then

                k = h & i & j
            Else
                k = h & j & i
            End If

            ' e is the combined coefficient of √c. The branch below writes the smaller radicand's
            ' term first, without a leading "+".
            e = a + b
            ' Here d is the smaller radicand, so its term leads. Example: f=4, d=2, a=2, b=-5, c=3
            ' give e=-3 and the answer "4&2&-3&3&". When e is 0, only the √d term remains.
            If c > d Then

                Select Case f
                    Case Is < -1
                        l = f.ToString("") & "&" & d.ToString("") & "&"
                    Case -1
                        l = "-&" & d.ToString("") & "&"
                    Case 0
                        l = ""
                    Case 1
                        l = "&" & d.ToString("") & "&"
                    Case Is > 1
                        l = f.ToString("") & "&" & d.ToString("") & "&"
                End Select
                Select Case e
                    Case Is < -1
                        l = l & e.ToString("") & "&" & c.ToString("") & "&"
                    Case -1
                        l = l & "-&" & c.ToString("") & "&"
                    Case 0
                        l = l
                    Case 1
                        l = l & "+&" & c.ToString("") & "&"
                    Case Is > 1
                        l = l & "+" & e.ToString("") & "&" & c.ToString("") & "&"
                End Select
            Else
                ' Here c is the smaller radicand, so the combined e√c term leads. If e is 0, the
                ' √d term is written alone, without a "+".
                Select Case e
                    Case Is < -1
                        l = e.ToString("") & "&" & c.ToString("") & "&"
                    Case -1
                        l = "-&" & c.ToString("") & "&"
                    Case 0
                        l = ""
                    Case 1
                        l = "&" & c.ToString("") & "&"
                    Case Is > 1
                        l = e.ToString("") & "&" & c.ToString("") & "&"
                End Select
                If e = 0 Then
                    Select Case f
                        Case Is < -1
                            l = f.ToString("") & "&" & d.ToString("") & "&"
                        Case -1
                            l = "-&" & d.ToString("") & "&"
                        Case 0
                            l = "0"
                        Case 1
                            l = "&" & d.ToString("") & "&"
                        Case Is > 1
                            l = f.ToString("") & "&" & d.ToString("") & "&"
                    End Select
                Else
                    Select Case f
                        Case Is < -1
                            l = l & f.ToString("") & "&" & d.ToString("") & "&"
                        Case -1
                            l = l & "-&" & d.ToString("") & "&"
                        Case 0
                            l = l
                        Case 1
                            l = l & "+&" & d.ToString("") & "&"
                        Case Is > 1
                            l = l & "+" & f.ToString("") & "&" & d.ToString("") & "&"
                    End Select
                End If


            End If

            monst(li) = k
            mkota(li) = l
            ' The first working line is (a+b)√c followed by the signed √d term, the second is the
            ' answer, and the third slot stays empty.
            stkota(li) = "(" & m & n & ")" & "&" & c.ToString("") & "&" & j
            stkota(li + 10) = mkota(li)
            stkota(li + 20) = ""


        Next li

        ' Draws the heading and the ten rows the same way as the other routines. The answer
        ' follows "=" only when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For li = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li) & "=" & mkota(li), 30)
            Else
                Gyou2(0, (55) * (li - 1) + 55, "(" & li.ToString("") & ") " & monst(li), 30)
            End If
        Next li
        PictureBox1.Image = img
    End Sub

End Class
