' Generates and draws worksheets of ten random algebra problems each. Mon1 to Mon3 build quadratic
' expressions that split into two linear factors: differences of squares and trinomials in a
' bracketed block. mon4 builds perfect-square trinomials with fractional coefficients, and Mon5 to
' Mon7 build common-factor and general trinomial factoring problems. Every generator calls syoki,
' sets miti(1) to 2, blanks a 600×610 area of g and writes its heading into monst(0). For each k
' from 1 to 10 it formats random integers into the problem monst(k), the answer mkota(k) and
' working text in stkota(k), stkota(k+10) and stkota(k+20), then draws all rows through Gyou2 and
' assigns img to PictureBox1.Image.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets state that every generator shares. Button12 stays hidden unless RadioButton6 is
    ''' checked, and all stkota slots from 1 to 100 are emptied, so text from an earlier worksheet
    ''' cannot linger in slots that a generator leaves untouched.
    ''' </summary>
    Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked Then
            Button12.Show()
        End If
        For ib = 1 To 100
            stkota(ib) = ""
        Next
    End Sub
    ''' <summary>
    ''' Builds problems of the form (v+c)^2 − a^2, where v is x, y or a, and c and a are nonzero
    ''' integers from −9 to 9. The answer is (v+c+a)(v+c−a). Example: v=x, cc=3, aa=4 gives problem
    ''' "(x+3)^-16", step "{(x+3)+4}{(x+3)-4}" and answer "(x+7)(x-1)".
    ''' </summary>
    Sub Mon1()
        Dim aa, bb, cc, dd, hh, kaizyo As Integer, zk, xk, xmk, xk1, xk2, ymk, mk, jk, ay, bx, ab, ba, axk, aymk, bxk, bymk As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"

        For k = 1 To 10
            ab = ""
            ba = ""
            axk = ""
            aymk = ""
            bxk = ""
            bymk = ""
            xk = ""
            xmk = ""
            ymk = ""
            mk = ""
            jk = ""


            ' rnd.Next(0, 3) returns 0, 1 or 2, so each of the three letters can be chosen.
            Select Case rnd.Next(0, 3)
                Case 0
                    xmk = "x"
                Case 1
                    xmk = "y"
                Case 2
                    xmk = "a"
            End Select

            ' rnd.Next(1, 10) yields 1 to 9, and it is negated whenever rnd.Next(0, 2) returns 0,
            ' so cc is never zero.
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cc = -1 * cc
            End If

            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                aa = -1 * aa
            End If

            ' bb is always the negation of aa. The linear coefficient aa+bb below is therefore
            ' always zero and the constant aa*bb is always −aa², which is what makes the
            ' expression a difference of squares.
            bb = -1 * aa

            ' Signed-term formatting used throughout the file: a negative value already carries
            ' its minus sign from ToString, a positive value gets an explicit plus, and zero is
            ' omitted.
            Select Case cc
                Case Is < 0
                    xk = cc.ToString
                Case 0
                    xk = ""
                Case Is > 0
                    xk = "+" + cc.ToString
            End Select
            ymk = "(" + xmk + xk + ")"

            ' dd is always 0 here, so jk stays empty. The ±1 cases would print a bare sign instead
            ' of a digit 1.
            dd = aa + bb
            Select Case dd
                Case Is < -1
                    jk = dd.ToString + ymk
                Case -1
                    jk = "-" + ymk
                Case 0
                    jk = ""
                Case 1
                    jk = "+" + ymk
                Case Is > 1
                    jk = "+" + dd.ToString + ymk
            End Select

            hh = aa * bb
            Select Case hh
                Case Is < 0
                    mk = hh.ToString
                Case 0
                    mk = ""
                Case Is > 0
                    mk = "+" + hh.ToString
            End Select

            ' The "^" after the bracket is written literally into the text. With jk empty, the
            ' problem is the bracket, "^", then the negative constant.
            monst(k) = ymk + "^" + jk + mk

            ' ab and ba are the factors v+(c+a) and v+(c−a). When a sum is zero, the factor
            ' collapses to the bare letter without brackets.
            Select Case aa + cc
                Case Is < 0

                    ab = "(" + xmk + (aa + cc).ToString + ")"
                Case 0
                    ab = xmk
                Case Is > 0

                    ab = "(" + xmk + "+" + (aa + cc).ToString + ")"
            End Select


            Select Case bb + cc
                Case Is < 0

                    ba = "(" + xmk + (bb + cc).ToString + ")"
                Case 0
                    ba = xmk
                Case Is > 0

                    ba = "(" + xmk + "+" + (bb + cc).ToString + ")"
            End Select


            ' The shorter factor is placed first, so a bare-letter factor leads, as in "x(x+6)".
            ' When both lengths are equal, the (c+a) factor stays first.
            If ab.Length < ba.Length Then
                mkota(k) = ab + ba
            ElseIf ba.Length < ab.Length Then
                mkota(k) = ba + ab
            Else
                mkota(k) = ab + ba
            End If


            ' axk and bxk are +a and −a in signed form, for the step that treats (v+c) as one
            ' block.
            Select Case aa
                Case Is < 0
                    axk = aa.ToString
                Case 0
                    axk = ""
                Case Is > 0
                    axk = "+" + aa.ToString
            End Select
            Select Case bb
                Case Is < 0
                    bxk = bb.ToString
                Case 0
                    bxk = ""
                Case Is > 0

                    bxk = "+" + bb.ToString
            End Select
            ' Slot layout: stkota(k) holds the grouped step, stkota(k+10) the answer, and
            ' stkota(k+20) is cleared.
            stkota(k) = "{" + ymk + axk + "}{" + ymk + bxk + "}"
            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""
        Next
        ' The heading is drawn at size 15. The rows are numbered (1) to (10), and the second
        ' argument steps by 55 per row, from 55 for (1) to 550 for (10).
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            ' With RadioButton5 checked, "=" and the answer are appended to each row, producing an
            ' answer sheet; otherwise only the problem is drawn.
            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds differences of two squared binomials, (u+c)^2 − (bv+a)^2, with u and v taken as the
    ''' pairs x/y, a/b or a/x. Here c and a are nonzero in −9 to 9 and b runs from 1 to 9, and the
    ''' answer is (u+bv+c+a)(u−bv+c−a). Example: x/y, cc=2, aa=−3, bb=4 gives "(x+2)^-(4y-3)^" and
    ''' answer "(x+4y-1)(x-4y+5)".
    ''' </summary>
    Sub Mon2()
        Dim aa, bb, cc, dd As Integer, zk, xk, xmk, mbk, ak, xyk, aymk, bymk As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"

        For k = 1 To 10
            zk = ""
            xyk = ""
            ak = ""
            xmk = ""
            aymk = ""
            bymk = ""
            xk = ""
            mbk = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    aymk = "x"
                    bymk = "y"
                Case 1
                    aymk = "a"
                    bymk = "b"
                Case 2
                    aymk = "a"
                    bymk = "x"
            End Select
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cc = -1 * cc
            End If
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                aa = -1 * aa
            End If
            bb = rnd.Next(1, 10)

            Select Case cc
                Case Is < 0

                    xk = (cc).ToString
                Case 0
                    xk = ""
                Case Is > 0

                    xk = "+" + (cc).ToString
            End Select

            ' xyk ends in "^-", so appending ak yields the first square minus the second square.
            xyk = "(" + aymk + xk + ")^-"

            ' bb is at least 1, so only these two cases occur. A coefficient of 1 is left out, so
            ' the term reads y rather than 1y.
            Select Case bb
                Case 1
                    mbk = ""
                Case Is > 1
                    mbk = bb.ToString
            End Select
            Select Case aa
                Case Is < 0

                    zk = (aa).ToString
                Case 0
                    zk = ""
                Case Is > 0

                    zk = "+" + (aa).ToString
            End Select
            ak = "(" + mbk + bymk + zk + ")^"
            ' The step shows the sum of the two bracketed bases times their difference, before the
            ' signs are distributed in mkota.
            stkota(k) = "{(" + aymk + xk + ")+(" + mbk + bymk + zk + ")}" + "{(" + aymk + xk + ")-(" + mbk + bymk + zk + ")}"
            monst(k) = xyk + ak

            ' First factor: the constants c and a add because the second base is added. A zero sum
            ' leaves no constant.
            dd = cc + aa
            Select Case dd
                Case Is < 0
                    xmk = (dd).ToString
                Case 0
                    xmk = ""
                Case Is > 0
                    xmk = "+" + (dd).ToString
            End Select

            mkota(k) = "(" + aymk + "+" + mbk + bymk + xmk + ")"

            ' Second factor: subtracting the second base flips the sign of its constant, giving
            ' c−a, and its letter term is written with a minus.
            dd = cc - aa
            Select Case dd
                Case Is < 0
                    xmk = (dd).ToString
                Case 0
                    xmk = ""
                Case Is > 0
                    xmk = "+" + (dd).ToString
            End Select

            mkota(k) = mkota(k) + "(" + aymk + "-" + mbk + bymk + xmk + ")"
            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next


        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds trinomials in a block X=(u+cv): X^2 + (a+b)·X·v + ab·v^2, which factor as
    ''' (u+(a+c)v)(u+(b+c)v), with a, b and c nonzero in −9 to 9. Example: x/y, cc=2, aa=3, bb=−1
    ''' gives "(x+2y)^+2(x+2y)y-3y^" and answer "(x+y)(x+5y)".
    ''' </summary>
    Sub Mon3()
        Dim aa, bb, cc, dd, hh As Integer, xkan, zk, xk, xmk, xymk, xaymk, xbymk, ymk, yk, ay, bx, by, yxk, baxymk, bbxymk, axkan As String
        Dim mm, nn, bxymk, kn, KN2 As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"

        For k = 1 To 10
            xkan = ""
            zk = ""
            xk = ""
            xmk = ""
            ymk = ""
            xymk = ""
            xaymk = ""
            xbymk = ""
            yk = ""
            baxymk = ""
            bbxymk = ""
            axkan = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    xmk = "x"
                    yk = "y"

                Case 1
                    xmk = "a"
                    yk = "b"

                Case 2
                    xmk = "a"
                    yk = "x"
            End Select
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cc = -1 * cc
            End If
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                aa = -1 * aa
            End If
            bb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bb = -1 * bb
            End If

            ' A coefficient of exactly ±1 prints as a sign with the bare letter, so the block
            ' reads (x-y) rather than (x-1y).
            Select Case cc
                Case Is < -1
                    ymk = (cc).ToString + yk
                Case -1
                    ymk = "-" + yk
                Case 0
                    ymk = ""
                Case 1
                    ymk = "+" + yk
                Case Is > 1
                    ymk = "+" + cc.ToString + yk
            End Select
            xymk = "(" + xmk + ymk + ")"
            dd = bb + aa
            ' Middle term (a+b)·X·v. It disappears when b equals −a.
            Select Case dd
                Case Is < -1
                    xaymk = (dd).ToString + xymk + yk
                Case -1
                    xaymk = "-" + xymk + yk
                Case 0
                    xaymk = ""
                Case 1
                    xaymk = "+" + xymk + yk
                Case Is > 1
                    xaymk = "+" + dd.ToString + xymk + yk
            End Select

            hh = bb * aa
            ' Last term ab·v^2. The final Case Is > 0 is reached only for values above 1, because
            ' 1 is matched first.
            Select Case hh
                Case Is < -1
                    bxymk = (hh).ToString + yk + "^"
                Case -1
                    bxymk = "-" + yk + "^"
                Case 0
                    bxymk = ""
                Case 1
                    bxymk = "+" + yk + "^"
                Case Is > 0
                    bxymk = "+" + hh.ToString + yk + "^"
            End Select
            monst(k) = xymk + "^" + xaymk + bxymk


            ' Each factor u+(a+c)v falls back to the bare letter when its coefficient is zero, as
            ' in Mon1.
            Select Case aa + cc
                Case Is < -1
                    baxymk = "(" + xmk + (aa + cc).ToString + yk + ")"
                Case -1
                    baxymk = "(" + xmk + "-" + yk + ")"
                Case 0
                    baxymk = xmk

                Case 1
                    baxymk = "(" + xmk + "+" + yk + ")"
                Case Is > 1
                    baxymk = "(" + xmk + "+" + (aa + cc).ToString + yk + ")"
            End Select


            Select Case bb + cc
                Case Is < -1
                    bbxymk = "(" + xmk + (bb + cc).ToString + yk + ")"
                Case -1
                    bbxymk = "(" + xmk + "-" + yk + ")"
                Case 0
                    bbxymk = xmk
                Case 1
                    bbxymk = "(" + xmk + "+" + yk + ")"
                Case Is > 1
                    bbxymk = "(" + xmk + "+" + (bb + cc).ToString + yk + ")"

            End Select
            If baxymk.Length < bbxymk.Length Then
                mkota(k) = baxymk + bbxymk
            ElseIf bbxymk.Length < baxymk.Length Then
                mkota(k) = bbxymk + baxymk
            Else
                mkota(k) = baxymk + bbxymk
            End If
            ' When a equals b, the two factors coincide, so the answer becomes the single factor
            ' followed by "^".
            If bb = aa Then
                mkota(k) = baxymk + "^"
            End If


            ' kn and KN2 are b and a as signed coefficients of v for the step. Neither is ever
            ' zero, so the empty Case 0 branches are not reached and every iteration assigns both.
            Select Case bb
                Case Is < -1
                    kn = (bb).ToString
                Case -1
                    kn = "-"
                Case 0

                Case 1
                    kn = "+"
                Case Is > 1
                    kn = "+" + (bb).ToString
            End Select
            Select Case aa
                Case Is < -1
                    KN2 = (aa).ToString
                Case -1
                    KN2 = "-"
                Case 0
                Case 1
                    KN2 = "+"
                Case Is > 1
                    KN2 = "+" + (aa).ToString
            End Select
            stkota(k) = "{" + xymk + KN2 + yk + "}" + "{" + xymk + kn + yk + "}"

            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds perfect-square trinomials (p·u + q)^2 with p = aa/ff and q = bb/hh, written as
    ''' #numerator/denominator# in the strings. Example: aa=2, ff=3, bb=−1, hh=2 gives
    ''' "#4/9#x^-#2/3#x+#1/4#", the square of 2/3 x − 1/2.
    ''' </summary>
    Sub mon4()
        Dim aa, bb, cc, dd, ee, ff, gg, hh, ii As Integer, xk, zk, xk1, x1k, xkk, p, r, kk As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"

        For k = 1 To 10
            xk = ""
            zk = ""
            xk1 = ""
            x1k = ""
            xkk = ""
            p = ""
            r = ""
            kk = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    xk = "x"
                Case 1
                    xk = "y"
                Case 2
                    xk = "a"
            End Select
            ' Draws p in lowest terms. ee ends as the largest i up to 20 that divides both values,
            ' which is their gcd since both are at most 10. The loop repeats until the reduced
            ' denominator is not 1, so p is never a whole number.
            Do
                aa = rnd.Next(1, 11)
                ff = rnd.Next(1, 11)
                cc = aa
                dd = ff
                ee = 1
                For i = 1 To 20
                    If cc Mod i = 0 And dd Mod i = 0 Then
                        ee = i
                    End If
                Next
                ' ee divides both values exactly, so the Double quotient converts back to Integer
                ' without rounding.
                aa = cc / ee
                ff = dd / ee
            Loop Until ff <> 1
            xk1 = "#" + aa.ToString + "/" + ff.ToString + "#" + xk

            ' q is reduced the same way and may be negative. VB's Mod keeps the dividend's sign,
            ' so a negative bb still gives 0 for its divisors. The condition |aa·hh| ≠ |bb·ff|
            ' makes |p| and |q| differ.
            Do
                bb = rnd.Next(1, 11)
                hh = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    bb = -1 * bb
                End If
                cc = bb
                dd = hh
                ee = 1
                For i = 1 To 20
                    If cc Mod i = 0 And dd Mod i = 0 Then
                        ee = i
                    End If
                Next
                bb = cc / ee
                hh = dd / ee

            Loop Until hh <> 1 And Math.Abs(aa * hh) <> Math.Abs(bb * ff)
            x1k = "#" + Math.Abs(bb).ToString + "/" + hh.ToString + "#"
            If bb < 0 Then
                kk = "-"
            Else
                kk = "+"
            End If
            ' Middle coefficient 2pq = 2·aa·bb/(ff·hh), reduced by a divisor search up to 100.
            ' That range covers every possible gcd because ff·hh is at most 100. With aa=2, bb=−1,
            ' ff=3, hh=2, −4/6 becomes −2/3.
            cc = 2 * (aa * bb)
            dd = ff * hh
            ee = 1
            For i = 1 To 100
                If cc Mod i = 0 And dd Mod i = 0 Then
                    ee = i
                End If
            Next
            cc = cc / ee
            dd = dd / ee
            ' A denominator of 1 means an integer coefficient, formatted like other signed terms.
            ' Otherwise the sign is placed outside the #…# fraction.
            If dd = 1 Then


                Select Case cc
                    Case Is < -1
                        zk = cc.ToString + xk
                    Case -1
                        zk = "-" + xk
                    Case 0
                        zk = ""

                    Case 1
                        zk = "+" + xk
                    Case Is > 1
                        zk = "+" + cc.ToString + xk

                End Select
            Else
                ' cc is never zero here because aa and bb are nonzero; this branch only guards
                ' that case.
                If cc = 0 Then
                    zk = ""
                ElseIf cc < 0 Then
                    zk = "-#" + Math.Abs(cc).ToString + "/" + dd.ToString + "#" + xk
                Else
                    zk = "+#" + Math.Abs(cc).ToString + "/" + dd.ToString + "#" + xk
                End If
            End If

            ' The squared numerators and denominators are already in lowest terms, because their
            ' bases were coprime.
            monst(k) = "#" + Math.Abs(aa * aa).ToString + "/" + (ff * ff).ToString + "#" + xk + "^" + zk + "+#" + Math.Abs(bb * bb).ToString + "/" + (hh * hh).ToString + "#"

            p = "#" + aa.ToString + "/" + ff.ToString + "#" + xk
            If bb < 0 Then
                r = "-#" + Math.Abs(bb).ToString + "/" + hh.ToString + "#"
            Else
                r = "+#" + Math.Abs(bb).ToString + "/" + hh.ToString + "#"
            End If

            ' The answer wraps p+q in the same Í…ÌÒ characters that stkota(k) places around its
            ' first and last terms.
            mkota(k) = "Í" + p + r + "ÌÒ"
            ' The step follows the expansion pattern: p·u in that wrapping, then q's sign, 2 × |q|
            ' × p·u, then + q in the wrapping.
            stkota(k) = "Í" + xk1 + "ÌÒ" + kk + "2" + "×" + x1k + "×" + xk1 + "+Í" + x1k + "ÌÒ"
            stkota(k + 10) = mkota(k)
            stkota(k + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds common-factor problems u(v+a) + b(v+a), or the same with the letters' roles swapped,
    ''' whose answer is (u+b)(v+a); a and b are nonzero in −10 to 10. Example: x/y, aa=−2, bb=3 in
    ''' the first branch gives "x(y-2)+3(y-2)" and "(x+3)(y-2)".
    ''' </summary>
    Sub Mon5()
        Dim aa, bb, cc, dd, ee, ff, gg, hh As Integer, xk, zk, xk1, x1k, xkk, p, r, kk As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"

        For k = 1 To 10
            xk = ""
            zk = ""
            xk1 = ""
            x1k = ""
            xkk = ""
            p = ""
            r = ""
            kk = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    xk = "x"
                    x1k = "y"
                Case 1
                    xk = "a"
                    x1k = "b"
                Case 2
                    xk = "a"
                    x1k = "x"
            End Select

            aa = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                aa = -1 * aa
            End If

            bb = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                bb = -1 * bb
            End If


            Select Case aa
                Case Is < 0
                    xk1 = aa.ToString
                Case 0
                    xk1 = ""
                Case Is > 0
                    xk1 = "+" + aa.ToString
            End Select
            ' p is b used as a coefficient, so ±1 prints as a bare sign. That suits the problem
            ' text but not a factor, so zk is rebuilt with an explicit 1 when bb is ±1.
            Select Case bb
                Case Is < -1
                    p = bb.ToString
                Case -1
                    p = "-"
                Case 0
                    p = ""
                Case 1
                    p = "+"
                Case Is > 1
                    p = "+" + bb.ToString
            End Select
            ' A coin flip chooses which letter multiplies the shared bracket; the other letter
            ' carries the constant a.
            If rnd.Next(0, 2) < 1 Then
                kk = xk + "(" + x1k + xk1 + ")" + p + "(" + x1k + xk1 + ")"
                zk = "(" + xk + p + ")(" + x1k + xk1 + ")"

                If bb = -1 Then zk = "(" + xk + "-1)(" + x1k + xk1 + ")"
                If bb = 1 Then zk = "(" + xk + "+1)(" + x1k + xk1 + ")"
            Else
                kk = x1k + "(" + xk + xk1 + ")" + p + "(" + xk + xk1 + ")"
                zk = "(" + xk + xk1 + ")(" + x1k + p + ")"

                If bb = -1 Then zk = "(" + xk + xk1 + ")(" + x1k + "-1)"
                If bb = 1 Then zk = "(" + xk + xk1 + ")(" + x1k + "+1)"
            End If

            ' Here the answer goes into stkota(k) and stkota(k+10) is cleared, unlike Mon1 to
            ' mon4.
            monst(k) = kk
            stkota(k) = zk
            mkota(k) = zk
            stkota(k + 10) = ""
            stkota(k + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds four-term expressions u(v+a) + b·v + ab that regroup to u(v+a) + b(v+a) and factor as
    ''' (u+b)(v+a). Example: x/y, aa=4, bb=−1 in the first branch gives "x(y+4)-y-4", step
    ''' "x(y+4)-(y+4)" and answer "(x-1)(y+4)".
    ''' </summary>
    Sub Mon6()
        Dim aa, bb, cc, dd, ee As Integer, xk, zk, xk1, x1k, xkk, p, r As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"

        For k = 1 To 10
            xk = ""
            zk = ""
            xk1 = ""
            x1k = ""
            xkk = ""
            p = ""
            r = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    xk = "x"
                    x1k = "y"
                Case 1
                    xk = "a"
                    x1k = "b"
                Case 2
                    xk = "a"
                    x1k = "x"
            End Select

            aa = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then aa = -1 * aa
            bb = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then bb = -1 * bb

            Select Case aa
                Case Is < 0
                    xk1 = aa.ToString
                Case 0
                    xk1 = ""
                Case Is > 0
                    xk1 = "+" + aa.ToString
            End Select
            Select Case bb
                Case Is < -1
                    p = bb.ToString
                Case -1
                    p = "-"
                Case 0
                    p = ""
                Case 1
                    p = "+"
                Case Is > 1
                    p = "+" + bb.ToString
            End Select
            ' cc = ab is the constant that appears once b is distributed over (v+a).
            cc = bb * aa
            Select Case cc
                Case Is < 0
                    r = cc.ToString
                Case 0
                    r = ""
                Case Is > 0
                    r = "+" + cc.ToString
            End Select
            If rnd.Next(0, 2) < 1 Then
                xkk = xk + "(" + x1k + xk1 + ")" + p + x1k + r
                zk = "(" + xk + p + ")(" + x1k + xk1 + ")"
                If bb = -1 Then zk = "(" + xk + "-1)(" + x1k + xk1 + ")"
                If bb = 1 Then zk = "(" + xk + "+1)(" + x1k + xk1 + ")"
                stkota(k) = xk + "(" + x1k + xk1 + ")" + p + "(" + x1k + xk1 + ")"
            Else
                xkk = x1k + "(" + xk + xk1 + ")" + p + xk + r
                zk = "(" + xk + xk1 + ")(" + x1k + p + ")"
                If bb = -1 Then zk = "(" + xk + xk1 + ")(" + x1k + "-1)"
                If bb = 1 Then zk = "(" + xk + xk1 + ")(" + x1k + "+1)"
                stkota(k) = x1k + "(" + xk + xk1 + ")" + p + "(" + xk + xk1 + ")"
            End If

            monst(k) = xkk
            mkota(k) = zk
            ' Slot k holds the regrouped step and slot k+10 the answer.
            stkota(k + 10) = zk
            stkota(k + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds trinomials (AA·u+BB)(cc·u+dd) expanded to AA·cc u^2 + (AA·dd+BB·cc) u + BB·dd, with
    ''' each factor reduced by its gcd, together with the factored answer. Example: AA=2, BB=3,
    ''' cc=1, dd=−4 gives "2x^-5x-12", step "x(2x+3)-4(2x+3)" and answer "(2x+3)(x-4)".
    ''' </summary>
    Sub Mon7()
        Dim AA, BB, cc, dd, ee, ff, GG, hh, ii As Integer, MKAN, M1K, M2K, A1K, A2K, zzk, kk, KK2, jj, XK, XK2 As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"

        For k = 1 To 10
            MKAN = ""
            M1K = ""
            M2K = ""
            A1K = ""
            A2K = ""
            zzk = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    M1K = "x"

                Case 1
                    M1K = "y"
                Case 2
                    M1K = "a"

            End Select

            ' Leading coefficients stay positive (1 to 10) and only the constants may be negative,
            ' so each factor's sign is carried by its constant.
            AA = rnd.Next(1, 11)

            BB = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                BB = -1 * BB
            End If
            ' Divides AA and BB by their gcd, so the factor has no common integer factor; a search
            ' up to 10 suffices since both absolute values are at most 10. For example, 4 and −6
            ' become 2 and −3.
            ff = AA
            hh = BB
            ii = 1
            For i = 1 To 10
                If ff Mod i = 0 And hh Mod i = 0 Then
                    ii = i
                End If
            Next
            AA = ff / ii
            BB = hh / ii

            cc = rnd.Next(1, 11)

            dd = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                dd = -1 * dd
            End If
            ff = cc
            hh = dd
            ii = 1
            For i = 1 To 10
                If ff Mod i = 0 And hh Mod i = 0 Then
                    ii = i
                End If
            Next
            cc = ff / ii
            dd = hh / ii


            ' AA·cc is at least 1, so only these two cases arise, and a coefficient of 1 is
            ' omitted.
            Select Case AA * cc
                Case 1
                    kk = M1K + "^"
                Case Is > 1
                    kk = (AA * cc).ToString + M1K + "^"
            End Select

            ee = AA * dd + BB * cc
            Select Case ee
                Case Is < -1
                    zzk = ee.ToString + M1K
                Case -1
                    zzk = "-" + M1K
                Case 0
                    zzk = ""
                Case 1
                    zzk = "+" + M1K
                Case Is > 1
                    zzk = "+" + ee.ToString + M1K
            End Select
            kk = kk + zzk
            ' The constant BB·dd is never zero, so the Case 0 branch leaves kk unchanged.
            Select Case BB * dd
                Case Is < 0
                    kk = kk + (BB * dd).ToString
                Case 0
                    kk = kk
                Case Is > 0
                    kk = kk + "+" + (BB * dd).ToString
            End Select


            Select Case BB
                Case Is < 0
                    XK = BB.ToString
                Case 0
                    XK = ""
                Case Is > 0
                    XK = "+" + BB.ToString
            End Select

            ' The first factor drops a leading 1. The second factor is appended below using the
            ' same rule for cc.
            XK2 = "(" + AA.ToString + M1K + XK + ")("
            If AA = 1 Then
                XK2 = "(" + M1K + XK + ")("
            End If

            Select Case dd
                Case Is < 0
                    MKAN = dd.ToString
                Case 0
                    MKAN = ""
                Case Is > 0
                    MKAN = "+" + dd.ToString
            End Select

            If cc = 1 Then
                XK2 = XK2 + M1K + MKAN + ")"
            Else
                XK2 = XK2 + cc.ToString + M1K + MKAN + ")"
            End If
            ' Identical factors are written once with "^". The second check handles a leading 1,
            ' which the first check would print as "1x".
            If AA = cc And BB = dd Then
                XK2 = "(" + AA.ToString + M1K + XK + ")^"
            End If
            If AA = cc And BB = dd And AA = 1 Then
                XK2 = "(" + M1K + XK + ")^"
            End If

            monst(k) = kk
            mkota(k) = XK2

            ' MKAN is rebuilt for the step with ±1 shown as a bare sign, since there it multiplies
            ' a bracket. dd is never zero, so no Case 0 arises.
            Select Case dd
                Case Is < -1
                    MKAN = dd.ToString
                Case -1
                    MKAN = "-"
                Case 1
                    MKAN = "+"
                Case Is > 1
                    MKAN = "+" + dd.ToString
            End Select

            Select Case cc
                Case 1
                    A1K = ""
                Case Is > 1
                    A1K = cc.ToString
            End Select
            Select Case AA
                Case 1
                    M2K = ""
                Case Is > 1
                    M2K = (AA).ToString
            End Select
            ' The step is cc·u times the first factor plus dd times the first factor, which splits
            ' the middle term into BB·cc u and AA·dd u.
            stkota(k) = A1K + M1K + "(" + M2K + M1K + XK + ")" + MKAN + "(" + M2K + M1K + XK + ")"
            stkota(k + 10) = XK2
            stkota(k + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked Then

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
End Class
