Imports System.Math

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten products of two radical binomials, (d√j ± k√b)(d√j ∓ c√a). It works out each
    ''' answer by expanding into four terms and collecting like radicals. It stores the question in
    ''' monst, the answer in mkota and the worked steps in stkota, and then draws the whole sheet.
    ''' </summary>
    Public Sub Mon6() '3年複素数6 有理化
        syoki()
        miti(1) = 2
        ' Clears the area the rows are drawn in, so a previous worksheet does not show through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Index 0 of monst holds the heading line, which is drawn above the questions. The
        ' questions themselves use indexes 1 to 10.
        monst(0) = "次の計算をしなさい。"

        ' j and b are radicands; d, k and c are coefficients. x and y are the ±1 signs of the
        ' second term in the first and second bracket.
        Dim b, j, a, c, k, d, x, y As Integer
        ' Each kink(s)/kdor(s) pair is the radicand and the coefficient of one of the four terms
        ' of the expansion, filled for s = 0 to 3.
        Dim kink(4), kdor(4) As Integer
        ' bo records whether any of the four terms matched the radicand currently being scanned,
        ' so radicands with no terms print nothing.
        Dim bo As Boolean = False
        Dim mo1, mo2, mo3, mo4, mo5, mo6, mo7 As String
        Dim n As Integer

        ' ban is the question number. Its step strings go to stkota(ban), stkota(ban+10) and
        ' stkota(ban+20).
        For ban = 1 To 10
            ' The strings are reset for every question because mo1 is later built up with += and
            ' would otherwise carry text over.
            mo1 = "" : mo2 = "" : mo3 = "" : mo4 = "" : mo5 = "" : mo6 = "" : mo7 = ""
            ' j and b are drawn from the same seven square-free values until they differ, so √j
            ' and √b are unlike radicals.
            Do
                ' rnd.Next(0, 7) returns 0 to 6, which gives exactly one case for each listed
                ' radicand.
                Select Case rnd.Next(0, 7)
                    Case 0
                        j = 2
                    Case 1
                        j = 3
                    Case 2
                        j = 5
                    Case 3
                        j = 6
                    Case 4
                        j = 7
                    Case 5
                        j = 10
                    Case 6
                        j = 15
                End Select
                Select Case rnd.Next(0, 7)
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
                        b = 15
                End Select
                ' a and c copy b and k, so the second bracket is the conjugate of the first. The
                ' product is then a difference of squares, and the cross terms kink(1) and kink(2)
                ' always cancel.
                a = b
            Loop Until (j <> b)
            ' The upper bound of Next is exclusive, so k, and c with it, lie in 1 to 5.
            k = rnd.Next(1, 6)
            c = k
            ' d, the coefficient of √j in both brackets, also lies in 1 to 5.
            d = rnd.Next(1, 6)

            ' A coefficient of 1 is left out, so the term prints as a bare radical.
            If k = 1 Then
                mo2 = "&" & b.ToString & "&"
            Else
                mo2 = k.ToString & "&" & b.ToString & "&"
            End If
            If c = 1 Then
                mo3 = "&" & a.ToString & "&"
            Else
                mo3 = c.ToString & "&" & a.ToString & "&"
            End If
            If d = 1 Then
                mo4 = "&" & j.ToString & "&"
            Else
                mo4 = d.ToString & "&" & j.ToString & "&"
            End If

            '(8r-9√5)(8r+9√5)
            If rnd.Next(0, 2) < 1 Then
                ' x and y always have opposite signs, and mo5/mo6 hold their printed forms. This
                ' is what makes the second bracket the conjugate of the first.
                x = -1
                mo5 = "-"
                y = 1
                mo6 = "+"
            Else
                x = 1
                mo5 = "+"
                y = -1
                mo6 = "-"
            End If
            ' With d=2, j=2, k=3, b=3 and x=-1, the question reads (2√2-3√3)(2√2+3√3) in the
            ' radical markup.
            mo7 = "(" & mo4 & mo5 & mo2 & ")(" & mo4 & mo6 & mo3 & ")"
            ' Intermediate step d²j − c²a, e.g. "8-27" for the example further down.
            stkota(ban) = (d * d * j).ToString & "-" & (c * c * a).ToString

            ' Term 0 is d√j·d√j = d²j. It is stored with radicand 1, so it falls into the integer
            ' slot when like terms are collected.
            kink(0) = 1
            kdor(0) = j * d * d

            ' Term 1 is d√j times x·k√b. Its radicand j·b is simplified before its coefficient is
            ' set.
            kink(1) = j * b
            kdor(1) = 1
            ' Keeps the largest i whose square divides the radicand, e.g. 72 gives i=6 and leaves
            ' 2. The bound 20 covers b*a up to 225.
            For i = 1 To 20
                If kink(1) Mod (i * i) = 0 Then
                    kdor(1) = i
                End If
            Next
            ' kdor(1)² divides kink(1) exactly, so the result of the division converts back to an
            ' Integer without rounding.
            kink(1) = kink(1) / kdor(1) / kdor(1)
            ' The extracted root is multiplied by the term's coefficients and sign. For j=2, b=3,
            ' d=2, k=3, x=-1: 6 has no square factor, so kdor=1 and the coefficient becomes -6.
            kdor(1) = kdor(1) * d * k * x

            ' Term 2 is d√j times y·c√a, with coefficient d·c·y after the square factor of j·a is
            ' taken out.
            kink(2) = j * a
            kdor(2) = 1
            For i = 1 To 20
                If kink(2) Mod (i * i) = 0 Then
                    kdor(2) = i
                End If
            Next
            kink(2) = kink(2) / kdor(2) / kdor(2)
            kdor(2) = kdor(2) * d * c * y

            ' Term 3 is (x·k√b)(y·c√a). Because a equals b, b·a is b², the loop finds i=b, and the
            ' radicand reduces to 1. With b=3, k=c=3 and x·y=-1, the coefficient is -27.
            kink(3) = b * a
            kdor(3) = 1
            For i = 1 To 20
                If kink(3) Mod (i * i) = 0 Then
                    kdor(3) = i
                End If
            Next
            kink(3) = kink(3) / kdor(3) / kdor(3)
            kdor(3) = kdor(3) * k * c * x * y

            ' Adds up the coefficients of like radicals, grouped by radicand from smallest to
            ' largest; radicand 1 holds the integer part. Example j=2, b=3, d=2, k=3, x=-1:
            ' (2√2−3√3)(2√2+3√3) puts 8 and -27 at i=1, so n=-19. The two √6 terms, -6 and +6, add
            ' to 0 and print nothing.
            n = 0
            ' Every reduced radicand here is at most 150 (10·15), so scanning 1 to 400 reaches all
            ' four terms.
            For i = 1 To 400
                For s = 0 To 3
                    If kink(s) = i Then
                        n += kdor(s)
                        bo = True
                    End If
                Next
                ' Terms 0 and 3 always have radicand 1, so the integer part is always written
                ' first, even when it is "0".
                If i = 1 Then
                    mo1 = n.ToString
                Else
                    If bo = True Then
                        ' A coefficient of ±1 drops its digit, a positive one gets an explicit
                        ' "+", and zero adds nothing. For example, n=4 at i=6 appends "+4√6".
                        Select Case n
                            Case Is < -1
                                mo1 += n.ToString & "&" & i.ToString & "&"
                            Case -1
                                mo1 += "-&" & i.ToString & "&"
                            Case 0
                                mo1 += ""
                            Case 1
                                mo1 += "+&" & i.ToString & "&"
                            Case Is > 1
                                mo1 += "+" & n.ToString & "&" & i.ToString & "&"
                        End Select
                    End If
                End If

                ' Both the sum and the flag are cleared before the next radicand, so coefficients
                ' never leak between radicands.
                n = 0 : bo = False
            Next

            ' The answer is also used as the second worked step, so the step display ends on the
            ' final result.
            monst(ban) = mo7
            mkota(ban) = mo1
            stkota(ban + 10) = mo1
            ' When the first step would only repeat the question, the answer becomes the single
            ' step and the later step slots are emptied.
            If stkota(ban) = mo7 Then
                stkota(ban) = mo1
                stkota(ban + 10) = ""
                stkota(ban + 20) = ""
            End If
        Next

        ' The heading is drawn at the top with size argument 15. The questions below use 30.
        Gyou2(0, 0, monst(0), 15)
        For ban = 1 To 10
            If RadioButton5.Checked = True Then
                ' Question ban is drawn at y = 55·ban, so question 10 sits at 550, inside the
                ' 610-pixel area cleared above. With RadioButton5 checked, the answer is appended
                ' after "=".
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban) & "=" & mkota(ban), 30)
            Else
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban), 30)
            End If
        Next
        ' img is shown in PictureBox1 only after the heading and all ten questions have been
        ' drawn.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Makes ten questions of the form 1/(√d ± √c) and rationalises each one by multiplying by the
    ''' conjugate. The shape of the answer depends on the sign of the conjugate and on d−c.
    ''' </summary>
    Public Sub Mon7()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim d, c As Integer
        Dim bunshi As Integer
        Dim mo, mo1, mo2, mo3, mo4, mo5 As String
        Dim n As Integer

        For ban = 1 To 10
            mo = "" : mo1 = "" : mo2 = "" : mo3 = "" : mo4 = "" : mo5 = ""
            ' d ≠ c keeps the denominator d−c from being zero, so bunshi needs no Case 0.
            Do
                ' The fourteen values leave out perfect squares but include 8, 18 and 20. These
                ' are printed as drawn, so √8 is not reduced in either the question or the answer.
                Select Case rnd.Next(0, 14) '分子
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
                        d = 8
                    Case 6
                        d = 10
                    Case 7
                        d = 11
                    Case 8
                        d = 13
                    Case 9
                        d = 14
                    Case 10
                        d = 15
                    Case 11
                        d = 18
                    Case 12
                        d = 20
                    Case 13
                        d = 21
                End Select
                Select Case rnd.Next(0, 14)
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
                        c = 8
                    Case 6
                        c = 10
                    Case 7
                        c = 11
                    Case 8
                        c = 13
                    Case 9
                        c = 14
                    Case 10
                        c = 15
                    Case 11
                        c = 18
                    Case 12
                        c = 20
                    Case 13
                        c = 21
                End Select
            Loop Until (d <> c)
            ' n is the sign of √c in the denominator, and mo1 prints it. mo2 is the opposite sign,
            ' used in the conjugate.
            If rnd.Next(0, 2) < 1 Then
                n = -1
                mo1 = "-"
                mo2 = "+"
            Else
                n = 1
                mo1 = "+"
                mo2 = "-"
            End If
            '⊿(8^2-9^2)
            mo3 = "Þ#1/&" & d.ToString & "&" & mo1 & "&" & c.ToString & "&#Ý"

            ' First worked step: numerator and denominator multiplied by the conjugate bracket.
            stkota(ban) = "Þ#&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&/(&" & d.ToString & "&" & mo1 & "&" & c.ToString & "&)(&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&)#Ý"

            ' Multiplying by the conjugate gives (√d − n√c)/(d − c). The sign and size of bunshi
            ' decide between a leading minus, swapped roots, a bare sum or a fraction. Example
            ' d=2, c=3, n=1: 1/(√2+√3) = (√2−√3)/(−1), shown as √3−√2.
            bunshi = d - c
            ' With n < 0 the denominator is √d−√c, and the rationalised form is (√d+√c)/(d−c). A
            ' negative d−c becomes a leading minus. For example, d=2, c=5 gives -(√2+√5)/3, and
            ' d−c = -1 gives -√d-√c.
            If n < 0 Then
                Select Case bunshi
                    Case Is < -1
                        '-#8-9/17#
                        mo = "-#&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&/" & Abs(bunshi).ToString & "#"
                    Case -1
                        mo = "-&" & d.ToString & "&-&" & c.ToString & "&"
                    Case 1
                        mo = "&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&"
                    Case Is > 1
                        '-#8-9/17#
                        mo = "#&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&/" & Abs(bunshi).ToString & "#"
                End Select
            Else
                ' With n > 0 the numerator is √d−√c. Instead of a leading minus, a negative d−c
                ' swaps the roots. For example, d=3, c=7 gives (√3−√7)/(−4), which is shown as
                ' (√7−√3)/4.
                Select Case bunshi
                    Case Is < -1
                        '-#8-9/17#
                        mo = "#&" & c.ToString & "&" & mo2 & "&" & d.ToString & "&/" & Abs(bunshi).ToString & "#"
                    Case -1
                        mo = "&" & c.ToString & "&-&" & d.ToString & "&"
                    Case 1
                        mo = "&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&"
                    Case Is > 1
                        '-#8-9/17#
                        mo = "#&" & d.ToString & "&" & mo2 & "&" & c.ToString & "&/" & Abs(bunshi).ToString & "#"
                End Select
            End If
            ' The question, the answer and the second step are stored the same way as in Mon6.
            monst(ban) = mo3
            mkota(ban) = mo
            stkota(ban + 10) = mo
            If stkota(ban) = mo3 Then
                stkota(ban) = mo
                stkota(ban + 10) = ""
                stkota(ban + 20) = ""
            End If
        Next

        Gyou2(0, 0, monst(0), 15)
        For ban = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban) & "=" & mkota(ban), 30)
            Else
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Makes ten questions of the form √d/(√a ± √b). After multiplying by the conjugate, the
    ''' numerator becomes √(da) ∓ √(db). Square factors are taken out, and any factor common to both
    ''' coefficients and the denominator a−b is cancelled.
    ''' </summary>
    Public Sub Mon8() '3年複素数8 分母・分子0にする
        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        ' √(d·a) becomes k√f and √(d·b) becomes l√p, while n is the denominator a−b. m, mo03 and
        ' mo04 hold copies for the common-factor reduction, and gc is reused for both the square
        ' extraction and the reduction.
        Dim a, b, d, k, l, m, n, f, gc, p, q As Integer
        Dim mo03, mo04 As Integer
        Dim y As Integer
        Dim mo1, mo2, mo3, mo4, mo5, mo6, mo7 As String
        mo1 = "" : mo2 = "" : mo3 = "" : mo4 = "" : mo5 = "" : mo6 = "" : mo7 = ""
        Dim mo, mo0, mo01, mo02 As String

        For ban = 1 To 10
            mo = "" : mo0 = ""
            ' a ≠ b keeps the denominator a−b from being zero. f ≠ p keeps the two answer terms as
            ' unlike radicals, so they are printed separately. f and p stay below 100.
            Do
                Select Case rnd.Next(0, 14) '分子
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
                        a = 13
                    Case 9
                        a = 14
                    Case 10
                        a = 15
                    Case 11
                        a = 18
                    Case 12
                        a = 20
                    Case 13
                        a = 21
                End Select
                Select Case rnd.Next(0, 14)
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
                        b = 8
                    Case 6
                        b = 10
                    Case 7
                        b = 11
                    Case 8
                        b = 13
                    Case 9
                        b = 14
                    Case 10
                        b = 15
                    Case 11
                        b = 18
                    Case 12
                        b = 20
                    Case 13
                        b = 21
                End Select
                Select Case rnd.Next(0, 14)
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
                        d = 8
                    Case 6
                        d = 10
                    Case 7
                        d = 11
                    Case 8
                        d = 13
                    Case 9
                        d = 14
                    Case 10
                        d = 15
                    Case 11
                        d = 18
                    Case 12
                        d = 20
                    Case 13
                        d = 21
                End Select

                ' For d=2 and a=6, f starts as 12, the loop keeps gc=2, and the term becomes 2√3.
                f = d * a
                gc = 1
                ' Same square extraction as in Mon6; the bound 21 covers d*a up to 21*20=420.
                For i = 1 To 21
                    If f Mod (i * i) = 0 Then
                        gc = i
                    End If
                Next
                f = f / gc / gc
                k = gc

                ' For d=2 and b=10, p starts as 20, q ends as 2, and the term becomes 2√5.
                p = d * b
                q = 1
                For i = 1 To 21
                    If p Mod (i * i) = 0 Then
                        q = i
                    End If
                Next
                p = p / q / q
                l = q

            Loop Until a <> b And d <> a And d <> b And f < 100 And p < 100 And f <> p

            '1−⊿2/9=⊿1/9=1/3
            '1-#⊿2/9#=17/9
            If rnd.Next(0, 2) < 1 Then
                ' y is the sign of √b in the denominator, and mo1 prints it. mo2 is the opposite
                ' sign, used in the conjugate and in the answer.
                y = -1
                mo1 = "-"
                mo2 = "+"
            Else
                y = 1
                mo1 = "+"
                mo2 = "-"
            End If
            ' The question is √d over (√a mo1 √b) in the fraction markup.
            mo0 = "Þ#&" & d.ToString & "&/&" & a.ToString & "&" & mo1 & "&" & b.ToString & "&#Ý"
            ' The first step multiplies numerator and denominator by the conjugate (√a mo2 √b),
            ' written out before anything is simplified.
            stkota(ban) = "Þ#&" & d.ToString & "&(&" & a.ToString & "&" & mo2 & "&" & b.ToString & "&)/(&" & a.ToString & "&" & mo1 & "&" & b.ToString & "&)(&" & a.ToString & "&" & mo2 & "&" & b.ToString & "&)#Ý"
            ' n comes from (√a+√b)(√a−√b) = a−b, and it is non-zero because the draw loop requires
            ' a ≠ b.
            n = a - b

            ' Divides k, l and n by their largest common divisor up to 25, which covers any |n| ≤
            ' 19. Example d=2, a=6, b=10: √12=2√3 and √20=2√5 with n=-4 reduce to 1, 1 and -2.
            m = k : mo03 = l : mo04 = n
            ' i=1 always divides all three values, so gc is at least 1 and the divisions below are
            ' defined.
            gc = 1 '3かで約分しながら
            For i = 1 To 25
                If m Mod i = 0 And mo03 Mod i = 0 And mo04 Mod i = 0 Then gc = i
            Next
            ' gc divides each of the three values exactly, so these Integer divisions lose
            ' nothing.
            k = m / gc : l = mo03 / gc : n = mo04 / gc

            ' When d*a is a perfect square, f is 1 and the term is just the integer k, e.g. d=2,
            ' a=8 gives 4.
            If f = 1 Then
                mo01 = k.ToString
            Else
                If k = 1 Then
                    mo01 = "&" & f.ToString & "&"
                Else
                    mo01 = k.ToString & "&" & f.ToString & "&"
                End If
            End If
            ' When d·b is a perfect square, p is 1 and the term is just the integer l. For
            ' example, d=2, b=18 gives 36, so l=6 and "6" is printed.
            If p = 1 Then
                mo02 = l.ToString
            Else
                If l = 1 Then
                    mo02 = "&" & p.ToString & "&"
                Else
                    mo02 = l.ToString & "&" & p.ToString & "&"
                End If
            End If

            If n = 1 Or n = -1 Then
                If f = 1 Then
                    mo01 = k.ToString
                Else
                    If k = 1 Then
                        mo01 = "&" & f.ToString & "&"
                    Else
                        mo01 = k.ToString & "&" & f.ToString & "&"
                    End If
                End If
            End If
            If p = 1 Then
                mo02 = l.ToString
            Else
                If l = 1 Then
                    mo02 = "&" & p.ToString & "&"
                Else
                    mo02 = l.ToString & "&" & p.ToString & "&"
                End If
            End If
            ' For y < 0 the question is √d/(√a−√b), which rationalises to (k√f+l√p)/n; for y > 0
            ' it is (k√f−l√p)/n. A negative n becomes a leading minus or swaps the two terms. With
            ' the example above and y=1 the answer is (√5−√3)/2.
            If y < 0 Then
                '#7 6 9#
                Select Case n
                    ' With y < 0 the numerator is k√f+l√p. A denominator below -1 becomes a
                    ' leading minus on the fraction: d=3, a=2, b=5 gives -(√6+√15)/3.
                    Case Is < -1
                        mo = "-#" & mo01 & mo2 & mo02 & "/" & Abs(n).ToString & "#"
                    ' A denominator of -1 negates both terms, giving -k√f-l√p with no fraction.
                    Case -1
                        mo = "-" & mo01 & "-" & mo02
                    Case 1
                        mo = mo01 & "+" & mo02
                    Case Is > 1
                        mo = "#" & mo01 & mo2 & mo02 & "/" & Abs(n).ToString & "#"
                End Select
            Else
                ' With y > 0 the numerator is k√f−l√p. A negative denominator swaps the two terms
                ' instead of adding a minus. For example, d=5, a=2, b=3, n=-1 gives √15−√10.
                Select Case n
                    Case Is < -1
                        mo = "#" & mo02 & mo2 & mo01 & "/" & Abs(n).ToString & "#"
                    Case -1
                        mo = mo02 & "-" & mo01
                    Case 1
                        mo = mo01 & mo2 & mo02
                    Case Is > 1
                        mo = "#" & mo01 & mo2 & mo02 & "/" & Abs(n).ToString & "#"
                End Select
            End If

            ' The question, the answer and the second step are stored the same way as in the other
            ' methods.
            monst(ban) = mo0
            mkota(ban) = mo
            stkota(ban + 10) = mo
            If stkota(ban) = mo0 Then
                stkota(ban) = mo
                stkota(ban + 10) = ""
                stkota(ban + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)
        For ban = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban) & "=" & mkota(ban), 30)
            Else
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Makes ten products ((√kink1+√kink2)+√kink3)((√kink1+√kink2)−√kink3) where kink3 =
    ''' kink1+kink2. The terms are shuffled into one of five orders, and three worked steps are
    ''' stored.
    ''' </summary>
    Public Sub Mon9()
        syoki()
        ' This method and Mon10 set miti(1) to 22, while the other methods here set 2.
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        ' kink1 and kink2 come from 1 and six primes. kink3 is their sum, gcm the root taken out
        ' of kink3, and d what remains under the radical.
        Dim kink1, kink2, kink3, d, gcm As Integer
        Dim mo1, mo2, mo3, mo4, mo5, mo6, mo7 As String

        For ban = 1 To 10
            mo1 = "" : mo2 = "" : mo3 = "" : mo4 = "" : mo5 = "" : mo6 = "" : mo7 = ""
            ' Retries until kink1+kink2 is not a perfect square (e.g. 2+7=9), so √kink3 stays a
            ' radical. It also retries until kink1 ≠ kink2, so kink1*kink2 has no square factor
            ' and the answer needs no simplifying.
            Do
                Select Case rnd.Next(0, 7)
                    Case 0
                        kink1 = 1
                    Case 1
                        kink1 = 2
                    Case 2
                        kink1 = 3
                    Case 3
                        kink1 = 5
                    Case 4
                        kink1 = 7
                    Case 5
                        kink1 = 11
                    Case 6
                        kink1 = 13
                End Select
                Select Case rnd.Next(0, 7)
                    Case 0
                        kink2 = 1
                    Case 1
                        kink2 = 2
                    Case 2
                        kink2 = 3
                    Case 3
                        kink2 = 5
                    Case 4
                        kink2 = 7
                    Case 5
                        kink2 = 11
                    Case 6
                        kink2 = 13
                End Select
                kink3 = kink1 + kink2
                gcm = 1
                ' The bound 26 covers kink3 up to 13+11=24.
                For i = 1 To 26
                    If kink3 Mod (i * i) = 0 Then
                        gcm = i
                    End If
                Next
                ' kink1=3, kink2=5 gives 8, with gcm=2 and d=2. kink1=2, kink2=7 gives 9, with
                ' gcm=3 and d=1, so it is redrawn.
                d = kink3 / gcm / gcm
            Loop Until (d <> 1 And kink1 <> kink2)

            '1-⊿2/9=⊿1/9=1/3
            '1-#⊿2/9#=17/9
            If kink1 = 1 Then
                ' Assigning the Integer 1 stores "1", so √1 is written as a plain 1.
                mo1 = 1
            Else
                mo1 = "&" & kink1.ToString & "&"
            End If
            If kink2 = 1 Then
                mo2 = 1
            Else
                mo2 = "&" & kink2.ToString & "&"
            End If
            If kink3 = 1 Then
                mo3 = 1
            Else
                ' If kink3 has no square factor it is printed as √kink3. Otherwise it is printed
                ' as gcm√d, so 12 appears as 2√3.
                If gcm = 1 Then
                    mo3 = "&" & kink3.ToString & "&"
                Else
                    mo3 = gcm.ToString & "&" & d.ToString & "&"
                End If
            End If

            ' Every order gives the same product, ((√kink1+√kink2)+√kink3)((√kink1+√kink2)−√kink3)
            ' = 2√(kink1·kink2). Example kink1=3, kink2=5: kink3=8 is shown as 2√2 and the answer
            ' is 2√15.
            Select Case rnd.Next(0, 5)
                Case 0
                    mo7 = "(" & mo1 & "+" & mo2 & "+" & mo3 & ")(" & mo1 & "+" & mo2 & "-" & mo3 & ")"
                Case 1
                    mo7 = "(" & mo1 & "+" & mo2 & "+" & mo3 & ")(" & mo2 & "+" & mo1 & "-" & mo3 & ")"
                Case 2
                    mo7 = "(" & mo3 & "+" & mo2 & "+" & mo1 & ")(" & mo1 & "-" & mo3 & "+" & mo2 & ")"
                Case 3
                    mo7 = "(" & mo3 & "+" & mo1 & "+" & mo2 & ")(" & mo1 & "+" & mo2 & "-" & mo3 & ")"
                Case 4
                    mo7 = "(" & mo3 & "+" & mo2 & "+" & mo1 & ")(" & mo1 & "-" & mo3 & "+" & mo2 & ")"
            End Select
            ' The first step regroups the question as
            ' {(√kink1+√kink2)+√kink3}{(√kink1+√kink2)−√kink3}, with braces as the outer brackets.
            stkota(ban) = "{(" & mo1 & "+" & mo2 & ")+" & mo3 & "}{(" & mo1 & "+" & mo2 & ")-" & mo3 & "}"
            ' The step reads (√kink1+√kink2) squared minus kink3; the kink1+kink2 from the square
            ' cancels against kink3.
            stkota(ban + 10) = "(" & mo1 & "+" & mo2 & ")^-" & kink3.ToString
            ' For kink1=1 and kink2=2, √1 prints as 1, kink3=3, and the answer is 2√2.
            mo6 = "2&" & (kink1 * kink2).ToString & "&"
            stkota(ban + 20) = mo6
            ' This method fills all three step slots and has no check that collapses them into
            ' one.
            monst(ban) = mo7
            mkota(ban) = mo6

        Next

        Gyou2(0, 0, monst(0), 15)
        For ban = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban) & "=" & mkota(ban), 30)
            Else
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Makes ten products in which √kink1 has been multiplied into the first bracket of Mon9's
    ''' pattern, with kink2 fixed at 1. The answer is the integer 2·kink1.
    ''' </summary>
    Public Sub Mon10()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim d, kink1, kink2, kink3, gcm As Integer
        Dim mo1, mo2, mo3, mo4, mo5, mo6, mo7 As String

        For ban = 1 To 10
            mo1 = "" : mo2 = "" : mo3 = "" : mo4 = "" : mo5 = "" : mo6 = "" : mo7 = ""
            ' kink2 is fixed at 1, so the loop only rejects kink1 = 3 and 8, whose sums 4 and 9
            ' are squares.
            Do
                Select Case rnd.Next(0, 10)
                    Case 0
                        kink1 = 2
                    Case 1
                        kink1 = 3
                    Case 2
                        kink1 = 5
                    Case 3
                        kink1 = 6
                    Case 4
                        kink1 = 7
                    Case 5
                        kink1 = 8
                    Case 6
                        kink1 = 10
                    Case 7
                        kink1 = 11
                    Case 8
                        kink1 = 12
                    Case 9
                        kink1 = 13
                End Select
                kink2 = 1
                kink3 = kink1 + kink2 '3+1=4 12+1=13
                gcm = 1
                For i = 1 To 26
                    If kink3 Mod (i * i) = 0 Then
                        gcm = i
                    End If
                Next
                d = kink3 / gcm / gcm
            Loop Until (d <> 1)


            ' kink1 is at least 2, so mo1 becomes √kink1. kink2 is fixed at 1, so mo2 becomes the
            ' plain "1".
            If kink1 = 1 Then
                mo1 = 1
            Else
                mo1 = "&" & kink1.ToString & "&"
            End If
            If kink2 = 1 Then
                mo2 = 1
            Else
                mo2 = "&" & kink2.ToString & "&"
            End If
            If kink3 = 1 Then
                mo3 = 1
            Else
                ' kink1=11 gives kink3=12, which is printed as 2√3.
                If gcm = 1 Then
                    mo3 = "&" & kink3.ToString & "&"
                Else
                    mo3 = gcm.ToString & "&" & d.ToString & "&"
                End If
            End If
            ' mo4, mo5 and mo6 are the three terms of the first bracket: √kink1, kink1 and
            ' √(kink1·kink3). The last is not simplified, so kink1=7 prints √56.
            mo4 = "&" & kink1.ToString & "&"
            mo5 = kink1.ToString
            mo6 = "&" & (kink3 * kink1).ToString & "&"

            ' The first bracket equals √kink1 times (1 + √kink1 + √kink3), so the product is
            ' √kink1 · 2√kink1 = 2·kink1. Example kink1=2: (2+√2+√6)(1+√2−√3) = 4.
            Select Case rnd.Next(0, 5)
                Case 0
                    mo7 = "(" & mo5 & "+" & mo4 & "+" & mo6 & ")(" & mo1 & "+" & mo2 & "-" & mo3 & ")"
                Case 1
                    mo7 = "(" & mo5 & "+" & mo4 & "+" & mo6 & ")(" & mo2 & "+" & mo1 & "-" & mo3 & ")"
                Case 2
                    mo7 = "(" & mo6 & "+" & mo4 & "+" & mo5 & ")(" & mo1 & "-" & mo3 & "+" & mo2 & ")"
                Case 3
                    mo7 = "(" & mo6 & "+" & mo5 & "+" & mo4 & ")(" & mo1 & "+" & mo2 & "-" & mo3 & ")"
                Case 4
                    mo7 = "(" & mo6 & "+" & mo4 & "+" & mo5 & ")(" & mo1 & "-" & mo3 & "+" & mo2 & ")"
            End Select


            ' mo6 is reused for the answer only after mo7 has been built from its radical form;
            ' moving this line above the Select would change the question.
            mo6 = (2 * kink1).ToString
            monst(ban) = mo7
            mkota(ban) = mo6

            ' The steps keep √kink1 in front of the grouped conjugate product, then show it in
            ' front of the squared-minus form, and end on the answer.
            stkota(ban) = "&" & kink1.ToString & "&{(" & mo1 & "+" & mo2 & ")+" & mo3 & "}{(" & mo1 & "+" & mo2 & ")-" & mo3 & "}"
            stkota(ban + 10) = "&" & kink1.ToString & "&{(" & mo1 & "+" & mo2 & ")^-" & kink3.ToString & "}"
            stkota(ban + 20) = mo6

        Next

        Gyou2(0, 0, monst(0), 15)
        For ban = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban) & "=" & mkota(ban), 30)
            Else
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Makes ten expressions of the form (√c+a)(√c+b) − (√c+d)² with integer offsets a, b and d. It
    ''' computes the simplified result and one expanded intermediate step.
    ''' </summary>
    Public Sub Mon11()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        ' c is the radicand, and x and y are the answer's radical and integer parts. h1 to h4 hold
        ' signed text pieces that are used first for the question and then rebuilt for the
        ' expanded step.
        Dim a, b, c, x, y, d As Integer
        Dim h1, h2, h3, h4 As String
        h1 = ""
        h2 = ""
        h3 = ""
        h4 = ""
        Dim mo1, mo2 As String

        For ban = 1 To 10
            mo1 = "" : mo2 = ""
            ' All ten radicands are square-free, so √c never needs simplifying in the question,
            ' the step or the answer.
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
            ' a, b and d lie in -10..10 without 0 and differ from each other.
            Do
                ' Next(1, 11) gives 1 to 10, and the sign is flipped half the time.
                a = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                d = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then d = -1 * d
            Loop Until (a <> b And d <> a And d <> b)
            ' Positive offsets get an explicit "+" and negative ones carry their own minus, so a
            ' term reads like √c+3 or √c-4 after the radical.
            Select Case a
                Case Is < 0
                    h1 = a.ToString
                Case 0
                    h1 = ""
                Case Is > 0
                    h1 = "+" & a.ToString
            End Select
            Select Case b
                Case Is < 0
                    h2 = b.ToString
                Case 0
                    h2 = ""
                Case Is > 0
                    h2 = "+" & b.ToString
            End Select
            Select Case d
                Case Is < 0
                    h4 = d.ToString
                Case 0
                    h4 = ""
                Case Is > 0
                    h4 = "+" & d.ToString
            End Select
            ' h3 is the radical √c shared by all three brackets.
            h3 = "&" & c.ToString & "&"
            'x^2+y^2=(x+y)2-2xy
            '(8r+9√5)(8r-9√5)-(10√5)^2

            '(8r-9√5)(8r+9√5)=64r*2-81*5=64x-405
            'x^2+y^2=(x+y)^2-2xy
            'c=a*b-d*d
            'x+y=a+b-2d
            mo1 = "(" & h3 & h1 & ")(" & h3 & h2 & ")-(" & h3 & h4 & ")^"
            ' (√c+a)(√c+b) − (√c+d)² = (ab − d²) + (a+b−2d)√c, so y is the integer part and x the
            ' coefficient of √c. Example c=5, a=2, b=3, d=1: y=5, x=3, answer 5+3√5.
            y = a * b - d * d
            ' With y = 0 no integer is written, so the radical term alone starts the answer.
            If y = 0 Then
                mo2 = ""
            Else
                mo2 = y.ToString
            End If
            x = a + b - 2 * d
            ' With y = 0 the answer is only the radical term, or "0" when x is also 0. Otherwise x
            ' = 0 leaves just y.
            If y = 0 Then
                Select Case x
                    Case Is < -1
                        mo2 = x.ToString & "&" & c.ToString & "&"
                    Case -1
                        mo2 = "-&" & c.ToString & "&"
                    Case 0
                        mo2 = "0"
                    Case 1
                        mo2 = "&" & c.ToString & "&"
                    Case Is > 1
                        mo2 = x.ToString & "&" & c.ToString & "&"
                End Select
            Else
                ' After a non-zero integer part, the radical term needs its own sign. For example,
                ' y=5, x=-2, c=3 gives 5-2√3, and x=0 leaves only the integer.
                Select Case x
                    Case Is < -1
                        mo2 += x.ToString & "&" & c.ToString & "&"
                    Case -1
                        mo2 += "-&" & c.ToString & "&"
                    Case 0
                        mo2 += ""
                    Case 1
                        mo2 += "+&" & c.ToString & "&"
                    Case Is > 1
                        mo2 += "+" & x.ToString & "&" & c.ToString & "&"
                End Select
            End If
            ' The question is stored in monst before h1, h2 and h4 are reused below, so the
            ' rebuilding does not change it.
            monst(ban) = mo1
            mkota(ban) = mo2

            ' h1 now becomes (a+b)√c, the cross term in (√c+a)(√c+b) = c + (a+b)√c + ab. For
            ' example, a+b = -1 prints as -√c.
            Select Case a + b
                Case Is < -1
                    h1 = (a + b).ToString & "&" & c.ToString & "&"
                Case -1
                    h1 = "-&" & c.ToString & "&"
                Case 0
                    h1 = ""
                Case 1
                    h1 = "+&" & c.ToString & "&"
                Case Is > 1
                    h1 = "+" & (a + b).ToString & "&" & c.ToString & "&"
            End Select
            ' ab is printed with an explicit sign because it follows the radical term. a and b are
            ' both non-zero, so ab is never 0.
            If a * b < 0 Then
                h2 = (a * b).ToString
            Else
                h2 = "+" & (a * b).ToString
            End If
            ' h4 becomes 2d√c, the middle term of (√c+d)². For example, d=-3 and c=2 give -6√2.
            Select Case 2 * d
                Case Is < -1
                    h4 = (2 * d).ToString & "&" & c.ToString & "&"
                Case -1
                    h4 = "-&" & c.ToString & "&"
                Case 0
                    h4 = ""
                Case 1
                    h4 = "+&" & c.ToString & "&"
                Case Is > 1
                    h4 = "+" & (2 * d).ToString & "&" & c.ToString & "&"
            End Select
            ' Step showing the expanded form c + (a+b)√c + ab − (c + 2d√c + d²) before like terms
            ' are collected.
            stkota(ban) = c.ToString & h1 & h2 & "-(" & c.ToString & h4 & "+" & (d * d).ToString & ")"
            ' The second step holds the final answer, the same text as mkota.
            stkota(ban + 10) = mo2
            If stkota(ban) = mo1 Then
                stkota(ban) = mo2
                stkota(ban + 10) = ""
                stkota(ban + 20) = ""
            End If
        Next

        Gyou2(0, 0, monst(0), 15)
        For ban = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban) & "=" & mkota(ban), 30)
            Else
                Gyou2(0, 55 * (ban - 1) + 55, "(" & ban.ToString & ") " & monst(ban), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

End Class
