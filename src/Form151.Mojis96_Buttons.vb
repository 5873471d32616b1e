' Generates one random exercise: a downward parabola y = (b/a)x^2 and a line that meets it at one
' positive and one negative x, where the two meeting points are to be found. SikiAtai routes a
' problem number to its generator, and every generator reports through the fields it sets (monst0,
' mkota0, stkota0 to stkota3, miti). Button1_Click runs every generator in order, copies those
' fields into the public arrays, and opens Form152 and then Form154. The other handlers save six
' text boxes as one backslash-separated Shift_JIS file under .\data\3Kmon\ and load it back. They
' also refill the file-name combo boxes from that folder, or from .\data\3KRmon\, whenever the
' mouse moves over them.
Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-problem results written by Button1_Click, indexed from 1 like the problem numbers. Each
    ''' array has slots 0 to 100, which is enough for the 96 entries of the larger batch. moniti
    ''' holds the miti(1) value each generator leaves behind.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' mondai receives monst0, the two equations shown to the student. monkotas receives mkota0,
    ''' the answer text.
    ''' </summary>
    Public monkotas(100), mondai(100) As String
    ''' <summary>
    ''' Receive stkota0, stkota1 and stkota2, the first three intermediate solution steps. stkota3
    ''' is not stored.
    ''' </summary>
    Public monstkota0(100), monstkota1(100), monstkota2(100) As String

    ''' <summary>
    ''' Builds the problem by picking b/a and two roots p &gt; 0 and q &lt; 0, then deriving the
    ''' line through (p, kp^2) and (q, kq^2) with k = b/a. It retries until the line's coefficients
    ''' are small, and then writes the question, the answer and three solution steps.
    ''' </summary>
    Public Sub Mojis96()
        mkind0 = 5
        syoki()
        ' miti(1) is the value Button1_Click copies into moniti. monst(0) holds the instruction
        ' sentence for the exercise.
        miti(1) = 5
        monst(0) = "次の方程式を解きなさい。"
        Dim a, b As Integer 'y=(b/a)x^2
        ' The first root is p = bunsu/seisu and the second is q = -bunsu3/seisu3. seisu2/bunsu2 is
        ' a scratch numerator/denominator pair that is reused for every fraction below.
        Dim seisu, bunsu, seisu2, bunsu2, seisu3, bunsu3 As Integer
        Dim hen1, hen2 As Integer
        ' heisiki1 holds the common divisor found by each kai loop. kai runs from 1 to 10, so a
        ' single pass never divides by more than 10.
        Dim heisiki1, kai As Integer
        Dim sikidasi, nyx As String
        Dim taikaku, atai, befors, ato1, ato2, ato3, yx1, yx1a, yx2, yx2a As String


        ' Retries until the intercept's reduced denominator is below 21 and its numerator is below
        ' 50 in size, and the slope's numerator is below 21 and its denominator below 50 in size.
        ' Only the last random draw is kept.
        Do
            ' Every attempt starts from blank strings, so no text from a rejected attempt can leak
            ' into the texts appended below.
            sikidasi = ""
            nyx = ""
            yx1 = ""
            atai = ""
            befors = ""
            taikaku = ""
            ato2 = ""
            ato1 = ""
            yx1a = ""
            yx2 = ""
            ato3 = ""
            yx2a = ""
            ' The three cases pick the coefficient b/a. They give an integer -1 to -9, the value
            ' -1/a with a from 2 to 10, or a general fraction. b is negative in every case and a
            ' is positive, so the parabola opens downward.
            Select Case rnd.Next(0, 3)
                Case 0
                    b = -1 * rnd.Next(1, 10)
                    a = 1
                Case 1
                    b = -1
                    a = rnd.Next(2, 11)
                Case 2
                    b = -1 * rnd.Next(1, 11)
                    a = rnd.Next(1, 11)
                    seisu2 = b : bunsu2 = a
                    heisiki1 = 1
                    ' This keeps the largest kai up to 10 that divides both values. Since |b| and
                    ' a are both at most 10, this is their gcd: b = -6 and a = 4 give 2, leaving
                    ' -3/2. VB's Mod gives 0 for a negative value that a divides, so the sign does
                    ' not upset the test.
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    ' The division is exact because heisiki1 divides both values. "/" yields a
                    ' Double, which is converted back to Integer.
                    b = seisu2 / heisiki1
                    a = bunsu2 / heisiki1
            End Select
            ' Picks the positive root: an integer 1 to 9 half of the time, 1/seisu three times in
            ' ten, and a general fraction twice in ten.
            Select Case rnd.Next(0, 10)
                Case 0 To 4
                    bunsu = rnd.Next(1, 10) : seisu = 1
                    ' ato2 is the root as text. ato1 is the matching factor, which is zero at that
                    ' root.
                    ato2 = "x=" & bunsu.ToString
                    ato1 = "(x-" & bunsu.ToString & ")"
                    ' The parabola's y at x = bunsu is b*bunsu^2/a.
                    seisu2 = bunsu * bunsu * b : bunsu2 = a
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    If bunsu2 = 1 Then
                        ' b < 0 and a > 0 make every y on the parabola negative. So the minus sign
                        ' is written as a literal and only the absolute value is printed. "#n/d#"
                        ' is the text form used for the fraction n/d throughout.
                        ato3 = "y=-" & Math.Abs(seisu2).ToString
                    Else
                        ato3 = "y=-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    End If
                Case 5 To 7
                    bunsu = 1 : seisu = rnd.Next(2, 11)
                    ato2 = "x=#1/" & seisu.ToString & "#"
                    ato1 = "(" & seisu.ToString & "x-1)"
                    ' At x = 1/seisu the parabola's y is b/(a*seisu^2).
                    seisu2 = b : bunsu2 = a * seisu * seisu
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    If bunsu2 = 1 Then
                        ato3 = "y=-" & Math.Abs(seisu2).ToString
                    Else
                        ato3 = "y=-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    End If
                Case 8 To 9
                    ' A general fraction is reduced first, so that ato1 and ato2 show it in lowest
                    ' terms. For example, 4/6 becomes 2/3.
                    bunsu = rnd.Next(1, 11) : seisu = rnd.Next(1, 11)
                    seisu2 = bunsu : bunsu2 = seisu
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    bunsu = seisu2 / heisiki1
                    seisu = bunsu2 / heisiki1
                    ' A denominator of 1 falls back to the integer forms "x=n" and "(x-n)".
                    If seisu = 1 Then
                        ato2 = "x=" & bunsu.ToString
                        ato1 = "(x-" & bunsu.ToString & ")"
                    Else
                        ato2 = "x=#" & bunsu.ToString & "/" & seisu.ToString & "#"
                        ato1 = "(" & seisu.ToString & "x-" & bunsu.ToString & ")"
                    End If
                    ' y = b*bunsu^2/(a*seisu^2). These products can exceed 10, so one pass may not
                    ' fully reduce them.
                    seisu2 = b * bunsu * bunsu : bunsu2 = a * seisu * seisu
                    ' The pass runs three times. Each pass divides out only a factor up to 10, so
                    ' a second or third pass takes out what the first left. For -36/48, the first
                    ' pass finds 6, giving -6/8, and the second finds 2, giving -3/4.
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    If bunsu2 = 1 Then
                        ato3 = "y=-" & Math.Abs(seisu2).ToString
                    Else
                        ato3 = "y=-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    End If
            End Select

            ' Picks the negative root, using the same three shapes and odds as the positive one.
            ' The factor becomes "(x+n)" or "(sx+n)".
            Select Case rnd.Next(0, 10)
                Case 0 To 4
                    bunsu3 = rnd.Next(1, 10) : seisu3 = 1
                    yx2 = "x=-" & bunsu3.ToString
                    yx1a = "(x+" & bunsu3.ToString & ")"
                    ' The root's sign vanishes when it is squared, so y is computed just as for
                    ' the positive root: b*bunsu3^2/a.
                    seisu2 = bunsu3 * bunsu3 * b : bunsu2 = a
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    If bunsu2 = 1 Then
                        yx2a = "y=-" & Math.Abs(seisu2).ToString
                    Else
                        yx2a = "y=-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    End If
                Case 5 To 7
                    bunsu3 = 1 : seisu3 = rnd.Next(2, 11)
                    yx2 = "x=-#1/" & seisu3.ToString & "#"
                    yx1a = "(" & seisu3.ToString & "x+1)"
                    seisu2 = b : bunsu2 = a * seisu3 * seisu3
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    If bunsu2 = 1 Then
                        yx2a = "y=-" & Math.Abs(seisu2).ToString
                    Else
                        yx2a = "y=-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    End If
                Case 8 To 9
                    bunsu3 = rnd.Next(1, 11) : seisu3 = rnd.Next(1, 11)
                    seisu2 = bunsu3 : bunsu2 = seisu3
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    bunsu3 = seisu2 / heisiki1
                    seisu3 = bunsu2 / heisiki1
                    If seisu3 = 1 Then
                        yx2 = "x=-" & bunsu3.ToString
                        yx1a = "(x+" & bunsu3.ToString & ")"
                    Else
                        yx2 = "x=-#" & bunsu3.ToString & "/" & seisu3.ToString & "#"
                        yx1a = "(" & seisu3.ToString & "x+" & bunsu3.ToString & ")"
                    End If
                    seisu2 = bunsu3 * bunsu3 * b : bunsu2 = seisu3 * seisu3 * a
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    heisiki1 = 1
                    For kai = 1 To 10
                        If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                            heisiki1 = kai
                        End If
                    Next
                    seisu2 = seisu2 / heisiki1
                    bunsu2 = bunsu2 / heisiki1
                    If bunsu2 = 1 Then
                        yx2a = "y=-" & Math.Abs(seisu2).ToString
                    Else
                        yx2a = "y=-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    End If
            End Select

            ' Builds the parabola text with its leading coefficient. Since b is negative, only the
            ' "-x^" form, the "bx^" form and the negative-fraction form are produced here.
            If a = 1 Then
                If b = 1 Then
                    nyx = "y=x^"
                Else
                    If b = -1 Then
                        nyx = "y=-x^"
                    Else
                        nyx = "y=" & b.ToString & "x^"
                    End If
                End If
            Else
                If b < 0 Then
                    nyx = "y=-#" & Math.Abs(b).ToString & "/" & a.ToString & "#x^"
                Else
                    nyx = "y=#" & Math.Abs(b).ToString & "/" & a.ToString & "#x^"
                End If
            End If
            ' stkota0 starts as the parabola's right-hand side. The line's terms are appended
            ' below with their signs flipped, so it becomes parabola minus line, the first step
            ' towards "=0".
            stkota0 = nyx.Replace("y=", "")
            ' The slope of the chord through the two points is k(p+q) = b(bunsu*seisu3 -
            ' bunsu3*seisu)/(a*seisu*seisu3). With b=-1, a=1, p=2 and q=-3, it is -1*(2-3)/1 = 1.
            seisu2 = b * (bunsu * seisu3 - bunsu3 * seisu)
            bunsu2 = a * seisu * seisu3
            heisiki1 = 1
            For kai = 1 To 10
                If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                    heisiki1 = kai
                End If
            Next
            seisu2 = seisu2 / heisiki1
            bunsu2 = bunsu2 / heisiki1
            heisiki1 = 1
            For kai = 1 To 10
                If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                    heisiki1 = kai
                End If
            Next
            seisu2 = seisu2 / heisiki1
            bunsu2 = bunsu2 / heisiki1
            heisiki1 = 1
            For kai = 1 To 10
                If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                    heisiki1 = kai
                End If
            Next
            seisu2 = seisu2 / heisiki1
            bunsu2 = bunsu2 / heisiki1
            ' Formats the slope. A coefficient of 1 or -1 prints as plain "x" or "-x". In stkota0
            ' the sign is flipped because the line is subtracted.
            If bunsu2 = 1 Then
                If seisu2 = 1 Then
                    yx1 = "y=x"
                    stkota0 = stkota0 & "-x"
                Else
                    If seisu2 = -1 Then
                        yx1 = "y=-x"
                        stkota0 = stkota0 & "+x"
                    Else
                        ' A zero slope, as when the roots are 2 and -2, leaves yx1 as "y=", so
                        ' only the intercept follows. stkota0 then gets no x term.
                        If seisu2 = 0 Then
                            yx1 = "y="
                            stkota0 = stkota0
                        Else
                            yx1 = "y=" & seisu2.ToString & "x"
                            If seisu2 < 0 Then
                                stkota0 = stkota0 & "+" & (-1 * seisu2).ToString & "x"
                            Else
                                stkota0 = stkota0 & "-" & seisu2.ToString & "x"
                            End If
                        End If
                    End If
                End If
            Else
                If seisu2 = 0 Then
                    yx1 = "y="
                    stkota0 = stkota0
                Else
                    If seisu2 < 0 Then
                        yx1 = "y=-#" & (-1 * seisu2).ToString & "/" & bunsu2.ToString & "#x"
                        stkota0 = stkota0 & "+#" & (-1 * seisu2).ToString & "/" & bunsu2.ToString & "#x"
                    Else
                        yx1 = "y=#" & seisu2.ToString & "/" & bunsu2.ToString & "#x"
                        stkota0 = stkota0 & "-#" & seisu2.ToString & "/" & bunsu2.ToString & "#x"
                    End If
                End If
            End If
            ' The slope is saved before seisu2/bunsu2 are reused for the intercept, because the
            ' retry test checks both.
            hen1 = seisu2 : hen2 = bunsu2
            ' The intercept is -kpq = b*bunsu*bunsu3/(a*seisu*seisu3). With b < 0 and every other
            ' factor at least 1, it is negative and never zero. So yx1 gets "-" and stkota0 gets
            ' "+". In the example above it is -6, giving yx1 "y=x-6".
            seisu2 = b * bunsu * bunsu3 : bunsu2 = a * seisu * seisu3
            heisiki1 = 1
            For kai = 1 To 10
                If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                    heisiki1 = kai
                End If
            Next
            seisu2 = seisu2 / heisiki1
            bunsu2 = bunsu2 / heisiki1
            heisiki1 = 1
            For kai = 1 To 10
                If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                    heisiki1 = kai
                End If
            Next
            seisu2 = seisu2 / heisiki1
            bunsu2 = bunsu2 / heisiki1
            heisiki1 = 1
            For kai = 1 To 10
                If seisu2 Mod kai = 0 And bunsu2 Mod kai = 0 Then
                    heisiki1 = kai
                End If
            Next
            seisu2 = seisu2 / heisiki1
            bunsu2 = bunsu2 / heisiki1
            ' Appends the intercept to both texts. After a zero slope this yields, for example,
            ' "y=-4". stkota0 ends as, for example, "-x^-x+6".
            If yx1 = "y=" Then
                If bunsu2 = 1 Then
                    yx1 = yx1 & "-" & Math.Abs(seisu2).ToString
                    stkota0 = stkota0 & "+" & Math.Abs(seisu2).ToString
                Else
                    yx1 = yx1 & "-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    stkota0 = stkota0 & "+#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                End If
            Else
                If bunsu2 = 1 Then
                    yx1 = yx1 & "-" & Math.Abs(seisu2).ToString
                    stkota0 = stkota0 & "+" & Math.Abs(seisu2).ToString
                Else
                    yx1 = yx1 & "-#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                    stkota0 = stkota0 & "+#" & Math.Abs(seisu2).ToString & "/" & bunsu2.ToString & "#"
                End If
            End If
        Loop Until bunsu2 < 21 And Math.Abs(seisu2) < 50 And Math.Abs(hen1) < 21 And Math.Abs(hen2) < 50
        ' Closes the first step. For the worked example it reads "-x^-x+6=0".
        stkota0 = stkota0 & "=0"
        ' stkota1 expands (seisu*x - bunsu)(seisu3*x + bunsu3) = 0. The x^2 coefficient is
        ' seisu*seisu3, and a coefficient of 1 is left unwritten.
        If seisu3 * seisu = 1 Then
            stkota1 = "x^"
        Else
            stkota1 = (seisu3 * seisu).ToString & "x^"
        End If
        ' The x coefficient is bunsu3*seisu - bunsu*seisu3. It is 1 in the example (3-2), giving
        ' "+x". When it is 0, the x term is left out.
        Select Case bunsu3 * seisu - bunsu * seisu3
            Case Is < -1
                stkota1 = stkota1 & (bunsu3 * seisu - bunsu * seisu3).ToString & "x"
            Case -1
                stkota1 = stkota1 & "-x"
            Case 0
                stkota1 = stkota1
            Case 1
                stkota1 = stkota1 & "+x"
            Case Is > 1
                stkota1 = stkota1 & "+" & (bunsu3 * seisu - bunsu * seisu3).ToString & "x"
        End Select
        ' The constant is -bunsu*bunsu3, which is negative because both factors are at least 1. In
        ' the example stkota1 becomes "x^+x-6=0".
        stkota1 = stkota1 & "-" & (bunsu3 * bunsu).ToString
        stkota1 = stkota1 & "=0"
        ' stkota2 is the factored form, such as "(x-2)(x+3)=0". stkota3 lists both roots, such as
        ' "x=2，x=-3", joined by a full-width comma.
        stkota2 = ato1 & yx1a & "=0"
        stkota3 = ato2 & "，" & yx2

        ' The question is the parabola and the line joined by "\". The answer lists each point as
        ' "x=..，y=..", also joined by "\". For the example, this is "x=2，y=-4\x=-3，y=-9".
        sikidasi = nyx & "\" & yx1
        befors = ato2 & "，" & ato3
        taikaku = yx2 & "，" & yx2a
        atai = befors & "\" & taikaku
        monst0 = sikidasi
        mkota0 = atai
        ' When the first two steps produce identical text, the later steps move up one place. This
        ' keeps the same line from showing twice, and stkota3 is emptied.
        If stkota0 = stkota1 Then
            stkota1 = stkota2 : stkota2 = stkota3 : stkota3 = ""
        End If
    End Sub

    ''' <summary>
    ''' Calls the generator for a problem number: 1 to 72 go to Siki1 to Siki72, and 101 to 196 go
    ''' to Mojis1 to Mojis96. Any other number calls nothing, and the result fields keep whatever
    ''' the previous generator left in them.
    ''' </summary>
    Public Sub SikiAtai(ByVal num As Integer)
        Select Case num
            Case 1 : Siki1()
            Case 2 : Siki2()
            Case 3 : siki3()
            Case 4 : Siki4()
            Case 5 : Siki5()
            Case 6 : Siki6()
            Case 7 : Siki7()
            Case 8 : Siki8()
            Case 9 : Siki9()
            Case 10 : Siki10()
            Case 11 : Siki11()
            Case 12 : Siki12()
            Case 13 : Siki13()
            Case 14 : Siki14()
            Case 15 : Siki15()
            Case 16 : Siki16()
            Case 17 : Siki17()
            Case 18 : Siki18()
            Case 19 : Siki19()
            Case 20 : Siki20()
            Case 21 : Siki21()
            Case 22 : Siki22()
            Case 23 : Siki23()
            Case 24 : Siki24()
            Case 25 : Siki25()
            Case 26 : Siki26()
            Case 27 : Siki27()
            Case 28 : Siki28()
            Case 29 : Siki29()
            Case 30 : Siki30()
            Case 31 : Siki31()
            Case 32 : Siki32()
            Case 33 : Siki33()
            Case 34 : Siki34()
            Case 35 : Siki35()
            Case 36 : Siki36()
            Case 37 : Siki37()
            Case 38 : Siki38()
            Case 39 : Siki39()
            Case 40 : Siki40()
            Case 41 : Siki41()
            Case 42 : Siki42()
            Case 43 : Siki43()
            Case 44 : Siki44()
            Case 45 : Siki45()
            Case 46 : Siki46()
            Case 47 : Siki47()
            Case 48 : Siki48()
            Case 49 : Siki49()
            Case 50 : Siki50()
            Case 51 : Siki51()
            Case 52 : Siki52()
            Case 53 : Siki53()
            Case 54 : Siki54()
            Case 55 : Siki55()
            Case 56 : Siki56()
            Case 57 : Siki57()
            Case 58 : Siki58()
            Case 59 : Siki59()
            Case 60 : Siki60()
            Case 61 : Siki61()
            Case 62 : Siki62()
            Case 63 : Siki63()
            Case 64 : Siki64()
            Case 65 : Siki65()
            Case 66 : Siki66()
            Case 67 : Siki67()
            Case 68 : Siki68()
            Case 69 : Siki69()
            Case 70 : Siki70()
            Case 71 : Siki71()
            Case 72 : Siki72()
            Case 101 : Mojis1()
            Case 102 : Mojis2()
            Case 103 : Mojis3()
            Case 104 : Mojis4()
            Case 105 : Mojis5()
            Case 106 : Mojis6()
            Case 107 : Mojis7()
            Case 108 : Mojis8()
            Case 109 : Mojis9()
            Case 110 : Mojis10()
            Case 111 : Mojis11()
            Case 112 : Mojis12()
            Case 113 : Mojis13()
            Case 114 : Mojis14()
            Case 115 : Mojis15()
            Case 116 : Mojis16()
            Case 117 : Mojis17()
            Case 118 : Mojis18()
            Case 119 : Mojis19()
            Case 120 : Mojis20()
            Case 121 : Mojis21()
            Case 122 : Mojis22()
            Case 123 : Mojis23()
            Case 124 : Mojis24()
            Case 125 : Mojis25()
            Case 126 : Mojis26()
            Case 127 : Mojis27()
            Case 128 : Mojis28()
            Case 129 : Mojis29()
            Case 130 : Mojis30()
            Case 131 : Mojis31()
            Case 132 : Mojis32()
            Case 133 : Mojis33()
            Case 134 : Mojis34()
            Case 135 : Mojis35()
            Case 136 : Mojis36()
            Case 137 : Mojis37()
            Case 138 : Mojis38()
            Case 139 : Mojis39()
            Case 140 : Mojis40()
            Case 141 : Mojis41()
            Case 142 : Mojis42()
            Case 143 : Mojis43()
            Case 144 : Mojis44()
            Case 145 : Mojis45()
            Case 146 : Mojis46()
            Case 147 : Mojis47()
            Case 148 : Mojis48()
            Case 149 : Mojis49()
            Case 150 : Mojis50()
            Case 151 : Mojis51()
            Case 152 : Mojis52()
            Case 153 : Mojis53()
            Case 154 : Mojis54()
            Case 155 : Mojis55()
            Case 156 : Mojis56()
            Case 157 : Mojis57()
            Case 158 : Mojis58()
            Case 159 : Mojis59()
            Case 160 : Mojis60()
            Case 161 : Mojis61()
            Case 162 : Mojis62()
            Case 163 : Mojis63()
            Case 164 : Mojis64()
            Case 165 : Mojis65()
            Case 166 : Mojis66()
            Case 167 : Mojis67()
            Case 168 : Mojis68()
            Case 169 : Mojis69()
            Case 170 : Mojis70()
            Case 171 : Mojis71()
            Case 172 : Mojis72()
            Case 173 : Mojis73()
            Case 174 : Mojis74()
            Case 175 : Mojis75()
            Case 176 : Mojis76()
            Case 177 : Mojis77()
            Case 178 : Mojis78()
            Case 179 : Mojis79()
            Case 180 : Mojis80()
            Case 181 : Mojis81()
            Case 182 : Mojis82()
            Case 183 : Mojis83()
            Case 184 : Mojis84()
            Case 185 : Mojis85()
            Case 186 : Mojis86()
            Case 187 : Mojis87()
            Case 188 : Mojis88()
            Case 189 : Mojis89()
            Case 190 : Mojis90()
            Case 191 : Mojis91()
            Case 192 : Mojis92()
            Case 193 : Mojis93()
            Case 194 : Mojis94()
            Case 195 : Mojis95()
            Case 196 : Mojis96()
        End Select
    End Sub

    ''' <summary>
    ''' Saves the six upper text boxes as one file, named by ComboBox1, in the 3Kmon folder under
    ''' the current directory.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim tb1, tb2, tb3, tb4, tb5, tb6 As String
        Dim msg As String
        tb1 = TextBox1.Text : tb2 = TextBox2.Text : tb3 = TextBox3.Text : tb4 = TextBox4.Text : tb5 = TextBox5.Text : tb6 = TextBox6.Text
        ' The six texts are joined with "\". Button4_Click accepts a file only if it holds exactly
        ' five backslashes, so a backslash typed into a box makes that file load as six blank
        ' boxes.
        msg = tb1 & "\" & tb2 & "\" & tb3 & "\" & tb4 & "\" & tb5 & "\" & tb6

        Dim sw As System.IO.StreamWriter = Nothing
        Dim destDocDirName As String
        Dim destDocDirName_copy As String

        'ファイルの入っているフォルダのフルパスを取得
        destDocDirName = System.IO.Path.GetFullPath(".\data\3Kmon\")
        ' A missing folder is reported and then created, so the save itself does not fail for that
        ' reason.
        destDocDirName_copy = destDocDirName

        'フォルダが存在するか調べ、存在しない時は作る
        If System.IO.Directory.Exists(destDocDirName_copy) = False Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" & destDocDirName_copy & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(destDocDirName)
        End If
        'ファイル名を入力してください。
        If ComboBox1.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名がありません。")
        Else
            Try

                ' The second argument, False, overwrites an existing file instead of appending to
                ' it. The name from ComboBox1 is used as typed, and Shift_JIS matches the encoding
                ' the loader reads with.
                sw = New System.IO.StreamWriter(destDocDirName & ComboBox1.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

                'テキストボックスの内容をファイルに書き込む
                sw.Write(msg)

            Catch exc As Exception
                System.Windows.Forms.MessageBox.Show(exc.Message, "保存できませんでした。")
            Finally
                ' The Finally block closes the writer after both success and a failed write. It is
                ' still Nothing when the constructor threw, hence the check.
                If Not (sw Is Nothing) Then
                    sw.Close()
                    sw.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the file selected in ComboBox2 from the 3Kmon folder and splits it back into the six
    ''' upper text boxes.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim msg As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim destDocDirName As String

        'ファイルの入っているフォルダのフルパスを取得
        destDocDirName = System.IO.Path.GetFullPath(".\data\3Kmon\")

        If ComboBox2.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名が選択されていません。")
        Else
            ' msg stays empty if opening or reading fails. The count check below then fails, and
            ' all six boxes are blanked.
            msg = ""
            destDocDirName = destDocDirName & ComboBox2.Text
            Dim i As Integer
            Dim msg2c, t1, t2, t3, t4, t5, t6 As String
            Try
                'ファイルを開く
                sr = New System.IO.StreamReader(destDocDirName, System.Text.Encoding.GetEncoding("shift_jis"))

                Dim stTextBoxBuffer As String
                'ファイルをすべて読み込む
                stTextBoxBuffer = sr.ReadToEnd()
                msg = stTextBoxBuffer
            Catch exc As Exception
                System.Windows.Forms.MessageBox.Show(exc.Message, "呼込できませんでした。")
            Finally
                If Not (sr Is Nothing) Then
                    sr.Close()
                    sr.Dispose()
                End If
            End Try
            t1 = "" : t2 = "" : t3 = "" : t4 = "" : t5 = "" : t6 = ""
            msg2c = msg
            msg2c = msg2c.Replace("\", "")
            ' Counts backslashes as the drop in length after removing them. For "a\b\c\d\e\f", 11
            ' - 6 = 5, so the text splits into six parts. Any other count skips the split.
            If msg.Length - msg2c.Length = 5 Then
                i = msg.IndexOf("\")
                t1 = msg.Substring(0, i)
                msg = msg.Substring(i + 1)
                i = msg.IndexOf("\")
                t2 = msg.Substring(0, i)
                msg = msg.Substring(i + 1)
                i = msg.IndexOf("\")
                t3 = msg.Substring(0, i)
                msg = msg.Substring(i + 1)
                i = msg.IndexOf("\")
                t4 = msg.Substring(0, i)
                msg = msg.Substring(i + 1)
                i = msg.IndexOf("\")
                t5 = msg.Substring(0, i)
                msg = msg.Substring(i + 1)
                t6 = msg
            End If
            ' All six boxes are overwritten every time. On a read error or a wrong separator
            ' count, they become empty.
            TextBox1.Text = t1 : TextBox2.Text = t2 : TextBox3.Text = t3 : TextBox4.Text = t4 : TextBox5.Text = t5 : TextBox6.Text = t6
        End If
    End Sub

    ''' <summary>
    ''' Each mouse move over ComboBox1 rebuilds the lists of both save and load combo boxes from the
    ''' 3Kmon folder, creating the folder first if it is missing.
    ''' </summary>
    Private Sub ComboBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseMove
        Dim sr As System.IO.StreamReader = Nothing
        Dim destDocDirName As String
        Dim destDocDirName_copy As String
        Dim files As String()
        Dim file As String

        'ファイルの入っているフォルダのフルパスを取得
        destDocDirName = System.IO.Path.GetFullPath(".\data\3Kmon\")
        destDocDirName_copy = destDocDirName

        'フォルダが存在するか調べ、存在しない時は作る
        If System.IO.Directory.Exists(destDocDirName_copy) = False Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" & destDocDirName_copy & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(destDocDirName)
        End If


        '繰り返しいれる場合
        ComboBox1.Items.Clear()
        ' Both lists are cleared before filling, so repeated mouse moves do not stack duplicate
        ' names.
        ComboBox2.Items.Clear()

        ' GetFiles returns full paths, and only the file name is added to each list. The save and
        ' load handlers add the folder path back.
        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox1.Items.Add(System.IO.Path.GetFileName(file))
        Next

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox2.Items.Add(System.IO.Path.GetFileName(file))
        Next
    End Sub

    ''' <summary>
    ''' Does the same as ComboBox1_MouseMove. Hovering over either combo box refreshes both lists.
    ''' </summary>
    Private Sub ComboBox2_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox2.MouseMove
        Dim sr As System.IO.StreamReader = Nothing
        Dim destDocDirName As String
        Dim destDocDirName_copy As String
        Dim files As String()
        Dim file As String

        'ファイルの入っているフォルダのフルパスを取得
        destDocDirName = System.IO.Path.GetFullPath(".\data\3Kmon\")
        destDocDirName_copy = destDocDirName

        'フォルダが存在するか調べ、存在しない時は作る
        If System.IO.Directory.Exists(destDocDirName_copy) = False Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" & destDocDirName_copy & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(destDocDirName)
        End If


        '繰り返しいれる場合
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox1.Items.Add(System.IO.Path.GetFileName(file))
        Next

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox2.Items.Add(System.IO.Path.GetFileName(file))
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox3 and ComboBox4 from the separate 3KRmon folder each time the mouse moves
    ''' over ComboBox3.
    ''' </summary>
    Private Sub ComboBox3_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox3.MouseMove
        Dim sr As System.IO.StreamReader = Nothing
        Dim destDocDirName As String
        Dim destDocDirName_copy As String
        Dim files As String()
        Dim file As String

        'ファイルの入っているフォルダのフルパスを取得
        destDocDirName = System.IO.Path.GetFullPath(".\data\3KRmon\")
        destDocDirName_copy = destDocDirName

        'フォルダが存在するか調べ、存在しない時は作る
        If System.IO.Directory.Exists(destDocDirName_copy) = False Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" & destDocDirName_copy & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(destDocDirName)
        End If


        '繰り返しいれる場合
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox3.Items.Add(System.IO.Path.GetFileName(file))
        Next

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox4.Items.Add(System.IO.Path.GetFileName(file))
        Next
    End Sub

    ''' <summary>
    ''' Does the same as ComboBox3_MouseMove, triggered by hovering over ComboBox4.
    ''' </summary>
    Private Sub ComboBox4_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox4.MouseMove
        Dim sr As System.IO.StreamReader = Nothing
        Dim destDocDirName As String
        Dim destDocDirName_copy As String
        Dim files As String()
        Dim file As String

        'ファイルの入っているフォルダのフルパスを取得
        destDocDirName = System.IO.Path.GetFullPath(".\data\3KRmon\")
        destDocDirName_copy = destDocDirName

        'フォルダが存在するか調べ、存在しない時は作る
        If System.IO.Directory.Exists(destDocDirName_copy) = False Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" & destDocDirName_copy & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(destDocDirName)
        End If


        '繰り返しいれる場合
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox3.Items.Add(System.IO.Path.GetFileName(file))
        Next

        files = System.IO.Directory.GetFiles(destDocDirName)
        'ファイルの一覧を取得
        For Each file In files
            ComboBox4.Items.Add(System.IO.Path.GetFileName(file))
        Next
    End Sub

    ''' <summary>
    ''' Runs every generator once and copies its result fields into the arrays at the problem's
    ''' index before opening each display form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim i As Integer
        For i = 1 To 72
            Call SikiAtai(i)
            ' The copy must follow each SikiAtai call directly, because the next call replaces the
            ' fields that hold the results.
            mondai(i) = monst0 : moniti(i) = miti(1) : monstkota0(i) = stkota0 : monstkota1(i) = stkota1 : monstkota2(i) = stkota2 : monkotas(i) = mkota0
        Next
        ' Close followed by Show reopens Form152 while the arrays hold the 72 Siki results.
        Form152.Close() : Form152.Show()
        Dim j As Integer
        ' This batch writes slots 1 to 96, replacing all 72 earlier entries. Afterwards the arrays
        ' hold only the Mojis results, with Mojis96 in slot 96, when Form154 is opened.
        For j = 1 To 96
            Call SikiAtai(j + 100)
            mondai(j) = monst0 : moniti(j) = miti(1) : monstkota0(j) = stkota0 : monstkota1(j) = stkota1 : monstkota2(j) = stkota2 : monkotas(j) = mkota0
        Next
        Form154.Close() : Form154.Show()
    End Sub

    ''' <summary>
    ''' Empties the six text boxes used by saving and loading.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        TextBox1.Clear() : TextBox2.Clear() : TextBox3.Clear() : TextBox4.Clear() : TextBox5.Clear() : TextBox6.Clear()
    End Sub

    ''' <summary>
    ''' Empties the second group of six text boxes, TextBox9 to TextBox14.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        TextBox9.Clear() : TextBox10.Clear() : TextBox11.Clear() : TextBox12.Clear() : TextBox13.Clear() : TextBox14.Clear()
    End Sub
End Class
