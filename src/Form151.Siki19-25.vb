' Generates random polynomial-expansion drill problems. Each Siki routine calls syoki, then sets
' miti(1), mkind0 and the prompt monst(0), and draws integer coefficients from rnd. It writes the
' problem into monst0, a worked intermediate step into stkota0, and the expanded answer into
' mkota0, which is copied to stkota1 while stkota2 is cleared. Every term is built by the same
' Select Case ladder: coefficient 1 is hidden, -1 becomes a bare minus, zero terms vanish, and
' positive non-leading terms get an explicit "+". A trailing caret after a variable marks it as
' squared, as in "x^". The routines overwrite the same fields, so only the most recently called
' one's problem remains.
Partial Public Class Form151
    Inherits Form

#Region "乗法公式"
    '乗法公式(a+b)(c+d)型
    Sub Siki19()
        ' syoki runs before any field is written, and the assignments below come after it; keep
        ' that order when adding another generator.
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""

        ' rnd.Next(0, 2) returns 0 or 1, so the letter pair is x/y or a/b with equal odds.
        Select Case rnd.Next(0, 2)
            Case 0
                st3 = "x"
                st4 = "y"
            Case 1
                st3 = "a"
                st4 = "b"
        End Select

        ' Next(1, 10) excludes its upper bound, giving 1..9. ss1 and ss2 stay positive; ss3 and
        ' ss4 are negated when a second draw returns 0, so they are ±1..9 and never zero.
        ss1 = rnd.Next(1, 10)
        ss2 = rnd.Next(1, 10)
        ss3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3
        ss4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss4 = -1 * ss4


        '問題用文字列生成
        Select Case ss1
            ' Coefficient 1 is hidden and -1 becomes a bare minus, so ss1 = 1 yields "x" rather
            ' than "1x".
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st4
            Case Is = -1
                st2 = "-" & st4
            Case Is = 1
                st2 = st4
            Case Is > 1
                st2 = ss2.ToString & st4
        End Select


        ' Negative constants already carry a minus from ToString, and positive ones get an
        ' explicit "+", so the text can follow the variable term directly.
        Select Case ss3
            Case Is < 0
                st5 = ss3.ToString
            Case Is = 0
                st5 = ""
            Case Is > 0
                st5 = "+" & ss3.ToString
        End Select

        Select Case ss4
            Case Is < 0
                st6 = ss4.ToString
            Case Is = 0
                st6 = ""
            Case Is > 0
                st6 = "+" & ss4.ToString
        End Select

        ' For ss1=2, ss2=3, ss3=-4, ss4=5 with x/y, this yields "(2x-4)(3y+5)".
        monst0 = "(" & st1 & st5 & ")(" & st2 & st6 & ")"
        '回答用文字列生成

        anss = ss1 * ss2

        ' The xy term leads the answer, so it gets no "+" prefix; because ss1 and ss2 are at least
        ' 1, it is never empty.
        Select Case anss
            Case Is < -1
                st7 = anss.ToString & st3 & st4
            Case Is = -1
                st7 = "-" & st3 & st4
            Case Is = 0
                st7 = ""
            Case Is = 1
                st7 = st3 & st4
            Case Is > 1
                st7 = anss.ToString & st3 & st4
        End Select

        ' Each later term is prefixed with "+" when positive, and a zero product adds nothing, so
        ' the term drops out of the answer.
        anss = ss1 * ss4

        Select Case anss
            Case Is < -1
                st7 += anss.ToString & st3
            Case Is = -1
                st7 += "-" & st3
            Case Is = 0
                st7 += ""
            Case Is = 1
                st7 += "+" & st3
            Case Is > 1
                st7 += "+" & anss.ToString & st3
        End Select

        anss = ss2 * ss3

        Select Case anss
            Case Is < -1
                st7 += anss.ToString & st4
            Case Is = -1
                st7 += "-" & st4
            Case Is = 0
                st7 += ""
            Case Is = 1
                st7 += "+" & st4
            Case Is > 1
                st7 += "+" & anss.ToString & st4
        End Select

        ' Finishing the example: 6xy, +10x, -12y and -20 give mkota0 = "6xy+10x-12y-20".
        anss = ss3 * ss4


        Select Case anss
            Case Is < 0
                st7 += anss.ToString
            Case Is = 0
                st7 += ""
            Case Is > 0
                st7 += "+" & anss.ToString
        End Select


        mkota0 = st7

        ' The intermediate step distributes the first factor: "2x(3y+5)-4(3y+5)" for the example
        ' above.
        stkota0 = st1 & "(" & st2 & st6 & ")" & st5 & "(" & st2 & st6 & ")"
        ' When ss3 is ±1, st5 is "+1" or "-1", and the general form would print "+1(3y+5)". These
        ' two checks rewrite that as "+(...)" or "-(...)".
        If st5 = "+1" Then
            stkota0 = st1 & "(" & st2 & st6 & ")+(" & st2 & st6 & ")"
        End If
        If st5 = "-1" Then
            stkota0 = st1 & "(" & st2 & st6 & ")-(" & st2 & st6 & ")"
        End If
        ' stkota1 repeats the final answer, and stkota2 is left empty for this problem type.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds (px+c)(qx+ry+d): a two-term factor times a three-term factor, expanded into up to
    ''' five terms.
    ''' </summary>
    Sub Siki20()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, ss5, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        Dim st8 As String = ""


        Select Case rnd.Next(0, 2)
            Case 0
                st3 = "x"
                st4 = "y"
            Case 1
                st3 = "a"
                st4 = "b"
        End Select

        ' Only ss1 is kept positive, since it leads the first factor. ss2 through ss5 are each
        ' ±1..9.
        ss1 = rnd.Next(1, 10)
        ss2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss2 = -1 * ss2
        ss3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3
        ss4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss4 = -1 * ss4
        ss5 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss5 = -1 * ss5


        '問題用文字列生成
        Select Case ss1
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        ' The y term sits in the middle of the second factor, so it always carries a sign,
        ' including "+y" for 1.
        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st4
            Case Is = -1
                st2 = "-" & st4
            Case Is = 1
                st2 = "+" & st4
            Case Is > 1
                st2 = "+" & ss2.ToString & st4
        End Select


        Select Case ss3
            Case Is < 0
                st5 = ss3.ToString
            Case Is = 0
                st5 = ""
            Case Is > 0
                st5 = "+" & ss3.ToString
        End Select

        Select Case ss4
            Case Is < 0
                st6 = ss4.ToString
            Case Is = 0
                st6 = ""
            Case Is > 0
                st6 = "+" & ss4.ToString
        End Select

        ' st7 leads the second factor, so positive values get no "+".
        Select Case ss5
            Case Is < -1
                st7 = ss5.ToString & st3
            Case Is = -1
                st7 = "-" & st3
            Case Is = 1
                st7 = st3
            Case Is > 1
                st7 = ss5.ToString & st3
        End Select

        ' A coin flip decides which factor is printed first. stkota0 is built the same way in both
        ' branches, always distributing the two-term factor over the three-term one.
        If rnd.Next(0, 2) < 1 Then

            monst0 = "(" & st1 & st5 & ")(" & st7 & st2 & st6 & ")"
            stkota0 = st1 & "(" & st7 & st2 & st6 & ")" & st5 & "(" & st7 & st2 & st6 & ")"
            If st5 = "+1" Then
                stkota0 = st1 & "(" & st7 & st2 & st6 & ")+(" & st7 & st2 & st6 & ")"
            End If
            If st5 = "-1" Then
                stkota0 = st1 & "(" & st7 & st2 & st6 & ")-(" & st7 & st2 & st6 & ")"
            End If
        Else

            monst0 = "(" & st7 & st2 & st6 & ")(" & st1 & st5 & ")"
            stkota0 = st1 & "(" & st7 & st2 & st6 & ")" & st5 & "(" & st7 & st2 & st6 & ")"
            If st5 = "+1" Then
                stkota0 = st1 & "(" & st7 & st2 & st6 & ")+(" & st7 & st2 & st6 & ")"
            End If
            If st5 = "-1" Then
                stkota0 = st1 & "(" & st7 & st2 & st6 & ")-(" & st7 & st2 & st6 & ")"
            End If
        End If


        '回答用文字列生成

        anss = ss1 * ss5

        Select Case anss
            Case Is < -1
                st8 = anss.ToString & st3 & "^"
            Case Is = -1
                st8 = "-" & st3 & "^"
            Case Is = 0
                st8 = ""
            Case Is = 1
                st8 = st3 & "^"
            Case Is > 1
                st8 = anss.ToString & st3 & "^"
        End Select

        anss = ss1 * ss2

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st3 & st4
            Case Is = -1
                st8 += "-" & st3 & st4
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st3 & st4
            Case Is > 1
                st8 += "+" & anss.ToString & st3 & st4
        End Select

        ' The x coefficient combines two products and can cancel. For ss1=1, ss4=2, ss5=1, ss3=-2
        ' it is 2+(-2)=0, and the x term disappears.
        anss = ss1 * ss4 + ss5 * ss3

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st3
            Case Is = -1
                st8 += "-" & st3
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st3
            Case Is > 1
                st8 += "+" & anss.ToString & st3
        End Select

        anss = ss2 * ss3

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st4
            Case Is = -1
                st8 += "-" & st4
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st4
            Case Is > 1
                st8 += "+" & anss.ToString & st4
        End Select

        anss = ss3 * ss4


        Select Case anss
            Case Is < 0
                st8 += anss.ToString
            Case Is = 0
                st8 += ""
            Case Is > 0
                st8 += "+" & anss.ToString
        End Select


        ' Example: ss1=1, ss3=2, ss5=-2, ss2=3, ss4=-1 gives "(x+2)(-2x+3y-1)" and mkota0 =
        ' "-2x^+3xy-5x+6y-2".
        mkota0 = st8
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (px+sy)(qx+ry+d). Both terms of the short factor hold variables, so the expansion has
    ''' x², xy, y², x and y terms but no constant.
    ''' </summary>
    Sub Siki21()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, ss5, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        Dim st8 As String = ""


        Select Case rnd.Next(0, 2)
            Case 0
                st3 = "x"
                st4 = "y"
            Case 1
                st3 = "a"
                st4 = "b"
        End Select

        ss1 = rnd.Next(1, 10)
        ss2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss2 = -1 * ss2
        ss3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3
        ss4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss4 = -1 * ss4
        ss5 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ss5 = -1 * ss5


        '問題用文字列生成
        Select Case ss1
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st4
            Case Is = -1
                st2 = "-" & st4
            Case Is = 1
                st2 = "+" & st4
            Case Is > 1
                st2 = "+" & ss2.ToString & st4
        End Select

        ' Unlike Siki19 and Siki20, st5 includes the variable y, so it is a term rather than a
        ' bare constant. That is why stkota0 below needs no special case for ±1.
        Select Case ss3
            Case Is < -1
                st5 = ss3.ToString & st4
            Case Is = -1
                st5 = "-" & st4
            Case Is = 1
                st5 = "+" & st4
            Case Is > 1
                st5 = "+" & ss3.ToString & st4
        End Select

        Select Case ss4
            Case Is < 0
                st6 = ss4.ToString
            Case Is = 0
                st6 = ""
            Case Is > 0
                st6 = "+" & ss4.ToString
        End Select

        Select Case ss5
            Case Is < -1
                st7 = ss5.ToString & st3
            Case Is = -1
                st7 = "-" & st3
            Case Is = 1
                st7 = st3
            Case Is > 1
                st7 = ss5.ToString & st3
        End Select

        ' The factor order is randomized for display only; the answer does not depend on it.
        If rnd.Next(0, 2) < 1 Then
            monst0 = "(" & st1 & st5 & ")(" & st7 & st2 & st6 & ")"
        Else
            monst0 = "(" & st7 & st2 & st6 & ")(" & st1 & st5 & ")"
        End If


        '回答用文字列生成

        anss = ss1 * ss5

        Select Case anss
            Case Is < -1
                st8 = anss.ToString & st3 & "^"
            Case Is = -1
                st8 = "-" & st3 & "^"
            Case Is = 0
                st8 = ""
            Case Is = 1
                st8 = st3 & "^"
            Case Is > 1
                st8 = anss.ToString & st3 & "^"
        End Select

        ' The xy coefficient gathers px·ry and sy·qx and is dropped when they cancel.
        anss = ss1 * ss2 + ss3 * ss5

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st3 & st4
            Case Is = -1
                st8 += "-" & st3 & st4
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st3 & st4
            Case Is > 1
                st8 += "+" & anss.ToString & st3 & st4
        End Select

        ' s·r multiplies y by y, so this term carries the square caret.
        anss = ss2 * ss3

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st4 & "^"
            Case Is = -1
                st8 += "-" & st4 & "^"
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st4 & "^"
            Case Is > 1
                st8 += "+" & anss.ToString & st4 & "^"
        End Select

        ' The answer order is x², xy, y², x, y; the last two come from multiplying each term of
        ' the short factor by the constant d.
        anss = ss1 * ss4

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st3
            Case Is = -1
                st8 += "-" & st3
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st3
            Case Is > 1
                st8 += "+" & anss.ToString & st3
        End Select

        anss = ss4 * ss3

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st4
            Case Is = -1
                st8 += "-" & st4
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st4
            Case Is > 1
                st8 += "+" & anss.ToString & st4
        End Select


        mkota0 = st8
        ' The working line distributes the short factor, for example "2x(3x-y+4)-5y(3x-y+4)".
        stkota0 = st1 & "(" & st7 & st2 & st6 & ")" & st5 & "(" & st7 & st2 & st6 & ")"
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (x+a)(x+b) with both x coefficients fixed at 1, using a single variable.
    ''' </summary>
    Sub Siki22()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st8 As String
        Dim st9 As String = ""
        Dim st10 As String = ""
        st8 = ""

        ' One of four letters is chosen; every term uses it.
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

        ss1 = 1
        ss2 = 1


        ' The constants are redrawn until they differ, so the two factors are never identical.
        Do
            ss3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3
            ss4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ss4 = -1 * ss4
        Loop Until ss3 <> ss4

        '問題用文字列生成
        Select Case ss1
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st3
            Case Is = -1
                st2 = "-" & st3
            Case Is = 1
                st2 = st3
            Case Is > 1
                st2 = ss2.ToString & st3
        End Select


        ' st9 and st10 are the constants in product form: negatives are wrapped in parentheses, so
        ' the working reads "3×(-5)".
        Select Case ss3
            Case Is < 0
                st5 = ss3.ToString
                st9 = "(" & st5 & ")"
            Case Is = 0
                st5 = ""
                st9 = ""
            Case Is > 0
                st5 = "+" & ss3.ToString
                st9 = ss3.ToString
        End Select

        Select Case ss4
            Case Is < 0
                st6 = ss4.ToString
                st10 = "(" & st6 & ")"
            Case Is = 0
                st6 = ""
                st10 = ""
            Case Is > 0
                st6 = "+" & ss4.ToString
                st10 = ss4.ToString
        End Select


        If ss4 = ss3 Then

            monst0 = "(" & st1 & st5 & ")^"
            stkota0 = st3 & "^+2×" & st9 & "×" & st3 & "+" & st9 & "^"

        Else
            monst0 = "(" & st1 & st5 & ")(" & st2 & st6 & ")"
            ' For ss3=3, ss4=-5 this gives "x^+(3-5)x+3×(-5)". Replace strips the leading "+" from
            ' st5, so the sum in parentheses starts with a bare number.
            stkota0 = st3 & "^" & "+(" & st5.Replace("+", "") & st6 & ")" & st3 & "+" & st9 & "×" & st10
        End If

        '回答用文字列生成

        anss = ss1 * ss2

        Select Case anss
            Case Is < -1
                st8 = anss.ToString & st3 & "^"
            Case Is = -1
                st8 = "-" & st3 & "^"
            Case Is = 0
                st8 = ""
            Case Is = 1
                st8 = st3 & "^"
            Case Is > 1
                st8 = anss.ToString & st3 & "^"
        End Select

        ' The middle coefficient is a+b, and the term vanishes when a = -b, e.g. 4 and -4 give
        ' "x^-16".
        anss = ss1 * ss4 + ss2 * ss3

        Select Case anss
            Case Is < -1
                st8 += anss.ToString & st3
            Case Is = -1
                st8 += "-" & st3
            Case Is = 0
                st8 += ""
            Case Is = 1
                st8 += "+" & st3
            Case Is > 1
                st8 += "+" & anss.ToString & st3
        End Select

        anss = ss3 * ss4

        Select Case anss
            Case Is < 0
                st8 += anss.ToString
            Case Is = 0
                st8 += ""
            Case Is > 0
                st8 += "+" & anss.ToString
        End Select

        ' For ss3=3, ss4=-5 the answer is "x^-2x-15".
        mkota0 = st8
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds the square (x+a)², shown as "(x+a)^" and expanded by the 2ab rule.
    ''' </summary>
    Sub Siki23()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""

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

        ss1 = 1
        ss2 = 1

        ' The constant is ±1..20 and is copied into ss4, so both factors of the square are equal.
        ss3 = rnd.Next(1, 21)
        If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3

        ss4 = ss3

        '問題用文字列生成
        Select Case ss1
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st3
            Case Is = -1
                st2 = "-" & st3
            Case Is = 1
                st2 = st3
            Case Is > 1
                st2 = ss2.ToString & st3
        End Select


        Select Case ss3
            Case Is < 0
                st5 = ss3.ToString
            Case Is = 0
                st5 = ""
            Case Is > 0
                st5 = "+" & ss3.ToString
        End Select

        Select Case ss4
            Case Is < 0
                st6 = ss4.ToString
            Case Is = 0
                st6 = ""
            Case Is > 0
                st6 = "+" & ss4.ToString
        End Select


        monst0 = "(" & st1 & st5 & ")^"
        ' Math.Abs makes the sign appear once as "-2×7". For ss3=-7 the working is "x^-2×7×x+7^".
        If ss3 < 0 Then
            stkota0 = st3 & "^" & "-2×" & Math.Abs(ss3).ToString & "×" & st3 & "+" & Math.Abs(ss3).ToString & "^"
        Else
            stkota0 = st3 & "^" & "+2×" & ss3.ToString & "×" & st3 & "+" & ss3.ToString & "^"
        End If


        '回答用文字列生成

        anss = ss1 * ss2

        Select Case anss
            Case Is < -1
                st7 = anss.ToString & st3 & "^"
            Case Is = -1
                st7 = "-" & st3 & "^"
            Case Is = 0
                st7 = ""
            Case Is = 1
                st7 = st3 & "^"
            Case Is > 1
                st7 = anss.ToString & st3 & "^"
        End Select

        ' With ss1 = ss2 = 1 and ss3 = ss4, this is 2·ss3. It is never zero and has magnitude at
        ' least 2.
        anss = ss1 * ss4 + ss2 * ss3

        Select Case anss
            Case Is < -1
                st7 += anss.ToString & st3
            Case Is = -1
                st7 += "-" & st3
            Case Is = 0
                st7 += ""
            Case Is = 1
                st7 += "+" & st3
            Case Is > 1
                st7 += "+" & anss.ToString & st3
        End Select

        anss = ss3 * ss4

        Select Case anss
            Case Is < 0
                st7 += anss.ToString
            Case Is = 0
                st7 += ""
            Case Is > 0
                st7 += "+" & anss.ToString
        End Select

        ' For ss3=-7 the answer is "x^-14x+49".
        mkota0 = st7
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (x+a)(x-a), the sum-times-difference form.
    ''' </summary>
    Sub Siki24()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""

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

        ss1 = 1
        ss2 = 1

        ss3 = rnd.Next(1, 21)
        If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3

        ' ss4 is the negative of ss3, so the factors differ only in the sign of the constant.
        ss4 = -1 * ss3

        '問題用文字列生成
        Select Case ss1
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st3
            Case Is = -1
                st2 = "-" & st3
            Case Is = 1
                st2 = st3
            Case Is > 1
                st2 = ss2.ToString & st3
        End Select


        Select Case ss3
            Case Is < 0
                st5 = ss3.ToString
            Case Is = 0
                st5 = ""
            Case Is > 0
                st5 = "+" & ss3.ToString
        End Select

        Select Case ss4
            Case Is < 0
                st6 = ss4.ToString
            Case Is = 0
                st6 = ""
            Case Is > 0
                st6 = "+" & ss4.ToString
        End Select


        monst0 = "(" & st1 & st5 & ")(" & st2 & st6 & ")"
        ' The working shows the difference of squares. ss3=6 gives "x^-6^"; Math.Abs makes ss3=-6,
        ' printed "(x-6)(x+6)", give the same line.
        stkota0 = st3 & "^-" & Math.Abs(ss3).ToString & "^"

        '回答用文字列生成

        anss = ss1 * ss2

        Select Case anss
            Case Is < -1
                st7 = anss.ToString & st3 & "^"
            Case Is = -1
                st7 = "-" & st3 & "^"
            Case Is = 0
                st7 = ""
            Case Is = 1
                st7 = st3 & "^"
            Case Is > 1
                st7 = anss.ToString & st3 & "^"
        End Select

        ' ss4 = -ss3, so this sum is always 0 and the answer has no x term.
        anss = ss1 * ss4 + ss2 * ss3

        Select Case anss
            Case Is < -1
                st7 += anss.ToString & st3
            Case Is = -1
                st7 += "-" & st3
            Case Is = 0
                st7 += ""
            Case Is = 1
                st7 += "+" & st3
            Case Is > 1
                st7 += "+" & anss.ToString & st3
        End Select

        anss = ss3 * ss4

        Select Case anss
            Case Is < 0
                st7 += anss.ToString
            Case Is = 0
                st7 += ""
            Case Is > 0
                st7 += "+" & anss.ToString
        End Select

        ' For ss3=6 the answer is "x^-36", because ss3·ss4 = -36.
        mkota0 = st7
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (kx+a)(kx+b), where both factors share the same x coefficient k.
    ''' </summary>
    Sub Siki25()
        syoki()

        miti(1) = 2
        mkind0 = 2
        monst(0) = "次の式を展開しなさい。"

        Dim ss1, ss2, ss3, ss4, anss As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String
        Dim st7 As String = ""
        Dim st8 As String = ""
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

        ' k is 2..9 and is copied into ss2, so the squared term is k² and the first factor text
        ' equals the second's.
        ss1 = rnd.Next(2, 10)
        ss2 = ss1


        ' Redraws until a differs from b, so the two factors are never the same binomial.
        Do
            ss3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ss3 = -1 * ss3
            ss4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ss4 = -1 * ss4
        Loop Until ss3 <> ss4

        '問題用文字列生成
        Select Case ss1
            Case Is < -1
                st1 = ss1.ToString & st3
            Case Is = -1
                st1 = "-" & st3
            Case Is = 1
                st1 = st3
            Case Is > 1
                st1 = ss1.ToString & st3
        End Select

        Select Case ss2
            Case Is < -1
                st2 = ss2.ToString & st3
            Case Is = -1
                st2 = "-" & st3
            Case Is = 1
                st2 = st3
            Case Is > 1
                st2 = ss2.ToString & st3
        End Select


        Select Case ss3
            Case Is < 0
                st4 = ss3.ToString
                st7 = "(" & st4 & ")"
            Case Is = 0
                st4 = ""
                st7 = ""
            Case Is > 0
                st4 = "+" & ss3.ToString
                st7 = ss3.ToString
        End Select

        Select Case ss4
            Case Is < 0
                st5 = ss4.ToString
                st8 = "(" & st5 & ")"
            Case Is = 0
                st5 = ""
                st8 = ""
            Case Is > 0
                st5 = "+" & ss4.ToString
                st8 = ss4.ToString
        End Select


        monst0 = "(" & st1 & st4 & ")(" & st2 & st5 & ")"

        ' For k=3, ss3=2, ss4=-5 this gives "(3x)^+(2-5)×3x+2×(-5)". It treats kx as one unit, and
        ' Replace strips the leading "+" from the sum.
        stkota0 = "(" & st1 & ")^+(" & st4.Replace("+", "") & st5 & ")×" & st1 & "+" & st7 & "×" & st8

        '回答用文字列生成

        anss = ss1 * ss2

        Select Case anss
            Case Is < -1
                st6 = anss.ToString & st3 & "^"
            Case Is = -1
                st6 = "-" & st3 & "^"
            Case Is = 0
                st6 = ""
            Case Is = 1
                st6 = st3 & "^"
            Case Is > 1
                st6 = anss.ToString & st3 & "^"
        End Select

        ' The middle coefficient is k·(a+b), e.g. 3·(2-5) = -9.
        anss = ss1 * ss4 + ss2 * ss3

        Select Case anss
            Case Is < -1
                st6 += anss.ToString & st3
            Case Is = -1
                st6 += "-" & st3
            Case Is = 0
                st6 += ""
            Case Is = 1
                st6 += "+" & st3
            Case Is > 1
                st6 += "+" & anss.ToString & st3
        End Select

        anss = ss3 * ss4

        Select Case anss
            Case Is < 0
                st6 += anss.ToString
            Case Is = 0
                st6 += ""
            Case Is > 0
                st6 += "+" & anss.ToString
        End Select

        ' For k=3, ss3=2, ss4=-5 the answer is "9x^-9x-10", from (3x+2)(3x-5).
        mkota0 = st6
        stkota1 = mkota0
        stkota2 = ""

    End Sub


#End Region

End Class
