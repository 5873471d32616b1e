' Builds worksheets of ten random problems that multiply a monomial by a bracketed polynomial in x
' and y (or a and b), storing each problem's expanded answer and a written-out distribution step.
' Mon1 to mon4 use an integer multiplier and Mon5 and Mon6 a reduced fraction. Mon1, Mon3 and Mon5
' put the monomial before the bracket, while Mon2, mon4 and Mon6 put it after, and Mon3 and mon4
' add a constant term. Each generator first calls syoki, then fills monst, mkota and stkota for
' problems 1 to 10, passes the heading and each numbered line to Gyou2, and finally assigns img to
' PictureBox1. They share one Random instance and the form-level arrays, so each call overwrites
' the previous set.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A single generator serves every draw in all six methods, so all values come from one
    ''' sequence rather than from separately created objects.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' monst holds the heading at 0 and the problem texts at 1 to 10, and mkota holds the expanded
    ''' answers at 1 to 10. stkota holds the distribution step at 1 to 10, a copy of the answer at
    ''' 11 to 20, and an empty string at 21 to 30. The bounds are upper indices, so (20) gives 21
    ''' slots and (100) gives 101.
    ''' </summary>
    Public mkota(20), monst(20), stkota(100) As String
    ''' <summary>
    ''' Only miti(1) is written in this code, and every generator sets it to 2.
    ''' </summary>
    Public miti(20) As Integer

    Friend WithEvents Button12 As Button
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents RadioButton39 As RadioButton
    Friend WithEvents RadioButton40 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Button1 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Resets state before a new set. Button12 ends up visible only while RadioButton6 is checked,
    ''' and stkota slots 1 to 100 are emptied so no step text from an earlier set survives; slot 0
    ''' is never touched.
    ''' </summary>
    Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If
        For i = 1 To 100
            stkota(i) = ""
        Next
    End Sub

    ''' <summary>
    ''' Produces ten problems of the form cz·x(ax·x + by·y). Example: cz = -3, ax = 2, by = -5 gives
    ''' the problem -3x(2x-5y), the answer -6x^+15xy and the step -3x×2x+(-3x)×(-5y).
    ''' </summary>
    Sub Mon1()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim ax, by, cz As Integer
        Dim as1, bs2, xs3, ys4, pnst, qnst, mnst, rnst As String
        For i = 1 To 10
            as1 = ""
            bs2 = ""
            xs3 = ""
            ys4 = ""
            pnst = ""
            qnst = ""
            mnst = ""
            rnst = ""
            ' Each problem picks its own variable pair. The first letter goes with the monomial
            ' and the first bracket term, and the second letter with the second term.
            Select Case rnd.Next(0, 2)
                Case 0
                    xs3 = "x"
                    ys4 = "y"
                Case 1
                    xs3 = "a"
                    ys4 = "b"
            End Select
            ' cz is drawn from 1 to 9 and negated half the time, and a result of exactly 1 becomes
            ' 10. So cz always lies in -9..-1 or 2..10 and is never 0 or 1.
            cz = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cz = -1 * cz
            End If
            If cz = 1 Then
                cz = 10
            End If
            ' ax stays in 1 to 9, while by is 1 to 9 with a random sign. Redrawing until they
            ' differ only rejects a positive by equal to ax, since a negative by can never match a
            ' positive ax.
            Do
                ax = rnd.Next(1, 10)
                by = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    by = -1 * by
                End If
            Loop Until ax <> by
            ' pnst is the monomial as written at the front (such as -3x, 10x, or -x for -1). qnst
            ' is the same term bracketed when negative, for use after a multiplication sign.
            Select Case cz
                Case Is < -1
                    pnst = cz.ToString() & xs3
                    qnst = "(" & pnst & ")"
                Case -1
                    pnst = "-" & xs3
                    qnst = "(" & pnst & ")"
                Case 1
                    pnst = xs3
                    qnst = pnst
                Case Is > 1
                    pnst = cz.ToString() & xs3
                    qnst = pnst
            End Select
            ' as1 is the first bracket term with no leading plus; mnst is its form after ×,
            ' bracketed if negative.
            Select Case ax
                Case Is < -1
                    as1 = ax.ToString() & xs3
                    mnst = "(" & as1 & ")"
                Case -1
                    as1 = "-" & xs3
                    mnst = "(" & as1 & ")"
                Case 1
                    as1 = xs3
                    mnst = as1
                Case Is > 1
                    as1 = ax.ToString() & xs3
                    mnst = as1
            End Select
            ' bs2 carries its own sign (+5y, -5y, +y, -y) because it is concatenated straight
            ' after as1 inside the bracket. rnst drops the plus and brackets negatives for the
            ' step line.
            Select Case by
                Case Is < -1
                    bs2 = by.ToString() & ys4
                    rnst = "(" & bs2 & ")"
                Case -1
                    bs2 = "-" & ys4
                    rnst = "(" & bs2 & ")"
                Case 1
                    bs2 = "+" & ys4
                    rnst = ys4
                Case Is > 1
                    bs2 = "+" & by.ToString() & ys4
                    rnst = by.ToString() & ys4
            End Select
            ' No operator is inserted between as1 and bs2 because bs2 supplies it; cz = 10, ax =
            ' 3, by = 1 yields 10x(3x+y).
            monst(i) = pnst & "(" & as1 & bs2 & ")"
            ' The answer is built term by term: cz·ax with the first variable written as x^ (x
            ' times x), then cz·by followed by both letters. A product of ±1 becomes a bare sign,
            ' and only the second term gets an explicit plus. With cz = 10, ax = 3, by = 1 the
            ' result is 30x^+10xy.
            Select Case cz * ax
                Case Is < -1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
                Case -1
                    mkota(i) = "-" & xs3 & "^"
                Case 1
                    mkota(i) = xs3 & "^"
                Case Is > 1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
            End Select
            Select Case cz * by
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * by).ToString() & xs3 & ys4
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3 & ys4
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3 & ys4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * by).ToString() & xs3 & ys4
            End Select
            ' Both products of the distribution are joined by +, with the repeated monomial
            ' bracketed when negative, e.g. 10x×3x+10x×y.
            stkota(i) = pnst & "×" & mnst & "+" & qnst & "×" & rnst
            ' The copy of the answer at i+10 and the blank at i+20 keep the same slot layout in
            ' stkota across all six generators.
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        ' The heading goes at the origin with size argument 15. Problem i is placed at y = 55·i,
        ' giving rows at 55, 110, and so on up to 550, each with size argument 30.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' With RadioButton5 checked, each line also carries = and the expected answer;
            ' otherwise only the numbered problem is passed.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i), 30)
            End If
        Next
        ' PictureBox1 receives img only after every line of the set has been passed to Gyou2.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Uses the same draws and answer as Mon1, but the bracket comes first: (ax·x + by·y)×cz·x.
    ''' Example: ax = 2, by = -5, cz = -3 gives (2x-5y)×(-3x), the answer -6x^+15xy and the step
    ''' 2x×(-3x)-5y×(-3x).
    ''' </summary>
    Sub Mon2()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim ax, by, cz As Integer
        Dim as1, bs2, xs3, ys4, pnst, qnst, mnst, rnst As String
        For i = 1 To 10
            as1 = ""
            bs2 = ""
            xs3 = ""
            ys4 = ""
            pnst = ""
            qnst = ""
            mnst = ""
            rnst = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    xs3 = "x"
                    ys4 = "y"
                Case 1
                    xs3 = "a"
                    ys4 = "b"
            End Select
            cz = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cz = -1 * cz
            End If
            If cz = 1 Then
                cz = 10
            End If
            Do
                ax = rnd.Next(1, 10)
                by = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    by = -1 * by
                End If
            Loop Until ax <> by
            Select Case cz
                Case Is < -1
                    pnst = cz.ToString() & xs3
                    qnst = "(" & pnst & ")"
                Case -1
                    pnst = "-" & xs3
                    qnst = "(" & pnst & ")"
                Case 1
                    pnst = xs3
                    qnst = pnst
                Case Is > 1
                    pnst = cz.ToString() & xs3
                    qnst = pnst
            End Select
            Select Case ax
                Case Is < -1
                    as1 = ax.ToString() & xs3
                    mnst = "(" & as1 & ")"
                Case -1
                    as1 = "-" & xs3
                    mnst = "(" & as1 & ")"
                Case 1
                    as1 = xs3
                    mnst = as1
                Case Is > 1
                    as1 = ax.ToString() & xs3
                    mnst = as1
            End Select
            Select Case by
                Case Is < -1
                    bs2 = by.ToString() & ys4
                    rnst = "(" & bs2 & ")"
                Case -1
                    bs2 = "-" & ys4
                    rnst = "(" & bs2 & ")"
                Case 1
                    bs2 = "+" & ys4
                    rnst = ys4
                Case Is > 1
                    bs2 = "+" & by.ToString() & ys4
                    rnst = by.ToString() & ys4
            End Select
            ' A negative multiplier is bracketed after × here, because pnst alone would place ×
            ' directly before a minus sign.
            If cz < 0 Then
                monst(i) = "(" & as1 & bs2 & ")" & "×" & "(" & pnst & ")"
            Else
                monst(i) = "(" & as1 & bs2 & ")" & "×" & pnst
            End If
            Select Case cz * ax
                Case Is < -1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
                Case -1
                    mkota(i) = "-" & xs3 & "^"
                Case 1
                    mkota(i) = xs3 & "^"
                Case Is > 1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
            End Select
            Select Case cz * by
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * by).ToString() & xs3 & ys4
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3 & ys4
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3 & ys4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * by).ToString() & xs3 & ys4
            End Select
            ' Unlike Mon1, the step reuses bs2, so the second term's own sign doubles as the
            ' joining operator, and qnst appears in both products.
            stkota(i) = as1 & "×" & qnst & bs2 & "×" & qnst
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Extends Mon1 with a constant dw: cz·x(ax·x + by·y + dw). Example: cz = 2, ax = 3, by = -1,
    ''' dw = 5 gives 2x(3x-y+5), the answer 6x^-2xy+10x and the step 2x×3x+2x×(-y)+2x×5.
    ''' </summary>
    Sub Mon3()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim ax, by, cz, dw As Integer
        Dim as1, bs2, xs3, ys4, pnst, qnst, zns, mnst, nnst, rnst As String
        For i = 1 To 10
            as1 = ""
            bs2 = ""
            xs3 = ""
            ys4 = ""
            pnst = ""
            qnst = ""
            zns = ""
            mnst = ""
            nnst = ""
            rnst = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    xs3 = "x"
                    ys4 = "y"
                Case 1
                    xs3 = "a"
                    ys4 = "b"
            End Select
            cz = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cz = -1 * cz
            End If
            If cz = 1 Then
                cz = 10
            End If
            ' dw is 1 to 9 with a random sign, and the whole draw repeats until ax, by and dw are
            ' pairwise different. VB's And evaluates all three comparisons, which has no side
            ' effect here.
            Do
                ax = rnd.Next(1, 10)
                by = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    by = -1 * by
                End If
                dw = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    dw = -1 * dw
                End If
            Loop Until ax <> by And by <> dw And dw <> ax
            Select Case cz
                Case Is < -1
                    pnst = cz.ToString() & xs3
                    qnst = "(" & pnst & ")"
                Case -1
                    pnst = "-" & xs3
                    qnst = "(" & pnst & ")"
                Case 1
                    pnst = xs3
                    qnst = pnst
                Case Is > 1
                    pnst = cz.ToString() & xs3
                    qnst = pnst
            End Select
            Select Case ax
                Case Is < -1
                    as1 = ax.ToString() & xs3
                    mnst = "(" & as1 & ")"
                Case -1
                    as1 = "-" & xs3
                    mnst = "(" & as1 & ")"
                Case 1
                    as1 = xs3
                    mnst = as1
                Case Is > 1
                    as1 = ax.ToString() & xs3
                    mnst = as1
            End Select
            Select Case by
                Case Is < -1
                    bs2 = by.ToString() & ys4
                    nnst = "(" & bs2 & ")"
                Case -1
                    bs2 = "-" & ys4
                    nnst = "(" & bs2 & ")"
                Case 1
                    bs2 = "+" & ys4
                    nnst = ys4
                Case Is > 1
                    bs2 = "+" & by.ToString() & ys4
                    nnst = by.ToString() & ys4
            End Select
            ' With these ranges dw is never 0, so zns is always a signed constant such as +5 or
            ' -4. rnst is its form after ×, bracketed if negative.
            Select Case dw
                Case Is < 0
                    zns = dw.ToString()
                    rnst = "(" & zns & ")"
                Case 0
                    zns = ""
                Case Is > 0
                    zns = "+" & dw.ToString()
                    rnst = dw.ToString()
            End Select
            monst(i) = pnst & "(" & as1 & bs2 & zns & ")"
            Select Case cz * ax
                Case Is < -1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
                Case -1
                    mkota(i) = "-" & xs3 & "^"
                Case 1
                    mkota(i) = xs3 & "^"
                Case Is > 1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
            End Select
            Select Case cz * by
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * by).ToString() & xs3 & ys4
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3 & ys4
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3 & ys4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * by).ToString() & xs3 & ys4
            End Select
            ' The constant multiplies only the x of the monomial, so the third answer term carries
            ' xs3 alone; cz = 2 and dw = 5 append +10x.
            Select Case cz * dw
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * dw).ToString() & xs3
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3
                Case 0
                    mkota(i) = mkota(i)
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * dw).ToString() & xs3
            End Select
            ' Three products are joined by +. After × the factors are as1 unbracketed, then nnst,
            ' then rnst.
            stkota(i) = pnst & "×" & as1 & "+" & qnst & "×" & nnst & "+" & qnst & "×" & rnst
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Reverses the order of Mon3: (ax·x + by·y + dw)×cz·x, with the same draws, ranges and answer.
    ''' Example: ax = 3, by = -1, dw = 5, cz = 2 gives (3x-y+5)×2x and the step 3x×2x-y×2x+5×2x.
    ''' </summary>
    Sub mon4()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim ax, by, cz, dw As Integer
        Dim as1, bs2, xs3, ys4, pnst, qnst, zns, mnst, nnst, rnst As String
        For i = 1 To 10
            as1 = ""
            bs2 = ""
            xs3 = ""
            ys4 = ""
            pnst = ""
            qnst = ""
            zns = ""
            mnst = ""
            nnst = ""
            rnst = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    xs3 = "x"
                    ys4 = "y"
                Case 1
                    xs3 = "a"
                    ys4 = "b"
            End Select
            cz = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cz = -1 * cz
            End If
            If cz = 1 Then
                cz = 10
            End If
            Do
                ax = rnd.Next(1, 10)
                by = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    by = -1 * by
                End If
                dw = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    dw = -1 * dw
                End If
            Loop Until ax <> by And by <> dw And dw <> ax
            Select Case cz
                Case Is < -1
                    pnst = cz.ToString() & xs3
                    qnst = "(" & pnst & ")"
                Case -1
                    pnst = "-" & xs3
                    qnst = "(" & pnst & ")"
                Case 1
                    pnst = xs3
                    qnst = pnst
                Case Is > 1
                    pnst = cz.ToString() & xs3
                    qnst = pnst
            End Select
            Select Case ax
                Case Is < -1
                    as1 = ax.ToString() & xs3
                    mnst = "(" & as1 & ")"
                Case -1
                    as1 = "-" & xs3
                    mnst = "(" & as1 & ")"
                Case 1
                    as1 = xs3
                    mnst = as1
                Case Is > 1
                    as1 = ax.ToString() & xs3
                    mnst = as1
            End Select
            Select Case by
                Case Is < -1
                    bs2 = by.ToString() & ys4
                    nnst = "(" & by & ")"
                Case -1
                    bs2 = "-" & ys4
                    nnst = "(" & by & ")"
                Case 1
                    bs2 = "+" & ys4
                    nnst = ys4
                Case Is > 1
                    bs2 = "+" & by.ToString() & ys4
                    nnst = by.ToString() & ys4
            End Select
            Select Case dw
                Case Is < 0
                    zns = dw.ToString()
                    rnst = "(" & zns & ")"
                Case 0
                    zns = ""
                Case Is > 0
                    zns = "+" & dw.ToString()
                    rnst = dw.ToString()
            End Select
            ' As in Mon2, a negative multiplier is bracketed so that × is never followed directly
            ' by a minus.
            If cz < 0 Then
                monst(i) = "(" & as1 & bs2 & zns & ")" & "×" & "(" & pnst & ")"
            Else
                monst(i) = "(" & as1 & bs2 & zns & ")" & "×" & pnst
            End If
            Select Case cz * ax
                Case Is < -1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
                Case -1
                    mkota(i) = "-" & xs3 & "^"
                Case 1
                    mkota(i) = xs3 & "^"
                Case Is > 1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
            End Select
            Select Case cz * by
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * by).ToString() & xs3 & ys4
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3 & ys4
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3 & ys4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * by).ToString() & xs3 & ys4
            End Select
            Select Case cz * dw
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * dw).ToString() & xs3
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3
                Case 0
                    mkota(i) = mkota(i)
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * dw).ToString() & xs3
            End Select
            ' bs2 and zns keep their signs, so each term joins the previous product with its own +
            ' or -, and every term is multiplied by qnst.
            stkota(i) = as1 & "×" & qnst & bs2 & "×" & qnst & zns & "×" & qnst
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Multiplies a fractional monomial (cz/dw)·x by a two-term bracket whose coefficients are
    ''' multiples of dw, so the expanded answer has integer coefficients. Fractions are written as
    ''' #numerator/denominator# with any minus outside. Example: cz = -2, dw = 3, ax = 2, by = -1
    ''' gives -#2/3#x(6x-3y) and the answer -4x^+2xy.
    ''' </summary>
    Sub Mon5()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim ax, by, pns7, mns7, cz, dw, fw, omax, aomax, xs7 As Integer
        Dim inst7, inst6, xs3, ys4, outst6, nns7, outst4, outst7 As String
        For i = 1 To 10
            inst7 = ""
            inst6 = ""
            xs3 = ""
            ys4 = ""
            outst6 = ""
            nns7 = ""
            outst4 = ""
            outst7 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    xs3 = "x"
                    ys4 = "y"
                Case 1
                    xs3 = "a"
                    ys4 = "b"
            End Select
            ' Draws a denominator from 2 to 10 and a signed numerator of magnitude 1 to 9, then
            ' reduces the fraction. The draw repeats while the reduced denominator is 1, so the
            ' multiplier never collapses to an integer. For example, 8/4 reduces to 2/1 and is
            ' redrawn, while -4/6 reduces to -2/3 and is kept.
            Do
                dw = rnd.Next(2, 11)
                cz = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    cz = -1 * cz
                End If
                fw = cz
                omax = dw
                aomax = 1
                ' aomax ends as the largest value from 1 to 10 that divides both numbers, which is
                ' their greatest common divisor because the numerator's magnitude is at most 9.
                ' VB's Mod keeps the dividend's sign, so -6 Mod 3 is 0 and negative numerators
                ' still divide evenly.
                For xs7 = 1 To 10
                    If fw Mod xs7 = 0 And omax Mod xs7 = 0 Then
                        aomax = xs7
                    End If
                Next
                ' Both divisions are exact, so CInt only converts the Double quotient back to
                ' Integer without losing anything.
                cz = CInt(fw / aomax)
                dw = CInt(omax / aomax)
            Loop Until dw <> 1
            ' The bracket coefficients are ax·dw and by·dw, with ax and by each ±1 to 9, so
            ' multiplying by cz/dw cancels to cz·ax and cz·by. Requiring pns7 ≠ mns7 is the same
            ' as requiring ax ≠ by.
            Do
                ax = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ax = -1 * ax
                End If
                pns7 = ax * dw
                by = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    by = -1 * by
                End If
                mns7 = by * dw
            Loop Until pns7 <> mns7
            ' outst6 is the monomial as written in front. For a numerator of ±1 the variable sits
            ' inside the fraction (#x/3#); otherwise it follows it (#2/3#x). outst7 wraps a
            ' negative monomial between Í and Ì where the integer generators use parentheses.
            Select Case cz
                Case Is < -1
                    outst6 = "-#" & Math.Abs(cz).ToString() & "/" & dw.ToString() & "#" & xs3
                    outst7 = "Í" & outst6 & "Ì"
                Case -1
                    outst6 = "-#" & xs3 & "/" & dw.ToString() & "#"
                    outst7 = "Í" & outst6 & "Ì"
                Case 1
                    outst6 = "#" & xs3 & "/" & dw.ToString() & "#"
                    outst7 = outst6
                Case Is > 1
                    outst6 = "#" & Math.Abs(cz).ToString() & "/" & dw.ToString() & "#" & xs3
                    outst7 = outst6
            End Select
            ' inst7 is the first bracket term built from pns7, and nns7 is its form after ×,
            ' bracketed if negative; with dw = 3 and ax = 2, inst7 is 6x.
            Select Case pns7
                Case Is < -1
                    inst7 = pns7.ToString() & xs3
                    nns7 = "(" & inst7 & ")"
                Case -1
                    inst7 = "-" & xs3
                    nns7 = "(" & inst7 & ")"
                Case 1
                    inst7 = xs3
                    nns7 = inst7
                Case Is > 1
                    inst7 = pns7.ToString() & xs3
                    nns7 = inst7
            End Select
            ' inst6 holds the second term with its sign for direct concatenation, and outst4 is
            ' the unsigned or bracketed form used in the step.
            Select Case mns7
                Case Is < -1
                    inst6 = mns7.ToString() & ys4
                    outst4 = "(" & inst6 & ")"
                Case -1
                    inst6 = "-" & ys4
                    outst4 = "(" & inst6 & ")"
                Case 1
                    inst6 = "+" & ys4
                    outst4 = ys4
                Case Is > 1
                    inst6 = "+" & mns7.ToString() & ys4
                    outst4 = mns7.ToString() & ys4
            End Select
            monst(i) = outst6 & "(" & inst7 & inst6 & ")"
            ' The answer uses cz·ax and cz·by, not the displayed multiples of dw, because the
            ' denominator cancels. The sign and ±1 rules match Mon1.
            Select Case cz * ax
                Case Is < -1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
                Case -1
                    mkota(i) = "-" & xs3 & "^"
                Case 1
                    mkota(i) = xs3 & "^"
                Case Is > 1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
            End Select
            Select Case cz * by
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * by).ToString() & xs3 & ys4
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3 & ys4
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3 & ys4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * by).ToString() & xs3 & ys4
            End Select
            ' Yields a step such as -#2/3#x×6x+Í-#2/3#xÌ×(-3y), where the second copy of the
            ' monomial takes its wrapped form when negative.
            stkota(i) = outst6 & "×" & nns7 & "+" & outst7 & "×" & outst4
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Uses the same draws and answer as Mon5 with the bracket first, e.g. (6x-3y)×Í-#2/3#xÌ for cz
    ''' = -2, dw = 3, ax = 2, by = -1.
    ''' </summary>
    Sub Mon6()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim ax, by, pns7, mns7, cz, dw, fw, omax, aomax, xs7 As Integer
        Dim inst7, inst6, xs3, ys4, outst6, nns7, outst4, outst7 As String
        For i = 1 To 10
            inst7 = ""
            inst6 = ""
            xs3 = ""
            ys4 = ""
            outst6 = ""
            nns7 = ""
            outst4 = ""
            outst7 = ""
            Select Case rnd.Next(0, 2)
                Case 0
                    xs3 = "x"
                    ys4 = "y"
                Case 1
                    xs3 = "a"
                    ys4 = "b"
            End Select
            ' The fraction reduction here matches Mon5, and the two must stay in step for the
            ' paired problem types to share the same number ranges.
            Do
                dw = rnd.Next(2, 11)
                cz = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    cz = -1 * cz
                End If
                fw = cz
                omax = dw
                aomax = 1
                For xs7 = 1 To 10
                    If fw Mod xs7 = 0 And omax Mod xs7 = 0 Then
                        aomax = xs7
                    End If
                Next
                cz = CInt(fw / aomax)
                dw = CInt(omax / aomax)
            Loop Until dw <> 1
            ' The coefficients are again multiples of dw, so the denominator cancels in the
            ' answer, exactly as in Mon5.
            Do
                ax = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ax = -1 * ax
                End If
                pns7 = ax * dw
                by = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    by = -1 * by
                End If
                mns7 = by * dw
            Loop Until pns7 <> mns7
            Select Case cz
                Case Is < -1
                    outst6 = "-#" & Math.Abs(cz).ToString() & "/" & dw.ToString() & "#" & xs3
                    outst7 = "Í" & outst6 & "Ì"
                Case -1
                    outst6 = "-#" & xs3 & "/" & dw.ToString() & "#"
                    outst7 = "Í" & outst6 & "Ì"
                Case 1
                    outst6 = "#" & xs3 & "/" & dw.ToString() & "#"
                    outst7 = outst6
                Case Is > 1
                    outst6 = "#" & Math.Abs(cz).ToString() & "/" & dw.ToString() & "#" & xs3
                    outst7 = outst6
            End Select
            Select Case pns7
                Case Is < -1
                    inst7 = pns7.ToString() & xs3
                    nns7 = "(" & inst7 & ")"
                Case -1
                    inst7 = "-" & xs3
                    nns7 = "(" & inst7 & ")"
                Case 1
                    inst7 = xs3
                    nns7 = inst7
                Case Is > 1
                    inst7 = pns7.ToString() & xs3
                    nns7 = inst7
            End Select
            Select Case mns7
                Case Is < -1
                    inst6 = mns7.ToString() & ys4
                    outst4 = "(" & inst6 & ")"
                Case -1
                    inst6 = "-" & ys4
                    outst4 = "(" & inst6 & ")"
                Case 1
                    inst6 = "+" & ys4
                    outst4 = ys4
                Case Is > 1
                    inst6 = "+" & mns7.ToString() & ys4
                    outst4 = mns7.ToString() & ys4
            End Select
            ' A negative fraction after × uses the wrapped outst7 form, the counterpart of the
            ' parentheses in Mon2 and mon4.
            If cz < 0 Then
                monst(i) = "(" & inst7 & inst6 & ")" & "×" & outst7
            Else
                monst(i) = "(" & inst7 & inst6 & ")" & "×" & outst6
            End If
            Select Case cz * ax
                Case Is < -1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
                Case -1
                    mkota(i) = "-" & xs3 & "^"
                Case 1
                    mkota(i) = xs3 & "^"
                Case Is > 1
                    mkota(i) = (cz * ax).ToString() & xs3 & "^"
            End Select
            Select Case cz * by
                Case Is < -1
                    mkota(i) = mkota(i) & (cz * by).ToString() & xs3 & ys4
                Case -1
                    mkota(i) = mkota(i) & "-" & xs3 & ys4
                Case 1
                    mkota(i) = mkota(i) & "+" & xs3 & ys4
                Case Is > 1
                    mkota(i) = mkota(i) & "+" & (cz * by).ToString() & xs3 & ys4
            End Select
            ' Each bracket term, with its own sign, is multiplied by outst7, e.g.
            ' 6x×Í-#2/3#xÌ-3y×Í-#2/3#xÌ; a positive monomial appears unwrapped because outst7 then
            ' equals outst6.
            stkota(i) = inst7 & "×" & outst7 & inst6 & "×" & outst7
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString() & ") " & monst(i), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

End Class
