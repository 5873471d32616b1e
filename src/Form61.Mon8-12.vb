' Builds worksheets of ten random factoring problems, one worksheet shape per MonN method, and
' lets the user pass them to other forms or copy the picture. Each MonN method first calls syoki,
' sets miti(1) to 2 and paints the drawing area white. It then fills three arrays for rows 1 to
' 10. monst holds the question, mkota holds the answer, and stkota holds working steps in slots i,
' i+10 and i+20. monst(0) holds the heading. All rows are drawn through Gyou2 and img is put into
' PictureBox1. The Button10, Button20 and Button21 handlers copy these arrays into the mondai,
' monkotas, moniti and monstkota arrays before opening Form62, Form63 or Form64.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes problems of the form (x+ay)²+b(x+ay), which factor to (x+ay)(x+ay+b). With a=-3, b=2
    ''' and the pair x,y, the question is "x^-6xy+9y^+2x-6y", the answer is "(x-3y)(x-3y+2)" and the
    ''' step is "(x-3y)^+2(x-3y)". A "^" after a term marks it as squared.
    ''' </summary>
    Public Sub Mon8()
        ' syoki runs before anything else is written, so the arrays and miti(1) set below are not
        ' overwritten by it.
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 holds the heading, which asks the reader to factor each expression; rows use
        ' slots 1 to 10.
        monst(0) = "次の式を因数分解しなさい。"
        For i = 1 To 10
            Dim a, b, c As Integer
            Dim a1, b1, c1, x1, y1, m1 As String
            x1 = ""
            a1 = ""
            b1 = ""
            y1 = ""
            m1 = ""
            c1 = ""
            ' Picks one of three letter pairs. The first letter (x1) leads every bracket, and the
            ' second (y1) carries the coefficient a.
            Select Case rnd.Next(0, 3)
                Case 0
                    x1 = "x"
                    y1 = "y"
                Case 1
                    x1 = "a"
                    y1 = "b"
                Case 2
                    x1 = "a"
                    y1 = "x"
            End Select
            ' rnd.Next(1, 10) gives 1 to 9, and a coin flip negates it, so a and b are each in
            ' ±1..±9 and never zero.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            m1 = x1 & "^"
            ' The cross term of (x+ay)² is 2a·xy. Since |2a| is at least 2, only the "< -1" and ">
            ' 1" arms can match here, so a coefficient is always printed.
            c = 2 * a
            ' Each Select in this form writes a signed coefficient: a value below -1 carries its
            ' own minus sign, ±1 prints only the sign, and a value above 1 gets an explicit "+".
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1 & y1
                Case -1
                    m1 = m1 & "-" & x1 & y1
                Case 1
                    m1 = m1 & "+" & x1 & y1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1 & y1
            End Select
            ' a² is 1 only when a is ±1, and then the y² coefficient is left out.
            If a * a = 1 Then
                m1 = m1 & "+" & y1 & "^"
            Else
                m1 = m1 & "+" & (a * a).ToString & y1 & "^"
            End If
            c = b
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1
                Case -1
                    m1 = m1 & "-" & x1
                Case 1
                    m1 = m1 & "+" & x1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1
            End Select
            ' a·b ranges over ±1..±81 and is never zero, so one of the four arms always adds the y
            ' term.
            c = a * b
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & y1
                Case -1
                    m1 = m1 & "-" & y1
                Case 1
                    m1 = m1 & "+" & y1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & y1
            End Select
            ' a1 is the "+ay" part reused inside every bracket; for a=-1 it is just "-y".
            c = a
            Select Case c
                Case Is < -1
                    a1 = c.ToString & y1
                Case -1
                    a1 = "-" & y1
                Case 1
                    a1 = "+" & y1
                Case Is > 1
                    a1 = "+" & c.ToString & y1
            End Select
            ' b is never zero here, so the Case 0 arm that gives an empty b1 does not occur in
            ' this method.
            c = b
            Select Case c
                Case Is < 0
                    b1 = c.ToString
                Case 0
                    b1 = ""
                Case Is > 0
                    b1 = "+" & c.ToString
            End Select
            ' Answer: (x+ay) times (x+ay+b), built from the same a1 and b1 pieces as the question.
            c1 = "(" & x1 & a1 & ")(" & x1 & a1 & b1 & ")"
            monst(i) = m1
            mkota(i) = c1
            ' b1 is rebuilt because it now multiplies the bracket (x+ay). A coefficient of ±1 must
            ' print only its sign, unlike the constant term above, which keeps its 1.
            Select Case b
                Case Is < -1
                    b1 = b.ToString
                Case -1
                    b1 = "-"
                Case 1
                    b1 = "+"
                Case Is > 1
                    b1 = "+" & b.ToString
            End Select
            ' First working step: the square of the bracket plus b times the bracket. The answer
            ' goes in the second step slot and the third is cleared.
            stkota(i) = "(" & x1 & a1 & ")^" & b1 & "(" & x1 & a1 & ")"
            stkota(i + 10) = c1
            stkota(i + 20) = ""
        Next
        ' The heading is drawn at the origin with the value 15; the question rows below use 30.
        Gyou2(0, 0, monst(0), 15)

        ' Rows are spaced 55 apart, so row 1 is at y=55 and row 10 at y=550.
        For i = 1 To 10
            ' When RadioButton5 is checked each row also shows "=" and the answer; otherwise only
            ' the question is shown.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        ' The picture box is given img only after all ten rows are drawn.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes problems (x+ay)²+(b+d)(x+ay)+bd, which factor to (x+ay+b)(x+ay+d). With a=1, b=2, d=-5
    ''' and x,y, the question is "x^+2xy+y^-3x-3y-10" and the answer is "(x+y+2)(x+y-5)".
    ''' </summary>
    Public Sub Mon9()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"
        For i = 1 To 10
            Dim a, b, c, d As Integer
            Dim a1, b1, c1, d1, x1, y1, m1, p1, q1 As String
            x1 = ""
            a1 = ""
            b1 = ""
            y1 = ""
            m1 = ""
            p1 = ""
            q1 = ""
            d1 = ""
            c1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    x1 = "x"
                    y1 = "y"
                Case 1
                    x1 = "a"
                    y1 = "b"
                Case 2
                    x1 = "a"
                    y1 = "x"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            ' d is drawn like b, in ±1..±9, and the two may be equal or opposite.
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            m1 = x1 & "^"
            c = 2 * a
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1 & y1
                Case -1
                    m1 = m1 & "-" & x1 & y1
                Case 1
                    m1 = m1 & "+" & x1 & y1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1 & y1
            End Select
            If a * a = 1 Then
                m1 = m1 & "+" & y1 & "^"
            Else
                m1 = m1 & "+" & (a * a).ToString & y1 & "^"
            End If
            ' When b = -d, c is 0 and matches no arm, so no x term is added and p1 stays empty;
            ' the y term below is then 0 and is dropped the same way.
            c = b + d
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1
                    ' p1 records the same signed coefficient of the bracket for the working step,
                    ' with ±1 reduced to its sign.
                    p1 = c.ToString
                Case -1
                    m1 = m1 & "-" & x1
                    p1 = "-"
                Case 1
                    m1 = m1 & "+" & x1
                    p1 = "+"
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1
                    p1 = "+" & c.ToString
            End Select
            c = a * (b + d)
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & y1
                Case -1
                    m1 = m1 & "-" & y1
                Case 1
                    m1 = m1 & "+" & y1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & y1
            End Select
            ' b·d is never zero here, so the constant term is always present.
            c = b * d
            Select Case c
                Case Is < 0
                    m1 = m1 & c.ToString
                    q1 = c.ToString
                Case 0
                    m1 = m1 & ""
                    q1 = ""
                Case Is > 0
                    m1 = m1 & "+" & c.ToString
                    q1 = "+" & c.ToString
            End Select
            c = a
            Select Case c
                Case Is < -1
                    a1 = c.ToString & y1
                Case -1
                    a1 = "-" & y1
                Case 1
                    a1 = "+" & y1
                Case Is > 1
                    a1 = "+" & c.ToString & y1
            End Select
            c = b
            Select Case c
                Case Is < 0
                    b1 = c.ToString
                Case 0
                    b1 = ""
                Case Is > 0
                    b1 = "+" & c.ToString
            End Select
            c = d
            Select Case c
                Case Is < 0
                    d1 = c.ToString
                Case 0
                    d1 = ""
                Case Is > 0
                    d1 = "+" & c.ToString
            End Select
            ' Answer with two bracket factors; a1 is shared so both start with the same x+ay part.
            c1 = "(" & x1 & a1 & b1 & ")(" & x1 & a1 & d1 & ")"
            ' When b equals d the two brackets are the same, so the answer is written as one
            ' bracket followed by "^".
            If b = d Then
                c1 = "(" & x1 & a1 & b1 & ")^"
            End If
            monst(i) = m1
            mkota(i) = c1
            ' Step: the squared bracket, then the bracket times p1, then the constant q1.
            stkota(i) = "(" & x1 & a1 & ")^" & p1 & "(" & x1 & a1 & ")" & q1
            ' With b + d = 0 the step has no middle term either.
            If p1 = "" Then stkota(i) = "(" & x1 & a1 & ")^" & q1
            stkota(i + 10) = c1
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes problems x(x+ay)(x+ay+b), written with x taken out first. With a=2, b=-1, the
    ''' coefficients after the leading term are 4, 4, -1 and -2, on the x²y, xy², x² and xy terms.
    ''' </summary>
    Public Sub Mon10()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"
        For i = 1 To 10
            Dim a, b, c As Integer
            Dim a1, b1, c1, x1, y1, m1 As String
            x1 = ""
            a1 = ""
            b1 = ""
            y1 = ""
            m1 = ""
            c1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    x1 = "x"
                    y1 = "y"
                Case 1
                    x1 = "a"
                    y1 = "b"
                Case 2
                    x1 = "a"
                    y1 = "x"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            ' The leading term is x1 followed by the marker "~", not "^", because this term is one
            ' degree higher than in Mon8.
            m1 = x1 & "~"
            ' Every term of Mon8's expansion is multiplied by x here. So the cross term becomes
            ' x^y, the y² term gains a leading x1, and so on down to the xy term.
            c = 2 * a
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1 & "^" & y1
                Case -1
                    m1 = m1 & "-" & x1 & "^" & y1
                Case 1
                    m1 = m1 & "+" & x1 & "^" & y1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1 & "^" & y1
            End Select
            If a * a = 1 Then
                m1 = m1 & "+" & x1 & y1 & "^"
            Else
                m1 = m1 & "+" & (a * a).ToString & x1 & y1 & "^"
            End If
            c = b
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1 & "^"
                Case -1
                    m1 = m1 & "-" & x1 & "^"
                Case 1
                    m1 = m1 & "+" & x1 & "^"
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1 & "^"
            End Select
            c = a * b
            Select Case c
                Case Is < -1
                    m1 = m1 & c.ToString & x1 & y1
                Case -1
                    m1 = m1 & "-" & x1 & y1
                Case 1
                    m1 = m1 & "+" & x1 & y1
                Case Is > 1
                    m1 = m1 & "+" & c.ToString & x1 & y1
            End Select
            c = a
            Select Case c
                Case Is < -1
                    a1 = c.ToString & y1
                Case -1
                    a1 = "-" & y1
                Case 1
                    a1 = "+" & y1
                Case Is > 1
                    a1 = "+" & c.ToString & y1
            End Select
            c = b
            Select Case c
                Case Is < 0
                    b1 = c.ToString
                Case 0
                    b1 = ""
                Case Is > 0
                    b1 = "+" & c.ToString
            End Select
            ' Answer: x times the two brackets from Mon8.
            c1 = x1 & "(" & x1 & a1 & ")(" & x1 & a1 & b1 & ")"
            monst(i) = m1
            mkota(i) = c1
            Select Case b
                Case Is < -1
                    b1 = b.ToString
                Case -1
                    b1 = "-"
                Case 1
                    b1 = "+"
                Case Is > 1
                    b1 = "+" & b.ToString
            End Select
            ' Step: x outside braces that hold Mon8's bracket form, with b1 rebuilt so that ±1
            ' prints only its sign.
            stkota(i) = x1 & "{(" & x1 & a1 & ")^" & b1 & "(" & x1 & a1 & ")}"
            stkota(i + 10) = c1
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes differences of fourth powers (a/c·X)⁴−(b/d·Y)⁴, answered as (pX+qY)(pX−qY)(p²X²+q²Y²)
    ''' with p=a/c and q=b/d. In this method d1 and c1 hold the two letters, while d and c are
    ''' denominators.
    ''' </summary>
    Public Sub Mon11()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"
        For i = 1 To 10
            Dim a, b, c, d, e, f As Integer
            Dim a1, b1, c1, d1, e1, m1, p1, q1 As String
            ' f1 becomes True as soon as any coefficient is a non-integer. It then selects the "Í"
            ' and "Ì" delimiters in place of plain parentheses.
            Dim f1 As Boolean
            f1 = False
            d1 = ""
            a1 = ""
            b1 = ""
            c1 = ""
            p1 = ""
            q1 = ""
            m1 = ""
            e1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    d1 = "x"
                    c1 = "y"
                Case 1
                    d1 = "a"
                    c1 = "b"
                Case 2
                    d1 = "a"
                    c1 = "x"
            End Select
            ' Each coefficient is an integer 1 to 3 (3 of the 7 draws) or one of 1/2, 1/3, 2/3 and
            ' 3/2. The loop redraws until a/c differs from b/d, checked by the
            ' cross-multiplication a·d = b·c.
            Do
                Select Case rnd.Next(0, 7)
                    Case 0 To 2
                        a = rnd.Next(1, 4)
                        c = 1
                    Case 3
                        a = 1
                        c = 2
                    Case 4
                        a = 1
                        c = 3
                    Case 5
                        a = 2
                        c = 3
                    Case 6
                        a = 3
                        c = 2
                End Select
                Select Case rnd.Next(0, 7)
                    Case 0 To 2
                        b = rnd.Next(1, 4)
                        d = 1
                    Case 3
                        b = 1
                        d = 2
                    Case 4
                        b = 1
                        d = 3
                    Case 5
                        b = 2
                        d = 3
                    Case 6
                        b = 3
                        d = 2
                End Select
            Loop While a * d = b * c
            ' The question's first coefficient is a⁴ over c⁴. For a=2, c=1 that is 16, printed
            ' with the letter d1.
            e = a * a * a * a
            f = c * c * c * c

            ' A denominator of 1 prints a plain integer, left out entirely when it is 1. Otherwise
            ' e and f are written between "#" markers separated by "/".
            If f = 1 Then
                If e = 1 Then
                    e1 = d1 & "¡"
                Else
                    e1 = e.ToString & d1 & "¡"
                End If
            Else
                e1 = "#" & e.ToString & "/" & f.ToString & "#" & d1 & "¡"
            End If
            ' The second term uses b⁴ over d⁴, always with a leading "-". For b=1, d=2 the values
            ' are e=1 and f=16.
            e = b * b * b * b
            f = d * d * d * d
            If f = 1 Then
                If e = 1 Then
                    e1 = e1 & "-" & c1 & "¡"
                Else
                    e1 = e1 & "-" & e.ToString & c1 & "¡"
                End If
            Else
                e1 = e1 & "-#" & e.ToString & "/" & f.ToString & "#" & c1 & "¡"
            End If
            ' a1 and b1 are the first-degree coefficients a/c and b/d. Since a and b are at least
            ' 1, the two Select arms cover every integer case.
            e = a
            f = c
            If f = 1 Then
                Select Case e
                    Case 1
                        a1 = d1
                    Case Is > 1
                        a1 = e.ToString & d1
                End Select
            Else
                a1 = "#" & e.ToString & "/" & f.ToString & "#" & d1
                f1 = True
            End If
            e = b
            f = d
            If f = 1 Then
                Select Case e
                    Case 1
                        b1 = c1
                    Case Is > 1
                        b1 = e.ToString & c1
                End Select
            Else
                b1 = "#" & e.ToString & "/" & f.ToString & "#" & c1
                f1 = True
            End If
            ' p1 and q1 are the squared terms a²/c² and b²/d² used in the third factor and in the
            ' step.
            e = a * a
            f = c * c
            If f = 1 Then
                Select Case e
                    Case 1
                        p1 = d1 & "^"
                    Case Is > 1
                        p1 = e.ToString & d1 & "^"
                End Select
            Else
                p1 = "#" & e.ToString & "/" & f.ToString & "#" & d1 & "^"
                f1 = True
            End If
            e = b * b
            f = d * d
            If f = 1 Then
                Select Case e
                    Case 1
                        q1 = c1 & "^"
                    Case Is > 1
                        q1 = e.ToString & c1 & "^"
                End Select
            Else
                q1 = "#" & e.ToString & "/" & f.ToString & "#" & c1 & "^"
                f1 = True
            End If
            ' The answer has three factors. The step keeps the intermediate form
            ' (p²X²−q²Y²)(p²X²+q²Y²), and the answer is also stored as the second step.
            If f1 Then
                m1 = "Í" & a1 & "+" & b1 & "ÌÍ" & a1 & "-" & b1 & "ÌÍ" & p1 & "+" & q1 & "Ì"
                stkota(i) = "Í" & p1 & "-" & q1 & "ÌÍ" & p1 & "+" & q1 & "Ì"
            Else
                m1 = "(" & a1 & "+" & b1 & ")" & "(" & a1 & "-" & b1 & ")(" & p1 & "+" & q1 & ")"
                stkota(i) = "(" & p1 & "-" & q1 & ")(" & p1 & "+" & q1 & ")"
            End If
            monst(i) = e1
            mkota(i) = m1
            stkota(i + 10) = m1
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes problems (x−ay)²+[4a·xy+(b+d)x+a(b+d)y]+bd, which equal (x+ay+b)(x+ay+d). With a=2,
    ''' b=3, d=1, the middle part is written "+4(2xy+x+2y)" and the constant is "+3".
    ''' </summary>
    Public Sub Mon12()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の式を因数分解しなさい。"
        For i = 1 To 10
            Dim a, b, c, d, e, f, g1, h1, i1, j1, k1 As Integer
            Dim a1, b1, c1, d1, x1, y1, m1, p1, q1, o1, n1 As String
            a1 = ""
            x1 = ""
            b1 = ""
            y1 = ""
            m1 = ""
            p1 = ""
            o1 = ""
            q1 = ""
            n1 = ""
            d1 = ""
            c1 = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    a1 = "x"
                    b1 = "y"
                Case 1
                    a1 = "a"
                    b1 = "b"
                Case 2
                    a1 = "a"
                    b1 = "x"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d

            ' q1 starts with the bracket (x−ay) squared. Adding 4a·xy to its cross term −2a·xy
            ' gives the +2a·xy of the answer's expansion.
            c = -1 * a
            Select Case c
                Case Is < -1
                    x1 = c.ToString & b1
                Case -1
                    x1 = "-" & b1
                Case 1
                    x1 = "+" & b1
                Case Is > 1
                    x1 = "+" & c.ToString & b1
            End Select
            q1 = "(" & a1 & x1 & ")^"

            ' e, f and g1 are the coefficients 4a, b+d and a(b+d) of the middle part's three
            ' terms.
            e = 4 * a
            f = b + d
            g1 = (b + d) * a
            h1 = 1
            ' This finds the largest j up to 40 that divides all three. Since |4a| is at most 36,
            ' that is their greatest common divisor. For b+d=0 both f and g1 are 0, so h1 becomes
            ' |4a|, at least 4.
            For j = 1 To 40
                If e Mod j = 0 And f Mod j = 0 And g1 Mod j = 0 Then
                    h1 = j
                End If
            Next
            ' Each value is an exact multiple of h1, so the division leaves no remainder when
            ' stored back as an integer.
            e = e / h1
            f = f / h1
            g1 = g1 / h1
            ' With no common factor, 4a·xy+(b+d)x is grouped as x times (4a·y+(b+d)), and the y
            ' term follows on its own. With a=1, b=2, d=1 this gives "+x(4y+3)+3y".
            If h1 = 1 Then
                i1 = 4 * a
                j1 = b + d
                h1 = 1
                ' This takes the common factor of 4a and b+d only. b+d is nonzero in this branch,
                ' because a zero sum would have made h1 at least 4 above.
                For j = 1 To 40
                    If i1 Mod j = 0 And j1 Mod j = 0 Then
                        h1 = j
                    End If
                Next
                i1 = i1 / h1
                j1 = j1 / h1
                ' The sign is moved out front so that the bracket starts with a positive y
                ' coefficient.
                If i1 < 0 Then
                    i1 = -1 * i1
                    j1 = -1 * j1
                    n1 = "-"
                Else
                    n1 = "+"
                End If

                If j1 = 0 Then
                    n1 = n1 & i1.ToString & a1 & b1
                Else
                    If h1 = 1 Then
                        n1 = n1 & a1 & "(" & i1.ToString & b1
                        If i1 = 1 Then n1 = n1 & a1 & "(" & b1
                        Select Case j1
                            Case Is < 0
                                n1 = n1 & j1.ToString & ")"
                            Case Is > 0
                                n1 = n1 & "+" & j1.ToString & ")"
                        End Select
                    Else
                        n1 = n1 & h1.ToString & a1 & "(" & i1.ToString & b1
                        If i1 = 1 Then n1 = n1 & h1.ToString & a1 & "(" & b1
                        Select Case j1
                            Case Is < 0
                                n1 = n1 & j1.ToString & ")"
                            Case Is > 0
                                n1 = n1 & "+" & j1.ToString & ")"
                        End Select
                    End If

                End If
                ' The y term a(b+d) is added after the grouped x part, with ±1 printed as its sign
                ' alone.
                c = (b + d) * a
                Select Case c
                    Case Is < -1
                        x1 = c.ToString & b1
                    Case -1
                        x1 = "-" & b1
                    Case 0
                        x1 = ""
                    Case 1
                        x1 = "+" & b1
                    Case Is > 1
                        x1 = "+" & c.ToString & b1
                End Select
                n1 = n1 & x1
            Else
                ' The common factor h1 is taken out and the bracket is made to start positive. e
                ' is negative exactly when a is, which is why the sign printed below is chosen by
                ' a.
                If e < 0 Then
                    e = -1 * e
                    f = -1 * f
                    g1 = -1 * g1
                End If
                c = e
                Select Case c
                    Case Is < -1
                        x1 = c.ToString & a1 & b1
                    Case -1
                        x1 = "-" & a1 & b1
                    Case 0
                        x1 = ""
                    Case 1
                        x1 = a1 & b1
                    Case Is > 1
                        x1 = c.ToString & a1 & b1
                End Select
                n1 = x1

                c = f
                Select Case c
                    Case Is < -1
                        x1 = c.ToString & a1
                    Case -1
                        x1 = "-" & a1
                    Case 0
                        x1 = ""
                    Case 1
                        x1 = "+" & a1
                    Case Is > 1
                        x1 = "+" & c.ToString & a1
                End Select
                n1 = n1 & x1

                c = g1
                Select Case c
                    Case Is < -1
                        x1 = c.ToString & b1
                    Case -1
                        x1 = "-" & b1
                    Case 0
                        x1 = ""
                    Case 1
                        x1 = "+" & b1
                    Case Is > 1
                        x1 = "+" & c.ToString & b1
                End Select
                n1 = n1 & x1
                ' With b+d=0 only the xy term is left, so the factor is written directly in front
                ' without parentheses.
                If b + d = 0 Then
                    If a < 0 Then
                        n1 = "-" & h1.ToString & n1
                    Else
                        n1 = "+" & h1.ToString & n1
                    End If
                Else
                    If a < 0 Then
                        n1 = "-" & h1.ToString & "(" & n1 & ")"
                    Else
                        n1 = "+" & h1.ToString & "(" & n1 & ")"
                    End If
                End If
            End If
            ' The question is the squared bracket, the middle part, then the constant bd, which is
            ' never zero.
            q1 = q1 & n1
            c = b * d
            Select Case c
                Case Is < 0
                    q1 = q1 & c.ToString
                Case 0
                    q1 = q1
                Case Is > 0
                    q1 = q1 & "+" & c.ToString
            End Select
            c = a
            Select Case c
                Case Is < -1
                    x1 = c.ToString & b1
                Case -1
                    x1 = "-" & b1
                Case 1
                    x1 = "+" & b1
                Case Is > 1
                    x1 = "+" & c.ToString & b1
            End Select
            c = b
            Select Case c
                Case Is < 0
                    y1 = c.ToString
                Case 0
                    y1 = ""
                Case Is > 0
                    y1 = "+" & c.ToString
            End Select
            c = d
            Select Case c
                Case Is < 0
                    p1 = c.ToString
                Case 0
                    p1 = ""
                Case Is > 0
                    p1 = "+" & c.ToString
            End Select

            ' The answer matches Mon9's form; x1 now holds "+ay" for the shared bracket part.
            c1 = "(" & a1 & x1 & y1 & ")(" & a1 & x1 & p1 & ")"
            If b = d Then
                c1 = "(" & a1 & x1 & y1 & ")^"
            End If
            monst(i) = q1
            mkota(i) = c1

            ' The first working step is the full expansion x²+2a·xy+a²y²+(b+d)x+a(b+d)y+bd, with
            ' zero terms left out.
            q1 = a1 & "^"
            c = 2 * a
            Select Case c
                Case Is < 0
                    q1 = q1 & (2 * a).ToString & a1 & b1
                Case 0
                    q1 = q1
                Case Is > 0
                    q1 = q1 & "+" & (2 * a).ToString & a1 & b1
            End Select
            c = a * a
            Select Case c
                Case 1
                    q1 = q1 & "+" & b1 & "^"
                Case Is > 1
                    q1 = q1 & "+" & (a * a).ToString & b1 & "^"
            End Select
            c = b + d
            Select Case c
                Case Is < -1
                    q1 = q1 & (b + d).ToString & a1
                Case -1
                    q1 = q1 & "-" & a1
                Case 0
                    q1 = q1
                Case 1
                    q1 = q1 & "+" & a1
                Case Is > 1
                    q1 = q1 & "+" & (b + d).ToString & a1
            End Select
            c = (b + d) * a
            Select Case c
                Case Is < -1
                    q1 = q1 & ((b + d) * a).ToString & b1
                Case -1
                    q1 = q1 & "-" & b1
                Case 0
                    q1 = q1
                Case 1
                    q1 = q1 & "+" & b1
                Case Is > 1
                    q1 = q1 & "+" & ((b + d) * a).ToString & b1
            End Select
            c = d * b
            Select Case c
                Case Is < 0
                    q1 = q1 & (b * d).ToString
                Case 0
                    q1 = q1
                Case Is > 0
                    q1 = q1 & "+" & (b * d).ToString
            End Select
            stkota(i) = q1
            ' The second step writes the middle part as (b+d) times (x+ay). When b+d is 0 it is
            ' empty, leaving the squared bracket plus bd.
            c = b + d
            Select Case c
                Case Is < -1
                    y1 = (b + d).ToString & "(" & a1 & x1 & ")"
                Case -1
                    y1 = "-(" & a1 & x1 & ")"
                Case 0
                    y1 = ""
                Case 1
                    y1 = "+(" & a1 & x1 & ")"
                Case Is > 1
                    y1 = "+" & (b + d).ToString & "(" & a1 & x1 & ")"
            End Select
            c = d * b
            Select Case c
                Case Is < 0
                    p1 = (b * d).ToString
                Case 0
                    p1 = ""
                Case Is > 0
                    p1 = "+" & (b * d).ToString
            End Select
            ' The steps use all three slots: expansion, bracket form, answer.
            stkota(i + 10) = "(" & a1 & x1 & ")^" & y1 & p1
            stkota(i + 20) = c1
        Next
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Copies the current question, answer and miti entries (0 to 10) and the step slots (0 to 100)
    ''' into the shared arrays before opening Form62.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Close and then Show makes the default instance be recreated, rather than bringing
        ' forward one that is already open.
        Form62.Close()
        Form62.Show()
    End Sub

    ''' <summary>
    ''' Does the same copy as Button10 but opens Form63.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form63.Close()
        Form63.Show()
    End Sub

    ''' <summary>
    ''' Does the same copy as Button10 but opens Form64.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form64.Close()
        Form64.Show()
    End Sub

    ''' <summary>
    ''' After a Yes/No prompt, copies the displayed worksheet image to the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult =
        MessageBox.Show("クリックボードにコピーしますか？",
                        "",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Asterisk)

        If (result = DialogResult.Yes) Then
            With Me.PictureBox1
                ' Passing True to SetDataObject keeps the image on the clipboard after the program
                ' exits. The second message appears only when an image was present.
                If .Image IsNot Nothing Then Clipboard.SetDataObject(.Image, True) : MessageBox.Show("クリックボードにコピーしました。")
            End With
        End If
    End Sub

    ''' <summary>
    ''' Button1 and Button2 run the Mon1 and Mon2 worksheets.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub
End Class
