' Generates random square-root exercises. Mojis39 to Mojis42 expand a product of two binomials
' with square roots, and Mojis43 and Mojis44 rationalize a fraction whose denominator is a sum or
' difference of two roots. Each method sets mkind0, calls syoki(), writes the instruction into
' monst(0), and draws its values from rnd in a Do loop that retries until they meet its
' conditions. It then stores the problem text in monst0, the answer in mkota0 and stkota1, and an
' intermediate step in stkota0. The strings share a markup in which the arithmetic treats &n& as
' the square root of n and #a/b# as a fraction. In Mojis39 to Mojis42 the answer comes from
' listing the four product terms as radicand/coefficient pairs in m1 and m2, pulling square
' factors out of each radicand, and merging equal radicands in ascending order.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the problem (√r3 ± √r1)(√r3 ± √r2), where all three radicands are distinct, and its
    ''' simplified expansion.
    ''' </summary>
    Public Sub Mojis39()
        ' mkind0 is set before syoki() runs, and miti(1) and monst(0) are set after it; every
        ' method here keeps this order.
        mkind0 = 1
        syoki()
        miti(1) = 2
        ' The instruction text means "Compute the following."
        monst(0) = "次の計算をしなさい。"
        Dim r1 As Integer '前に出てくる数①
        Dim r2 As Integer '前に出てくる数②
        Dim r3 As Integer '後ろに出てくる数
        Dim r4 As Integer '後ろに出てくる数-①
        Dim r5 As Integer '後ろに出てくる数-②
        Dim m1() As Integer
        Dim m2() As Integer
        Dim s As Integer
        Dim st1 As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st8 As String
        Dim st9 As String
        Dim st10 As String
        Dim st11 As String
        Dim st12 As String
        Dim st13 As String
        Dim fl As Boolean
        ' Slots 0 to 3 of m1 and m2 describe the four terms of the expansion. m1(k) is the
        ' radicand after simplification and m2(k) is the signed integer coefficient.
        ReDim m1(4)
        ReDim m2(4)
        fl = False
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        st5 = ""
        st8 = ""
        st9 = ""
        st10 = ""
        st11 = ""
        st12 = ""
        st13 = ""
        ' Each draw picks one of seven values: 2, 3, 5, 6, 7, 10 or 15. The matching st string
        ' writes the root split into factors, e.g. 6 becomes "&2&&3&"; these factored forms appear
        ' only in the step string stkota0. The loop repeats until r1, r2 and r3 are pairwise
        ' different, so no two roots in the problem are alike.
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    r3 = 2
                    st10 = "&2&"
                Case 1
                    r3 = 3
                    st10 = "&3&"
                Case 2
                    r3 = 5
                    st10 = "&5&"
                Case 3
                    r3 = 6
                    st10 = "&2&&3&"
                Case 4
                    r3 = 7
                    st10 = "&7&"
                Case 5
                    r3 = 10
                    st10 = "&2&&5&"
                Case 6
                    r3 = 15
                    st10 = "&3&&5&"
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    r1 = 2
                    st8 = "&2&"
                Case 1
                    r1 = 3
                    st8 = "&3&"
                Case 2
                    r1 = 5
                    st8 = "&5&"
                Case 3
                    r1 = 6
                    st8 = "&2&&3&"
                Case 4
                    r1 = 7
                    st8 = "&7&"
                Case 5
                    r1 = 10
                    st8 = "&2&&5&"
                Case 6
                    r1 = 15
                    st8 = "&3&&5&"
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    r2 = 2
                    st9 = "&2&"
                Case 1
                    r2 = 3
                    st9 = "&3&"
                Case 2
                    r2 = 5
                    st9 = "&5&"
                Case 3
                    r2 = 6
                    st9 = "&2&&3&"
                Case 4
                    r2 = 7
                    st9 = "&7&"
                Case 5
                    r2 = 10
                    st9 = "&2&&5&"
                Case 6
                    r2 = 15
                    st9 = "&3&&5&"
            End Select
        Loop Until r3 <> r1 And r3 <> r2 And r1 <> r2
        ' r4 and st4 are the sign inside the first bracket, and r5 and st5 the sign inside the
        ' second, each chosen + or − with equal chance.
        If rnd.Next(0, 2) < 1 Then
            r4 = -1
            st4 = "-"
        Else
            r4 = 1
            st4 = "+"
        End If
        If rnd.Next(0, 2) < 1 Then
            r5 = -1
            st5 = "-"
        Else
            r5 = 1
            st5 = "+"
        End If
        ' The √r1·√r2 term takes the product of both bracket signs, so two equal signs give "+"
        ' and unequal signs give "−".
        If r4 * r5 > 0 Then
            st13 = "+"
        Else
            st13 = "-"
        End If
        ' Problem text: both brackets start with √r3, followed by the signed √r1 or √r2.
        st12 = "(&" & r3.ToString & "&" & st4 & "&" & r1.ToString & "&)(&" & r3.ToString & "&" & st5 & "&" & r2.ToString & "&)"
        ' Step text: r3 first (from √r3·√r3), then the three cross terms, each written with the
        ' factored roots. The radicals are not yet simplified or merged.
        stkota0 = r3.ToString & st5 & st10 & st9 & st4 & st8 & st10 & st13 & st8 & st9
        ' Term 0 is √r3·√r3. It becomes radicand 1 with coefficient r3, so it lands in the
        ' constant when terms are merged.
        m1(0) = 1
        m2(0) = r3
        m1(1) = r3 * r1
        m2(1) = 1
        ' The loop runs upward and keeps the last i whose square divides the radicand, which is
        ' the largest square factor. The products of two distinct drawn values are at most 150, so
        ' i up to 15 is enough. Example: 6·10 = 60 is divisible by 4 but not by 9, 16 and so on,
        ' so i = 2.
        For i As Integer = 1 To 15
            If m1(1) Mod (i * i) = 0 Then
                m2(1) = i
            End If
        Next
        ' Dividing by i twice is exact because i² divides the radicand. For 60 with i = 2 this
        ' leaves radicand 15 and coefficient 2, i.e. 2√15.
        m1(1) = m1(1) / m2(1) / m2(1)
        ' The extracted root becomes the coefficient, and the bracket sign is applied afterwards.
        m2(1) = m2(1) * r4
        m1(2) = r3 * r2
        m2(2) = 1
        For i As Integer = 1 To 15
            If m1(2) Mod (i * i) = 0 Then
                m2(2) = i
            End If
        Next
        m1(2) = m1(2) / m2(2) / m2(2)
        m2(2) = m2(2) * r5
        m1(3) = r1 * r2
        m2(3) = 1
        For i As Integer = 1 To 15
            If m1(3) Mod (i * i) = 0 Then
                m2(3) = i
            End If
        Next
        m1(3) = m1(3) / m2(3) / m2(3)
        ' √r1·√r2 carries both bracket signs.
        m2(3) = m2(3) * r4 * r5
        s = 0
        ' Like radicals are merged by scanning candidate radicands 1 to 225 in ascending order and
        ' adding the coefficients of every term with that radicand. The answer therefore lists the
        ' constant first and then the roots by increasing radicand. Example with r3 = 2, r1 = 3,
        ' r2 = 6 and both signs "+": the terms are 2, √6, 2√3 and 3√2, giving "2+3&2&+2&3&+&6&".
        For i As Integer = 1 To 225
            For k As Integer = 0 To 3
                If m1(k) = i Then
                    s = s + m2(k)
                    fl = True
                End If
            Next
            ' The constant is written without a sign check. Term 0 always has radicand 1, so the
            ' answer always begins with a number.
            If i = 1 Then
                st1 = s.ToString
            Else
                If fl Then
                    ' Zero sums, where radicals cancel, are dropped. A coefficient of ±1 shows
                    ' only its sign, and positive coefficients get an explicit "+" because they
                    ' never come first.
                    Select Case s
                        Case Is < -1
                            st1 = st1 & s.ToString & "&" & i.ToString & "&"
                        Case -1
                            st1 = st1 & "-&" & i.ToString & "&"
                        Case 0

                        Case 1
                            st1 = st1 & "+&" & i.ToString & "&"
                        Case Is > 1
                            st1 = st1 & "+" & s.ToString & "&" & i.ToString & "&"
                    End Select
                End If
            End If
            ' s and fl must be cleared for each radicand; otherwise coefficients would carry into
            ' the next one.
            s = 0
            fl = False
        Next
        ' The problem text goes to monst0, and the merged answer goes to both mkota0 and stkota1.
        monst0 = st12
        mkota0 = st1
        stkota1 = st1
        ' When the step text would only repeat the problem, the final answer takes its place in
        ' stkota0 and the later step slots are emptied.
        If stkota0 = st12 Then
            stkota0 = st1
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds (r6√r3 ± r4√r1)(r6√r3 ± r5√r2), which is Mojis39 with integer coefficients 1 to 5 in
    ''' front of each root.
    ''' </summary>
    Public Sub Mojis40()
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim r1 As Integer '前に出てくる数①
        Dim r2 As Integer '前に出てくる数②
        Dim r3 As Integer '後ろに出てくる数
        Dim r4 As Integer '前に出てくる文字①の係数
        Dim r5 As Integer '後ろに出てくる文字①の係数
        Dim r6 As Integer '前に出てくる文字②の係数
        Dim r7 As Integer '後ろに出てくる文字②の係数
        Dim r8 As Integer '後ろに出てくる数-①
        Dim r9 As Integer '後ろに出てくる数-②
        Dim m1() As Integer
        Dim m2() As Integer
        Dim s As Integer
        Dim st1 As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String
        Dim st7 As String
        Dim st8 As String
        Dim st9 As String
        Dim st10 As String
        Dim st11 As String
        Dim fl As Boolean
        ReDim m1(4)
        ReDim m2(4)
        fl = False
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        st5 = ""
        st8 = ""
        st9 = ""
        st10 = ""
        st11 = ""
        st6 = ""
        st7 = ""
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    r3 = 2
                    st10 = "&2&"
                Case 1
                    r3 = 3
                    st10 = "&3&"
                Case 2
                    r3 = 5
                    st10 = "&5&"
                Case 3
                    r3 = 6
                    st10 = "&2&&3&"
                Case 4
                    r3 = 7
                    st10 = "&7&"
                Case 5
                    r3 = 10
                    st10 = "&2&&5&"
                Case 6
                    r3 = 15
                    st10 = "&3&&5&"
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    r1 = 2
                    st8 = "&2&"
                Case 1
                    r1 = 3
                    st8 = "&3&"
                Case 2
                    r1 = 5
                    st8 = "&5&"
                Case 3
                    r1 = 6
                    st8 = "&2&&3&"
                Case 4
                    r1 = 7
                    st8 = "&7&"
                Case 5
                    r1 = 10
                    st8 = "&2&&5&"
                Case 6
                    r1 = 15
                    st8 = "&3&&5&"
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    r2 = 2
                    st9 = "&2&"
                Case 1
                    r2 = 3
                    st9 = "&3&"
                Case 2
                    r2 = 5
                    st9 = "&5&"
                Case 3
                    r2 = 6
                    st9 = "&2&&3&"
                Case 4
                    r2 = 7
                    st9 = "&7&"
                Case 5
                    r2 = 10
                    st9 = "&2&&5&"
                Case 6
                    r2 = 15
                    st9 = "&3&&5&"
            End Select
        Loop Until r3 <> r1 And r3 <> r2 And r1 <> r2
        ' rnd.Next(1, 6) yields 1 to 5. The same r6 multiplies √r3 in both brackets.
        r4 = rnd.Next(1, 6)
        r5 = rnd.Next(1, 6)
        r6 = rnd.Next(1, 6)
        ' A coefficient of 1 is omitted, so 1·√3 appears as "&3&" and 4·√3 as "4&3&".
        If r4 = 1 Then
            st1 = "&" & r1.ToString & "&"
        Else
            st1 = r4.ToString & "&" & r1.ToString & "&"
        End If
        If r5 = 1 Then
            st2 = "&" & r2.ToString & "&"
        Else
            st2 = r5.ToString & "&" & r2.ToString & "&"
        End If
        If r6 = 1 Then
            st3 = "&" & r3.ToString & "&"
        Else
            st3 = r6.ToString & "&" & r3.ToString & "&"
        End If
        If rnd.Next(0, 2) < 1 Then
            r8 = -1
            st4 = "-"
        Else
            r8 = 1
            st4 = "+"
        End If
        If rnd.Next(0, 2) < 1 Then
            r9 = -1
            st5 = "-"
        Else
            r9 = 1
            st5 = "+"
        End If
        ' Problem text: the shared first term st3, then each bracket's sign and second term.
        st7 = "(" & st3 & st4 & st1 & ")(" & st3 & st5 & st2 & ")"
        If r8 * r9 > 0 Then
            st11 = "+"
        Else
            st11 = "-"
        End If
        ' Step text with the coefficients already multiplied: the constant r6²·r3 and the three
        ' cross terms with products r6·r5, r6·r4 and r4·r5 in front of factored roots.
        stkota0 = (r6 * r6 * r3).ToString & st5 & (r6 * r5).ToString & st10 & st9 & st4 & (r6 * r4).ToString & st10 & st8 & st11 & (r4 * r5).ToString & st8 & st9
        m1(0) = 1
        ' √r3·√r3 with r6 twice gives the constant r3·r6².
        m2(0) = r3 * r6 * r6
        m1(1) = r3 * r1
        m2(1) = 1
        ' The radicands are still products of two values up to 15 (at most 150), so the limit of
        ' 20 covers every square factor.
        For i As Integer = 1 To 20
            If m1(1) Mod (i * i) = 0 Then
                m2(1) = i
            End If
        Next
        m1(1) = m1(1) / m2(1) / m2(1)
        ' Final coefficient = extracted root × both leading coefficients × bracket sign.
        m2(1) = m2(1) * r6 * r4 * r8
        m1(2) = r3 * r2
        m2(2) = 1
        For i As Integer = 1 To 20
            If m1(2) Mod (i * i) = 0 Then
                m2(2) = i
            End If
        Next
        m1(2) = m1(2) / m2(2) / m2(2)
        m2(2) = m2(2) * r6 * r5 * r9
        m1(3) = r1 * r2
        m2(3) = 1
        For i As Integer = 1 To 20
            If m1(3) Mod (i * i) = 0 Then
                m2(3) = i
            End If
        Next
        m1(3) = m1(3) / m2(3) / m2(3)
        m2(3) = m2(3) * r4 * r5 * r8 * r9
        s = 0
        ' Example: r6 = 2, r3 = 2, r4 = 1, r1 = 3, r5 = 1, r2 = 5 with signs "+" then "−". The
        ' terms are 8, 2√6, −2√10 and −√15, giving "8+2&6&-2&10&-&15&".
        For i As Integer = 1 To 400
            For k As Integer = 0 To 3
                If m1(k) = i Then
                    s = s + m2(k)
                    fl = True
                End If
            Next
            If i = 1 Then
                st6 = s.ToString
            Else
                If fl Then
                    Select Case s
                        Case Is < -1
                            st6 = st6 & s.ToString & "&" & i.ToString & "&"
                        Case -1
                            st6 = st6 & "-&" & i.ToString & "&"
                        Case 0

                        Case 1
                            st6 = st6 & "+&" & i.ToString & "&"
                        Case Is > 1
                            st6 = st6 & "+" & s.ToString & "&" & i.ToString & "&"
                    End Select
                End If
            End If
            s = 0
            fl = False
        Next
        monst0 = st7
        mkota0 = st6
        stkota1 = st6
        If stkota0 = st7 Then
            stkota0 = st6
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds the square (r6√r3 ± r4√r1)² by reusing the general two-bracket expansion with both
    ''' brackets made identical.
    ''' </summary>
    Public Sub Mojis41()
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim r1 As Integer '前に出てくる数①
        Dim r2 As Integer '前に出てくる数②
        Dim r3 As Integer '後ろに出てくる数
        Dim r4 As Integer '前に出てくる文字①の係数
        Dim r5 As Integer '後ろに出てくる文字①の係数
        Dim r6 As Integer '前に出てくる文字②の係数
        Dim r7 As Integer '後ろに出てくる文字②の係数
        Dim r8 As Integer '後ろに出てくる数-①
        Dim r9 As Integer '後ろに出てくる数-②
        Dim m1() As Integer
        Dim m2() As Integer
        Dim s As Integer
        Dim st1 As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String
        Dim st7 As String
        Dim st8 As String
        Dim st9 As String
        Dim fl As Boolean
        ReDim m1(4)
        ReDim m2(4)
        fl = False
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        st5 = ""
        st8 = ""
        st9 = ""
        st6 = ""
        st7 = ""
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    r3 = 2
                    st9 = "&2&"
                Case 1
                    r3 = 3
                    st9 = "&3&"
                Case 2
                    r3 = 5
                    st9 = "&5&"
                Case 3
                    r3 = 6
                    st9 = "&2&&3&"
                Case 4
                    r3 = 7
                    st9 = "&7&"
                Case 5
                    r3 = 10
                    st9 = "&2&&5&"
                Case 6
                    r3 = 15
                    st9 = "&3&&5&"
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    r1 = 2
                    st8 = "&2&"
                Case 1
                    r1 = 3
                    st8 = "&3&"
                Case 2
                    r1 = 5
                    st8 = "&5&"
                Case 3
                    r1 = 6
                    st8 = "&2&&3&"
                Case 4
                    r1 = 7
                    st8 = "&7&"
                Case 5
                    r1 = 10
                    st8 = "&2&&5&"
                Case 6
                    r1 = 15
                    st8 = "&3&&5&"
            End Select
            ' Copying r1 into r2 makes the second bracket equal to the first, so only r3 ≠ r1 has
            ' to be enforced.
            r2 = r1
        Loop Until r3 <> r1
        r4 = rnd.Next(1, 6)
        ' The copied coefficient r5 = r4 and the copied sign r9 = r8 keep both brackets identical.
        r5 = r4
        r6 = rnd.Next(1, 6)
        If r4 = 1 Then
            st1 = "&" & r1.ToString & "&"
        Else
            st1 = r4.ToString & "&" & r1.ToString & "&"
        End If
        If r5 = 1 Then
            st2 = "&" & r2.ToString & "&"
        Else
            st2 = r5.ToString & "&" & r2.ToString & "&"
        End If
        If r6 = 1 Then
            st3 = "&" & r3.ToString & "&"
        Else
            st3 = r6.ToString & "&" & r3.ToString & "&"
        End If
        If rnd.Next(0, 2) < 1 Then
            r8 = -1
            st4 = "-"
        Else
            r8 = 1
            st4 = "+"
        End If
        r9 = r8
        st5 = st4
        ' Only one bracket is shown, followed by "^", in the problem text.
        st7 = "(" & st3 & st4 & st1 & ")^"
        ' Step text in the form a² ± 2ab + b². It shows the constant r6²·r3, then "2×" with r4·r6
        ' in front of √r3√r1, then the last term, which is always "+" r4²·r1.
        stkota0 = (r6 * r6 * r3).ToString & st4 & "2×" & (r4 * r6).ToString & st9 & st8 & "+" & (r4 * r4 * r1).ToString
        m1(0) = 1
        m2(0) = r3 * r6 * r6
        m1(1) = r3 * r1
        m2(1) = 1
        For i As Integer = 1 To 20
            If m1(1) Mod (i * i) = 0 Then
                m2(1) = i
            End If
        Next
        m1(1) = m1(1) / m2(1) / m2(1)
        m2(1) = m2(1) * r6 * r4 * r8
        m1(2) = r3 * r2
        m2(2) = 1
        For i As Integer = 1 To 20
            If m1(2) Mod (i * i) = 0 Then
                m2(2) = i
            End If
        Next
        m1(2) = m1(2) / m2(2) / m2(2)
        m2(2) = m2(2) * r6 * r5 * r9
        ' r1·r1 is a perfect square, so the loop finds i = r1 (at most 15) and the radicand drops
        ' to 1. This term then merges with term 0 into the constant. Terms 1 and 2 share both
        ' radicand and coefficient, so they add up to double.
        m1(3) = r1 * r2
        m2(3) = 1
        For i As Integer = 1 To 20
            If m1(3) Mod (i * i) = 0 Then
                m2(3) = i
            End If
        Next
        m1(3) = m1(3) / m2(3) / m2(3)
        m2(3) = m2(3) * r4 * r5 * r8 * r9
        s = 0
        ' Example: r6 = 1, r3 = 2, r4 = 1, r1 = 3 with "+": the constant is 2 + 3 = 5 and √6 gets
        ' 1 + 1 = 2, giving "5+2&6&".
        For i As Integer = 1 To 400
            For k As Integer = 0 To 3
                If m1(k) = i Then
                    s = s + m2(k)
                    fl = True
                End If
            Next
            If i = 1 Then
                st6 = s.ToString
            Else
                If fl Then
                    Select Case s
                        Case Is < -1
                            st6 = st6 & s.ToString & "&" & i.ToString & "&"
                        Case -1
                            st6 = st6 & "-&" & i.ToString & "&"
                        Case 0

                        Case 1
                            st6 = st6 & "+&" & i.ToString & "&"
                        Case Is > 1
                            st6 = st6 & "+" & s.ToString & "&" & i.ToString & "&"
                    End Select
                End If
            End If
            s = 0
            fl = False
        Next
        monst0 = st7
        mkota0 = st6
        stkota1 = st6
        If stkota0 = st7 Then
            stkota0 = st6
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds the conjugate product (r6√r3 ± r4√r1)(r6√r3 ∓ r4√r1), whose answer is a single
    ''' integer.
    ''' </summary>
    Public Sub Mojis42()
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim r1 As Integer '前に出てくる数①
        Dim r2 As Integer '前に出てくる数②
        Dim r3 As Integer '後ろに出てくる数
        Dim r4 As Integer '前に出てくる文字①の係数
        Dim r5 As Integer '後ろに出てくる文字①の係数
        Dim r6 As Integer '前に出てくる文字②の係数
        Dim r7 As Integer '後ろに出てくる文字②の係数
        Dim r8 As Integer '後ろに出てくる数-①
        Dim r9 As Integer '後ろに出てくる数-②
        Dim m1() As Integer
        Dim m2() As Integer
        Dim s As Integer
        Dim st1 As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String
        Dim st7 As String
        Dim fl As Boolean
        ReDim m1(4)
        ReDim m2(4)
        fl = False
        st1 = ""
        st2 = ""
        st3 = ""
        st4 = ""
        st5 = ""
        st6 = ""
        st7 = ""
        ' The seven values are drawn as in Mojis39, but no factored strings are needed because the
        ' step text has no cross terms.
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    r3 = 2
                Case 1
                    r3 = 3
                Case 2
                    r3 = 5
                Case 3
                    r3 = 6
                Case 4
                    r3 = 7
                Case 5
                    r3 = 10
                Case 6
                    r3 = 15
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    r1 = 2
                Case 1
                    r1 = 3
                Case 2
                    r1 = 5
                Case 3
                    r1 = 6
                Case 4
                    r1 = 7
                Case 5
                    r1 = 10
                Case 6
                    r1 = 15
            End Select
            r2 = r1
        Loop Until r3 <> r1
        r4 = rnd.Next(1, 6)
        r5 = r4
        r6 = rnd.Next(1, 6)
        If r4 = 1 Then
            st1 = "&" & r1.ToString & "&"
        Else
            st1 = r4.ToString & "&" & r1.ToString & "&"
        End If
        If r5 = 1 Then
            st2 = "&" & r2.ToString & "&"
        Else
            st2 = r5.ToString & "&" & r2.ToString & "&"
        End If
        If r6 = 1 Then
            st3 = "&" & r3.ToString & "&"
        Else
            st3 = r6.ToString & "&" & r3.ToString & "&"
        End If
        ' The two bracket signs are always opposite, so the cross terms have equal size and
        ' opposite sign.
        If rnd.Next(0, 2) < 1 Then
            r8 = -1
            st4 = "-"
            r9 = 1
            st5 = "+"
        Else
            r8 = 1
            st4 = "+"
            r9 = -1
            st5 = "-"
        End If

        st7 = "(" & st3 & st4 & st1 & ")(" & st3 & st5 & st2 & ")"
        ' Step text as a difference of two squares: r6²·r3 − r5²·r2. Here r5 = r4 and r2 = r1.
        stkota0 = (r6 * r6 * r3).ToString & "-" & (r5 * r5 * r2).ToString
        m1(0) = 1
        m2(0) = r3 * r6 * r6
        m1(1) = r3 * r1
        m2(1) = 1
        For i As Integer = 1 To 20
            If m1(1) Mod (i * i) = 0 Then
                m2(1) = i
            End If
        Next
        m1(1) = m1(1) / m2(1) / m2(1)
        m2(1) = m2(1) * r6 * r4 * r8
        m1(2) = r3 * r2
        m2(2) = 1
        For i As Integer = 1 To 20
            If m1(2) Mod (i * i) = 0 Then
                m2(2) = i
            End If
        Next
        m1(2) = m1(2) / m2(2) / m2(2)
        m2(2) = m2(2) * r6 * r5 * r9
        m1(3) = r1 * r2
        m2(3) = 1
        For i As Integer = 1 To 20
            If m1(3) Mod (i * i) = 0 Then
                m2(3) = i
            End If
        Next
        m1(3) = m1(3) / m2(3) / m2(3)
        m2(3) = m2(3) * r4 * r5 * r8 * r9
        s = 0
        ' The merge adds the two cross terms to 0, and Case 0 drops them, so only the constant
        ' r6²·r3 − r4²·r1 remains. It can be negative: r6 = 1, r3 = 2, r4 = 1, r1 = 15 gives
        ' "-13".
        For i As Integer = 1 To 400
            For k As Integer = 0 To 3
                If m1(k) = i Then
                    s = s + m2(k)
                    fl = True
                End If
            Next
            If i = 1 Then
                st6 = s.ToString
            Else
                If fl Then
                    Select Case s
                        Case Is < -1
                            st6 = st6 & s.ToString & "&" & i.ToString & "&"
                        Case -1
                            st6 = st6 & "-&" & i.ToString & "&"
                        Case 0

                        Case 1
                            st6 = st6 & "+&" & i.ToString & "&"
                        Case Is > 1
                            st6 = st6 & "+" & s.ToString & "&" & i.ToString & "&"
                    End Select
                End If
            End If
            s = 0
            fl = False
        Next
        monst0 = st7
        mkota0 = st6
        stkota1 = st6
        If stkota0 = st7 Then
            stkota0 = st6
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds 1/(√r1 ± √r2) and its answer after multiplying top and bottom by the conjugate.
    ''' </summary>
    Public Sub Mojis43()
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim r1 As Integer '前に出てくる分母
        Dim r2 As Integer '前に出てくる分母②
        Dim r3 As Integer '計算後の分子
        Dim r4 As Integer '通分後の分母
        Dim ra As Integer
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        Do
            ' Denominator values come from a list of 14 numbers. The loop only requires r1 ≠ r2,
            ' which keeps r1 − r2 nonzero.
            Select Case rnd.Next(0, 14)
                Case 0
                    r1 = 2
                Case 1
                    r1 = 3
                Case 2
                    r1 = 5
                Case 3
                    r1 = 6
                Case 4
                    r1 = 7
                Case 5
                    r1 = 8
                Case 6
                    r1 = 10
                Case 7
                    r1 = 11
                Case 8
                    r1 = 13
                Case 9
                    r1 = 14
                Case 10
                    r1 = 15
                Case 11
                    r1 = 18
                Case 12
                    r1 = 20
                Case 13
                    r1 = 21
            End Select
            Select Case rnd.Next(0, 14)
                Case 0
                    r2 = 2
                Case 1
                    r2 = 3
                Case 2
                    r2 = 5
                Case 3
                    r2 = 6
                Case 4
                    r2 = 7
                Case 5
                    r2 = 8
                Case 6
                    r2 = 10
                Case 7
                    r2 = 11
                Case 8
                    r2 = 13
                Case 9
                    r2 = 14
                Case 10
                    r2 = 15
                Case 11
                    r2 = 18
                Case 12
                    r2 = 20
                Case 13
                    r2 = 21
            End Select
        Loop Until r1 <> r2
        ' ra and s2 give the sign shown in the problem, and s3 is the opposite sign used in the
        ' conjugate.
        If rnd.Next(0, 2) < 1 Then
            ra = -1
            s2 = "-"
            s3 = "+"
        Else
            ra = 1
            s2 = "+"
            s3 = "-"
        End If
        ' Problem text: numerator 1 over √r1 s2 √r2, inside #…# and wrapped in Þ…Ý.
        s5 = "Þ#1/&" & r1.ToString & "&" & s2 & "&" & r2.ToString & "&#Ý"
        ' Step text: the conjugate √r1 s3 √r2 in the numerator over the product of both brackets.
        stkota0 = "Þ#&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&/(&" & r1.ToString & "&" & s2 & "&" & r2.ToString & "&)(&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&)#Ý"
        ' The bracket product (√r1+√r2)(√r1−√r2) equals r1 − r2, so r3 is the rationalized
        ' denominator and is never zero.
        r3 = r1 - r2
        ' With a minus in the problem, the numerator is √r1 + √r2. A negative r3 moves the minus
        ' in front, and |r3| = 1 drops the fraction, so r3 = −1 gives −√r1 − √r2.
        If ra < 0 Then
            Select Case r3
                Case Is < -1
                    s4 = "-#&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&/" & Math.Abs(r3).ToString & "#"
                Case -1
                    s4 = "-&" & r1.ToString & "&-&" & r2.ToString & "&"
                Case 1
                    s4 = "&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&"
                Case Is > 1
                    s4 = "#&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&/" & Math.Abs(r3).ToString & "#"
            End Select
        Else
            ' With a plus in the problem, the numerator is √r1 − √r2. For a negative r3 the sign
            ' is absorbed by swapping to √r2 − √r1 over |r3|. Example: r1 = 3, r2 = 5 gives r3 =
            ' −2 and "#&5&-&3&/2#".
            Select Case r3
                Case Is < -1
                    s4 = "#&" & r2.ToString & "&" & s3 & "&" & r1.ToString & "&/" & Math.Abs(r3).ToString & "#"
                Case -1
                    s4 = "&" & r2.ToString & "&-&" & r1.ToString & "&"
                Case 1
                    s4 = "&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&"
                Case Is > 1
                    s4 = "#&" & r1.ToString & "&" & s3 & "&" & r2.ToString & "&/" & Math.Abs(r3).ToString & "#"
            End Select
        End If
        monst0 = s5
        mkota0 = s4
        stkota1 = s4
        If stkota0 = s5 Then
            stkota0 = s4
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds √r3/(√r1 ± √r2), where the numerator root is multiplied into the conjugate and the
    ''' resulting roots are simplified and reduced.
    ''' </summary>
    Public Sub Mojis44()
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim r1 As Integer '前に出てくる分母
        Dim r2 As Integer '前に出てくる分母②
        Dim r3 As Integer
        Dim r4 As Integer '計算後の分子
        Dim r5 As Integer '通分後の分母
        Dim ra As Integer
        Dim rb As Integer
        Dim rc As Integer
        Dim rd As Integer
        Dim re As Integer
        Dim rf As Integer
        Dim rg As Integer
        Dim rh As Integer
        Dim ri As Integer
        Dim sa As String
        Dim sb As String
        Dim sc As String
        Dim sd As String
        Dim se As String
        Dim sf As String
        Dim sg As String
        Dim sh As String
        Dim si As String
        sa = ""
        sb = ""
        sc = ""
        sd = ""
        se = ""
        sf = ""
        sg = ""
        sh = ""
        si = ""
        Do
            Select Case rnd.Next(0, 14)
                Case 0
                    r1 = 2
                Case 1
                    r1 = 3
                Case 2
                    r1 = 5
                Case 3
                    r1 = 6
                Case 4
                    r1 = 7
                Case 5
                    r1 = 8
                Case 6
                    r1 = 10
                Case 7
                    r1 = 11
                Case 8
                    r1 = 13
                Case 9
                    r1 = 14
                Case 10
                    r1 = 15
                Case 11
                    r1 = 18
                Case 12
                    r1 = 20
                Case 13
                    r1 = 21
            End Select
            Select Case rnd.Next(0, 14)
                Case 0
                    r2 = 2
                Case 1
                    r2 = 3
                Case 2
                    r2 = 5
                Case 3
                    r2 = 6
                Case 4
                    r2 = 7
                Case 5
                    r2 = 8
                Case 6
                    r2 = 10
                Case 7
                    r2 = 11
                Case 8
                    r2 = 13
                Case 9
                    r2 = 14
                Case 10
                    r2 = 15
                Case 11
                    r2 = 18
                Case 12
                    r2 = 20
                Case 13
                    r2 = 21
            End Select
            ' r3 is the radicand of the numerator and is drawn from the same 14 values as the
            ' denominators.
            Select Case rnd.Next(0, 14)
                Case 0
                    r3 = 2
                Case 1
                    r3 = 3
                Case 2
                    r3 = 5
                Case 3
                    r3 = 6
                Case 4
                    r3 = 7
                Case 5
                    r3 = 8
                Case 6
                    r3 = 10
                Case 7
                    r3 = 11
                Case 8
                    r3 = 13
                Case 9
                    r3 = 14
                Case 10
                    r3 = 15
                Case 11
                    r3 = 18
                Case 12
                    r3 = 20
                Case 13
                    r3 = 21
            End Select
            ' √r3·√r1 is simplified into ra√rc. The loop limit of 21 covers every square factor of
            ' products up to 21·20 = 420.
            rc = r3 * r1
            rb = 1
            For i As Integer = 1 To 21
                If rc Mod (i * i) = 0 Then
                    rb = i
                End If
            Next
            rc = rc / rb / rb
            ra = rb
            ' √r3·√r2 is simplified into re√rf in the same way.
            rf = r3 * r2
            rb = 1
            For i As Integer = 1 To 21
                If rf Mod (i * i) = 0 Then
                    rb = i
                End If
            Next
            rf = rf / rb / rb
            re = rb
        Loop Until r1 <> r2 And r3 <> r1 And r3 <> r2 And rc < 100 And rf < 100 And rc <> rf
        ' rd and sc give the sign shown in the problem, and sd is the conjugate sign.
        If rnd.Next(0, 2) < 1 Then
            rd = -1
            sc = "-"
            sd = "+"
        Else
            rd = 1
            sc = "+"
            sd = "-"
        End If
        ' Problem text: √r3 over √r1 sc √r2.
        si = "Þ#&" & r3.ToString & "&/&" & r1.ToString & "&" & sc & "&" & r2.ToString & "&#Ý"
        ' Step text: √r3 times the conjugate bracket over the product of the two brackets.
        stkota0 = "Þ#&" & r3.ToString & "&(&" & r1.ToString & "&" & sd & "&" & r2.ToString & "&)/(&" & r1.ToString & "&" & sc & "&" & r2.ToString & "&)(&" & r1.ToString & "&" & sd & "&" & r2.ToString & "&)#Ý"

        ' As in Mojis43, the denominator after rationalizing is r1 − r2, which is nonzero because
        ' r1 ≠ r2.
        r4 = r1 - r2

        ' Finds the largest i up to 25 that divides both coefficients and the denominator; |r1 −
        ' r2| ≤ 19 and ra, re ≤ 20. For a negative r4, Mod still returns 0 when i divides it, so
        ' the sign does not affect the test.
        rg = ra
        rh = re
        ri = r4
        rb = 1
        For i As Integer = 1 To 25
            If rg Mod i = 0 And rh Mod i = 0 And ri Mod i = 0 Then
                rb = i
            End If
        Next
        ' These divisions are exact because rb divides all three values, and the sign of r4 is
        ' kept.
        ra = rg / rb
        re = rh / rb
        r4 = ri / rb

        ' rc = 1 means √(r3·r1) was a whole number, so this term is just ra. Example: r3 = 2, r1 =
        ' 8 gives √16, i.e. "4". Otherwise a coefficient of 1 is left out.
        If rc = 1 Then
            sg = ra.ToString
        Else
            If ra = 1 Then
                sg = "&" & rc.ToString & "&"
            Else
                sg = ra.ToString & "&" & rc.ToString & "&"
            End If
        End If
        If rf = 1 Then
            sh = re.ToString
        Else
            If re = 1 Then
                sh = "&" & rf.ToString & "&"
            Else
                sh = re.ToString & "&" & rf.ToString & "&"
            End If
        End If
        If r4 = 1 Or r4 = -1 Then
            If rc = 1 Then
                sg = ra.ToString
            Else
                If ra = 1 Then
                    sg = "&" & rc.ToString & "&"
                Else
                    sg = ra.ToString & "&" & rc.ToString & "&"
                End If
            End If
        End If
        If rf = 1 Then
            sh = re.ToString
        Else
            If re = 1 Then
                sh = "&" & rf.ToString & "&"
            Else
                sh = re.ToString & "&" & rf.ToString & "&"
            End If
        End If
        ' With a minus in the problem, the numerator is ra√rc + re√rf, and the sign of r4 is
        ' placed as in Mojis43.
        If rd < 0 Then
            Select Case r4
                Case Is < -1
                    sf = "-#" & sg & sd & sh & "/" & Math.Abs(r4).ToString & "#"
                Case -1
                    sf = "-" & sg & "-" & sh
                Case 1
                    sf = sg & "+" & sh
                Case Is > 1
                    sf = "#" & sg & sd & sh & "/" & Math.Abs(r4).ToString & "#"
            End Select
        Else
            ' With a plus in the problem, the numerator is ra√rc − re√rf. A negative denominator
            ' swaps the order to sh − sg. Example: r3 = 2, r1 = 6, r2 = 10 gives 2√3 and 2√5 over
            ' −4; reducing by 2 leaves "#&5&-&3&/2#".
            Select Case r4
                Case Is < -1
                    sf = "#" & sh & sd & sg & "/" & Math.Abs(r4).ToString & "#"
                Case -1
                    sf = sh & "-" & sg
                Case 1
                    sf = sg & sd & sh
                Case Is > 1
                    sf = "#" & sg & sd & sh & "/" & Math.Abs(r4).ToString & "#"
            End Select
        End If
        ' The results are published as in the other methods, and the problem-equals-step check
        ' follows.
        monst0 = si
        mkota0 = sf
        stkota1 = sf
        If stkota0 = si Then
            stkota0 = sf
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

End Class
