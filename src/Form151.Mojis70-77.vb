' Builds random quadratic-equation exercises. Each MojisNN method picks a variable letter (x, y or
' a) and redraws random integers until they meet that method's constraints. It then writes the
' equation to monst0, its solution to mkota0, and intermediate forms to stkota0 through stkota3.
' Every method first sets mkind0 to 4, calls syoki(), sets miti(1) to 4 and fills monst(0), and
' only then writes the result fields. In the text, a variable followed by ^ is that variable
' squared, #n/d# holds a numerator over a denominator, and other marker characters are copied into
' the strings unchanged. Common divisors come from trial loops that keep the largest a dividing
' both values.
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Produces an equation with two distinct rational roots -kaz1/kaz3 and -kaz2/kaz4, shown in
    ''' monic form with reduced fractional coefficients; the factored form is kept as a step.
    ''' </summary>
    Public Sub Mojis70()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz1, kaz2, kaz3, kaz4, hi1, sei1, sei2, x1, x2, bunbo1, bunbo2, bunsi1, bunsi2 As Integer
        Dim keisu1y As String = "", keisu2y As String = ""
        Dim keisu1 As String = "", keisu2 As String = "", syosu As String = "", syosu2 As String = ""
        Dim xaku1 As String = "", xaku1kou As String = "", xaku2kou As String = ""
        Dim nyu1 As String, nyu2 As String
        nyu1 = ""
        nyu2 = ""
        ' rnd.Next excludes its upper bound, so only cases 0 to 2 can be drawn here.
        Select Case rnd.Next(0, 3)
            Case 0
                xaku1 = "x"
            Case 1
                xaku1 = "y"
            Case 2
                xaku1 = "a"
        End Select
        ' Draws two signed fractions (numerators ±1..9, denominators 1..10) and reduces each.
        ' Trying divisors up to 10 finds the full gcd because the denominator is at most 10, and a
        ' negative multiple still gives Mod 0. The loop repeats while kaz1*kaz4 = kaz2*kaz3 (equal
        ' fractions would give a double root) or while either reduced denominator is 1, so both
        ' roots end up non-integer.
        Do
            kaz1 = rnd.Next(1, 10)
            kaz3 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            sei1 = kaz1
            sei2 = kaz3
            hi1 = 1
            For a As Integer = 1 To 10
                ' Example: kaz1=-6 and kaz3=4 leave hi1=2 after a runs to 10, so the fraction
                ' becomes -3/2.
                If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz1 = sei1 / hi1
            kaz3 = sei2 / hi1
            kaz2 = rnd.Next(1, 10)
            kaz4 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            sei1 = kaz2
            sei2 = kaz4
            hi1 = 1
            For a As Integer = 1 To 10
                If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz2 = sei1 / hi1
            kaz4 = sei2 / hi1
#Disable Warning BC42016 ' 暗黙的な数値型変換です。
        Loop While kaz1 * kaz4 = kaz2 * kaz3 Or kaz4 = 1 Or kaz3 = 1
#Enable Warning BC42016 ' 暗黙的な数値型変換です。

        ' The factors are (kaz3·x + kaz1)(kaz4·x + kaz2), so the roots are -kaz1/kaz3 and
        ' -kaz2/kaz4; x1 is never 0 because kaz1 is drawn from 1..9 with a sign.
        x1 = -kaz1
        Select Case kaz3
            Case 1
                Select Case x1
                    Case Is < 0
                        keisu1 = x1.ToString()
                    Case 0
                        keisu1 = ""
                    Case Is > 0
                        keisu1 = x1.ToString()
                End Select
            Case Else
                Select Case x1
                    Case 0
                        keisu1 = ""
                    Case Is < 0
                        keisu1 = "-#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#"
                    Case Else
                        keisu1 = "#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#"
                End Select
        End Select
        ' Builds the first factor kaz3x ± |kaz1|. When x1 > 0, kaz1 is negative and minus x1 is
        ' written; otherwise plus kaz1 is written. With kaz3=2 and kaz1=1 this gives 2x+1.
        xaku1kou = kaz3.ToString() + xaku1
        If kaz3 = 1 Then
            xaku1kou = xaku1
        End If
        Select Case x1
            Case Is > 0
                xaku1kou = xaku1kou + "-" + x1.ToString()
            Case Else
                xaku1kou = xaku1kou + "+" + (-1 * x1).ToString()
        End Select

        x2 = -kaz2
        Select Case kaz4
            Case 1
                Select Case x2
                    Case Is < 0
                        keisu2 = x2.ToString()
                    Case 0
                        keisu2 = ""
                    Case Is > 0
                        keisu2 = x2.ToString()
                End Select
            Case Else
                Select Case x2
                    Case 0
                        keisu2 = ""
                    Case Is < 0
                        keisu2 = "-#" + Math.Abs(x2).ToString() + "/" + kaz4.ToString() + "#"
                    Case Else
                        keisu2 = "#" + Math.Abs(x2).ToString() + "/" + kaz4.ToString() + "#"
                End Select
        End Select
        xaku2kou = kaz4.ToString() + xaku1
        If kaz4 = 1 Then
            xaku2kou = xaku1
        End If
        Select Case x2
            Case Is > 0
                xaku2kou = xaku2kou + "-" + x2.ToString()
            Case Else
                xaku2kou = xaku2kou + "+" + (-1 * x2).ToString()
        End Select
        ' The answer lists both roots in the order the fractions were drawn.
        nyu1 = xaku1 + "=" + keisu1 + ", " + xaku1 + "=" + keisu2
        ' The monic linear coefficient is kaz1/kaz3 + kaz2/kaz4 = (kaz1·kaz4 +
        ' kaz2·kaz3)/(kaz3·kaz4). The denominator is at most 100, so the trial loop to 100 reduces
        ' it fully. If the numerator is 0, every a divides it, hi1 ends equal to the denominator,
        ' and the term reduces to 0/1 and prints as empty.
        sei1 = kaz1 * kaz4 + kaz2 * kaz3
        sei2 = kaz3 * kaz4
        hi1 = 1
        For a As Integer = 1 To 100
            If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        sei1 = sei1 / hi1
        sei2 = sei2 / hi1
        ' With denominator 1 the coefficient prints as a plain integer, and ±1 collapses to just
        ' the sign and the variable; otherwise it prints in the #n/d# form with the sign outside.
        Select Case sei2
            Case 1
                Select Case sei1
                    Case Is < -1
                        keisu1y = sei1.ToString() + xaku1
                    Case -1
                        keisu1y = "-" + xaku1
                    Case 0
                        keisu1y = ""
                    Case 1
                        keisu1y = "+" + xaku1
                    Case Is > 1
                        keisu1y = "+" + sei1.ToString() + xaku1
                End Select
            Case Else
                Select Case sei1
                    Case 0
                        keisu1y = ""
                    Case Is < 0
                        keisu1y = "-#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#" + xaku1
                    Case Else
                        keisu1y = "+#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#" + xaku1
                End Select
        End Select
        ' The reduced linear coefficient is kept as bunsi1/bunbo1 for the scaled form built below.
        bunsi1 = sei1
        bunbo1 = sei2
        ' The constant term is kaz1·kaz2/(kaz3·kaz4), reduced the same way, and is never zero.
        ' Example: kaz1=1, kaz3=2, kaz2=-1, kaz4=3 give linear (3-2)/6 = 1/6 and constant -1/6, so
        ' the problem is x^+#1/6#x-#1/6#=0 with roots -1/2 and 1/3.
        sei1 = kaz1 * kaz2
        sei2 = kaz3 * kaz4
        hi1 = 1
        For a As Integer = 1 To 100
            If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        sei1 = sei1 / hi1
        sei2 = sei2 / hi1
        Select Case sei2
            Case 1
                Select Case sei1
                    Case Is < 0
                        syosu = sei1.ToString()
                    Case 0
                        syosu = ""
                    Case Is > 0
                        syosu = "+" + sei1.ToString()
                End Select
            Case Else
                Select Case sei1
                    Case 0
                        syosu = ""
                    Case Is < 0
                        syosu = "-#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#"
                    Case Else
                        syosu = "+#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#"
                End Select
        End Select
        bunsi2 = sei1
        bunbo2 = sei2
        nyu2 = xaku1 + "^" + keisu1y + syosu + "=0"


        monst0 = nyu2
        mkota0 = nyu1
        ' Each numerator is multiplied by Smallbai(bunbo1, bunbo2) and divided by its own
        ' denominator. This lets stkota0 show one over that value times a bracket with integer
        ' coefficients.
        bunsi1 = Smallbai(bunbo1, bunbo2) * bunsi1 / bunbo1
        bunsi2 = Smallbai(bunbo1, bunbo2) * bunsi2 / bunbo2
        Select Case bunsi1
            Case Is < -1
                keisu2y = bunsi1.ToString() + xaku1
            Case -1
                keisu2y = "-" + xaku1
            Case 0
                keisu2y = ""
            Case 1
                keisu2y = "+" + xaku1
            Case Is > 1
                keisu2y = "+" + bunsi1.ToString() + xaku1
        End Select
        Select Case bunsi2
            Case Is < 0
                syosu2 = bunsi2.ToString()
            Case 0
                syosu2 = ""
            Case Is > 0
                syosu2 = "+" + bunsi2.ToString()
        End Select
        stkota0 = ("#1/" + (Smallbai(bunbo1, bunbo2)).ToString() + "#") + "(" + (Smallbai(bunbo1, bunbo2)).ToString() + xaku1 + "^" + keisu2y + syosu2 + ")=0"
        ' stkota1 holds the factored product, stkota2 repeats the answer and stkota3 is left
        ' blank.
        stkota1 = "(" + xaku1kou + ")(" + xaku2kou + ")=0"
        stkota2 = nyu1
        stkota3 = ""


    End Sub

    ''' <summary>
    ''' Produces an equation with a single double root -kaz1/kaz3. The problem is the monic
    ''' expansion of the square; the squared factor and an integer-scaled form are the steps.
    ''' </summary>
    Public Sub Mojis71()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz1, kaz2, kaz3, kaz4, hi1, sei1, sei2, x1, bunsi1, bunbo1 As Integer
        Dim keisu1y As String = ""
        Dim keisu1 As String = "", keisu2 As String = ""
        Dim xaku1 As String = "", xaku2 As String = ""
        Dim syosu As String = ""
        Dim nyu1, nyu2 As String
        nyu2 = ""
        nyu1 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xaku1 = "x"
            Case 1
                xaku1 = "y"
            Case 2
                xaku1 = "a"
        End Select
        ' kaz1 ranges over ±1..19 and kaz3 over 1..10, and trial division to 10 removes their full
        ' gcd. The second fraction is a copy of the first. Rejecting kaz3 = 1 keeps the root
        ' non-integer.
        Do
            kaz1 = rnd.Next(1, 20)
            kaz3 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            sei1 = kaz1
            sei2 = kaz3
            hi1 = 1
            For a As Integer = 1 To 10
                If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz1 = sei1 / hi1
            kaz3 = sei2 / hi1
            kaz2 = kaz1
            kaz4 = kaz3
        Loop While kaz3 = 1



        x1 = -kaz1

        ' Along with the root text, xaku2 is built as the bracket (kaz3x ± |kaz1|) that is squared
        ' in stkota1.
        Select Case kaz3
            Case 1
                Select Case x1
                    Case Is < 0
                        keisu1 = x1.ToString()
                        xaku2 = "(" + xaku1 + "+" + Math.Abs(x1).ToString() + ")"
                    Case 0
                        keisu1 = ""
                        xaku2 = xaku1
                    Case Is > 0
                        keisu1 = x1.ToString()
                        xaku2 = "(" + xaku1 + "-" + Math.Abs(x1).ToString() + ")"
                End Select
            Case Else
                Select Case x1
                    Case 0
                        keisu1 = ""
                        xaku2 = xaku1
                    Case Is < 0
                        keisu1 = "-#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#"
                        xaku2 = "(" + kaz3.ToString() + xaku1 + "+" + Math.Abs(x1).ToString() + ")"
                    Case Else
                        keisu1 = "#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#"
                        xaku2 = "(" + kaz3.ToString() + xaku1 + "-" + Math.Abs(x1).ToString() + ")"
                End Select
        End Select
        nyu2 = xaku1 + "=" + keisu1
        ' Because the second fraction copies the first, the linear numerator is 2·kaz1·kaz3 over
        ' kaz3². The constant kaz1²/kaz3² is positive and cannot reduce, since kaz1 and kaz3 are
        ' coprime. Example: kaz1=1, kaz3=2 gives 4/4 → 1 and 1/4, so the problem is x^+x+#1/4#=0.
        sei1 = kaz1 * kaz4 + kaz2 * kaz3
        sei2 = kaz3 * kaz4
        hi1 = 1
        For a As Integer = 1 To 100
            If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        sei1 = sei1 / hi1
        sei2 = sei2 / hi1
        bunsi1 = sei1
        bunbo1 = sei2
        Select Case sei2
            Case 1
                Select Case sei1
                    Case Is < -1
                        keisu1y = sei1.ToString() + xaku1
                    Case -1
                        keisu1y = "-" + xaku1
                    Case 0
                        keisu1y = ""
                    Case 1
                        keisu1y = "+" + xaku1
                    Case Is > 1
                        keisu1y = "+" + sei1.ToString() + xaku1
                End Select
            Case Else
                Select Case sei1
                    Case 0
                        keisu1y = ""
                    Case Is < 0
                        keisu1y = "-#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#" + xaku1
                    Case Else
                        keisu1y = "+#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#" + xaku1
                End Select
        End Select
        sei1 = kaz1 * kaz2
        sei2 = kaz3 * kaz4
        hi1 = 1
        For a As Integer = 1 To 100
            If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        sei1 = sei1 / hi1
        sei2 = sei2 / hi1
        Select Case sei2
            Case 1
                Select Case sei1
                    Case Is < 0
                        syosu = sei1.ToString()
                    Case 0
                        syosu = ""
                    Case Is > 0
                        syosu = "+" + sei1.ToString()
                End Select
            Case Else
                Select Case sei1
                    Case 0
                        syosu = ""
                    Case Is < 0
                        syosu = "-#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#"
                    Case Else
                        syosu = "+#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#"
                End Select

        End Select
        nyu1 = xaku1 + "^" + keisu1y + syosu + "=0"
        monst0 = nyu1
        mkota0 = nyu2

        ' Rescales the reduced linear numerator to the constant's denominator sei2 = kaz3², which
        ' bunbo1 always divides. In the example, 1·4/1 = 4, so stkota0 is #1/4#(4x^+4x+1)=0. The
        ' value is a Double, whose ToString prints whole numbers without a decimal part.
        Select Case bunsi1 * sei2 / bunbo1
            Case Is < -1
                keisu1y = (bunsi1 * sei2 / bunbo1).ToString() + xaku1
            Case -1
                keisu1y = "-" + xaku1
            Case 0
                keisu1y = ""
            Case 1
                keisu1y = "+" + xaku1
            Case Is > 1
                keisu1y = "+" + (bunsi1 * sei2 / bunbo1).ToString() + xaku1
        End Select
        stkota0 = "#1/" + (sei2).ToString() + "#(" + (sei2).ToString() + xaku1 + "^" + keisu1y + "+" + (sei1).ToString() + ")=0"
        If sei2 = 1 Then
            stkota0 = "#1/" + (sei2).ToString() + "#(" + xaku1 + "^" + keisu1y + "+" + (sei1).ToString() + ")=0"
        End If
        ' The ^ after the bracket marks the square, e.g. (2x+1)^=0.
        stkota1 = xaku2 + "^=0"
        stkota2 = nyu2
        stkota3 = ""
    End Sub

    ''' <summary>
    ''' Produces an equation whose two roots are opposites, ±kaz1/kaz3, so the problem has only a
    ''' squared term and a constant.
    ''' </summary>
    Public Sub Mojis72()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz1, kaz2, kaz3, kaz4, hi1, sei1, sei2, x1, x2 As Integer
        Dim keisu1 As String = "", keisu2 As String = ""
        Dim xaku1 As String = ""
        Dim keisu1y As String = ""
        Dim nyu2 As String
        Dim nyu As String = ""
        nyu2 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                xaku1 = "x"
            Case 1
                xaku1 = "y"
            Case 2
                xaku1 = "a"
        End Select
        ' kaz2 is the negation of kaz1 and kaz4 equals kaz3. Rejecting kaz3 = 1 keeps the root
        ' magnitude a non-integer reduced fraction.
        Do
            kaz1 = rnd.Next(1, 20)
            kaz3 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            sei1 = kaz1
            sei2 = kaz3
            hi1 = 1
            For a As Integer = 1 To 10
                If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz1 = sei1 / hi1
            kaz3 = sei2 / hi1
            kaz2 = -1 * kaz1
            kaz4 = kaz3
        Loop While kaz3 = 1

        ' x2 equals kaz1 and x1 equals -kaz1, so keisu2 and keisu1 receive the two roots with
        ' opposite signs, both over kaz3.
        x2 = -kaz2
        Select Case kaz4
            Case 1
                Select Case x2
                    Case Is < 0
                        keisu1 = x2.ToString()
                    Case 0
                        keisu1 = ""
                    Case Is > 0
                        keisu1 = x2.ToString()
                End Select
            Case Else
                Select Case x2
                    Case 0
                        keisu1 = ""
                    Case Is < 0
                        keisu2 = "-#" + Math.Abs(x2).ToString() + "/" + kaz3.ToString() + "#"
                    Case Else
                        keisu2 = "#" + Math.Abs(x2).ToString() + "/" + kaz3.ToString() + "#"
                End Select
        End Select

        x1 = -kaz1
        Select Case kaz3
            Case 1
                Select Case x1
                    Case Is < 0
                        keisu1 = x1.ToString()
                    Case 0
                        keisu1 = ""
                    Case Is > 0
                        keisu1 = x1.ToString()
                End Select
            Case Else
                Select Case x1
                    Case 0
                        keisu1 = ""
                    Case Is < 0
                        keisu1 = "-#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#"
                    Case Else
                        keisu1 = "#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#"
                End Select
        End Select

        stkota0 = ""
        ' The factored step uses |kaz1|/kaz3 with a plus in one bracket and a minus in the other,
        ' wrapped in the marker characters as written.
        stkota1 = "Í" + xaku1 + "+" + "#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#" + "ÌÍ" + xaku1 + "-" + "#" + Math.Abs(x1).ToString() + "/" + kaz3.ToString() + "#" + "Ì=0"
        If sei2 = 1 Then
            stkota1 = "(" + xaku1 + "+" + Math.Abs(x1).ToString() + ")(" + xaku1 + "-" + Math.Abs(x1).ToString() + ")=0"
        End If

        nyu = xaku1 + "=" + keisu1 + ", " + xaku1 + "=" + keisu2

        ' The linear numerator kaz1·kaz3 - kaz1·kaz3 is always 0. The divisor loop then sets hi1
        ' to kaz3² (at most 100), so the term reduces to 0/1 and prints empty.
        sei1 = kaz1 * kaz4 + kaz2 * kaz3
        sei2 = kaz3 * kaz4
        hi1 = 1
        For a As Integer = 1 To 100
            If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        sei1 = sei1 / hi1
        sei2 = sei2 / hi1
        Select Case sei2
            Case 1
                Select Case sei1
                    Case Is < -1
                        keisu1y = sei1.ToString() + xaku1
                    Case -1
                        keisu1y = "-" + xaku1
                    Case 0
                        keisu1y = ""
                    Case 1
                        keisu1y = "+" + xaku1
                    Case Is > 1
                        keisu1y = "+" + sei1.ToString() + xaku1
                End Select
            Case Else
                Select Case sei1
                    Case 0
                        keisu1y = ""
                    Case Is < 0
                        keisu1y = "-#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#" + xaku1
                    Case Else
                        keisu1y = "+#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#" + xaku1
                End Select
        End Select
        ' The constant is -kaz1²/kaz3² and is always negative. Example: kaz1=3, kaz3=2 gives
        ' x^-#9/4#=0 with roots -3/2 and 3/2.
        sei1 = kaz1 * kaz2
        sei2 = kaz3 * kaz4
        hi1 = 1
        For a As Integer = 1 To 100
            If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        sei1 = sei1 / hi1
        sei2 = sei2 / hi1
        Dim syosu As String = ""
        If sei2 = 1 Then

            Select Case sei1
                Case Is < 0
                    syosu = sei1.ToString()
                Case 0
                    syosu = ""
                Case Is > 0
                    syosu = "+" + sei1.ToString()
            End Select
        Else

            Select Case sei1
                Case 0
                    syosu = ""
                Case Is < 0
                    syosu = "-#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#"
                Case Else
                    syosu = "+#" + Math.Abs(sei1).ToString() + "/" + sei2.ToString() + "#"
            End Select

        End If
        nyu2 = xaku1 + "^" + keisu1y + syosu + "=0"
        ' stkota1 was already set to the factored form above, and stkota0 stays empty.
        monst0 = nyu2
        mkota0 = nyu
        stkota2 = nyu
        stkota3 = ""
    End Sub

    ''' <summary>
    ''' Produces a perfect square (kaz11/kaz4·x + kaz22/kaz3)² = 0 with a fractional leading
    ''' coefficient, together with its single root.
    ''' </summary>
    Public Sub Mojis73()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz11, kaz22, kaz3, kaz4, hi1, x1, x2 As Integer
        Dim nyu1, nyu2, nyu3, nyu4, mondai, kotae As String
        Dim ruto As Boolean = False
        nyu1 = ""
        nyu2 = ""
        nyu3 = ""
        nyu4 = ""
        kotae = ""
        mondai = ""
        Select Case rnd.Next(0, 3)
            Case 0
                nyu3 = "x"
            Case 1
                nyu3 = "y"
            Case 2
                nyu3 = "a"
        End Select
        ' The first fraction kaz11/kaz4 is positive and reduced; trial division to 20 covers
        ' values up to 10. Its denominator must be at least 2.
        Do
            kaz11 = rnd.Next(1, 11)
            kaz4 = rnd.Next(1, 11)
            x1 = kaz11
            x2 = kaz4
            hi1 = 1
            For a As Integer = 1 To 20
                If x1 Mod a = 0 And x2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz11 = x1 / hi1
            kaz4 = x2 / hi1
        Loop While kaz4 = 1
        ' The second fraction kaz22/kaz3 is signed. The loop rejects kaz3 = 1 and any draw with
        ' |kaz11·kaz3| = |kaz22·kaz4|. That equality holds exactly when the root
        ' -kaz22·kaz4/(kaz3·kaz11) has magnitude 1.
        Do
            kaz22 = rnd.Next(1, 11)
            kaz3 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then kaz22 = -1 * kaz22
            x1 = kaz22
            x2 = kaz3
            hi1 = 1
            For a As Integer = 1 To 20
                If x1 Mod a = 0 And x2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz22 = x1 / hi1
            kaz3 = x2 / hi1
#Disable Warning BC42016 ' 暗黙的な数値型変換です。
        Loop While kaz3 = 1 Or Math.Abs(kaz11 * kaz3) = Math.Abs(kaz22 * kaz4)
#Enable Warning BC42016 ' 暗黙的な数値型変換です。

        ' The middle term is 2·(kaz11/kaz4)(kaz22/kaz3), reduced. The leading and constant terms
        ' are squares of coprime fractions, so they are written without reduction.
        x1 = 2 * (kaz11 * kaz22)
        x2 = kaz4 * kaz3
        hi1 = 1
        For a As Integer = 1 To 100
            If x1 Mod a = 0 And x2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        x1 = x1 / hi1
        x2 = x2 / hi1
        Select Case x2
            Case 1
                Select Case x1
                    Case Is < -1
                        nyu1 = x1.ToString() + nyu3
                    Case -1
                        nyu1 = "-" + nyu3
                    Case 0
                        nyu1 = ""
                    Case 1
                        nyu1 = "+" + nyu3
                    Case Is > 1
                        nyu1 = "+" + x1.ToString() + nyu3
                End Select
            Case Else
                Select Case x1
                    Case 0
                        nyu1 = ""
                    Case Is < 0
                        nyu1 = "-#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#" + nyu3
                    Case Else
                        nyu1 = "+#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#" + nyu3
                End Select
        End Select
        ' Example: kaz11=1, kaz4=2, kaz22=1, kaz3=3 gives #1/4#x^+#1/3#x+#1/9#=0, because 2·1·1/6
        ' reduces to 1/3.
        nyu2 = "+#" + Math.Abs(kaz22 * kaz22).ToString() + "/" + (kaz3 * kaz3).ToString() + "#"
        mondai = "#" + Math.Abs(kaz11 * kaz11).ToString() + "/" + (kaz4 * kaz4).ToString() + "#" + nyu3 + "^" + nyu1 + nyu2 + "=0"
        ' The root is -kaz22·kaz4 over kaz3·kaz11. The sign check keeps any minus on the numerator
        ' before reduction. In the example, x1=-2 and x2=3 give x=-#2/3#.
        x1 = (-1) * kaz22 * kaz4
        x2 = kaz3 * kaz11
        If x2 < 0 Then
            x1 = -1 * x1
            x2 = -1 * x2
        End If
        hi1 = 1
        For a As Integer = 1 To 100
            If x1 Mod a = 0 And x2 Mod a = 0 Then
                hi1 = a
            End If
        Next
        x1 = x1 / hi1
        x2 = x2 / hi1
        If x2 = 1 Then
            nyu4 = x1.ToString()
        ElseIf x1 < 0 Then
            nyu4 = "-#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#"
        Else
            nyu4 = "#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#"
        End If
        kotae = nyu3 + "=" + nyu4

        monst0 = mondai
        mkota0 = kotae
        stkota0 = ""
        ' ruto ends True only when both kaz4 and kaz3 are 1, which selects the plain bracket
        ' squared. Both generation loops require those denominators to be at least 2, so stkota1
        ' takes the marker-character form.
        If kaz4 = 1 Then
            If kaz11 = 1 Then
                nyu1 = nyu3
            Else
                nyu1 = kaz11.ToString() + nyu3
            End If
            ruto = True
        Else
            nyu1 = "#" + kaz11.ToString() + "/" + kaz4.ToString() + "#" + nyu3
        End If

        If kaz3 = 1 Then
            If kaz22 < 0 Then
                nyu4 = kaz22.ToString()
            Else
                nyu4 = "+" + kaz22.ToString()
            End If
            If ruto Then
                ruto = True
            End If
        Else
            If kaz22 < 0 Then
                nyu4 = "-#" + Math.Abs(kaz22).ToString() + "/" + kaz3.ToString() + "#"
            Else
                nyu4 = "+#" + Math.Abs(kaz22).ToString() + "/" + kaz3.ToString() + "#"
            End If
            If ruto Then
                ruto = False
            End If
        End If
        If ruto Then
            stkota1 = "(" + nyu1 + nyu4 + ")^=0"
        Else
            stkota1 = "Í" + nyu1 + nyu4 + "ÌÒ=0"
        End If
        stkota2 = kotae
        stkota3 = ""

    End Sub

    ''' <summary>
    ''' Produces i·x² - i·kaz2 = 0, whose answer is written from kaz3 and kaz1 inside marker
    ''' characters; x² = kaz2 is the step.
    ''' </summary>
    Public Sub Mojis74()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz1, kaz2, kaz3, i As Integer
        Dim nyu1 As String = ""
        Dim kotae As String
        Dim mondai As String = ""
        kotae = ""
        Select Case rnd.Next(0, 3)
            Case 0
                nyu1 = "x"
            Case 1
                nyu1 = "y"
            Case 2
                nyu1 = "a"
        End Select

        ' None of the eight kaz1 values is divisible by a square above 1, so kaz3² is the largest
        ' square factor of kaz2 = kaz3²·kaz1. The loop keeps kaz2 below 100.
        Do
            Select Case rnd.Next(0, 8)
                Case 0
                    kaz1 = 2
                Case 1
                    kaz1 = 3
                Case 2
                    kaz1 = 5
                Case 3
                    kaz1 = 7
                Case 4
                    kaz1 = 10
                Case 5
                    kaz1 = 11
                Case 6
                    kaz1 = 14
                Case 7
                    kaz1 = 15
            End Select
            kaz3 = rnd.Next(1, 10)
            kaz2 = kaz3 * kaz3 * kaz1
        Loop While kaz2 >= 100
        ' The multiplier i is redrawn until i·kaz2 < 100; i = 1 always qualifies, so the loop
        ' ends. Example: kaz1=3, kaz3=2, kaz2=12, i=3 gives 3x^-36=0 and the step x^=12.
        Do
            i = rnd.Next(1, 10)
        Loop While i * kaz2 >= 100

        If i = 1 Then
            mondai = nyu1 + "^-" + kaz2.ToString() + "=0"
        Else
            mondai = i.ToString() + nyu1 + "^-" + (i * kaz2).ToString() + "=0"
        End If
        ' When kaz3 is 1, no number is written before the kaz1 part of the answer.
        If kaz3 = 1 Then
            kotae = nyu1 + "=Æ&" + kaz1.ToString() + "&"
        Else
            kotae = nyu1 + "=Æ" + kaz3.ToString() + "&" + kaz1.ToString() + "&"
        End If

        monst0 = mondai
        mkota0 = kotae
        stkota0 = ""
        stkota1 = nyu1 + "^=" + (kaz3 * kaz3 * kaz1).ToString()
        stkota2 = kotae
        stkota3 = ""
    End Sub

    ''' <summary>
    ''' Produces kaz1·x² - kaz2 = 0 and writes its solution as an outside factor times √kaz3 over a
    ''' denominator, after pulling out the largest square factor.
    ''' </summary>
    Public Sub Mojis75()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"


        Dim kaz1, kaz2, sei1, sei2, hi1, kaz3, kaz4, bunsi, bunbo As Integer
        Dim nyu1 As String = ""
        Dim nyu3 As String
        Dim nyu2 As String = ""
        nyu3 = ""


        Select Case rnd.Next(0, 3)
            Case 0
                nyu1 = "x"
            Case 1
                nyu1 = "y"
            Case 2
                nyu1 = "a"
        End Select


        ' bunsi/bunbo is kaz2/kaz1 reduced; trial division to 20 is complete because kaz1 ≤ 20. It
        ' becomes the step x² = bunsi/bunbo. The loop redraws when kaz3 is 1, when the reduced
        ' denominator sei2 is 1, or when kaz3 reaches 100.
        Do


            kaz1 = rnd.Next(1, 21)
            kaz2 = rnd.Next(1, 100)
            sei1 = kaz2
            sei2 = kaz1
            hi1 = 1
            For a As Integer = 1 To 20
                If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            bunsi = sei1 / hi1
            bunbo = sei2 / hi1
            ' Since x² = kaz2/kaz1 = kaz2·kaz1/kaz1², the root is √(kaz2·kaz1)/kaz1. hi1 becomes
            ' the largest a with a² dividing that product; the product is at most 1980, so a never
            ' needs to exceed 44. kaz3 is the remaining part, which has no square factor.
            sei1 = kaz2 * kaz1
            hi1 = 1
            For a As Integer = 1 To 100
                If sei1 Mod (a * a) = 0 Then
                    hi1 = a
                End If
            Next
            kaz3 = sei1 / hi1 / hi1

            ' The outside factor hi1 and the denominator kaz1 are reduced against each other,
            ' leaving kaz4 over sei2.
            kaz4 = hi1
            sei1 = kaz4
            sei2 = kaz1
            hi1 = 1
            For a As Integer = 1 To 20
                If sei1 Mod a = 0 And sei2 Mod a = 0 Then
                    hi1 = a
                End If
            Next
            kaz4 = sei1 / hi1
            sei2 = sei2 / hi1

#Disable Warning BC42016 ' 暗黙的な数値型変換です。
        Loop While kaz3 = 1 Or sei2 = 1 Or Not kaz3 < 100
#Enable Warning BC42016 ' 暗黙的な数値型変換です。
        ' Example: kaz1=2, kaz2=3 gives 2x^-3=0 and step x^=#3/2#. The product 6 gives hi1=1,
        ' kaz3=6, kaz4=1 and sei2=2, so the answer shows √6 over 2 with no outside factor.
        If kaz1 = 1 Then
            nyu2 = nyu1 + "^-" + kaz2.ToString() + "=0"
        Else
            nyu2 = kaz1.ToString() + nyu1 + "^-" + kaz2.ToString() + "=0"
        End If
        If kaz4 = 1 Then
            nyu3 = nyu1 + "=Æ#√" + kaz3.ToString() + "/" + sei2.ToString() + "#"
        Else
            nyu3 = nyu1 + "=Æ#" + kaz4.ToString() + "√" + kaz3.ToString() + "/" + sei2.ToString() + "#"
        End If
        monst0 = nyu2
        mkota0 = nyu3
        stkota0 = ""
        stkota1 = nyu1 + "^=#" + bunsi.ToString() + "/" + bunbo.ToString() + "#"
        stkota2 = nyu3
        stkota3 = ""
    End Sub


    ''' <summary>
    ''' Produces (x + i)² = kaz2 in one of two layouts. The roots are -i combined with a part built
    ''' from kaz3 and kaz1.
    ''' </summary>
    Public Sub Mojis76()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz1, kaz2, kaz3, i As Integer
        Dim nyu1 As String = "", nyu2 As String = ""
        Dim kotae As String
        Dim mondai As String = ""
        kotae = ""
        Select Case rnd.Next(0, 3)
            Case 0
                nyu1 = "x"
            Case 1
                nyu1 = "y"
            Case 2
                nyu1 = "a"
        End Select

        ' This draw matches Mojis74: kaz2 = kaz3²·kaz1 stays below 100, and kaz1 has no square
        ' factor above 1.
        Do
            Select Case rnd.Next(0, 8)
                Case 0
                    kaz1 = 2
                Case 1
                    kaz1 = 3
                Case 2
                    kaz1 = 5
                Case 3
                    kaz1 = 7
                Case 4
                    kaz1 = 10
                Case 5
                    kaz1 = 11
                Case 6
                    kaz1 = 14
                Case 7
                    kaz1 = 15
            End Select
            kaz3 = rnd.Next(1, 10)
            kaz2 = kaz3 * kaz3 * kaz1
        Loop While kaz2 >= 100
        ' i lies in ±1..10 and is never 0. nyu2 carries its sign, so the bracket reads x+i or
        ' x-|i|.
        i = rnd.Next(1, 11)

        If rnd.Next(0, 2) < 1 Then
            i = -1 * i
        End If
        If i < 0 Then
            nyu2 = i.ToString()
        Else
            nyu2 = "+" + i.ToString()
        End If
        ' The answer starts from -i. Example: i=-3, kaz1=2, kaz3=2 (kaz2=8) gives x=3, then the
        ' marked 2 and 2.
        If kaz3 = 1 Then
            kotae = nyu1 + "=" + (-1 * i).ToString() + "Æ&" + kaz1.ToString() + "&"
        Else
            kotae = nyu1 + "=" + (-1 * i).ToString() + "Æ" + kaz3.ToString() + "&" + kaz1.ToString() + "&"

        End If

        ' Half the time the problem is written as (x+i)^-kaz2=0, and stkota0 holds the rearranged
        ' (x+i)^=kaz2. Otherwise the problem already has that layout and stkota0 is empty.
        If rnd.Next(0, 2) < 1 Then
            mondai = "(" + nyu1 + nyu2 + ")^-" + kaz2.ToString() + "=0"
            stkota0 = "(" + nyu1 + nyu2 + ")^=" + kaz2.ToString()
        Else
            mondai = "(" + nyu1 + nyu2 + ")^=" + kaz2.ToString()
            stkota0 = ""
        End If

        monst0 = mondai
        mkota0 = kotae
        stkota1 = nyu1 + nyu2 + "=Æ&" + kaz2.ToString() + "&"
        stkota2 = kotae
        stkota3 = ""
    End Sub

    ''' <summary>
    ''' Produces (x + kaz1)² = kaz2 where kaz2 is a perfect square, so both roots are integers.
    ''' </summary>
    Public Sub Mojis77()
        mkind0 = 4
        syoki()

        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim kaz1, kaz2, kaz3, kaz4 As Integer
        Dim nyu2 As String = "", nyu1 As String = ""
        Dim mondai, kotae3 As String
        Dim kotae4 As String = ""
        mondai = ""
        kotae3 = ""
        Select Case rnd.Next(0, 3)
            Case 0
                nyu2 = "x"
            Case 1
                nyu2 = "y"
            Case 2
                nyu2 = "a"
        End Select

        kaz1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kaz1 = -1 * kaz1
        End If

        ' kaz3 becomes the largest a ≤ 25 with a² dividing kaz2, and kaz4 is what remains. The
        ' loop repeats until kaz4 = 1, that is, until kaz2 = kaz3². Only 25 of the 625 possible
        ' draws pass, so about 25 tries are needed on average.
        Do
            kaz2 = rnd.Next(1, 626)
            kaz3 = 1
            For a As Integer = 1 To 25
                If kaz2 Mod (a * a) = 0 Then
                    kaz3 = a
                End If
            Next
            kaz4 = kaz2 / kaz3 / kaz3
        Loop While Not kaz4 = 1

        If kaz1 < 0 Then
            nyu1 = kaz1.ToString()
        Else
            nyu1 = "+" + kaz1.ToString()
        End If
        kotae4 = (-1 * kaz1).ToString()
        ' The roots -kaz1-kaz3 and -kaz1+kaz3 are listed smaller first. Example: kaz1=2, kaz2=9
        ' gives kaz3=3 and x=-5, x=1. A root is 0 when kaz3 equals |kaz1|.
        kotae3 = nyu2 + "=" + (-1 * kaz1 - kaz3).ToString() + ", " + nyu2 + "=" + (-1 * kaz1 + kaz3).ToString()
        ' The layout is picked at random; stkota0 holds the rearranged form only when the problem
        ' ends in =0.
        If rnd.Next(0, 2) < 1 Then
            mondai = "(" + nyu2 + nyu1 + ")^=" + kaz2.ToString()
            stkota0 = ""
        Else
            mondai = "(" + nyu2 + nyu1 + ")^-" + kaz2.ToString() + "=0"
            stkota0 = "(" + nyu2 + nyu1 + ")^=" + kaz2.ToString()

        End If
        monst0 = mondai
        mkota0 = kotae3
        stkota1 = nyu2 + nyu1 + "=Æ&" + kaz2.ToString() + "&"
        ' stkota2 shows -kaz1 followed by the marker and kaz3, and stkota3 repeats the final pair
        ' of roots.
        stkota2 = nyu2 + "=" + kotae4 + "Æ" + kaz3.ToString()
        stkota3 = kotae3
    End Sub

End Class
