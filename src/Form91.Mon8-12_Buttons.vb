' Generates worksheets of ten randomly built square-root calculation problems and draws them as
' one image. Each Mon routine fills the same shared arrays: monst(0) holds the heading and monst(1
' to 10) the problems, mkota(1 to 10) the answers, stkota(i) an intermediate step and stkota(i +
' 10) the final step. It then writes those rows onto img through g and Gyou2 and shows the image
' in PictureBox1. The numbered buttons regenerate a sheet. Three further buttons copy the arrays
' into mondai, monkotas, moniti and monstkota before reopening another form, so a sheet must be
' generated before those buttons are pressed.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten problems that multiply a root √a by a two-term bracket √b ± k2√k3. The answer is
    ''' found by simplifying √(a·b) and √(a·c) separately and merging them when their radicands
    ''' match. The numbers wrapped in &amp; markers are the radicands the arithmetic below works on.
    ''' </summary>
    Sub Mon8()

        syoki()

        miti(1) = 2
        ' Clears a 600 by 610 area of the drawing surface to white so rows from an earlier sheet
        ' do not show through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 is the heading; slots 1 to 10 are filled by the loop below.
        monst(0) = "次の計算をしなさい。"

        Dim i As Integer
        Dim a, b, c As Integer
        Dim a1t, a1m, a2b, siki1, sikim, sikib, At1, At2, sik, At3, At4 As String
        i = 1
        Dim k, k1, k2, k3 As Integer
        Dim km As Integer
        Dim kp As Integer
        Dim kh, A3, kh2, b1, b2, c1 As Integer
        ' One pass per problem, with i running from 1 to 10. Every string is reset first so no
        ' text carries over from the previous problem.
        Do
            a1t = ""
            a1m = ""
            a2b = ""
            siki1 = ""
            sikim = ""
            sikib = ""
            At1 = ""
            At2 = ""
            At3 = ""
            At4 = ""
            sik = ""
            '分数の分子はルートの中から取り出すため、数が小さくなるようにする
            Select Case rnd.Next(0, 7)
                ' The outer radicand a is one of 2, 3, 5, 6, 7, 10 or 15. All are square-free, so
                ' √a itself never simplifies.
                Case 0
                    A = 2
                Case 1
                    A = 3
                Case 2
                    A = 5
                Case 3
                    A = 6
                Case 4
                    A = 7
                Case 5
                    A = 10
                Case 6
                    A = 15
            End Select
            '式を作る
            'a のルートの中の数、B
            Do
                ' b = k·k1² with k square-free and k1 from 1 to 6, so √b simplifies to k1√k. It is
                ' redrawn until b < 100; for example k = 7 and k1 = 4 give 112 and are drawn
                ' again.
                Select Case rnd.Next(0, 7)
                    Case 0
                        k = 2
                    Case 1
                        k = 3
                    Case 2
                        k = 5
                    Case 3
                        k = 6
                    Case 4
                        k = 7
                    Case 5
                        k = 10
                    Case 6
                        k = 15
                End Select
                k1 = rnd.Next(1, 7)
                'B
                b = k * k1 * k1
            Loop Until b < 100
            Do
                Select Case rnd.Next(0, 7)
                    Case 0
                        k3 = 2
                    Case 1
                        k3 = 3
                    Case 2
                        k3 = 5
                    Case 3
                        k3 = 6
                    Case 4
                        k3 = 7
                    Case 5
                        k3 = 10
                    Case 6
                        k3 = 15
                End Select
                ' k2 runs from 2 to 6, so the bracket's second term k2√k3 always has a visible
                ' coefficient. c = k2²·k3 is that term written as a single radicand, used only for
                ' the answer, and is also kept below 100.
                k2 = rnd.Next(2, 7)
                'C
                c = k2 * k2 * k3
            Loop Until c < 100
            'aの文字
            a1m = "&" + a.ToString + "&"
            'B
            sikim = "&" + b.ToString + "&"
            'a+2
            sikib = k2.ToString + "&" + k3.ToString + "&"
            'a＋2のルートの前につける数
            At3 = k2.ToString
            'c
            At4 = "&" + k3.ToString + "&"
            'aの前につける数
            If k1 = 1 Then
                a1t = ""
            Else
                a1t = k1.ToString
            End If
            'bの文字
            a2b = "&" + k.ToString + "&"
            ' kp carries the sign as ±1 for the arithmetic, and sik carries the same sign as text.
            If rnd.Next(0, 2) < 1 Then
                kp = -1
                sik = "-"
            Else
                kp = 1
                sik = "+"
            End If
            '問題の作成・符号によってa1mとsikibの間を×で結ぶか()で表すか
            If rnd.Next(0, 2) < 1 Then
                ' √a is placed before the bracket. The stock step distributes it and keeps the
                ' coefficient k1 from √b = k1√k, omitting it when k1 is 1.
                siki1 = a1m + "(" + sikim + sik + sikib + ")"
                'ストック問題の作成
                stkota(i) = a1t + a1m + a2b + sik + At3 + a1m + At4
            Else
                ' √a is placed after the bracket with ×, so in the distributed stock step √a stays
                ' on the right of each radical.
                siki1 = "(" + sikim + sik + sikib + ")" + "×" + a1m
                'ストック問題の作成
                stkota(i) = a1t + a2b + a1m + sik + At3 + At4 + a1m
            End If
            'bの係数
            b1 = a * b
            'ルートの周りにとりだす
            km = 1
            ' Finds the largest k up to 100 whose square divides b1. Because km is overwritten on
            ' every match, the last (largest) one wins; for example b1 = 72 gives km = 6 and
            ' leaves 2 under the root.
            For k = 1 To 100
                If (b1 Mod (k * k) = 0) Then
                    km = k
                End If
            Next
            b1 = b1 / km / km
            '約分
            kh = km
            ' √(ab) = kh√b1 takes one of three shapes: a whole number when b1 is 1, a bare root
            ' when kh is 1, otherwise coefficient and root. For example a = 2, b = 18 gives b1 =
            ' 36, km = 6, b1 = 1 and At1 = "6".
            If b1 = 1 Then
                '1をつけないで約分
                At1 = kh.ToString
            Else
                If kh = 1 Then
                    '1をつけないで約分
                    At1 = "&" + b1.ToString + "&"
                Else
                    At1 = kh.ToString + "&" + b1.ToString + "&"
                End If
            End If
            'c+2
            c1 = a * c
            'ルートの周りにとりだす
            km = 1
            ' The same extraction runs for a·c. Afterwards km holds the second term's coefficient,
            ' equal to kh2, and the merge below reads it from km. For example a = 2, c = 12 gives
            ' c1 = 24, km = 2, c1 = 6.
            For k = 1 To 100
                If (c1 Mod (k * k) = 0) Then
                    km = k
                End If
            Next
            c1 = c1 / km / km
            '約分
            kh2 = km
            If c1 = 1 Then
                '1をつけないで約分
                At2 = sik + kh2.ToString
            Else
                If kh2 = 1 Then
                    '1をつけないで約分
                    At2 = sik + "&" + c1.ToString + "&"
                Else
                    At2 = sik + kh2.ToString + "&" + c1.ToString + "&"
                End If
            End If
            '回答まとめる
            sik = At1 + At2
            '回答の係数が同じならまとめる
            If b1 = c1 Then
                A3 = kh + km * kp
                ' A combined coefficient of ±1 is written as its sign alone, and zero collapses
                ' the whole answer to "0".
                If A3 < -1 Then
                    sik = (kh + km * kp).ToString + "&" + b1.ToString + "&"
                ElseIf A3 = -1 Then
                    sik = "-&" + b1.ToString + "&"
                ElseIf A3 = 0 Then
                    sik = "0"
                ElseIf A3 = 1 Then
                    sik = "&" + b1.ToString + "&"
                ElseIf A3 > 1 Then
                    sik = (kh + km * kp).ToString + "&" + b1.ToString + "&"
                End If
                '回答の係数が1なら1を省略する
                If b1 = 1 Then
                    b2 = kh + km * kp
                    If b2 < 0 Then
                        sik = (kh + km * kp).ToString
                    ElseIf b2 = 0 Then
                        sik = "0"
                    ElseIf b2 > 0 Then
                        sik = (kh + km * kp).ToString
                    End If
                End If
            End If
            ' The problem and answer go to monst and mkota, and the answer also becomes the last
            ' stock step in stkota(i + 10).
            monst(i) = siki1
            mkota(i) = sik
            stkota(i + 10) = sik
            ' If the intermediate step would only repeat the problem, the answer moves up into
            ' stkota(i) and slots i + 10 and i + 20 are blanked.
            If stkota(i) = siki1 Then
                stkota(i) = sik
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
            i = i + 1
        Loop Until i > 10

        ' The heading is drawn at y 0 with 15 as the last argument. Problem i is drawn at y 55·i
        ' with 30, so the ten rows sit 55 apart from y 55 to 550.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' With RadioButton5 checked, each row also carries "=" and its answer, giving an
            ' answer sheet instead of a blank one.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next

        ' Assigning the image is what makes the freshly drawn sheet appear in PictureBox1.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems pairing (√a ± √b) with a factor built from k1. The arithmetic treats
    ''' each term as √(a/k1): it reduces the fraction, rationalises it to Kd√Kk/Dk and, when both
    ''' terms share a radicand, merges them over a common denominator.
    ''' </summary>
    Sub Mon9()
        syoki()

        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim i As Integer
        Dim a, b As Integer
        Dim siki, sikim, At1, At2, sik As String
        i = 1
        Dim k, k1, Na, Dk, Mk, Kk, Kd, Kk2, Kd2 As Integer
        Dim kaito, kaitomu As String
        Dim kp As Integer
        Dim kh As Integer
        Dim no2 As String
        Do
            kaito = ""
            no2 = ""
            siki = ""
            sik = ""
            At1 = ""
            At2 = ""
            sikim = ""
            kaitomu = ""
            ' The whole draw repeats until both radicands left after simplifying are below 100; a
            ' reduced a·k1 can reach well above that.
            Do
                '数が大きいと、最後素因数分解できない
                Select Case rnd.Next(0, 8)
                    ' k1 is a square-free value up to 15 and serves as the shared denominator for
                    ' both terms.
                    Case 0
                        k1 = 2
                    Case 1
                        k1 = 3
                    Case 2
                        k1 = 5
                    Case 3
                        k1 = 6
                    Case 4
                        k1 = 7
                    Case 5
                        k1 = 10
                    Case 6
                        k1 = 14
                    Case 7
                        k1 = 15
                End Select
                '一次式
                Do
                    ' a and b come from 2 to 21 and are redrawn until they differ.
                    a = rnd.Next(2, 22)
                    b = rnd.Next(2, 22)
                Loop Until (a = b) = False
                If rnd.Next(0, 2) < 1 Then
                    kp = -1
                    sik = "-"
                Else
                    kp = 1
                    sik = "+"
                End If
                '分母が2桁になっても表示できるように変更
                If k1.ToString.Length = 1 Then
                    sikim = "(&" + a.ToString + "&" + sik + "&" + b.ToString + "&)×Þ#1/ß" + k1.ToString + "#Ý"
                Else
                    sikim = "(&" + a.ToString + "&" + sik + "&" + b.ToString + "&)×Þ#1/á" + k1.ToString + "#Ý"
                End If
                'ストック問題用
                Na = a
                Dk = k1
                kh = 1
                For k = 1 To 20
                    If ((Na Mod k = 0) And (Dk Mod k = 0)) Then
                        kh = k
                    End If
                Next
                Na = Na / kh     '分子を約分
                Dk = Dk / kh     '分母を約分
                ' A denominator of 1 gives a plain root term, otherwise a fraction term.
                If Dk = 1 Then
                    At1 = "&" + Na.ToString + "&"
                Else
                    At1 = "¶#" + Na.ToString + "/" + Dk.ToString + "#"
                End If
                'bも同様にする
                Na = b
                Dk = k1
                kh = 1
                For k = 1 To 20
                    If ((Na Mod k = 0) And (Dk Mod k = 0)) Then
                        kh = k
                    End If
                Next
                Na = Na / kh     '分子を約分
                Dk = Dk / kh     '分母を約分
                If Dk = 1 Then
                    At2 = "&" + Na.ToString + "&"
                Else
                    At2 = "¶#" + Na.ToString + "/" + Dk.ToString + "#"
                End If
                'ストック問題用
                stkota(i) = At1 + sik + At2
                'aとdを約分する
                Na = a
                Dk = k1
                kh = 1
                For k = 1 To 20
                    If ((Na Mod k = 0) And (Dk Mod k = 0)) Then
                        kh = k
                    End If
                Next
                Na = Na / kh     '分子を約分
                Dk = Dk / kh     '分母を約分
                '約分したa,dを書き換える
                Na = Na * Dk
                Dk = Dk
                kh = 1
                For k = 1 To 100
                    If (Na Mod (k * k) = 0) Then
                        kh = k
                    End If
                Next
                Na = Na / kh / kh     '\の除外
                '約分 分子
                Kd = kh
                Kk = Na
                Na = Kd
                Dk = Dk
                kh = 1
                For k = 1 To 20
                    If ((Na Mod k = 0) And (Dk Mod k = 0)) Then
                        kh = k
                    End If
                Next
                Kd = Na / kh     '分子を約分
                Dk = Dk / kh     '分母を約分
                '約分 分母
                If Dk = 1 Then
                    If Kk = 1 Then
                        kaito = (Kd).ToString
                    Else
                        If Kd = 1 Then
                            kaito = "&" + Kk.ToString + "&"
                        Else
                            kaito = (Kd).ToString + "&" + Kk.ToString + "&"
                        End If
                    End If
                Else
                    If Kd = 1 Then
                        kaito = "#√" + Kk.ToString + "/" + Dk.ToString + "#"
                    Else
                        kaito = "#" + Kd.ToString + "√" + Kk.ToString + "/" + Dk.ToString + "#"
                    End If
                End If
                'bとdを約分する
                Na = b
                Mk = k1
                kh = 1
                For k = 1 To 20
                    If ((Na Mod k = 0) And (Mk Mod k = 0)) Then
                        kh = k
                    End If
                Next
                Na = Na / kh     '分子を約分
                Mk = Mk / kh     '分母を約分
                '約分したb,dを書き換える
                Na = Na * Mk
                Mk = Mk
                kh = 1
                For k = 1 To 100
                    If (Na Mod (k * k) = 0) Then
                        kh = k
                    End If
                Next
                Na = Na / kh / kh     '\の除外
                '約分 分子
                Kd2 = kh
                Kk2 = Na
                Na = Kd2
                Mk = Mk
                kh = 1
                For k = 1 To 20
                    If ((Na Mod k = 0) And (Mk Mod k = 0)) Then
                        kh = k
                    End If
                Next
                Kd2 = Na / kh     '分子を約分
                Mk = Mk / kh     '分母を約分
                '約分 分母
                If Mk = 1 Then
                    If Kk2 = 1 Then
                        no2 = (Kd2).ToString
                    Else
                        If Kd2 = 1 Then
                            no2 = "&" + Kk2.ToString + "&"
                        Else
                            no2 = (Kd2).ToString + "&" + Kk2.ToString + "&"
                        End If
                    End If
                Else
                    If Kd2 = 1 Then
                        no2 = "#√" + Kk2.ToString + "/" + Mk.ToString + "#"
                    Else
                        no2 = "#" + Kd2.ToString + "√" + Kk2.ToString + "/" + Mk.ToString + "#"
                    End If
                End If
                ' By default the answer keeps the two rationalised terms apart.
                kaitomu = kaito + sik + no2
                ' Like radicands merge as (Kd·Mk + kp·Dk·Kd2)/(Dk·Mk), reduced by the largest
                ' common divisor up to 100. For example a = 8, b = 2, k1 = 6 with "+" gives 2√3/3
                ' and √3/3, then 9/9, leaving Na = Dk = 1 and the answer √3.
                If Kk = Kk2 Then
                    Na = Kd * Mk + Dk * Kd2 * kp
                    Dk = Dk * Mk
                    kh = 1
                    For k = 1 To 100
                        If ((Na Mod k = 0) And (Dk Mod k = 0)) Then
                            kh = k
                        End If
                    Next
                    Na = Na / kh     '分子を約分
                    Dk = Dk / kh     '分母を約分
                    '分母が1の処理
                    If Dk = 1 Then
                        If Kk = 1 Then
                            kaitomu = Na.ToString
                        Else
                            '1の条件
                            If Na = 1 Then
                                kaitomu = "&" + Kk.ToString + "&"
                            ElseIf Na = -1 Then
                                kaitomu = "-&" + Kk.ToString + "&"
                            Else
                                kaitomu = Na.ToString + "&" + Kk.ToString + "&"
                            End If
                        End If
                    Else
                        ' Otherwise the answer is a fraction, with the minus sign placed in front
                        ' and the magnitude kept inside.
                        Select Case Na
                            Case Is < -1
                                kaitomu = "-#" + Math.Abs(Na).ToString + "√" + Kk.ToString + "/" + Dk.ToString + "#"
                            Case -1
                                kaitomu = "-#√" + Kk.ToString + "/" + Dk.ToString + "#"
                            Case 0
                                kaitomu = "0"
                            Case 1
                                kaitomu = "#√" + Kk.ToString + "/" + Dk.ToString + "#"
                            Case Is > 1
                                kaitomu = "#" + Na.ToString + "√" + Kk.ToString + "/" + Dk.ToString + "#"
                        End Select
                    End If
                End If
            Loop Until Kk < 100 And Kk2 < 100
            monst(i) = sikim
            mkota(i) = kaitomu
            stkota(i + 10) = kaitomu
            ' When the stock step matches the problem, the answer fills its slot, as in the other
            ' routines.
            If stkota(i) = sikim Then
                stkota(i) = kaitomu
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
            i = i + 1
        Loop Until i > 10

        Gyou2(0, 0, monst(0), 15)
        ' Draws the rows as in Mon8, with answers appended only when RadioButton5 is checked.
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten products (√k1 + a)(√k1 + b) with distinct nonzero integers a and b, expanded as
    ''' k1 + ab + (a + b)√k1.
    ''' </summary>
    Sub Mon10()
        syoki()

        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim i As Integer
        Dim a, b, c, k1, m As Integer

        Dim siki, siki1, sikim, sikib, sikiu, shoki As String
        i = 1
        Do
            siki = ""
            siki1 = ""
            sikim = ""
            sikib = ""
            sikiu = ""
            shoki = ""
            ' k1 comes from ten square-free values, so √k1 never simplifies and the answer keeps
            ' it as is.
            Select Case rnd.Next(0, 10)
                Case 0
                    k1 = 2
                Case 1
                    k1 = 3
                Case 2
                    k1 = 5
                Case 3
                    k1 = 6
                Case 4
                    k1 = 7
                Case 5
                    k1 = 10
                Case 6
                    k1 = 14
                Case 7
                    k1 = 15
                Case 8
                    k1 = 21
                Case 9
                    k1 = 11
            End Select
            ' a and b are drawn from 1 to 10 with a random sign each, and redrawn while they are
            ' equal.
            Do
                '目の２変数
                a = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
            Loop Until (a = b) = False
            '変数文字定義 a符号加工
            Select Case a
                ' Negative values already carry "-", and positive ones get an explicit "+" so they
                ' can follow the root inside the bracket.
                Case Is < 0
                    sikim = a.ToString
                Case 0
                    sikim = ""
                Case Is > 0
                    sikim = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    sikib = b.ToString
                Case 0
                    sikib = ""
                Case Is > 0
                    sikib = "+" + b.ToString
            End Select
            'siki1の定義
            siki1 = "&" + k1.ToString + "&"
            ' siki1 appears in both brackets as the shared root term.
            siki = "(" + siki1 + sikim + ")(" + siki1 + sikib + ")"

            ' sikiu is the sign of ab, so the stock step can write the constant term as a signed
            ' absolute value.
            Select Case a * b
                Case Is < 0
                    sikiu = "-"
                Case 0
                    sikiu = ""
                Case Is > 0
                    sikiu = "+"
            End Select

            ' The stock step is k1's root with ^, then the sum a + b (sikim without its "+",
            ' followed by sikib) times the root, then the constant. For example k1 = 3, a = 2, b =
            ' -5 gives "(&3&)^+(2-5)&3&-10".
            stkota(i) = "(" + siki1 + ")^+(" + sikim.Replace("+", "") + sikib + ")" + siki1 + sikiu + Math.Abs(a * b).ToString

            '√の外の数
            'm は定数項
            m = k1 + a * b

            ' The constant term is k1 + ab; for example 3 + 2·(-5) = -7. It leads the answer
            ' unless it is zero.
            If m = 0 Then
                shoki = ""
            Else
                shoki = m.ToString
            End If

            ' c is the coefficient of √k1 in the expanded answer.
            c = a + b

            ' With no constant, the root term stands alone with no leading "+". Otherwise the root
            ' term is appended with its sign, and a coefficient of ±1 shows only the sign. For
            ' example -7 and -3 give "-7-3&3&"; k1 = 6, a = 2, b = -3 gives m = 0, c = -1 and
            ' "-&6&".
            Select Case m '定数項が0の時
                Case 0
                    Select Case c
                        Case Is < -1
                            shoki = c.ToString + "&" + k1.ToString + "&"
                        Case -1
                            shoki = "-&" + k1.ToString + "&"
                        Case 0
                            shoki = "0"
                        Case 1
                            shoki = "&" + k1.ToString + "&"
                        Case Is > 1
                            shoki = c.ToString + "&" + k1.ToString + "&"
                    End Select
                Case Else

                    Select Case c
                        Case Is < -1
                            shoki = shoki + c.ToString + "&" + k1.ToString + "&"
                        Case -1
                            shoki = shoki + "-&" + k1.ToString + "&"
                        Case 0
                            shoki = shoki
                        Case 1
                            shoki = shoki + "+&" + k1.ToString + "&"
                        Case Is > 1
                            shoki = shoki + "+" + c.ToString + "&" + k1.ToString + "&"
                    End Select
            End Select

            monst(i) = siki
            mkota(i) = shoki
            stkota(i + 10) = shoki
            ' The stock string here always begins differently from the problem, so this fallback
            ' is only a guard.
            If stkota(i) = siki Then
                stkota(i) = shoki
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
            i = i + 1
        Loop Until i > 10

        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten conjugate products (√k1 + a)(√k1 - a). With b fixed to -a the root terms cancel,
    ''' and the answer is k1 - a².
    ''' </summary>
    Sub Mon11()
        syoki()

        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim i As Integer
        Dim a, b, c, k1, m As Integer

        Dim siki, siki1, sikim, sikib, shoki As String
        i = 1
        Do
            siki = ""
            siki1 = ""
            sikim = ""
            sikib = ""
            shoki = ""
            Select Case rnd.Next(0, 10)
                Case 0
                    k1 = 2
                Case 1
                    k1 = 3
                Case 2
                    k1 = 5
                Case 3
                    k1 = 6
                Case 4
                    k1 = 7
                Case 5
                    k1 = 10
                Case 6
                    k1 = 14
                Case 7
                    k1 = 15
                Case 8
                    k1 = 21
                Case 9
                    k1 = 11
            End Select

            '目の２変数
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' Since b = -a, c below is always 0 and the answer is just m. No k1 in the list is a
            ' perfect square, so m is never 0.
            b = -1 * a

            '変数文字定義 a符号加工
            Select Case a
                Case Is < 0
                    sikim = a.ToString
                Case 0
                    sikim = ""
                Case Is > 0
                    sikim = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    sikib = b.ToString
                Case 0
                    sikib = ""
                Case Is > 0
                    sikib = "+" + b.ToString
            End Select
            'siki1の定義
            siki1 = "&" + k1.ToString + "&"
            ' The two brackets differ only in the sign of the integer.
            siki = "(" + siki1 + sikim + ")(" + siki1 + sikib + ")"

            ' The stock step writes k1 minus b²; for example k1 = 7, a = 3 gives "7-9" and the
            ' answer "-2".
            stkota(i) = k1.ToString + "-" + (b * b).ToString

            '√の外の数
            'm は定数項
            m = k1 + a * b

            If m = 0 Then
                shoki = ""
            Else
                shoki = m.ToString
            End If

            c = a + b

            Select Case m '定数項が0の時
                Case 0
                    Select Case c
                        Case Is < -1
                            shoki = c.ToString + "&" + k1.ToString + "&"
                        Case -1
                            shoki = "-&" + k1.ToString + "&"
                        Case 0
                            shoki = "0"
                        Case 1
                            shoki = "&" + k1.ToString + "&"
                        Case Is > 1
                            shoki = c.ToString + "&" + k1.ToString + "&"
                    End Select
                Case Else

                    Select Case c
                        Case Is < -1
                            shoki = shoki + c.ToString + "&" + k1.ToString + "&"
                        Case -1
                            shoki = shoki + "-&" + k1.ToString + "&"
                        Case 0
                            shoki = shoki
                        Case 1
                            shoki = shoki + "+&" + k1.ToString + "&"
                        Case Is > 1
                            shoki = shoki + "+" + c.ToString + "&" + k1.ToString + "&"
                    End Select
            End Select

            monst(i) = siki
            mkota(i) = shoki
            stkota(i + 10) = shoki
            If stkota(i) = siki Then
                stkota(i) = shoki
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If

            i = i + 1
        Loop Until i > 10

        ' Draws the sheet the same way as the other routines.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten squares (√k1 + a)² by setting b = a, which expands to k1 + a² + 2a√k1.
    ''' </summary>
    Sub Mon12()
        syoki()

        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim i As Integer
        Dim a, b, c, k1, m As Integer

        Dim siki, siki1, sikim, sikib, shoki As String
        i = 1
        Do
            siki = ""
            siki1 = ""
            sikim = ""
            sikib = ""
            shoki = ""
            Select Case rnd.Next(0, 10)
                Case 0
                    k1 = 2
                Case 1
                    k1 = 3
                Case 2
                    k1 = 5
                Case 3
                    k1 = 6
                Case 4
                    k1 = 7
                Case 5
                    k1 = 10
                Case 6
                    k1 = 14
                Case 7
                    k1 = 15
                Case 8
                    k1 = 21
                Case 9
                    k1 = 11
            End Select

            '目の２変数
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = a

            '変数文字定義 a符号加工
            Select Case a
                Case Is < 0
                    sikim = a.ToString
                Case 0
                    sikim = ""
                Case Is > 0
                    sikim = "+" + a.ToString
            End Select

            'siki1の定義
            siki1 = "&" + k1.ToString + "&"
            ' The problem is a single bracket followed by ^.
            siki = "(" + siki1 + sikim + ")^"

            ' The stock step writes k1, then 2×|a| times the root carrying a's sign, then a². For
            ' example k1 = 5, a = -3 gives "5-2×3&5&+9" and the answer "14-6&5&".
            If a < 0 Then

                stkota(i) = k1.ToString + "-2×" + Math.Abs(a).ToString + siki1 + "+" + (a * a).ToString
            Else
                stkota(i) = k1.ToString + "+2×" + Math.Abs(a).ToString + siki1 + "+" + (a * a).ToString
            End If

            '√の外の数
            'm は定数項
            m = k1 + a * a

            ' m = k1 + a² is at least 2 + 1 = 3, so the answer always starts with the constant.
            If m = 0 Then
                shoki = ""
            Else
                shoki = m.ToString
            End If

            ' c = 2a is even and nonzero, so the root term always prints with its digits and sign.
            c = 2 * a

            Select Case m '定数項が0の時
                Case 0
                    Select Case c
                        Case Is < -1
                            shoki = c.ToString + "&" + k1.ToString + "&"
                        Case -1
                            shoki = "-&" + k1.ToString + "&"
                        Case 0
                            shoki = "0"
                        Case 1
                            shoki = "&" + k1.ToString + "&"
                        Case Is > 1
                            shoki = c.ToString + "&" + k1.ToString + "&"
                    End Select
                Case Else

                    Select Case c
                        Case Is < -1
                            shoki = shoki + c.ToString + "&" + k1.ToString + "&"
                        Case -1
                            shoki = shoki + "-&" + k1.ToString + "&"
                        Case 0
                            shoki = shoki
                        Case 1
                            shoki = shoki + "+&" + k1.ToString + "&"
                        Case Is > 1
                            shoki = shoki + "+" + c.ToString + "&" + k1.ToString + "&"
                    End Select
            End Select

            monst(i) = siki
            mkota(i) = shoki
            stkota(i + 10) = shoki
            If stkota(i) = siki Then
                stkota(i) = shoki
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If

            i = i + 1
        Loop Until i > 10

        ' Draws the sheet the same way as the other routines.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies slots 0 to 10 of the problem, answer and miti arrays and slots 0 to 100 of the stock
    ''' steps into the mon arrays, then opens Form92.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Close followed by Show reopens the default form instance rather than only bringing an
        ' already open window forward.
        Form92.Close()

        Form92.Show()

    End Sub

    ''' <summary>
    ''' Makes the same copy as Button10, then reopens Form93.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form93.Close()

        Form93.Show()

    End Sub

    ''' <summary>
    ''' Makes the same copy as Button10, then reopens Form94.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form94.Close()

        Form94.Show()

    End Sub

    ''' <summary>
    ''' Asks before copying. Nothing is copied while PictureBox1 has no image, and True as the
    ''' second argument keeps the image on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        '何が選択されたか調べる 
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Each numbered button redraws the sheet by calling one Mon routine. Button5 and Button6 call
    ''' Mon5 and Mon6, and Button11 calls Mon10.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub


    ''' <summary>
    ''' Reopens Form95 without copying the sheet arrays first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form95.Close()
        Form95.Show()
    End Sub


End Class
