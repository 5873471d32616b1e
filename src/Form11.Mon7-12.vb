' Generates sheets of ten random polynomial exercises and draws them on the form's picture box.
' The exercise types are a fractional monomial times a trinomial (in either order), a polynomial
' divided by a monomial, and a polynomial divided by a fractional monomial. Each MonN method fills
' shared arrays: monst holds the problem text with the title in slot 0, mkota holds the answers,
' and stkota holds the working line in slots 1–10, the answer again in 11–20 and a blank in 21–30.
' Coefficients are built backwards from the intended product or quotient, so every answer has
' integer coefficients. In the text, "#p/q#" is a fraction and a trailing "^" marks the squared
' variable. Button10 and Button20 then copy the shared arrays into this form's own fields and open
' Form12 or Form13.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copy of miti at indices 0 to 10, taken by Button10 or Button20.
    ''' </summary>
    Public moniti(100) As Integer

    ''' <summary>
    ''' Copy of mkota at indices 0 to 10 (slot 0 plus the ten answers), taken by the button
    ''' handlers.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Copy of monst at indices 0 to 10: the title and the ten problems.
    ''' </summary>
    Public mondai(100) As String
    ''' <summary>
    ''' Copy of every stkota entry, indices 0 to 100, so the working lines, answer copies and blank
    ''' slots all carry over.
    ''' </summary>
    Public monstkota(100) As String
    ''' <summary>
    ''' Builds ten products of a fractional monomial and a trinomial, such as -#2/3#x(3x-6y+9),
    ''' whose answer is -2x^+4xy-6x.
    ''' </summary>
    Sub Mon7()
        syoki()
        miti(1) = 2
        ' Me. is required because the local g declared below shadows the form's g field for the
        ' whole Sub. The cleared 600×610 area covers the title row and the ten 55-pixel problem
        ' rows.
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Heading text ("Compute the following."), drawn at the top by the first Gyou2 call below.
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As Integer
        Dim h As Integer
        Dim j As Integer
        Dim k As Integer
        Dim kk As Integer
        Dim w As Integer
        Dim M1 As String
        Dim M2 As String
        Dim M3 As String
        Dim M4 As String
        Dim M5 As String
        Dim m6 As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s5 As String

        ' Each pass builds problem i. All string pieces are reset first, so a term left unset
        ' cannot carry over from the previous problem.
        For i As Integer = 1 To 10

            M1 = ""
            M2 = ""
            M3 = ""
            M4 = ""
            M5 = ""
            M6 = ""
            s1 = ""
            s2 = ""
            s3 = ""
            s5 = ""
            ' Picks the variable pair, x/y or a/b, with even odds; M3 is the variable inside the
            ' fraction factor and the squared term.
            Select Case rnd.Next(0, 2)
                Case 0
                    M3 = "x"
                    M4 = "y"
                Case 1
                    M3 = "a"
                    M4 = "b"
            End Select
            ' Draws a signed fraction g/h with |g| from 1 to 9 and h from 2 to 10, reduces it, and
            ' redraws if it reduces to a whole number.
            Do
                h = rnd.Next(2, 11)
                g = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    g = -1 * g
                End If
                j = g
                k = h
                kk = 1

                ' kk ends as the largest w up to 10 that divides both parts, which is the gcd
                ' because |g| is at most 9. VB's Mod keeps the dividend's sign, so a negative g
                ' still gives remainder 0. For example, g=-4 and h=6: w=1 and 2 divide both, so
                ' kk=2 and the fraction becomes -2/3.
                For w = 1 To 10
                    If j Mod w = 0 And k Mod w = 0 Then
                        kk = w
                    End If
                Next
                ' The / operator returns a Double, and converting it back to Integer is exact here
                ' because kk divides both values.
                g = j / kk            'ｍ
                h = k / kk            '分母
            Loop While h = 1
            ' Each trinomial coefficient d, e, f is a random a, b, c times the denominator h.
            ' Multiplying by g/h then cancels h, so the answer coefficients g·a, g·b and g·c are
            ' integers.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                d = a * h              '横書き分子分

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                e = b * h
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                f = c * h
            Loop While a = b Or b = c Or a = c
            ' M5 is the fraction factor including the variable. When |g|>1 the variable follows
            ' the fraction, so -2/3 gives "-#2/3#x"; when |g|=1 the variable goes in the
            ' numerator, as in "#x/3#". s5 is the same factor for the working line, wrapped in Í…Ì
            ' when negative, the role that parentheses play for the plain terms.
            Select Case g
                Case Is < -1
                    M5 = "-#" & System.Math.Abs(g).ToString & "/" & h.ToString & "#" & M3 '分子＞１の時
                    s5 = "Í" & M5 & "Ì"
                Case -1
                    M5 = "-#" & M3 & "/" & h.ToString & "#"  '分子＝1の時
                    s5 = "Í" & M5 & "Ì"
                Case 1
                    M5 = "#" & M3 & "/" & h.ToString & "#"  '分子＝1の時
                    s5 = M5
                Case Is > 1
                    M5 = "#" & System.Math.Abs(g).ToString & "/" & h.ToString & "#" & M3 '分子＞１の時
                    s5 = M5
            End Select


            ' M1, M2 and M6 are the trinomial terms as printed in the problem: the first without a
            ' sign when positive, the later ones with an explicit "+". s1, s2 and s3 are the same
            ' terms for the working line, put in parentheses when negative and with no leading
            ' "+".
            Select Case d
                Case Is < -1
                    M1 = d.ToString & M3    '分子＜－1の時
                    s1 = "(" & M1 & ")"
                Case -1
                    M1 = "-" & M3 '分子＝－1の時
                    s1 = "(" & M1 & ")"
                Case 1
                    M1 = M3 '分子＝1の時
                    s1 = M1
                Case Is > 1
                    M1 = d.ToString & M3 '分子＞１の時
                    s1 = M1
            End Select
            Select Case e
                Case Is < -1
                    M2 = e.ToString & M4
                    s2 = "(" & M2 & ")"
                Case -1
                    M2 = "-" & M4
                    s2 = "(" & M2 & ")"
                Case 1
                    M2 = "+" & M4
                    s2 = M4
                Case Is > 1
                    M2 = "+" & e.ToString & M4
                    s2 = e.ToString & M4
            End Select
            Select Case f
                Case Is < 0
                    M6 = f.ToString
                    s3 = "(" & M6 & ")"
                Case 0
                    M6 = ""
                    s3 = ""
                Case Is > 0
                    M6 = "+" & f.ToString
                    s3 = f.ToString
            End Select
            ' With g=-2, h=3, d=3, e=-6, f=9 this gives "-#2/3#x(3x-6y+9)".
            monst(i) = M5 & "(" & M1 & M2 & M6 & ")"


            ' The answer is built term by term: g·a with the squared variable, g·b with both
            ' variables, then g·c with the single variable. A coefficient of ±1 is written as its
            ' sign alone. For g=-2, a=1, b=-2, c=3 the result is "-2x^+4xy-6x".
            Select Case g * a
                Case Is < -1
                    mkota(i) = (g * a).ToString & M3 & "^"             '分子の計算
                Case -1
                    mkota(i) = "-" & M3 & "^" '分子の計算
                Case 1
                    mkota(i) = M3 & "^" '分子の計算
                Case Is > 1
                    mkota(i) = (g * a).ToString & M3 & "^"             '分子の計算
            End Select

            Select Case g * b
                Case Is < -1
                    mkota(i) = mkota(i) & (g * b).ToString & M3 & M4
                Case -1
                    mkota(i) = mkota(i) & "-" & M3 & M4
                Case 1
                    mkota(i) = mkota(i) & "+" & M3 & M4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (g * b).ToString & M3 & M4
            End Select

            Select Case g * c
                Case Is < -1
                    mkota(i) = mkota(i) & (g * c).ToString & M3
                Case -1
                    mkota(i) = mkota(i) & "-" & M3
                Case 0
                    mkota(i) = mkota(i)
                Case 1
                    mkota(i) = mkota(i) & "+" & M3
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (g * c).ToString & M3 '分子＞１の時
            End Select
            '+++++++++++++++++++++++++++++++++++++++++++++++++
            stkota(i) = M5 & "×" & s1 & "+" & s5 & "×" & s2 & "+" & s5 & "×" & s3
            ' The step line set just above joins M5 with each term, using "×" and "+". Slot i+10
            ' gets the answer and slot i+20 is cleared, so stkota slots 1 to 30 are all rewritten
            ' on each run.
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        ' The title goes at y=0 in size 15; problem i goes at y=55·i in size 30, so problem 1 sits
        ' at 55 and problem 10 at 550.
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            ' When RadioButton5 is checked, each row also shows "=" and its answer.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        ' The image is assigned after all eleven rows are drawn.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Produces the same products as Mon7 but writes the trinomial first, as in
    ''' (3x-6y+9)×Í-#2/3#xÌ; the answers are built the same way.
    ''' </summary>
    Sub Mon8()
        syoki()
        miti(1) = 2
        ' Me. is needed here too, because the local g shadows the form's field.
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As Integer
        Dim h As Integer
        Dim j As Integer
        Dim k As Integer
        Dim kk As Integer
        Dim w As Integer
        Dim M1 As String
        Dim M2 As String
        Dim M3 As String
        Dim M4 As String
        Dim M5 As String
        Dim m6 As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s5 As String

        For i As Integer = 1 To 10

            M1 = ""
            M2 = ""
            M3 = ""
            M4 = ""
            M5 = ""
            M6 = ""
            s1 = ""
            s2 = ""
            s3 = ""
            s5 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    M3 = "x"
                    M4 = "y"
                Case 1
                    M3 = "a"
                    M4 = "b"
            End Select
            ' Same reduction as Mon7: a reduced fraction g/h with h of at least 2.
            Do
                h = rnd.Next(2, 11)
                g = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    g = -1 * g
                End If
                j = g
                k = h
                kk = 1

                For w = 1 To 10
                    If j Mod w = 0 And k Mod w = 0 Then
                        kk = w
                    End If
                Next
                g = j / kk            'ｍ
                h = k / kk            '分母
            Loop While h = 1
            ' As in Mon7, d, e and f are multiples of h, so the product has integer coefficients.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                d = a * h              '横書き分子分

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                e = b * h
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                f = c * h
            Loop While a = b Or b = c Or a = c

            Select Case g
                Case Is < -1
                    M5 = "-#" & System.Math.Abs(g).ToString & "/" & h.ToString & "#" & M3 '分子＞１の時
                    s5 = "Í" & M5 & "Ì"
                Case -1
                    M5 = "-#" & M3 & "/" & h.ToString & "#"  '分子＝1の時
                    s5 = "Í" & M5 & "Ì"
                Case 1
                    M5 = "#" & M3 & "/" & h.ToString & "#"  '分子＝1の時
                    s5 = M5
                Case Is > 1
                    M5 = "#" & System.Math.Abs(g).ToString & "/" & h.ToString & "#" & M3 '分子＞１の時
                    s5 = M5
            End Select
            Select Case d
                Case Is < -1
                    M1 = d.ToString & M3    '分子＜－1の時
                    s1 = "(" & M1 & ")"
                Case -1
                    M1 = "-" & M3 '分子＝－1の時
                    s1 = "(" & M1 & ")"
                Case 1
                    M1 = M3 '分子＝1の時
                    s1 = M1
                Case Is > 1
                    M1 = d.ToString & M3 '分子＞１の時
                    s1 = M1
            End Select

            Select Case e
                Case Is < -1
                    M2 = e.ToString & M4
                    s2 = "(" & M2 & ")"
                Case -1
                    M2 = "-" & M4
                    s2 = "(" & M2 & ")"
                Case 1
                    M2 = "+" & M4
                    s2 = M4
                Case Is > 1
                    M2 = "+" & e.ToString & M4
                    s2 = e.ToString & M4
            End Select
            Select Case f
                Case Is < 0
                    M6 = f.ToString
                    s3 = "(" & M6 & ")"
                Case 0
                    M6 = ""
                    s3 = ""
                Case Is > 0
                    M6 = "+" & f.ToString
                    s3 = f.ToString
            End Select
            ' Because the fraction factor now follows "×", a negative factor is wrapped in Í…Ì and
            ' a positive one is left bare.
            If g < 0 Then
                monst(i) = "(" & M1 & M2 & M6 & ")×Í" & M5 & "Ì"
            Else
                monst(i) = "(" & M1 & M2 & M6 & ")×" & M5
            End If
            ' The answer is built exactly as in Mon7, since the product is the same.
            Select Case g * a
                Case Is < -1
                    mkota(i) = (g * a).ToString & M3 & "^"             '分子の計算
                Case -1
                    mkota(i) = "-" & M3 & "^" '分子の計算
                Case 1
                    mkota(i) = M3 & "^" '分子の計算
                Case Is > 1
                    mkota(i) = (g * a).ToString & M3 & "^"             '分子の計算
            End Select

            Select Case g * b
                Case Is < -1
                    mkota(i) = mkota(i) & (g * b).ToString & M3 & M4
                Case -1
                    mkota(i) = mkota(i) & "-" & M3 & M4
                Case 1
                    mkota(i) = mkota(i) & "+" & M3 & M4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (g * b).ToString & M3 & M4
            End Select

            Select Case g * c
                Case Is < -1
                    mkota(i) = mkota(i) & (g * c).ToString & M3
                Case -1
                    mkota(i) = mkota(i) & "-" & M3
                Case 0
                    mkota(i) = mkota(i)
                Case 1
                    mkota(i) = mkota(i) & "+" & M3
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (g * c).ToString & M3 '分子＞１の時
            End Select
            '+++++++++++++++++++++++++++++++++++++++++++++++++
            stkota(i) = M1 & "×" & s5 & M2 & "×" & s5 & M6 & "×" & s5
            ' In the step line above, each term is paired with s5. M2 and M6 carry their own
            ' signs, so no "+" is inserted, giving for example
            ' "3x×Í-#2/3#xÌ-6y×Í-#2/3#xÌ+9×Í-#2/3#xÌ".
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten divisions (a·x^ + b·xy) ÷ c·x, choosing the quotient d·x + e·y first.
    ''' </summary>
    Sub Mon9()
        syoki()
        miti(1) = 2
        ' There is no local g in this Sub, so the bare g is the form's drawing field.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer

        Dim M1 As String
        Dim M2 As String
        Dim M3 As String
        Dim M4 As String
        Dim M5 As String
        Dim m6 As String

        For i As Integer = 1 To 10

            M1 = ""
            M2 = ""
            M3 = ""
            M4 = ""
            M5 = ""
            M6 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    M3 = "x"
                    M4 = "y"
                Case 1
                    M3 = "a"
                    M4 = "b"
            End Select
            ' Requiring |d| ≠ |e| keeps the two quotient coefficients different in size.
            Do
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If

                e = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
            Loop While Math.Abs(d) = Math.Abs(e)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            ' The dividend coefficients are the quotient coefficients times the divisor
            ' coefficient, so the division is always exact. For example, d=2, e=-3, c=-4 gives
            ' a=-8 and b=12.
            a = d * c
            b = e * c
            Select Case a
                Case Is < -1
                    M1 = a.ToString & M3 & "^"             '分子の計算
                Case -1
                    M1 = "-" & M3 & "^" '分子の計算
                Case 1
                    M1 = M3 & "^" '分子の計算
                Case Is > 1
                    M1 = a.ToString & M3 & "^"             '分子の計算
            End Select

            Select Case b
                Case Is < -1
                    M2 = b.ToString & M3 & M4
                Case -1
                    M2 = "-" & M3 & M4
                Case 1
                    M2 = "+" & M3 & M4
                Case Is > 1
                    M2 = "+" & b.ToString & M3 & M4
            End Select
            ' M5 is the divisor: in parentheses when negative, and the bare variable when c=1.
            Select Case c
                Case Is < -1
                    M5 = "(" & c.ToString & M3 & ")"
                Case -1
                    M5 = "(-" & M3 & ")"
                Case 1
                    M5 = M3
                Case Is > 1
                    M5 = c.ToString & M3
            End Select


            ' With the example values this gives "(-8x^+12xy)÷(-4x)".
            monst(i) = "(" & M1 & M2 & ")÷" & M5



            ' The answer is d with M3, then e with M4 and an explicit sign, giving "2x-3y" for the
            ' example.
            Select Case d
                Case Is < -1
                    mkota(i) = d.ToString & M3 '分子＜－1の時
                Case -1
                    mkota(i) = "-" & M3 '分子＝－1の時
                Case 1
                    mkota(i) = M3 '分子＝1の時
                Case Is > 1
                    mkota(i) = d.ToString & M3 '分子＞１の時

            End Select
            Select Case e
                Case Is < -1
                    mkota(i) = mkota(i) & e.ToString & M4 '分子＜－1の時
                Case -1
                    mkota(i) = mkota(i) & "-" & M4 '分子＝－1の時
                Case 1
                    mkota(i) = mkota(i) & "+" & M4 '分子＝1の時
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & e.ToString & M4 '分子＞１の時

            End Select

            '+++++++++++++++++++++++++++++++++++++++++++++++++
            stkota(i) = M1 & "÷" & M5 & M2 & "÷" & M5
            ' The step line above divides each term by M5 separately, for example
            ' "-8x^÷(-4x)+12xy÷(-4x)".
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Works like Mon9, but the dividend is (a·M4·M3 + b·M3) ÷ c·M3. Dividing out M3 leaves d·M4 +
    ''' e, which ends in a constant. M4 is "a" in both branches, and M3 is x or b.
    ''' </summary>
    Sub Mon10()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer

        Dim M1 As String
        Dim M2 As String
        Dim M3 As String
        Dim M4 As String
        Dim M5 As String
        Dim m6 As String

        For i As Integer = 1 To 10

            M1 = ""
            M2 = ""
            M3 = ""
            M4 = ""
            M5 = ""
            M6 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    M3 = "x"
                    M4 = "a"
                Case 1
                    M3 = "b"
                    M4 = "a"
            End Select
            Do
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If

                e = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
            Loop While Math.Abs(d) = Math.Abs(e)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            a = d * c
            b = e * c
            ' M1 writes the coefficient, then M4, then M3, so a=-8 with M3="x" gives "-8ax".
            Select Case a
                Case Is < -1
                    M1 = a.ToString & M4 & M3            '分子の計算
                Case -1
                    M1 = "-" & M4 & M3 '分子の計算
                Case 1
                    M1 = M4 & M3 '分子の計算
                Case Is > 1
                    M1 = a.ToString & M4 & M3            '分子の計算
            End Select

            Select Case b
                Case Is < -1
                    M2 = b.ToString & M3
                Case -1
                    M2 = "-" & M3
                Case 1
                    M2 = "+" & M3
                Case Is > 1
                    M2 = "+" & b.ToString & M3
            End Select
            Select Case c
                Case Is < -1
                    M5 = "(" & c.ToString & M3 & ")"
                Case -1
                    M5 = "(-" & M3 & ")"
                Case 1
                    M5 = M3
                Case Is > 1
                    M5 = c.ToString & M3
            End Select


            ' With d=2, e=-3, c=-4 and M3="x" this gives "(-8ax+12x)÷(-4x)".
            monst(i) = "(" & M1 & M2 & ")÷" & M5



            ' The answer is d with M4 followed by e as a signed constant, giving "2a-3" for the
            ' example.
            Select Case d
                Case Is < -1
                    mkota(i) = d.ToString & M4 '分子＜－1の時
                Case -1
                    mkota(i) = "-" & M4 '分子＝－1の時
                Case 1
                    mkota(i) = M4 '分子＝1の時
                Case Is > 1
                    mkota(i) = d.ToString & M4 '分子＞１の時
            End Select
            Select Case e
                Case Is < 0
                    mkota(i) = mkota(i) & e.ToString
                Case 0
                    mkota(i) = mkota(i)
                Case Is > 0
                    mkota(i) = mkota(i) & "+" & e.ToString
            End Select


            '+++++++++++++++++++++++++++++++++++++++++++++++++

            stkota(i) = M1 & "÷" & M5 & M2 & "÷" & M5
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten divisions of a three-term dividend, (a·x^ + b·xy + h·x) ÷ c·x, chosen so that the
    ''' quotient is d·x + e·y + f.
    ''' </summary>
    Sub Mon11()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer

        Dim M1 As String
        Dim M2 As String
        Dim M3 As String
        Dim M4 As String
        Dim M5 As String
        Dim m6 As String

        For i As Integer = 1 To 10

            M1 = ""
            M2 = ""
            M3 = ""
            M4 = ""
            M5 = ""
            M6 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    M3 = "x"
                    M4 = "y"
                Case 1
                    M3 = "a"
                    M4 = "b"
            End Select
            ' Repeats until the absolute values of d, e and f are pairwise distinct.
            Do
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If

                e = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
                f = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    f = -1 * f
                End If

            Loop Until Math.Abs(d) <> Math.Abs(e) And
                Math.Abs(d) <> Math.Abs(f) And
                Math.Abs(f) <> Math.Abs(e)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            ' The third dividend term is the constant f times the divisor c·x, which is why it
            ' carries the variable M3.
            a = d * c
            b = e * c
            h = f * c
            Select Case a
                Case Is < -1
                    M1 = a.ToString & M3 & "^"             '分子の計算
                Case -1
                    M1 = "-" & M3 & "^" '分子の計算
                Case 1
                    M1 = M3 & "^" '分子の計算
                Case Is > 1
                    M1 = a.ToString & M3 & "^"             '分子の計算
            End Select

            Select Case b
                Case Is < -1
                    M2 = b.ToString & M3 & M4
                Case -1
                    M2 = "-" & M3 & M4
                Case 1
                    M2 = "+" & M3 & M4
                Case Is > 1
                    M2 = "+" & b.ToString & M3 & M4
            End Select
            ' VB names are not case-sensitive, so m6 here and M6 in the step line below are the
            ' same local variable.
            Select Case h
                Case Is < -1
                    m6 = h.ToString & M3
                Case -1
                    m6 = "-" & M3
                Case 1
                    m6 = "+" & M3
                Case Is > 1
                    m6 = "+" & h.ToString & M3

            End Select
            Select Case c
                Case Is < -1
                    M5 = "(" & c.ToString & M3 & ")"
                Case -1
                    M5 = "(-" & M3 & ")"
                Case 1
                    M5 = M3
                Case Is > 1
                    M5 = c.ToString & M3
            End Select
            ' For d=2, e=-3, f=1, c=-4 this gives a=-8, b=12, h=-4 and the problem
            ' "(-8x^+12xy-4x)÷(-4x)".
            monst(i) = "(" & M1 & M2 & m6 & ")÷" & M5

            Select Case d
                Case Is < -1
                    mkota(i) = d.ToString & M3 '分子＜－1の時
                Case -1
                    mkota(i) = "-" & M3 '分子＝－1の時
                Case 1
                    mkota(i) = M3 '分子＝1の時
                Case Is > 1
                    mkota(i) = d.ToString & M3 '分子＞１の時
            End Select
            Select Case e
                Case Is < -1
                    mkota(i) = mkota(i) & e.ToString & M4
                Case -1
                    mkota(i) = mkota(i) & "-" & M4
                Case 1
                    mkota(i) = mkota(i) & "+" & M4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & e.ToString & M4

            End Select
            ' f is the constant term of the quotient, so the example's answer is "2x-3y+1".
            Select Case f
                Case Is < 0
                    mkota(i) = mkota(i) & f.ToString
                Case 0
                    mkota(i) = mkota(i)
                Case Is > 0
                    mkota(i) = mkota(i) & "+" & f.ToString

            End Select
            '+++++++++++++++++++++++++++++++++++++++++++++++++

            stkota(i) = M1 & "÷" & M5 & M2 & "÷" & M5 & M6 & "÷" & M5
            ' The step line above divides each of the three terms by M5.
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten divisions of (c·x^ + d·xy) by a fractional monomial (e/f)·x. The working line
    ''' treats each one as multiplication by the reciprocal f/(e·x).
    ''' </summary>
    Sub Mon12()
        syoki()
        miti(1) = 2
        ' Me. is needed because the local g shadows the form's field.
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As Integer
        Dim h As Integer
        Dim j As Integer
        Dim w As Integer
        Dim M1 As String
        Dim M2 As String
        Dim M3 As String
        Dim M4 As String
        Dim M5 As String
        Dim m6 As String

        For i As Integer = 1 To 10

            M1 = ""
            M2 = ""
            M3 = ""
            M4 = ""
            M5 = ""
            M6 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    M3 = "x"
                    M4 = "y"
                Case 1
                    M3 = "a"
                    M4 = "b"
            End Select
            ' Draws e from ±1 to ±9 and f from 1 to 10, reduces by the largest common divisor up
            ' to 10, and retries while f is 1. A drawn f of 1 therefore always retries. For
            ' example, e=-6 and f=4 give j=2, so the fraction becomes -3/2.
            Do
                e = rnd.Next(1, 10)
                f = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
                g = e
                h = f
                j = 1

                For w = 1 To 10
                    If g Mod w = 0 And h Mod w = 0 Then
                        j = w
                    End If
                Next
                e = g / j            'ｍ
                f = h / j            '分母
            Loop While f = 1
            ' c=a·e and d=b·e, so dividing by e/f leaves f·a and f·b. The loop condition c=d
            ' amounts to a=b, because e is never 0.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                c = a * e              '横書き分子分

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                d = b * e

            Loop While c = d

            ' M5 is the divisor as printed, and M6 is its reciprocal with the variable moved into
            ' the denominator. For e=-3, f=2 this gives M5="-#3/2#x" and M6="Í-#2/3x#Ì". When
            ' |e|=1, M5 picks at random between the equal forms "#x/f#" and "#1/f#x".
            Select Case e
                Case Is < -1
                    M5 = "-#" & System.Math.Abs(e).ToString & "/" & f.ToString & "#" & M3 '分子＞１の時
                    M6 = "Í-#" & f.ToString & "/" & System.Math.Abs(e).ToString & M3 & "#Ì"                  '上下逆
                Case -1
                    If rnd.Next(0, 2) < 1 Then
                        M5 = "-#" & M3 & "/" & f.ToString & "#"  '分子＝1の時
                    Else
                        M5 = "-#1/" & f.ToString & "#" & M3
                    End If
                    M6 = "Í-#" & f.ToString & "/" & M3 & "#Ì"
                Case 1
                    If rnd.Next(0, 2) < 1 Then
                        M5 = "#" & M3 & "/" & f.ToString & "#"  '分子＝1の時
                    Else
                        M5 = "#1/" & f.ToString & "#" & M3
                    End If
                    M6 = "#" & f.ToString & "/" & M3 & "#"
                Case Is > 1
                    M5 = "#" & System.Math.Abs(e).ToString & "/" & f.ToString & "#" & M3 '分子＞１の時
                    M6 = "#" & f.ToString & "/" & System.Math.Abs(e).ToString & M3 & "#"

            End Select


            Select Case c
                Case Is < -1
                    M1 = c.ToString & M3 & "^"             '分子の計算
                Case -1
                    M1 = "-" & M3 & "^" '分子の計算
                Case 1
                    M1 = M3 & "^" '分子の計算
                Case Is > 1
                    M1 = c.ToString & M3 & "^"             '分子の計算
            End Select

            Select Case d
                Case Is < -1
                    M2 = d.ToString & M3 & M4
                Case -1
                    M2 = "-" & M3 & M4
                Case 1
                    M2 = "+" & M3 & M4
                Case Is > 1
                    M2 = "+" & d.ToString & M3 & M4
            End Select
            ' A negative divisor is wrapped in Í…Ì after the "÷" sign; a positive one is printed
            ' bare.
            If e < 0 Then
                monst(i) = "(" & M1 & M2 & ")÷Í" & M5 & "Ì"
            Else
                monst(i) = "(" & M1 & M2 & ")÷" & M5
            End If
            ' The answer is f·a with M3, then f·b with M4. With e=-3, f=2, a=2, b=-1 (so c=-6,
            ' d=3) the result is "4x-2y".
            Select Case f * a
                Case Is < -1
                    mkota(i) = (f * a).ToString & M3             '分子の計算
                Case -1
                    mkota(i) = "-" & M3 '分子の計算
                Case 1
                    mkota(i) = M3 '分子の計算
                Case Is > 1
                    mkota(i) = (f * a).ToString & M3             '分子の計算
            End Select

            Select Case f * b
                Case Is < -1
                    mkota(i) = mkota(i) & (f * b).ToString & M4
                Case -1
                    mkota(i) = mkota(i) & "-" & M4
                Case 1
                    mkota(i) = mkota(i) & "+" & M4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (f * b).ToString & M4
            End Select

            '+++++++++++++++++++++++++++++++++++++++++++++++++
            stkota(i) = M1 & "×" & M6 & M2 & "×" & M6
            ' The step line above multiplies each term by the reciprocal, for example
            ' "-6x^×Í-#2/3x#Ì+3xy×Í-#2/3x#Ì".
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Copies the current sheet into this form's public fields and reopens Form12. The first loop
    ''' copies indices 0 through 10 of monst, mkota and miti, which is 11 entries each. The second
    ''' loop copies stkota 0 through 100, matching the arrays' upper bound of 100.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim yy As Integer = 0
        Do
            mondai(yy) = monst(yy)
            monkotas(yy) = mkota(yy)
            moniti(yy) = miti(yy)
            yy = yy + 1
        Loop Until yy > 10

        yy = 0
        Do
            monstkota(yy) = stkota(yy)
            yy = yy + 1
        Loop Until yy > 100
        ' With VB default form instances, Close disposes Form12, so the Show call that follows
        ' creates a new instance instead of reusing one that is already open.
        Form12.Close()
        Form12.Show()
    End Sub

    ''' <summary>
    ''' Does the same copying as Button10 but opens Form13, again closing it first so a new instance
    ''' is shown.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim yy As Integer = 0
        Do
            mondai(yy) = monst(yy)
            monkotas(yy) = mkota(yy)
            moniti(yy) = miti(yy)
            yy = yy + 1
        Loop Until yy > 10

        yy = 0
        Do
            monstkota(yy) = stkota(yy)
            yy = yy + 1
        Loop Until yy > 100
        Form13.Close()
        Form13.Show()

    End Sub


End Class
