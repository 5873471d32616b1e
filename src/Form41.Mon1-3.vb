' Generates ten random polynomial-expansion drill problems per call and draws them onto a shared
' image, with or without answers. Each of Mon1, Mon2 and Mon3 first calls syoki to reset the
' worked-step table and picks random coefficients, integer or reduced fractions. It then writes
' the problem text into monst, the fully expanded answer into mkota, and two working lines plus
' the final answer into stkota. Finally it draws every line through Gyou2 and assigns img to
' PictureBox1. Mon1 expands n(x+b)(x+a) minus a squared binomial, Mon2 a difference of two squared
' binomials, and Mon3 a squared binomial minus a product, with fractional constants. The random
' generator and the three string arrays are shared form state, so each call overwrites the
' previous set.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One generator serves every Mon routine, so successive calls continue the same random
    ''' sequence instead of starting over from a fresh seed.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' monst(0) holds the heading, monst(1)–monst(10) the problems and mkota(1)–mkota(10) their
    ''' final answers. For problem i, stkota keeps three blocks of ten: i holds the first working
    ''' line, i+10 the second and i+20 the final answer, so only indices 1–30 are filled here.
    ''' </summary>
    Public mkota(20), monst(20), stkota(100) As String
    Public miti(20) As Integer

    ''' <summary>
    ''' Runs before each generator: Button12 is visible only while RadioButton6 is checked, and
    ''' stkota(1)–stkota(100) are emptied so no working line from an earlier set survives; index 0
    ''' is not touched.
    ''' </summary>
    Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()
        For i = 1 To 100
            stkota(i) = ""
        Next
    End Sub
    ''' <summary>
    ''' Builds ten problems n(x+b)(x+a)-(sx+m)^ and computes the answer's coefficients directly: x^
    ''' gets n-s², x gets n(a+b)-2sm and the constant gets nab-m², which shows that the trailing ^
    ''' marks the square.
    ''' </summary>
    Sub Mon1()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim s As Integer
        Dim m As Integer
        Dim n As Integer
        Dim u As Integer
        For i = 1 To 10
            Dim s1 As String = ""
            Dim s2 As String = ""
            Dim s3 As String = ""
            Dim s4 As String = ""
            Dim s5 As String = ""
            Dim s6 As String = ""
            Dim kot3 As String = ""
            Dim kot4 As String = ""
            Dim kot2 As String = ""
            Dim kot5 As String = ""
            Dim kot1 As String = ""
            Dim kot0 As String = ""
            ' The variable letter for this problem is x or a, each with equal chance.
            Select Case rnd.Next(0, 2)
                Case 0
                    s3 = "x"
                Case 1
                    s3 = "a"
            End Select

            ' s is 1–5 and m is ±1–5; only a positive m equal to s is rejected, so m is never zero
            ' and the zero cases for m below never fire.
            Do
                s = rnd.Next(1, 6)
                m = rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then m = -1 * m
            Loop Until s <> m
            ' n ranges 1–6, while b and a range over ±1–9, so none of them is zero.
            n = rnd.Next(1, 7)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            ' Coefficient text drops a lone 1, so 1x becomes x and -1x becomes -x; because s is at
            ' least 1, only the last two cases are reached.
            Select Case s
                Case Is < -1
                    s1 = 1 * s & s3
                Case Is = -1
                    s1 = "-" & s3
                Case Is = 1
                    s1 = s3
                Case Is > 1
                    s1 = s & s3
            End Select
            Select Case m
                Case Is < 0
                    s2 = "" & m
                Case Is = 0
                    s2 = ""
                Case Is > 0
                    s2 = "+" & m
            End Select
            ' n=1 is written as nothing, so the leading multiplier disappears from the problem
            ' text.
            Select Case n
                Case Is < -1
                    s6 = 1 * n
                Case Is = -1
                    s6 = "-"
                Case Is = 0
                    s6 = ""
                Case Is = 1
                    s6 = ""
                Case Is > 1
                    s6 = 1 * n
            End Select
            Select Case b
                Case Is < 0
                    s4 = "" & b
                Case Is = 0
                    s4 = ""
                Case Is > 0
                    s4 = "+" & b
            End Select
            Select Case a
                Case Is < 0
                    s5 = "" & a
                Case Is = 0
                    s5 = ""
                Case Is > 0
                    s5 = "+" & a
            End Select
            'kot1
            kot1 = s6 & "(" & s3 & s4 & ")" & "(" & s3 & s5 & ")" & "-(" & s1 & s2 & ")^"

            'kot0
            u = n - s * s
            ' Example with s=2, m=3, n=1, b=4, a=-1 and variable x: the problem reads
            ' (x+4)(x-1)-(2x+3)^. Then u=1-4=-3 gives -3x^, the x term u=-12+3=-9 adds -9x, and
            ' the constant u=-4-9=-13 adds -13, so the answer is -3x^-9x-13.
            Select Case u
                Case Is < -1
                    kot0 = (u & s3) & "^"
                Case Is = -1
                    kot0 = "-" & s3 & "^"
                Case Is = 0
                    kot0 = ""
                Case Is = 1
                    kot0 = s3 & "^"
                Case Is > 1
                    kot0 = 1 * u & s3 & "^"
            End Select
            ' The x coefficient is n(a+b) from the product minus 2sm from the square; a zero
            ' coefficient adds nothing, and ±1 is written without the digit.
            u = -2 * s * m + n * (b + a)
            Select Case u
                Case Is < -1
                    kot0 += (1 * u & s3)
                Case Is = -1
                    kot0 += ("-" & s3)
                Case Is = 0
                    kot0 += ("")
                Case Is = 1
                    kot0 += ("+" & s3)
                Case Is > 1
                    kot0 += ("+" & 1 * u & s3)
            End Select
            ' A positive constant always gets a + in front, which leaves a leading + if both
            ' earlier terms were empty.
            u = n * b * a - m * m
            Select Case u
                Case Is < 0
                    kot0 += (u & "")
                Case Is = 0
                    kot0 += ("")
                Case Is > 0
                    kot0 += ("+" & u)
            End Select
            ' When all three coefficients cancel, the answer becomes 0 rather than an empty
            ' string.
            If kot0 = "" Then
                kot0 = "0"
            End If
            monst(i) = kot1
            mkota(i) = kot0
            kot1 = s6 & "(" & s3 & s4 & ")" & "(" & s3 & s5 & ")" & "-(" & s1 & s2 & ")^"

            ' For the first working line, the product (x+b)(x+a) is expanded to x^+(a+b)x+ab, and
            ' each zero term is omitted.
            Select Case b + a
                Case Is < -1
                    kot2 = s3 & "^" & (b + a) & s3
                Case Is = -1
                    kot2 = s3 & "^-" & s3
                Case Is = 0
                    kot2 = s3 & "^"
                Case Is = 1
                    kot2 = s3 & "^" & "+" & s3
                Case Is > 1
                    kot2 = s3 & "^" & "+" & (b + a) & s3
            End Select
            Select Case b * a
                Case Is < 0
                    kot2 += (b * a & "")
                Case Is = 0
                    kot2 += ("")
                Case Is > 0
                    kot2 += ("+" & b * a)
            End Select


            ' The second working line starts with n distributed over that product; n is at least
            ' 1, so n=1 gives a bare x^.
            Select Case n
                Case Is < -1
                    kot3 = 1 * n & s3 & "^"
                Case Is = -1
                    kot3 = "-" & s3 & "^"
                Case Is = 1
                    kot3 = s3 & "^"
                Case Is > 1
                    kot3 = 1 * n & s3 & "^"
            End Select
            Select Case n * (b + a)
                Case Is < -1
                    kot3 += ((n * (b + a)) & s3)
                Case Is = -1
                    kot3 += ("-" & s3)
                Case Is = 0
                    kot3 += ("")
                Case Is = 1
                    kot3 += ("+" & s3)
                Case Is > 1
                    kot3 += ("+" & (n * (b + a)) & s3)
            End Select
            Select Case n * b * a
                Case Is < 0
                    kot3 += (n * b * a & "")
                Case Is = 0
                    kot3 += ("")
                Case Is > 0
                    kot3 += ("+" & (n * b * a))
            End Select

            ' kot4 gets the expansion s²x^+2smx+m² of the subtracted square, and kot5 gets the
            ' same terms with every sign flipped, as they read once the minus bracket is removed.
            ' Because s≥1, s² is at least 1 and one of the two branches always runs.
            If s * s = 1 Then
                kot4 = s3 & "^"
                kot5 = "-" & s3 & "^"
            ElseIf s * s > 1 Then
                kot4 = s * s & s3 & "^"
                kot5 = "-" & s * s & s3 & "^"
            End If
            ' |2sm| is at least 2 because s and m are non-zero integers, so only the <-1 and >1
            ' branches can be taken.
            Select Case 2 * s * m
                Case Is < -1
                    kot4 += (2 * s * m & s3)
                    kot5 += ("+" & (-2 * s * m) & s3)
                Case Is = -1
                    kot4 += ("-" & s3)
                    kot5 += ("+" & s3)
                Case Is = 0
                    kot4 += ("")
                    kot5 += ("")
                Case Is = 1
                    kot4 += ("+" & s3)
                    kot5 += ("-" & s3)
                Case Is > 1
                    kot4 += ("+" & 2 * s * m & s3)
                    kot5 += (-2 * s * m & s3)
            End Select

            kot4 += "+" & m * m
            kot5 += "-" & m * m
            ' stkota(i) shows the product and the square expanded separately, stkota(i+10) shows
            ' the minus bracket removed, and stkota(i+20) holds the final answer.
            stkota(i) = s6 & "(" & kot2 & ")-(" & kot4 & ")"
            stkota(i + 10) = kot3 & kot5
            stkota(i + 20) = kot0
            ' When s²=n the x² term vanishes; if the answer then starts with +, the + is dropped
            ' from mkota and stkota together so both show the same text.
            If s * s = n Then
                If kot0 <> "" AndAlso kot0.Substring(0, 1) = "+" Then
                    kot0 = kot0.Substring(1)
                    mkota(i) = kot0
                    stkota(i + 20) = kot0
                End If
            End If
        Next

        ' The heading goes at the top, and problem i is drawn 55 units lower per row, from 55 down
        ' to 550. The answer follows an = only while RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ")" & " " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ")" & " " & monst(i), 30)
            End If
        Next
        ' img is assigned to PictureBox1 only after every row has been drawn.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems (sx+b)^-(mx+a)^ whose answer has x^ coefficient s²-m², x coefficient
    ''' 2sb-2ma and constant b²-a².
    ''' </summary>
    Sub Mon2()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim s As Integer
        Dim m As Integer
        Dim u As Integer
        For i = 1 To 10
            Dim s1 As String = ""
            Dim s2 As String = ""
            Dim s3 As String = ""
            Dim s4 As String = ""
            Dim s5 As String = ""
            Dim kot0 As String = ""
            Dim kot1 As String = ""
            Dim kot2 As String = ""
            Dim kot3 As String = ""
            Dim kot4 As String = ""

            Select Case rnd.Next(0, 2)
                Case 0
                    s3 = "x"
                Case 1
                    s3 = "a"
            End Select

            ' s and m are both positive and distinct, so s² never equals m² and the answer's x^
            ' coefficient is never zero.
            Do
                s = rnd.Next(1, 6)
                m = rnd.Next(1, 6)
            Loop Until s <> m
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Select Case s
                Case Is < -1
                    s1 = 1 * s & s3
                Case Is = -1
                    s1 = "-" & s3
                Case Is = 1
                    s1 = s3
                Case Is > 1
                    s1 = s & s3
            End Select
            Select Case m
                Case Is < -1
                    s2 = 1 * m & s3
                Case Is = -1
                    s2 = "-" & s3
                Case Is = 1
                    s2 = s3
                Case Is > 1
                    s2 = m & s3
            End Select
            Select Case b
                Case Is < 0
                    s4 = "" & b
                Case Is = 0
                    s4 = ""
                Case Is > 0
                    s4 = "+" & b
            End Select
            Select Case a
                Case Is < 0
                    s5 = "" & a
                Case Is = 0
                    s5 = ""
                Case Is > 0
                    s5 = "+" & a
            End Select
            'kot1
            kot1 = "(" & s1 & s4 & ")^" & "-(" & s2 & s5 & ")^"
            'kot0
            u = s * s - m * m
            ' Example with s=1, m=2, b=3, a=-1 and variable a: the problem is (a+3)^-(2a-1)^. Then
            ' u=1-4=-3 gives -3a^, u=6+4=10 adds +10a, and u=9-1=8 adds +8, giving -3a^+10a+8.
            Select Case u
                Case Is < -1
                    kot0 = (u & s3) & "^"
                Case Is = -1
                    kot0 = "-" & s3 & "^"
                Case Is = 0
                    kot0 = ""
                Case Is = 1
                    kot0 = s3 & "^"
                Case Is > 1
                    kot0 = 1 * u & s3 & "^"
            End Select

            u = 2 * s * b - 2 * m * a
            Select Case u
                Case Is < -1
                    kot0 += (1 * u & s3)
                Case Is = -1
                    kot0 += ("-" & s3)
                Case Is = 0
                    kot0 += ("")
                Case Is = 1
                    kot0 += ("+" & s3)
                Case Is > 1
                    kot0 += ("+" & 1 * u & s3)
            End Select
            u = b * b - a * a
            Select Case u
                Case Is < 0
                    kot0 += (u & "")
                Case Is = 0
                    kot0 += ("")
                Case Is > 0
                    kot0 += ("+" & u)
            End Select
            ' An empty result becomes 0, so kot0 always has a first character when Substring reads
            ' it further down.
            If kot0 = "" Then
                kot0 = "0"
            End If

            monst(i) = kot1
            mkota(i) = kot0
            kot1 = "(" & s1 & s4 & ")^" & "-(" & s2 & s5 & ")^"
            'kot2
            If s * s = 1 Then
                kot2 = s3 & "^"
            ElseIf s * s > 1 Then
                kot2 = s * s & s3 & "^"
            End If
            Select Case 2 * s * b
                Case Is < -1
                    kot2 += (2 * s * b & s3)
                Case Is = -1
                    kot2 += ("-" & s3)
                Case Is = 1
                    kot2 += ("+" & s3)
                Case Is > 1
                    kot2 += ("+" & 2 * s * b & s3)
            End Select
            kot2 += "+" & b * b
            'kot3
            If m * m = 1 Then
                kot3 = s3 & "^"
                kot4 = "-" & s3 & "^"
            ElseIf m * m > 1 Then
                kot3 = m * m & s3 & "^"
                kot4 = "-" & m * m & s3 & "^"
            End If
            Select Case 2 * m * a
                Case Is < -1
                    kot3 += (2 * m * a & s3)
                    kot4 += ("+" & (-2 * m * a) & s3)
                Case Is = -1
                    kot3 += ("-" & s3)
                    kot4 += ("+" & s3)
                Case Is = 1
                    kot3 += ("+" & s3)
                    kot4 += ("-" & s3)
                Case Is > 1
                    kot3 += ("+" & 2 * m * a & s3)
                    kot4 += ("-" & 2 * m * a & s3)
            End Select
            kot3 += "+" & a * a
            kot4 += "-" & a * a
            ' Uses the same three-block layout as Mon1: separate expansions, then the bracket
            ' removed, then the final answer.
            stkota(i) = "(" & kot2 & ")-(" & kot3 & ")"
            stkota(i + 10) = kot2 & kot4
            stkota(i + 20) = kot0
            ' If the x^ term vanished, a leading + is stripped from the answer in mkota and stkota
            ' together, as in Mon1 and Mon3.
            If (s * s = m * m) Then
                If kot0.Substring(0, 1) = "+" Then
                    kot0 = kot0.Substring(1)
                    mkota(i) = kot0
                    stkota(i + 20) = kot0
                End If
            End If
        Next

        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ")" & " " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ")" & " " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten problems from (nx + t/t2)^ minus (x + c/d)(mx + b/e), with every fraction reduced
    ''' and never whole. The answer is worked over common denominators: x^ gets n²-m, x gets
    ''' (2tn·ed-(cem+bd)·t2)/(ed·t2), and the constant gets (t²·ed-cb·t2²)/(t2²·ed).
    ''' </summary>
    Sub Mon3()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim s As Integer
        Dim m As Integer
        Dim t As Integer
        Dim n As Integer
        Dim t2 As Integer
        Dim n2 As Integer
        Dim ok As Integer
        Dim ok2 As Integer
        Dim u As Integer
        For i = 1 To 10
            Dim s1 As String = ""
            Dim s2 As String = ""
            Dim s3 As String = ""
            Dim s4 As String = ""
            Dim s5 As String = ""
            Dim s6 As String = ""
            Dim s7 As String = ""
            Dim kot7 As String = ""
            Dim kot8 As String = ""
            Dim kot6 As String = ""
            Dim kot5 As String = ""
            Dim kot1 As String = ""
            ' The variable letter is x, a, y or b, each equally likely.
            Select Case rnd.Next(0, 4)
                Case 0
                    s3 = "x"
                Case 1
                    s3 = "a"
                Case 2
                    s3 = "y"
                Case 3
                    s3 = "b"
            End Select

            ' The outer loop redraws everything until the reduced constant has numerator and
            ' denominator below 100, and the inner loop does the same for the x coefficient. Both
            ' loops test only the upper side, so large negative numerators pass.
            Do
                Do
                    ' s is fixed at 1 and not read again; m ranges 1–5 and n ranges 1–3.
                    s = 1
                    m = rnd.Next(1, 6)
                    n = rnd.Next(1, 4)
                    Select Case n
                        Case 1
                            s6 = "" & s3
                        Case Is > 1
                            s6 = n.ToString & s3
                    End Select
                    Select Case m
                        Case 1
                            s2 = "" & s3
                        Case Is > 1
                            s2 = "" & m.ToString & s3
                    End Select
                    ' Draws t/t2 with t in ±1–9 and t2 in 2–10; trying every j up to 10 finds the
                    ' greatest common divisor, because no common divisor can exceed 10. The draw
                    ' repeats while the reduced denominator is 1: for example 4/2 becomes 2/1 and
                    ' is rejected, while 6/4 becomes 3/2 and is kept.
                    Do
                        t = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then t = -1 * t
                        t2 = rnd.Next(2, 11)
                        ok = t
                        n2 = t2
                        u = 1
                        For j = 1 To 10
                            If (ok Mod j = 0) And (n2 Mod j = 0) Then
                                u = j
                            End If
                        Next
                        ok = ok / u
                        n2 = n2 / u
                        t = ok
                        t2 = n2
                    Loop Until n2 <> 1
                    ' In the signed fraction text the sign stays outside, and the numerator
                    ' magnitude and denominator sit between two Chr(35) characters.
                    If ok < 0 Then
                        s4 = "-" & Chr(35) & Math.Abs(ok).ToString & "/" & n2.ToString & Chr(35)
                    Else
                        s4 = "+" & Chr(35) & Math.Abs(ok).ToString & "/" & n2.ToString & Chr(35)
                    End If
                    ' The same reduced-fraction draw, here for c/d.
                    Do
                        c = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then c = -1 * c
                        d = rnd.Next(2, 11)
                        ok = c
                        n2 = d
                        u = 1
                        For j = 1 To 10
                            If (ok Mod j = 0) And (n2 Mod j = 0) Then
                                u = j
                            End If
                        Next
                        ok = ok / u
                        n2 = n2 / u
                        c = ok
                        d = n2
                    Loop Until n2 <> 1
                    If ok < 0 Then
                        s5 = "-" & Chr(35) & Math.Abs(ok).ToString & "/" & n2.ToString & Chr(35)
                    Else
                        s5 = "+" & Chr(35) & Math.Abs(ok).ToString & "/" & n2.ToString & Chr(35)
                    End If

                    ' The same reduced-fraction draw, here for b/e.
                    Do
                        b = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then b = -1 * b
                        e = rnd.Next(2, 11)
                        ok = b
                        n2 = e
                        u = 1
                        For j = 1 To 10
                            If (ok Mod j = 0) And (n2 Mod j = 0) Then
                                u = j
                            End If
                        Next
                        ok = ok / u
                        n2 = n2 / u
                        b = ok
                        e = n2
                    Loop Until n2 <> 1
                    If ok < 0 Then
                        s7 = "-" & Chr(35) & Math.Abs(ok).ToString & "/" & n2.ToString & Chr(35)
                    Else
                        s7 = "+" & Chr(35) & Math.Abs(ok).ToString & "/" & n2.ToString & Chr(35)
                    End If
                    ' When both factors of the product are identical (b=c, e=d, m=1), the problem
                    ' text omits the third group and ends the second group the same way as the
                    ' first.
                    If b = c And e = d And m = 1 Then
                        kot1 = "Í" & s6 & s4 & "ÌÒ-Í" & s3 & s5 & "ÌÒ"
                    Else
                        kot1 = "Í" & s6 & s4 & "ÌÒ-Í" & s3 & s5 & "ÌÍ" & s2 & s7 & "Ì"
                    End If

                    'kot8
                    ok = n * n - m
                    ' The x² coefficient is n²-m; with n≤3 and m≤5 it ranges from -4 to 8 and can
                    ' be zero.
                    Select Case ok
                        Case Is < -1
                            kot8 = ok & s3 & "^"
                        Case Is = -1
                            kot8 = "-" & s3 & "^"
                        Case Is = 0
                            kot8 = ""
                        Case Is = 1
                            kot8 = "" & s3 & "^"
                        Case Is > 1
                            kot8 = ok & s3 & "^"
                    End Select
                    ' The x coefficient is one fraction over ed·t2, which is at most 1000, so
                    ' searching j up to 1000 reaches the gcd. A zero numerator makes u equal to
                    ' the denominator, which reduces ok2 to 1 and adds nothing. Example with n=1,
                    ' m=2, t/t2=1/2, c/d=1/2, b/e=1/3: ok=12-16=-4 and ok2=12, which reduce to
                    ' -1/3.
                    ok = 2 * t * n * e * d - (c * e * m + b * d) * t2
                    ok2 = e * d * t2
                    u = 1
                    For j = 1 To 1000
                        If (ok Mod j = 0) And (ok2 Mod j = 0) Then
                            u = j
                        End If
                    Next
                    ok = ok / u
                    ok2 = ok2 / u
                    If ok2 = 1 Then
                        Select Case ok
                            Case Is < -1
                                kot8 = kot8 & ok & s3
                            Case Is = -1
                                kot8 = kot8 & "-" & s3
                            Case Is = 0
                                kot8 = kot8
                            Case Is = 1
                                kot8 = kot8 & "+" & s3
                            Case Is > 1
                                kot8 = kot8 & "+" & ok & s3
                        End Select
                    Else
                        Select Case ok
                            Case 0
                                kot8 = kot8
                            Case Is < 0
                                kot8 = kot8 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                            Case Is > 0
                                kot8 = kot8 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                        End Select
                    End If
                Loop Until ok < 100 And ok2 < 100

                ' The constant is a fraction over t2²·ed, at most 10000, reduced the same way with
                ' the search widened to 10000. With the example values, ok=6-4=2 and ok2=24 reduce
                ' to 1/12, so the answer becomes -x^, then minus 1/3 times x, then plus 1/12.
                ok = t * t * e * d - c * b * t2 * t2
                ok2 = t2 * t2 * e * d
                u = 1
                For j = 1 To 10000
                    If (ok Mod j = 0) And (ok2 Mod j = 0) Then
                        u = j
                    End If
                Next
                ok = ok / u
                ok2 = ok2 / u
                If ok2 = 1 Then
                    Select Case ok
                        Case Is < 0
                            kot8 = kot8 & ok
                        Case Is = 0
                            kot8 = kot8
                        Case Is > 0
                            kot8 = kot8 & "+" & ok
                    End Select
                Else
                    Select Case ok
                        Case 0
                            kot8 = kot8
                        Case Is < 0
                            kot8 = kot8 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35)
                        Case Is > 0
                            kot8 = kot8 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35)
                    End Select
                End If
            Loop Until ok < 100 And ok2 < 100
            ' An answer with no terms is written as 0.
            If kot8 = "" Then
                kot8 = "0"
            End If
            monst(i) = kot1
            mkota(i) = kot8
            'kot5
            If n * n = 1 Then
                kot5 = s3 & "^"
            ElseIf n * n > 1 Then
                kot5 = n * n & s3 & "^"
            End If
            ok = 2 * t * n
            ok2 = t2
            u = 1
            For j = 1 To 100
                If (ok Mod j = 0) And (ok2 Mod j = 0) Then
                    u = j
                End If
            Next
            ok = ok / u
            ok2 = ok2 / u
            If ok2 = 1 Then
                Select Case ok
                    Case Is < -1
                        kot5 = kot5 & ok & s3
                    Case Is = -1
                        kot5 = kot5 & "-" & s3
                    Case Is = 1
                        kot5 = kot5 & "+" & s3
                    Case Is > 1
                        kot5 = kot5 & "+" & ok & s3
                End Select
            Else
                If ok < 0 Then
                    kot5 = kot5 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                Else
                    kot5 = kot5 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                End If
                If ok = 0 Then
                    kot5 = kot5
                End If
            End If
            kot5 = kot5 & "+" & Chr(35) & t * t & "/" & t2 * t2 & Chr(35)
            ' The product part is mx^, plus (db+cme)/(de) times x, plus cb/(de), each reduced.
            ' kot6 keeps the original signs for the first working line, and kot7 holds the negated
            ' terms for the line after the minus bracket is removed.
            If m = 1 Then
                kot6 = s3 & "^"
                kot7 = "-" & s3 & "^"
            ElseIf m > 1 Then
                kot6 = m & s3 & "^"
                kot7 = "-" & m & s3 & "^"
            End If
            ok = d * b + c * m * e
            ok2 = d * e
            u = 1
            For j = 1 To 100
                If (ok Mod j = 0) And (ok2 Mod j = 0) Then
                    u = j
                End If
            Next
            ok = ok / u
            ok2 = ok2 / u
            If ok2 = 1 Then
                Select Case ok
                    Case Is < -1
                        kot6 = kot6 & ok & s3
                        kot7 = kot7 & "+" & Math.Abs(ok).ToString & s3
                    Case Is = -1
                        kot6 = kot6 & "-" & s3
                        kot7 = kot7 & "+" & s3
                    Case Is = 0
                        kot6 = kot6
                        kot7 = kot7
                    Case Is = 1
                        kot6 = kot6 & "+" & s3
                        kot7 = kot7 & "-" & s3
                    Case Is > 1
                        kot6 = kot6 & "+" & ok & s3
                        kot7 = kot7 & "-" & Math.Abs(ok).ToString & s3
                End Select
            Else
                If ok < 0 Then
                    kot6 = kot6 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                    kot7 = kot7 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                Else
                    kot6 = kot6 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                    kot7 = kot7 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35) & s3
                End If
                If ok = 0 Then
                    kot6 = kot6
                End If
            End If
            ' The product's constant is cb/(de); c and b are non-zero, so this term is always
            ' present, and it is positive in kot6 exactly when it is negative in kot7.
            ok = c * b
            ok2 = d * e
            u = 1
            For j = 1 To 100
                If (ok Mod j = 0) And (ok2 Mod j = 0) Then
                    u = j
                End If
            Next
            ok = ok / u
            ok2 = ok2 / u
            If ok2 = 1 Then
                Select Case ok
                    Case Is < 0
                        kot6 = kot6 & ok
                        kot7 = kot7 & "+" & Math.Abs(ok).ToString
                    Case Is = 0
                        kot6 = kot6
                        kot7 = kot7
                    Case Is > 0
                        kot6 = kot6 & "+" & ok
                        kot7 = kot7 & "-" & Math.Abs(ok).ToString
                End Select
            Else
                If ok < 0 Then
                    kot6 = kot6 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35)
                    kot7 = kot7 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35)
                Else
                    kot6 = kot6 & "+" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35)
                    kot7 = kot7 & "-" & Chr(35) & Math.Abs(ok).ToString & "/" & ok2.ToString & Chr(35)
                End If
                If ok = 0 Then
                    kot6 = kot6
                    kot7 = kot7
                End If
            End If
            ' Uses the same three-block layout as Mon1: separate expansions, then the bracket
            ' removed, then the final answer.
            stkota(i) = "Í" & kot5 & "Ì-Í" & kot6 & "Ì"
            stkota(i + 10) = kot5 & kot7
            stkota(i + 20) = kot8
            ' When n²=m the x² term vanished, so a leading + is removed from the answer in both
            ' mkota and stkota.
            If n * n = m Then
                If kot8 <> "" AndAlso kot8.Substring(0, 1) = "+" Then
                    kot8 = kot8.Substring(1)
                    mkota(i) = kot8
                    stkota(i + 20) = kot8
                End If
            End If
        Next

        ' The drawing step matches Mon1 and Mon2: the heading, then ten rows 55 units apart, with
        ' answers only while RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ")" & " " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ")" & " " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
End Class
