' Generates and draws a sheet of ten quadratic equations, and each Mon routine builds one kind.
' Every routine calls syoki, sets miti(1) to 3 and clears a 600×610 area of g. A loop of ten then
' puts the question text in monst(z) and the answer text in mkota(z), written with the ^, &, # and
' Æ markers that Gyou2 draws. Mon6 through Mon9 also store the working for problem z in stkota(z),
' stkota(z+10), stkota(z+20) and stkota(z+30). After the loop the heading monst(0) and the
' questions are drawn, answers are added when RadioButton5 is checked, and img is shown in
' PictureBox1.
Partial Public Class Form141
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds (p+q+r)^−s(p+q−t)−N·b=0 with N = 4, 7 or 10. In stkota(z) the working splits the
    ''' constant as b + (N−1)·b − N·b, so the constants cancel. That leaves the factored form
    ''' (p+q)(p+q−r)=0 in stkota(z+10), whose two roots are the answer v.
    ''' </summary>
    Sub Mon6()   ',解の公式、実数解を求める
        syoki()
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"

        For z = 1 To 10
            Dim a As Integer, b As Integer, p As String, q As String, r As String, s As String
            Dim t As String, u As String, v As String
            p = "" : q = "" : r = "" : s = "" : t = "" : u = "" : v = ""

            Select Case rnd.Next(0, 3)
                Case 0 : p = "x"
                Case 1 : p = "y"
                Case 2 : p = "a"
            End Select

            ' Draws again until a and b differ, so q and r never show the same value; both come
            ' from {1,2,3,5,6,7}.
            Do
                Select Case rnd.Next(0, 6)
                    Case 0 : a = 1
                    Case 1 : a = 2
                    Case 2 : a = 3
                    Case 3 : a = 5
                    Case 4 : a = 6
                    Case 5 : a = 7
                End Select
                Select Case rnd.Next(0, 6)
                    Case 0 : b = 1
                    Case 1 : b = 2
                    Case 2 : b = 3
                    Case 3 : b = 5
                    Case 4 : b = 6
                    Case 5 : b = 7
                End Select
            Loop Until a <> b

            ' A value of 1 is written plainly, any other is wrapped in & markers, and s puts the
            ' factor 3 in front of r.
            If a = 1 Then q = "1" Else q = "&" & a.ToString & "&"
            If b = 1 Then r = "1" : s = "3" Else r = "&" & b.ToString & "&" : s = "3&" & b.ToString & "&"

            ' The three cases differ only in t (the r term once, twice or three times) and in the
            ' matching N. For example, b = 2 in case 1 gives t = "2&2&", a final constant of 14,
            ' and "+12-14" in stkota(z), since 7·2−2 = 12.
            Select Case rnd.Next(0, 3)
                Case 0 : If b = 1 Then t = "1" Else t = "&" & b.ToString & "&"
                    u = "(" & p & "+" & q & "+" & r & ")^" & "-" & s & "(" & p & "+" & q & "-" & t & ")" & "-" & (4 * b).ToString & "=0" : If b = 1 Then stkota(z) = "(" & p & "+" & q & ")^" & "+2(" & p & "+" & q & ")+" & b.ToString & "-" & s & "(" & p & "+" & q & ")+" & (4 * b - b).ToString & "-" & (4 * b).ToString & "=0" Else stkota(z) = "(" & p & "+" & q & ")^" & "+2" & r & "(" & p & "+" & q & ")+" & b.ToString & "-" & s & "(" & p & "+" & q & ")+" & (4 * b - b).ToString & "-" & (4 * b).ToString & "=0"
                Case 1 : If b = 1 Then t = "2" Else t = "2&" & b.ToString & "&"
                    u = "(" & p & "+" & q & "+" & r & ")^" & "-" & s & "(" & p & "+" & q & "-" & t & ")" & "-" & (7 * b).ToString & "=0" : If b = 1 Then stkota(z) = "(" & p & "+" & q & ")^" & "+2(" & p & "+" & q & ")+" & b.ToString & "-" & s & "(" & p & "+" & q & ")+" & (7 * b - b).ToString & "-" & (7 * b).ToString & "=0" Else stkota(z) = "(" & p & "+" & q & ")^" & "+2" & r & "(" & p & "+" & q & ")+" & b.ToString & "-" & s & "(" & p & "+" & q & ")+" & (7 * b - b).ToString & "-" & (7 * b).ToString & "=0"
                Case 2 : If b = 1 Then t = "3" Else t = "3&" & b.ToString & "&"
                    u = "(" & p & "+" & q & "+" & r & ")^" & "-" & s & "(" & p & "+" & q & "-" & t & ")" & "-" & (10 * b).ToString & "=0" : If b = 1 Then stkota(z) = "(" & p & "+" & q & ")^" & "+2(" & p & "+" & q & ")+" & b.ToString & "-" & s & "(" & p & "+" & q & ")+" & (10 * b - b).ToString & "-" & (10 * b).ToString & "=0" Else stkota(z) = "(" & p & "+" & q & ")^" & "+2" & r & "(" & p & "+" & q & ")+" & b.ToString & "-" & s & "(" & p & "+" & q & ")+" & (10 * b - b).ToString & "-" & (10 * b).ToString & "=0"
            End Select
            v = p & "=-" & q & ", " & p & "=" & r & "-" & q

            monst(z) = u : mkota(z) = v
            stkota(z + 10) = "(" & p & "+" & q & ")(" & p & "+" & q & "-" & r & ")=0"
            stkota(z + 20) = v : stkota(z + 30) = ""
        Next

        ' Only the first five of the ten generated problems are drawn, 110 pixels apart; each
        ' answer sits at x = 300, 55 pixels below its question.
        Gyou2(0, 0, monst(0), 15)

        For z = 1 To 5
            If RadioButton5.Checked = True Then
                Gyou2(0, 110 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30) : Gyou2(300, 110 * (z - 1) + 110, mkota(z), 30)
            Else
                Gyou2(0, 110 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30)
            End If

        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' The question is w^ = b^ + a^ in one of two layouts, with a and b from 1 to 20. The answer
    ''' splits r = a·a + b·b (at most 800) into q·q·p, where p has no square factor.
    ''' </summary>
    Sub Mon7()   ',平方数の計算
        syoki()
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"

        For z = 1 To 10
            Dim a As Integer, b As Integer, p As Integer, q As Integer, r As Integer
            Dim s As String, t As String, u As String, v As String, w As String
            s = "" : t = "" : u = "" : v = "" : w = ""
            Select Case rnd.Next(0, 3)
                Case 0 : w = "x"
                Case 1 : w = "y"
                Case 2 : w = "a"
            End Select
            b = rnd.Next(1, 21) : a = rnd.Next(1, 21)
            ' Half the time the question is posed as w^−b^=a^ and stkota(z) holds the rearranged
            ' form; otherwise the question is already rearranged and stkota(z) is empty.
            If rnd.Next(0, 2) < 1 Then
                u = w & "^-" & b.ToString & "^=" & a.ToString & "^" : stkota(z) = w & "^=" & b.ToString & "^" & "+" & a.ToString & "^"
            Else
                u = w & "^=" & b.ToString & "^" & "+" & a.ToString & "^" : stkota(z) = ""
            End If
            r = a * a + b * b
            ' Keeps the largest k whose square divides r; with r ≤ 800, k is at most 28. Example:
            ' a = 2, b = 4 gives r = 20 and k = 2, so q = 2 and p = 20/2/2 = 5.
            p = 1 : For k = 1 To 400 : If r Mod (k * k) = 0 Then p = k
            Next
            ' Dividing r by p twice is exact because p·p divides r, so the Integer result loses
            ' nothing.
            q = p : p = r / p / p
            ' Leaves out whichever part is 1. r = 25 (a = 3, b = 4) gives q = 5, p = 1 and "w=Æ5",
            ' while r = 20 gives "w=Æ2&5&".
            If p = 1 Then v = w & "=Æ" & q.ToString Else If q = 1 Then v = w & "=Æ" & "&" & p.ToString & "&" Else v = w & "=Æ" & q.ToString & "&" & p.ToString & "&"


            monst(z) = u
            mkota(z) = v
            ' The working goes from the squared values b·b and a·a, to their sum r, to the
            ' simplified answer.
            stkota(z + 10) = w & "^=" & (b * b).ToString & "+" & (a * a).ToString
            stkota(z + 20) = w & "^=" & r.ToString : stkota(z + 30) = v

        Next

        Gyou2(0, 0, monst(0), 15)

        ' All ten problems are drawn 55 pixels apart, each answer at x = 400 on the same row as
        ' its question.
        For z = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30) : Gyou2(400, 55 * (z - 1) + 55, mkota(z), 30)
            Else
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Built like Mon7, but a and b each appear inside "(&amp;…&amp;)^" and r is the plain sum a +
    ''' b. The working therefore has one fewer step, and stkota(z+30) is left empty.
    ''' </summary>
    Sub Mon8()   ',平方数の計算
        syoki()
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"

        For z = 1 To 10
            Dim a As Integer, b As Integer, p As Integer, q As Integer, r As Integer
            Dim s As String, t As String, u As String, v As String, w As String
            s = "" : t = "" : u = "" : v = "" : w = ""
            Select Case rnd.Next(0, 3)
                Case 0 : w = "x"
                Case 1 : w = "y"
                Case 2 : w = "a"
            End Select
            b = rnd.Next(1, 21) : a = rnd.Next(1, 21)
            If rnd.Next(0, 2) < 1 Then
                u = w & "^-(&" & b.ToString & "&)^=(&" & a.ToString & "&)^" : stkota(z) = w & "^=(&" & b.ToString & "&)^" & "+(&" & a.ToString & "&)^"
            Else
                u = w & "^=(&" & b.ToString & "&)^" & "+(&" & a.ToString & "&)^" : stkota(z) = ""
            End If
            r = a + b
            ' r is at most 40, so k stays at most 6. Example: a = 3, b = 5 gives r = 8, q = 2 and
            ' p = 2.
            p = 1 : For k = 1 To 400 : If r Mod (k * k) = 0 Then p = k
            Next
            q = p : p = r / p / p
            If p = 1 Then v = w & "=Æ" & q.ToString Else If q = 1 Then v = w & "=Æ" & "&" & p.ToString & "&" Else v = w & "=Æ" & q.ToString & "&" & p.ToString & "&"


            monst(z) = u
            mkota(z) = v
            stkota(z + 10) = w & "^=" & r.ToString
            stkota(z + 20) = v : stkota(z + 30) = ""

        Next

        Gyou2(0, 0, monst(0), 15)

        For z = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30) : Gyou2(400, 55 * (z - 1) + 55, mkota(z), 30)
            Else
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Mixes both forms: b is squared plainly and a sits inside "(&amp;…&amp;)^", so r = b·b + a,
    ''' at most 420. Two layouts move one term to the left side; the third gives the rearranged form
    ''' directly and leaves stkota(z) empty.
    ''' </summary>
    Sub Mon9()   ',平方数の計算
        syoki()
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"

        For z = 1 To 10
            Dim a As Integer, b As Integer, p As Integer, q As Integer, r As Integer
            Dim s As String, t As String, u As String, v As String, w As String
            s = "" : t = "" : u = "" : v = "" : w = ""
            Select Case rnd.Next(0, 3)
                Case 0 : w = "x"
                Case 1 : w = "y"
                Case 2 : w = "a"
            End Select
            b = rnd.Next(1, 21) : a = rnd.Next(1, 21)
            Select Case rnd.Next(0, 3)
                Case 0 : u = w & "^-" & b.ToString & "^=" & "(&" & a.ToString & "&)^" : stkota(z) = w & "^=" & b.ToString & "^+(&" & a.ToString & "&)^"
                Case 1 : u = w & "^-(&" & a.ToString & "&)^=" & b.ToString & "^" : stkota(z) = w & "^=" & b.ToString & "^+(&" & a.ToString & "&)^"
                Case 2 : u = w & "^=" & b.ToString & "^+(&" & a.ToString & "&)^" : stkota(z) = ""
            End Select

            ' Example: b = 2, a = 5 gives r = 9, q = 3, p = 1 and "w=Æ3".
            r = b * b + a
            p = 1 : For k = 1 To 400 : If r Mod (k * k) = 0 Then p = k
            Next
            q = p : p = r / p / p
            If p = 1 Then v = w & "=Æ" & q.ToString Else If q = 1 Then v = w & "=Æ" & "&" & p.ToString & "&" Else v = w & "=Æ" & q.ToString & "&" & p.ToString & "&"


            monst(z) = u
            mkota(z) = v
            stkota(z + 10) = w & "^=" & (b * b).ToString & "+" & a.ToString
            stkota(z + 20) = w & "^=" & r.ToString : stkota(z + 30) = v

        Next

        Gyou2(0, 0, monst(0), 15)

        For z = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30) : Gyou2(400, 55 * (z - 1) + 55, mkota(z), 30)
            Else
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30)
            End If
        Next

        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' The answer treats the question as a(x−b)² = (c+1)x², whose roots are (a·b ±
    ''' |b|·√(a(c+1)))/(a−c−1). h, e, f and i hold those parts, reduced by their common divisor.
    ''' Only monst and mkota are filled here; stkota is not touched.
    ''' </summary>
    Sub Mon10()   ',解の公式、実数解を求める
        syoki()
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"

        For z = 1 To 10
            ' This local g hides the form-level g, so inside the loop g is only a scratch integer,
            ' while the FillRectangle above uses the field.
            Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, g As Integer, h As Integer, i As Integer, j As Integer, k As Integer
            Dim p As String, q As String, r As String, s As String, t As String, u As String, v As String, w As String, x As String
            p = "" : q = "" : r = "" : s = "" : t = "" : v = "" : u = "" : w = "" : x = ""

            Select Case rnd.Next(0, 3)
                Case 0 : x = "x"
                Case 1 : x = "y"
                Case 2 : x = "a"
            End Select

            ' a runs from 1 to 19, b from ±1 to ±9 and c from 1 to 9. Requiring a ≠ c+1 keeps the
            ' denominator i = a−c−1 from being zero, and i then lies between −9 and 17.
            Do
                a = rnd.Next(1, 20)
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10)
            Loop Until c + 1 > 0 And a <> c + 1

            ' q holds b with its sign flipped, so the bracket reads (x−b) for either sign of b.
            If b < 0 Then
                q = "+" & (-1 * b).ToString
            Else
                q = "-" & b.ToString
            End If
            If a = 1 Then r = "(" & x & q & ")^" Else r = a.ToString & "(" & x & q & ")^"

            If c = 1 Then s = "" Else s = c.ToString

            u = r & "=" & x & "^" & "+" & s & x & "^"

            ' g = a(c+1) is at most 190, so the search up to 200 covers it. d ends as the root of
            ' the largest square factor, and f = g/d² has no square factor.
            g = a * (c + 1)
            d = 1
            For m = 1 To 200
                If g Mod (m * m) = 0 Then d = m
            Next
            f = g / d / d    'a
            e = d * Math.Abs(b)    'b
            h = a * b    'c
            i = a - c - 1    'g
            ' Negating h and i together makes the denominator positive without changing the pair
            ' of roots, because e is unsigned and taken with ±.
            If i < 0 Then h = -1 * h : i = -1 * i
            d = 1
            ' d becomes the largest common divisor of h, e and i; since |i| ≤ 17, the bound of 100
            ' misses none. Example: a = 8, b = 1, c = 1 gives g = 16, d = 4, f = 1, e = 4, h = 8
            ' and i = 6, reduced by 2 to h = 4, e = 2, i = 3.
            For n = 1 To 100
                If h Mod n = 0 And e Mod n = 0 And i Mod n = 0 Then d = n
            Next
            h = h / d : e = e / d : i = i / d

            ' f = 1 means a(c+1) is a perfect square, so both roots, (h−e)/i and (h+e)/i, are
            ' rational.
            If f = 1 Then
                If i = 1 Then
                    t = x & "=" & (h - e).ToString & "，" & x & "=" & (h + e).ToString
                Else
                    ' Each root is reduced on its own, with the sign placed outside the # markers.
                    ' In the example, (4−2)/3 stays "#2/3#" and (4+2)/3 reduces to 2, giving
                    ' "x=#2/3#，x=2".
                    g = h - e : j = i
                    If j < 0 Then g = -1 * g : j = -1 * j
                    d = 1
                    For k = 1 To 100
                        If g Mod k = 0 And j Mod k = 0 Then d = k
                    Next
                    g = g / d : j = j / d
                    If j = 1 Then
                        t = x & "=" & (g).ToString & "，"
                    Else
                        Select Case g
                            Case Is < 0 : t = x & "=" + ("-#") + Math.Abs(g).ToString + "/" + j.ToString & "#，"
                            Case 0 : t = x & "=0，"
                            Case Is > 0 : t = x & "=#" & Math.Abs(g).ToString & "/" & j.ToString & "#，"
                        End Select
                    End If
                    g = h + e : j = i
                    If j < 0 Then g = -1 * g : j = -1 * j
                    d = 1
                    For k = 1 To 100

                        If g Mod k = 0 And j Mod k = 0 Then d = k
                    Next
                    g = g / d : j = j / d
                    If j = 1 Then
                        t = t & x & "=" & (g).ToString
                    Else
                        Select Case g
                            Case Is < 0 : t = t + x + "=-#" + Math.Abs(g).ToString + "/" + j.ToString + "#"
                            Case 0 : t = t & x & "=0"
                            Case Is > 0 : t = t & x & "=" + "#" + Math.Abs(g).ToString + "/" + j.ToString + "#"
                        End Select
                    End If
                End If

            Else
                ' Otherwise the answer is a single expression h Æ e&f& over i, with e left out
                ' when it is 1 and the # fraction dropped when i is 1. For example, a = 3, b = 2,
                ' c = 1 gives f = 6, e = 2, h = 6, i = 1 and "x=6Æ2&6&".
                If i = 1 Then
                    If e = 1 Then t = x & "=" & h.ToString & "Æ" & "&" & f.ToString & "&" Else t = x & "=" & h.ToString & "Æ" & e.ToString & "&" & f.ToString & "&"
                Else
                    If e = 1 Then t = x & "=#" & h.ToString & "Æ" & "&" & f.ToString & "&" & "/" & i.ToString & "#" Else t = x & "=#" & h.ToString & "Æ" & e.ToString & "&" & f.ToString & "&" & "/" & i.ToString & "#"
                End If
            End If
            monst(z) = u : mkota(z) = t
        Next

        Gyou2(0, 0, monst(0), 15)

        For z = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30) : Gyou2(400, 55 * (z - 1) + 55, mkota(z), 30)
            Else
                Gyou2(0, 55 * (z - 1) + 55, "(" & z.ToString & ") " & monst(z), 30)
            End If

        Next
        PictureBox1.Image = img

    End Sub

End Class
