Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public arrays of 101 slots (0 to 100). Before another form opens, the button handlers copy
    ''' moniti from miti, monkotas from mkota, mondai from monst and monstkota from stkota.
    ''' Button12_Click also copies slots 1 to 20 of miti into moniti.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String


    ''' <summary>
    ''' Fills monst, mkota and stkota with ten problems of the form (s+a)(s+b) = c*s + d whose roots
    ''' are -x and -y, and draws them on the image.
    ''' </summary>
    Public Sub Mon10()
        syoki()

        ' Layout code 3 makes Button12 redraw each problem on the left with its answer at x=400.
        miti(1) = 3
        ' Clears the drawing area so text from an earlier worksheet does not show through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 of monst holds the heading drawn at the top. The problems themselves go in slots
        ' 1 to 10, and their answers go in the same slots of mkota.
        monst(0) = "次の2次方程式を解きなさい。"

        Dim x As Integer, y As Integer, a As Integer, b As Integer, c As Integer, d As Integer
        Dim sx As String, sy As String, sa As String, sb As String, sc1 As String
        Dim sc As String, mi As String, mi1 As String
        Dim ri As Boolean, ri2 As Boolean
        Dim sabu As String
        Dim kot1 As String
        Dim kot2 As String


        ' Each pass builds problem i and writes monst(i), mkota(i) and the four step slots
        ' stkota(i), stkota(i+10), stkota(i+20) and stkota(i+30). The ten passes together fill
        ' stkota slots 1 to 40.
        For i = 1 To 10
            ri = False
            ri2 = False
            sa = ""
            sx = ""
            sy = ""
            sb = ""
            sc = ""
            sc1 = ""
            kot1 = ""
            kot2 = ""
            mi = ""
            mi1 = ""
            sabu = ""

            ' Picks the letter written as the unknown (the s of the summary), choosing x, y or a
            ' with equal odds. It is only text, so choosing "x" has no link to the integer x.
            Select Case rnd.Next(0, 3)
                Case 0
                    sa = "x"
                Case 1
                    sa = "y"
                Case 2
                    sa = "a"
            End Select

            Do

                ' Root magnitudes run from 1 to 9, and each sign is flipped with even odds.
                ' Requiring |x| <> |y| rules out a double root, and also a pair such as 4 and -4
                ' that would leave no s term.
                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    x = -1 * x
                End If
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    y = -1 * y
                End If
            Loop While Math.Abs(x) = Math.Abs(y)

            ' Redraws a and b until all three rules hold: |a| <> |b|, a*b <> x*y and a+b <> x+y.
            ' The last two keep d and c nonzero, so in Mon10 the right side always has both an s
            ' term and a constant.
            Do

                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

            Loop While Math.Abs(a) = Math.Abs(b) Or x * y = a * b Or x + y = a + b

            ' a is drawn from 1 to 9 with a random sign, so it is never 0 here. A positive value
            ' gets an explicit "+", so a=1 gives "x+1" inside the brackets and a=-4 gives "x-4".
            Select Case a
                Case Is < 0
                    sx = a.ToString
                Case 0
                    sx = ""
                Case Is > 0
                    sx = "+" & a.ToString
            End Select


            Select Case b
                Case Is < 0
                    sy = b.ToString
                Case 0
                    sy = ""
                Case Is > 0
                    sy = "+" & b.ToString
            End Select

            ' For a=1 and b=-4 with the letter x, this is "(x+1)(x-4)=". The right side is
            ' appended by the steps below.
            mi = "(" & sa & sx & ")(" & sa & sy & ")="


            ' c and d are chosen so that moving the right side over leaves s^2 + (x+y)s + xy = 0.
            ' For example, x=2, y=3, a=1, b=-4 gives c = -3-5 = -8 and d = -4-6 = -10. The problem
            ' then reads "(x+1)(x-4)=-8x-10", which rearranges to x^2+5x+6=0 with roots -2 and -3.
            c = a + b - (x + y)

            ' The s coefficient is the first term on the right, so a positive value takes no "+",
            ' and 1 or -1 is written as the bare letter with its sign. sb gets the opposite sign
            ' for the moved-over form.
            Select Case c
                Case Is < -1
                    mi = mi & c.ToString & sa
                    sb = "+" & (-1 * c).ToString & sa
                Case -1
                    mi = mi & "-" & sa
                    sb = "+" & sa
                Case 0
                    mi = mi
                    sb = ""
                Case 1
                    mi = mi & sa
                    sb = "-" & sa
                Case Is > 1
                    mi = mi & c.ToString & sa
                    sb = "-" & c.ToString & sa
            End Select

            ' d is the constant on the right, and the a*b <> x*y rule keeps it nonzero in Mon10.
            ' Like sb, sc holds this value with the opposite sign for the moved-over form.
            d = a * b - x * y

            ' When c is 0 the constant is the first term on the right, so a positive d is written
            ' without "+". When c is nonzero, a positive d needs the "+" in the other branch.
            If c = 0 Then
                Select Case d
                    Case Is < 0
                        mi = mi & d.ToString
                        sc = "+" & (-1 * d).ToString
                    Case 0
                        mi = mi
                        sc = ""
                    Case Is > 0
                        mi = mi & d.ToString
                        sc = "-" & d.ToString
                End Select

            Else

                Select Case d
                    Case Is < 0
                        mi = mi & d.ToString
                        sc = "+" & (-1 * d).ToString
                    Case 0
                        mi = mi
                        sc = ""
                    Case Is > 0
                        mi = mi & "+" & d.ToString
                        sc = "-" & d.ToString
                End Select
            End If

            ' The answers are the negatives of x and y. For x=2, y=3 the line is "x=-2, x=-3".
            sabu = sa & "=" & (-1 * x).ToString & ", " & sa & "=" & (-1 * y).ToString
            ' monst(i) is the problem as drawn on the worksheet, and mkota(i) is the answer drawn
            ' beside it when answers are shown.
            monst(i) = mi
            mkota(i) = sabu

            ' sc1 is the s coefficient a+b of the expanded left side. It always follows s^2, so a
            ' positive value carries "+". For a=1 and b=-4 it is "-3x".
            Select Case a + b
                Case Is < -1
                    sc1 = (a + b).ToString & sa
                Case -1
                    sc1 = "-" & sa
                Case 0
                    sc1 = ""
                Case 1
                    sc1 = "+" & sa
                Case Is > 1
                    sc1 = "+" & (a + b).ToString & sa
            End Select

            ' mi1 is the expanded constant a*b, with "+" added when it is not negative. The zero
            ' check would blank it, but with |a| and |b| at least 1 the product is never 0.
            If a * b < 0 Then
                mi1 = (a * b).ToString

            Else
                mi1 = "+" & (a * b).ToString
            End If
            If a * b = 0 Then
                mi1 = ""
            End If

            ' Slots i, i+10, i+20 and i+30 hold the step strings for problem i; slot i+30 repeats
            ' the answer line. This first step is the expanded left side with the right-side terms
            ' moved over and their signs flipped. For the example above it is "x^-3x-4+8x+10=0".
            stkota(i) = sa & "^" & sc1 & mi1 & sb & sc & "=0"

            ' The second step collects like terms, with x+y as the s coefficient and x*y as the
            ' constant. sb and sc are reused here, which is only correct because stkota(i) has
            ' already consumed their moved-over values. For x=2, y=3 the step reads "x^+5x+6=0".
            Select Case x + y
                Case Is < -1
                    sb = (x + y).ToString & sa
                Case -1
                    sb = "-" & sa
                Case 0
                    sb = ""
                Case 1
                    sb = "+" & sa
                Case Is > 1
                    sb = "+" & (x + y).ToString & sa
            End Select

            If x * y < 0 Then
                sc = (x * y).ToString
            Else
                sc = "+" & (x * y).ToString
            End If

            If x * y = 0 Then
                sc = ""
            End If

            stkota(i + 10) = sa & "^" & sb & sc & "=0"

            ' The third step is the factored form with x and y as the constants. For x=2, y=3 it
            ' gives "(x+2)(x+3)=0", whose roots match the answer line.
            Select Case x
                Case Is < 0
                    sb = x.ToString
                Case 0
                    sb = ""
                Case Is > 0
                    sb = "+" & x.ToString
            End Select


            Select Case y
                Case Is < 0
                    sc = y.ToString
                Case 0
                    sc = ""
                Case Is > 0
                    sc = "+" & y.ToString
            End Select

            stkota(i + 20) = "(" & sa & sb & ")(" & sa & sc & ")=0"
            stkota(i + 30) = sabu
        Next
        ' The heading is drawn once, before the ten rows, from the monst(0) set at the top of the
        ' method.
        Gyou2(0, 0, monst(0), 15)
        ' Rows are 55 apart starting at 55, so problem 10 sits at 550, inside the 610-high area
        ' cleared above. Answers are drawn only while RadioButton5 is checked.
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        ' Assigning img to the picture box shows the finished worksheet. PictureBox1_Click later
        ' copies this same image.
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Same construction as Mon10, except that the right side carries only the s term.
    ''' </summary>
    Public Sub Mon11()
        ' Apart from the a,b loop, every step matches Mon10, so the same string rules and stkota
        ' slots apply.
        syoki()

        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)


        monst(0) = "次の2次方程式を解きなさい。"

        Dim x As Integer, y As Integer, a As Integer, b As Integer, c As Integer, d As Integer
        Dim sx As String, sy As String, sa As String, sb As String, sc1 As String
        Dim sc As String, mi As String, mi1 As String
        Dim ri As Boolean = False, ri2 As Boolean = False
        Dim sabu As String
        Dim kot1 As String
        Dim kot2 As String

        For i = 1 To 10

            sa = ""
            sx = ""
            sy = ""
            sb = ""
            sc = ""
            sc1 = ""
            kot1 = ""
            kot2 = ""
            mi = ""
            mi1 = ""
            sabu = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    sa = "x"
                Case 1
                    sa = "y"
                Case 2
                    sa = "a"
            End Select

            Do

                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    x = -1 * x
                End If
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    y = -1 * y
                End If
            Loop While Math.Abs(x) = Math.Abs(y)

            ' Here x*y <> a*b is a reject condition, so a*b must equal x*y and d comes out 0,
            ' leaving only the s term on the right. a+b <> x+y still keeps c nonzero. The pair
            ' a=-x, b=-y always passes, because |x| <> |y| means x+y is never 0, so some pair can
            ' always be found.
            Do

                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

            Loop While Math.Abs(a) = Math.Abs(b) Or x * y <> a * b Or x + y = a + b

            Select Case a
                Case Is < 0
                    sx = a.ToString
                Case 0
                    sx = ""
                Case Is > 0
                    sx = "+" & a.ToString
            End Select


            Select Case b
                Case Is < 0
                    sy = b.ToString
                Case 0
                    sy = ""
                Case Is > 0
                    sy = "+" & b.ToString
            End Select

            mi = "(" & sa & sx & ")(" & sa & sy & ")="


            ' Example: x=2, y=3 with a=-1, b=-6 gives c = -7-5 = -12 and d = 6-6 = 0. The problem
            ' reads "(x-1)(x-6)=-12x", which moves over to x^2+5x+6=0.
            c = a + b - (x + y)

            Select Case c
                Case Is < -1
                    mi = mi & c.ToString & sa
                    sb = "+" & (-1 * c).ToString & sa
                Case -1
                    mi = mi & "-" & sa
                    sb = "+" & sa
                Case 0
                    mi = mi
                    sb = ""
                Case 1
                    mi = mi & sa
                    sb = "-" & sa
                Case Is > 1
                    mi = mi & c.ToString & sa
                    sb = "-" & c.ToString & sa
            End Select

            d = a * b - x * y

            ' d is always 0 in this method, so whichever branch runs takes Case 0. mi then ends
            ' after the s term and sc stays empty.
            If c = 0 Then
                Select Case d
                    Case Is < 0
                        mi = mi & d.ToString
                        sc = "+" & (-1 * d).ToString
                    Case 0
                        mi = mi
                        sc = ""
                    Case Is > 0
                        mi = mi & d.ToString
                        sc = "-" & d.ToString
                End Select

            Else

                Select Case d
                    Case Is < 0
                        mi = mi & d.ToString
                        sc = "+" & (-1 * d).ToString
                    Case 0
                        mi = mi
                        sc = ""
                    Case Is > 0
                        mi = mi & "+" & d.ToString
                        sc = "-" & d.ToString
                End Select
            End If

            sabu = sa & "=" & (-1 * x).ToString & ", " & sa & "=" & (-1 * y).ToString
            monst(i) = mi
            mkota(i) = sabu

            Select Case a + b
                Case Is < -1
                    sc1 = (a + b).ToString & sa
                Case -1
                    sc1 = "-" & sa
                Case 0
                    sc1 = ""
                Case 1
                    sc1 = "+" & sa
                Case Is > 1
                    sc1 = "+" & (a + b).ToString & sa
            End Select

            If a * b < 0 Then
                mi1 = (a * b).ToString

            Else
                mi1 = "+" & (a * b).ToString
            End If
            If a * b = 0 Then
                mi1 = ""
            End If

            ' For the example above, the first step is "x^-7x+6+12x=0", built from sc1 "-7x", mi1
            ' "+6", sb "+12x" and an empty sc.
            stkota(i) = sa & "^" & sc1 & mi1 & sb & sc & "=0"

            Select Case x + y
                Case Is < -1
                    sb = (x + y).ToString & sa
                Case -1
                    sb = "-" & sa
                Case 0
                    sb = ""
                Case 1
                    sb = "+" & sa
                Case Is > 1
                    sb = "+" & (x + y).ToString & sa
            End Select

            If x * y < 0 Then
                sc = (x * y).ToString
            Else
                sc = "+" & (x * y).ToString
            End If

            If x * y = 0 Then
                sc = ""
            End If


            stkota(i + 10) = sa & "^" & sb & sc & "=0"

            Select Case x
                Case Is < 0
                    sb = x.ToString
                Case 0
                    sb = ""
                Case Is > 0
                    sb = "+" & x.ToString
            End Select


            Select Case y
                Case Is < 0
                    sc = y.ToString
                Case 0
                    sc = ""
                Case Is > 0
                    sc = "+" & y.ToString
            End Select

            stkota(i + 20) = "(" & sa & sb & ")(" & sa & sc & ")=0"
            stkota(i + 30) = sabu

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Same construction as Mon10, but with magnitudes up to 29 and a right side that is only a
    ''' constant.
    ''' </summary>
    Public Sub Mon12()
        syoki()

        miti(1) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)


        monst(0) = "次の2次方程式を解きなさい。"

        Dim x As Integer, y As Integer, a As Integer, b As Integer, c As Integer, d As Integer
        Dim sx As String, sy As String, sa As String, sb As String, sc1 As String
        Dim sc As String, mi As String, mi1 As String
        Dim ri As Boolean, ri2 As Boolean
        Dim sabu As String
        Dim kot1 As String
        Dim kot2 As String

        For i = 1 To 10
            ri = False
            ri2 = False
            sa = ""
            sx = ""
            sy = ""
            sb = ""
            sc = ""
            sc1 = ""
            kot1 = ""
            kot2 = ""
            mi = ""
            mi1 = ""
            sabu = ""

            Select Case rnd.Next(0, 3)
                Case 0
                    sa = "x"
                Case 1
                    sa = "y"
                Case 2
                    sa = "a"
            End Select

            Do

                ' Magnitudes here run from 1 to 29, so |x+y| can reach 58. Pairs whose sum exceeds
                ' 55 in size are redrawn, along with pairs of equal magnitude.
                x = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then
                    x = -1 * x
                End If
                y = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then
                    y = -1 * y
                End If
            Loop While Math.Abs(x) = Math.Abs(y) Or Math.Abs(x + y) > 55

            ' The x+y <> a+b reject forces a+b to equal x+y, so c is 0 and the right side is only
            ' the constant d. The a*b <> x*y rule still keeps d nonzero.
            Do

                a = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

            Loop While Math.Abs(a) = Math.Abs(b) Or x * y = a * b Or x + y <> a + b

            Select Case a
                Case Is < 0
                    sx = a.ToString
                Case 0
                    sx = ""
                Case Is > 0
                    sx = "+" & a.ToString
            End Select


            Select Case b
                Case Is < 0
                    sy = b.ToString
                Case 0
                    sy = ""
                Case Is > 0
                    sy = "+" & b.ToString
            End Select

            mi = "(" & sa & sx & ")(" & sa & sy & ")="


            ' c is always 0 here, so Case 0 adds nothing to mi and sb stays empty.
            c = a + b - (x + y)

            Select Case c
                Case Is < -1
                    mi = mi & c.ToString & sa
                    sb = "+" & (-1 * c).ToString & sa
                Case -1
                    mi = mi & "-" & sa
                    sb = "+" & sa
                Case 0
                    mi = mi
                    sb = ""
                Case 1
                    mi = mi & sa
                    sb = "-" & sa
                Case Is > 1
                    mi = mi & c.ToString & sa
                    sb = "-" & c.ToString & sa
            End Select

            ' Example: x=2, y=3 with a=-1, b=6 gives d = -6-6 = -12. The problem reads
            ' "(x-1)(x+6)=-12", which moves over to x^2+5x+6=0.
            d = a * b - x * y

            ' In this method c is always 0, so this branch runs and a positive d appears as, for
            ' example, "=5" with no sign.
            If c = 0 Then
                Select Case d
                    Case Is < 0
                        mi = mi & d.ToString
                        sc = "+" & (-1 * d).ToString
                    Case 0
                        mi = mi
                        sc = ""
                    Case Is > 0
                        mi = mi & d.ToString
                        sc = "-" & d.ToString
                End Select

            Else

                Select Case d
                    Case Is < 0
                        mi = mi & d.ToString
                        sc = "+" & (-1 * d).ToString
                    Case 0
                        mi = mi
                        sc = ""
                    Case Is > 0
                        mi = mi & "+" & d.ToString
                        sc = "-" & d.ToString
                End Select
            End If

            sabu = sa & "=" & (-1 * x).ToString & ", " & sa & "=" & (-1 * y).ToString
            monst(i) = mi
            mkota(i) = sabu

            Select Case a + b
                Case Is < -1
                    sc1 = (a + b).ToString & sa
                Case -1
                    sc1 = "-" & sa
                Case 0
                    sc1 = ""
                Case 1
                    sc1 = "+" & sa
                Case Is > 1
                    sc1 = "+" & (a + b).ToString & sa
            End Select

            If a * b < 0 Then
                mi1 = (a * b).ToString

            Else
                mi1 = "+" & (a * b).ToString
            End If
            If a * b = 0 Then
                mi1 = ""
            End If

            ' For that example, the first step is "x^+5x-6+12=0", built from sc1 "+5x", mi1 "-6",
            ' an empty sb and sc "+12".
            stkota(i) = sa & "^" & sc1 & mi1 & sb & sc & "=0"

            Select Case x + y
                Case Is < -1
                    sb = (x + y).ToString & sa
                Case -1
                    sb = "-" & sa
                Case 0
                    sb = ""
                Case 1
                    sb = "+" & sa
                Case Is > 1
                    sb = "+" & (x + y).ToString & sa
            End Select

            If x * y < 0 Then
                sc = (x * y).ToString
            Else
                sc = "+" & (x * y).ToString
            End If

            If x * y = 0 Then
                sc = ""
            End If


            stkota(i + 10) = sa & "^" & sb & sc & "=0"

            Select Case x
                Case Is < 0
                    sb = x.ToString
                Case 0
                    sb = ""
                Case Is > 0
                    sb = "+" & x.ToString
            End Select


            Select Case y
                Case Is < 0
                    sc = y.ToString
                Case 0
                    sc = ""
                Case Is > 0
                    sc = "+" & y.ToString
            End Select

            stkota(i + 20) = "(" & sa & sb & ")(" & sa & sc & ")=0"
            stkota(i + 30) = sabu

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies the current worksheet into the public arrays before Form112 opens. mondai, monkotas
    ''' and moniti need at least 11 entries, and monstkota needs 101.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim i As Integer = 0
        ' Only slots 0 to 10 of monst, mkota and miti are copied, while all 101 slots of stkota
        ' are copied in the loop after it.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing first means an open Form112 is replaced by a new instance rather than just
        ' brought forward.
        Form112.Close()
        Form112.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10_Click, but the target is Form113.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim i As Integer = 0
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' As in Button10_Click, Close comes before Show, so Form113 opens anew after the arrays
        ' have just been filled.
        Form113.Close()
        Form113.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10_Click, copying the same slots, but the form reopened is Form114.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim i As Integer = 0
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form114.Close()
        Form114.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Asks with a Yes/No box before copying the shown image to the clipboard. Answering No
        ' leaves the clipboard unchanged.
        Dim ret As DialogResult = MessageBox.Show( _
            "クリックボードにコピーしますか？", "", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Information)

        '何が選択されたか調べる 
        If ret = DialogResult.Yes Then
            With PictureBox1
                ' With no image in the picture box, answering Yes copies nothing and shows no
                ' confirmation.
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Buttons 1 to 9 each only run the generator with the matching number.
        Call Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Call Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Call Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Call Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Call Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Call Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Call Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ' Button11 runs Mon10, one number off from its button.
        Call Mon10()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' Unlike the other hand-offs, this one copies none of the arrays before reopening Form115.
        ' The public arrays keep whatever the last hand-off stored in them.
        Form115.Close()
        Form115.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current worksheet from monst and mkota in the layout named by miti(1).
    ''' Afterwards it hides itself and checks RadioButton5, so a later Mon10 to Mon12 call draws
    ''' answers too.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        Dim ma As String
        Dim i As Integer
        Dim goukei As Integer
        Dim mb As String, mk As String
        Dim mb1 As String, mb2 As String
        Dim syo As Integer
        Dim i1 As Integer

        ' Copies all the steps and slots 1 to 20 of miti into the public arrays, but copies
        ' nothing from monst or mkota.
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' miti and moniti need at least 21 entries for this loop.
        For i = 1 To 20
            moniti(i) = miti(i)
        Next

        ' Layout 5 clears the image and draws its own title below, so the shared clear is skipped
        ' for it.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            ' Layout 4 skips this size-25 heading, because Case 4 draws monst(0) itself at size
            ' 15.
            If moniti(1) <> 4 Then Gyou2(0, 0, monst(0), 25)
        End If

        ' moniti(1) was just copied from miti(1), so the guard above and this Select test the same
        ' code. A code with no Case here leaves only the cleared area and the heading.
        Select Case miti(1)
            ' Layouts 0 to 2, like layout 22, print each problem with its answer after "=" on a
            ' single line, whatever RadioButton5 says.
            Case 0 To 2

                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next
            ' Layout 3, the one Mon10 to Mon12 set, draws every answer at x=400 regardless of
            ' RadioButton5.
            Case 3

                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                    Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
                Next
            Case 4
                Gyou2(0, 0, monst(0), 15)
                ' Each problem string must contain two backslashes; it is cut into mb, mk and mb1,
                ' which are drawn at three positions around the rule line. With fewer backslashes
                ' IndexOf returns -1 and Substring throws.
                For i = 1 To 5
                    mb = ""
                    mk = ""
                    mb1 = ""
                    ma = monst(i)
                    Gyou2(0, 110 * (i - 1) + 55, "(" & i.ToString & ") ", 15)
                    ' For a problem "P\Q\R", mb becomes "P", mk "Q" and mb1 "R". ma is cut just
                    ' after the first backslash, so the second IndexOf finds the next one.
                    i1 = ma.IndexOf("\")
                    mb = ma.Substring(0, i1)
                    ma = ma.Substring(i1 + 1)
                    i1 = ma.IndexOf("\")
                    mk = ma.Substring(0, i1)
                    mb1 = ma.Substring(i1 + 1)
                    ' Rows are 110 apart. For i=5 the row starts at 495, and mk and mb1 sit 30
                    ' lower. The rule line is drawn at 495+72 = 567, from x=50 to x=230.
                    Gyou2(50, 110 * (i - 1) + 55 + 30, mk, 15)
                    Gyou2(50 + 40, 110 * (i - 1) + 55, mb, 15)
                    Gyou2(50 + 40, 110 * (i - 1) + 55 + 30, mb1, 15)
                    g.DrawLine(pen1b, 50, 110 * (i - 1) + 55 + 55 + 17, 50 + 180, 110 * (i - 1) + 55 + 55 + 17)
                    ' The answer goes just under the rule line at row+60, and only while
                    ' RadioButton5 is checked. This handler sets that button only after all
                    ' drawing is done.
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + 40, 110 * (i - 1) + 55 + 55 + 5, mkota(i), 15)
                    End If

                Next
                ' Problems 6 to 10 repeat the same layout 300 units to the right, with the row
                ' counter restarting at i-6.
                syo = 300
                For i = 6 To 10
                    mb = ""
                    mk = ""
                    mb1 = ""
                    ma = monst(i)
                    Gyou2(0 + syo, 110 * (i - 6) + 55, "(" & i.ToString & ") ", 15)
                    i1 = ma.IndexOf("\")
                    mb = ma.Substring(0, i1)
                    ma = ma.Substring(i1 + 1)
                    i1 = ma.IndexOf("\")
                    mk = ma.Substring(0, i1)
                    mb1 = ma.Substring(i1 + 1)
                    Gyou2(50 + syo, 110 * (i - 6) + 55 + 30, mk, 15)
                    Gyou2(50 + syo + 40, 110 * (i - 6) + 55, mb, 15)
                    Gyou2(50 + syo + 40, 110 * (i - 6) + 55 + 30, mb1, 15)
                    g.DrawLine(pen1b, 50 + syo, 110 * (i - 6) + 55 + 55 + 17, 50 + syo + 180, 110 * (i - 6) + 55 + 55 + 17)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + syo + 40, 110 * (i - 6) + 55 + 55 + 5, mkota(i), 15)
                    End If

                Next
            Case 5

                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)

                ' Only problems 1 to 6 are drawn, three per column. Each monst and mkota entry
                ' used here must contain at least one backslash, or Substring throws.
                For i = 1 To 6
                    If i < 4 Then
                        syo = 0
                        goukei = 0
                    Else
                        syo = 300
                        ' goukei pulls rows 4 to 6 back up to the top of the second column. For
                        ' i=4 the row is 170*4-170+70-510 = 70, the same y as problem 1.
                        goukei = -510
                    End If


                    ' Only the first backslash is used here. "P\Q" gives mb "P", drawn on the row,
                    ' and mb1 "Q", drawn 55 lower. mkota(i) is cut the same way into mb2 and mk,
                    ' which are drawn as "mb2,mk" 110 below the row.
                    ma = monst(i)
                    i1 = ma.IndexOf("\")
                    mb = ma.Substring(0, i1)
                    mb1 = ma.Substring(i1 + 1)

                    ma = mkota(i)
                    i1 = ma.IndexOf("\")
                    mb2 = ma.Substring(0, i1)
                    mk = ma.Substring(i1 + 1)
                    ' Rows are 170 apart, so problems 1 to 3 start at y=70, 240 and 410. Each
                    ' group of three fills one column, at x=0 or x=300.
                    Gyou2(0 + syo, 170 * (i) - 170 + 70 + goukei, "(" & i.ToString & ")", 20)
                    Gkakko(0 + syo + 70, 170 * (i) - 170 + 80 + goukei, 150)
                    Gyou2(0 + syo + 70 + 16, 170 * (i) - 170 + 70 + goukei, mb, 20)
                    Gyou2(0 + syo + 70 + 16, 170 * (i) - 170 + 70 + 20 + 35 + goukei, mb1, 20)
                    Gyou2(0 + syo + 70 + 30, 170 * (i) - 170 + 70 + 20 + 35 + 55 + goukei, mb2 & "," & mk, 30)
                Next
            Case 22

                For i = 1 To 10
                    Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
                Next

        End Select


        PictureBox1.Image = img
        ' The hide and the radio reset come after the drawing, so this pass used the radio state
        ' from before the click.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub

    ''' <summary>
    ''' Each of TextBox3 to TextBox8 must hold 1 to 10; an empty box fails too. Otherwise the
    ''' hand-off to Form116 stops, and that box is cleared and focused.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        If OutOfRange(TextBox3.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox3.Text = ""
            TextBox3.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox4.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox4.Text = ""
            TextBox4.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox5.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox5.Text = ""
            TextBox5.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox6.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox6.Text = ""
            TextBox6.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox7.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox7.Text = ""
            TextBox7.Focus()
            Exit Sub
        End If
        If OutOfRange(TextBox8.Text) Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            TextBox8.Text = ""
            TextBox8.Focus()
            Exit Sub
        End If
        ' Reached only when all six boxes pass. The same copy as Button10_Click then runs before
        ' Form116 reopens.
        Dim i As Integer
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form116.Close()
        Form116.Show()
    End Sub

    ''' <summary>
    ''' Returns True when s is not a whole number or lies outside 1 to 10. TryParse fails on an
    ''' empty box, on letters and on a number too large for Integer, so those give True, as do 0 and
    ''' 11. The values 1 and 10 give False.
    ''' </summary>
    Private Function OutOfRange(s As String) As Boolean
        Dim n As Integer
        If Not Integer.TryParse(s, n) Then
            Return True
        End If
        Return n < 1 Or n > 10
    End Function

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        '0～9以外の値と
        'Backspace以外が入力された場合、キー入力を無効にする。
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
        AndAlso e.KeyChar <> ControlChars.Back Then
            ' Setting Handled discards the key, so typing can only add digits or delete with
            ' Backspace. Button13 still checks the range with OutOfRange, since digits alone allow
            ' values such as 0 or 25.
            e.Handled = True
        End If
    End Sub


End Class
