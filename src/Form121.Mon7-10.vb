' Generates worksheets of ten quadratic equations each, building every equation backwards from
' chosen roots so the answers are known exactly. Each of the four generators calls syoki, paints a
' white 600×610 rectangle with g, and fills three arrays. monst gets the heading at index 0 and
' the problems at 1–10, mkota gets the matching answers, and stkota gets worked steps in blocks of
' ten (1–10, 11–20, 21–30, 31–40). Each then draws the heading and the ten problems with Gyou2 on
' 55-pixel rows, adds an answer column at x=400 when RadioButton5 is checked, and assigns img to
' PictureBox1. Mon7 and Mon8 share one random search and differ only in how the equation is laid
' out.
Partial Public Class Form121
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds equations of the form (k+c)(k+d)=h(k+f) or =-h(k+f) whose roots are -a and -b.
    ''' Subtracting the right side from (k+c)(k+d) must leave (k+a)(k+b), so the right side is
    ''' forced to be (c+d-a-b)k+(cd-ab).
    ''' </summary>
    Public Sub Mon7()
        Dim a, b, c, d, e, f, h As Integer
        Dim A2, B2, C2, C1, D2, D1 As String
        Dim kou As String
        Dim owari As Boolean
        Dim hugou As Boolean

        syoki()

        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"
        ' Each pass fills index q of monst and mkota and indexes q, q+10, q+20 and q+30 of stkota.
        For q = 1 To 10
            hugou = False
            owari = False
            kou = ""
            A2 = ""
            B2 = ""
            C2 = ""
            C1 = ""
            D2 = ""
            D1 = ""
            ' The variable letter is chosen once per problem and used in every string built for
            ' it.
            Select Case rnd.Next(0, 3)
                Case 0
                    kou = "x"
                Case 1
                    kou = "y"
                Case 2
                    kou = "a"
            End Select
            ' The whole set a, b, c, d is redrawn until every test on the closing Loop While line
            ' is false.
            Do
                ' Roots are -a and -b with a and b in ±1..9. Equal magnitudes are redrawn so the
                ' two roots differ and a+b cannot be zero.
                Do
                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        a = -1 * a
                    End If
                    b = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        b = -1 * b
                    End If
                Loop While Math.Abs(a) = Math.Abs(b)
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If
                ' e and f are the coefficients the right-hand side must have so that (k+c)(k+d)
                ' minus (ek+f) equals k^2+(a+b)k+ab.
                e = c + d - (a + b)
                f = c * d - (a * b)
                ' Brute-force common divisor: h ends as the largest i from 1 to 200 dividing both
                ' e and f. VB Mod returns 0 for exact divisors of negative values too, and |f| is
                ' at most 162 because every input is at most 9 in size.
                h = 1
                For i = 1 To 200
                    If e Mod i = 0 And f Mod i = 0 Then
                        h = i
                    End If
                Next

                ' Storing the / result back into an Integer is exact here because h divides both
                ' values.
                e = e / h
                f = f / h
            Loop While Math.Abs(c) = Math.Abs(d) Or a * b = c * d Or a + b = c + d Or h = 1 Or Math.Abs(e) <> 1 Or Math.Abs(f) = Math.Abs(c) Or Math.Abs(f) = Math.Abs(d)
            ' A positive constant gets an explicit plus inside the factor; a negative one keeps
            ' its own minus.
            Select Case c
                Case Is < 0
                    C2 = c.ToString
                Case 0
                    C2 = ""
                Case Is > 0
                    C2 = "+" + c.ToString
            End Select
            Select Case d
                Case Is < 0
                    D2 = d.ToString
                Case 0
                    D2 = ""
                Case Is > 0
                    D2 = "+" + d.ToString
            End Select
            A2 = "(" + kou + C2 + ")" + "(" + kou + D2 + ")="
            ' Recomputed from the accepted numbers so the sign flip below starts from the signed,
            ' reduced values.
            e = (c + d - (a + b)) / h
            f = (c * d - (a * b)) / h
            ' A negative e is absorbed into a leading minus before h so the bracket begins with
            ' the bare letter. In the example e=1, so A2 becomes "(x+9)(x-2)=2(x-12)".
            If e < 0 Then
                e = -1 * e
                f = -1 * f
                A2 = A2 + "-" + (h).ToString + "("
            Else
                A2 = A2 + (h).ToString + "("
            End If

            Select Case e
                Case Is < -1
                    A2 = A2 + e.ToString + kou
                Case -1
                    A2 = A2 + "-" + kou
                Case 0
                    A2 = A2
                Case 1
                    A2 = A2 + kou
                Case Is > 1
                    A2 = A2 + e.ToString + kou
            End Select
            ' With no letter term, a positive f needs no leading plus; otherwise it is joined with
            ' "+".
            If e = 0 Then
                Select Case f
                    Case Is < 0
                        A2 = A2 + f.ToString
                    Case 0
                        A2 = A2
                    Case Is > 0
                        A2 = A2 + f.ToString
                End Select
            Else
                Select Case f
                    Case Is < 0
                        A2 = A2 + f.ToString
                    Case 0
                        A2 = A2
                    Case Is > 0
                        A2 = A2 + "+" + f.ToString
                End Select
            End If
            A2 = A2 + ")"
            ' The answers are the negated a and b, e.g. "x=-2, x=-3" for the example.
            B2 = kou + "=" + (-1 * a).ToString + ", " + kou + "=" + (-1 * b).ToString
            monst(q) = A2
            mkota(q) = B2
            ' Restores the unflipped e and f, because the worked step below moves h(ek+f) to the
            ' left side with its true signs.
            e = (c + d - (a + b)) / h
            f = (c * d - (a * b)) / h

            ' First worked step expands (k+c)(k+d) coefficient by coefficient; a coefficient of ±1
            ' is written as a bare sign before the letter.
            Select Case (c + d)
                Case Is < -1
                    C2 = (c + d).ToString + kou
                Case -1
                    C2 = "-" + kou
                Case 0
                    C2 = ""
                Case 1
                    C2 = "+" + kou
                Case Is > 1
                    C2 = "+" + (c + d).ToString + kou
            End Select

            Select Case (c * d)
                Case Is < 0
                    D2 = (c * d).ToString
                Case 0
                    D2 = ""
                Case Is > 0
                    D2 = "+" + (c * d).ToString
            End Select

            ' These terms are the right side carried across, so each sign is inverted. For the
            ' example, h*e=2 gives "-2x" and h*f=-24 gives "+24", yielding "x^+7x-18-2x+24=0".
            Select Case h * e
                Case Is < -1
                    C1 = "+" + CStr(-1 * h * e) + kou
                Case -1
                    C1 = "+" + kou
                Case 0
                    C1 = ""
                Case 1
                    C1 = "-" + kou
                Case Is > 1
                    C1 = "-" + ((e * h).ToString) + kou
            End Select

            Select Case h * f
                Case Is < 0
                    D1 = "+" + ((-1 * h * f).ToString)
                Case 0
                    D1 = ""
                Case Is > 0
                    D1 = "-" + ((h * f).ToString)
            End Select

            stkota(q) = kou + "^" + C2 + D2 + C1 + D1 + "=0"

            ' Second step collects terms: c+d-he equals a+b and cd-hf equals ab, so the example
            ' becomes "x^+5x+6=0".
            Select Case c + d - (e * h)
                Case Is < -1
                    C2 = (c + d - (h * e)).ToString + kou
                Case -1
                    C2 = "-" + kou
                Case 0
                    C2 = ""
                Case 1
                    C2 = "+" + kou
                Case Is > 1
                    C2 = "+" + (c + d - (h * e)).ToString + kou
            End Select

            Select Case c * d - (h * f)
                Case Is < 0
                    D2 = (c * d - (h * f)).ToString
                Case = 0
                    D2 = ""
                Case > 0
                    D2 = "+" + (c * d - (h * f)).ToString
            End Select
            stkota(q + 10) = kou + "^" + C2 + D2 + "=0"


            ' Third step is the factored form (k+a)(k+b)=0, e.g. "(x+2)(x+3)=0"; the fourth slot
            ' repeats the answer line.
            Select Case a
                Case Is < 0
                    C1 = a.ToString
                Case 0
                    C1 = ""
                Case Is > 0
                    C1 = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    D1 = b.ToString
                Case 0
                    D1 = ""
                Case Is > 0
                    D1 = "+" + b.ToString
            End Select
            stkota(q + 20) = "(" + kou + C1 + ")(" + kou + D1 + ")=0"
            If a = 0 Then
                stkota(q + 20) = kou + "(" + kou + D1 + ")=0"
            End If
            If b = 0 Then
                stkota(q + 20) = kou + "(" + kou + C1 + ")=0"
            End If
            stkota(q + 30) = B2
        Next


        ' The heading sits at the top; problem q is drawn at y=55*q, i.e. rows at 55, 110, … 550.
        Gyou2(0, 0, monst(0), 15)

        For q = 1 To 10
            ' With RadioButton5 checked, the answer is drawn on the same row at x=400, giving an
            ' answer-key sheet.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
                Gyou2(400, 55 * (q - 1) + 55, mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
            End If

        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Uses the same root search as Mon7 but moves everything to one side. The problem reads
    ''' h(k+f)-(k+c)(k+d)=0 or h(k+f)+(k+c)(k+d)=0, which is Mon7's equation or its negative, so the
    ''' roots stay -a and -b.
    ''' </summary>
    Public Sub Mon8()
        Dim a, b, c, d, e, f, h As Integer
        Dim A2, C2, C1, D2, D1, Q2, S0 As String
        Dim kou As String
        Dim owari As Boolean
        Dim hugou As Boolean
        Dim S3 As String

        syoki()

        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"
        For q = 1 To 10
            hugou = False
            owari = False
            kou = ""
            A2 = ""
            C2 = ""
            C1 = ""
            D2 = ""
            D1 = ""
            S3 = ""
            Q2 = ""
            S0 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    kou = "x"
                Case 1
                    kou = "y"
                Case 2
                    kou = "a"
            End Select
            ' Same acceptance rules as Mon7, so h equals |c+d-a-b| and the reduced e is ±1.
            Do
                Do
                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        a = -1 * a
                    End If
                    b = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        b = -1 * b
                    End If
                Loop While Math.Abs(a) = Math.Abs(b)
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If
                e = c + d - (a + b)
                f = c * d - (a * b)
                h = 1
                For i = 1 To 200
                    If e Mod i = 0 And f Mod i = 0 Then
                        h = i
                    End If
                Next

                e = e / h
                f = f / h
            Loop While Math.Abs(c) = Math.Abs(d) Or a * b = c * d Or a + b = c + d Or h = 1 Or Math.Abs(e) <> 1 Or Math.Abs(f) = Math.Abs(c) Or Math.Abs(f) = Math.Abs(d)

            Select Case c
                Case Is < 0
                    C2 = c.ToString
                Case 0
                    C2 = ""
                Case Is > 0
                    C2 = "+" + c.ToString
            End Select
            Select Case d
                Case Is < 0
                    D2 = d.ToString
                Case 0
                    D2 = ""
                Case Is > 0
                    D2 = "+" + d.ToString
            End Select
            A2 = "(" + kou + C2 + ")" + "(" + kou + D2 + ")=0"
            e = (c + d - (a + b)) / h
            f = (c * d - (a * b)) / h

            ' S3 is the sign placed before the factored product. When the original e is negative,
            ' flipping e and f to start the bracket with the bare letter also flips the whole h
            ' term, so the product is added instead of subtracted. With Mon7's example numbers the
            ' problem reads "2(x-12)-(x+9)(x-2)=0".
            If e < 0 Then
                e = -1 * e
                f = -1 * f
                Q2 = (h).ToString + "("
                S3 = "+"
            Else
                Q2 = (h).ToString + "("
                S3 = "-"
            End If

            Select Case e
                Case Is < -1
                    Q2 = Q2 + e.ToString + kou
                Case -1
                    Q2 = Q2 + "-" + kou
                Case 0
                    Q2 = Q2
                Case 1
                    Q2 = Q2 + kou
                Case Is > 1
                    Q2 = Q2 + e.ToString + kou
            End Select
            If e = 0 Then
                Select Case f
                    Case Is < 0
                        Q2 = Q2 + f.ToString
                    Case 0
                        Q2 = Q2
                    Case Is > 0
                        Q2 = Q2 + f.ToString
                End Select
            Else
                Select Case f
                    Case Is < 0
                        Q2 = Q2 + f.ToString
                    Case 0
                        Q2 = Q2
                    Case Is > 0
                        Q2 = Q2 + "+" + f.ToString
                End Select
            End If
            ' Q2 becomes the displayed problem and S0 the answer pair.
            Q2 = Q2 + ")" + S3 + A2
            S0 = kou + "=" + (-1 * a).ToString + ", " + kou + "=" + (-1 * b).ToString
            monst(q) = Q2
            mkota(q) = S0
            ' The worked steps use the unflipped e and f and start from (k+c)(k+d) minus the h
            ' term, exactly as in Mon7.
            e = (c + d - (a + b)) / h
            f = (c * d - (a * b)) / h
            Select Case (c + d)
                Case Is < -1
                    C2 = (c + d).ToString + kou
                Case -1
                    C2 = "-" + kou
                Case 0
                    C2 = ""
                Case 1
                    C2 = "+" + kou
                Case Is > 1
                    C2 = "+" + (c + d).ToString + kou
            End Select

            Select Case (c * d)
                Case Is < 0
                    D2 = (c * d).ToString
                Case 0
                    D2 = ""
                Case Is > 0
                    D2 = "+" + (c * d).ToString
            End Select

            ' Signs are inverted because these terms are the h part carried to the left side.
            Select Case h * e
                Case Is < -1
                    C1 = "+" + CStr(-1 * h * e) + kou
                Case -1
                    C1 = "+" + kou
                Case 0
                    C1 = ""
                Case 1
                    C1 = "-" + kou
                Case Is > 1
                    C1 = "-" + ((e * h).ToString) + kou
            End Select

            Select Case h * f
                Case Is < 0
                    D1 = "+" + ((-1 * h * f).ToString)
                Case 0
                    D1 = ""
                Case Is > 0
                    D1 = "-" + ((h * f).ToString)
            End Select

            stkota(q) = kou + "^" + C2 + D2 + C1 + D1 + "=0"

            ' Collected form: the coefficients reduce to a+b and ab.
            Select Case c + d - (e * h)
                Case Is < -1
                    C2 = (c + d - (h * e)).ToString + kou
                Case -1
                    C2 = "-" + kou
                Case 0
                    C2 = ""
                Case 1
                    C2 = "+" + kou
                Case Is > 1
                    C2 = "+" + (c + d - (h * e)).ToString + kou
            End Select

            Select Case c * d - (h * f)
                Case Is < 0
                    D2 = (c * d - (h * f)).ToString
                Case = 0
                    D2 = ""
                Case > 0
                    D2 = "+" + (c * d - (h * f)).ToString
            End Select
            stkota(q + 10) = kou + "^" + C2 + D2 + "=0"


            ' Factored step, then the answer line in the fourth slot.
            Select Case a
                Case Is < 0
                    C1 = a.ToString
                Case 0
                    C1 = ""
                Case Is > 0
                    C1 = "+" + a.ToString
            End Select

            Select Case b
                Case Is < 0
                    D1 = b.ToString
                Case 0
                    D1 = ""
                Case Is > 0
                    D1 = "+" + b.ToString
            End Select
            stkota(q + 20) = "(" + kou + C1 + ")(" + kou + D1 + ")=0"
            If a = 0 Then
                stkota(q + 20) = kou + "(" + kou + D1 + ")=0"
            End If
            If b = 0 Then
                stkota(q + 20) = kou + "(" + kou + C1 + ")=0"
            End If
            stkota(q + 30) = S0
        Next


        Gyou2(0, 0, monst(0), 15)

        For q = 1 To 10
            ' Answers are added at x=400 only when RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
                Gyou2(400, 55 * (q - 1) + 55, mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
            End If

        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds equations k^2+(a+b)k+ab=0 with roots -a and -b, but prints the three terms in a
    ''' random order so they must be rearranged before factoring.
    ''' </summary>
    Public Sub Mon9()
        Dim a, b, c, d As Integer
        Dim B2, C2, D2, E2, S2, S1 As String
        Dim kou As String

        Dim hugou As Boolean

        syoki()

        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の2次方程式を解きなさい。"
        For q = 1 To 10
            ' In this method C2 holds the variable letter and kou collects the equation text.
            hugou = True
            B2 = ""
            C2 = ""
            D2 = ""
            E2 = ""
            S1 = ""
            S2 = ""
            kou = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    C2 = "x"
                Case 1
                    C2 = "y"
                Case 2
                    C2 = "a"
            End Select
            ' Redraws when |a|=|b|, which also rules out a zero letter coefficient, or when both d
            ' and c are negative. Every accepted pair therefore has nonzero d and c, at least one
            ' of them positive, and falls into one of the three sign cases below.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                d = a + b
                c = (a * b)
                If d < 0 And c < 0 Then
                    hugou = False
                Else : hugou = True
                End If
            Loop While Math.Abs(a) = Math.Abs(b) = True Or hugou = False

            ' B2 and D2 hold magnitudes only; the signs come from the arrangement chosen below. A
            ' magnitude of 1 prints as the bare letter.
            Select Case d
                Case Is < -1
                    B2 = (Math.Abs(d)).ToString + C2
                Case -1
                    B2 = C2
                Case 0
                    B2 = ""
                Case 1
                    B2 = C2
                Case Is > 1
                    B2 = d.ToString + C2
            End Select
            Select Case c
                Case Is < 0
                    D2 = (Math.Abs(c)).ToString
                Case 0
                    D2 = ""
                Case Is > 0
                    D2 = (Math.Abs(c)).ToString
            End Select
            kou = C2 + "^" + B2 + D2
            ' Both coefficients positive: an order is picked at random with plus signs throughout.
            If d > 0 And c > 0 Then
                Select Case rnd.Next(0, 4)
                    Case 0
                        kou = D2 + "+" + B2 + "+" + C2 + "^"
                    Case 1
                        kou = B2 + "+" + D2 + "+" + C2 + "^"
                    Case 2
                        kou = B2 + "+" + C2 + "^" + "+" + D2
                    Case 3
                        kou = B2 + "+" + C2 + "^" + "+" + D2
                End Select
            End If

            ' d>0, c<0: a=-2, b=5 gives d=3, c=-10 and either "3x-10+x^" or "3x+x^-10".
            If d > 0 And c < 0 Then
                If rnd.Next(0, 2) < 1 Then
                    kou = B2 + "-" + D2 + "+" + C2 + "^"
                Else : kou = B2 + "+" + C2 + "^" + "-" + D2
                End If
            End If

            ' d<0, c>0: the constant leads and the letter term carries the minus.
            If d < 0 And c > 0 Then
                If rnd.Next(0, 2) < 1 Then
                    kou = D2 + "-" + B2 + "+" + C2 + "^"
                Else : kou = D2 + "+" + C2 + "^" + "-" + B2
                End If
            End If
            kou = kou + "=0"
            ' Answers are -a and -b, e.g. "x=2, x=-5" for the example above.
            E2 = C2 + "=" + (-1 * a).ToString + ", " + C2 + "=" + (-1 * b).ToString

            monst(q) = kou
            mkota(q) = E2

            ' Worked steps: standard order with explicit signs ("x^+3x-10=0"), the factored form
            ' ("(x-2)(x+5)=0"), then the answer; the fourth slot is empty.
            Select Case a + b
                Case Is < -1
                    B2 = (a + b).ToString + C2
                Case -1
                    B2 = "-" + C2
                Case 0
                    B2 = ""
                Case 1
                    B2 = "+" + C2
                Case Is > 1
                    B2 = "+" + (a + b).ToString + C2
            End Select
            Select Case (b * a)
                Case Is < 0
                    D2 = ((a * b).ToString)
                Case 0
                    D2 = ""
                Case Is > 0
                    D2 = "+" + (a * b).ToString
            End Select
            stkota(q) = C2 + "^" + B2 + D2 + "=0"

            Select Case a
                Case Is < 0
                    S1 = a.ToString
                Case 0
                    S1 = ""
                Case Is > 0
                    S1 = "+" + a.ToString
            End Select
            Select Case b
                Case Is < 0
                    S2 = b.ToString
                Case 0
                    S2 = ""
                Case Is > 0
                    S2 = "+" + b.ToString
            End Select
            stkota(q + 10) = "(" + C2 + S1 + ")(" + C2 + S2 + ")=0"
            stkota(q + 20) = E2
            stkota(q + 30) = ""
        Next


        Gyou2(0, 0, monst(0), 15)

        For q = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
                Gyou2(400, 55 * (q - 1) + 55, mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
            End If

        Next

        PictureBox1.Image = img


    End Sub
    ''' <summary>
    ''' Builds equations with two fractional roots W/C and X/F by expanding (Ck+A)(Fk+B) and
    ''' dividing by CF. The problem k^2+(AF+BC)/(CF)k+AB/(CF)=0 therefore shows fractional
    ''' coefficients, written in the #numerator/denominator# notation used throughout this method.
    ''' </summary>
    Public Sub Mon10()
        Dim A, B, C, D, E, F, H, W, X As Integer
        Dim V2, V3, V4, W2 As Integer
        Dim A1, B1, C1, M1, Q1, R1, S1, T1, U1, V1, W1 As String
        syoki()
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"
        miti(1) = 3
        For i = 1 To 10
            A1 = ""
            B1 = ""
            C1 = ""
            S1 = ""
            T1 = ""
            W1 = ""
            U1 = ""
            V1 = ""
            R1 = ""
            M1 = ""
            Q1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    C1 = "x"
                Case 1
                    C1 = "y"
                Case 2
                    C1 = "a"
            End Select

            ' Each root gets a numerator in ±1..9 and a denominator in 1..10, reduced by the
            ' largest common divisor found by trial up to 10. For example, A=-6, C=4 becomes A=-3,
            ' C=2.
            Do
                A = rnd.Next(1, 10)
                C = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    A = -1 * A
                End If
                D = A
                E = C
                H = 1
                For q = 1 To 10
                    If D Mod q = 0 And E Mod q = 0 Then
                        H = q
                    End If
                Next
                A = D / H
                C = E / H
                B = rnd.Next(1, 10)
                F = rnd.Next(1, 11)
                If rnd.Next(0, 2) < 1 Then
                    B = -1 * B
                End If
                D = B
                E = F
                H = 1
                For q = 1 To 10
                    If D Mod q = 0 And E Mod q = 0 Then
                        H = q
                    End If
                Next
                B = D / H
                F = E / H
            Loop While A * F = B * C Or F = 1 Or C = 1
            ' W is the first root's numerator (root = W/C); A1 writes that root with any minus
            ' placed before the fraction.
            W = -1 * A
            If C = 1 Then
                Select Case W
                    Case Is < 0
                        A1 = W.ToString
                    Case 0
                        A1 = ""
                    Case Is > 0
                        A1 = W.ToString
                End Select
            Else
                Select Case W
                    Case 0
                        A1 = ""
                    Case Is < 0
                        A1 = "-#" + Math.Abs(W).ToString + "/" + C.ToString + "#"
                    Case Else
                        A1 = "#" + Math.Abs(W).ToString + "/" + C.ToString + "#"
                End Select
            End If
            ' V1 is the factor Ck+A. Since W=-A, both branches append +A, e.g. A=1, C=2 gives
            ' "2x+1".
            V1 = C.ToString + C1
            If C = 1 Then
                V1 = C1
            End If
            If W > 0 Then
                V1 = V1 + "-" + W.ToString
            Else
                V1 = V1 + "+" + Math.Abs(W).ToString
            End If
            ' Same construction for the second root X/F and its factor Fk+B; B=-1, F=3 gives root
            ' "#1/3#" and factor "3x-1".
            X = -1 * B
            If F = 1 Then
                Select Case X
                    Case Is < 0
                        B1 = X.ToString
                    Case 0
                        B1 = ""
                    Case Is > 0
                        B1 = X.ToString
                End Select
            Else
                Select Case X
                    Case 0
                        B1 = ""
                    Case Is < 0
                        B1 = "-#" + Math.Abs(X).ToString + "/" + F.ToString + "#"
                    Case Else
                        B1 = "#" + Math.Abs(X).ToString + "/" + F.ToString + "#"
                End Select
            End If
            U1 = F.ToString + C1
            If F = 1 Then
                U1 = C1
            End If
            If X > 0 Then
                U1 = U1 + "-" + X.ToString
            Else
                U1 = U1 + "+" + Math.Abs(X).ToString
            End If
            ' For the example, M1 reads "x=-#1/2#, x=#1/3#".
            M1 = C1 + "=" + A1 + ", " + C1 + "=" + B1

            ' The letter coefficient is (AF+BC)/(CF), reduced by trial division up to 100, which
            ' covers CF's maximum of 100. A zero numerator makes H equal CF, so the term reduces
            ' to 0/1 and is omitted. In the example D=1, E=6 gives "+#1/6#x".
            D = A * F + B * C
            E = C * F
            H = 1
            For q = 1 To 100
                If D Mod q = 0 And E Mod q = 0 Then
                    H = q
                End If
            Next
            D = D / H
            E = E / H
            If E = 1 Then
                Select Case D
                    Case Is < -1
                        R1 = D.ToString + C1
                    Case -1
                        R1 = "-" + C1
                    Case 0
                        R1 = ""
                    Case 1
                        R1 = "+" + C1
                    Case Is > 1
                        R1 = "+" + D.ToString + C1
                End Select
            Else
                Select Case D
                    Case 0
                        R1 = ""
                    Case Is < 0
                        R1 = "-#" + Math.Abs(D).ToString + "/" + E.ToString + "#" + C1
                    Case Else
                        R1 = "+#" + Math.Abs(D).ToString + "/" + E.ToString + "#" + C1
                End Select
            End If
            ' V3 and V2 keep this reduced numerator and denominator for the cleared-denominator
            ' step.
            V3 = D
            V2 = E
            ' The constant AB/(CF) is reduced the same way; the example gives "-#1/6#", so the
            ' problem is "x^+#1/6#x-#1/6#=0".
            D = A * B
            E = C * F
            H = 1
            For q = 1 To 100
                If D Mod q = 0 And E Mod q = 0 Then
                    H = q
                End If
            Next
            D = D / H
            E = E / H
            If E = 1 Then
                Select Case D
                    Case Is < 0
                        S1 = D.ToString
                    Case 0
                        S1 = ""
                    Case Is > 0
                        S1 = "+" + D.ToString
                End Select
            Else
                Select Case D
                    Case 0
                        S1 = ""
                    Case Is < 0
                        S1 = "-#" + Math.Abs(D).ToString + "/" + E.ToString + "#"
                    Case Else
                        S1 = "+#" + Math.Abs(D).ToString + "/" + E.ToString + "#"
                End Select
            End If
            V4 = D
            W2 = E
            Q1 = C1 + "^" + R1 + S1 + "=0"
            monst(i) = Q1
            mkota(i) = M1
            ' Each numerator is multiplied by the value Smallbai returns for the two denominators
            ' and divided by its own denominator. That lets the first step be written as #1/L#(L
            ' k^ + ...), where L is that value.
            V3 = V3 * Smallbai(V2, W2) / V2
            V4 = V4 * Smallbai(V2, W2) / W2
            Select Case V3
                Case Is < -1
                    T1 = V3.ToString + C1
                Case -1
                    T1 = "-" + C1
                Case 0
                    T1 = ""
                Case 1
                    T1 = "+" + C1
                Case Is > 1
                    T1 = "+" + V3.ToString + C1
            End Select
            Select Case V4
                Case Is < 0
                    W1 = V4.ToString
                Case 0
                    W1 = ""
                Case Is > 0
                    W1 = "+" + V4.ToString
            End Select
            ' Worked steps: the scaled form, the factored (Ck+A)(Fk+B)=0 (e.g. "(2x+1)(3x-1)=0"),
            ' then the answers; the fourth slot is empty.
            stkota(i) = "#1/" + Smallbai(V2, W2).ToString + "#" + "(" + Smallbai(V2, W2).ToString + C1 + "^" + T1 + W1 + ")" + "=0"
            stkota(i + 10) = "(" + V1 + ")" + "(" + U1 + ")=0"
            stkota(i + 20) = M1
            stkota(i + 30) = ""
        Next

        ' Layout matches the other generators: heading first, then ten rows 55 pixels apart.
        Gyou2(0, 0, monst(0), 15)

        For q = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
                Gyou2(400, 55 * (q - 1) + 55, mkota(q), 30)
            Else
                Gyou2(0, 55 * (q - 1) + 55, "(" + q.ToString + ") " + monst(q), 30)
            End If
        Next

        ' Assigning img shows the freshly drawn sheet in the picture box.
        PictureBox1.Image = img
    End Sub

End Class
