' Generates worksheets of ten quadratic equations, draws them onto the shared bitmap and hands the
' results to other forms. Mon11 and Mon12 each call syoki, clear the canvas and fill shared
' arrays: monst holds the question text (index 0 is the heading), mkota the answers, stkota the
' worked-step text in blocks of ten, and miti(1) a layout code. Each problem is drawn through
' Gyou2 onto g, and img is then put into PictureBox1. Button12 later redraws the same arrays with
' answers, choosing a layout from miti(1). The hand-off buttons copy the arrays into the mon*
' arrays and reopen a target form, so a worksheet must be generated before they are pressed.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class Form121
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten equations of the form (n + a/c)² = 0, each with one repeated root -a/c that is
    ''' never a whole number. Each equation is written expanded in monst, with its root in mkota and
    ''' its steps in stkota.
    ''' </summary>
    Sub Mon11()

        Call syoki()
        ' Layout code 3 makes Button12 draw each question on the left and its answer at x=400.
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d, e, f, g1, h, i, j, k As Integer
        Dim l1, m, n, o, p, q, r, s As String
        Dim n00 As Integer = 1

        Do
            l1 = "" : m = "" : n = "" : o = "" : p = "" : s = "" : r = "" : q = ""
            ' Each problem picks its own variable letter, one of x, y or a.
            Select Case rnd.Next(0, 3)
                Case 0
                    n = "x"
                Case 1
                    n = "y"
                Case 2
                    n = "a"

            End Select

            ' a is in ±1..19 and c in 1..10, reduced by their largest common divisor up to 10,
            ' which is enough because c ≤ 10. The loop repeats while the reduced denominator is 1,
            ' so the root always stays a fraction. Example: a=6, c=4 gives g1=2, so a=3 and c=2.
            Do
                a = rnd.Next(1, 20) : c = rnd.Next(1, 11) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = a : f = c : g1 = 1
                For v As Integer = 1 To 10 Step 1
                    If e Mod v = 0 And f Mod v = 0 Then g1 = v
                Next
                ' The "/" here gives a Double, and the result is exact because g1 divides both
                ' numbers. Setting b=a and d=c makes the second factor equal the first, which
                ' gives the double root.
                a = e / g1 : c = f / g1 : b = a : d = c
            Loop While c = 1
            ' i=-a is the root's numerator over c, and s is the factor c·n+a. Example: a=1, c=2
            ' gives i=-1, l1 "-#1/2#" and s "(2x+1)".
            i = -1 * a
            If c = 1 Then
                Select Case i
                    Case Is < 0
                        l1 = i.ToString : s = "(" + n + "+" + Math.Abs(i).ToString + ")"
                    Case 0
                        l1 = "" : s = n
                    Case Is > 0
                        l1 = i.ToString : s = "(" + n + "-" + Math.Abs(i).ToString + ")"
                End Select
            Else
                If i = 0 Then
                    l1 = "" : s = n
                Else
                    If i < 0 Then
                        l1 = "-" + "#" + Math.Abs(i).ToString + "/" + c.ToString + "#" : s = "(" + c.ToString + n + "+" + Math.Abs(i).ToString + ")"
                    Else
                        l1 = "#" + Math.Abs(i).ToString + "/" + c.ToString + "#" : s = "(" + c.ToString + n + "-" + Math.Abs(i).ToString + ")"

                    End If
                End If
            End If

            r = n + "=" + l1
            ' The linear coefficient is a/c + b/d = (ad+bc)/(cd), reduced with divisors up to 100,
            ' which is enough because cd ≤ 100. Example: a=b=1, c=d=2 gives e=4, f=4 and g1=4, so
            ' the fraction becomes 1/1 and o="+x".
            e = a * d + b * c : f = c * d : g1 = 1
            For v As Integer = 1 To 100 Step 1
                If e Mod v = 0 And f Mod v = 0 Then g1 = v
            Next
            e = e / g1 : f = f / g1
            ' j and k keep the reduced linear coefficient, because e and f are reused for the
            ' constant term below.
            j = e : k = f
            ' A coefficient of ±1 prints as a bare sign with n, zero drops the term, and a
            ' fraction is written between # markers.
            If f = 1 Then
                Select Case e
                    Case Is < -1
                        o = e.ToString + n
                    Case -1
                        o = "-" + n
                    Case 0
                        o = ""
                    Case 1
                        o = "+" + n
                    Case Is > 1
                        o = "+" + e.ToString + n
                End Select
            Else
                If e = 0 Then
                    o = ""
                Else
                    If e < 0 Then
                        o = "-" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + n
                    Else
                        o = "+" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + n

                    End If
                End If
            End If
            ' The constant term is ab/(cd). Continuing the example, 1/4 gives p "+#1/4#" and q
            ' "x^+x+#1/4#=0".
            e = a * b : f = c * d : g1 = 1
            For v As Integer = 1 To 100 Step 1
                If e Mod v = 0 And f Mod v = 0 Then g1 = v
            Next
            e = e / g1 : f = f / g1
            If f = 1 Then
                Select Case e
                    Case Is < 0
                        p = e.ToString
                    Case 0
                        p = ""
                    Case Is > 0
                        p = "+" + e.ToString
                End Select
            Else
                If e = 0 Then
                    p = ""
                Else
                    If e < 0 Then
                        p = "-" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#"
                    Else
                        p = "+" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#"

                    End If
                End If
            End If

            q = n + "^" + o + p + "=0"
            monst(n00) = q
            mkota(n00) = r
            ' This rescales the linear coefficient to the constant's denominator f as (j/k)·f.
            ' With b=a this is 2a/c·c² = 2ac, a whole number. Example: 1·4/1 = 4 gives o "+4x".
            If (j * f) / k < -1 Then
                o = ((j * f) / k).ToString + n
            ElseIf (j * f) / k = -1 Then
                o = "-" + n
            ElseIf (j * f) / k = 0 Then
                o = ""
            ElseIf (j * f) / k = 1 Then
                o = "+" + n
            ElseIf (j * f) / k > 1 Then
                o = "+" + ((j * f) / k).ToString + n
            End If
            ' Holds the equation with denominators cleared, e.g. "#1/4#(4x^+4x+1)=0". Here e is
            ' the reduced numerator a², which is always positive, so the fixed "+" is correct.
            stkota(n00) = "#1/" + f.ToString + "#" + "(" + f.ToString + n + "^" + o + "+" + e.ToString + ")=0"
            If f = 1 Then
                stkota(n00) = "#1/" + f.ToString + "#" + "(" + n + "^" + o + "+" + e.ToString + ")=0"
            End If

            ' stkota uses one index per problem in each block: n00 holds the cleared form, +10 the
            ' squared factor, +20 the answer and +30 an empty entry. Ten problems therefore use
            ' indexes 1..40.
            stkota(n00 + 10) = s + "^=0"
            stkota(n00 + 20) = r
            stkota(n00 + 30) = ""

            n00 = n00 + 1
        Loop While n00 <= 10

        ' The heading is drawn at size 15. Problem rows sit 55 px apart starting at y=55, and
        ' answers appear at x=400 only while RadioButton5 is checked.
        Call Gyou2(0, 0, monst(0), 15)

        For ss As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (ss - 1) + 55, "(" + ss.ToString + ") " + monst(ss), 30)
                Call Gyou2(400, 55 * (ss - 1) + 55, mkota(ss), 30)
            Else
                Call Gyou2(0, 55 * (ss - 1) + 55, "(" + ss.ToString + ") " + monst(ss), 30)
            End If

        Next

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten equations n² - a²/c² = 0 with roots ±a/c: b=-a turns the factors into (n + a/c)(n
    ''' - a/c). The linear coefficient is therefore always zero.
    ''' </summary>
    Sub Mon12()

        Call syoki()
        miti(1) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の2次方程式を解きなさい。"

        Dim a, b, c, d, e, f, g1, h, i As Integer
        Dim l1, m, n, o, p, q, r As String
        Dim n00 As Integer = 1

        Do
            l1 = "" : m = "" : n = "" : o = "" : q = "" : r = "" : p = ""
            Select Case rnd.Next(0, 3)
                Case 0
                    n = "x"
                Case 1
                    n = "y"
                Case 2
                    n = "a"

            End Select

            Do

                a = rnd.Next(1, 20) : c = rnd.Next(1, 11) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = a : f = c : g1 = 1
                For v As Integer = 1 To 10 Step 1
                    If e Mod v = 0 And f Mod v = 0 Then g1 = v
                Next
                ' This is the same reduction as in Mon11, but the second factor now gets the
                ' opposite sign.
                a = e / g1 : c = f / g1 : b = -1 * a : d = c
            Loop While c = 1

            ' l equals a, so l1 becomes the root a/c. Example: a=3, c=4 gives l1 "#3/4#".
            Dim l As Integer = -1 * b
            If d = 1 Then
                Select Case l
                    Case Is < 0
                        m = l.ToString

                    Case 0
                        m = ""

                    Case Is > 0
                        m = l.ToString

                End Select
            Else
                If l = 0 Then
                    m = ""
                Else
                    If l < 0 Then
                        l1 = "-" + "#" + Math.Abs(l).ToString + "/" + c.ToString + "#"
                    Else
                        l1 = "#" + Math.Abs(l).ToString + "/" + c.ToString + "#"

                    End If
                End If
            End If
            ' m holds the other root -a/c, e.g. "-#3/4#". It replaces any value m was given above.
            i = -1 * a
            If c = 1 Then
                Select Case i
                    Case Is < 0
                        m = i.ToString

                    Case 0
                        m = ""

                    Case Is > 0
                        m = i.ToString

                End Select
            Else
                If i = 0 Then
                    m = ""
                Else
                    If i < 0 Then
                        m = "-" + "#" + Math.Abs(i).ToString + "/" + c.ToString + "#"
                    Else
                        m = "#" + Math.Abs(i).ToString + "/" + c.ToString + "#"

                    End If
                End If
            End If
            ' stkota(n00) is left empty here. The +10 entry holds the factored form, using |i| in
            ' both factors with the marker characters as they stand.
            stkota(n00) = ""
            stkota(n00 + 10) = "Í" + n + "+" + "#" + Math.Abs(i).ToString + "/" + c.ToString + "#" + "ÌÍ" + n + "-" + "#" + Math.Abs(i).ToString + "/" + c.ToString + "#" + "Ì" + "=0"
            If f = 1 Then
                stkota(n00 + 10) = "(" + n + "+" + Math.Abs(i).ToString + ")" + "(" + n + "-" + Math.Abs(i).ToString + ")" + "=0"
            End If

            ' r lists both roots, e.g. "x=-#3/4#, x=#3/4#".
            r = n + "=" + m + ", " + n + "=" + l1
            ' e = ac - ac = 0 here, so o always ends up empty and the equation has no n term.
            e = a * d + b * c : f = c * d : g1 = 1
            For v As Integer = 1 To 100 Step 1
                If e Mod v = 0 And f Mod v = 0 Then g1 = v
            Next
            e = e / g1 : f = f / g1
            If f = 1 Then
                Select Case e
                    Case Is < -1
                        o = e.ToString + n
                    Case -1
                        o = "-" + n
                    Case 0
                        o = ""
                    Case 1
                        o = "+" + n
                    Case Is > 1
                        o = "+" + e.ToString + n
                End Select
            Else
                If e = 0 Then
                    o = ""
                Else
                    If e < 0 Then
                        o = "-" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + n
                    Else
                        o = "+" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + n

                    End If
                End If
            End If
            ' The constant term is -a²/c². Example: -9/16 gives p "-#9/16#" and q "x^-#9/16#=0".
            e = a * b : f = c * d : g1 = 1
            For v As Integer = 1 To 100 Step 1
                If e Mod v = 0 And f Mod v = 0 Then g1 = v
            Next
            e = e / g1 : f = f / g1
            If f = 1 Then
                Select Case e
                    Case Is < 0
                        p = e.ToString
                    Case 0
                        p = ""
                    Case Is > 0
                        p = "+" + e.ToString
                End Select
            Else
                If e = 0 Then
                    p = ""
                Else
                    If e < 0 Then
                        p = "-" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#"
                    Else
                        p = "+" + "#" + Math.Abs(e).ToString + "/" + f.ToString + "#"

                    End If
                End If
            End If

            q = n + "^" + o + p + "=0"
            monst(n00) = q
            mkota(n00) = r
            ' The +20 and +30 entries follow the same stkota layout as Mon11.
            stkota(n00 + 20) = r
            stkota(n00 + 30) = ""
            n00 = n00 + 1
        Loop While n00 <= 10

        Call Gyou2(0, 0, monst(0), 15)

        For ss As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (ss - 1) + 55, "(" + ss.ToString + ") " + monst(ss), 30)
                Call Gyou2(400, 55 * (ss - 1) + 55, mkota(ss), 30)
            Else
                Call Gyou2(0, 55 * (ss - 1) + 55, "(" + ss.ToString + ") " + monst(ss), 30)
            End If

        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Hand-off: copies indexes 0..10 of monst, mkota and miti, and 0..100 of stkota, into the mon*
    ''' arrays, then reopens Form122. It copies whatever the arrays hold at that moment.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i As Integer = 0 To 10 Step 1
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)

        Next
        For j As Integer = 0 To 100 Step 1
            monstkota(j) = stkota(j)
        Next
        ' Closing before Show disposes the default instance, so Show creates a fresh form instead
        ' of raising one already open.
        Form122.Close()
        Form122.Show()
    End Sub

    ''' <summary>
    ''' This is the same hand-off as Button10, but it targets Form123; Button21 targets Form124.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i As Integer = 0 To 10 Step 1
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For j As Integer = 0 To 100 Step 1
            monstkota(j) = stkota(j)
        Next
        Form123.Close()
        Form123.Show()
    End Sub

    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i As Integer = 0 To 10 Step 1
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For j As Integer = 0 To 100 Step 1
            monstkota(j) = stkota(j)
        Next
        Form124.Close()
        Form124.Show()
    End Sub

    ''' <summary>
    ''' The image is copied only after the user confirms, and only if PictureBox1 currently has one.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult =
        MessageBox.Show("クリックボードにコピーしますか？",
        "",
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                'PictureBox1に表示されている画像をクリップボードにコピー
                If Not .Image Is Nothing Then
                    ' The True argument keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                    MessageBox.Show("クリックボードにコピーしました。")
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Buttons 1 to 9 run the generator with the matching number; Button11 runs Mon10, because
    ''' Button10 is used for a hand-off.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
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
        Call Mon10()
    End Sub
    ''' <summary>
    ''' Reopens Form125 without first copying anything into the mon* arrays.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form125.Close()
        Form125.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current worksheet with its answers, using the layout code in miti(1). It copies
    ''' stkota 0..100 and miti 1..20 (a wider range than the hand-off buttons use), then hides
    ''' itself and checks RadioButton5.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        Dim str1, str2, ss0, ss1, ss2, ss4 As String
        Dim v, n1, n0 As Integer
        For i As Integer = 0 To 100 Step 1
            monstkota(i) = stkota(i)
        Next
        For i As Integer = 1 To 20 Step 1
            moniti(i) = miti(i)
        Next

        Dim v0 As Integer

        ' Layout 5 clears the canvas inside its own case, and layout 4 draws its heading smaller
        ' at 469.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            If moniti(1) <> 4 Then Call Gyou2(0, 0, monst(0), 25)
        End If


        Select Case miti(1)
            ' Layouts 0–2 and 22 print each answer inline after "=".
            Case 0 To 2
                For kj As Integer = 1 To 10 Step 1

                    Call Gyou2(0, 55 * (kj - 1) + 55, "(" + kj.ToString + ") " + monst(kj) + "=" + mkota(kj), 25)


                Next
            Case 3
                For kj As Integer = 1 To 10 Step 1

                    Call Gyou2(0, 55 * (kj - 1) + 55, "(" + kj.ToString + ") " + monst(kj), 25)
                    Call Gyou2(400, 55 * (kj - 1) + 55, mkota(kj), 25)
                Next
            ' Layout 4 draws two columns of five problems, 110 px apart, with the right column
            ' shifted 300 px. Each monst entry must contain two backslashes: ss0 is the text
            ' before the first, ss2 the text between them, and str2 the rest. Without them,
            ' IndexOf returns -1 and Substring throws ArgumentOutOfRangeException.
            Case 4
                Call Gyou2(0, 0, monst(0), 15)
                For kj As Integer = 1 To 5 Step 1
                    ss0 = "" : ss2 = "" : str2 = "" : str1 = monst(kj)
                    Call Gyou2(0, 110 * (kj - 1) + 55, "(" + kj.ToString + ") ", 15)

                    n1 = str1.IndexOf("\")
                    ss0 = str1.Substring(0, n1)
                    str1 = str1.Substring(n1 + 1)
                    n1 = str1.IndexOf("\")
                    ss2 = str1.Substring(0, n1)
                    str2 = str1.Substring(n1 + 1)
                    Call Gyou2(50, 110 * (kj - 1) + 55 + 30, ss2, 15)
                    Call Gyou2(90, 110 * (kj - 1) + 55, ss0, 15)

                    Call Gyou2(90, 110 * (kj - 1) + 55 + 30, str2, 15)
                    ' The rule at +72 runs under the ss0/str2 stack, and the answer is drawn below
                    ' it at +60 when RadioButton5 is checked.
                    g.DrawLine(pen1b, 50, 110 * (kj - 1) + 55 + 72, 50 + 180, 110 * (kj - 1) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Call Gyou2(90, 110 * (kj - 1) + 55 + 60, mkota(kj), 15)

                    End If
                Next
                v = 300
                For kj As Integer = 6 To 10 Step 1
                    ss0 = "" : ss2 = "" : str2 = "" : str1 = monst(kj)
                    Call Gyou2(0 + v, 110 * (kj - 6) + 55, "(" + kj.ToString + ") ", 15)

                    n1 = str1.IndexOf("\")
                    ss0 = str1.Substring(0, n1)
                    str1 = str1.Substring(n1 + 1)
                    n1 = str1.IndexOf("\")
                    ss2 = str1.Substring(0, n1)
                    str2 = str1.Substring(n1 + 1)
                    Call Gyou2(50 + v, 110 * (kj - 6) + 55 + 30, ss2, 15)
                    Call Gyou2(50 + v + 40, 110 * (kj - 6) + 55, ss0, 15)

                    Call Gyou2(50 + v + 40, 110 * (kj - 6) + 55 + 30, str2, 15)
                    g.DrawLine(pen1b, 50 + v, 110 * (kj - 6) + 55 + 72, 50 + v + 180, 110 * (kj - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Call Gyou2(50 + v + 40, 110 * (kj - 6) + 55 + 60, mkota(kj), 15)

                    End If
                Next
            ' Layout 5 shows six problems. Each monst and mkota entry is split at one backslash:
            ' the two question lines sit beside the Gkakko figure, and the two answers are joined
            ' with a comma.
            Case 5
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Call Gyou2(0, 0, monst(0), 25)
                For kj As Integer = 1 To 6 Step 1
                    ' v0=-510 moves problems 4–6 to the top of the right column. kj=4 gives
                    ' 170·4−100−510 = 70, the same y as kj=1 (170−100).
                    If kj < 4 Then
                        v = 0 : v0 = 0
                    Else
                        v = 300 : v0 = -510
                    End If

                    ss0 = monst(kj)
                    n1 = ss0.IndexOf("\")
                    str1 = ss0.Substring(0, n1)
                    str2 = ss0.Substring(n1 + 1)

                    ss0 = mkota(kj)
                    n1 = ss0.IndexOf("\")
                    ss1 = ss0.Substring(0, n1)
                    ss2 = ss0.Substring(n1 + 1)
                    Call Gyou2(0 + v, 170 * kj - 100 + v0, "(" + kj.ToString + ")", 20)
                    Call Gkakko(70 + v, 170 * kj - 90 + v0, 150)
                    Call Gyou2(86 + v, 170 * kj - 100 + v0, str1, 20)
                    Call Gyou2(86 + v, 170 * kj - 100 + 55 + v0, str2, 20)
                    Call Gyou2(100 + v, 170 * kj - 100 + 110 + v0, ss1 + "," + ss2, 30)
                Next

            Case 22
                For kj As Integer = 1 To 10 Step 1

                    Call Gyou2(0, 55 * (kj - 1) + 55, "(" + kj.ToString + ") " + monst(kj) + "=" + mkota(kj), 25)


                Next

        End Select

        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        ' Leaving RadioButton5 checked makes later generator runs draw their answers too.
        RadioButton5.Checked = True
    End Sub
    ''' <summary>
    ''' Checks TextBox3–8 in order before handing off to Form126.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' The first box that is empty or outside 1..10 is cleared and focused, and no form
        ' is opened.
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

        ' The copy runs only after all six boxes pass.
        For i As Integer = 0 To 10 Step 1
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For j As Integer = 0 To 100 Step 1
            monstkota(j) = stkota(j)
        Next
        Form126.Close()
        Form126.Show()
    End Sub
    ''' <summary>
    ''' The key filter still lets through an empty box, "0", or numbers above 10, so the hand-off
    ''' buttons check the boxes again with OutOfRange.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
    TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress

        '0～9とバックスペース以外の時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
        e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same checks as Button13, but only for TextBox3–6, before handing off to Form127.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click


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

        For i As Integer = 0 To 10 Step 1
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For j As Integer = 0 To 100 Step 1
            monstkota(j) = stkota(j)
        Next
        Form127.Close()
        Form127.Show()
    End Sub

    ''' <summary>
    ''' Button15 builds the repeated-root set, and Button16 the set with roots ±a/c.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Call Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Call Mon12()
    End Sub

    ''' <summary>
    ''' Returns True when the text doesn't parse as an Int32 (empty or too long) or falls outside
    ''' 1..10. Examples: "" gives True, "0" gives True, and "10" gives False.
    ''' </summary>
    Private Function OutOfRange(s As String) As Boolean
        Dim v As Integer
        Return Not Int32.TryParse(s, v) OrElse v < 1 OrElse v > 10
    End Function
End Class
