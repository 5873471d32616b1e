' Builds ten-question worksheets on expanding expressions with square roots and renders them into
' PictureBox1, and provides a helper that turns an integer's prime factorisation into text. Every
' MonN generator first calls syoki to reset the button and clear stkota. It then fills monst with
' the heading and ten problems, fills mkota with the ten answers and records a working line and an
' answer for each problem in stkota. Finally it draws each row with Gyou2 and assigns img to
' PictureBox1. Expressions are plain text in which "&n&" marks the radicand n, a leading number is
' its coefficient and a trailing "^" squares, so 8 appears as "2&2&". All generators share one
' rnd, and answers are drawn only when RadioButton5 is checked.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One generator shared by every MonN method, so consecutive sheets continue the same random
    ''' sequence.
    ''' </summary>
    Dim rnd As New Random
    ''' <summary>
    ''' Answer text per problem, indexed 1 to 10 and aligned with monst.
    ''' </summary>
    Public mkota(20) As String
    ''' <summary>
    ''' Slot 0 holds the instruction heading and slots 1 to 10 hold the problem markup that is
    ''' drawn.
    ''' </summary>
    Public monst(20) As String
    ''' <summary>
    ''' Banded in tens per problem number j: slot j holds the expanded working line and slot j+10
    ''' holds the answer. When the working line equals the problem, slots j+10 and j+20 are blanked
    ''' instead.
    ''' </summary>
    Public stkota(100) As String
    ''' <summary>
    ''' Every generator sets element 1 to 2; no other element is written here.
    ''' </summary>
    Public miti(20) As Integer

    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Resets shared state before a sheet is generated: Button12 stays hidden unless RadioButton6
    ''' is checked, and stkota is emptied.
    ''' </summary>
    Public Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked Then
            Button12.Show()
        End If
        ' Clearing starts at 1, so stkota(0) is never reset here.
        For i1 As Integer = 1 To 100
            stkota(i1) = ""
        Next
    End Sub

    ''' <summary>
    ''' Factors num by trial division over a fixed prime table. It returns text such as "2~×3^",
    ''' with factors in ascending order joined by "×" and each exponent encoded by a suffix or a
    ''' regrouping.
    ''' </summary>
    Public Function Soinsubunkai(ByVal num As Integer) As String

        ' Indexes 2 to 30 hold the primes 2 through 109, and indexes 0 and 1 are unused. joukai(i)
        ' records the exponent found for A(i).
        Dim A(30) As Long
        Dim sum, m, num2 As Integer
        Dim joukai(30) As Integer
        A(2) = 2
        A(3) = 3
        A(4) = 5
        A(5) = 7
        A(6) = 11
        A(7) = 13
        A(8) = 17
        A(9) = 19
        A(10) = 23
        A(11) = 29
        A(12) = 31
        A(13) = 37
        A(14) = 41
        A(15) = 43
        A(16) = 47
        A(17) = 53
        A(18) = 59
        A(19) = 61
        A(20) = 67
        A(21) = 71
        A(22) = 73
        A(23) = 79
        A(24) = 83
        A(25) = 89
        A(26) = 97
        A(27) = 101
        A(28) = 103
        A(29) = 107
        A(30) = 109
        For i As Integer = 2 To 30
            joukai(i) = 0
        Next
        sum = 0
        ' m caps the exponent tested for each prime: 20 for 2, 13 for 3, and down to 4 for 41
        ' through 97. Because the first matching Case wins, index 26 (97) gets 4 and only 101 to
        ' 109 get 3.
        For i As Integer = 2 To 30
            Select Case i
                Case 2
                    m = 20
                Case 3
                    m = 13
                Case 4
                    m = 9
                Case 5
                    m = 8
                Case 6 To 11
                    m = 6
                Case 12 To 26
                    m = 4
                Case 26 To 30
                    m = 3
            End Select
            sum = 0
            ' Exponentiation binds tighter than Mod, so this tests num Mod (p^j) in Double
            ' arithmetic. Divisibility by p^j implies divisibility by every lower power, so the
            ' last j that hits is the exponent, capped at m. If num is 0, every test hits and each
            ' prime takes its cap.
            For j As Integer = 1 To m
                If num Mod A(i) ^ j = 0 Then
                    sum = j
                End If
            Next
            If sum = 0 Then
                num2 = num
                joukai(i) = 0
            Else
                ' The division is exact because A(i)^sum divides num, so num shrinks as primes are
                ' removed. For example, 72 loses 2^3 and becomes 9, and then 3^2 leaves 1.
                ' Whatever stays after 109 is not written into the result.
                num2 = num / A(i) ^ sum
                joukai(i) = sum
            End If
            num = num2
        Next
        ' Builds the text from joukai. The first factor has no leading "×". Exponent 1 is bare, 2
        ' gets "^", 3 gets "~" and 4 gets "¡", except that powers of 2 and 3 are regrouped as
        ' squares. Tracing 72 gives "2~" and then "×3^", so the result is "2~×3^", and 1 gives "".
        Soinsubunkai = ""
        For i As Integer = 2 To 30
            If joukai(i) <> 0 Then
                If Soinsubunkai = "" Then
                    If joukai(i) = 1 Then
                        Soinsubunkai = A(i).ToString
                    End If
                    If joukai(i) > 1 Then
                        ' Higher exponents are shown as a squared base times one leftover prime:
                        ' 2^4 becomes "4^" (16 = 4²), and 5^5 becomes "25^×5".
                        Select Case joukai(i)
                            Case 2
                                Soinsubunkai = A(i).ToString + "^"
                            Case 3
                                Soinsubunkai = A(i).ToString + "~"
                            Case 4
                                If A(i) = 2 Then
                                    Soinsubunkai = "4^"
                                ElseIf A(i) = 3 Then
                                    Soinsubunkai = "9^"
                                Else
                                    Soinsubunkai = A(i).ToString + "¡"
                                End If
                            Case 5
                                If A(i) = 2 Then
                                    Soinsubunkai = "4^" + "×2"
                                ElseIf A(i) = 3 Then
                                    Soinsubunkai = "9^" + "×3"
                                Else
                                    Soinsubunkai = (A(i) * A(i)).ToString + "^" + "×" & A(i)
                                End If
                            Case 6
                                If A(i) = 2 Then
                                    Soinsubunkai = "8^"
                                ElseIf A(i) = 3 Then
                                    Soinsubunkai = "27^"
                                Else
                                    Soinsubunkai = (A(i) * A(i) * A(i)).ToString + "^"
                                End If
                            Case Else
                                ' From exponent 7 upward, the base is p^(e\2) squared, plus one
                                ' more p if e is odd. For example, 2^7 becomes "8^×2", since 8² ×
                                ' 2 = 128.
                                Soinsubunkai = CLng(A(i) ^ (joukai(i) \ 2)).ToString + "^"
                                If joukai(i) Mod 2 = 1 Then Soinsubunkai = Soinsubunkai + "×" & A(i)

                        End Select

                    End If

                Else
                    ' Same exponent encoding as the first factor, but prefixed with "×" because a
                    ' factor already precedes it.
                    If joukai(i) = 1 Then
                        Soinsubunkai = Soinsubunkai + "×" + A(i).ToString
                    Else
                        Select Case joukai(i)
                            Case 2
                                Soinsubunkai = Soinsubunkai + "×" + A(i).ToString + "^"
                            Case 3
                                Soinsubunkai = Soinsubunkai + "×" + A(i).ToString + "~"
                            Case 4
                                If A(i) = 2 Then
                                    Soinsubunkai = Soinsubunkai + "×4^"
                                ElseIf A(i) = 3 Then
                                    Soinsubunkai = Soinsubunkai + "×9^"
                                Else
                                    Soinsubunkai = Soinsubunkai + "×" + A(i).ToString + "¡"
                                End If
                            Case 5
                                If A(i) = 2 Then
                                    Soinsubunkai = Soinsubunkai + "×4^" + "×2"
                                ElseIf A(i) = 3 Then
                                    Soinsubunkai = Soinsubunkai + "×9^" + "×3"
                                Else
                                    Soinsubunkai = Soinsubunkai + "×" + (A(i) * A(i)).ToString + "^" + "×" & A(i)
                                End If
                            Case 6
                                If A(i) = 2 Then
                                    Soinsubunkai = Soinsubunkai + "×8^"
                                ElseIf A(i) = 3 Then
                                    Soinsubunkai = Soinsubunkai + "×27^"
                                Else
                                    Soinsubunkai = Soinsubunkai + "×" + (A(i) * A(i) * A(i)).ToString + "^"
                                End If
                            Case Else
                                Soinsubunkai = Soinsubunkai + "×" + CLng(A(i) ^ (joukai(i) \ 2)).ToString + "^"
                                If joukai(i) Mod 2 = 1 Then Soinsubunkai = Soinsubunkai + "×" & A(i)

                        End Select

                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Generates ten problems of the form (√a ± √b)² with a and b distinct primes from 2 to 23. The
    ''' answer is a+b ± 2√(ab), kept only when ab is below 100.
    ''' </summary>
    Public Sub Mon1()
        Dim kotae As Integer
        Dim a, b, m As Integer
        Dim tuika1, tuika2, m1, m2, m3, m5, m6 As String
        Dim kousu1 As Integer

        ' syoki must run first so that leftover stkota entries from an earlier sheet do not
        ' survive into this one.
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Instruction heading drawn above the ten rows; it reads "Calculate the following."
        monst(0) = "次の計算をしなさい。"

        For j As Integer = 1 To 10

            tuika1 = ""
            tuika2 = ""
            m1 = ""
            m2 = ""
            m6 = ""
            m5 = ""
            ' The outer loop discards the whole pair and redraws both numbers until the reduced
            ' radicand in kotae is below 100.
            Do

                ' rnd.Next(0, 9) yields 0 to 8, which covers all nine cases. The inner loop
                ' repeats until the two primes differ.
                Do
                    Select Case rnd.Next(0, 9)

                        Case 0
                            a = 2
                        Case 1
                            a = 3
                        Case 2
                            a = 5
                        Case 3
                            a = 7
                        Case 4
                            a = 11
                        Case 5
                            a = 13
                        Case 6
                            a = 17
                        Case 7
                            a = 19
                        Case 8
                            a = 23
                    End Select
                    Select Case rnd.Next(0, 9)

                        Case 0
                            b = 2
                        Case 1
                            b = 3
                        Case 2
                            b = 5
                        Case 3
                            b = 7
                        Case 4
                            b = 11
                        Case 5
                            b = 13
                        Case 6
                            b = 17
                        Case 7
                            b = 19
                        Case 8
                            b = 23
                    End Select
                Loop Until a <> b

                ' A fair coin sets the sign of the second root: m carries it numerically and m2
                ' carries it as text.
                If rnd.Next(0, 2) < 1 Then
                    m = -1
                    m2 = "-"
                Else
                    m = 1
                    m2 = "+"
                End If
                ' Problem markup, for example "(&3&-&7&)^" for (√3−√7)².
                m3 = "(" + "&" + a.ToString + "&" + m2 + "&" + b.ToString + "&" + ")" + "^"
                ' Working line a ± 2√a√b + b, for example "3-2&3&&7&+7".
                stkota(j) = a.ToString + m2 + "2" + "&" + a.ToString + "&" + "&" + b.ToString + "&" + "+" + b.ToString

                ' Starts the answer with the rational part a+b. Since both primes are positive,
                ' this is always the positive branch.
                kotae = a + b
                Select Case kotae
                    Case Is < 0
                        m1 = kotae.ToString
                    Case = 0
                        m1 = ""
                    Case Is > 0
                        m1 = kotae.ToString
                End Select
                ' kousu1 becomes the largest i up to 21 whose square divides ab. For two distinct
                ' primes ab is squarefree, so the result is 1 and the radicand stays ab.
                kotae = a * b
                kousu1 = 1
                For i As Integer = 1 To 21
                    If kotae Mod (i * i) = 0 Then

                        kousu1 = i
                    End If
                Next
                ' Removes the square factor, so kotae becomes the simplified radicand that the
                ' loop test checks.
                kotae = kotae / kousu1 / kousu1
                If kotae = 1 Then
                    m1 = (a + b + kousu1 * m).ToString
                Else
                    ' Appends the cross term ±2k√(reduced ab). For a=3, b=7 with a minus sign, the
                    ' answer is "10-2&21&".
                    m1 = m1 + m2 + (2 * kousu1).ToString + "&" + kotae.ToString + "&"
                End If
            Loop Until kotae < 100
            monst(j) = m3
            mkota(j) = m1

            ' The answer is also kept in band j+10 of stkota. If the working line matches the
            ' problem text, it is replaced by the answer and the later bands are cleared.
            stkota(j + 10) = m1
            If stkota(j) = m3 Then
                stkota(j) = m1
                stkota(j + 10) = ""
                stkota(j + 20) = ""
            End If
        Next


        ' The heading is drawn at the top, and problem i is drawn at y = 55·i, so rows fall at 55,
        ' 110, ... 550.
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            ' With RadioButton5 checked, each row also shows "=" followed by its answer.
            If RadioButton5.Checked Then
                Gyou2(0, (55 * (i - 1) + 55), "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, (55 * (i - 1) + 55), "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        ' Displays the finished sheet only after all eleven lines have been drawn.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Generates ten problems (√a ± √b)² in which a and b are distinct and share a factor greater
    ''' than 1. This guarantees that the cross term √(ab) simplifies.
    ''' </summary>
    Public Sub Mon2()
        Dim kotae As Integer
        Dim a, b, m As Integer
        Dim tuika1, tuika2, m1, m2, m3, m4, m5, m6 As String
        Dim kousu2 As Integer

        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For j As Integer = 1 To 10

            tuika1 = ""
            tuika2 = ""
            m1 = ""
            m2 = ""
            m6 = ""
            m5 = ""
            m3 = ""
            m4 = ""

            Do

                ' Each candidate value is paired with its simplified-root markup, for example 8
                ' with "2&2&" (8 = 2²·2) and 18 with "3&2&". m1 holds a's markup and m4 holds b's.
                Do
                    Select Case rnd.Next(0, 11)

                        Case 0
                            a = 2
                            m1 = "&2&"
                        Case 1
                            a = 3
                            m1 = "&3&"
                        Case 2
                            a = 5
                            m1 = "&5&"
                        Case 3
                            a = 6
                            m1 = "&6&"
                        Case 4
                            a = 7
                            m1 = "&7&"
                        Case 5
                            a = 8
                            m1 = "2&2&"
                        Case 6
                            a = 10
                            m1 = "&10&"
                        Case 7
                            a = 12
                            m1 = "2&3&"
                        Case 8
                            a = 15
                            m1 = "&15&"
                        Case 9
                            a = 18
                            m1 = "3&2&"
                        Case 10
                            a = 20
                            m1 = "2&5&"
                    End Select
                    Select Case rnd.Next(0, 11)

                        Case 0
                            b = 2
                            m4 = "&2&"
                        Case 1
                            b = 3
                            m4 = "&3&"
                        Case 2
                            b = 5
                            m4 = "&5&"
                        Case 3
                            b = 6
                            m4 = "&6&"
                        Case 4
                            b = 7
                            m4 = "&7&"
                        Case 5
                            b = 8
                            m4 = "2&2&"
                        Case 6
                            b = 10
                            m4 = "&10&"
                        Case 7
                            b = 12
                            m4 = "2&3&"
                        Case 8
                            b = 15
                            m4 = "&15&"
                        Case 9
                            b = 18
                            m4 = "3&2&"
                        Case 10
                            b = 20
                            m4 = "2&5&"
                    End Select
                    ' Values are at most 20, so scanning i from 1 to 20 leaves kousu2 equal to
                    ' gcd(a, b). The loop rejects equal values and coprime pairs.
                    kousu2 = 1
                    For i As Integer = 1 To 20
                        If a Mod i = 0 And b Mod i = 0 Then
                            kousu2 = i
                        End If
                    Next
                Loop Until a <> b And kousu2 <> 1

                If rnd.Next(0, 2) < 1 Then
                    m = -1
                    m2 = "-"
                Else
                    m = 1
                    m2 = "+"
                End If
                m3 = "(" + "&" + a.ToString + "&" + m2 + "&" + b.ToString + "&" + ")" + "^"
                ' The working line uses the simplified roots, for example "8+2×2&2&×2&3&+12" for
                ' a=8, b=12.
                stkota(j) = a.ToString + m2 + "2×" + m1 + "×" + m4 + "+" + b.ToString

                kotae = a + b
                Select Case kotae
                    Case Is < 0
                        m5 = kotae.ToString
                    Case = 0
                        m5 = ""
                    Case Is > 0
                        m5 = kotae.ToString
                End Select
                ' ab is at most 20·18 = 360, so its largest square factor has a root of at most
                ' 18, which lies inside the scan to 21.
                kotae = a * b
                kousu2 = 1
                For i As Integer = 1 To 21
                    If kotae Mod (i * i) = 0 Then

                        kousu2 = i
                    End If
                Next
                kotae = kotae / kousu2 / kousu2
                ' A perfect-square product collapses the answer to one integer, a+b ± 2k. For
                ' example, a=2, b=8 gives ab=16 and k=4, so the answer is 18 for plus or 2 for
                ' minus.
                If kotae = 1 Then
                    m5 = (a + b + kousu2 * m * 2).ToString
                Else
                    ' For a=8, b=12 with a plus sign, ab=96 has largest square factor 16 (k=4) and
                    ' reduced radicand 6, so the answer is "20+8&6&".
                    m5 = m5 + m2 + (2 * kousu2).ToString + "&" + kotae.ToString + "&"
                End If
            Loop Until kotae < 100
            monst(j) = m3
            mkota(j) = m5

            stkota(j + 10) = m5
            If stkota(j) = m3 Then
                stkota(j) = m5
                stkota(j + 10) = ""
                stkota(j + 20) = ""
            End If
        Next


        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55 * (i - 1) + 55), "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, (55 * (i - 1) + 55), "(" + i.ToString + ") " + monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Generates ten products (√a ± √b)(√a ± √c) with a, b and c distinct. The product is expanded
    ''' into four terms, like radicands are combined, and the result is emitted with ascending
    ''' radicands.
    ''' </summary>
    Public Sub Mon3()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim hantei As Boolean = False
        Dim kosu1(4) As Integer
        Dim suu1(4) As Integer
        Dim a, b, c, m, n, kotk As Integer
        Dim m1, m2, m3, m4, m5, m6, m7, m8, m9, m10, m11 As String
        For yu3 As Integer = 1 To 10
            m1 = ""
            m2 = ""
            m3 = ""
            m4 = ""
            m5 = ""
            m8 = ""
            m10 = ""
            m9 = ""
            m11 = ""
            m6 = ""
            m7 = ""
            ' All seven values are squarefree, and the composites 6, 10 and 15 are written as
            ' products of prime roots such as "&2&&3&". Requiring all three to differ means no
            ' two-value product is a perfect square.
            Do
                Select Case rnd.Next(0, 7)

                    Case 0
                        a = 2
                        m8 = "&2&"
                    Case 1
                        a = 3
                        m8 = "&3&"
                    Case 2
                        a = 5
                        m8 = "&5&"
                    Case 3
                        a = 6
                        m8 = "&2&&3&"
                    Case 4
                        a = 7
                        m8 = "&7&"
                    Case 5
                        a = 10
                        m8 = "&2&&5&"
                    Case 6
                        a = 15
                        m8 = "&3&&5&"

                End Select
                Select Case rnd.Next(0, 7)

                    Case 0
                        b = 2
                        m9 = "&2&"
                    Case 1
                        b = 3
                        m9 = "&3&"
                    Case 2
                        b = 5
                        m9 = "&5&"
                    Case 3
                        b = 6
                        m9 = "&2&&3&"
                    Case 4
                        b = 7
                        m9 = "&7&"
                    Case 5
                        b = 10
                        m9 = "&2&&5&"
                    Case 6
                        b = 15
                        m9 = "&3&&5&"

                End Select
                Select Case rnd.Next(0, 7)

                    Case 0
                        c = 2
                        m10 = "&2&"
                    Case 1
                        c = 3
                        m10 = "&3&"
                    Case 2
                        c = 5
                        m10 = "&5&"
                    Case 3
                        c = 6
                        m10 = "&2&&3&"
                    Case 4
                        c = 7
                        m10 = "&7&"
                    Case 5
                        c = 10
                        m10 = "&2&&5&"
                    Case 6
                        c = 15
                        m10 = "&3&&5&"

                End Select
            Loop Until a <> b And a <> c And b <> c
            If rnd.Next(0, 2) < 1 Then
                m = -1
                m2 = "-"
            Else
                m = 1
                m2 = "+"
            End If
            If rnd.Next(0, 2) < 1 Then
                n = -1
                m6 = "-"
            Else
                n = 1
                m6 = "+"
            End If
            ' m11 is the sign of the √b·√c term, which is the product of the two chosen signs.
            If m * n > 0 Then
                m11 = "+"
            Else
                m11 = "-"
            End If

            m1 = "(" + "&" + a.ToString + "&" + m2 + "&" + b.ToString + "&" + ")" + "(" _
                + "&" + a.ToString + "&" + m6 + "&" + c.ToString + "&" + ")"
            ' Working line a ± √a√c ± √b√a ± √b√c, built from the prime-root markups before any
            ' simplification.
            stkota(yu3) = a.ToString + m6 + m8 + m10 + m2 + m9 + m8 + m11 + m9 + m10
            ' Each term is held as a radicand in kosu1 and a signed coefficient in suu1. Term 0 is
            ' the rational term a with radicand 1, and terms 1 to 3 are √(ab), √(ac) and √(bc).
            kosu1(0) = 1
            suu1(0) = a
            kosu1(1) = a * b
            suu1(1) = 1

            ' Products are at most 10·15 = 150, so any square factor has a root of at most 12,
            ' which is within the scan to 15. suu1(k) ends as the largest root whose square
            ' divides the product.
            For yu4 As Integer = 1 To 15
                If kosu1(1) Mod (yu4 * yu4) = 0 Then
                    suu1(1) = yu4
                End If

            Next
            kosu1(1) = kosu1(1) / suu1(1) / suu1(1)
            ' The coefficient takes the sign of its term only after simplification, so the root
            ' extraction works on positive numbers.
            suu1(1) = suu1(1) * m
            kosu1(2) = a * c
            suu1(2) = 1

            For yu4 As Integer = 1 To 15
                If kosu1(2) Mod (yu4 * yu4) = 0 Then
                    suu1(2) = yu4
                End If

            Next
            kosu1(2) = kosu1(2) / suu1(2) / suu1(2)
            suu1(2) = suu1(2) * n
            kosu1(3) = b * c
            suu1(3) = 1

            For yu4 As Integer = 1 To 15
                If kosu1(3) Mod (yu4 * yu4) = 0 Then
                    suu1(3) = yu4
                End If

            Next
            kosu1(3) = kosu1(3) / suu1(3) / suu1(3)
            suu1(3) = suu1(3) * m * n
            ' Scans every radicand from 1 to 225 in order and sums the coefficients of the terms
            ' sharing it. For a=2, b=3, c=6 with signs + and −, the terms 2, +√6, −2√3 and −3√2
            ' combine into "2-3&2&-2&3&+&6&".
            kotk = 0
            For dosuu As Integer = 1 To 15 * 15
                For ik1 As Integer = 0 To 3
                    If kosu1(ik1) = dosuu Then
                        kotk = kotk + suu1(ik1)
                        hantei = True
                    End If
                Next
                ' Radicand 1 starts the answer string with the rational total, even when it is 0.
                ' Every other radicand is appended only if some term used it.
                If dosuu = 1 Then
                    m7 = kotk.ToString
                Else
                    If hantei Then
                        ' Coefficients of ±1 drop the digit, a zero sum (cancelled terms) adds
                        ' nothing, and negative coefficients rely on ToString for the minus sign.
                        Select Case kotk
                            Case Is < -1
                                m7 = m7 + kotk.ToString + "&" + dosuu.ToString + "&"
                            Case -1
                                m7 = m7 + "-" + "&" + dosuu.ToString + "&"
                            Case 0
                                m7 = m7
                            Case 1
                                m7 = m7 + "+" + "&" + dosuu.ToString + "&"
                            Case Is > 1
                                m7 = m7 + "+" + kotk.ToString + "&" + dosuu.ToString + "&"

                        End Select
                    End If

                End If
                ' The total and the flag must be reset for every radicand, or one group's
                ' coefficient would leak into the next.
                kotk = 0
                hantei = False
            Next

            monst(yu3) = m1
            mkota(yu3) = m7
            stkota(yu3 + 10) = m7
            If stkota(yu3) = m1 Then
                stkota(yu3) = m7
                stkota(yu3 + 10) = ""
                stkota(yu3 + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)
        For yu3 As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55 * (yu3 - 1) + 55), "(" + yu3.ToString + ") " + monst(yu3) + "=" + mkota(yu3), 30)
            Else
                Gyou2(0, (55 * (yu3 - 1) + 55), "(" + yu3.ToString + ") " + monst(yu3), 30)
            End If

        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Generates ten products (k3√c ± k1√a)(k3√c ± k2√b) with distinct c, a and b and integer
    ''' coefficients. The answer is combined with the same four-term radicand grouping used by Mon3.
    ''' </summary>
    Public Sub mon4()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim hantei As Boolean = False
        Dim kosu1(4) As Integer
        Dim suu1(4) As Integer
        Dim a, b, c, amari1, amari2, amari3, m, n, kotk As Integer
        Dim m1, m2, m3, m4, m5, m6, m7, m8, m9, m10, m11, m12 As String
        For yu3 As Integer = 1 To 10
            m1 = ""
            m2 = ""
            m3 = ""
            m4 = ""
            m5 = ""
            m9 = ""
            m11 = ""
            m10 = ""
            m12 = ""
            m6 = ""
            m7 = ""
            Do
                Select Case rnd.Next(0, 7)

                    Case 0
                        c = 2
                        m11 = "&2&"
                    Case 1
                        c = 3
                        m11 = "&3&"
                    Case 2
                        c = 5
                        m11 = "&5&"
                    Case 3
                        c = 6
                        m11 = "&2&&3&"
                    Case 4
                        c = 7
                        m11 = "&7&"
                    Case 5
                        c = 10
                        m11 = "&2&&5&"
                    Case 6
                        c = 15
                        m11 = "&3&&5&"

                End Select
                Select Case rnd.Next(0, 7)

                    Case 0
                        a = 2
                        m9 = "&2&"
                    Case 1
                        a = 3
                        m9 = "&3&"
                    Case 2
                        a = 5
                        m9 = "&5&"
                    Case 3
                        a = 6
                        m9 = "&2&&3&"
                    Case 4
                        a = 7
                        m9 = "&7&"
                    Case 5
                        a = 10
                        m9 = "&2&&5&"
                    Case 6
                        a = 15
                        m9 = "&3&&5&"

                End Select
                Select Case rnd.Next(0, 7)

                    Case 0
                        b = 2
                        m10 = "&2&"
                    Case 1
                        b = 3
                        m10 = "&3&"
                    Case 2
                        b = 5
                        m10 = "&5&"
                    Case 3
                        b = 6
                        m10 = "&2&&3&"
                    Case 4
                        b = 7
                        m10 = "&7&"
                    Case 5
                        b = 10
                        m10 = "&2&&5&"
                    Case 6
                        b = 15
                        m10 = "&3&&5&"

                End Select
            Loop Until a <> b And a <> c And b <> c
            ' rnd.Next(1, 6) excludes 6, so each coefficient is 1 to 5.
            amari1 = rnd.Next(1, 6)
            amari2 = rnd.Next(1, 6)
            amari3 = rnd.Next(1, 6)
            ' A coefficient of 1 is omitted from the markup, giving "&a&" instead of "1&a&".
            If amari1 = 1 Then
                m6 = "&" + a.ToString + "&"
            Else
                m6 = amari1.ToString + "&" + a.ToString + "&"
            End If
            If amari2 = 1 Then
                m7 = "&" + b.ToString + "&"
            Else
                m7 = amari2.ToString + "&" + b.ToString + "&"
            End If
            If amari3 = 1 Then
                m8 = "&" + c.ToString + "&"
            Else
                m8 = amari3.ToString + "&" + c.ToString + "&"
            End If
            If rnd.Next(0, 2) < 1 Then
                m = -1
                m1 = "-"
            Else
                m = 1
                m1 = "+"
            End If
            If rnd.Next(0, 2) < 1 Then
                n = -1
                m2 = "-"
            Else
                n = 1
                m2 = "+"
            End If
            ' The two factors share the k3√c term, for example "(2&3&+&2&)(2&3&-3&5&)".
            m3 = "(" + m8 + m1 + m6 + ")" + "(" + m8 + m2 + m7 + ")"
            If m * n > 0 Then
                m12 = "+"
            Else
                m12 = "-"
            End If
            ' m9, m10 and m11 still hold the root markups of a, b and c here. This line must run
            ' before the combining loop overwrites m9 with the answer.
            stkota(yu3) = (amari3 * amari3 * c).ToString + m2 + (amari3 * amari2).ToString + m11 + m10 + m1 + (amari3 * amari1).ToString + m11 _
                + m9 + m12 + (amari1 * amari2).ToString + m9 + m10
            ' The terms are the constant c·k3², √(ca) with coefficient k3·k1·m, √(cb) with k3·k2·n
            ' and √(ab) with k1·k2·m·n.
            kosu1(0) = 1
            suu1(0) = c * amari3 * amari3
            kosu1(1) = c * a
            suu1(1) = 1

            ' Products of distinct values are at most 150, so the scan to 20 reaches every
            ' possible square root factor.
            For yu4 As Integer = 1 To 20
                If kosu1(1) Mod (yu4 * yu4) = 0 Then
                    suu1(1) = yu4
                End If

            Next
            kosu1(1) = kosu1(1) / suu1(1) / suu1(1)
            suu1(1) = suu1(1) * amari3 * amari1 * m
            kosu1(2) = c * b
            suu1(2) = 1

            For yu4 As Integer = 1 To 20
                If kosu1(2) Mod (yu4 * yu4) = 0 Then
                    suu1(2) = yu4
                End If

            Next
            kosu1(2) = kosu1(2) / suu1(2) / suu1(2)
            suu1(2) = suu1(2) * amari3 * amari2 * n
            kosu1(3) = a * b
            suu1(3) = 1

            For yu4 As Integer = 1 To 20
                If kosu1(3) Mod (yu4 * yu4) = 0 Then
                    suu1(3) = yu4
                End If

            Next
            kosu1(3) = kosu1(3) / suu1(3) / suu1(3)
            suu1(3) = suu1(3) * amari1 * amari2 * m * n
            ' m9 is reused as the answer accumulator. For c=3, a=2, b=5, k3=2, k1=1, k2=3 with
            ' signs + and −, the terms 12, +2√6, −6√15 and −3√10 become "12+2&6&-3&10&-6&15&".
            kotk = 0
            For dosuu As Integer = 1 To 20 * 20
                For ik1 As Integer = 0 To 3
                    If kosu1(ik1) = dosuu Then
                        kotk = kotk + suu1(ik1)
                        hantei = True
                    End If
                Next
                If dosuu = 1 Then
                    m9 = kotk.ToString
                Else
                    If hantei Then
                        Select Case kotk
                            Case Is < -1
                                m9 = m9 + kotk.ToString + "&" + dosuu.ToString + "&"
                            Case -1
                                m9 = m9 + "-" + "&" + dosuu.ToString + "&"
                            Case 0
                                m9 = m9
                            Case 1
                                m9 = m9 + "+" + "&" + dosuu.ToString + "&"
                            Case Is > 1
                                m9 = m9 + "+" + kotk.ToString + "&" + dosuu.ToString + "&"

                        End Select
                    End If

                End If
                kotk = 0
                hantei = False
            Next

            ' The problem, answer and stkota bands follow the same layout as the other generators,
            ' after which all rows are drawn.
            monst(yu3) = m3
            mkota(yu3) = m9
            stkota(yu3 + 10) = m9
            If stkota(yu3) = m3 Then
                stkota(yu3) = m9
                stkota(yu3 + 10) = ""
                stkota(yu3 + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)
        For yu3 As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55 * (yu3 - 1) + 55), "(" + yu3.ToString + ") " + monst(yu3) + "=" + mkota(yu3), 30)
            Else
                Gyou2(0, (55 * (yu3 - 1) + 55), "(" + yu3.ToString + ") " + monst(yu3), 30)
            End If

        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Generates ten squares (k3√c ± k1√a)² by reusing the two-factor machinery of mon4 with the
    ''' second factor forced equal to the first.
    ''' </summary>
    Public Sub Mon5()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim hantei As Boolean = False
        Dim kosu1(4) As Integer
        Dim suu1(4) As Integer
        Dim a, b, c, amari1, amari2, amari3, m, n, kotk As Integer
        Dim m1, m2, m3, m4, m5, m6, m7, m8, m9, m10, m11 As String
        For yu3 As Integer = 1 To 10
            m1 = ""
            m2 = ""
            m3 = ""
            m4 = ""
            m5 = ""
            m8 = ""
            m10 = ""
            m9 = ""
            m11 = ""

            ' Only c and a are drawn and must differ; b copies a, so the √(cb) term duplicates
            ' √(ca).
            Do
                Select Case rnd.Next(0, 7)

                    Case 0
                        c = 2
                        m10 = "&2&"
                    Case 1
                        c = 3
                        m10 = "&3&"
                    Case 2
                        c = 5
                        m10 = "&5&"
                    Case 3
                        c = 6
                        m10 = "&2&&3&"
                    Case 4
                        c = 7
                        m10 = "&7&"
                    Case 5
                        c = 10
                        m10 = "&2&&5&"
                    Case 6
                        c = 15
                        m10 = "&3&&5&"

                End Select
                Select Case rnd.Next(0, 7)

                    Case 0
                        a = 2
                        m8 = "&2&"
                    Case 1
                        a = 3
                        m8 = "&3&"
                    Case 2
                        a = 5
                        m8 = "&5&"
                    Case 3
                        a = 6
                        m8 = "&2&&3&"
                    Case 4
                        a = 7
                        m8 = "&7&"
                    Case 5
                        a = 10
                        m8 = "&2&&5&"
                    Case 6
                        a = 15
                        m8 = "&3&&5&"

                End Select
                b = a
            Loop Until c <> a
            ' amari2 copies amari1 and n copies m below, making both factors identical.
            amari1 = rnd.Next(1, 6)
            amari3 = rnd.Next(1, 6)
            amari2 = amari1

            If amari1 = 1 Then
                m5 = "&" + a.ToString + "&"
            Else
                m5 = amari1.ToString + "&" + a.ToString + "&"
            End If
            If amari2 = 1 Then
                m6 = "&" + b.ToString + "&"
            Else
                m6 = amari2.ToString + "&" + b.ToString + "&"
            End If
            If amari3 = 1 Then
                m7 = "&" + c.ToString + "&"
            Else
                m7 = amari3.ToString + "&" + c.ToString + "&"
            End If
            If rnd.Next(0, 2) < 1 Then
                m = -1
                m1 = "-"
            Else
                m = 1
                m1 = "+"
            End If
            n = m
            m2 = m1
            ' Written as a single squared factor, for example "(&2&-2&3&)^".
            m3 = "(" + m7 + m1 + m5 + ")" + "^"
            ' Working line k3²c ± 2·k1k3√c√a + k1²a, built from the markups in m10 and m8 before
            ' m9 is reused for the answer.
            stkota(yu3) = (amari3 * amari3 * c).ToString + m1 + "2×" + (amari1 * amari3).ToString + m10 + m8 + "+" + (amari1 * amari1 * a).ToString

            ' Terms 1 and 2 share radicand ca and equal coefficients, so grouping doubles the
            ' cross term. Term 3 has radicand a², which reduces to 1 and joins the constant.
            kosu1(0) = 1
            suu1(0) = c * amari3 * amari3
            kosu1(1) = c * a
            suu1(1) = 1

            For yu4 As Integer = 1 To 20
                If kosu1(1) Mod (yu4 * yu4) = 0 Then
                    suu1(1) = yu4
                End If

            Next
            kosu1(1) = kosu1(1) / suu1(1) / suu1(1)
            suu1(1) = suu1(1) * amari3 * amari1 * m
            kosu1(2) = c * b
            suu1(2) = 1

            For yu4 As Integer = 1 To 20
                If kosu1(2) Mod (yu4 * yu4) = 0 Then
                    suu1(2) = yu4
                End If

            Next
            kosu1(2) = kosu1(2) / suu1(2) / suu1(2)
            suu1(2) = suu1(2) * amari3 * amari2 * n
            kosu1(3) = a * b
            suu1(3) = 1

            ' The scan to 20 reaches a itself (at most 15), so a² reduces fully to radicand 1 with
            ' coefficient a·k1².
            For yu4 As Integer = 1 To 20
                If kosu1(3) Mod (yu4 * yu4) = 0 Then
                    suu1(3) = yu4
                End If

            Next
            kosu1(3) = kosu1(3) / suu1(3) / suu1(3)
            suu1(3) = suu1(3) * amari1 * amari2 * m * n
            ' For c=2, a=3, k3=1, k1=2 with a minus sign, the constant is 2+12 = 14 and the cross
            ' term is −4√6, giving "14-4&6&".
            kotk = 0
            For dosuu As Integer = 1 To 20 * 20
                For ik1 As Integer = 0 To 3
                    If kosu1(ik1) = dosuu Then
                        kotk = kotk + suu1(ik1)
                        hantei = True
                    End If
                Next
                If dosuu = 1 Then
                    m9 = kotk.ToString
                Else
                    If hantei Then
                        Select Case kotk
                            Case Is < -1
                                m9 = m9 + kotk.ToString + "&" + dosuu.ToString + "&"
                            Case -1
                                m9 = m9 + "-" + "&" + dosuu.ToString + "&"
                            Case 0
                                m9 = m9
                            Case 1
                                m9 = m9 + "+" + "&" + dosuu.ToString + "&"
                            Case Is > 1
                                m9 = m9 + "+" + kotk.ToString + "&" + dosuu.ToString + "&"

                        End Select
                    End If

                End If
                kotk = 0
                hantei = False
            Next

            monst(yu3) = m3
            mkota(yu3) = m9
            stkota(yu3 + 10) = m9
            If stkota(yu3) = m3 Then
                stkota(yu3) = m9
                stkota(yu3 + 10) = ""
                stkota(yu3 + 20) = ""
            End If
        Next
        Gyou2(0, 0, monst(0), 15)
        For yu3 As Integer = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, (55 * (yu3 - 1) + 55), "(" + yu3.ToString + ") " + monst(yu3) + "=" + mkota(yu3), 30)
            Else
                Gyou2(0, (55 * (yu3 - 1) + 55), "(" + yu3.ToString + ") " + monst(yu3), 30)
            End If

        Next
        PictureBox1.Image = img

    End Sub

End Class
