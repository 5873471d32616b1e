' Builds ten-problem factorisation worksheets, one kind per method. Each method draws random
' integer (or, in Mon10 and Mon11, fractional) factors, expands them into the problem string, and
' writes the factored answer from the same numbers, so each answer multiplies back to its problem.
' A "^" after a letter stands for its square, as the expansion arithmetic shows. Every method
' calls syoki, sets miti(1) to 2 and clears the drawing area before filling monst (heading at 0,
' problems at 1 to 10) and mkota and stkota (answers at 1 to 10, with 11 to 30 emptied). It then
' draws the heading and ten rows through Gyou2 and assigns img to PictureBox1.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Problems have the form (a·c)x² + (a·b)x, and answers a'x(c'x + b'), where the common factor
    ''' of c and b has been moved into a. For example, a=2, c=6, b=-4 gives "12x^-8x" and the answer
    ''' "4x(3x-2)".
    ''' </summary>
    Public Sub mon4()
        Dim a, b, c, d, e, f As Integer
        Dim ks, kno, syo, k1, j1, i1 As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            syo = "" : k1 = "" : j1 = "" : i1 = "" : kno = "" : ks = ""
            kno = "" : syo = ""
            Select Case rnd.Next(0, 3)
                Case 0 : ks = "x"
                Case 1 : ks = "y"
                Case 2 : ks = "a"
            End Select
            ' a and c must differ, so a·c is at least 2 (for example 1·2) and the squared term
            ' always shows a numeric coefficient.
            Do : a = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
            Loop While a = c
            ' b is compared with c before its sign may flip, so |b| never equals c and the reduced
            ' bracket can never become ks+1 or ks-1.
            Do : b = rnd.Next(1, 10)
            Loop While b = c
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            d = a * c
            Select Case d
                Case Is < -1 : k1 = d.ToString & ks & "^"
                Case -1 : k1 = "-" & ks & "^"
                Case 1 : k1 = "" & ks & "^"
                Case Is > 1 : k1 = d.ToString & ks & "^"
            End Select
            d = a * b
            Select Case d
                Case Is < -1 : k1 = k1 & d.ToString & ks
                Case -1 : k1 = k1 & "-" & ks
                Case 1 : k1 = k1 & "+" & ks
                Case Is > 1 : k1 = k1 & "+" & d.ToString & ks
            End Select
            ' f ends as the largest i from 1 to 10 that divides both c and b. Because both are at
            ' most 9 in size, that is their greatest common divisor. Mod of a negative b by a
            ' divisor still gives 0.
            d = c : e = b : f = 1
            For i = 1 To 10
                If d Mod i = 0 And e Mod i = 0 Then f = i
            Next
            ' Both divisions are exact, so storing them back as Integer loses nothing. Multiplying
            ' a by the same f keeps a·c and a·b unchanged, so the answer still equals the problem.
            c = c / f : b = b / f
            a = a * f
            d = a
            Select Case d
                Case Is < -1 : syo = d.ToString & ks
                Case -1 : syo = "-" & ks
                Case 1 : syo = ks
                Case Is > 1 : syo = d.ToString & ks
            End Select

            d = c
            Select Case d
                Case Is < -1 : j1 = d.ToString & ks
                Case -1 : j1 = "-" & ks
                Case 1 : j1 = ks
                Case Is > 1 : j1 = d.ToString & ks
            End Select
            d = b
            Select Case d
                Case Is < 0 : i1 = d.ToString
                Case 0 : i1 = ""
                Case Is > 0 : i1 = "+" & d.ToString
            End Select

            ' For a=4, c=3, b=-2 this gives "4x(3x-2)". A positive b carries its own "+" from i1.
            kno = syo & "(" & j1 & i1 & ")"
            monst(n) = k1
            mkota(n) = kno
            stkota(n) = kno
            ' Slots n+10 and n+20 are emptied for every n, so stkota entries 11 to 30 are all
            ' blank after the loop.
            stkota(n + 10) = ""
            stkota(n + 20) = ""
        Next
        ' The heading goes at the origin with size argument 15, and the ten rows use 30.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                ' Row i is placed at y = 55·i (55 up to 550). The answer follows "=" only while
                ' RadioButton5 is checked; otherwise only the numbered problem is drawn.
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        ' The image is assigned only after all eleven lines are drawn.
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' This is the two-letter version of mon4: (a·c)x²y + (a·b)xy² factors as a'xy(c'x + b'y). For
    ''' example, a=3, c=2, b=-4 gives "6x^y-12xy^", f=2, and the answer "6xy(x-2y)".
    ''' </summary>
    Public Sub Mon5()
        Dim a, b, c, d, e, f As Integer
        Dim bun, ks, kno, syo, k1, j1, i1 As String
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            syo = "" : bun = "" : k1 = "" : j1 = "" : i1 = "" : kno = "" : ks = ""
            kno = "" : syo = ""
            ' The letters come in fixed pairs, x with y or a with b, and ks is always the letter
            ' inside the squared first term.
            Select Case rnd.Next(0, 2)
                Case 0 : ks = "x" : k1 = "y"
                Case 1 : ks = "a" : k1 = "b"
            End Select
            Do : a = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
            Loop While a = c
            Do : b = rnd.Next(1, 10)
            Loop While b = c
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            d = a * c
            Select Case d
                ' Here the caret follows ks ("6x^y", meaning x²y), while in the second term it
                ' follows k1 ("xy^", meaning xy²).
                Case Is < -1 : kno = d.ToString & ks & "^" & k1
                Case -1 : kno = "-" & ks & "^" & k1
                Case 1 : kno = "" & ks & "^" & k1
                Case Is > 1 : kno = d.ToString & ks & "^" & k1
            End Select
            d = a * b
            Select Case d
                Case Is < -1 : kno = kno & d.ToString & ks & k1 & "^"
                Case -1 : kno = kno & "-" & ks & k1 & "^"
                Case 1 : kno = kno & "+" & ks & k1 & "^"
                Case Is > 1 : kno = kno & "+" & d.ToString & ks & k1 & "^"
            End Select
            d = c : e = b : f = 1
            For i = 1 To 10
                If d Mod i = 0 And e Mod i = 0 Then f = i
            Next
            ' The same reduction as in mon4 applies: f divides c and b exactly, and a absorbs it,
            ' so a'·c' and a'·b' equal the original products.
            c = c / f : b = b / f
            a = a * f
            d = a
            Select Case d
                Case Is < -1 : syo = d.ToString & ks & k1
                Case -1 : syo = "-" & ks & k1
                Case 1 : syo = ks & k1
                Case Is > 1 : syo = d.ToString & ks & k1
            End Select

            d = c
            Select Case d
                Case Is < -1 : j1 = d.ToString & ks
                Case -1 : j1 = "-" & ks
                Case 1 : j1 = ks
                Case Is > 1 : j1 = d.ToString & ks
            End Select
            d = b
            Select Case d
                ' The bracket's second term carries the second letter, so b becomes the y (or b)
                ' coefficient.
                Case Is < -1 : i1 = d.ToString & k1
                Case -1 : i1 = "-" & k1
                Case 1 : i1 = "+" & k1
                Case Is > 1 : i1 = "+" & d.ToString & k1
            End Select

            bun = syo & "(" & j1 & i1 & ")"
            monst(n) = kno
            mkota(n) = bun
            stkota(n) = bun
            stkota(n + 10) = ""
            stkota(n + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Problems have the form (a·c)x² + (a·b)xy + (a·d)x, and answers a'x(c'x + b'y + d'). For
    ''' example, a=2, c=4, b=-6, d=2 gives "8x^-12xy+4x", h=2, and "4x(2x-3y+1)".
    ''' </summary>
    Public Sub Mon6()
        Dim a, b, c, d, e, f, g, h, i As Integer
        Dim bun, ks, syo, k1, k2, j1, i1 As String
        syoki()
        miti(1) = 2
        ' The local Integer g declared above hides the form's g, so Me. is needed to reach it.
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            syo = "" : bun = "" : k1 = "" : j1 = "" : i1 = "" : ks = ""
            syo = "" : k2 = ""
            Select Case rnd.Next(0, 2)
                Case 0 : ks = "x" : k1 = "y"
                Case 1 : ks = "a" : k1 = "b"
            End Select
            Do : a = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
            Loop While a = c
            Do : b = rnd.Next(1, 10)
            Loop While b = c
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            ' d is compared with b after b's sign may already have flipped, and with c before d's
            ' own flip.
            Do : d = rnd.Next(1, 10)
            Loop While d = b Or d = c
            If rnd.Next(0, 2) < 1 Then d = -1 * d

            e = a * c
            Select Case e
                Case Is < -1 : k2 = e.ToString & ks & "^"
                Case -1 : k2 = "-" & ks & "^"
                Case 1 : k2 = "" & ks & "^"
                Case Is > 1 : k2 = e.ToString & ks & "^"
            End Select
            e = a * b
            Select Case e
                Case Is < -1 : k2 = k2 & e.ToString & ks & k1
                Case -1 : k2 = k2 & "-" & ks & k1
                Case 1 : k2 = k2 & "+" & ks & k1
                Case Is > 1 : k2 = k2 & "+" & e.ToString & ks & k1
            End Select
            e = a * d
            Select Case e
                Case Is < -1 : k2 = k2 & e.ToString & ks
                Case -1 : k2 = k2 & "-" & ks
                Case 1 : k2 = k2 & "+" & ks
                Case Is > 1 : k2 = k2 & "+" & e.ToString & ks
            End Select

            ' h is the largest i up to 10 that divides all three of c, b and d, so all three
            ' bracket terms are reduced together. a is multiplied by h to keep each product the
            ' same.
            e = c : f = b : g = d : h = 1
            For i = 1 To 10
                If e Mod i = 0 And f Mod i = 0 And g Mod i = 0 Then h = i
            Next
            c = c / h : b = b / h : d = d / h
            a = a * h
            e = a
            Select Case e
                Case Is < -1 : syo = e.ToString & ks
                Case -1 : syo = "-" & ks
                Case 1 : syo = ks
                Case Is > 1 : syo = e.ToString & ks
            End Select
            e = c
            Select Case e
                Case Is < -1 : j1 = e.ToString & ks
                Case -1 : j1 = "-" & ks
                Case 1 : j1 = ks
                Case Is > 1 : j1 = e.ToString & ks
            End Select
            e = b
            Select Case e
                Case Is < -1 : i1 = e.ToString & k1
                Case -1 : i1 = "-" & k1
                Case 1 : i1 = "+" & k1
                Case Is > 1 : i1 = "+" & e.ToString & k1
            End Select
            e = d
            Select Case e
                Case Is < 0 : bun = e.ToString
                Case 0 : bun = ""
                Case Is > 0 : bun = "+" & e.ToString
            End Select
            ' k1 held the second letter until now. i1 has already used it, so k1 can be reused to
            ' hold the finished answer.
            k1 = syo & "(" & j1 & i1 & bun & ")"
            monst(n) = k2
            mkota(n) = k1
            stkota(n) = k1
            stkota(n + 10) = ""
            stkota(n + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Problems have the form x² + (a+b)x + ab, and answers (x+a)(x+b). For example, a=3, b=-5
    ''' gives "x^-2x-15" and "(x+3)(x-5)".
    ''' </summary>
    Public Sub Mon7()
        Dim a, b, c, d As Integer
        Dim bun, ks, syo, k1, k2, j1, i1 As String

        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            syo = "" : bun = "" : k1 = "" : j1 = "" : i1 = "" : ks = ""
            syo = "" : k2 = ""
            Select Case rnd.Next(0, 3)
                Case 0 : ks = "x"
                Case 1 : ks = "y"
                Case 2 : ks = "a"
            End Select
            ' Redrawing until |a| and |b| differ rules out a=b, which would be a perfect square,
            ' and a=-b, which would leave no x term. So c is never 0 here.
            Do : a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
            Loop While Math.Abs(a) = Math.Abs(b)

            c = a + b
            Select Case c
                Case Is < -1 : i1 = c.ToString & ks
                Case -1 : i1 = "-" & ks
                Case 0 : i1 = ""
                Case 1 : i1 = "+" & ks
                Case Is > 1 : i1 = "+" & c.ToString & ks
            End Select
            d = a * b
            Select Case d
                Case Is < 0 : j1 = d.ToString
                Case 0 : j1 = ""
                Case Is > 0 : j1 = "+" & d.ToString
            End Select
            k2 = ks & "^" & i1 & j1
            d = a
            Select Case d
                Case Is < 0 : syo = a.ToString
                Case 0 : syo = ""
                ' a and b are never 0, so each bracket always shows a signed constant.
                Case Is > 0 : syo = "+" & a.ToString
            End Select
            d = b
            Select Case d
                Case Is < 0 : bun = b.ToString
                Case 0 : bun = ""
                Case Is > 0 : bun = "+" & b.ToString
            End Select
            k1 = "(" & ks & syo & ")" & "(" & ks & bun & ")"

            monst(n) = k2
            mkota(n) = k1
            stkota(n) = k1
            stkota(n + 10) = ""
            stkota(n + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' b is set equal to a, so every problem is a perfect square x² + 2ax + a², answered as (x+a)².
    ''' For example, a=-4 gives "x^-8x+16" and "(x-4)^".
    ''' </summary>
    Public Sub Mon8()
        Dim a, b, c, d As Integer
        Dim bun, ks, syo, k1, k2, j1, i1 As String

        syoki()
        miti(1) = 2
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            syo = "" : bun = "" : k1 = "" : j1 = "" : i1 = "" : ks = ""
            syo = "" : k2 = ""
            Select Case rnd.Next(0, 3)
                Case 0 : ks = "x"
                Case 1 : ks = "y"
                Case 2 : ks = "a"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = a

            ' d is 2a, which is never 0, so the x term always appears.
            d = a + b
            Select Case d
                Case Is < -1 : i1 = d.ToString & ks
                Case -1 : i1 = "-" & ks
                Case 0 : i1 = ""
                Case 1 : i1 = "+" & ks
                Case Is > 1 : i1 = "+" & d.ToString & ks
            End Select
            c = a * b
            Select Case c
                Case Is < 0 : j1 = c.ToString
                Case 0 : j1 = ""
                Case Is > 0 : j1 = "+" & c.ToString
            End Select
            k2 = ks & "^" & i1 & j1
            d = a
            Select Case d
                Case Is < 0 : syo = a.ToString
                Case 0 : syo = ""
                Case Is > 0 : syo = "+" & a.ToString
            End Select
            d = b
            Select Case d
                Case Is < 0 : bun = b.ToString
                Case 0 : bun = ""
                Case Is > 0 : bun = "+" & b.ToString
            End Select
            ' The answer is built from ks and syo alone, followed by "^" to mark the square.
            k1 = "(" & ks & syo & ")" & "^"

            monst(n) = k2
            mkota(n) = k1
            stkota(n) = k1
            stkota(n + 10) = ""
            stkota(n + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' b is set to -a, so every problem is a difference of squares x² - a². Here a goes up to 15
    ''' rather than 9.
    ''' </summary>
    Public Sub Mon9()
        Dim a, b, c, d As Integer
        Dim bun, ks, syo, k1, k2, j1, i1 As String

        syoki()
        miti(1) = 2
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            syo = "" : bun = "" : k1 = "" : j1 = "" : i1 = "" : ks = ""
            syo = "" : k2 = ""
            Select Case rnd.Next(0, 3)
                Case 0 : ks = "x"
                Case 1 : ks = "y"
                Case 2 : ks = "a"
            End Select
            a = rnd.Next(1, 16)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = -1 * a

            ' d = a + b is always 0, so i1 stays empty and the problem is just ks^ followed by the
            ' negative constant. For example, a=7 gives "x^-49" and "(x+7)(x-7)".
            d = a + b
            Select Case d
                Case Is < -1 : i1 = d.ToString & ks
                Case -1 : i1 = "-" & ks
                Case 0 : i1 = ""
                Case 1 : i1 = "+" & ks
                Case Is > 1 : i1 = "+" & d.ToString & ks
            End Select
            c = a * b
            Select Case c
                Case Is < 0 : j1 = c.ToString
                Case 0 : j1 = ""
                Case Is > 0 : j1 = "+" & c.ToString
            End Select
            k2 = ks & "^" & i1 & j1
            d = a
            Select Case d
                Case Is < 0 : syo = a.ToString
                Case 0 : syo = ""
                Case Is > 0 : syo = "+" & a.ToString
            End Select
            d = b
            Select Case d
                Case Is < 0 : bun = b.ToString
                Case 0 : bun = ""
                Case Is > 0 : bun = "+" & b.ToString
            End Select
            ' When a was negated, the factors simply come out in the other order: a=-7 gives
            ' "(x-7)(x+7)".
            k1 = "(" & ks & syo & ")" & "(" & ks & bun & ")"

            monst(n) = k2
            mkota(n) = k1
            stkota(n) = k1
            stkota(n + 10) = ""
            stkota(n + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Factors are (x + a/c)(x + b/d) with both fractions in lowest terms. The problem coefficients
    ''' are the sum (ad+bc)/(cd) and the product ab/(cd), each reduced. Fractions are written as a
    ''' sign followed by "#numerator/denominator#".
    ''' </summary>
    Public Sub Mon10()
        Dim a, b, c, d, e, f, g As Integer
        Dim kt As Boolean, ks, k1, k2, k3, k4, k5, k7 As String
        syoki()
        miti(1) = 2
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            k1 = "" : k2 = "" : ks = "" : k3 = "" : k4 = "" : k7 = "" : k5 = ""
            Select Case rnd.Next(0, 3)
                Case 0 : ks = "x"
                Case 1 : ks = "y"
                Case 2 : ks = "a"
            End Select
            ' The draw repeats while the two fractions are equal (a·d = b·c), while either
            ' denominator reduces to 1, or while b/d is exactly -a/c, so every problem has two
            ' distinct, non-integer roots that are not opposites.
            Do : kt = False
                a = rnd.Next(1, 10)
                c = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                ' f is the common divisor of a and c found up to 10. That covers every case,
                ' because c is at most 10. CInt of the exact quotient gives a/c in lowest terms,
                ' for example 4/6 becoming 2/3.
                d = a : e = c : f = 1
                For i = 1 To 10
                    If d Mod i = 0 And e Mod i = 0 Then f = i
                Next
                a = CInt(d / f)
                c = CInt(e / f)
                b = rnd.Next(1, 10)
                d = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                e = b : f = d : g = 1
                For i = 1 To 10
                    If e Mod i = 0 And f Mod i = 0 Then g = i
                Next
                b = CInt(e / g)
                d = CInt(f / g)
                ' kt flags the opposite-fraction case, which would give a zero x term.
                If b = -1 * a And d = c Then kt = True
            Loop While a * d = b * c Or d = 1 Or c = 1 Or kt = True
            If c = 1 Then
                Select Case a
                    Case Is < 0 : k1 = a.ToString
                    Case 0 : k1 = ""
                    Case Is > 0 : k1 = "+" & a.ToString
                End Select
            Else
                If a = 0 Then
                    k1 = ""
                ElseIf a < 0 Then
                    ' The sign sits outside the markers and the numerator is its absolute value,
                    ' so -2/3 is written "-#2/3#".
                    k1 = "-" & "#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                Else
                    k1 = "+" & "#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                End If
            End If

            If d = 1 Then
                Select Case b
                    Case Is < 0 : k2 = b.ToString
                    Case 0 : k2 = ""
                    Case Is > 0 : k2 = "+" & b.ToString
                End Select
            Else
                If b = 0 Then
                    k2 = ""
                ElseIf b < 0 Then
                    k2 = "-" & "#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                Else
                    k2 = "+" & "#" & Math.Abs(b).ToString & "/" & d.ToString & "#"
                End If
            End If
            ' Each factor is the letter followed by its signed fraction, wrapped between the Í and
            ' Ì marker characters. For example, 1/2 and 1/3 give "Íx+#1/2#ÌÍx+#1/3#Ì".
            k7 = "Í" & ks & k1 & "Ì" & "Í" & ks & k2 & "Ì"

            ' (a/c) + (b/d) = (ad + bc)/(cd). The gcd loop runs to 100 because c·d can reach 100.
            ' For a=1, c=2, b=1, d=3 this gives 5/6, written "+#5/6#x".
            e = a * d + b * c : f = c * d : g = 1
            For i = 1 To 100
                If e Mod i = 0 And f Mod i = 0 Then g = i
            Next
            e = e / g : f = f / g
            ' If the reduced denominator is 1 the coefficient is printed as a whole number, with
            ' ±1 shown as a bare sign. For example, 1/2 and -3/2 give (2-6)/4 = -1, written "-x".
            If f = 1 Then
                Select Case e
                    Case Is < -1 : k3 = e.ToString & ks
                    Case -1 : k3 = "-" & ks
                    Case 0 : k3 = ""
                    Case 1 : k3 = "+" & ks
                    Case Is > 1 : k3 = "+" & e.ToString & ks
                End Select
            Else
                If e = 0 Then
                    k3 = ""
                ElseIf e < 0 Then
                    k3 = "-" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & ks
                Else
                    k3 = "+" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & ks
                End If
            End If
            ' The constant term is the product ab/(cd), reduced the same way. The example 1/2 and
            ' 1/3 gives "+#1/6#", so the problem reads "x^+#5/6#x+#1/6#".
            e = a * b : f = c * d : g = 1
            For i = 1 To 100
                If e Mod i = 0 And f Mod i = 0 Then g = i
            Next
            e = e / g : f = f / g
            If f = 1 Then
                Select Case e
                    Case Is < 0 : k4 = e.ToString
                    Case 0 : k4 = ""
                    Case Is > 0 : k4 = "+" & e.ToString
                End Select
            Else

                If e = 0 Then
                    k4 = ""
                ElseIf e < 0 Then
                    k4 = "-" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                Else
                    k4 = "+" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If
            ' The problem has the same shape as in the integer methods: letter, caret, x term,
            ' constant.
            k5 = ks & "^" & k3 & k4
            monst(n) = k5
            mkota(n) = k7
            stkota(n) = k7
            stkota(n + 10) = ""
            stkota(n + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' This is the fractional version of Mon8: the root a/c is repeated, so the problem is x² +
    ''' 2(a/c)x + a²/c², with a up to 19. For example, a=-3, c=2 gives "x^-3x+#9/4#".
    ''' </summary>
    Public Sub Mon11()
        Dim a, b, c, d, e, f, g As Integer
        Dim ks, k1, k2, k3, k4, k7 As String
        syoki()
        miti(1) = 2
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の式を因数分解しなさい。"
        For n = 1 To 10
            k1 = "" : ks = "" : k2 = "" : k3 = "" : k7 = "" : k4 = ""
            Select Case rnd.Next(0, 3)
                Case 0 : ks = "x"
                Case 1 : ks = "y"
                Case 2 : ks = "a"
            End Select
            ' The draw repeats until the reduced denominator is not 1, so every answer contains a
            ' fraction.
            Do
                a = rnd.Next(1, 20)
                c = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                d = a : e = c : f = 1
                ' Checking divisors only up to 10 is enough here, because c is at most 10 even
                ' though a can reach 19.
                For i = 1 To 10
                    If d Mod i = 0 And e Mod i = 0 Then f = i
                Next
                a = CInt(d / f)
                c = CInt(e / f)
                ' b and d copy the reduced a and c, so the coefficient code below is the same as
                ' Mon10's with equal factors.
                b = a
                d = c

            Loop While c = 1

            If c = 1 Then
                Select Case a
                    Case Is < 0 : k1 = a.ToString
                    Case 0 : k1 = ""
                    Case Is > 0 : k1 = "+" & a.ToString
                End Select
            Else
                If a = 0 Then
                    k1 = ""
                ElseIf a < 0 Then
                    k1 = "-" & "#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                Else
                    k1 = "+" & "#" & Math.Abs(a).ToString & "/" & c.ToString & "#"
                End If
            End If
            ' The single factor is wrapped between Í and Ì, then followed by Ò. For a=-3, c=2 this
            ' gives "Íx-#3/2#ÌÒ".
            k7 = "Í" & ks & k1 & "ÌÒ"

            ' The numerator 2ac over c² reduces by c, so for a=-3, c=2 the value -12/4 becomes -3
            ' and the x term prints as a whole number, "-3x".
            e = a * d + b * c : f = c * d : g = 1
            For i = 1 To 100
                If e Mod i = 0 And f Mod i = 0 Then g = i
            Next
            e = e / g : f = f / g
            If f = 1 Then
                Select Case e
                    Case Is < -1 : k2 = e.ToString & ks
                    Case -1 : k2 = "-" & ks
                    Case 0 : k2 = ""
                    Case 1 : k2 = "+" & ks
                    Case Is > 1 : k2 = "+" & e.ToString & ks
                End Select
            Else
                If e = 0 Then
                    k2 = ""
                ElseIf e < 0 Then
                    k2 = "-" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & ks
                Else
                    k2 = "+" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & ks
                End If
            End If
            ' a² and c² share no factor once a/c is in lowest terms, so the constant stays a
            ' proper fraction such as 9/4.
            e = a * b : f = c * d : g = 1
            For i = 1 To 100
                If e Mod i = 0 And f Mod i = 0 Then g = i
            Next
            e = e / g : f = f / g
            If f = 1 Then
                Select Case e
                    Case Is < 0 : k3 = e.ToString
                    Case 0 : k3 = ""
                    Case Is > 0 : k3 = "+" & e.ToString
                End Select
            Else

                If e = 0 Then
                    k3 = ""
                ElseIf e < 0 Then
                    k3 = "-" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                Else
                    k3 = "+" & "#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If
            ' Only the problem is stored in monst; the squared-factor answer built earlier goes
            ' into mkota and stkota.
            k4 = ks & "^" & k2 & k3
            monst(n) = k4
            mkota(n) = k7
            stkota(n) = k7
            stkota(n + 10) = ""
            stkota(n + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub


End Class
