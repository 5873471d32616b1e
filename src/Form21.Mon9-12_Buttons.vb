' Builds worksheets of ten random polynomial-expansion problems, draws them onto the shared img
' through g and Gyou2, and passes them to other forms. Mon9 to Mon12 each start with syoki and set
' miti(1) to layout 2. Each fills monst(1..10) with problem text and mkota(1..10) with the
' expanded answer. Each also fills stkota with a working step in slots 1 to 10, the answer again
' in 11 to 20 and an empty string in 21 to 30. Button12 later redraws whatever those arrays hold
' in the layout that miti(1) selects. The Button10, 20, 21 and 13 handlers copy the arrays into
' mondai, monkotas, moniti and monstkota before opening a fresh Form22, 23, 24 or 26.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten problems of the form (cX+bY)(eX+dY+a), with c from 1 to 9 and b, d, e and a from
    ''' -9 to 9 without zero. The two factors are printed in random order. Example: c=2, b=-3, e=1,
    ''' d=4, a=5 gives (2x-3y)(x+4y+5), the step 2x(x+4y+5)-3y(x+4y+5) and the answer
    ''' 2x^+5xy-12y^+10x-15y. A ^ after a letter marks that letter squared.
    ''' </summary>
    Public Sub Mon9()                     '分配法則
        syoki()
        ' Layout code read by Button12; 2 falls in its Case 0 To 2, which draws each problem
        ' followed by = and its answer.
        miti(1) = 2
        ' Clears the 600 by 610 drawing area so nothing from the previous sheet shows through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim str As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String
        Dim st7 As String
        Dim st8 As String
        Dim i As Integer = 1
        ' Runs exactly ten times, filling index i from 1 to 10. Every string is reset at the top
        ' so no text carries over from the previous problem.
        Do
            str = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""

            ' X and Y are either x and y or a and b, with equal chance.
            Select Case rnd.Next(0, 2)
                Case 0
                    st3 = "x"
                    st4 = "y"
                Case 1
                    st3 = "a"
                    st4 = "b"
            End Select

            ' c is never negative, so only its Case 1 and Case Is > 1 branches below are reached.
            ' d, b, a and e each get a random sign, and none of the five can be zero.
            c = rnd.Next(1, 10)
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If

            ' A coefficient of 1 or -1 shows only the letter or its minus sign. Terms placed after
            ' the first (st2, st5, st6) carry an explicit + when positive, while leading terms
            ' (str, st7) do not.
            Select Case c
                Case Is < -1
                    str = c.ToString & st3
                Case -1
                    str = "-" & st3
                Case 1
                    str = st3
                Case Is > 1
                    str = c.ToString & st3
            End Select
            Select Case d
                Case Is < -1
                    st2 = d.ToString & st4
                Case -1
                    st2 = "-" & st4
                Case 1
                    st2 = "+" & st4
                Case Is > 1
                    st2 = "+" & d.ToString & st4
            End Select
            Select Case b
                Case Is < -1
                    st5 = b.ToString & st4
                Case -1
                    st5 = "-" & st4
                Case 1
                    st5 = "+" & st4
                Case Is > 1
                    st5 = "+" & b.ToString & st4
            End Select
            Select Case a
                Case Is < 0
                    st6 = a.ToString
                Case 0
                    st6 = ""
                Case Is > 0
                    st6 = "+" & a.ToString

            End Select
            Select Case e
                Case Is < -1
                    st7 = e.ToString & st3
                Case -1
                    st7 = "-" & st3
                Case 1
                    st7 = st3
                Case Is > 1
                    st7 = e.ToString & st3
            End Select
            ' A coin toss decides which factor is written first. The answer is the same either way
            ' because it is built from the coefficients, not from this text.
            If rnd.Next(0, 2) < 1 Then
                monst(i) = "(" & str & st5 & ")(" & st7 & st2 & st6 & ")"
            Else
                monst(i) = "(" & st7 & st2 & st6 & ")(" & str & st5 & ")"
            End If
            ' Expands term by term: X^ gets c*e, XY gets c*d+b*e, Y^ gets d*b, X gets c*a and Y
            ' gets a*b. c*e can't be zero, so the answer always starts with an unsigned X^ term.
            ' The middle sum can cancel, as with c=1, d=3, b=3, e=-1, and then the XY term is
            ' dropped.
            f = c * e
            Select Case f
                Case Is < -1
                    st8 = f.ToString & st3 & "^"
                Case -1
                    st8 = "-" & st3 & "^"
                Case 0
                    st8 = ""
                Case 1
                    st8 = st3 & "^"
                Case Is > 1
                    st8 = f.ToString & st3 & "^"
            End Select
            f = c * d + b * e
            Select Case f
                Case Is < -1
                    st8 = st8 & f.ToString & st3 & st4
                Case -1
                    st8 = st8 & "-" & st3 & st4
                Case 0
                    st8 = st8
                Case 1
                    st8 = st8 & "+" & st3 & st4
                Case Is > 1
                    st8 = st8 & "+" & f.ToString & st3 & st4
            End Select
            f = d * b
            Select Case f
                Case Is < -1
                    st8 = st8 & f.ToString & st4 & "^"
                Case -1
                    st8 = st8 & "-" & st4 & "^"
                Case 0
                    st8 = st8 & ""
                Case 1
                    st8 = st8 & "+" & st4 & "^"
                Case Is > 1
                    st8 = st8 & "+" & f.ToString & st4 & "^"
            End Select
            f = c * a
            Select Case f
                Case Is < -1
                    st8 = st8 & f.ToString & st3
                Case -1
                    st8 = st8 & "-" & st3
                Case 0
                    st8 = st8 & ""
                Case 1
                    st8 = st8 & "+" & st3
                Case Is > 1
                    st8 = st8 & "+" & f.ToString & st3
            End Select
            f = a * b
            Select Case f
                Case Is < -1
                    st8 = st8 & f.ToString & st4
                Case -1
                    st8 = st8 & "-" & st4
                Case 0
                    st8 = st8 & ""
                Case 1
                    st8 = st8 & "+" & st4
                Case Is > 1
                    st8 = st8 & "+" & f.ToString & st4
            End Select
            mkota(i) = st8
            ' Working step: each term of the cX+bY factor multiplies the other factor, in cX then
            ' bY order whichever order the problem shows.
            stkota(i) = str & "(" & st7 & st2 & st6 & ")" & st5 & "(" & st7 & st2 & st6 & ")"
            ' Slot i+10 repeats the answer and slot i+20 is blanked, so each problem's step,
            ' answer and empty entry sit ten slots apart.
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
            i += 1
        Loop Until i > 10
        ' Heading at the top, then one problem per 55-pixel row starting at y=55, so problem 10
        ' lands at y=550.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' With RadioButton5 checked the answer follows an equals sign on the same line.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)

            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)

            End If
        Next i
        ' Assigning img to PictureBox1 after drawing is what makes the new sheet visible.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems (X+b)(X+a) with one letter X drawn from x, a, y and b, and b and a each
    ''' from -9 to 9 without zero. Example: b=3, a=-5 gives (x+3)(x-5), the step x^+(3-5)x+3×(-5)
    ''' and the answer x^-2x-15.
    ''' </summary>
    Public Sub Mon10()                    '乗法公式
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim str As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String
        Dim st7 As String
        Dim st8 As String
        Dim i As Integer = 1
        Do
            str = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""
            Select Case rnd.Next(0, 4)
                Case 0
                    st3 = "x"
                Case 1
                    st3 = "a"
                Case 2
                    st3 = "y"
                Case 3
                    st3 = "b"
            End Select
            c = 1
            d = 1
            ' Draws again until the two constants differ.
            Do
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
            Loop Until b <> a

            Select Case c
                Case Is < -1
                    str = c.ToString & st3
                Case -1
                    str = "-" & st3
                Case 1
                    str = st3
                Case Is > 1
                    str = c.ToString & st3
            End Select
            Select Case d
                Case Is < -1
                    st2 = d.ToString & st3
                Case -1
                    st2 = "-" & st3
                Case 1
                    st2 = st3
                Case Is > 1
                    st2 = d.ToString & st3
            End Select
            ' st4 and st5 are the signed constants written inside the factors. st7 and st8 wrap a
            ' negative constant in parentheses for the product in the step, so -5 becomes (-5).
            Select Case b
                Case Is < 0
                    st4 = b.ToString
                    st7 = "(" & st4 & ")"
                Case 0
                    st4 = ""
                    st7 = ""
                Case Is > 0
                    st4 = "+" & b.ToString
                    st7 = b.ToString

            End Select
            Select Case a
                Case Is < 0
                    st5 = a.ToString
                    st8 = "(" & st5 & ")"
                Case 0
                    st5 = ""
                    st8 = ""
                Case Is > 0
                    st5 = "+" & a.ToString
                    st8 = a.ToString
            End Select
            If a = b Then
                monst(i) = "(" & str & st4 & ")^"
                stkota(i) = st3 & "^" & "+2" & "×" & st7 & "×" & st3 & "+" & st7 & "^"
            Else
                monst(i) = "(" & str & st4 & ")(" & st2 & st5 & ")"
                ' Replace drops the + from a positive b so the bracket starts with the bare
                ' number, as in (3-5); a negative b keeps its minus, as in (-3+5).
                stkota(i) = st3 & "^" & "+(" & st4.Replace("+", "") & st5 & ")" & st3 & "+" & st7 & "×" & st8

            End If
            ' With c and d fixed at 1 the X^ term is always the bare letter and the middle
            ' coefficient is a+b. When a equals -b, for example 4 and -4, the middle term is left
            ' out and the answer is x^-16.
            e = c * d

            Select Case e
                Case Is < -1
                    st6 = e.ToString & st3 & "^"
                Case -1
                    st6 = "-" & st3 & "^"
                Case 0
                    st6 = ""
                Case 1
                    st6 = st3 & "^"
                Case Is > 1
                    st6 = e.ToString & st3 & "^"
            End Select
            e = c * a + d * b
            Select Case e
                Case Is < -1
                    st6 = st6 & e.ToString & st3
                Case -1
                    st6 = st6 & "-" & st3
                Case 0
                    st6 = st6 & ""
                Case 1
                    st6 = st6 & "+" & st3
                Case Is > 1
                    st6 = st6 & "+" & e.ToString & st3
            End Select
            ' The constant term is b*a and is never zero here, so it is always written with its
            ' sign.
            e = b * a
            Select Case e
                Case Is < 0
                    st6 = st6 & e.ToString
                Case 0
                    st6 = st6
                Case Is > 0
                    st6 = st6 & "+" & e.ToString
            End Select

            mkota(i) = st6
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
            i += 1
        Loop Until i > 10
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)

            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)

            End If
        Next i
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten perfect squares (X+b)^ with b from -20 to 20 without zero. Setting a equal to b
    ''' lets the general (X+b)(X+a) expansion below produce the square. Example: b=-7 gives (x-7)^,
    ''' the step x^-2×7×x+7^ and the answer x^-14x+49.
    ''' </summary>
    Public Sub Mon11()                    '乗法公式
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim str As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String

        Dim i As Integer = 1
        Do
            str = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""

            Select Case rnd.Next(0, 4)
                Case 0
                    st3 = "x"
                Case 1
                    st3 = "a"
                Case 2
                    st3 = "y"
                Case 3
                    st3 = "b"
            End Select
            c = 1
            d = 1
            b = rnd.Next(1, 21)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            a = b

            Select Case c
                Case Is < -1
                    str = c.ToString & st3
                Case -1
                    str = "-" & st3
                Case 1
                    str = st3
                Case Is > 1
                    str = c.ToString & st3
            End Select
            Select Case d
                Case Is < -1
                    st2 = d.ToString & st3
                Case -1
                    st2 = "-" & st3
                Case 1
                    st2 = st3
                Case Is > 1
                    st2 = d.ToString & st3
            End Select
            Select Case b
                Case Is < 0
                    st4 = b.ToString
                Case 0
                    st4 = ""
                Case Is > 0
                    st4 = "+" & b.ToString

            End Select
            Select Case a
                Case Is < 0
                    st5 = a.ToString
                Case 0
                    st5 = ""
                Case Is > 0
                    st5 = "+" & a.ToString
            End Select


            ' The ^ after the closing bracket shows the whole factor squared.
            monst(i) = "(" & str & st4 & ")^"

            ' The step writes the sign once, in front of 2, and uses the absolute value elsewhere.
            ' So b=-7 reads x^-2×7×x+7^ with no negative number inside.
            If b < 0 Then
                stkota(i) = st3 & "^-2×" & Math.Abs(b).ToString & "×" & st3 & "+" & Math.Abs(b).ToString & "^"
            Else
                stkota(i) = st3 & "^+2×" & b.ToString & "×" & st3 & "+" & b.ToString & "^"

            End If

            e = c * d
            Select Case e
                Case Is < -1
                    st6 = e.ToString & st3 & "^"
                Case -1
                    st6 = "-" & st3 & "^"
                Case 0
                    st6 = ""
                Case 1
                    st6 = st3 & "^"
                Case Is > 1
                    st6 = e.ToString & st3 & "^"
            End Select
            ' c*a+d*b is 2b here, so the middle term always appears, from -40 to 40 without zero.
            e = c * a + d * b
            Select Case e
                Case Is < -1
                    st6 = st6 & e.ToString & st3
                Case -1
                    st6 = st6 & "-" & st3
                Case 0
                    st6 = st6 & ""
                Case 1
                    st6 = st6 & "+" & st3
                Case Is > 1
                    st6 = st6 & "+" & e.ToString & st3
            End Select
            ' b*a is b squared, so the constant is always positive, from 1 to 400.
            e = b * a
            Select Case e
                Case Is < 0
                    st6 = st6 & e.ToString
                Case 0
                    st6 = st6
                Case Is > 0
                    st6 = st6 & "+" & e.ToString
            End Select


            mkota(i) = st6
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
            i += 1
        Loop Until i > 10
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)

            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)

            End If
        Next i
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten products (X+b)(X-b) with b from -20 to 20 without zero, by setting a to -b.
    ''' Example: b=6 gives (x+6)(x-6), the step x^-6^ and the answer x^-36.
    ''' </summary>
    Public Sub Mon12()                    '乗法公式
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を展開しなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim str As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String

        Dim i As Integer = 1
        Do
            str = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""

            Select Case rnd.Next(0, 4)
                Case 0
                    st3 = "x"
                Case 1
                    st3 = "a"
                Case 2
                    st3 = "y"
                Case 3
                    st3 = "b"
            End Select
            c = 1
            d = 1
            b = rnd.Next(1, 21)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            a = -1 * b

            Select Case c
                Case Is < -1
                    str = c.ToString & st3
                Case -1
                    str = "-" & st3
                Case 1
                    str = st3
                Case Is > 1
                    str = c.ToString & st3
            End Select
            Select Case d
                Case Is < -1
                    st2 = d.ToString & st3
                Case -1
                    st2 = "-" & st3
                Case 1
                    st2 = st3
                Case Is > 1
                    st2 = d.ToString & st3
            End Select
            Select Case b
                Case Is < 0
                    st4 = b.ToString
                Case 0
                    st4 = ""
                Case Is > 0
                    st4 = "+" & b.ToString

            End Select
            Select Case a
                Case Is < 0
                    st5 = a.ToString
                Case 0
                    st5 = ""
                Case Is > 0
                    st5 = "+" & a.ToString
            End Select


            monst(i) = "(" & str & st4 & ")(" & st2 & st5 & ")"
            ' The step is written with the absolute value, so b=-6 and b=6 give the same x^-6^.
            stkota(i) = st3 & "^-" & Math.Abs(b).ToString & "^"

            e = c * d
            Select Case e
                Case Is < -1
                    st6 = e.ToString & st3 & "^"
                Case -1
                    st6 = "-" & st3 & "^"
                Case 0
                    st6 = ""
                Case 1
                    st6 = st3 & "^"
                Case Is > 1
                    st6 = e.ToString & st3 & "^"
            End Select
            ' c*a+d*b is a+b, which is always 0 here, so the middle term never appears. b*a is
            ' minus b squared and always negative, from -1 to -400.
            e = c * a + d * b
            Select Case e
                Case Is < -1
                    st6 = st6 & e.ToString & st3
                Case -1
                    st6 = st6 & "-" & st3
                Case 0
                    st6 = st6 & ""
                Case 1
                    st6 = st6 & "+" & st3
                Case Is > 1
                    st6 = st6 & "+" & e.ToString & st3
            End Select
            e = b * a
            Select Case e
                Case Is < 0
                    st6 = st6 & e.ToString
                Case 0
                    st6 = st6
                Case Is > 0
                    st6 = st6 & "+" & e.ToString
            End Select


            mkota(i) = st6
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
            i += 1
        Loop Until i > 10
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)

            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)

            End If
        Next i
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies the current sheet into mondai, monkotas, moniti and monstkota, then reopens Form22.
    ''' The loops read indices 0 to 10 and 0 to 100, so every array involved needs at least those
    ''' sizes.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next i
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next i
        ' Closing the default instance first means Show opens a fresh Form22 rather than bringing
        ' forward one that is already open.
        Form22.Close()
        Form22.Show()
    End Sub

    ''' <summary>
    ''' Same copy as Button10_Click, then a fresh Form23 is opened.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next i
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next i
        Form23.Close()
        Form23.Show()
    End Sub
    ''' <summary>
    ''' Same copy as Button10_Click, then a fresh Form24 is opened.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next i
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next i
        Form24.Close()
        Form24.Show()
    End Sub

    ''' <summary>
    ''' Offers to put the drawn sheet on the clipboard. When PictureBox1 has no image, nothing is
    ''' copied and no confirmation appears. The True argument keeps the data on the clipboard after
    ''' the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim dlg As New DialogResult
        dlg = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If dlg = DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then Clipboard.SetDataObject(.Image, True) : MessageBox.Show("クリックボードにコピーしました。")
            End With
        End If
    End Sub

    ''' <summary>
    ''' Buttons 1 to 9 and 11 only regenerate a sheet; Button11 runs Mon10.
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
        mon4()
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
    ''' Opens a fresh Form25 without copying any arrays.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form25.Close()
        Form25.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current arrays in the layout chosen by miti(1), then switches to answer mode.
    ''' Beforehand it copies only stkota and miti(1..20), and it draws straight from monst and
    ''' mkota.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim s As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim x As Integer
        Dim j As Integer
        Dim z As Integer
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next i
        For i = 1 To 20
            moniti(i) = miti(i)
        Next i
        ' Layout 5 clears the sheet and draws its own heading, so it is skipped here to avoid
        ' doing that twice. Layout 4 draws its own smaller heading, so the heading is skipped for it.
        If Not moniti(1) = 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If
        ' Layouts 0 to 2 and 22 always show answers, at size 25, whatever RadioButton5 says. A
        ' value not listed leaves only the cleared sheet and its heading.
        Select Case miti(1)
            Case 0 To 2
                For i As Integer = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next i
            ' Problems on the left, answers in a column starting at x=400.
            Case 3
                For i As Integer = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                    Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
                Next i
            Case 4
                Gyou2(0, 0, monst(0), 15)
                For i As Integer = 1 To 5
                    s1 = ""
                    s2 = ""
                    s3 = ""
                    s = monst(i)
                    Gyou2(0, 110 * (i - 1) + 55, "(" & i.ToString & ") ", 15)
                    x = s.IndexOf("\")
                    s1 = s.Substring(0, x)
                    s = s.Substring(x + 1)
                    x = s.IndexOf("\")
                    s2 = s.Substring(0, x)
                    s3 = s.Substring(x + 1)
                    Gyou2(50, 110 * (i - 1) + 55 + 30, s2, 15)
                    Gyou2(90, 110 * (i - 1) + 55, s1, 15)
                    Gyou2(90, 110 * (i - 1) + 55 + 30, s3, 15)
                    g.DrawLine(pen1b, 50, 110 * (i - 1) + 55 + 72, 230, 110 * (i - 1) + 55 + 72)
                    If RadioButton5.Checked Then
                        Gyou2(90, 110 * (i - 1) + 55 + 60, mkota(i), 15)
                    End If
                Next i
                ' The right column shifts every x by 300 and restarts rows at i-6, so problem 6
                ' sits level with problem 1.
                j = 300
                For i As Integer = 6 To 10
                    s1 = ""
                    s2 = ""
                    s3 = ""
                    s = monst(i)
                    Gyou2(0 + j, 110 * (i - 6) + 55, "(" & i.ToString & ") ", 15)
                    x = s.IndexOf("\")
                    s1 = s.Substring(0, x)
                    s = s.Substring(x + 1)
                    x = s.IndexOf("\")
                    s2 = s.Substring(0, x)
                    s3 = s.Substring(x + 1)
                    Gyou2(50 + j, 110 * (i - 6) + 55 + 30, s2, 15)
                    Gyou2(50 + j + 40, 110 * (i - 6) + 55, s1, 15)
                    Gyou2(50 + j + 40, 110 * (i - 6) + 55 + 30, s3, 15)
                    g.DrawLine(pen1b, 50 + j, 110 * (i - 6) + 55 + 72, 50 + j + 180, 110 * (i - 6) + 55 + 72)
                    If RadioButton5.Checked Then
                        Gyou2(50 + j + 40, 110 * (i - 6) + 55 + 60, mkota(i), 15)
                    End If
                Next i
            ' Six problems in two columns of three. For i from 4, z=-510 pulls the row back up, so
            ' problem 4 lands at 170*4-100-510=70, the same y as problem 1. Each monst entry is
            ' split at one backslash into two lines, and each mkota entry into two values shown as
            ' s3,s4. Both entries must contain a backslash or Substring throws.
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)
                For i As Integer = 1 To 6
                    If i < 4 Then
                        j = 0
                        z = 0
                    Else
                        j = 300
                        z = -170 * 3
                    End If
                    s = monst(i)
                    x = s.IndexOf("\")
                    s1 = s.Substring(0, x)
                    s2 = s.Substring(x + 1)
                    s = mkota(i)
                    x = s.IndexOf("\")
                    s3 = s.Substring(0, x)
                    s4 = s.Substring(x + 1)
                    ' Answers are drawn here whatever RadioButton5 says.
                    Gyou2(0 + j, 170 * i - 100 + z, "(" & i.ToString & ")", 20)
                    Gkakko(70 + j, 170 * i - 90 + z, 150)
                    Gyou2(86 + j, 170 * i - 100 + z, s1, 20)
                    Gyou2(86 + j, 170 * i - 100 + 55 + z, s2, 20)
                    Gyou2(100 + j, 170 * i - 100 + 110 + z, s3 & "," & s4, 30)

                Next
            ' Drawn the same way as layouts 0 to 2.
            Case 22
                For i As Integer = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next i

        End Select
        PictureBox1.Image = img
        ' Hides this button and checks RadioButton5, so sheets generated afterwards by the Mon
        ' routines show their answers inline.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' An empty box fails too. The first box outside 1 to 10 is cleared and focused, and then
        ' nothing is copied or opened.
        Dim num As Integer
        If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox7.Text, num) OrElse num < 1 OrElse num > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If
        If Not Integer.TryParse(TextBox8.Text, num) OrElse num < 1 OrElse num > 10 Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If


        ' The sheet is copied and Form26 reopened only after all six boxes pass; the parsed
        ' numbers are not kept by this handler.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form26.Close()
        Form26.Show()
    End Sub
    ''' <summary>
    ''' Swallows any typed character other than a digit or backspace by marking the key handled.
    ''' Text that arrives without a key press, such as a paste, is not filtered here, so the parse
    ''' and range checks in Button13_Click still matter.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> vbBack Then
            e.Handled = True
        End If
    End Sub


End Class
