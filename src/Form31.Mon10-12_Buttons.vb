' Generates sets of ten random algebra-expansion exercises, draws them onto the shared bitmap
' shown in PictureBox1, and passes them on to other forms. Mon10, Mon11 and Mon12 each fill monst
' with the problems (index 0 is the instruction line), mkota with the final expansions and stkota
' with intermediate steps at i, i+10 and i+20. Each also writes a layout code into miti(1), which
' Button12_Click reads to redraw the page with answers. Button10, Button20 and Button21 copy these
' arrays into mondai, monkotas, moniti and monstkota before reopening Form32, Form33 or Form34. A
' generator must therefore run first, or those buttons pass on whatever the arrays already hold.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten problems of the form (tt·si + ss·si2 + ss2) squared and their expansions. The
    ''' expansion is tt²si² + 2·tt·ss·si·si2 + ss²·si2² + 2·ss2·tt·si + 2·ss2·ss·si2 + ss2².
    ''' Example: tt=2, ss=-3, ss2=4 with x and y gives "(2x-3y+4)^" and "4x^-12xy+9y^+16x-24y+16".
    ''' </summary>
    Sub Mon10() '文字

        syoki()

        ' Layout code 2 makes Button12_Click draw each problem and its answer on one line.
        miti(1) = 2

        ' Blanks the whole 600×610 drawing area so the previous set does not show through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"


        Dim si, si2, si3, si4, ka, ten, ankmon, ankmon2, ankmon3, monStr, mStr As String
        Dim tt, ss, ss2, ss3, e, i As Integer


        ' Slot 0 holds the instruction, so the problems occupy indices 1 to 10.
        For i = 1 To 10

            '文字列クリア
            ka = ""
            ten = ""
            si = ""
            si3 = ""
            si4 = ""
            si2 = ""
            ankmon = ""
            ankmon2 = ""
            ankmon3 = ""
            mStr = ""
            monStr = ""

            ' Picks the pair of letters for the two variables: x and y, or a and b.
            Select Case rnd.Next(0, 2)
                Case 0
                    si = "x"
                    si2 = "y"
                Case 1
                    si = "a"
                    si2 = "b"
            End Select


            ' tt is the first coefficient, from 1 to 4. When tt is 3 or 4, ss is redrawn until it
            ' differs from tt. ss is a nonzero value from -5 to 5.
            tt = rnd.Next(1, 5)
            If tt > 2 Then
                Do
                    ss = rnd.Next(1, 6)
                    If rnd.Next(0, 2) < 1 Then
                        ss = ss * -1
                    End If
                Loop Until tt <> ss
            Else
                ss = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    ss = ss * -1
                End If
            End If

            ' ss2 is the constant term, a nonzero value from -9 to 9.
            ss2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ss2 = ss2 * -1
            End If

            ' ss3 is a copy of the constant, so the formulas below for a product of two trinomials
            ' give the square of one.
            ss3 = ss2

            ' ka is the first term as printed, with a coefficient of 1 left out. The ankmon
            ' strings are built but are not used later in this method.
            Select Case tt
                Case < -1
                    ka = tt.ToString() & si
                    ankmon = "(" & ka & ")"
                Case -1
                    ka = "-" & si
                    ankmon = "(" & ka & ")"
                Case 1
                    ka = si
                    ankmon = ka
                Case > 1
                    ka = tt.ToString() & si
                    ankmon = ka
            End Select
            ' ten always carries its own sign, so it can be joined directly after ka. A
            ' coefficient of ±1 is written as a sign alone.
            Select Case ss
                Case < -1
                    ten = ss.ToString & si2

                    ankmon2 = "(" & ten & ")"
                Case -1
                    ten = "-" & si2
                    ankmon2 = "(" & ten & ")"
                Case 1
                    ten = "+" & si2
                    ankmon2 = si2
                Case > 1
                    ten = "+" & ss.ToString & si2
                    ankmon2 = ss.ToString & si2
            End Select

            ' si3 is the signed constant term. The zero case cannot occur here because ss2 is
            ' never 0.
            Select Case ss2
                Case < 0
                    si3 = ss2.ToString

                    ankmon3 = "(" & si3 & ")"
                Case 0
                    si3 = ""
                    ankmon3 = ""
                Case > 0
                    si3 = "+" & ss2.ToString

                    ankmon3 = ss2.ToString
            End Select

            Select Case ss3
                Case < 0
                    si4 = ss3.ToString
                Case 0
                    si4 = ""
                Case > 0
                    si4 = "+" & ss3.ToString
            End Select

            ' A trailing "^" after the closing bracket marks the whole trinomial as squared, the
            ' same marker the answer uses after squared letters.
            monStr = "(" & ka & ten & si3 & ")^"


            ' Each of the six blocks below appends one term of the expansion. A term with
            ' coefficient 0 is dropped, ±1 is written as a sign only, and "+" is added to positive
            ' terms after the first.
            e = tt * tt
            Select Case e
                Case < -1
                    mStr = e.ToString & si & "^"
                Case -1
                    mStr = "-" & si & "^"
                Case 0
                    mStr = ""
                Case 1
                    mStr = si & "^"
                Case > 1
                    mStr = e.ToString & si & "^"
            End Select

            e = 2 * tt * ss
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si & si2
                Case -1
                    mStr = mStr & "-" & si & si2
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si & si2
                Case > 1
                    mStr = mStr & "+" & e.ToString & si & si2
            End Select

            e = ss * ss
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si2 & "^"
                Case -1
                    mStr = mStr & "-" & si2 & "^"
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si2 & "^"
                Case > 1
                    mStr = mStr & "+" & e.ToString & si2 & "^"
            End Select

            ' (ss2+ss3)·tt is 2·ss2·tt, the coefficient of si. With tt=2 and ss2=4 it gives
            ' "+16x".
            e = (ss2 + ss3) * tt
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si
                Case -1
                    mStr = mStr & "-" & si
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si
                Case > 1
                    mStr = mStr & "+" & e.ToString & si
            End Select

            e = (ss2 + ss3) * ss
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si2
                Case -1
                    mStr = mStr & "-" & si2
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si2
                Case > 1
                    mStr = mStr & "+" & e.ToString & si2
            End Select

            ' The constant ss2·ss3 is never 0 here, so a constant always closes the answer.
            e = ss2 * ss3
            Select Case e
                Case < 0
                    mStr = mStr & e.ToString
                Case 0
                    mStr = mStr
                Case > 0
                    mStr = mStr & "+" & e.ToString
            End Select


            ' Problem text and final answer share index i, so problem n and answer n stay paired
            ' for every reader of these arrays.
            monst(i) = monStr
            mkota(i) = mStr

            ' First step: the binomial (ka ten) is treated as one block, written squared, plus
            ' twice its product with the constant, plus the constant squared. The constant's signs
            ' are removed so it can be printed as a plain number. Only the sign after ")^" depends
            ' on whether ss2 is negative.
            If ss2 < 0 Then
                stkota(i) = "(" & ka & ten & ")^-2" & "×" & si3.Replace("+", "").Replace("-", "") & "×(" & ka & ten & ")" & "+" & si3.Replace("+", "").Replace("-", "") & "^"
            Else
                stkota(i) = "(" & ka & ten & ")^+2" & "×" & si3.Replace("+", "").Replace("-", "") & "×(" & ka & ten & ")" & "+" & si3.Replace("+", "").Replace("-", "") & "^"
            End If
            ' Second step is the final expansion. The third step slot is left empty for this
            ' problem type.
            stkota(i + 10) = mStr
            stkota(i + 20) = ""
        Next

        'ここから作成した配列を描画する
        Gyou2(0, 0, monst(0), 15)
        ' Rows are 55 pixels apart starting at y=55, so problem 10 sits at y=550, inside the
        ' cleared area.
        For soko1 As Integer = 1 To 10
            ' With RadioButton5 checked, the answer is drawn after "="; otherwise only the problem
            ' is drawn.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1) & "=" & mkota(soko1), 30)
            Else
                Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1), 30)
            End If
        Next soko1
        ' Assigning img again shows what was just drawn into it through g.
        PictureBox1.Image = img
        'ここまで作成した配列を描画する
    End Sub

    ''' <summary>
    ''' Builds ten products (tt·si + ss·si2 + ss2)(tt·si + ss·si2 + ss4) with different constants,
    ''' and their expansions. Example: tt=1, ss=2, ss2=3, ss4=-3 with x and y gives "x^+4xy+4y^-9".
    ''' In that case the si and si2 terms vanish because ss2+ss4=0.
    ''' </summary>
    Sub Mon11() '文字

        syoki()

        ' Uses the same layout code as Mon10, one line per problem with its answer.
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"


        Dim si, si2, si3, si4, ka, ten, ankmon, ankmon2, monStr, mStr As String
        Dim tt, ss, ss2, ss4, e, i As Integer


        For i = 1 To 10

            '文字列クリア
            ka = ""
            ten = ""
            si = ""
            si3 = ""
            si4 = ""
            si2 = ""
            ankmon = ""
            ankmon2 = ""
            mStr = ""
            monStr = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    si = "x"
                    si2 = "y"
                Case 1
                    si = "a"
                    si2 = "b"
            End Select


            tt = rnd.Next(1, 5)
            If tt > 2 Then
                Do
                    ss = rnd.Next(1, 6)
                    If rnd.Next(0, 2) < 1 Then
                        ss = ss * -1
                    End If
                Loop Until tt <> ss
            Else
                ss = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    ss = ss * -1
                End If
            End If

            ' Redraws both constants until they differ, so the two factors are never identical.
            ' Each is a nonzero value from -9 to 9.
            Do
                ss2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ss2 = ss2 * -1
                End If

                ss4 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ss4 = ss4 * -1
                End If
            Loop Until ss4 <> ss2

            Select Case tt
                Case < -1
                    ka = tt.ToString() & si
                Case -1
                    ka = "-" & si
                Case 1
                    ka = si
                Case > 1
                    ka = tt.ToString() & si
            End Select
            Select Case ss
                Case < -1
                    ten = ss.ToString & si2
                Case -1
                    ten = "-" & si2
                Case 1
                    ten = "+" & si2
                Case > 1
                    ten = "+" & ss.ToString & si2
            End Select

            Select Case ss2
                Case < 0
                    si3 = ss2.ToString

                    ankmon = "(" & si3 & ")"
                Case 0
                    si3 = ""
                    ankmon = ""

                Case > 0
                    si3 = "+" & ss2.ToString

                    ankmon = ss2.ToString
            End Select

            Select Case ss4
                Case < 0
                    si4 = ss4.ToString
                    ankmon2 = "(" & si4 & ")"
                Case 0
                    si4 = ""
                    ankmon2 = ""
                Case > 0
                    si4 = "+" & ss4.ToString
                    ankmon2 = ss4.ToString
            End Select

            ' Both factors share the binomial ka ten and differ only in the constant.
            monStr = "(" & ka & ten & si3 & ")(" & ka & ten & si4 & ")"


            e = tt * tt
            Select Case e
                Case < -1
                    mStr = e.ToString & si & "^"
                Case -1
                    mStr = "-" & si & "^"
                Case 0
                    mStr = ""
                Case 1
                    mStr = si & "^"
                Case > 1
                    mStr = e.ToString & si & "^"
            End Select

            e = 2 * tt * ss
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si & si2
                Case -1
                    mStr = mStr & "-" & si & si2
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si & si2
                Case > 1
                    mStr = mStr & "+" & e.ToString & si & si2
            End Select

            e = ss * ss
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si2 & "^"
                Case -1
                    mStr = mStr & "-" & si2 & "^"
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si2 & "^"
                Case > 1
                    mStr = mStr & "+" & e.ToString & si2 & "^"
            End Select

            ' ss2+ss4 plays the role that 2·ss2 plays in Mon10. It is 0 when the constants are
            ' opposites, and then the si and si2 terms are dropped.
            e = (ss2 + ss4) * tt
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si
                Case -1
                    mStr = mStr & "-" & si
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si
                Case > 1
                    mStr = mStr & "+" & e.ToString & si
            End Select

            e = (ss2 + ss4) * ss
            Select Case e
                Case < -1
                    mStr = mStr & e.ToString & si2
                Case -1
                    mStr = mStr & "-" & si2
                Case 0
                    mStr = mStr & ""
                Case 1
                    mStr = mStr & "+" & si2
                Case > 1
                    mStr = mStr & "+" & e.ToString & si2
            End Select

            ' ss2·ss4 is never 0, so a signed constant always ends the answer.
            e = ss2 * ss4
            Select Case e
                Case < 0
                    mStr = mStr & e.ToString
                Case 0
                    mStr = mStr
                Case > 0
                    mStr = mStr & "+" & e.ToString
            End Select


            monst(i) = monStr
            mkota(i) = mStr

            ' Opposite constants make (binomial + c)(binomial − c). The step is then written as
            ' the binomial squared minus c squared, using the unsigned value of si3.
            If ss2 = -1 * ss4 Then '因数分解の形になっている場合
                stkota(i) = "(" & ka & ten & ")^-" & si3.Replace("+", "").Replace("-", "") & "^"
            Else
                ' Otherwise the step is binomial squared, plus the sum of the constants times the
                ' binomial, plus their product. ankmon and ankmon2 put negative constants in
                ' brackets so the product reads correctly.
                stkota(i) = "(" & ka & ten & ")^+(" & si3.Replace("+", "") & si4 & ")" & "×" & "(" & ka & ten & ")" & "+" & ankmon & "×" & ankmon2
            End If
            ' Slot i+10 is the final expansion; slot i+20 is left empty.
            stkota(i + 10) = mStr
            stkota(i + 20) = ""
        Next

        'ここから作成した配列を描画する
        Gyou2(0, 0, monst(0), 15)
        For soko1 As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1) & "=" & mkota(soko1), 30)
            Else
                Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1), 30)
            End If
        Next soko1
        PictureBox1.Image = img
        'ここまで作成した配列を描画する
    End Sub

    ''' <summary>
    ''' Builds ten problems (tt·x + ss)² + ss4·(x + ss2)(x + aa) in a single letter. The answer is
    ''' (tt²+ss4)x² + (2·tt·ss + ss4·(ss2+aa))x + ss² + ss4·ss2·aa. Example: tt=2, ss=3, ss4=-4,
    ''' ss2=-1, aa=-1 gives "(2x+3)^-4(x-1)(x-1)" and "20x+5".
    ''' </summary>
    Sub Mon12() '文字

        syoki()

        ' Layout code 22 makes Button12_Click draw each problem with its answer on one line.
        miti(1) = 22

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を展開しなさい。"


        Dim ka, ten, si, si2, ankmon2, ssTr2, ssTr3, ssTr4, ssTr5, ssTr7, ssTr9 As String
        Dim tt, ss, ss2, ss4, aa, e, i As Integer


        For i = 1 To 10

            '文字列クリア
            ka = ""
            ten = ""
            si2 = ""
            ssTr5 = ""
            si = ""
            ssTr4 = ""
            ssTr2 = ""
            ssTr3 = ""
            ssTr9 = ""
            ssTr7 = ""
            ankmon2 = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    si2 = "x"
                Case 1
                    si2 = "a"
            End Select

            ' tt is 1 to 5 and ss is nonzero from -5 to 5. Both are redrawn while equal, which can
            ' only happen when ss is positive.
            Do
                tt = rnd.Next(1, 6)
                ss = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    ss = ss * -1
                End If

            Loop Until tt <> ss

            ss4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ss4 = ss4 * -1
            End If


            ss2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ss2 = ss2 * -1
            End If


            ' ss4 multiplies the product, and ss2 and aa are its two constants. Each is nonzero
            ' from -9 to 9.
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                aa = aa * -1
            End If


            Select Case tt
                Case < -1
                    ka = tt.ToString & si2
                Case -1
                    ka = "-" & si2
                Case 1
                    ka = si2
                Case > 1
                    ka = tt.ToString & si2
            End Select

            Select Case ss
                Case < 0
                    ten = ss.ToString

                Case 0
                    ten = ""
                Case > 0
                    ten = "+" & ss.ToString

            End Select

            ' ssTr4 is the multiplier written directly before a bracket, so ±1 becomes a bare
            ' sign.
            Select Case ss4
                Case < -1
                    ssTr4 = ss4.ToString
                Case -1
                    ssTr4 = "-"
                Case 0
                    ssTr4 = ""
                Case 1
                    ssTr4 = "+"
                Case > 1
                    ssTr4 = "+" & ss4.ToString
            End Select

            Select Case ss2
                Case < 0
                    ssTr5 = ss2.ToString

                Case 0
                    ssTr5 = ""
                Case > 0
                    ssTr5 = "+" & ss2.ToString

            End Select

            Select Case aa
                Case < 0
                    si = aa.ToString

                Case 0
                    si = ""
                Case > 0
                    si = "+" & aa.ToString

            End Select

            ' The problem text: a squared binomial, then the signed multiplier and the two
            ' binomial factors.
            ankmon2 = "(" & ka & ten & ")^" & ssTr4 & "(" & si2 & ssTr5 & ")(" & si2 & si & ")"

            ' The x² coefficient tt²+ss4 can be 0, for example with tt=2 and ss4=-4. The answer
            ' then starts with the x term.
            e = tt * tt + ss4
            Select Case e
                Case < -1
                    ssTr7 = e.ToString & si2 & "^"
                Case -1
                    ssTr7 = "-" & si2 & "^"
                Case 0
                    ssTr7 = ""
                Case 1
                    ssTr7 = si2 & "^"
                Case > 1
                    ssTr7 = e.ToString & si2 & "^"
            End Select

            ' x coefficient. With tt=2, ss=3, ss4=-4, ss2=-1, aa=-1 it is 12 + (-4)(-2) = 20, so
            ' "+20x" is appended.
            e = 2 * tt * ss + ss4 * (ss2 + aa)
            Select Case e
                Case < -1

                    ssTr7 = ssTr7 & e.ToString & si2
                Case -1
                    ssTr7 = ssTr7 & "-" & si2
                Case 0
                    ssTr7 = ssTr7
                Case 1
                    ssTr7 = ssTr7 & "+" & si2
                Case > 1
                    ssTr7 = ssTr7 & "+" & e.ToString & si2
            End Select

            ' Constant term. In the same example it is 9 + (-4)(-1)(-1) = 5, giving "+5".
            e = ss * ss + ss4 * ss2 * aa
            Select Case e
                Case < 0
                    ssTr7 = ssTr7 & e.ToString
                Case 0
                    ssTr7 = ssTr7
                Case > 0
                    ssTr7 = ssTr7 & "+" & e.ToString
            End Select


            monst(i) = ankmon2
            mkota(i) = ssTr7

            '第一段階の答え
            Select Case tt * tt
                ' ssTr2 is the first step: the squared binomial expanded. tt is at least 1, so one
                ' of these two cases always applies.
                Case 1
                    ssTr2 = si2 & "^"
                Case > 1
                    ssTr2 = (tt * tt).ToString & si2 & "^"
            End Select


            Select Case 2 * tt * ss
                Case < -1
                    ssTr2 = ssTr2 & (2 * tt * ss).ToString & si2
                Case -1
                    ssTr2 = ssTr2 & "-" & si2
                Case 1
                    ssTr2 = ssTr2 & "+" & si2
                Case > 1
                    ssTr2 = ssTr2 & "+" & (2 * tt * ss).ToString & si2
            End Select

            ' ss is never 0, so ss² is positive and is always written with a plus sign.
            ssTr2 = ssTr2 & "+" & (ss * ss).ToString

            ' ssTr3 is the multiplier applied to the expanded product x² + (ss2+aa)x + ss2·aa.
            ' ssTr9 is the same product with the multiplier distributed.
            ssTr3 = ssTr4 & "(" & si2 & "^"

            Select Case ss4
                Case < -1
                    ssTr9 = ss4.ToString & si2 & "^"
                Case -1
                    ssTr9 = "-" & si2 & "^"
                Case 1
                    ssTr9 = "+" & si2 & "^"
                Case > 1
                    ssTr9 = "+" & ss4.ToString & si2 & "^"
            End Select

            ' When ss2+aa is 0, no case matches, so the x term is left out of both step strings.
            Select Case ss2 + aa
                Case < -1
                    ssTr3 = ssTr3 & CStr(ss2 + aa) & si2
                Case -1
                    ssTr3 = ssTr3 & "-" & si2
                Case 1
                    ssTr3 = ssTr3 & "+" & si2
                Case > 1
                    ssTr3 = ssTr3 & "+" & (ss2 + aa).ToString & si2
            End Select

            Select Case ss4 * (ss2 + aa)
                Case < -1
                    ssTr9 = ssTr9 & (ss4 * (ss2 + aa)).ToString & si2
                Case -1
                    ssTr9 = ssTr9 & "-" & si2
                Case 1
                    ssTr9 = ssTr9 & "+" & si2
                Case > 1
                    ssTr9 = ssTr9 & "+" & (ss4 * (ss2 + aa)).ToString & si2
            End Select

            ' The closing bracket is appended in every branch, so ssTr3 is always balanced.
            Select Case ss2 * aa
                Case < 0
                    ssTr3 = ssTr3 & (ss2 * aa).ToString & ")"
                Case 0
                    ssTr3 = ssTr3 & ")"
                Case > 0
                    ssTr3 = ssTr3 & "+" & (ss2 * aa).ToString & ")"
            End Select


            Select Case ss4 * ss2 * aa
                Case < 0
                    ssTr9 = ssTr9 & (ss4 * ss2 * aa).ToString
                Case 0
                    ssTr9 = ssTr9 '数の計算を行わない
                Case > 0
                    ssTr9 = ssTr9 & "+" & (ss4 * ss2 * aa).ToString
            End Select

            '第一段階の答え

            stkota(i) = ssTr2 & ssTr3
            ' Slots i, i+10 and i+20 hold the three successive steps; the last one is the final
            ' answer.
            stkota(i + 10) = ssTr2 & ssTr9
            stkota(i + 20) = ssTr7

            ' A zero x² coefficient leaves the answer starting with a "+". That sign is removed
            ' from the answer and the last step, as in "+20x+5" becoming "20x+5".
            If tt * tt = -1 * ss4 Then '符号を消す。
                If ssTr7.Length > 0 AndAlso ssTr7.Substring(0, 1) = "+" Then
                    ssTr7 = ssTr7.Substring(1)
                    mkota(i) = ssTr7
                    stkota(i + 20) = ssTr7
                End If
            End If
        Next

        'ここから作成した配列を描画する
        Gyou2(0, 0, monst(0), 15)
        For soko1 As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1) & "=" & mkota(soko1), 30)
            Else
                Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1), 30)
            End If
        Next soko1
        PictureBox1.Image = img
        'ここまで作成した配列を描画する
    End Sub

    ''' <summary>
    ''' Copies slots 0 to 10 of problems, answers and layout codes, and all 101 step slots, into the
    ''' arrays named for the other forms. It then opens Form32. stkota and monstkota must therefore
    ''' have indices up to 100.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        Dim i As Integer


        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        ' Closing before showing makes the default instance be rebuilt rather than an already open
        ' window being brought forward.
        Form32.Close()
        Form32.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10_Click, but opens Form33.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        Dim i As Integer


        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form33.Close()
        Form33.Show()

    End Sub

    ''' <summary>
    ''' Same hand-off as Button10_Click, but opens Form34.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        Dim i As Integer


        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form34.Close()
        Form34.Show()
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then copies the displayed image to the clipboard. Nothing is
    ''' copied if no image has been drawn yet.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim sa As DialogResult
        sa = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If sa = Windows.Forms.DialogResult.Yes Then


            With Me.PictureBox1 'クリックボード
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Each of these buttons regenerates and redraws a set of problems. Button11 runs Mon10.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mon4()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Opens Form35 without copying any problem arrays first.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click

        Form35.Close()
        Form35.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current set with answers in the layout named by miti(1). It also copies the
    ''' steps and layout codes 1 to 20 into the hand-off arrays.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim monkk, monst1, monst2, omon, monst3, monst4 As String
        Dim g1, j, k As Integer


        For soko1 As Integer = 0 To 100
            monstkota(soko1) = stkota(soko1)
        Next

        For soko1 As Integer = 1 To 20
            moniti(soko1) = miti(soko1)
        Next

        ' Layout 5 clears and titles the image itself. Every other layout is cleared here first,
        ' and titled too, except layout 4, which draws its own smaller title.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If

        ' miti(1) equals moniti(1) here because of the copy above, so the clearing test and this
        ' choice agree.
        Select Case miti(1)

            Case 0, 1, 2
                '選択→同時展開

                For soko1 As Integer = 1 To 10
                    Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1) & "=" & mkota(soko1), 25)

                Next soko1
            ' Problems on the left and answers in a column starting at x=400.
            Case 3 '並べる。

                For soko1 As Integer = 1 To 10
                    Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1), 25)
                    Gyou2(400, 55 * (soko1 - 1) + 55, mkota(soko1), 25)
                Next soko1
            ' Five problems per column, 110 pixels apart, with the second column shifted right by
            ' j=300. Each problem string must contain two "\" separators. Without them, IndexOf
            ' returns -1 and Substring throws.
            Case 4

                Gyou2(0, 0, monst(0), 15)
                For soko1 As Integer = 1 To 5
                    monkk = ""
                    monst1 = ""
                    monst2 = ""
                    omon = monst(soko1)
                    Gyou2(0, 110 * (soko1 - 1) + 55, "(" & soko1.ToString & ") ", 15)
                    ' Splits the problem into three parts. The first is drawn beside the number,
                    ' the second below it, and the third to the right on the line below. A
                    ' horizontal line is drawn under them at +72 pixels.
                    g1 = omon.IndexOf("\")
                    monkk = omon.Substring(0, g1)
                    omon = omon.Substring(g1 + 1)
                    g1 = omon.IndexOf("\")
                    monst1 = omon.Substring(0, g1)
                    monst2 = omon.Substring(g1 + 1)

                    Gyou2(50, 110 * (soko1 - 1) + 55 + 30, monst1, 15)
                    Gyou2(90, 110 * (soko1 - 1) + 55, monkk, 15)
                    Gyou2(90, 110 * (soko1 - 1) + 55 + 30, monst2, 15)
                    g.DrawLine(pen1b, 50, 110 * (soko1 - 1) + 55 + 72, 230, 110 * (soko1 - 1) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (soko1 - 1) + 55 + 60, mkota(soko1), 15)
                    End If

                Next soko1

                j = 300

                For soko1 As Integer = 6 To 10
                    monkk = ""
                    monst1 = ""
                    monst2 = ""
                    omon = monst(soko1)

                    Gyou2(0 + j, 110 * (soko1 - 6) + 55, "(" & soko1.ToString & ") ", 15)
                    g1 = omon.IndexOf("\")

                    monkk = omon.Substring(0, g1)

                    omon = omon.Substring(g1 + 1)
                    g1 = omon.IndexOf("\")
                    monst1 = omon.Substring(0, g1)
                    monst2 = omon.Substring(g1 + 1)

                    Gyou2(50 + j, 110 * (soko1 - 6) + 55 + 30, monst1, 15)
                    Gyou2(50 + j + 40, 110 * (soko1 - 6) + 55, monkk, 15)
                    Gyou2(50 + j + 40, 110 * (soko1 - 6) + 55 + 30, monst2, 15)
                    g.DrawLine(pen1b, 50 + j, 110 * (soko1 - 6) + 55 + 72, 50 + j + 180, 110 * (soko1 - 6) + 55 + 72)

                    If RadioButton5.Checked = True Then
                        Gyou2(50 + j + 40, 110 * (soko1 - 6) + 55 + 60, mkota(soko1), 15)
                    End If

                Next soko1

            ' Six items in two columns of three. k=-510 moves items 4 to 6 up so that item 4 lands
            ' at y = 170·4 − 100 − 510 = 70, the same height as item 1.
            Case 5 '一括表示

                g.FillRectangle(Brushes.White, 0, 0, 600, 610)

                Gyou2(0, 0, monst(0), 25)
                For soko1 As Integer = 1 To 6
                    If soko1 < 4 Then
                        j = 0
                        k = 0
                    Else
                        j = 300
                        k = -150 - 360
                    End If

                    ' Problem and answer strings each need one "\" here. The answer's two parts
                    ' are printed joined by a comma.
                    omon = monst(soko1)
                    g1 = omon.IndexOf("\")
                    monkk = omon.Substring(0, g1)
                    monst2 = omon.Substring(g1 + 1)

                    omon = mkota(soko1)
                    g1 = omon.IndexOf("\")
                    monst3 = omon.Substring(0, g1)
                    monst4 = omon.Substring(g1 + 1)

                    Gyou2(0 + j, 170 * soko1 - 100 + k, "(" & soko1.ToString & ")", 20)
                    Gkakko(70 + j, 170 * soko1 - 90 + k, 150)

                    Gyou2(86 + j, 170 * soko1 - 100 + k, monkk, 20)
                    Gyou2(86 + j, 170 * soko1 - 100 + 55 + k, monst2, 20)

                    Gyou2(100 + j, 170 * soko1 - 100 + 110 + k, monst3 & "," & monst4, 30)

                Next soko1
            Case 22

                '全部展開を表示。

                For soko1 As Integer = 1 To 10

                    Gyou2(0, 55 * (soko1 - 1) + 55, "(" & soko1.ToString & ") " & monst(soko1) & "=" & mkota(soko1), 25)
                Next soko1

        End Select

        ' Shows the redrawn bitmap. The button is then hidden and the answer option checked, so
        ' later regenerations draw answers too.
        PictureBox1.Image = img

        Button12.Hide()

        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub

End Class
