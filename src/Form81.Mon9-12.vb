' Builds and draws sets of ten practice expressions, plus a heading, in which each term is a
' number between paired & markers, sometimes preceded by a signed coefficient. Each MonN routine
' first clears the drawing. It then fills three arrays: monst holds the problem text, with index 0
' as the heading; mkota holds the final answer; stkota holds worked steps at offsets i, i + 10 and
' i + 20. Finally it renders the heading and ten numbered lines through Gyou2 and assigns img to
' PictureBox1. The answers add the coefficients of terms that share the same marked number. Mon10,
' Mon11 and Mon12 show a single marked value that their steps rewrite as coefficient&base&, where
' the value equals the coefficient squared times the base. Button10 and Button20 copy the shared
' arrays into other arrays and reopen Form82 or Form83, so a MonN routine must run first for those
' copies to hold a problem set.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes ten problems of four terms: two on base ka and two on base kb, written as
    ''' coefficient&amp;base&amp;. The answer sums the coefficients for each base and lists the
    ''' smaller base first. Example with ka = 3, kb = 2, j = 4, kj = -1, kf = 2, kg = 3: the terms
    ''' are 4&amp;3&amp;, -&amp;3&amp;, +2&amp;2&amp; and +3&amp;2&amp;, the step is
    ''' (4-1)&amp;3&amp;+(2+3)&amp;2&amp;, and the answer is 5&amp;2&amp;+3&amp;3&amp;.
    ''' </summary>
    Sub Mon9()
        Call syoki()
        miti(1) = 2
        ' Paints a white 600 by 610 rectangle from the origin through g, erasing the previous set
        ' before the new lines are drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Index 0 of monst is the heading drawn at the top; the problems use indexes 1 to 10.
        monst(0) = "次の計算をしなさい。"

        Dim I, j, ka, kb, ke, kj, kf, kg, ki As Integer
        Dim S, s1, s2, s3, s4, s5, s6, s7, s8, s9 As String
        ' Each pass builds problem i and writes monst(i), mkota(i) and the three stkota slots i, i
        ' + 10 and i + 20, so all ten slots of each group are refreshed.
        For i = 1 To 10
            s1 = "" '符号を含む１項目のm
            s2 = "" '符号を含む２項目のm
            s3 = "" '符号を含む３項目のn
            s4 = "" '符号を含む４項目のn
            s5 = "" '単純な符号→m
            s6 = "" '単純な符号→m
            s7 = "" '単純な符号→n
            s8 = "" '単純な符号→n
            s9 = ""
            S = ""

            ' Both bases come from the same thirteen-value list, and the draw repeats until they
            ' differ, so every problem has two distinct bases to combine separately.
            Do
                Select Case rnd.Next(0, 13)
                    Case Is = 0 : ka = 2
                    Case Is = 1 : ka = 3
                    Case Is = 2 : ka = 5
                    Case Is = 3 : ka = 6
                    Case Is = 4 : ka = 7
                    Case Is = 5 : ka = 10
                    Case Is = 6 : ka = 11
                    Case Is = 7 : ka = 13
                    Case Is = 8 : ka = 14
                    Case Is = 9 : ka = 15
                    Case Is = 10 : ka = 17
                    Case Is = 11 : ka = 19
                    Case Is = 12 : ka = 21
                End Select

                Select Case rnd.Next(0, 13)
                    Case Is = 0 : kb = 2
                    Case Is = 1 : kb = 3
                    Case Is = 2 : kb = 5
                    Case Is = 3 : kb = 6
                    Case Is = 4 : kb = 7
                    Case Is = 5 : kb = 10
                    Case Is = 6 : kb = 11
                    Case Is = 7 : kb = 13
                    Case Is = 8 : kb = 14
                    Case Is = 9 : kb = 15
                    Case Is = 10 : kb = 17
                    Case Is = 11 : kb = 19
                    Case Is = 12 : kb = 21
                End Select
            Loop Until ka <> kb

            ' Each coefficient is 1 to 10 with a coin-flip sign, so j, kj, kf and kg are never
            ' zero; j and kj go with ka, and kf and kg go with kb.
            j = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then j = -1 * j
            kj = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kj = -1 * kj
            kf = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kf = -1 * kf
            kg = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kg = -1 * kg

            ' Formatting rules used for every term in this class: a coefficient of 1 is dropped,
            ' -1 becomes a bare minus, and any term that may follow another carries an explicit +
            ' when positive. s1 always leads, so it gets no +.
            Select Case j
                Case Is < -1
                    s1 = j.ToString & "&" & ka.ToString & "&"
                Case Is = -1
                    s1 = "-" & "&" & ka.ToString & "&"
                Case Is = 0
                    s1 = "0"
                Case Is = 1
                    s1 = "&" & ka.ToString & "&"
                Case Is > 1
                    s1 = j.ToString & "&" & ka.ToString & "&"
            End Select

            Select Case kj
                Case Is < -1
                    s2 = kj.ToString & "&" & ka.ToString & "&"
                Case Is = -1
                    s2 = "-" & "&" & ka.ToString & "&"
                Case Is = 0
                    s2 = "0"
                Case Is = 1
                    s2 = "+" & "&" & ka.ToString & "&"
                Case Is > 1
                    s2 = "+" & kj.ToString & "&" & ka.ToString & "&"
            End Select
            Select Case kf
                Case Is < -1
                    s3 = kf.ToString & "&" & kb.ToString & "&"
                Case Is = -1
                    s3 = "-" & "&" & kb.ToString & "&"
                Case Is = 0
                    s3 = ""
                Case Is = 1
                    s3 = "+" & "&" & kb.ToString & "&"
                Case Is > 1
                    s3 = "+" & kf.ToString & "&" & kb.ToString & "&"
            End Select

            Select Case kg
                Case Is < -1
                    s4 = kg.ToString & "&" & kb.ToString & "&"
                Case Is = -1
                    s4 = "-" & "&" & kb.ToString & "&"
                Case Is = 0
                    s4 = ""
                Case Is = 1
                    s4 = "+" & "&" & kb.ToString & "&"
                Case Is > 1
                    s4 = "+" & kg.ToString & "&" & kb.ToString & "&"
            End Select

            ' Shuffles the term order among three patterns. s1 always stays first, so the text
            ' never starts with +, while s2, the second ka term, can land second, third or fourth.
            Select Case rnd.Next(0, 3)
                Case Is = 0
                    s9 = s1 + s2 + s3 + s4
                Case Is = 1
                    s9 = s1 + s3 + s2 + s4
                Case Is = 2
                    s9 = s1 + s3 + s4 + s2
            End Select

            ' s5 to s8 are plain signed numbers for the worked step. s6 and s8 get + when positive
            ' so the parentheses read like (4-1) or (2+3).
            s5 = j.ToString
            s7 = kf.ToString
            If kj > 0 Then s6 = "+" & kj.ToString Else s6 = kj.ToString
            If kg > 0 Then s8 = "+" & kg.ToString Else s8 = kg.ToString

            ' ke is the combined coefficient for base ka and ki for base kb; either can be zero,
            ' e.g. j = 3 with kj = -3.
            ke = j + kj
            ki = kf + kg

            ' When ka > kb, the kb term leads without a + and the ka term follows with an explicit
            ' sign. A zero sum drops its term, and if both sums are zero the answer is 0.
            If ka > kb Then
                Select Case ki
                    Case Is < -1
                        S = ki.ToString & "&" & kb.ToString & "&"
                    Case Is = -1
                        S = "-" & "&" & kb.ToString & "&"
                    Case Is = 0
                        S = ""
                    Case Is = 1
                        S = "&" & kb.ToString & "&"
                    Case Is > 1
                        S = ki.ToString & "&" & kb.ToString & "&"
                End Select

                ' With ki = 0, S is rebuilt from the ka term alone so that it does not begin with
                ' +; if ke is also 0 the answer becomes 0.
                If ki = 0 Then
                    Select Case ke
                        Case Is < -1
                            S = ke.ToString & "&" & ka.ToString & "&"
                        Case Is = -1
                            S = "-" & "&" & ka.ToString & "&"
                        Case Is = 0
                            S = "0"
                        Case Is = 1
                            S = "&" & ka.ToString & "&"
                        Case Is > 1
                            S = ke.ToString & "&" & ka.ToString & "&"
                    End Select
                Else
                    ' Appends the ka term after the kb term. Example: ki = 5, kb = 2, ke = 3, ka =
                    ' 3 gives 5&2& followed by +3&3&.
                    Select Case ke
                        Case Is < -1
                            S = S & ke.ToString & "&" & ka.ToString & "&"
                        Case Is = -1
                            S = S & "-" & "&" & ka.ToString & "&"
                        Case Is = 0
                            S = S
                        Case Is = 1
                            S = S & "+" & "&" & ka.ToString & "&"
                        Case Is > 1
                            S = S & "+" & ke.ToString & "&" & ka.ToString & "&"
                    End Select

                End If

            Else
                ' Here ka < kb, since the bases never match, so the ka term leads and the kb term
                ' is appended using the mirrored rules.
                Select Case ke
                    Case Is < -1
                        S = ke.ToString & "&" & ka.ToString & "&"
                    Case Is = -1
                        S = "-" & "&" & ka.ToString & "&"
                    Case Is = 0
                        S = ""
                    Case Is = 1
                        S = "&" & ka.ToString & "&"
                    Case Is > 1
                        S = ke.ToString & "&" & ka.ToString & "&"
                End Select

                If ke = 0 Then
                    Select Case ki
                        Case Is < -1
                            S = ki.ToString & "&" & kb.ToString & "&"
                        Case Is = -1
                            S = "-" & "&" & kb.ToString & "&"
                        Case Is = 0
                            S = "0"
                        Case Is = 1
                            S = "&" & kb.ToString & "&"
                        Case Is > 1
                            S = ki.ToString & "&" & kb.ToString & "&"
                    End Select
                Else
                    Select Case ki
                        Case Is < -1
                            S = S & ki.ToString & "&" & kb.ToString & "&"
                        Case Is = -1
                            S = S & "-" & "&" & kb.ToString & "&"
                        Case Is = 0
                            S = S
                        Case Is = 1
                            S = S & "+" & "&" & kb.ToString & "&"
                        Case Is > 1
                            S = S & "+" & ki.ToString & "&" & kb.ToString & "&"
                    End Select
                End If
            End If

            ' monst(i) is what the drawing loop below and the button handlers read as the problem,
            ' and mkota(i) is its answer.
            monst(i) = s9 'm
            mkota(i) = S 'n

            ' The first step groups each base's coefficients in parentheses. The next slot repeats
            ' the answer, and the third is set empty so that no step from an earlier set survives.
            stkota(i) = "(" & s5 & s6 & ")" & "&" & ka.ToString & "&" & "+" & "(" & s7 & s8 & ")" & "&" & kb.ToString & "&"
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""

        Next

        ' The heading goes at the top left with size argument 15; the problem lines below use 30.
        Call Gyou2(0, 0, monst(0), 15)

        For m = 1 To 10

            ' When RadioButton5 is checked, each line also shows = followed by the answer from
            ' mkota.
            If RadioButton5.Checked = True Then
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m) & "=" & mkota(m), 30)
            Else
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m), 30)
            End If
        Next

        ' Assigns img to the picture box only after the heading and all ten lines have been drawn.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Makes ten two-term problems whose terms share one base kd but are shown as the single values
    ''' ka*ka*kd and kb*kb*kd. The answer is (ka + kb)&amp;kd&amp;. Example: kd = 5, ka = 2, kb = -3
    ''' gives the problem &amp;20&amp;-&amp;45&amp;, the step 2&amp;5&amp;-3&amp;5&amp; and the
    ''' answer -&amp;5&amp;.
    ''' </summary>
    Sub Mon10()
        Call syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim I, ka, kb, kd As Integer
        Dim s1, s2, s3, s4, s5, s6 As String
        For i = 1 To 10
            s1 = "" '符号を含む１項目m
            s2 = "" '符号を含む２項目m
            s5 = ""
            s6 = ""
            s3 = ""
            s4 = ""

            ' rnd.Next(0, 6) returns 0 to 5, so kd is always one of 2, 3, 5, 6, 7 or 10.
            Select Case rnd.Next(0, 6)
                Case Is = 0 : kd = 2
                Case Is = 1 : kd = 3
                Case Is = 2 : kd = 5
                Case Is = 3 : kd = 6
                Case Is = 4 : kd = 7
                Case Is = 5 : kd = 10
                Case Is = 6 : kd = 11
                Case Is = 7 : kd = 13
                Case Is = 8 : kd = 14
                Case Is = 9 : kd = 15
                Case Is = 10 : kd = 17
                Case Is = 11 : kd = 19
                Case Is = 12 : kd = 21
            End Select

            ' Repeats until |ka| and |kb| differ and both shown values stay below 150. For kd = 6
            ' that caps the coefficient size at 4, since 5*5*6 = 150. Because the sizes differ,
            ' the two terms never cancel to zero.
            Do
                ka = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then ka = -1 * ka
                kb = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then kb = -1 * kb
            Loop Until (ka * ka * kd <> kb * kb * kd) And (ka * ka * kd < 150) And (kb * kb * kd < 150)

            ' The coefficient's sign becomes the term's sign, while squaring keeps the shown value
            ' positive.
            If ka < 0 Then '多項式のm
                s1 = "-" & "&" & (ka * ka * kd).ToString & "&"
            Else
                s1 = "&" & (ka * ka * kd).ToString & "&"
            End If

            ' As the second term, a positive value needs an explicit +.
            If kb < 0 Then
                s2 = "-" & "&" & (kb * kb * kd).ToString & "&"
            Else
                s2 = "+" & "&" & (kb * kb * kd).ToString & "&"
            End If

            s3 = s1 + s2
            Dim sa As Integer
            ' sa is the combined coefficient written in front of the shared base kd in the answer.
            sa = ka + kb
            Select Case sa
                Case Is < -1
                    s4 = sa.ToString & "&" & kd.ToString & "&"
                Case Is = -1
                    s4 = "-" & "&" & kd.ToString & "&"
                Case Is = 0
                    s4 = "0"
                Case Is = 1
                    s4 = "&" & kd.ToString & "&"
                Case Is > 1
                    s4 = sa.ToString & "&" & kd.ToString & "&"
            End Select

            monst(i) = s3 'm
            mkota(i) = s4 'n
            ' The step rewrites each shown value as coefficient&kd&. No zero case is needed
            ' because ka and kb are never zero.
            Select Case ka
                Case Is < -1
                    s5 = ka.ToString & "&" & kd.ToString & "&"
                Case Is = -1
                    s5 = "-" & "&" & kd.ToString & "&"
                Case Is = 1
                    s5 = "&" & kd.ToString & "&"
                Case Is > 1
                    s5 = ka.ToString & "&" & kd.ToString & "&"
            End Select

            Select Case kb
                Case Is < -1
                    s6 = kb.ToString & "&" & kd.ToString & "&"
                Case Is = -1
                    s6 = "-" & "&" & kd.ToString & "&"
                Case Is = 1
                    s6 = "+" & "&" & kd.ToString & "&"
                Case Is > 1
                    s6 = "+" & kb.ToString & "&" & kd.ToString & "&"
            End Select

            ' Mon10 has one worked step followed by the answer; the third slot is cleared.
            stkota(i) = s5 & s6
            stkota(i + 10) = s4
            stkota(i + 20) = ""


        Next

        Call Gyou2(0, 0, monst(0), 15)

        For m = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m) & "=" & mkota(m), 30)
            Else
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Makes ten three-term problems. Two shown values are on base ja, with coefficients jc and jd,
    ''' and one is on base jb, with coefficient jh. Each is shown as coefficient squared times base.
    ''' The answer merges jc and jd into k, keeps jh on jb, and puts the smaller base first.
    ''' </summary>
    Sub Mon11()
        Call syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, kotae As String
        Dim I, ja, jb, jc, jd, jh, k As Integer
        For i = 1 To 10
            a = ""
            b = ""
            c = ""
            d = ""
            e = ""
            f = ""
            h = ""
            kotae = ""
            Do
                ' rnd.Next(0, 6) limits ja and jb to 2, 3, 5, 6, 7 and 10, and the loop keeps the
                ' two distinct.
                Select Case rnd.Next(0, 6)
                    Case Is = 0 : ja = 2
                    Case Is = 1 : ja = 3
                    Case Is = 2 : ja = 5
                    Case Is = 3 : ja = 6
                    Case Is = 4 : ja = 7
                    Case Is = 5 : ja = 10
                    Case Is = 6 : ja = 11
                    Case Is = 7 : ja = 13
                    Case Is = 8 : ja = 14
                    Case Is = 9 : ja = 15
                    Case Is = 10 : ja = 17
                    Case Is = 11 : ja = 19
                    Case Is = 12 : ja = 21
                End Select

                Select Case rnd.Next(0, 6)
                    Case Is = 0 : jb = 2
                    Case Is = 1 : jb = 3
                    Case Is = 2 : jb = 5
                    Case Is = 3 : jb = 6
                    Case Is = 4 : jb = 7
                    Case Is = 5 : jb = 10
                    Case Is = 6 : jb = 11
                    Case Is = 7 : jb = 13
                    Case Is = 8 : jb = 14
                    Case Is = 9 : jb = 15
                    Case Is = 10 : jb = 17
                    Case Is = 11 : jb = 19
                    Case Is = 12 : jb = 21
                End Select

            Loop Until ja <> jb

            ' Keeps every shown value below 100; for base 10 only coefficients of size 1 to 3
            ' pass. Unlike Mon10, jc and jd may be equal or opposite, so k can be zero.
            Do
                jc = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then jc = -1 * jc
                jd = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then jd = -1 * jd
                jh = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then jh = -1 * jh
            Loop Until ((jc * jc * ja < 100) And (jd * jd * ja < 100) And (jh * jh * jb < 100))

            ' a is always the leading term, so it carries only a minus, never a +.
            If jc < 0 Then
                a = "-" & "&" & (jc * jc * ja).ToString & "&"
            Else
                a = "&" & (jc * jc * ja).ToString & "&"
            End If

            If jd < 0 Then
                b = "-" & "&" & (jd * jd * ja).ToString & "&"
            Else
                b = "+" & "&" & (jd * jd * ja).ToString & "&"
            End If

            If jh < 0 Then
                c = "-" & "&" & (jh * jh * jb).ToString & "&"
            Else
                c = "+" & "&" & (jh * jh * jb).ToString & "&"
            End If

            ' a always leads; the jb term c lands either second or third.
            If rnd.Next(0, 2) < 1 Then
                h = a + b + c
            Else
                h = a + c + b
            End If

            k = jc + jd
            ' When ja > jb the jb term leads. Since jh is never zero, kotae always starts with it,
            ' and the k term is appended with an explicit sign or left out when k = 0.
            If ja > jb Then
                Select Case jh
                    Case Is < -1
                        kotae = jh.ToString & "&" & jb.ToString & "&"
                    Case Is = -1
                        kotae = "-" & "&" & jb.ToString & "&"
                    Case Is = 0
                        kotae = ""
                    Case Is = 1
                        kotae = "&" & jb.ToString & "&"
                    Case Is > 1
                        kotae = jh.ToString & "&" & jb.ToString & "&"
                End Select

                Select Case k
                    Case Is < -1
                        kotae = kotae & k.ToString & "&" & ja.ToString & "&"
                    Case Is = -1
                        kotae = kotae & "-" & "&" & ja.ToString & "&"
                    Case Is = 0
                        kotae = kotae
                    Case Is = 1
                        kotae = kotae & "+" & "&" & ja.ToString & "&"
                    Case Is > 1
                        kotae = kotae & "+" & k.ToString & "&" & ja.ToString & "&"
                End Select
            Else
                ' Otherwise the k term leads. If k = 0 the jh term is written alone without a +;
                ' otherwise it is appended with its sign. Example: ja = 2, jb = 3, jc = 3, jd =
                ' -1, jh = -2 gives k = 2 and 2&2&-2&3&.
                Select Case k
                    Case Is < -1
                        kotae = k.ToString & "&" & ja.ToString & "&"
                    Case Is = -1
                        kotae = "-" & "&" & ja.ToString & "&"
                    Case Is = 0
                        kotae = ""
                    Case Is = 1
                        kotae = "&" & ja.ToString & "&"
                    Case Is > 1
                        kotae = k.ToString & "&" & ja.ToString & "&"
                End Select

                If k = 0 Then
                    Select Case jh
                        Case Is < -1
                            kotae = jh.ToString & "&" & jb.ToString & "&"
                        Case Is = -1
                            kotae = "-" & "&" & jb.ToString & "&"
                        Case Is = 0
                            kotae = "0"
                        Case Is = 1
                            kotae = "&" & jb.ToString & "&"
                        Case Is > 1
                            kotae = jh.ToString & "&" & jb.ToString & "&"
                    End Select
                Else
                    Select Case jh
                        Case Is < -1
                            kotae = kotae & jh.ToString & "&" & jb.ToString & "&"
                        Case Is = -1
                            kotae = kotae & "-" & "&" & jb.ToString & "&"
                        Case Is = 0
                            kotae = "0"
                        Case Is = 1
                            kotae = kotae & "+" & "&" & jb.ToString & "&"
                        Case Is > 1
                            kotae = kotae & "+" & jh.ToString & "&" & jb.ToString & "&"
                    End Select
                End If
            End If

            monst(i) = h 'm
            mkota(i) = kotae 'n

            ' Step terms d, e and f rewrite each shown value as coefficient&base&, always in the
            ' a, b, c order regardless of the shuffle in h.
            Select Case jc
                Case Is < -1
                    d = jc.ToString & "&" & ja.ToString & "&"
                Case Is = -1
                    d = "-" & "&" & ja.ToString & "&"
                Case Is = 1
                    d = "&" & ja.ToString & "&"
                Case Is > 1
                    d = jc.ToString & "&" & ja.ToString & "&"
            End Select

            Select Case jd
                Case Is < -1
                    e = jd.ToString & "&" & ja.ToString & "&"
                Case Is = -1
                    e = "-" & "&" & ja.ToString & "&"
                Case Is = 1
                    e = "+" & "&" & ja.ToString & "&"
                Case Is > 1
                    e = "+" & jd.ToString & "&" & ja.ToString & "&"
            End Select

            Select Case jh
                Case Is < -1
                    f = jh.ToString & "&" & jb.ToString & "&"
                Case Is = -1
                    f = "-" & "&" & jb.ToString & "&"
                Case Is = 1
                    f = "+" & "&" & jb.ToString & "&"
                Case Is > 1
                    f = "+" & jh.ToString & "&" & jb.ToString & "&"
            End Select

            stkota(i) = d + e + f
            stkota(i + 10) = kotae
            stkota(i + 20) = ""

            ' If every coefficient is ±1 and h kept the a + b + c order, the step text equals the
            ' problem text. For example, jc = 1, jd = -1, jh = 1, ja = 2, jb = 3 gives &2&-&2&+&3&
            ' for both. In that case the answer moves into the first slot and the other two are
            ' cleared, so no step merely repeats the problem.
            If stkota(i) = h Then
                stkota(i) = kotae
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If

        Next

        Call Gyou2(0, 0, monst(0), 15)

        For m = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m) & "=" & mkota(m), 30)
            Else
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Works like Mon9, with two terms on ka and two on kb and the same answer layout. As in Mon11,
    ''' though, each term is shown as its coefficient squared times its base, and the steps rewrite
    ''' it back.
    ''' </summary>
    Sub Mon12()
        Call syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim I, j, ka, kb, ke, kj, kf, kg, ki As Integer
        Dim S, s1, s2, s3, s4, s5, s6, s7, s8, s9 As String
        For i = 1 To 10
            s1 = "" '符号を含む１項目のm
            s2 = "" '符号を含む２項目のm
            s3 = "" '符号を含む３項目のn
            s4 = "" '符号を含む４項目のn
            s5 = ""
            s6 = ""
            s7 = ""
            s8 = ""
            s9 = ""
            S = ""

            Do
                ' rnd.Next(0, 7) reaches all seven cases, so ka and kb come from 2, 3, 5, 6, 7, 10
                ' and 15, and the loop keeps them distinct.
                Select Case rnd.Next(0, 7)
                    Case Is = 0 : ka = 2
                    Case Is = 1 : ka = 3
                    Case Is = 2 : ka = 5
                    Case Is = 3 : ka = 6
                    Case Is = 4 : ka = 7
                    Case Is = 5 : ka = 10
                    Case Is = 6 : ka = 15
                End Select

                Select Case rnd.Next(0, 7)
                    Case Is = 0 : kb = 2
                    Case Is = 1 : kb = 3
                    Case Is = 2 : kb = 5
                    Case Is = 3 : kb = 6
                    Case Is = 4 : kb = 7
                    Case Is = 5 : kb = 10
                    Case Is = 6 : kb = 15
                End Select
            Loop Until ka <> kb

            ' Repeats until every shown value is below 100, j differs from kj and kf differs from
            ' kg. A sum can still be zero when a pair has opposite signs, e.g. j = 2 with kj = -2.
            Do
                j = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then j = -1 * j
                kj = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then kj = -1 * kj
                kf = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then kf = -1 * kf
                kg = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then kg = -1 * kg
            Loop Until ((j * j * ka < 100) And (kj * kj * ka < 100) And (kf * kf * kb < 100) And (kg * kg * kb < 100)) And (j <> kj And kf <> kg)

            ' The leading term carries only its sign. The other three terms below get an explicit
            ' + when positive.
            If j < 0 Then
                s1 = "-" & "&" & (j * j * ka).ToString & "&"
            Else
                s1 = "&" & (j * j * ka).ToString & "&"
            End If

            If kj < 0 Then
                s2 = "-" & "&" & (kj * kj * ka).ToString & "&"
            Else
                s2 = "+" & "&" & (kj * kj * ka).ToString & "&"
            End If

            If kf < 0 Then
                s3 = "-" & "&" & (kf * kf * kb).ToString & "&"
            Else
                s3 = "+" & "&" & (kf * kf * kb).ToString & "&"
            End If

            If kg < 0 Then
                s4 = "-" & "&" & (kg * kg * kb).ToString & "&"
            Else
                s4 = "+" & "&" & (kg * kg * kb).ToString & "&"
            End If

            ' Shuffles the term order with the same three patterns as Mon9, keeping s1 first.
            Select Case rnd.Next(0, 3)
                Case Is = 0
                    s9 = s1 + s2 + s3 + s4
                Case Is = 1
                    s9 = s1 + s3 + s2 + s4
                Case Is = 2
                    s9 = s1 + s3 + s4 + s2
            End Select

            ke = j + kj
            ki = kf + kg

            ' Same answer layout as Mon9. Example: ka = 2, kb = 3, j = 3, kj = -1, kf = 2, kg = 1
            ' gives the terms &18&, -&2&, +&12& and +&3&. Then ke = 2 and ki = 3, and since ka <
            ' kb the Else branch yields 2&2&+3&3&.
            If ka > kb Then
                Select Case ki
                    Case Is < -1
                        S = ki.ToString & "&" & kb.ToString & "&"
                    Case Is = -1
                        S = "-" & "&" & kb.ToString & "&"
                    Case Is = 0
                        S = ""
                    Case Is = 1
                        S = "&" & kb.ToString & "&"
                    Case Is > 1
                        S = ki.ToString & "&" & kb.ToString & "&"
                End Select

                If ki = 0 Then
                    Select Case ke
                        Case Is < -1
                            S = ke.ToString & "&" & ka.ToString & "&"
                        Case Is = -1
                            S = "-" & "&" & ka.ToString & "&"
                        Case Is = 0
                            S = "0"
                        Case Is = 1
                            S = "&" & ka.ToString & "&"
                        Case Is > 1
                            S = ke.ToString & "&" & ka.ToString & "&"
                    End Select
                Else
                    Select Case ke
                        Case Is < -1
                            S = S & ke.ToString & "&" & ka.ToString & "&"
                        Case Is = -1
                            S = S & "-" & "&" & ka.ToString & "&"
                        Case Is = 0
                            S = S
                        Case Is = 1
                            S = S & "+" & "&" & ka.ToString & "&"
                        Case Is > 1
                            S = S & "+" & ke.ToString & "&" & ka.ToString & "&"
                    End Select

                End If

            Else
                Select Case ke
                    Case Is < -1
                        S = ke.ToString & "&" & ka.ToString & "&"
                    Case Is = -1
                        S = "-" & "&" & ka.ToString & "&"
                    Case Is = 0
                        S = ""
                    Case Is = 1
                        S = "&" & ka.ToString & "&"
                    Case Is > 1
                        S = ke.ToString & "&" & ka.ToString & "&"
                End Select

                If ke = 0 Then
                    Select Case ki
                        Case Is < -1
                            S = ki.ToString & "&" & kb.ToString & "&"
                        Case Is = -1
                            S = "-" & "&" & kb.ToString & "&"
                        Case Is = 0
                            S = "0"
                        Case Is = 1
                            S = "&" & kb.ToString & "&"
                        Case Is > 1
                            S = ki.ToString & "&" & kb.ToString & "&"
                    End Select
                Else
                    Select Case ki
                        Case Is < -1
                            S = S & ki.ToString & "&" & kb.ToString & "&"
                        Case Is = -1
                            S = S & "-" & "&" & kb.ToString & "&"
                        Case Is = 0
                            S = S
                        Case Is = 1
                            S = S & "+" & "&" & kb.ToString & "&"
                        Case Is > 1
                            S = S & "+" & ki.ToString & "&" & kb.ToString & "&"
                    End Select
                End If
            End If

            monst(i) = s9 'm
            mkota(i) = S 'n

            ' s5 to s8 rewrite each shown value as coefficient&base& in the fixed j, kj, kf, kg
            ' order, independent of the shuffle in s9.
            Select Case j
                Case Is < -1
                    s5 = j.ToString & "&" & ka.ToString & "&"
                Case Is = -1
                    s5 = "-" & "&" & ka.ToString & "&"
                Case Is = 1
                    s5 = "&" & ka.ToString & "&"
                Case Is > 1
                    s5 = j.ToString & "&" & ka.ToString & "&"
            End Select

            Select Case kj
                Case Is < -1
                    s6 = kj.ToString & "&" & ka.ToString & "&"
                Case Is = -1
                    s6 = "-" & "&" & ka.ToString & "&"
                Case Is = 1
                    s6 = "+" & "&" & ka.ToString & "&"
                Case Is > 1
                    s6 = "+" & kj.ToString & "&" & ka.ToString & "&"
            End Select

            Select Case kf
                Case Is < -1
                    s7 = kf.ToString & "&" & kb.ToString & "&"
                Case Is = -1
                    s7 = "-" & "&" & kb.ToString & "&"
                Case Is = 1
                    s7 = "+" & "&" & kb.ToString & "&"
                Case Is > 1
                    s7 = "+" & kf.ToString & "&" & kb.ToString & "&"
            End Select

            Select Case kg
                Case Is < -1
                    s8 = kg.ToString & "&" & kb.ToString & "&"
                Case Is = -1
                    s8 = "-" & "&" & kb.ToString & "&"
                Case Is = 1
                    s8 = "+" & "&" & kb.ToString & "&"
                Case Is > 1
                    s8 = "+" & kg.ToString & "&" & kb.ToString & "&"
            End Select

            stkota(i) = s5 + s6 + s7 + s8
            stkota(i + 10) = S
            stkota(i + 20) = ""

            ' Same collapse as in Mon11: when all coefficients are ±1 and s9 kept the s1 + s2 + s3
            ' + s4 order, the step would equal the problem, so only the answer is kept.
            If stkota(i) = s9 Then
                stkota(i) = S
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If

        Next

        Call Gyou2(0, 0, monst(0), 15)

        For m = 1 To 10

            If RadioButton5.Checked = True Then
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m) & "=" & mkota(m), 30)
            Else
                Call Gyou2(0, m * 55 - 55 + 55, "(" & m.ToString & ")" & " " & monst(m), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Copies indexes 0 to 10 of monst, mkota and miti, and stkota indexes 0 to 100, into mondai,
    ''' monkotas, moniti and monstkota before Form82 is shown. Those arrays therefore hold whatever
    ''' set was present at the click.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        ' Closing before showing reopens Form82 instead of leaving an existing window up. With a
        ' Visual Basic default form instance, Close disposes it and the next reference creates a
        ' new one.
        Form82.Close()
        Form82.Show()

    End Sub

    ''' <summary>
    ''' Makes the same copy as Button10 into the same arrays, then opens Form83 instead.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click

        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        ' Same close-then-show order as for Form82, so Form83 comes up as a fresh default
        ' instance.
        Form83.Close()
        Form83.Show()

    End Sub

End Class
