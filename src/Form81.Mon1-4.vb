' Builds worksheets of ten random square-root division problems, where the last routine also mixes
' in a multiplication, and works out each answer in simplified form with a rational denominator.
' Each Mon routine first calls syoki to reset the step table. For every problem i it stores the
' problem text in monst(i), the final answer in mkota(i), and up to three working steps in
' stkota(i), stkota(i + 10) and stkota(i + 20), blanking or merging steps that repeat the answer
' or the step before it. The header monst(0) and the ten rows are then passed to Gyou2, and img is
' put into PictureBox1. Soinsubunkai separately turns an integer into a string of its prime
' factors and their powers.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets shared state before a new worksheet. Button12 stays visible only while RadioButton6
    ''' is checked, and slots 1 to 100 of stkota are emptied so steps from an earlier set cannot
    ''' carry over into the new one.
    ''' </summary>
    Sub syoki()

        Button12.Hide()
        If (RadioButton6.Checked = True) Then
            Button12.Show()
        End If

        ' The Mon routines write stkota only up to index 30 (i + 20 with i up to 10), so this
        ' clearing covers every slot they use.
        For i As Integer = 1 To 100
            stkota(i) = ""
        Next
    End Sub


    ''' <summary>
    ''' Trial-divides num by a fixed table of 29 primes, 2 through 109, and finds the highest power
    ''' of each that divides it. It then writes the factors in ascending order, joined by "×". An
    ''' input of 1 gives an empty string, and any factor left over after 109 is not written. For
    ''' example, 72: powers of 2 divide up to 8, so sho = 3 and num becomes 9; powers of 3 divide up
    ''' to 9, so sho = 2 and num becomes 1; the output is "2~×3^".
    ''' </summary>
    Function Soinsubunkai(ByVal num As Integer) As String 'numを素因数分解して素因数をstring型にして返す。
        ' Indexes 0 and 1 are left unused so the prime table starts at index 2. Every loop below
        ' runs i from 2 to 30 and reads su and sho with the same index.
        Dim su(30) As Long
        su(2) = 2       'su(i)は素因数
        su(3) = 3
        su(4) = 5
        su(5) = 7
        su(6) = 11
        su(7) = 13
        su(8) = 17
        su(9) = 19
        su(10) = 23
        su(11) = 29
        su(12) = 31
        su(13) = 37
        su(14) = 41
        su(15) = 43
        su(16) = 47
        su(17) = 53
        su(18) = 59
        su(19) = 61
        su(20) = 67
        su(21) = 71
        su(22) = 73
        su(23) = 79
        su(24) = 83
        su(25) = 89
        su(26) = 97
        su(27) = 101
        su(28) = 103
        su(29) = 107
        su(30) = 109
        Dim sho(30) As Integer     'suの乗数   sho(suの添数)の値を指定
        For i As Integer = 2 To 30 'su(添数)　sho(添数)　との対応にする
            sho(i) = 0
        Next
        Dim sho2 As Integer  'shoの数、重複させないため
        Dim yo As Integer  '余り
        Dim ts As Integer  'numの乗数が何かを指定する番号
        sho2 = 0
        ' ts is the highest exponent tried for the prime at index i, and it is smaller for larger
        ' primes. Select Case takes the first matching branch, so i = 26 (prime 97) falls in "12
        ' To 26" and gets 4; the "26 To 30" branch only handles 27 to 30.
        For i As Integer = 2 To 30
            Select Case i
                Case 2
                    ts = 20
                Case 3
                    ts = 13
                Case 4
                    ts = 9
                Case 5
                    ts = 8
                Case 6 To 11
                    ts = 6
                Case 12 To 26
                    ts = 4
                Case 26 To 30
                    ts = 3
            End Select
            sho2 = 0
            ' The loop does not stop at the first failure, so sho2 ends as the largest j up to ts
            ' whose power divides num. Because powers of a prime divide in an unbroken run from 1,
            ' that is the full exponent, capped at ts. su(i) ^ j is a Double, so the Mod is done
            ' in floating point.
            For j As Integer = 1 To ts
                If (num Mod (su(i) ^ j) = 0) Then
                    sho2 = j 'suの乗数を求めている
                End If
            Next
            If (sho2 = 0) Then '素因数が無いときは乗数はsho(i)=0
                yo = num
                sho(i) = 0
            Else
                ' The division is exact because su(i) ^ sho2 was just shown to divide num, so
                ' storing the Double result in the Integer yo loses nothing. Dividing the prime
                ' out here means later primes never see it.
                yo = num / su(i) ^ sho2
                sho(i) = sho2
            End If
            num = yo   'yo:num/(su(i)^sho2)をnumに再定義
        Next 'iはsu(i),shoの添数
        ' Exponent 1 writes the prime alone, and exponent 2 writes the prime followed by "^". For
        ' primes 2 and 3, exponents 4 and 6 are written as "4^", "8^", "9^" and "27^", so a "^"
        ' after a number stands for that number squared. Odd exponents of 5 or more append "×p"
        ' after the squared part. The first factor has no leading "×"; every later one does.
        Dim st As String = ""  '出力変換
        For i As Integer = 2 To 30
            If sho(i) <> 0 Then   '約数が無ければスキップ
                If st = "" Then
                    If sho(i) = 1 Then
                        st = su(i).ToString
                    End If
                    If sho(i) > 1 Then
                        Select Case sho(i)
                            Case 2
                                st = su(i).ToString & "^"
                            Case 3
                                st = su(i).ToString & "~"
                            Case 4
                                If su(i) = 2 Then
                                    st = "4" & "^"
                                Else
                                    If su(i) = 3 Then
                                        st = "9" & "^"
                                    Else
                                        st = su(i).ToString & "¡"
                                    End If
                                End If
                            Case 5
                                If su(i) = 2 Then
                                    st = "4" & "^" & "×2"
                                Else
                                    If su(i) = 3 Then
                                        st = "9" & "^" & "×3"
                                    Else
                                        st = (su(i) * su(i)).ToString & "^" & "×" & su(i)
                                    End If
                                End If
                            Case 6
                                If su(i) = 2 Then
                                    st = "8" & "^"
                                Else
                                    If su(i) = 3 Then
                                        st = "27" & "^"
                                    Else
                                        st = (su(i) * su(i) * su(i)).ToString & "^"
                                    End If
                                End If
                            Case Else
                                ' For exponents above 6, the base written is p raised to half the
                                ' exponent, rounded down, followed by "^". For example, 2^7 gives
                                ' sho = 7 and 7 \ 2 = 3, so "8^"; since 7 is odd, "×2" is added.
                                st = CLng(su(i) ^ (sho(i) \ 2)).ToString & "^"
                                If sho(i) Mod 2 = 1 Then st = st & "×" & su(i)
                        End Select
                    End If
                Else   ' st <>""のとき
                    ' Uses the same formatting as the first-factor branch above, but each piece is
                    ' prefixed with "×" to join it to what st already holds.
                    If sho(i) = 1 Then
                        st = st & "×" & su(i).ToString
                    Else
                        Select Case sho(i)
                            Case 2
                                st = st & "×" & su(i).ToString & "^"
                            Case 3
                                st = st & "×" & su(i).ToString & "~"
                            Case 4
                                If su(i) = 2 Then
                                    st = st & "×4^"
                                Else
                                    If su(i) = 3 Then
                                        st = st & "×9^"
                                    Else
                                        st = st & "×" & su(i).ToString & "¡"
                                    End If
                                End If
                            Case 5
                                If su(i) = 2 Then
                                    st = st & "×4^×2"
                                Else
                                    If su(i) = 3 Then
                                        st = st & "×9^×3"
                                    Else
                                        st = st & "×" & (su(i) * su(i)).ToString & "^" & "×" & su(i)
                                    End If
                                End If
                            Case 6
                                If su(i) = 2 Then
                                    st = st & "×8^"
                                Else
                                    If su(i) = 3 Then
                                        st = st & "×27^"
                                    Else
                                        st = st & "×" & (su(i) * su(i) * su(i)).ToString & "^"
                                    End If
                                End If
                            Case Else
                                st = st & "×" & CLng(su(i) ^ (sho(i) \ 2)).ToString & "^"
                                If sho(i) Mod 2 = 1 Then st = st & "×" & su(i)
                        End Select
                    End If
                End If
            End If
        Next
        Soinsubunkai = st
    End Function
    ''' <summary>
    ''' Makes ten problems of the form √p ÷ √q, with p from 2 to 99 and q from 2 to 10, using √(p/q)
    ''' = √(pq)/q. First p and q are reduced by their greatest common divisor. Then their product is
    ''' stripped of its largest square factor, and the resulting outside coefficient is reduced
    ''' against the denominator. For p = 12 and q = 8: these reduce to 3 and 2, the product 6 has no
    ''' square factor, the coefficient is 1, and the answer is √6/2.
    ''' </summary>
    Public Sub Mon1()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For i As Integer = 1 To 10
            Dim bunbo1, bunshi1, gn1, gns1, gn2, gn3 As Integer
            Dim bunbo2, bunshi2, gns2, kon1, kon2 As Integer
            Dim mons1, kot, sb1, sb2 As String

            mons1 = ""
            kot = ""
            sb1 = ""
            sb2 = ""
            ' Random.Next excludes its upper bound, so bunshi1 is 2 to 99 and bunbo1 is 2 to 10.
            ' The loop draws again while the simplified radicand bunshi2 is 100 or more, so every
            ' accepted answer has a radicand under 100.
            Do
                bunshi1 = rnd.Next(2, 100)   '100以下の最大の素数は97
                bunbo1 = rnd.Next(2, 11)
                mons1 = "&" & bunshi1.ToString & "&" & "÷" & "&" & bunbo1.ToString & "&"

                gns1 = bunshi1
                gns2 = bunbo1
                gn1 = 1
                ' Finds the greatest common divisor by brute force: the last j that divides both
                ' values is the largest. Trying j up to 100 is enough because bunshi1 is below
                ' 100.
                For j As Integer = 1 To 100
                    If (gns1 Mod j = 0) And (gns2 Mod j = 0) Then
                        gn1 = j
                    End If
                Next
                gns1 = gns1 / gn1
                gns2 = gns2 / gn1
                ' Multiplying the reduced numerator by the reduced denominator rationalizes
                ' √(num/den) into √(num·den)/den.
                bunshi2 = gns1 * gns2
                gn1 = 1
                ' gn1 ends as the largest j with j² dividing the product. That j moves outside the
                ' root as the coefficient, and dividing the product by j² leaves the radicand. For
                ' example, 18 ÷ 2 reduces to 9 and 1, the product is 9, gn1 = 3, the radicand is
                ' 1, and the answer is 3.
                For j As Integer = 1 To 100
                    If (bunshi2 Mod (j * j) = 0) Then
                        gn1 = j
                    End If
                Next
                bunshi2 = bunshi2 / gn1 / gn1
                bunbo2 = gn1
                gns1 = bunbo2
                gn1 = 1
                ' The coefficient is reduced against the denominator gns2. Searching j up to 10 is
                ' enough because the denominator came from bunbo1, which is at most 10.
                For j As Integer = 1 To 10
                    If (gns1 Mod j = 0) And (gns2 Mod j = 0) Then
                        gn1 = j
                    End If
                Next
                gns1 = gns1 / gn1
                gns2 = gns2 / gn1
                ' There are four output shapes. A whole number is written when both the
                ' denominator and the radicand are 1. The root alone, or the coefficient followed
                ' by the root, is written when only the denominator is 1. Otherwise the answer is
                ' a fraction between # marks, with the numerator before "/" and the denominator
                ' after, "√" before the radicand, and the coefficient written only when it is not
                ' 1.
                If (gns2 = 1) Then
                    If (bunshi2 = 1) Then
                        kot = gns1.ToString
                    Else
                        If (gns1 = 1) Then
                            kot = "&" & bunshi2.ToString & "&"
                        Else
                            kot = gns1.ToString & "&" & bunshi2.ToString & "&"
                        End If
                    End If
                Else
                    If bunshi2 = 1 Then
                        kot = "#" & gns1.ToString & "/" & gns2.ToString & "#"
                    Else
                        If gns1 = 1 Then
                            kot = "#" & "√" & bunshi2.ToString & "/" & gns2.ToString & "#"
                        Else
                            kot = "#" & gns1.ToString & "√" & bunshi2.ToString & "/" & gns2.ToString & "#"
                        End If

                    End If
                End If

            Loop While bunshi2 >= 100
            ' Stores the problem text and final answer for row i; mkota is only shown when
            ' RadioButton5 is checked.
            monst(i) = mons1
            mkota(i) = kot
            'ここまでが1問の解答

            gns1 = bunshi1
            ' The working steps are rebuilt from the original pair, so the greatest-common-divisor
            ' reduction is repeated here; gns1 and gns2 were overwritten while computing the
            ' answer.
            gns2 = bunbo1
            gn1 = 1
            For j As Integer = 1 To 100
                If (gns1 Mod j = 0) And (gns2 Mod j = 0) Then
                    gn1 = j
                End If
            Next
            gns1 = gns1 / gn1
            gns2 = gns2 / gn1 '全体を１以上の公約数gn1でわる
            gn1 = 1
            ' gns1 is at most 99, so square roots up to 10 cover every square factor. gn2 is the
            ' number taken out of the numerator's root and kon1 is what stays inside. The loop
            ' below does the same for the denominator with gn3 and kon2, where gns2 is at most 10.
            For j As Integer = 1 To 10
                If (gns1 Mod (j * j) = 0) Then
                    gn1 = j
                End If
            Next
            gn2 = gn1
            kon1 = gns1 / gn1 / gn1
            If gn2 = 1 Then sb1 = "" Else sb1 = gn2.ToString
            gn1 = 1
            For j As Integer = 1 To 10
                If (gns2 Mod (j * j) = 0) Then gn1 = j
            Next
            gn3 = gn1
            kon2 = gns2 / gn1 / gn1
            If gn3 = 1 Then sb2 = "" Else sb2 = gn3.ToString

            ' Step one is the reduced fraction inside a single root, or just the root of the
            ' numerator when the denominator reduced to 1. For 12 ÷ 8 this holds 3 over 2.
            stkota(i) = "¶" & "#" & gns1.ToString & "/" & gns2.ToString & "#"
            If (gns2 = 1) Then stkota(i) = "&" & gns1.ToString & "&"
            ' Step two writes each part's square factor outside its own root. The marker placed
            ' before kon2 depends on whether kon2 has one digit or more. The If blocks below
            ' overwrite this for simpler cases in order, so the last matching block wins: kon2 =
            ' 1, then kon1 = 1, then both equal to 1, which reduces to plain numbers or a simple
            ' fraction.
            stkota(i + 10) = "Þ" & "#" & sb1 & "√" & kon1.ToString & "/" & sb2 & If(kon2.ToString.Length = 1, "ß", "á") & kon2.ToString & "#" & "Ý"
            If kon2 = 1 Then
                If gn3 = 1 Then
                    stkota(i + 10) = sb1 & "&" & kon1.ToString & "&"
                Else
                    stkota(i + 10) = "#" & sb1 & "√" & kon1.ToString & "/" & sb2 & "#"
                End If
            End If
            If kon1 = 1 Then
                If gn2 = 1 Then
                    stkota(i + 10) = "Þ" & "#" & "1/" & sb2 & "√" & kon2.ToString & "#" & "Ý"
                Else
                    stkota(i + 10) = "Þ" & "#" & sb1 & "/" & sb2 & "√" & kon2.ToString & "#" & "Ý"
                End If
            End If
            If kon2 = 1 And kon1 = 1 Then
                If gn3 = 1 Then
                    stkota(i + 10) = gn2.ToString
                End If
                If gn2 = 1 Then
                    If gn3 = 1 Then
                        stkota(i + 10) = "1"
                    Else
                        stkota(i + 10) = "#" & "1/" & gn3.ToString & "#"
                    End If
                Else
                    If gn3 = 1 Then
                        stkota(i + 10) = gn2.ToString
                    Else
                        stkota(i + 10) = "#" & gn2.ToString & "/" & gn3.ToString & "#"
                    End If
                End If
            End If
            ' Step three starts as the answer. If step one already equals the answer, steps two
            ' and three are blanked; if step two equals it, only step three is blanked. A final
            ' check blanks step three when it repeats step two. For 12 ÷ 8 the steps are 3/2 under
            ' one root, then √3 over √2, then √6/2, and all three are kept.
            stkota(i + 20) = kot
            If (stkota(i) = kot) Then
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            Else
                If stkota(i + 10) = kot Then
                    stkota(i + 20) = ""
                Else
                    stkota(i + 20) = kot
                End If
            End If
            If stkota(i + 10) = stkota(i + 20) Then stkota(i + 20) = ""

        Next


        ' The header goes to Gyou2 at y = 0 with last argument 15. The ten rows follow at y = 55,
        ' 110, … 550 with 30, each prefixed "(j)". When RadioButton5 is checked, each row also
        ' carries "=" and the answer.
        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes ten problems of the form a√p ÷ b√q, with p and q from 2 to 20 and coefficients from 1
    ''' to 7; a coefficient of 1 is not written. First p and q are divided by their common divisor
    ''' to give p' and q'. Then p'·q' is written as g²·r with g as large as possible, and the answer
    ''' is a·g·√r / (q'·b), reduced. For 2√6 ÷ 3√8: p' and q' are 3 and 4, the product 12 = 2²·3,
    ''' giving 4√3/12, which reduces to √3/3.
    ''' </summary>
    Public Sub Mon2()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For i As Integer = 1 To 10
            Dim b1, k1, g1, a, b, c, d As Integer
            Dim b2, s2, k2, g2, e As Integer
            Dim mons1, mons2, kot, kot2, sk1, sb1, sk2, sb2 As String
            mons1 = ""
            mons2 = ""
            kot = ""
            kot2 = ""
            sk1 = ""
            sb1 = ""
            sk2 = ""
            sb2 = ""

            b1 = rnd.Next(2, 21)
            b2 = rnd.Next(2, 21)
            ' Next(1, 8) gives 1 to 7, so a coefficient is never 0.
            k1 = rnd.Next(1, 8)
            k2 = rnd.Next(1, 8)

            If k1 = 1 Then
                mons1 = "&" & b1.ToString & "&"
            Else
                mons1 = k1.ToString & "&" & b1.ToString & "&"
            End If
            If k2 = 1 Then
                mons2 = "&" & b2.ToString & "&"
            Else
                mons2 = k2.ToString & "&" & b2.ToString & "&"
            End If
            kot = mons1 & "÷" & mons2


            a = b1
            c = b2
            g1 = 1
            ' b1 and b2 are at most 20, so searching divisors up to 20 finds their greatest common
            ' divisor.
            For j As Integer = 1 To 20
                If (a Mod j = 0) And (c Mod j = 0) Then
                    g1 = j
                End If
            Next
            a = a / g1
            c = c / g1
            b = a * c
            g2 = 1
            For j As Integer = 1 To 100
                If (b Mod (j * j) = 0) Then
                    g2 = j
                End If
            Next
            b = b / g2 / g2
            s2 = g2
            ' The root taken out (s2) times the first coefficient becomes the numerator. The
            ' reduced denominator radicand times the second coefficient becomes the denominator.
            ' Both are then reduced by their greatest common divisor.
            a = s2 * k1
            c = c * k2
            g1 = 1
            For j As Integer = 1 To 100
                If (a Mod j = 0) And (c Mod j = 0) Then
                    g1 = j
                End If
            Next
            a = a / g1
            c = c / g1

            If (c = 1) Then
                If b = 1 Then
                    kot2 = a.ToString
                Else
                    If (a = 1) Then
                        kot2 = "&" & b.ToString & "&"
                    Else
                        kot2 = a.ToString & "&" & b.ToString & "&"
                    End If
                End If
            Else
                If b = 1 Then
                    kot2 = "#" & a.ToString & "/" & c.ToString & "#"
                Else
                    If a = 1 Then
                        kot2 = "#" & "√" & b.ToString & "/" & c.ToString & "#"
                    Else
                        kot2 = "#" & a.ToString & "√" & b.ToString & "/" & c.ToString & "#"
                    End If

                End If
            End If
            monst(i) = kot
            mkota(i) = kot2

            ' Step one reduces the coefficients by their common divisor (a over c) and the
            ' radicands by theirs (d over e) separately, without rationalizing. sb and sk hold the
            ' text of each coefficient and root, and are empty when the value is 1.
            g2 = 1
            For j As Integer = 1 To 100
                If (k1 Mod j = 0) And (k2 Mod j = 0) Then
                    g2 = j
                End If
            Next
            a = k1 / g2
            c = k2 / g2
            g1 = 1
            For j As Integer = 1 To 100
                If (b1 Mod j = 0) And (b2 Mod j = 0) Then
                    g1 = j
                End If
            Next
            d = b1 / g1
            e = b2 / g1

            If (a = 1) Then
                sb1 = ""
            Else
                sb1 = a.ToString
            End If
            If (d = 1) Then
                sk1 = ""
            Else
                sk1 = "√" & d.ToString
            End If   ' a=b1=1のとき
            If (a = 1) And (d = 1) Then
                sk1 = "" : a = "1"
            End If
            If (c = 1) Then
                sb2 = ""
            Else
                sb2 = c.ToString
            End If
            If (e = 1) Then
                sk2 = "" : sb2 = c.ToString
            Else
                sk2 = "√" & e.ToString
            End If   ' c=b2=1のとき
            If (e = 1) And (c = 1) Then
                sk2 = "" : c = "1"
            End If
            'ここまで八百屋（＝かける）の係数（左の、わり算分子・分母の倍数部分　）を四則演算用に準備し、四則演算を行う。
            stkota(i) = "Þ" & "#" & sb1 & sk1 & "/" & sb2 & sk2 & "#" & "Ý"  '四則演算用問題
            If (e = 1) Then
                stkota(i) = "#" & sb1 & sk1 & "/" & sb2 & "#"
            End If
            If (e = 1) And (c = 1) Then
                If (d = 1) Then
                    stkota(i) = sb1
                Else
                    stkota(i) = sb1 & "&" & d.ToString & "&"
                End If
            End If
            ' When the numerator's coefficient and radicand are both 1, its text would otherwise
            ' be empty, so a literal 1 is written over the denominator.
            If (a = 1) And (d = 1) Then
                If (e = 1) Then
                    stkota(i) = "#1/" & sb2 & "#"
                Else
                    stkota(i) = "Þ" & "#" & "1/" & sb2 & sk2 & "#" & "Ý"
                End If
            End If
            ' Step two takes square factors out of each radicand: d loses g1² while its
            ' coefficient a gains g1, and the same is done for e and c. A limit of 20 is enough
            ' because d and e are at most 20. For 2√6 ÷ 3√8, step one is 2√3 over 3√4 and step two
            ' is 2√3 over 6.
            g1 = 1
            For j As Integer = 1 To 20
                If (d Mod (j * j) = 0) Then
                    g1 = j
                End If
            Next
            d = d / g1 / g1
            a = a * g1
            g1 = 1
            For j As Integer = 1 To 20
                If (e Mod (j * j) = 0) Then
                    g1 = j
                End If
            Next
            e = e / g1 / g1
            c = c * g1
            If (a = 1) Then
                sb1 = ""
            Else
                sb1 = a.ToString
            End If
            If (d = 1) Then
                sk1 = ""
            Else
                sk1 = "√" & d.ToString
            End If   ' a=b1=1のとき
            ' Unlike step one, here sb1 itself becomes "1", so the numerator text is not empty
            ' when nothing else is written.
            If (a = 1) And (d = 1) Then
                sk1 = "" : sb1 = "1"
            End If
            If (c = 1) Then
                sb2 = ""
            Else
                sb2 = c.ToString
            End If
            If (e = 1) Then
                sk2 = "" : sb2 = c.ToString
            Else
                sk2 = "√" & e.ToString
            End If   ' c=b2=1のとき
            If (e = 1) And (c = 1) Then
                sk2 = "" : c = "1"
            End If
            'ここまで八百屋（＝かける）の係数（左の）を四則演算用に準備し、四則演算を行う。
            stkota(i + 10) = "Þ" & "#" & sb1 & sk1 & "/" & sb2 & sk2 & "#" & "Ý"  '四則演算用問題
            If (e = 1) Then
                stkota(i + 10) = "Þ" & "#" & sb1 & sk1 & "/" & sb2 & "#" & "Ý"
            End If
            If (d = 1) Then
                stkota(i + 10) = "Þ" & "#" & sb1 & sk1 & "/" & sb2 & sk2 & "#" & "Ý"
            End If
            If (e = 1) And (c = 1) Then
                If (d = 1) Then
                    stkota(i + 10) = sb1
                Else
                    stkota(i + 10) = sb1 & "&" & d.ToString & "&"
                End If
            End If
            ' Step three starts as the answer. If step one already equals the answer, the later
            ' steps are blanked. If step two only repeats step one, the answer moves up into step
            ' two and step three is blanked. Then any step three equal to step two is blanked. The
            ' repeated check at the end leaves step one, when it equals the answer, with nothing
            ' after it.
            stkota(i + 20) = kot2   '（答）
            If stkota(i) = kot2 Then
                stkota(i + 10) = "" '取消
                stkota(i + 20) = "" '左答え（答え）を最終四則演算に入れない
            Else
                If (stkota(i + 10) = stkota(i)) Then
                    stkota(i + 10) = kot2
                    stkota(i + 20) = "" '左答え（答え）を最終四則演算に入れない
                Else
                    stkota(i + 20) = kot2
                End If
            End If
            If stkota(i + 10) = stkota(i + 20) Then
                stkota(i + 20) = ""
            End If
            If stkota(i) = kot2 Then
                stkota(i + 10) = "" '取消
                stkota(i + 20) = "" '左答え（答え）を最終四則演算に入れない
            End If

        Next
        Gyou2(0, 0, monst(0), 15)
        For j As Integer = 1 To 10

            If (RadioButton5.Checked = True) Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Makes ten problems of the form √p ÷ √q ÷ √r, with p from 2 to 99 and q and r from 2 to 10,
    ''' handled as a single division by √(q·r). For √50 ÷ √2 ÷ √5: c = 10, the common divisor 10
    ''' gives 5 over 1, the product 5 has no square factor, and the answer is √5.
    ''' </summary>
    Public Sub Mon3()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For i As Integer = 1 To 10
            Dim b1, g1, a, b, c, d As Integer
            Dim b2, s2, g2, e, f, b3, k3 As Integer
            Dim mons1, kot2, sk2, sb1, sg2, sb2 As String
            mons1 = ""
            kot2 = ""
            sk2 = ""
            sb1 = ""
            sg2 = ""
            sb2 = ""
            ' Draws again until the radicand b left after removing squares is under 100. s2 keeps
            ' the root taken out, and c keeps the reduced denominator for the answer below.
            Do
                b1 = rnd.Next(2, 100)
                b2 = rnd.Next(2, 11)
                b3 = rnd.Next(2, 11)

                a = b1
                c = b2 * b3
                g1 = 1
                For j As Integer = 1 To 100
                    If (a Mod j = 0) And (c Mod j = 0) Then
                        g1 = j
                    End If
                Next
                a = a / g1
                c = c / g1
                b = a * c
                g2 = 1
                For j As Integer = 1 To 100
                    If (b Mod (j * j) = 0) Then
                        g2 = j
                    End If
                Next
                b = b / g2 / g2
                s2 = g2
            Loop While b >= 100
            mons1 = "&" & b1.ToString & "&" & "÷" & "&" & b2.ToString & "&" & "÷" & "&" & b3.ToString & "&"
            ' The root taken out is reduced against the denominator only, because the radicand b
            ' already has no square factor.
            a = s2
            g1 = 1
            For j As Integer = 1 To 100
                If (a Mod j = 0) And (c Mod j = 0) Then
                    g1 = j
                End If
            Next

            a = a / g1
            c = c / g1 '分母と分子を素数の最大公約数で約分をする。
            If (c = 1) Then
                If b = 1 Then
                    kot2 = a.ToString
                Else
                    If (a = 1) Then
                        kot2 = "&" & b.ToString & "&"
                    Else
                        kot2 = a.ToString & "&" & b.ToString & "&"
                    End If
                End If
            Else
                If b = 1 Then
                    kot2 = "#" & a.ToString & "/" & c.ToString & "#"
                Else
                    If a = 1 Then
                        kot2 = "#" & "√" & b.ToString & "/" & c.ToString & "#"
                    Else
                        kot2 = "#" & a.ToString & "√" & b.ToString & "/" & c.ToString & "#"
                    End If

                End If
            End If
            monst(i) = mons1
            mkota(i) = kot2
            ' a and c are recomputed from the original numbers because the answer code above
            ' overwrote them.
            a = b1
            c = b2 * b3
            g1 = 1
            For j As Integer = 1 To 100
                If (a Mod j = 0) And (c Mod j = 0) Then
                    g1 = j
                End If
            Next
            a = a / g1
            c = c / g1 '分母と分子を素数の最大公約数で約分をする。
            ' Step one is the reduced fraction under one root, or the root of a alone when c is 1.
            ' In the √50 example this is the root of 5, which equals the answer, so the later
            ' steps end up blank.
            stkota(i) = "¶" & "#" & a.ToString & "/" & c.ToString & "#"
            If (c = 1) Then
                stkota(i) = "&" & a.ToString & "&"
            End If
            ' Step two takes squares out of the numerator (d outside, e inside) and the
            ' denominator (f outside, k3 inside). Empty text stands for 1, but when both parts of
            ' one side are 1, the text "1" is used so that side is not blank.
            g1 = 1
            For j As Integer = 1 To 10
                If (a Mod (j * j) = 0) Then
                    g1 = j
                End If
            Next

            d = g1
            e = a / g1 / g1
            If d = 1 Then
                sk2 = "" '1√1を計算できないため
            Else
                sk2 = d.ToString
            End If
            If (e = 1) Then
                sg2 = ""
                If (d = 1) Then
                    sg2 = "1"
                End If
            Else
                sg2 = "√" & e.ToString
            End If
            g1 = 1
            For j As Integer = 1 To 10
                If (c Mod (j * j) = 0) Then
                    g1 = j
                End If
            Next
            f = g1
            k3 = c / g1 / g1
            If (f = 1) Then
                sb1 = ""
            Else
                sb1 = f.ToString
            End If
            If (k3 = 1) Then
                sb2 = ""
                If (f = 1) Then
                    sb2 = "1"
                End If
            Else
                sb2 = "√" & k3.ToString
            End If
            ' The blocks that follow narrow this form. A denominator without a root drops the
            ' wrapper; a denominator of plain 1 leaves the coefficient and root; and a numerator
            ' that is also plain leaves only the coefficient. Each later match overwrites the
            ' earlier one.
            stkota(i + 10) = "Þ" & "#" & sk2 & sg2 & "/" & sb1 & sb2 & "#" & "Ý"
            If (k3 = 1) Then
                If (f <> 1) Then    '分子分母の√内が1にならないため
                    stkota(i + 10) = "#" & sk2 & sg2 & "/" & sb1 & sb2 & "#"
                End If
            End If
            If (k3 = 1) Then
                If (f = 1) Then
                    stkota(i + 10) = sk2 & "&" & e.ToString & "&"
                End If
            End If
            If k3 = 1 Then
                If f = 1 Then
                    If e = 1 Then
                        stkota(i + 10) = sk2
                    End If
                End If
            End If
            If (stkota(i) = kot2) Then
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
            ' Step three is set to the answer and blanked when step two already matches it. When
            ' step two merely repeats step one, the answer replaces step two. The last check runs
            ' after all of these, so a step one equal to the answer always ends with steps two and
            ' three empty.
            stkota(i + 20) = kot2
            If stkota(i + 10) = kot2 Then
                stkota(i + 20) = ""
            End If
            If stkota(i) = stkota(i + 10) Then
                stkota(i + 10) = kot2
                stkota(i + 20) = ""
            End If
            If (stkota(i) = kot2) Then
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10

            If (RadioButton5.Checked = True) Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）

            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Makes ten problems with three roots, each from 2 to 20, written as either √p ÷ √q × √r or √p
    ''' × √r ÷ √q with equal chance. Both orders have the same value, computed as √(p·r) ÷ √q, and
    ''' the answer and steps follow the same scheme as the three-number division above.
    ''' </summary>
    Public Sub mon4()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For i As Integer = 1 To 10
            Dim b1, g1, a, b, c, d As Integer
            Dim b2, s2, g2, e, f, b3 As Integer
            Dim mons1, kot2, sg1, sg2, sb1, sb2 As String
            mons1 = ""
            kot2 = ""
            sg2 = ""
            sb2 = ""
            sg1 = ""
            sb1 = ""
            ' The product p·r is at most 400 while q is at most 20, so a common-divisor search up
            ' to 20 is enough. Draws repeat until the simplified radicand is under 100.
            Do
                b1 = rnd.Next(2, 21)
                b2 = rnd.Next(2, 21)
                b3 = rnd.Next(2, 21)

                a = b1 * b3
                c = b2
                g1 = 1
                For j As Integer = 1 To 20
                    If (a Mod j = 0) And (c Mod j = 0) Then
                        g1 = j
                    End If
                Next
                a = a / g1
                c = c / g1
                b = a * c
                g2 = 1
                For j As Integer = 1 To 100
                    If (b Mod (j * j) = 0) Then
                        g2 = j
                    End If
                Next
                b = b / g2 / g2
                s2 = g2
            Loop While b >= 100
            ' Next(0, 2) returns 0 or 1, so each order appears about half the time; only the
            ' displayed text changes.
            If rnd.Next(0, 2) < 1 Then
                mons1 = "&" & b1.ToString & "&" & "÷" & "&" & b2.ToString & "&" & "×" & "&" & b3.ToString & "&"
            Else
                mons1 = "&" & b1.ToString & "&" & "×" & "&" & b3.ToString & "&" & "÷" & "&" & b2.ToString & "&"
            End If

            a = s2
            g1 = 1
            For j As Integer = 1 To 100
                If (a Mod j = 0) And (c Mod j = 0) Then
                    g1 = j
                End If
            Next

            a = a / g1
            c = c / g1 '分母と分子を素数の最大公約数で約分をする。
            If (c = 1) Then
                If b = 1 Then
                    kot2 = a.ToString
                Else
                    If (a = 1) Then
                        kot2 = "&" & b.ToString & "&"
                    Else
                        kot2 = a.ToString & "&" & b.ToString & "&"
                    End If
                End If
            Else
                If b = 1 Then
                    kot2 = "#" & a.ToString & "/" & c.ToString & "#"
                Else
                    If a = 1 Then
                        kot2 = "#" & "√" & b.ToString & "/" & c.ToString & "#"
                    Else
                        kot2 = "#" & a.ToString & "√" & b.ToString & "/" & c.ToString & "#"
                    End If

                End If
            End If
            monst(i) = mons1
            mkota(i) = kot2
            ' For example, √6 × √3 ÷ √2 (b1 = 6, b3 = 3, b2 = 2) gives a = 18 and c = 2, and the
            ' common divisor 2 leaves 9 over 1. Step one is the root of 9, and step two takes 3
            ' out, leaving plain 3. Since that matches the answer 3, step three is blanked.
            a = b1 * b3
            c = b2
            g1 = 1
            For j As Integer = 1 To 100
                If (a Mod j = 0) And (c Mod j = 0) Then
                    g1 = j
                End If
            Next
            a = a / g1
            c = c / g1 '分母と分子を素数の最大公約数で約分をする。
            stkota(i) = "¶" & "#" & a.ToString & "/" & c.ToString & "#"
            If (c = 1) Then
                stkota(i) = "&" & a.ToString & "&"
            End If
            g1 = 1
            For j As Integer = 1 To 20
                If (a Mod (j * j) = 0) Then
                    g1 = j
                End If
            Next

            d = g1
            e = a / g1 / g1
            If d = 1 Then
                sg1 = "" '1√1を計算できないため
            Else
                sg1 = d.ToString
            End If
            If (e = 1) Then
                sg2 = ""
                If (d = 1) Then
                    sg2 = "1"
                End If
            Else
                sg2 = "√" & e.ToString
            End If
            g1 = 1
            For j As Integer = 1 To 10
                If (c Mod (j * j) = 0) Then
                    g1 = j
                End If
            Next
            f = g1
            ' b3 is reused here for the denominator's radicand; the problem text was already built
            ' from its original value.
            b3 = c / g1 / g1
            If (f = 1) Then
                sb1 = ""
            Else
                sb1 = f.ToString
            End If
            If (b3 = 1) Then
                sb2 = ""
                If (f = 1) Then
                    sb2 = "1"
                End If
            Else
                sb2 = "√" & b3.ToString
            End If
            stkota(i + 10) = "Þ" & "#" & sg1 & sg2 & "/" & sb1 & sb2 & "#" & "Ý"
            If (b3 = 1) Then
                If (f <> 1) Then    '分子分母の√内が1にならないため
                    stkota(i + 10) = "#" & sg1 & sg2 & "/" & sb1 & sb2 & "#"
                End If
            End If
            If (b3 = 1) Then
                If (f = 1) Then
                    stkota(i + 10) = sg1 & "&" & e.ToString & "&"
                End If
            End If
            If b3 = 1 Then
                If f = 1 Then
                    If e = 1 Then
                        stkota(i + 10) = sg1
                    End If
                End If
            End If
            If (stkota(i) = kot2) Then
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
            ' Uses the same merging rules as the three-number division: a step two equal to the
            ' answer removes step three, a step two repeating step one is replaced by the answer,
            ' and a step one equal to the answer clears both later steps.
            stkota(i + 20) = kot2
            If stkota(i + 10) = kot2 Then
                stkota(i + 20) = ""
            End If
            If stkota(i) = stkota(i + 10) Then
                stkota(i + 10) = kot2
                stkota(i + 20) = ""
            End If
            If (stkota(i) = kot2) Then
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)

        For j As Integer = 1 To 10

            If (RadioButton5.Checked = True) Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 30) '文字列表示したいとき（┐ピクチャボックスはgに置き換える）
            End If
        Next
        PictureBox1.Image = img
    End Sub

End Class
