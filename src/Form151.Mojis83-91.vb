' Generates randomized quadratic-equation exercises, one method per exercise type: perfect
' squares, products of two brackets, expanded trinomials, substitution and completing the square,
' all with square-root coefficients. Each method sets mkind0 to 4, calls syoki, sets miti(1) to 4,
' writes the fixed instruction sentence into monst(0) and picks x, y or a as the variable.
' Coefficients are drawn with rnd inside Do loops that redraw until the method's conditions hold.
' The equation then goes into monst0, the answer into mkota0 and the worked steps into stkota0
' through stkota3, with unused steps set to an empty string. The strings use a compact notation: ^
' squares what precedes it (a problem's 6^ becomes 36 in its step), and the same simplified
' radicand is written as &n& in plain terms but as √n inside #…/…# fractions, with Æ and ¶ placed
' as markers.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form






    ''' <summary>
    ''' Builds a single perfect-square equation (v ± &amp;n²c&amp;)^=0 whose one root is the
    ''' opposite-signed n&amp;c&amp;, with c square-free and n drawn from ±1..±10.
    ''' </summary>
    Sub Mojis83()
        ' Same preamble in every method of this class: mkind0 is set before syoki is called,
        ' miti(1) after it, and then the instruction line goes into monst(0).
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos As Integer
        Dim nag As Integer
        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""

        ' Variable letter x, y or a with equal chance; every problem, answer and step string below
        ' is built around it.
        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select


        ' The list holds only square-free values, so &c& never needs further simplification. The
        ' loop redraws until n²·c < 100: n=3, c=7 gives 63 and is kept, while n=4, c=7 gives 112
        ' and is redrawn.
        Do
            Select Case rnd.Next(0, 10)
                Case 0
                    okos = 2
                Case 1
                    okos = 3
                Case 2
                    okos = 5
                Case 3
                    okos = 6
                Case 4
                    okos = 7
                Case 5
                    okos = 10
                Case 6
                    okos = 14
                Case 7
                    okos = 15
                Case 8
                    okos = 21
                Case 9
                    okos = 30
            End Select

            ' n is 1..10 and is negated half the time, so it is never 0.
            nag = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                nag = -1 * nag
            End If

        Loop Until nag * nag * okos < 100

        enkn3 = enkn & "="
        ' The answer is −n&c&, while the problem holds n²·c under a single & pair. A coefficient
        ' of 1 is dropped for n = ±1. Example n=−3, c=2: the problem is "(x-&18&)^=0" and the
        ' answer is "x=3&2&".
        Select Case nag
            Case Is < -1
                enkn3 = enkn3 & (-1 * nag).ToString & "&" & okos.ToString & "&"
                enkn1 = "-&" & (nag * nag * okos).ToString & "&"
            Case -1
                enkn3 = enkn3 & "&" & okos.ToString & "&"
                enkn1 = "-&" & (nag * nag * okos).ToString & "&"
            Case 0
                enkn3 = enkn3 & "0"
                enkn1 = ""
            Case 1
                enkn3 = enkn3 & "-&" & okos.ToString & "&"
                enkn1 = "+&" & (nag * nag * okos).ToString & "&"
            Case Is > 1
                enkn3 = enkn3 & (-1 * nag).ToString & "&" & okos.ToString & "&"
                enkn1 = "+&" & (nag * nag * okos).ToString & "&"
        End Select

        ' The squared bracket reuses enkn1, so the sign inside the bracket is always the opposite
        ' of the answer's sign.
        enkn2 = "(" & enkn & enkn1 & ")^=0"
        monst0 = enkn2
        mkota0 = enkn3

        ' Steps: stkota1 sets the inner expression to zero and stkota2 repeats the answer. stkota0
        ' and stkota3 are overwritten with empty strings, so no text from an earlier exercise
        ' remains in them.
        stkota0 = ""
        stkota1 = enkn & enkn1 & "=0"
        stkota2 = enkn3
        stkota3 = ""


    End Sub


    ''' <summary>
    ''' Builds (&amp;a&amp;v ± &amp;b&amp;)^=0 with distinct square-free a and b. Its root ∓√(b/a)
    ''' is rationalized and reduced to the form k√m/d before it is written as the answer.
    ''' </summary>
    Sub Mojis84()
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer
        Dim okos3 As Integer
        Dim nag As Integer
        Dim k As Integer
        Dim saiko As Integer
        Dim rut As Integer
        Dim owr As Integer

        Dim enkn As String
        Dim enkn0 As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        enkn = ""
        enkn0 = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select


        ' The outer loop redraws everything until the simplified radicand is below 100. For
        ' example, a=7, b=30 share no factor and leave 210 under the root, so they are rejected.
        Do
            Do
                Select Case rnd.Next(0, 10)
                    Case 0
                        okos1 = 2
                    Case 1
                        okos1 = 3
                    Case 2
                        okos1 = 5
                    Case 3
                        okos1 = 6
                    Case 4
                        okos1 = 7
                    Case 5
                        okos1 = 10
                    Case 6
                        okos1 = 14
                    Case 7
                        okos1 = 15
                    Case 8
                        okos1 = 21
                    Case 9
                        okos1 = 30
                End Select

                Select Case rnd.Next(0, 10)
                    Case 0
                        okos2 = 2
                    Case 1
                        okos2 = 3
                    Case 2
                        okos2 = 5
                    Case 3
                        okos2 = 6
                    Case 4
                        okos2 = 7
                    Case 5
                        okos2 = 10
                    Case 6
                        okos2 = 14
                    Case 7
                        okos2 = 15
                    Case 8
                        okos2 = 21
                    Case 9
                        okos2 = 30
                End Select
            Loop Until okos1 <> okos2

            ' enkn1 is the sign inside the bracket and enkn2 the answer's sign, and the two are
            ' always opposite. A plus inside gives a negative root, and a positive root is written
            ' with no sign.
            If rnd.Next(0, 2) < 1 Then
                enkn1 = "-"
                enkn2 = ""
            Else
                enkn1 = "+"
                enkn2 = "-"
            End If

            ' Divides b and a by their gcd. The loop keeps the last rut that divides both, and
            ' because neither value exceeds 30 this is the gcd. VB's / yields a Double, but the
            ' division is exact, so assigning back to Integer loses nothing.
            k = okos2
            saiko = okos1
            owr = 1
            For rut = 1 To 30
                If k Mod rut = 0 And saiko Mod rut = 0 Then
                    owr = rut
                End If
            Next
            k = k / owr
            saiko = saiko / owr

            ' √(b/a) equals √(b·a)/a, so the reduced numerator times the reduced denominator goes
            ' under the root. The largest rut whose square divides that product is pulled out as
            ' okos3, leaving nag square-free.
            k = k * saiko
            owr = 1
            For rut = 1 To 30
                If k Mod (rut * rut) = 0 Then
                    owr = rut
                End If
            Next
            nag = k / owr / owr
            okos3 = owr

            ' Cancels the extracted coefficient against the denominator. Example a=6, b=10: gcd 2
            ' gives 5/3, and 15 has no square factor, so the answer is "#√15/3#". Example a=2,
            ' b=6: 3/1 gives "&3&".
            k = okos3
            saiko = saiko
            owr = 1
            For rut = 1 To 30
                If k Mod rut = 0 And saiko Mod rut = 0 Then
                    owr = rut
                End If
            Next
            k = k / owr
            saiko = saiko / owr

        Loop Until nag < 100

        ' Problem string. The answer below uses the plain &-wrapped form when the denominator
        ' reduced to 1 and a #…/…# fraction otherwise, and it omits a coefficient of 1 in both
        ' forms.
        enkn3 = "(&" & okos1.ToString & "&" & enkn & enkn1 & "&" & okos2.ToString & "&)^=0"
        enkn4 = enkn & "="
        If saiko = 1 Then
            If k = 1 Then
                enkn4 = enkn4 & enkn2 & "&" & nag.ToString & "&"
            Else
                enkn4 = enkn4 & enkn2 & k.ToString & "&" & nag.ToString & "&"
            End If
        Else
            If k = 1 Then
                enkn4 = enkn4 & enkn2 & "#√" & nag.ToString & "/" & saiko.ToString & "#"
            Else
                enkn4 = enkn4 & enkn2 & "#" & k.ToString & "√" & nag.ToString & "/" & saiko.ToString & "#"
            End If
        End If
        monst0 = enkn3
        mkota0 = enkn4

        stkota0 = ""

        ' Steps: stkota1 sets the bracket to zero. stkota2 gives the root as the reduced fraction
        ' b/a after the ¶ marker, or simply &b& when a divides out to 1.
        stkota1 = "&" & okos1.ToString & "&" & enkn & enkn1 & "&" & okos2.ToString & "&=0"
        owr = 1
        For rut = 1 To 30
            If okos1 Mod rut = 0 And okos2 Mod rut = 0 Then
                owr = rut
            End If
        Next
        okos1 = okos1 / owr
        okos2 = okos2 / owr
        stkota2 = enkn & "=" & enkn2 & "¶#" & okos2.ToString & "/" & okos1.ToString & "#"
        If okos1 = 1 Then
            stkota2 = enkn & "=" & enkn2 & "&" & okos2.ToString & "&"
        End If

        ' The rationalized answer is repeated as a third step only when it differs from stkota2.
        ' With a=2, b=6 both read "x=-&3&" or "x=&3&", so stkota3 stays empty.
        If stkota2 = enkn4 Then
            stkota3 = ""
        Else
            stkota3 = enkn4
        End If

    End Sub

    ''' <summary>
    ''' Builds (v ± &amp;a&amp;)(v ± &amp;b&amp;)=0 with distinct square-free a and b and an
    ''' independently chosen sign for each bracket; the roots are the negated bracket constants.
    ''' </summary>
    Sub Mojis85()
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn7 As String
        Dim enkn8 As String
        Dim enkn9 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn7 = ""
        enkn8 = ""
        enkn9 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select

        ' Both values come from the same square-free list and are redrawn until they differ.
        Do
            Select Case rnd.Next(0, 10)
                Case 0
                    okos1 = 2
                Case 1
                    okos1 = 3
                Case 2
                    okos1 = 5
                Case 3
                    okos1 = 6
                Case 4
                    okos1 = 7
                Case 5
                    okos1 = 10
                Case 6
                    okos1 = 14
                Case 7
                    okos1 = 15
                Case 8
                    okos1 = 21
                Case 9
                    okos1 = 30
            End Select

            Select Case rnd.Next(0, 10)
                Case 0
                    okos2 = 2
                Case 1
                    okos2 = 3
                Case 2
                    okos2 = 5
                Case 3
                    okos2 = 6
                Case 4
                    okos2 = 7
                Case 5
                    okos2 = 10
                Case 6
                    okos2 = 14
                Case 7
                    okos2 = 15
                Case 8
                    okos2 = 21
                Case 9
                    okos2 = 30
            End Select
        Loop Until okos1 <> okos2

        ' Each bracket gets its own sign pair. The bracket sign and the answer sign are opposite,
        ' and a positive answer carries no sign.
        If rnd.Next(0, 2) < 1 Then
            enkn2 = "+"
            enkn3 = "-"
        Else
            enkn2 = "-"
            enkn3 = ""
        End If

        If rnd.Next(0, 2) < 1 Then
            enkn8 = "+"
            enkn9 = "-"
        Else
            enkn8 = "-"
            enkn9 = ""
        End If

        ' Example a=3, b=7 with signs + and −: the problem is "(x+&3&)(x-&7&)=0" and the answer is
        ' "x=-&3&, x=&7&".
        enkn7 = "(" & enkn & enkn2 & "&" & okos1.ToString & "&)(" & enkn & enkn8 & "&" & okos2.ToString & "&)=0"

        enkn1 = enkn & "=" & enkn3 & "&" & okos1.ToString & "&, " & enkn & "=" & enkn9 & "&" & okos2.ToString & "&"
        monst0 = enkn7
        mkota0 = enkn1

        stkota0 = ""

        ' The step splits the equation into two linear equations joined by a full-width comma,
        ' whereas the answer uses an ASCII comma and a space.
        stkota1 = enkn & enkn2 & "&" & okos1.ToString & "&=0，" & enkn & enkn8 & "&" & okos2.ToString & "&=0"
        stkota2 = enkn1
        stkota3 = ""

    End Sub


    ''' <summary>
    ''' Builds the expanded form of a two-bracket product: v^ ± &amp;a&amp;v ± &amp;b&amp;v ±
    ''' c&amp;k&amp; = 0, where c&amp;k&amp; is √(ab) with its square factor pulled out. The roots
    ''' are the negated bracket constants, and the factored form is given as a step.
    ''' </summary>
    Sub Mojis86()
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer
        Dim okos3 As Integer
        Dim nag As Integer
        Dim k As Integer
        Dim saiko As Integer
        Dim rut As Integer

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        Dim enkn5 As String
        Dim enkn6 As String
        Dim enkn7 As String
        Dim enkn8 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""
        enkn5 = ""
        enkn6 = ""
        enkn7 = ""
        enkn8 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select


        ' The outer loop rejects any draw whose product ab has no square factor, so the constant
        ' term always carries a written coefficient greater than 1. The sign choices are redrawn
        ' along with the values on every pass.
        Do
            Do
                Select Case rnd.Next(0, 10)
                    Case 0
                        okos1 = 2
                    Case 1
                        okos1 = 3
                    Case 2
                        okos1 = 5
                    Case 3
                        okos1 = 6
                    Case 4
                        okos1 = 7
                    Case 5
                        okos1 = 10
                    Case 6
                        okos1 = 14
                    Case 7
                        okos1 = 15
                    Case 8
                        okos1 = 21
                    Case 9
                        okos1 = 30
                End Select

                Select Case rnd.Next(0, 10)
                    Case 0
                        okos2 = 2
                    Case 1
                        okos2 = 3
                    Case 2
                        okos2 = 5
                    Case 3
                        okos2 = 6
                    Case 4
                        okos2 = 7
                    Case 5
                        okos2 = 10
                    Case 6
                        okos2 = 14
                    Case 7
                        okos2 = 15
                    Case 8
                        okos2 = 21
                    Case 9
                        okos2 = 30
                End Select
            Loop Until okos1 <> okos2

            ' Here okos3 and nag hold only the ±1 sign of each bracket. okos3 is overwritten by
            ' the square factor below, and nag is not read again after the sign product.
            If rnd.Next(0, 2) < 1 Then
                enkn1 = "+"
                enkn2 = "-"
                okos3 = 1
            Else
                enkn1 = "-"
                enkn2 = ""
                okos3 = -1
            End If

            If rnd.Next(0, 2) < 1 Then
                enkn4 = "+"
                enkn5 = "-"
                nag = 1
            Else
                enkn4 = "-"
                enkn5 = ""
                nag = -1
            End If

            ' The constant term's sign is the product of the two bracket signs.
            If okos3 * nag < 0 Then
                enkn6 = "-"
            Else
                enkn6 = "+"
            End If

            ' Finds the largest rut ≤ 30 whose square divides ab. Because the values are distinct,
            ' ab is at most 30·21 = 630, so 30 covers every possible factor. Example a=2, b=6 with
            ' plus signs: 12 gives saiko 2 and k 3, and the problem is "x^+&2&x+&6&x+2&3&=0".
            k = okos1 * okos2
            saiko = 1
            For rut = 1 To 30
                If k Mod (rut * rut) = 0 Then
                    saiko = rut
                End If
            Next
            k = k / saiko / saiko
            okos3 = saiko

        Loop Until okos3 <> 1

        If okos3 = 1 Then
            enkn7 = enkn & "^" & enkn1 & "&" & okos1.ToString & "&" & enkn & enkn4 & "&" & okos2.ToString & "&" & enkn & enkn6 & "&" & k.ToString & "&=0"
        Else
            enkn7 = enkn & "^" & enkn1 & "&" & okos1.ToString & "&" & enkn & enkn4 & "&" & okos2.ToString & "&" & enkn & enkn6 & okos3.ToString & "&" & k.ToString & "&=0"
        End If
        ' The answer negates each bracket constant. The steps give the factored form and then the
        ' answer, and stkota0 and stkota3 are cleared.
        enkn8 = enkn & "=" & enkn2 & "&" & okos1.ToString & "&, " & enkn & "=" & enkn5 & "&" & okos2.ToString & "&"
        monst0 = enkn7
        mkota0 = enkn8

        stkota0 = ""

        stkota1 = "(" & enkn & enkn1 & "&" & okos1.ToString & "&)(" & enkn & enkn4 & "&" & okos2.ToString & "&)=0"
        stkota2 = enkn8
        stkota3 = ""
    End Sub

    ''' <summary>
    ''' Builds (&amp;a&amp;v ± &amp;b&amp;)(&amp;c&amp;v ± &amp;d&amp;)=0 from four square-free
    ''' values. Each root is rationalized and reduced the same way as the single-bracket case, and
    ''' the two roots are joined into one answer string.
    ''' </summary>
    Sub Mojis87()
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer
        Dim okos3 As Integer
        Dim okos4 As Integer
        Dim okos5 As Integer
        Dim okos6 As Integer
        Dim nag As Integer
        Dim k As Integer
        Dim saiko As Integer
        Dim rut As Integer

        Dim mojs As Boolean
        mojs = False

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        Dim enkn5 As String
        Dim enkn6 As String
        Dim enkn7 As String
        Dim enkn8 As String
        Dim enkn9 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""
        enkn5 = ""
        enkn6 = ""
        enkn7 = ""
        enkn8 = ""
        enkn9 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select

        ' mojs is reset on each pass. The loop redraws until a≠b, c≠d and the two brackets do not
        ' share the same pair of coefficients.
        Do
            mojs = False
            Select Case rnd.Next(0, 10)
                Case 0
                    okos1 = 2
                Case 1
                    okos1 = 3
                Case 2
                    okos1 = 5
                Case 3
                    okos1 = 6
                Case 4
                    okos1 = 7
                Case 5
                    okos1 = 10
                Case 6
                    okos1 = 14
                Case 7
                    okos1 = 15
                Case 8
                    okos1 = 21
                Case 9
                    okos1 = 30
            End Select

            Select Case rnd.Next(0, 10)
                Case 0
                    okos2 = 2
                Case 1
                    okos2 = 3
                Case 2
                    okos2 = 5
                Case 3
                    okos2 = 6
                Case 4
                    okos2 = 7
                Case 5
                    okos2 = 10
                Case 6
                    okos2 = 14
                Case 7
                    okos2 = 15
                Case 8
                    okos2 = 21
                Case 9
                    okos2 = 30
            End Select

            Select Case rnd.Next(0, 10)
                Case 0
                    okos3 = 2
                Case 1
                    okos3 = 3
                Case 2
                    okos3 = 5
                Case 3
                    okos3 = 6
                Case 4
                    okos3 = 7
                Case 5
                    okos3 = 10
                Case 6
                    okos3 = 14
                Case 7
                    okos3 = 15
                Case 8
                    okos3 = 21
                Case 9
                    okos3 = 30
            End Select

            Select Case rnd.Next(0, 10)
                Case 0
                    okos4 = 2
                Case 1
                    okos4 = 3
                Case 2
                    okos4 = 5
                Case 3
                    okos4 = 6
                Case 4
                    okos4 = 7
                Case 5
                    okos4 = 10
                Case 6
                    okos4 = 14
                Case 7
                    okos4 = 15
                Case 8
                    okos4 = 21
                Case 9
                    okos4 = 30
            End Select

            If okos1 = okos3 And okos2 = okos4 Then
                mojs = True
            End If
        Loop Until okos1 <> okos2 And okos3 <> okos4 And Not mojs

        ' &-wrapped forms of the four coefficients, used only by the problem string.
        enkn3 = "&" & okos1.ToString & "&"
        enkn4 = "&" & okos2.ToString & "&"
        enkn5 = "&" & okos3.ToString & "&"
        enkn6 = "&" & okos4.ToString & "&"
        If rnd.Next(0, 2) < 1 Then
            enkn1 = "+"
            enkn2 = "-"
        Else
            enkn1 = "-"
            enkn2 = ""
        End If

        If rnd.Next(0, 2) < 1 Then
            enkn7 = "+"
            enkn8 = "-"
        Else
            enkn7 = "-"
            enkn8 = ""
        End If

        ' The problem must be assembled here. enkn6 is reused for the answer from the next block
        ' on, which overwrites the &d& text it held.
        enkn9 = "(" & enkn3 & enkn & enkn1 & enkn4 & ")(" & enkn5 & enkn & enkn7 & enkn6 & ")=0"

        ' First root √(b/a) = √(ab)/a: the square factor saiko is pulled out of ab and then
        ' cancelled against a by their gcd. Example a=6, b=10: 60 = 4·15 gives 2√15/6, which
        ' becomes "#√15/3#".
        k = okos1 * okos2
        saiko = 1
        For rut = 1 To 30
            If k Mod (rut * rut) = 0 Then
                saiko = rut
            End If
        Next
        nag = k / saiko / saiko
        okos5 = saiko

        k = okos5
        okos6 = okos1
        saiko = 1
        For rut = 1 To 30
            If k Mod rut = 0 And okos6 Mod rut = 0 Then
                saiko = rut
            End If
        Next
        k = k / saiko
        okos6 = okos6 / saiko


        ' The root's shape depends on whether the denominator reduced to 1 and whether the
        ' coefficient is 1. The first root ends with ", " so that the second can be appended.
        If okos6 = 1 Then
            If nag = 1 Then
                enkn6 = enkn & "=" & enkn2 & k.ToString & ", "
            Else
                If k = 1 Then
                    enkn6 = enkn & "=" & enkn2 & "&" & nag & "&, "
                Else
                    enkn6 = enkn & "=" & enkn2 & k.ToString & "&" & nag & "&, "
                End If

            End If
        Else
            If nag = 1 Then
                enkn6 = enkn & "=" & enkn2 & "#" & k.ToString & "/" & okos6.ToString & "#, "
            Else
                If k = 1 Then
                    enkn6 = enkn & "=" & enkn2 & "#√" & nag.ToString & "/" & okos6.ToString & "#, "
                Else
                    enkn6 = enkn & "=" & enkn2 & "#" & k.ToString & "√" & nag.ToString & "/" & okos6.ToString & "#, "
                End If

            End If
        End If

        ' The second root repeats the same reduction with c and d, uses enkn8 as its sign and is
        ' appended to enkn6.
        k = okos3 * okos4
        saiko = 1
        For rut = 1 To 30
            If k Mod (rut * rut) = 0 Then
                saiko = rut
            End If
        Next
        nag = k / saiko / saiko
        okos5 = saiko

        k = okos5
        okos6 = okos3
        saiko = 1
        For rut = 1 To 100
            If k Mod rut = 0 And okos6 Mod rut = 0 Then
                saiko = rut
            End If
        Next
        k = k / saiko
        okos6 = okos6 / saiko

        saiko = 1
        For rut = 1 To 100
            If k Mod rut = 0 And okos6 Mod rut = 0 Then
                saiko = rut
            End If
        Next
        k = k / saiko
        okos6 = okos6 / saiko

        If okos6 = 1 Then
            If nag = 1 Then
                enkn6 = enkn6 & enkn & "=" & enkn8 & k.ToString
            Else
                If k = 1 Then
                    enkn6 = enkn6 & enkn & "=" & enkn8 & "&" & nag & "&"
                Else
                    enkn6 = enkn6 & enkn & "=" & enkn8 & k.ToString & "&" & nag & "&"
                End If
            End If
        Else
            If nag = 1 Then
                enkn6 = enkn6 & enkn & "=" & enkn8 & "#" & k.ToString & "/" & okos6.ToString & "#"
            Else
                If k = 1 Then
                    enkn6 = enkn6 & enkn & "=" & enkn8 & "#√" & nag.ToString & "/" & okos6.ToString & "#"
                Else
                    enkn6 = enkn6 & enkn & "=" & enkn8 & "#" & k.ToString & "√" & nag.ToString & "/" & okos6.ToString & "#"
                End If
            End If
        End If

        monst0 = enkn9
        mkota0 = enkn6

        stkota0 = ""

        ' This step gives each root as the plain reduced fraction b/a (and d/c) before
        ' rationalizing: a=6, b=10 gives "¶#5/3#". A denominator of 1 drops the fraction markers,
        ' and the two roots are joined by a full-width comma.
        k = okos2
        okos6 = okos1
        saiko = 1
        For rut = 1 To 30
            If k Mod rut = 0 And okos6 Mod rut = 0 Then
                saiko = rut
            End If
        Next
        k = k / saiko
        okos6 = okos6 / saiko

        If okos6 = 1 Then
            stkota1 = enkn & "=" & enkn2 & "&" & k.ToString & "&，"
        Else
            stkota1 = enkn & "=" & enkn2 & "¶#" & k.ToString & "/" & okos6.ToString & "#，"
        End If

        k = okos4
        okos6 = okos3
        saiko = 1
        For rut = 1 To 30
            If k Mod rut = 0 And okos6 Mod rut = 0 Then
                saiko = rut
            End If
        Next
        k = k / saiko
        okos6 = okos6 / saiko

        If okos6 = 1 Then
            stkota1 = stkota1 & enkn & "=" & enkn8 & "&" & k.ToString & "&"
        Else
            stkota1 = stkota1 & enkn & "=" & enkn8 & "¶#" & k.ToString & "/" & okos6.ToString & "#"
        End If

        stkota2 = enkn6
        stkota3 = ""
    End Sub

    ''' <summary>
    ''' Substitution exercise with u = v ∓ &amp;N&amp;. The equation u^ + (p+q)u + pq = 0 factors
    ''' into (u+p)(u+q) = 0, so the roots are −p and −q, each shifted by ±owr&amp;nag&amp;.
    ''' </summary>
    Sub Mojis88()
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer
        Dim okos3 As Integer
        Dim nag As Integer
        Dim owr As Integer
        Dim rut As Integer

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        Dim enkn5 As String
        Dim enkn6 As String
        Dim enkn7 As String
        Dim enkn9 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""
        enkn5 = ""
        enkn6 = ""
        enkn7 = ""
        enkn9 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select

        ' N is drawn from 2..49 and split as owr²·nag, where owr is the largest rut ≤ 10 whose
        ' square divides N. Perfect squares, which give nag = 1, are redrawn. Example N=48: 16
        ' divides it, so owr is 4 and nag is 3.
        Do
            okos1 = rnd.Next(2, 50)
            owr = 1
            For rut = 1 To 10
                If okos1 Mod (rut * rut) = 0 Then
                    owr = rut
                End If
            Next
            nag = okos1 / owr / owr
            okos2 = owr
        Loop Until nag <> 1


        ' enkn4 is the sign inside the bracket and enkn5 the opposite sign used in front of the
        ' radical in each root.
        If rnd.Next(0, 2) < 1 Then
            enkn4 = "-"
            enkn5 = "+"
        Else
            enkn4 = "+"
            enkn5 = "-"
        End If


        enkn1 = "&" & okos1.ToString & "&"
        ' p and q are each 1..10 with a random sign and are never 0, so pq is never 0 and its sign
        ' needs only the two branches below.
        okos2 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            okos2 = -1 * okos2
        End If
        okos3 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            okos3 = -1 * okos3
        End If

        ' Builds the coefficient of the bracket term: a sum of 0 drops the term and ±1 drops the
        ' digit. Example p=2, q=−5 gives "-3(x-&12&)".
        Select Case okos2 + okos3
            Case Is < -1
                enkn2 = (okos2 + okos3).ToString & "(" & enkn & enkn4 & enkn1 & ")"
            Case -1
                enkn2 = "-(" & enkn & enkn4 & enkn1 & ")"
            Case 0
                enkn2 = ""
            Case 1
                enkn2 = "+(" & enkn & enkn4 & enkn1 & ")"
            Case Is > 1
                enkn2 = "+" & (okos2 + okos3).ToString & "(" & enkn & enkn4 & enkn1 & ")"
        End Select

        If okos2 * okos3 < 0 Then
            enkn3 = (okos2 * okos3).ToString
        Else
            enkn3 = "+" & (okos2 * okos3).ToString
        End If

        enkn6 = "(" & enkn & enkn4 & enkn1 & ")^" & enkn2 & enkn3 & "=0"

        ' A coefficient owr of 1 is left out of the radical term.
        If owr = 1 Then
            enkn7 = "&" & nag.ToString & "&"
        Else
            enkn7 = owr.ToString & "&" & nag.ToString & "&"
        End If

        ' Equal p and q give one repeated root, so only one answer is listed.
        If okos2 = okos3 Then
            enkn9 = enkn & "=" & (-1 * okos2).ToString & enkn5 & enkn7
        Else
            enkn9 = enkn & "=" & (-1 * okos2).ToString & enkn5 & enkn7 & ", " & enkn & "=" & (-1 * okos3).ToString & enkn5 & enkn7
        End If

        monst0 = enkn6
        mkota0 = enkn9

        ' The step form {(u)+p}{(u)+q}=0 writes each constant with an explicit sign. Example N=12,
        ' p=2, q=−5 with a minus inside: the problem is "(x-&12&)^-3(x-&12&)-10=0" and the answer
        ' is "x=-2+2&3&, x=5+2&3&".
        If okos2 < 0 Then
            enkn2 = okos2.ToString
        Else
            enkn2 = "+" & okos2.ToString
        End If
        If okos3 < 0 Then
            enkn3 = okos3.ToString
        Else
            enkn3 = "+" & okos3.ToString
        End If
        stkota0 = "{(" & enkn & enkn4 & enkn1 & ")" & enkn2 & "}{(" & enkn & enkn4 & enkn1 & ")" & enkn3 & "}=0"
        stkota1 = enkn9
        stkota2 = ""
        stkota3 = ""
    End Sub


    ''' <summary>
    ''' Completing-the-square exercise. v^ ± 2&amp;a&amp;v + (a−b) = 0 is rewritten as (v ±
    ''' &amp;a&amp;)^ − a + (a−b) = 0, which gives v ± &amp;a&amp; = Æ&amp;b&amp;.
    ''' </summary>
    Sub Mojis89()
        mkind0 = 4
        syoki()
        miti(1) = 4


        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        Dim enkn5 As String
        Dim enkn6 As String
        Dim enkn7 As String
        Dim enkn8 As String
        Dim enkn9 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""
        enkn5 = ""
        enkn6 = ""
        enkn7 = ""
        enkn8 = ""
        enkn9 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select

        ' This list starts at 1 and has no 21 or 30. Requiring a≠b keeps the constant a−b nonzero.
        Do
            Select Case rnd.Next(0, 9)
                Case 0
                    okos1 = 1
                Case 1
                    okos1 = 2
                Case 2
                    okos1 = 3
                Case 3
                    okos1 = 5
                Case 4
                    okos1 = 6
                Case 5
                    okos1 = 7
                Case 6
                    okos1 = 10
                Case 7
                    okos1 = 14
                Case 8
                    okos1 = 15
            End Select

            Select Case rnd.Next(0, 9)
                Case 0
                    okos2 = 1
                Case 1
                    okos2 = 2
                Case 2
                    okos2 = 3
                Case 3
                    okos2 = 5
                Case 4
                    okos2 = 6
                Case 5
                    okos2 = 7
                Case 6
                    okos2 = 10
                Case 7
                    okos2 = 14
                Case 8
                    okos2 = 15
            End Select

        Loop Until okos1 <> okos2

        If rnd.Next(0, 2) < 1 Then
            enkn7 = "+"
            enkn8 = "-"
        Else
            enkn7 = "-"
            enkn8 = ""
        End If

        ' With a=1 the & markers are dropped: the v coefficient becomes "2" and the bracket term
        ' "1". The Integer 1 is converted to the string "1" on assignment.
        If okos1 = 1 Then
            enkn2 = 1
            enkn4 = "2"
            enkn9 = 1
        Else
            enkn2 = "&" & okos1.ToString & "&"
            enkn4 = "2&" & okos1.ToString & "&"
            enkn9 = enkn2
        End If

        ' A negative constant shows its own minus sign; otherwise a "+" is prefixed.
        If okos1 - okos2 < 0 Then
            enkn6 = (okos1 - okos2).ToString
        Else
            enkn6 = "+" & (okos1 - okos2).ToString
        End If

        enkn3 = enkn & "^" & enkn7 & enkn4 & enkn & enkn6 & "=0"

        If okos2 = 1 Then
            enkn5 = "1"
        Else
            enkn5 = "&" & okos2.ToString & "&"
        End If

        enkn1 = enkn & "=" & enkn8 & enkn2 & "Æ" & enkn5
        monst0 = enkn3
        mkota0 = enkn1

        ' Example a=3, b=7 with a plus sign: the problem is "x^+2&3&x-4=0", stkota0 is
        ' "(x+&3&)^-3-4=0", stkota1 is "x+&3&=Æ&7&" and the answer is "x=-&3&Æ&7&".
        stkota0 = "(" & enkn & enkn7 & enkn9 & ")^-" & okos1.ToString & enkn6 & "=0"
        stkota1 = enkn & enkn7 & enkn9 & "=Æ" & enkn5
        stkota2 = enkn1
        stkota3 = ""

    End Sub

    ''' <summary>
    ''' Substitution exercise with t = v + &amp;a&amp;. The problem (t+&amp;b&amp;)^ −
    ''' 3&amp;b&amp;(t − j&amp;b&amp;) − m·b = 0 reduces to t(t − &amp;b&amp;) = 0, so the roots are
    ''' −&amp;a&amp; and &amp;b&amp; − &amp;a&amp;.
    ''' </summary>
    Sub Mojis90()
        mkind0 = 4
        syoki()
        miti(1) = 4


        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        Dim enkn5 As String
        Dim enkn6 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""
        enkn5 = ""
        enkn6 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                enkn = "x"
            Case 1
                enkn = "y"
            Case 2
                enkn = "a"
        End Select


        ' a and b come from {1, 2, 3, 5, 6, 7} and are redrawn until they differ.
        Do
            Select Case rnd.Next(0, 6)
                Case 0
                    okos1 = 1
                Case 1
                    okos1 = 2
                Case 2
                    okos1 = 3
                Case 3
                    okos1 = 5
                Case 4
                    okos1 = 6
                Case 5
                    okos1 = 7
            End Select

            Select Case rnd.Next(0, 6)
                Case 0
                    okos2 = 1
                Case 1
                    okos2 = 2
                Case 2
                    okos2 = 3
                Case 3
                    okos2 = 5
                Case 4
                    okos2 = 6
                Case 5
                    okos2 = 7
            End Select
        Loop Until okos1 <> okos2


        ' A value of 1 is written without & markers. enkn3 is the middle coefficient, 3&b&.
        If okos1 = 1 Then
            enkn1 = "1"
        Else
            enkn1 = "&" & okos1.ToString & "&"
        End If

        If okos2 = 1 Then
            enkn2 = "1"
            enkn3 = "3"
        Else
            enkn2 = "&" & okos2.ToString & "&"
            enkn3 = "3&" & okos2.ToString & "&"
        End If

        ' The three cases differ only in the multiple j of &b& inside the second bracket (1, 2 or
        ' 3) and in m (4, 7 or 10). In each case m = 3j + 1, so in stkota0 the constants b,
        ' (m−1)·b and −m·b sum to 0. stkota0 is set inside each case.
        Select Case rnd.Next(0, 3)
            Case 0
                If okos2 = 1 Then
                    enkn4 = "1"
                Else
                    enkn4 = "&" & okos2.ToString & "&"
                End If
                ' Example a=2, b=3 in the first case: the problem is
                ' "(x+&2&+&3&)^-3&3&(x+&2&-&3&)-12=0" and stkota0 ends with
                ' "+3-3&3&(x+&2&)+9-12=0", where 3+9−12 = 0.
                enkn5 = "(" & enkn & "+" & enkn1 & "+" & enkn2 & ")^-" & enkn3 & "(" & enkn & "+" & enkn1 & "-" & enkn4 & ")-" & (4 * okos2).ToString & "=0"
                If okos2 = 1 Then
                    stkota0 = "(" & enkn & "+" & enkn1 & ")^+2(" & enkn & "+" & enkn1 & ")+" & okos2.ToString & "-" & enkn3 & "(" & enkn & "+" & enkn1 & ")+" & (4 * okos2 - okos2).ToString & "-" & (4 * okos2).ToString & "=0"
                Else
                    stkota0 = "(" & enkn & "+" & enkn1 & ")^+2" & enkn2 & "(" & enkn & "+" & enkn1 & ")+" & okos2.ToString & "-" & enkn3 & "(" & enkn & "+" & enkn1 & ")+" & (4 * okos2 - okos2).ToString & "-" & (4 * okos2).ToString & "=0"
                End If
            Case 1
                If okos2 = 1 Then
                    enkn4 = "2"
                Else
                    enkn4 = "2&" & okos2.ToString & "&"
                End If
                enkn5 = "(" & enkn & "+" & enkn1 & "+" & enkn2 & ")^-" & enkn3 & "(" & enkn & "+" & enkn1 & "-" & enkn4 & ")-" & (7 * okos2).ToString & "=0"
                If okos2 = 1 Then
                    stkota0 = "(" & enkn & "+" & enkn1 & ")^+2(" & enkn & "+" & enkn1 & ")+" & okos2.ToString & "-" & enkn3 & "(" & enkn & "+" & enkn1 & ")+" & (7 * okos2 - okos2).ToString & "-" & (7 * okos2).ToString & "=0"
                Else
                    stkota0 = "(" & enkn & "+" & enkn1 & ")^+2" & enkn2 & "(" & enkn & "+" & enkn1 & ")+" & okos2.ToString & "-" & enkn3 & "(" & enkn & "+" & enkn1 & ")+" & (7 * okos2 - okos2).ToString & "-" & (7 * okos2).ToString & "=0"
                End If
            Case 2
                If okos2 = 1 Then
                    enkn4 = "3"
                Else
                    enkn4 = "3&" & okos2.ToString & "&"
                End If
                enkn5 = "(" & enkn & "+" & enkn1 & "+" & enkn2 & ")^-" & enkn3 & "(" & enkn & "+" & enkn1 & "-" & enkn4 & ")-" & (10 * okos2).ToString & "=0"
                If okos2 = 1 Then
                    stkota0 = "(" & enkn & "+" & enkn1 & ")^+2(" & enkn & "+" & enkn1 & ")+" & okos2.ToString & "-" & enkn3 & "(" & enkn & "+" & enkn1 & ")+" & (10 * okos2 - okos2).ToString & "-" & (10 * okos2).ToString & "=0"
                Else
                    stkota0 = "(" & enkn & "+" & enkn1 & ")^+2" & enkn2 & "(" & enkn & "+" & enkn1 & ")+" & okos2.ToString & "-" & enkn3 & "(" & enkn & "+" & enkn1 & ")+" & (10 * okos2 - okos2).ToString & "-" & (10 * okos2).ToString & "=0"
                End If
        End Select

        ' The answer lists the root from t = 0 first and the root from t = &b& second.
        enkn6 = enkn & "=-" & enkn1 & ", " & enkn & "=" & enkn2 & "-" & enkn1

        monst0 = enkn5
        mkota0 = enkn6

        ' This step is the factored form t(t − &b&) = 0, written out with the bracket expanded as
        ' v + &a&.
        stkota1 = "(" & enkn & "+" & enkn1 & ")(" & enkn & "+" & enkn1 & "-" & enkn2 & ")=0"
        stkota2 = enkn6
        stkota3 = ""


    End Sub


    ''' <summary>
    ''' Exercise v^ = p^ + q^, or v^ − p^ = q^, with p and q drawn from 1..20. The answer is
    ''' Æ√(p²+q²) with its largest square factor pulled out.
    ''' </summary>
    Sub Mojis91()
        mkind0 = 4
        syoki()
        miti(1) = 4

        monst(0) = "次の2次方程式を解きなさい。"

        Dim okos1 As Integer
        Dim okos2 As Integer
        Dim okos3 As Integer
        Dim nag As Integer
        Dim owr As Integer
        Dim rut As Integer

        Dim enkn As String
        Dim enkn1 As String
        Dim enkn2 As String
        Dim enkn3 As String
        Dim enkn4 As String
        enkn = ""
        enkn1 = ""
        enkn2 = ""
        enkn3 = ""
        enkn4 = ""

        ' In this method the variable letter is kept in enkn4 rather than enkn.
        Select Case rnd.Next(0, 3)
            Case 0
                enkn4 = "x"
            Case 1
                enkn4 = "y"
            Case 2
                enkn4 = "a"
        End Select

        okos2 = rnd.Next(1, 21)
        okos1 = rnd.Next(1, 21)
        ' Half the time the problem is given as a difference, and stkota0 shows it moved into the
        ' sum form. Otherwise stkota0 is empty.
        If rnd.Next(0, 2) < 1 Then
            enkn2 = enkn4 & "^-" & okos2.ToString & "^=" & okos1.ToString & "^"
            stkota0 = enkn4 & "^=" & okos2.ToString & "^+" & okos1.ToString & "^"
        Else
            enkn2 = enkn4 & "^=" & okos2.ToString & "^+" & okos1.ToString & "^"
            stkota0 = ""
        End If

        ' p²+q² is at most 800, so a search up to 400 certainly finds its largest square factor.
        ' Example p=6, q=2: 40 gives owr 2 and nag 10, so the answer is "x=Æ2&10&". Example p=3,
        ' q=4: 25 gives nag 1, so the answer is "x=Æ5".
        okos3 = okos2 * okos2 + okos1 * okos1
        nag = 1
        For rut = 1 To 400
            If okos3 Mod (rut * rut) = 0 Then
                nag = rut
            End If
        Next
        owr = nag
        nag = okos3 / nag / nag

        If nag = 1 Then
            enkn3 = enkn4 & "=Æ" & owr.ToString
        Else
            If owr = 1 Then
                enkn3 = enkn4 & "=Æ&" & nag.ToString & "&"
            Else
                enkn3 = enkn4 & "=Æ" & owr.ToString & "&" & nag.ToString & "&"
            End If
        End If

        monst0 = enkn2
        mkota0 = enkn3

        ' The steps write both squares as numbers, then their sum okos3, and then the answer.
        stkota1 = enkn4 & "^=" & (okos2 * okos2).ToString & "+" & (okos1 * okos1).ToString
        stkota2 = enkn4 & "^=" & okos3.ToString
        stkota3 = enkn3

    End Sub

End Class
