' Builds ten random problems, each pairing a parabola y = k·x^ with a line that cuts it at two
' rational points, and draws the first five on the form's canvas, optionally with their answers.
' Each pass of the Do loop picks k as b1/a1, a positive root r1 = a1x/b1x and a negative root r2 =
' -a2x/b2x. It then derives the line's slope k(r1+r2) and intercept -k·r1·r2, so the line meets
' the parabola exactly at those roots. Accepted problems go into monst (the two equations joined
' by "\"), mkota (the two answer points joined by "\") and stkota (worked steps at offsets 0, 10,
' 20 and 30); rejected candidates are simply redrawn. Fractions are written as
' "#numerator/denominator#" throughout.
Partial Public Class Form141
    Inherits System.Windows.Forms.Form

    Public Sub Mon11()
        ' syoki runs first; the white fill that follows erases whatever a previous problem set
        ' drew in the 600 by 610 area.
        syoki()
        miti(1) = 5
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' monst(0) holds the heading, drawn once above the problems; entries 1 to 10 hold the
        ' problems themselves.
        monst(0) = "次の方程式を解きなさい。"

        Dim kobo, moti As Integer
        Dim ss1, ss2, ss3, ss4, ss5, ktba As String
        Dim a1, b1, c1 As Integer   '(ax+b)(cx+d)の時
        Dim a2, b2, c2 As Integer   '(a+bx)(c+dx)の時
        Dim a4, b4, c4 As Integer   'ax(cx+d)の時
        Dim a5, b5, c5 As Integer   'ax(a+bx)の時
        Dim a6, b6, c6 As Integer   'ax(a+bx)の時

        Dim hhh, jjj As Integer
        Dim gcd, lcm, g1, l1 As Integer
        Dim i, j As Integer
        Dim n As Integer
        Dim p, jj As Integer
        Dim c, yurei As Integer
        Dim x(3, 13), y(3, 13), xx(3, 13), yy(3, 13) As Integer
        Dim s1, s2, s3, s4, s5 As String
        Dim ss As String
        Dim ii As Integer
        Dim hh As Integer
        Dim za, zb As Integer
        Dim bunbo, bunsi1, bunsi2, bunsi3 As Integer

        Dim ssx, ttx, ss1x, ss2x, ss3x, ss4x, ss5x, ktbax As String
        Dim a1x, b1x, c1x As Integer   '(ax+b)(cx+d)の時
        Dim a2x, b2x, c2x As Integer   '(a+bx)(c+dx)の時
        Dim a4x, b4x, c4x As Integer   'ax(cx+d)の時
        Dim a5x, b5x, c5x As Integer   'ax(a+bx)の時
        Dim a6x, b6x, c6x As Integer   'ax(a+bx)の時

        Dim bbc1, bbc2 As Integer
        Dim bbc As Integer
        Dim ttt, p1 As Integer
        Dim chk As Integer 'マイナスじゃないか調べる



        ii = 1
        Do
            ss1 = ""
            ss2 = ""
            ss3 = ""
            ss4 = ""
            ss5 = ""
            ktba = ""
            ss1x = ""
            ss2x = ""
            ss4x = ""
            ktbax = ""
            ssx = ""
            ttx = ""

            ' Picks the parabola coefficient k = b1/a1. Case 0 gives an integer 1–9, case 1 gives
            ' 1/a1 with a1 from 2 to 10, and case 2 gives a fraction reduced to lowest terms.
            ' Since both parts are at most 10, one pass of the divisor search finds their full
            ' common factor, e.g. 6/4 becomes 3/2.
            Select Case rnd.Next(0, 3) '3
                Case 0                                                                                 'Aが小数になる
                    b1 = rnd.Next(1, 10)
                    a1 = 1

                Case 1                                                                                 'Bが小数になる
                    b1 = 1
                    a1 = rnd.Next(2, 11)
                Case 2 '分数になる
                    b1 = rnd.Next(1, 11)
                    a1 = rnd.Next(1, 11)
                    hhh = b1
                    jjj = a1
                    gcd = 1
                    ' Divisor search used throughout the method: it keeps the largest i from 1 to
                    ' 10 that divides both values. With a zero numerator, 0 Mod i is 0, so gcd
                    ' becomes the largest divisor of the other value up to 10.
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    b1 = hhh / gcd
                    a1 = jjj / gcd
            End Select

            ' Chooses the positive root r1 = a1x/b1x with weights 5:3:2. Cases 0–4 give an integer
            ' 1–9, cases 5–7 a unit fraction 1/b1x, and cases 8–9 a reduced fraction. ttx gets the
            ' matching factor, ss1x the x answer and ssx the y answer k·r1^2.
            Select Case rnd.Next(0, 10)
                Case 0 To 4 '小数にする
                    'sxを求める
                    a1x = rnd.Next(1, 10)
                    b1x = 1

                    ss1x = "x=" + a1x.ToString
                    ttx = "(x-" + a1x.ToString + ")"
                    ' y = k·r1^2 = b1·a1x^2/a1 because b1x is 1; e.g. k=2 and a1x=3 give 18/1,
                    ' shown as "y=18".
                    hhh = (a1x * a1x) * b1
                    jjj = a1
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    If jjj = 1 Then
                        ssx = "y=" + hhh.ToString
                    Else
                        ssx = "y=#" + hhh.ToString + "/" + jjj.ToString + "#"
                    End If

                Case 5 To 7 '分数にする
                    a1x = 1

                    b1x = rnd.Next(2, 11)
                    ss1x = "x=#1/" + b1x.ToString + "#"
                    ttx = "(" + b1x.ToString + "x-1)"
                    hhh = b1
                    ' With r1 = 1/b1x, y = b1/(a1·b1x^2); e.g. k=1 and b1x=4 give "y=#1/16#".
                    jjj = (a1 * b1x) * b1x
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    If jjj = 1 Then
                        ssx = "y=" + hhh.ToString
                    Else
                        ssx = "y=#" + hhh.ToString + "/" + jjj.ToString + "#"
                    End If
                Case 8 To 9 '分数になる
                    a1x = rnd.Next(1, 11)
                    b1x = rnd.Next(1, 11)
                    hhh = a1x
                    jjj = b1x
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    a1x = hhh / gcd
                    b1x = jjj / gcd
                    If b1x = 1 Then
                        ss1x = "x=" + a1x.ToString
                        ttx = "(x-" + a1x.ToString + ")"
                    Else
                        ss1x = "x=#" + a1x.ToString + "/" + b1x.ToString + "#"
                        ttx = "(" + b1x.ToString + "x-" + a1x.ToString + ")"
                    End If

                    ' Numerator and denominator here can reach 1000, and the search only tries
                    ' divisors up to 10. It is therefore run three times to strip larger shared
                    ' factors step by step; e.g. 100/200 becomes 10/20 and then 1/2.
                    hhh = (b1 * a1x) * a1x
                    jjj = (a1 * b1x) * b1x
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    If jjj = 1 Then
                        ssx = "y=" + hhh.ToString
                    Else
                        ssx = "y=#" + hhh.ToString + "/" + jjj.ToString + "#"
                    End If
            End Select

            ' Second root, mirrored: r2 = -a2x/b2x, with the factor ss2x written "(b2x x+a2x)" and
            ' the x answer ss4x carrying the minus sign. Because y is k·r2^2, the same positive
            ' formulas apply as for r1.
            Select Case rnd.Next(0, 10)
                Case 0 To 4 '小数にする
                    a2x = rnd.Next(1, 10)
                    b2x = 1

                    ss4x = "x=-" + a2x.ToString
                    ss2x = "(x+" + a2x.ToString + ")"

                    hhh = (a2x * a2x) * b1
                    jjj = a1
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    If jjj = 1 Then
                        ktbax = "y=" + hhh.ToString
                    Else
                        ktbax = "y=#" + hhh.ToString + "/" + jjj.ToString + "#"
                    End If

                Case 5 To 7 '分数にする
                    a2x = 1

                    b2x = rnd.Next(2, 11)
                    ss4x = "x=-#1/" + b2x.ToString + "#"
                    ss2x = "(" + b2x.ToString + "x+1)"
                    hhh = b1
                    jjj = (a1 * b2x) * b2x
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    If jjj = 1 Then
                        ktbax = "y=" + hhh.ToString
                    Else
                        ktbax = "y=#" + hhh.ToString + "/" + jjj.ToString + "#"
                    End If
                Case 8 To 9 '分数になる
                    a2x = rnd.Next(1, 11)
                    b2x = rnd.Next(1, 11)
                    hhh = a2x
                    jjj = b2x
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    a2x = hhh / gcd
                    b2x = jjj / gcd

                    If b2x = 1 Then
                        ss4x = "x=-" + a2x.ToString
                        ss2x = "(x+" + a2x.ToString + ")"
                    Else
                        ss4x = "x=-#" + a2x.ToString + "/" + b2x.ToString + "#"
                        ss2x = "(" + b2x.ToString + "x+" + a2x.ToString + ")"
                    End If


                    hhh = (a2x * a2x) * b1
                    jjj = (b2x * b2x) * a1
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd
                    gcd = 1
                    For i = 1 To 10
                        If hhh Mod i = 0 And jjj Mod i = 0 Then
                            gcd = i
                        End If
                    Next
                    hhh = hhh / gcd
                    jjj = jjj / gcd

                    If jjj = 1 Then
                        ktbax = "y=" + hhh.ToString
                    Else
                        ktbax = "y=#" + hhh.ToString + "/" + jjj.ToString + "#"
                    End If
            End Select

            ' Parabola text: the coefficient is omitted when k is 1, written as an integer when a1
            ' is 1, and otherwise written as a fraction. stkota(ii) starts as this term without
            ' "y=", the first step of rearranging the problem to k·x^ - m·x - c = 0.
            If a1 = 1 Then '問題文の左側を求める
                If b1 = 1 Then
                    ss1 = "y=x^"
                Else
                    ss1 = "y=" + b1.ToString + "x^"
                End If
            Else
                ss1 = "y=#" + b1.ToString + "/" + a1.ToString + "#x^"
            End If

            stkota(ii) = ss1.Replace("y=", "")

            'ss5を求める
            hhh = b1 * (a1x * b2x - a2x * b1x)
            ' Slope m = k(r1+r2) = b1(a1x·b2x − a2x·b1x)/(a1·b1x·b2x). It is written into ss5 as
            ' is and into stkota(ii) with its sign flipped, since the step moves it to the left
            ' side. Slopes of 1, −1 and 0 get special text, so no "1x" or "0x" appears.
            jjj = a1 * b1x * b2x
            gcd = 1
            For i = 1 To 10
                If hhh Mod i = 0 And jjj Mod i = 0 Then
                    gcd = i
                End If
            Next
            hhh = hhh / gcd
            jjj = jjj / gcd
            gcd = 1
            For i = 1 To 10
                If hhh Mod i = 0 And jjj Mod i = 0 Then
                    gcd = i
                End If
            Next
            hhh = hhh / gcd
            jjj = jjj / gcd
            gcd = 1
            For i = 1 To 10
                If hhh Mod i = 0 And jjj Mod i = 0 Then
                    gcd = i
                End If
            Next
            hhh = hhh / gcd
            jjj = jjj / gcd
            If jjj = 1 Then
                If hhh = 1 Then
                    ss5 = "y=x"
                    stkota(ii) = stkota(ii) + "-x"
                Else
                    If hhh = -1 Then
                        ss5 = "y=-x"
                        stkota(ii) = stkota(ii) + "+x"
                    Else
                        ' hhh of 0 means r1 = −r2, so the line has no x term and ss5 stays "y=".
                        ' The intercept below is then appended without a leading "+".
                        If hhh = 0 Then
                            ss5 = "y="
                            stkota(ii) = stkota(ii)

                        Else
                            ss5 = "y=" + hhh.ToString + "x"
                            If hhh < 0 Then
                                stkota(ii) = stkota(ii) + "+" + (-1 * hhh).ToString + "x"
                            Else
                                stkota(ii) = stkota(ii) + "-" + hhh.ToString + "x"
                            End If
                        End If
                    End If
                End If
            Else
                If hhh = 0 Then
                    ss5 = "y="
                    stkota(ii) = stkota(ii)
                Else
                    If hhh < 0 Then

                        ss5 = "y=-#" + (-1 * hhh).ToString + "/" + jjj.ToString + "#x"
                        stkota(ii) = stkota(ii) + "+#" + (-1 * hhh).ToString + "/" + jjj.ToString + "#x"
                    Else
                        ss5 = "y=#" + hhh.ToString + "/" + jjj.ToString + "#x"
                        stkota(ii) = stkota(ii) + "-#" + hhh.ToString + "/" + jjj.ToString + "#x"
                    End If
                End If
            End If
            ' The slope's reduced numerator and denominator are kept for the size test that
            ' decides whether the candidate is accepted.
            bunsi1 = hhh
            bunbo = jjj

            ' Intercept c = −k·r1·r2 = b1·a1x·a2x/(a1·b1x·b2x). Every factor is positive, so c is
            ' always added in ss5 and always subtracted in stkota(ii). Example: k=1, r1=2 and
            ' r2=−3 give slope −1 and c=6, hence "y=-x+6" and "x^+x-6".
            hhh = b1 * a1x * a2x
            jjj = a1 * b1x * b2x
            gcd = 1
            For i = 1 To 10
                If hhh Mod i = 0 And jjj Mod i = 0 Then
                    gcd = i
                End If
            Next
            hhh = hhh / gcd
            jjj = jjj / gcd
            gcd = 1
            For i = 1 To 10
                If hhh Mod i = 0 And jjj Mod i = 0 Then
                    gcd = i
                End If
            Next
            hhh = hhh / gcd
            jjj = jjj / gcd
            gcd = 1
            For i = 1 To 10
                If hhh Mod i = 0 And jjj Mod i = 0 Then
                    gcd = i
                End If
            Next
            hhh = hhh / gcd
            jjj = jjj / gcd
            If ss5 = "y=" Then
                If jjj = 1 Then
                    ss5 = ss5 + hhh.ToString
                    stkota(ii) = stkota(ii) + "-" + hhh.ToString
                Else
                    ss5 = ss5 + "#" + hhh.ToString + "/" + jjj.ToString + "#"
                    stkota(ii) = stkota(ii) + "-#" + hhh.ToString + "/" + jjj.ToString + "#"
                End If
            Else
                If jjj = 1 Then
                    ss5 = ss5 + "+" + hhh.ToString
                    stkota(ii) = stkota(ii) + "-" + hhh.ToString
                Else
                    ss5 = ss5 + "+#" + hhh.ToString + "/" + jjj.ToString + "#"
                    stkota(ii) = stkota(ii) + "-#" + hhh.ToString + "/" + jjj.ToString + "#"
                End If

            End If
            'mon変数に代入

            If jjj < 21 And Math.Abs(hhh) < 50 And Math.Abs(bunsi1) < 21 And Math.Abs(bunbo) < 50 Then

                ' Reaching here means the intercept's denominator is below 21, its numerator's
                ' magnitude below 50, the slope's numerator magnitude below 21 and its denominator
                ' below 50. Otherwise ii stays the same and the loop draws a new candidate.
                stkota(ii) = stkota(ii) + "=0"

                ' stkota(ii+10) is the equation multiplied through to integers: (b1x x − a1x)(b2x
                ' x + a2x) expands to b1x·b2x x^ + (a2x·b1x − a1x·b2x)x − a1x·a2x. chk is that
                ' middle coefficient, and its cases avoid "1x", "+-" and a zero term.
                If b2x * b1x = 1 Then
                    stkota(ii + 10) = "x^"
                Else
                    stkota(ii + 10) = (b2x * b1x).ToString + "x^"
                End If

                chk = a2x * b1x - a1x * b2x
                Select Case chk
                    Case Is < -1
                        stkota(ii + 10) = stkota(ii + 10) + (a2x * b1x - a1x * b2x).ToString + "x"
                    Case -1
                        stkota(ii + 10) = stkota(ii + 10) + "-x"
                    Case 0
                        stkota(ii + 10) = stkota(ii + 10)
                    Case 1
                        stkota(ii + 10) = stkota(ii + 10) + "+x"
                    Case Is > 1
                        stkota(ii + 10) = stkota(ii + 10) + "+" + (a2x * b1x - a1x * b2x).ToString + "x"
                End Select

                stkota(ii + 10) = stkota(ii + 10) + "-" + (a2x * a1x).ToString
                stkota(ii + 10) = stkota(ii + 10) + "=0"
                ' stkota(ii+20) holds the factored form and stkota(ii+30) the two roots.
                stkota(ii + 20) = ttx + ss2x + "=0"
                stkota(ii + 30) = ss1x + "，" + ss4x
                'kotae

                ss2 = ss1 + "\" + ss5
                ' ss3 and ss4 each pair an x with its y; ktba joins the two points with "\" so the
                ' drawing loop can split them again.
                ss3 = ss1x + "，" + ssx
                ss4 = ss4x + "，" + ktbax
                ktba = ss3 + "\" + ss4

                ' When the integer form matches the rearranged one, the repeated step is dropped
                ' by moving the factored form and the roots up one slot. For example, k=1 with
                ' roots 2 and −3 gives "x^+x-6=0" in both.
                If stkota(ii) = stkota(ii + 10) Then
                    stkota(ii + 10) = stkota(ii + 20)
                    stkota(ii + 20) = stkota(ii + 30)
                End If


                'kotaeここまで

                monst(ii) = ss2
                ' mkota(ii) keeps the answers at the same index as the problem in monst(ii).
                mkota(ii) = ktba

                ii = ii + 1
                ' The loop exits only after ten problems are accepted; stkota is indexed up to
                ' ii+30, i.e. 40.
                If ii > 10 Then
                    Exit Do
                End If
            End If

        Loop

        ' The heading is drawn at the top-left corner.
        Gyou2(0, 0, monst(0), 15)
        ' Only problems 1 to 5 are drawn; problems 6 to 10 stay in monst, mkota and stkota.
        For kobo = 1 To 5


            'monstを分ける

            ss = monst(kobo)
            ' Splits at the "\" that the loop placed between the two equations; ss1 and ss5 are
            ' reused here as display text.
            moti = ss.IndexOf("\")
            ss1 = ss.Substring(0, moti)
            ss5 = ss.Substring(moti + 1)

            'mkotaを分ける

            ss = mkota(kobo)
            moti = ss.IndexOf("\")
            ss3 = ss.Substring(0, moti)
            ss4 = ss.Substring(moti + 1)


            'kaku
            If RadioButton5.Checked = True Then
                ' Each problem takes a 110-unit band starting at y 55, with the parabola on the
                ' first line and the line equation 55 below it. With RadioButton5 checked, the two
                ' answer points go beside them at x 350.
                Gyou2(0, 110 * (kobo - 1) + 55, "(" + kobo.ToString + ")", 30)
                Gkakko(60, 110 * (kobo - 1) + 65, 150)
                Gyou2(80, 110 * (kobo - 1) + 55, ss1, 30)
                Gyou2(80, 110 * (kobo - 1) + 110, ss5, 30)
                Gyou2(350, 110 * (kobo - 1) + 55, ss3, 30)
                Gyou2(350, 110 * (kobo - 1) + 110, ss4, 30)
            Else
                ' Without RadioButton5 checked, only the number and the two equations are drawn.
                Gyou2(0, 110 * (kobo - 1) + 55, "(" + kobo.ToString + ")", 30)
                Gkakko(60, 110 * (kobo - 1) + 65, 150)
                Gyou2(80, 110 * (kobo - 1) + 55, ss1, 30)
                Gyou2(80, 110 * (kobo - 1) + 110, ss5, 30)
            End If
        Next

        ' Assigning img to PictureBox1 shows the drawn page.
        PictureBox1.Image = img


    End Sub
End Class
