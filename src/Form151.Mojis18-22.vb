' Generates random square-root practice problems. Each method draws numbers from the form's shared
' rnd and writes the problem text to monst0, the simplified answer to mkota0, and the working
' steps to stkota0, stkota1 and stkota2. Every method first sets mkind0 and calls syoki(), then
' sets miti(1) and the prompt monst(0), so those two writes come after whatever syoki() does.
' Radical terms are built as strings with the radicand between & marks and any fraction between #
' marks, and a coefficient of 1 is written without its digit. One method divides three radical
' terms and simplifies the quotient; the other four add or subtract multiples of radicals,
' combining like terms and ordering the result by radicand.
Partial Public Class Form151
    Inherits Form

    '計算問題の変数

    Sub Mojis18() '平方根の積と商の変形
        ' Builds the quotient ban1√kazu1 ÷ ban2√kazu2 ÷ ban3√kazu3 and its simplified value, along
        ' with up to two intermediate steps that are dropped when they repeat the answer.
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        ' The kazu values are radicands (2–99 for the first, 2–10 for the divisors) and the ban
        ' values are coefficients 1–7. motokazu1 and motokazu2 are reused as a
        ' numerator/denominator pair through several stages, and muti holds the factor found by
        ' the most recent search loop.
        Dim kazu1, kazu2, kazu3, ban1, ban2, ban3, motokazu1, motokazu2, muti, bunsi, bunbo, bunbo0, bunsi0, haka2, haka3, kake1, kake2 As Integer
        Dim mkota As String = ""
        Dim stemp1 As String = ""
        Dim stemp2 As String = ""
        Dim ans As String
        Dim onbun As String = ""
        Dim hyouzi1 As String = ""
        Dim hyouzi2 As String = ""
        Dim bunsi1 As String = ""
        Dim bunbo1 As String = ""

        ' Redraws every value until the radicand left under the root in the answer is below 100.
        Do
            kazu1 = rnd.Next(2, 100)
            kazu2 = rnd.Next(2, 11)
            kazu3 = rnd.Next(2, 11)
            ban1 = rnd.Next(1, 8)
            ban2 = rnd.Next(1, 8)
            ban3 = rnd.Next(1, 8)
            motokazu1 = kazu1
            motokazu2 = kazu2 * kazu3

            ' Cancels the largest common divisor up to 20 of kazu1 and kazu2·kazu3. The loop keeps
            ' the last i that divides both, and i = 1 always matches, so muti is at least 1.
            ' Example: 12 over 2·3 = 6 gives muti 6, leaving 2/1.
            muti = 1
            For i As Integer = 1 To 20
                If motokazu1 Mod i = 0 And motokazu2 Mod i = 0 Then
                    muti = i
                End If
            Next
            motokazu1 = motokazu1 \ muti
            motokazu2 = motokazu2 \ muti

            ' √(m1/m2) is rewritten as √(m1·m2)/m2, so the product becomes the radicand to
            ' simplify and m2 becomes the rational denominator.
            bunsi = motokazu1 * motokazu2
            ' Finds the largest i up to 100 whose square divides bunsi; 100² exceeds the largest
            ' possible product, 99·100.
            muti = 1
            For i As Integer = 1 To 100
                If bunsi Mod (i * i) = 0 Then
                    muti = i
                End If
            Next
            ' Integer division is left-associative, so this divides by muti twice, removing the
            ' square factor, and muti moves outside the root as bunbo. Example: 5/4 gives bunsi 20
            ' and square 2², so bunsi becomes 5 and bunbo 2.
            bunsi = bunsi \ muti \ muti
            bunbo = muti

        Loop Until bunsi < 100
        ' A coefficient of 1 is left off, so ban1 = 1 with kazu1 = 12 gives "&12&", while ban1 = 2
        ' gives "2&12&". The same rule builds the two divisor terms below.
        If ban1 = 1 Then
            stemp1 = "&" + kazu1.ToString + "&"
        Else
            stemp1 = ban1.ToString + "&" + kazu1.ToString + "&"
        End If
        If ban2 = 1 Then
            stemp2 = "&" + kazu2.ToString + "&"
        Else
            stemp2 = ban2.ToString + "&" + kazu2.ToString + "&"
        End If
        If ban3 = 1 Then
            onbun = "&" + kazu3.ToString + "&"
        Else
            onbun = ban3.ToString + "&" + kazu3.ToString + "&"
        End If

        ' The problem reads first term ÷ second ÷ third.
        mkota = stemp1 + "÷" + stemp2 + "÷" + onbun

        monst0 = mkota
        ' The answer's coefficient is (bunbo·ban1)/(m2·ban2·ban3), using the m2 reduced above, and
        ' it is reduced by its largest common divisor up to 700. For 12, 2, 3 with ban1 = 2 and
        ' the other coefficients 1, this gives 2/1.
        motokazu1 = bunbo * ban1
        motokazu2 = motokazu2 * ban2 * ban3
        For i As Integer = 1 To 700
            If motokazu1 Mod i = 0 And motokazu2 Mod i = 0 Then
                muti = i
            End If
        Next
        motokazu1 = motokazu1 \ muti
        motokazu2 = motokazu2 \ muti

        ' Picks the answer form. With denominator 1 it is an integer, a bare root or a coefficient
        ' with a root; otherwise the same three shapes go inside # marks as numerator/denominator.
        ' Example: 2√12 ÷ √2 ÷ √3 gives "2&2&"; √3 ÷ √2 ÷ √5 gives "#√30/10#".
        If motokazu2 = 1 Then
            If bunsi = 1 Then
                ans = motokazu1.ToString
            Else
                If motokazu1 = 1 Then
                    ans = "&" + bunsi.ToString + "&"
                Else
                    ans = motokazu1.ToString + "&" + bunsi.ToString + "&"
                End If
            End If
        Else
            If bunsi = 1 Then
                ans = "#" + motokazu1.ToString + "/" + motokazu2.ToString + "#"
            Else
                If motokazu1 = 1 Then
                    ans = "#√" + bunsi.ToString + "/" + motokazu2.ToString + "#"
                Else
                    ans = "#" + motokazu1.ToString + "√" + bunsi.ToString + "/" + motokazu2.ToString + "#"
                End If
            End If
        End If
        ' The working steps are rebuilt from the original values. First, the coefficient ratio
        ' ban1/(ban2·ban3), reduced by common divisors up to 50, goes into haka2/haka3.
        mkota0 = ans
        motokazu1 = ban1
        motokazu2 = ban2 * ban3
        muti = 1
        For i As Integer = 1 To 50
            If motokazu1 Mod i = 0 And motokazu2 Mod i = 0 Then
                muti = i
            End If
        Next
        motokazu1 = motokazu1 \ muti
        motokazu2 = motokazu2 \ muti

        haka2 = motokazu1
        haka3 = motokazu2

        ' The radicand ratio kazu1/(kazu2·kazu3) is reduced again from the original values, this
        ' time with divisors up to 100, because the answer stage overwrote motokazu1 and
        ' motokazu2.
        motokazu1 = kazu1
        motokazu2 = kazu2 * kazu3

        muti = 1
        For i As Integer = 1 To 100
            If motokazu1 Mod i = 0 And motokazu2 Mod i = 0 Then
                muti = i
            End If
        Next
        motokazu1 = motokazu1 \ muti
        motokazu2 = motokazu2 \ muti

        ' stkota0 writes the first step as the coefficient times one root over the reduced
        ' fraction, dropping 1s. A fraction under the root is prefixed with ¶, and a fractional
        ' coefficient goes in # marks. Example: √3 ÷ √2 ÷ √5 gives "¶#3/10#"; 2√12 ÷ √2 ÷ √3 gives
        ' "2&2&".
        If haka3 = 1 Then
            If motokazu2 = 1 Then
                If haka2 = 1 Then
                    If motokazu1 = 1 Then
                        stkota0 = "1"
                    Else
                        stkota0 = "&" + motokazu1.ToString + "&"
                    End If
                Else
                    If motokazu1 = 1 Then
                        stkota0 = haka2.ToString
                    Else
                        stkota0 = haka2.ToString + "&" + motokazu1.ToString + "&"
                    End If
                End If
            Else
                If haka2 = 1 Then
                    stkota0 = "¶#" + motokazu1.ToString + "/" + motokazu2.ToString + "#"
                Else
                    stkota0 = haka2.ToString + "¶#" + motokazu1.ToString + "/" + motokazu2.ToString + "#"
                End If
            End If
        Else
            If motokazu2 = 1 Then
                If motokazu1 = 1 Then
                    stkota0 = "#" + haka2.ToString + "/" + haka3.ToString + "#"
                Else
                    stkota0 = "#" + haka2.ToString + "/" + haka3.ToString + "#&" + motokazu1.ToString + "&"
                End If
            Else
                stkota0 = "#" + haka2.ToString + "/" + haka3.ToString + "#¶#" + motokazu1.ToString + "/" + motokazu2.ToString + "#"
            End If

        End If
        ' Splits the root of the fraction into separate roots of numerator and denominator. Each
        ' pulls out its largest square factor with i up to 20: kake1 and bunsi0 for the numerator,
        ' kake2 and bunbo0 for the denominator.
        muti = 1
        For i As Integer = 1 To 20
            If motokazu1 Mod (i * i) = 0 Then
                muti = i
            End If
        Next
        bunsi0 = motokazu1 \ muti \ muti
        kake1 = muti
        muti = 1
        For i As Integer = 1 To 20
            If motokazu2 Mod (i * i) = 0 Then
                muti = i
            End If
        Next

        bunbo0 = motokazu2 \ muti \ muti

        kake2 = muti

        ' The coefficient fraction haka2/haka3 is folded into the factors pulled out of the roots,
        ' so kake1/kake2 becomes the whole rational part.
        kake1 = kake1 * haka2
        kake2 = kake2 * haka3

        ' A factor of 1 prints as nothing. If a side's root part is also 1, that side prints "1",
        ' so a fraction never has an empty side.
        If kake1 = 1 Then
            bunsi1 = ""
        Else
            bunsi1 = kake1.ToString
        End If

        If bunsi0 = 1 Then
            hyouzi1 = ""
            If kake1 = 1 Then
                hyouzi1 = "1"
            End If
        Else
            hyouzi1 = "√" + bunsi0.ToString
        End If

        If kake2 = 1 Then
            bunbo1 = ""
        Else

            bunbo1 = kake2.ToString

        End If

        If bunbo0 = 1 Then
            hyouzi2 = ""
            If kake2 = 1 Then
                hyouzi2 = "1"
            End If
        Else

            hyouzi2 = "√" + bunbo0.ToString

        End If

        ' The default second step keeps a root in the denominator, wrapped between Þ and Ý marks.
        ' For √3 ÷ √2 ÷ √5 this is "Þ#√3/√10#Ý".
        stkota1 = "Þ#" + bunsi1 + hyouzi1 + "/" + bunbo1 + hyouzi2 + "#Ý"

        ' When the denominator's root vanishes, the Þ/Ý form is replaced. The checks below run in
        ' order, and the last one that matches wins. Example: √5 ÷ √2 ÷ √2 has bunsi0 5, bunbo0 1
        ' and kake2 2, so it ends as "#√5/2#".
        If bunbo0 = 1 Then
            stkota1 = "#" + kake1.ToString + "/" + kake2.ToString + "#&" + bunsi0.ToString + "&"
        End If

        If bunbo0 = 1 And kake2 <> 1 Then
            stkota1 = "#" + bunsi1 + hyouzi1 + "/" + bunbo1 + hyouzi2 + "#"
        End If
        If bunbo0 = 1 And kake2 = 1 Then
            stkota1 = bunsi1 + "&" + bunsi0.ToString + "&"
        End If
        If bunbo0 = 1 And kake2 = 1 And bunsi0 = 1 Then
            stkota1 = bunsi1
        End If

        ' Steps collapse when they repeat. A first step equal to the answer clears both later
        ' steps, and a second step equal to the answer or to the first is dropped so the answer
        ' moves up.
        If stkota0 = ans Then
            stkota1 = ""
            stkota2 = ""
        End If

        ' stkota2 defaults to the answer, so a full working shows first step, second step, then
        ' answer.
        stkota2 = ans
        ' For √5 ÷ √2 ÷ √2 the second step "#√5/2#" equals the answer, so only two steps remain.
        If stkota1 = ans Then
            stkota2 = ""
        End If

        ' When the second step repeats the first, the answer moves into stkota1 and the third slot
        ' empties.
        If stkota0 = stkota1 Then
            stkota1 = ans
            stkota2 = ""
        End If
        ' Repeats the first check because stkota2 was refilled in between. For 2√12 ÷ √2 ÷ √3 both
        ' the first step and the answer are "2&2&", so only stkota0 is left.
        If stkota0 = ans Then
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Builds a√n + b√n with the answer (a+b)√n. The working shows the coefficients grouped in
    ''' brackets and then the answer, with no third step.
    ''' </summary>
    Sub Mojis19() '√2に関する計算(整数部分)
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim kazu1, kazu2, ban1 As Integer
        Dim stemp1 As String = ""
        Dim stemp2 As String = ""
        Dim tougou As String
        Dim hyouzi As String
        Dim isuu1 As String = ""
        Dim isuu2 As String = ""
        tougou = ""
        hyouzi = ""
        ' The radicand n is one of 13 listed values, picked by an index from 0 to 12.
        Select Case rnd.Next(0, 13)
            Case 0
                ban1 = 2
            Case 1
                ban1 = 3
            Case 2
                ban1 = 5
            Case 3
                ban1 = 6
            Case 4
                ban1 = 7
            Case 5
                ban1 = 10
            Case 6
                ban1 = 11
            Case 7
                ban1 = 13
            Case 8
                ban1 = 14
            Case 9
                ban1 = 15
            Case 10
                ban1 = 17
            Case 11
                ban1 = 19
            Case 12
                ban1 = 21

        End Select

        ' Each coefficient is 1–10 with a random sign, so it is never 0.
        kazu1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu1 = -1 * kazu1
        End If
        kazu2 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu2 = -1 * kazu2
        End If

        ' The first term has no plus sign, drops a coefficient of 1 and writes just "-" for −1.
        ' The second term always carries its sign, so the two strings can be concatenated.
        Select Case kazu1
            Case Is < -1
                stemp1 = kazu1.ToString + "&" + ban1.ToString + "&"
            Case -1
                stemp1 = "-&" + ban1.ToString + "&"
            Case 0
                stemp1 = "0"
            Case 1
                stemp1 = "&" + ban1.ToString + "&"
            Case Is > 1
                stemp1 = kazu1.ToString + "&" + ban1.ToString + "&"
        End Select

        isuu1 = kazu1.ToString

        Select Case kazu2
            Case Is < -1
                stemp2 = kazu2.ToString + "&" + ban1.ToString + "&"
            Case -1
                stemp2 = "-&" + ban1.ToString + "&"
            Case 0
                stemp2 = "0"
            Case 1
                stemp2 = "+&" + ban1.ToString + "&"
            Case Is > 1
                stemp2 = "+" + kazu2.ToString + "&" + ban1.ToString + "&"
        End Select
        ' isuu1 and isuu2 are the bare signed coefficients for the bracketed step. For example, 3
        ' and −5 on n = 2 give "(3-5)&2&".
        If kazu2 > 0 Then
            isuu2 = "+" + kazu2.ToString
        Else
            isuu2 = kazu2.ToString
        End If
        tougou = stemp1 + stemp2

        Dim kotae As Integer
        kotae = kazu1 + kazu2

        ' A sum of 0 prints "0". Example: 3√2 − 5√2 gives kotae −2, printed as "-2&2&".
        Select Case kotae
            Case Is < -1
                hyouzi = kotae.ToString + "&" + ban1.ToString + "&"
            Case -1
                hyouzi = "-&" + ban1.ToString + "&"
            Case 0
                hyouzi = "0"
            Case 1
                hyouzi = "&" + ban1.ToString + "&"
            Case Is > 1
                hyouzi = kotae.ToString + "&" + ban1.ToString + "&"
        End Select

        monst0 = tougou
        mkota0 = hyouzi

        'ストローククロージングの変数
        stkota0 = "(" + isuu1 + isuu2 + ")&" + ban1.ToString + "&" + ""
        ' The second step is the final answer itself.
        stkota1 = mkota0
        stkota2 = ""


    End Sub
    ''' <summary>
    ''' Like the previous generator, plus a third term on a different radicand ban2. The two ban1
    ''' terms are combined, and the answer lists the smaller radicand first.
    ''' </summary>
    Sub Mojis20() '√2に関する計算(整数部分)(√20とか√18が混ざる)
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim kazu1, kazu2, ban1, ban2, hanbu1, kotae As Integer
        Dim stemp1 As String = ""
        Dim stemp2 As String = ""
        Dim stemp3 As String = ""
        Dim tougou As String
        Dim hyouzi As String
        Dim isuu1 As String = ""
        Dim isuu2 As String = ""
        Dim isuu3 As String = ""
        tougou = ""
        hyouzi = ""
        ' Redraws both radicands until they differ, so the ban2 term never merges with the ban1
        ' terms.
        Do
            Select Case rnd.Next(0, 13)
                Case 0
                    ban1 = 2
                Case 1
                    ban1 = 3
                Case 2
                    ban1 = 5
                Case 3
                    ban1 = 6
                Case 4
                    ban1 = 7
                Case 5
                    ban1 = 10
                Case 6
                    ban1 = 11
                Case 7
                    ban1 = 13
                Case 8
                    ban1 = 14
                Case 9
                    ban1 = 15
                Case 10
                    ban1 = 17
                Case 11
                    ban1 = 19
                Case 12
                    ban1 = 21

            End Select
            Select Case rnd.Next(0, 13)
                Case 0
                    ban2 = 2
                Case 1
                    ban2 = 3
                Case 2
                    ban2 = 5
                Case 3
                    ban2 = 6
                Case 4
                    ban2 = 7
                Case 5
                    ban2 = 10
                Case 6
                    ban2 = 11
                Case 7
                    ban2 = 13
                Case 8
                    ban2 = 14
                Case 9
                    ban2 = 15
                Case 10
                    ban2 = 17
                Case 11
                    ban2 = 19
                Case 12
                    ban2 = 21

            End Select

        Loop While ban1 = ban2

        kazu1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu1 = -1 * kazu1
        End If
        kazu2 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu2 = -1 * kazu2
        End If

        ' hanbu1 is the coefficient on ban2, 1–10 with a random sign.
        hanbu1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            hanbu1 = -1 * hanbu1
        End If

        Select Case kazu1
            Case Is < -1
                stemp1 = kazu1.ToString + "&" + ban1.ToString + "&"
            Case -1
                stemp1 = "-&" + ban1.ToString + "&"
            Case 0
                stemp1 = "0"
            Case 1
                stemp1 = "&" + ban1.ToString + "&"
            Case Is > 1
                stemp1 = kazu1.ToString + "&" + ban1.ToString + "&"
        End Select

        isuu1 = kazu1.ToString

        Select Case kazu2
            Case Is < -1
                stemp2 = kazu2.ToString + "&" + ban1.ToString + "&"
            Case -1
                stemp2 = "-&" + ban1.ToString + "&"
            Case 0
                stemp2 = "0"
            Case 1
                stemp2 = "+&" + ban1.ToString + "&"
            Case Is > 1
                stemp2 = "+" + kazu2.ToString + "&" + ban1.ToString + "&"
        End Select
        If kazu2 > 0 Then
            isuu2 = "+" + kazu2.ToString
        Else
            isuu2 = kazu2.ToString
        End If

        ' The ban2 term is never first in the expression, so it always carries a sign.
        Select Case hanbu1
            Case Is < -1
                stemp3 = hanbu1.ToString + "&" + ban2.ToString + "&"
            Case -1
                stemp3 = "-&" + ban2.ToString + "&"
            Case 0
                stemp3 = ""
            Case 1
                stemp3 = "+&" + ban2.ToString + "&"
            Case Is > 1
                stemp3 = "+" + hanbu1.ToString + "&" + ban2.ToString + "&"
        End Select

        If hanbu1 > 0 Then
            isuu3 = "+" + hanbu1.ToString
        Else
            isuu3 = hanbu1.ToString
        End If

        ' The ban2 term goes either last or between the two ban1 terms.
        If rnd.Next(0, 2) < 1 Then
            tougou = stemp1 + stemp2 + stemp3
        Else
            tougou = stemp1 + stemp3 + stemp2
        End If
        kotae = kazu1 + kazu2

        ' Orders the answer by radicand size. With ban2 smaller, its term leads without a plus,
        ' and the combined ban1 term follows with its sign or is omitted when kotae is 0. Example:
        ' 4√3 − √3 + 5√2 gives "5&2&+3&3&".
        If ban1 > ban2 Then
            Select Case hanbu1
                Case Is < -1
                    hyouzi = hanbu1.ToString + "&" + ban2.ToString + "&"
                Case -1
                    hyouzi = "-&" + ban2.ToString + "&"
                Case 0
                    hyouzi = ""
                Case 1
                    hyouzi = "&" + ban2.ToString + "&"
                Case Is > 1
                    hyouzi = hanbu1.ToString + "&" + ban2.ToString + "&"
            End Select
            Select Case kotae
                Case Is < -1
                    hyouzi = hyouzi + kotae.ToString + "&" + ban1.ToString + "&"
                Case -1
                    hyouzi = hyouzi + "-&" + ban1.ToString + "&"
                Case 0
                    hyouzi = hyouzi + ""
                Case 1
                    hyouzi = hyouzi + "+&" + ban1.ToString + "&"
                Case Is > 1
                    hyouzi = hyouzi + "+" + kotae.ToString + "&" + ban1.ToString + "&"
            End Select
        Else
            ' With ban1 smaller, the combined term leads. If it cancels to 0, the ban2 term stands
            ' alone without a leading plus; otherwise the ban2 term is appended with its sign.
            Select Case kotae
                Case Is < -1
                    hyouzi = kotae.ToString + "&" + ban1.ToString + "&"
                Case -1
                    hyouzi = "-&" + ban1.ToString + "&"
                Case 0
                    hyouzi = ""
                Case 1
                    hyouzi = "&" + ban1.ToString + "&"
                Case Is > 1
                    hyouzi = kotae.ToString + "&" + ban1.ToString + "&"
            End Select
            If kotae = 0 Then

                Select Case hanbu1
                    Case Is < -1
                        hyouzi = hanbu1.ToString + "&" + ban2.ToString + "&"
                    Case -1
                        hyouzi = "-&" + ban2.ToString + "&"
                    Case 0
                        hyouzi = "0"
                    Case 1
                        hyouzi = "&" + ban2.ToString + "&"
                    Case Is > 1
                        hyouzi = hanbu1.ToString + "&" + ban2.ToString + "&"
                End Select
            Else
                Select Case hanbu1
                    Case Is < -1
                        hyouzi = hyouzi + hanbu1.ToString + "&" + ban2.ToString + "&"
                    Case -1
                        hyouzi = hyouzi + "-&" + ban2.ToString + "&"
                    Case 0
                        hyouzi = hyouzi + ""
                    Case 1
                        hyouzi = hyouzi + "+&" + ban2.ToString + "&"
                    Case Is > 1
                        hyouzi = hyouzi + "+" + hanbu1.ToString + "&" + ban2.ToString + "&"
                End Select

            End If

        End If

        monst0 = tougou
        mkota0 = hyouzi

        'ストローククロージングの変数
        stkota0 = "(" + isuu1 + isuu2 + ")&" + ban1.ToString + "&" + isuu3 + "&" + ban2.ToString + "&"
        ' The bracketed step above keeps the ban1 group first and then the ban2 term, for example
        ' "(4-1)&3&+5&2&". The answer is the second step.
        stkota1 = mkota0
        stkota2 = ""


    End Sub

    ''' <summary>
    ''' Two pairs of like terms on two different radicands. Each pair is summed, the answer lists
    ''' the smaller radicand first, and it is "0" only when both sums cancel.
    ''' </summary>
    Sub Mojis21() '√2に関する計算(整数部分)(√20とか√18が混ざる)(√の項の計算あり)
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim kazu1, kazu2, ban1, ban2, kazu3, kazu4, bantas1, kotae1 As Integer
        Dim stemp1 As String = ""
        Dim stemp2 As String = ""
        Dim stemp3 As String = ""
        Dim stemp4 As String = ""
        Dim tougou As String
        Dim hyouzi As String
        Dim isuu1 As String = ""
        Dim isuu2 As String = ""
        Dim isuu3 As String = ""
        Dim isuu4 As String = ""
        tougou = ""
        hyouzi = ""
        Do
            Select Case rnd.Next(0, 13)
                Case 0
                    ban1 = 2
                Case 1
                    ban1 = 3
                Case 2
                    ban1 = 5
                Case 3
                    ban1 = 6
                Case 4
                    ban1 = 7
                Case 5
                    ban1 = 10
                Case 6
                    ban1 = 11
                Case 7
                    ban1 = 13
                Case 8
                    ban1 = 14
                Case 9
                    ban1 = 15
                Case 10
                    ban1 = 17
                Case 11
                    ban1 = 19
                Case 12
                    ban1 = 21

            End Select
            Select Case rnd.Next(0, 13)
                Case 0
                    ban2 = 2
                Case 1
                    ban2 = 3
                Case 2
                    ban2 = 5
                Case 3
                    ban2 = 6
                Case 4
                    ban2 = 7
                Case 5
                    ban2 = 10
                Case 6
                    ban2 = 11
                Case 7
                    ban2 = 13
                Case 8
                    ban2 = 14
                Case 9
                    ban2 = 15
                Case 10
                    ban2 = 17
                Case 11
                    ban2 = 19
                Case 12
                    ban2 = 21

            End Select

        Loop While ban1 = ban2

        ' All four coefficients are 1–10 with a random sign. kazu1 and kazu2 go with ban1, and
        ' kazu3 and kazu4 go with ban2.
        kazu1 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu1 = -1 * kazu1
        End If
        kazu2 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu2 = -1 * kazu2
        End If
        kazu3 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu3 = -1 * kazu3
        End If
        kazu4 = rnd.Next(1, 11)
        If rnd.Next(0, 2) < 1 Then
            kazu4 = -1 * kazu4
        End If

        Select Case kazu1
            Case Is < -1
                stemp1 = kazu1.ToString + "&" + ban1.ToString + "&"
            Case -1
                stemp1 = "-&" + ban1.ToString + "&"
            Case 0
                stemp1 = "0"
            Case 1
                stemp1 = "&" + ban1.ToString + "&"
            Case Is > 1
                stemp1 = kazu1.ToString + "&" + ban1.ToString + "&"
        End Select

        Select Case kazu2
            Case Is < -1
                stemp2 = kazu2.ToString + "&" + ban1.ToString + "&"
            Case -1
                stemp2 = "-&" + ban1.ToString + "&"
            Case 0
                stemp2 = "0"
            Case 1
                stemp2 = "+&" + ban1.ToString + "&"
            Case Is > 1
                stemp2 = "+" + kazu2.ToString + "&" + ban1.ToString + "&"
        End Select

        ' The ban2 terms are never first in the expression, so they always carry a sign.
        Select Case kazu3
            Case Is < -1
                stemp3 = kazu3.ToString + "&" + ban2.ToString + "&"
            Case -1
                stemp3 = "-&" + ban2.ToString + "&"
            Case 0
                stemp3 = ""
            Case 1
                stemp3 = "+&" + ban2.ToString + "&"
            Case Is > 1
                stemp3 = "+" + kazu3.ToString + "&" + ban2.ToString + "&"
        End Select

        Select Case kazu4
            Case Is < -1
                stemp4 = kazu4.ToString + "&" + ban2.ToString + "&"
            Case -1
                stemp4 = "-&" + ban2.ToString + "&"
            Case 0
                stemp4 = ""
            Case 1
                stemp4 = "+&" + ban2.ToString + "&"
            Case Is > 1
                stemp4 = "+" + kazu4.ToString + "&" + ban2.ToString + "&"
        End Select

        ' stemp1 always leads, and the other three take one of three orders, in each of which
        ' stemp3 comes before stemp4.
        Select Case rnd.Next(0, 3)
            Case 0
                tougou = stemp1 + stemp2 + stemp3 + stemp4
            Case 1
                tougou = stemp1 + stemp3 + stemp2 + stemp4
            Case 2
                tougou = stemp1 + stemp3 + stemp4 + stemp2
        End Select
        isuu1 = kazu1.ToString
        isuu3 = kazu3.ToString
        If kazu2 > 0 Then
            isuu2 = "+" + kazu2.ToString
        Else
            isuu2 = kazu2.ToString
        End If
        If kazu4 > 0 Then
            isuu4 = "+" + kazu4.ToString
        Else
            isuu4 = kazu4.ToString
        End If

        ' kotae1 and bantas1 are the combined coefficients on ban1 and ban2.
        kotae1 = kazu1 + kazu2
        bantas1 = kazu3 + kazu4

        ' With ban2 smaller, its sum leads. If that sum is 0, the ban1 sum is written alone, and
        ' "0" results only when both cancel. Example: ban1 = 5, ban2 = 3 and coefficients 2, −2,
        ' 4, 1 give bantas1 5 and kotae1 0, so the answer is "5&3&".
        If ban1 > ban2 Then

            Select Case bantas1
                Case Is < -1
                    hyouzi = bantas1.ToString + "&" + ban2.ToString + "&"
                Case -1
                    hyouzi = "-&" + ban2.ToString + "&"
                Case 0
                    hyouzi = ""
                Case 1
                    hyouzi = "&" + ban2.ToString + "&"
                Case Is > 1
                    hyouzi = bantas1.ToString + "&" + ban2.ToString + "&"
            End Select

            If bantas1 = 0 Then

                Select Case kotae1
                    Case Is < -1
                        hyouzi = kotae1.ToString + "&" + ban1.ToString + "&"
                    Case -1
                        hyouzi = "-&" + ban1.ToString + "&"
                    Case 0
                        hyouzi = "0"
                    Case 1
                        hyouzi = "&" + ban1.ToString + "&"
                    Case Is > 1
                        hyouzi = kotae1.ToString + "&" + ban1.ToString + "&"
                End Select
            Else

                Select Case kotae1
                    Case Is < -1
                        hyouzi = hyouzi + kotae1.ToString + "&" + ban1.ToString + "&"
                    Case -1
                        hyouzi = hyouzi + "-&" + ban1.ToString + "&"
                    Case 0
                        hyouzi = hyouzi + ""
                    Case 1
                        hyouzi = hyouzi + "+&" + ban1.ToString + "&"
                    Case Is > 1
                        hyouzi = hyouzi + "+" + kotae1.ToString + "&" + ban1.ToString + "&"
                End Select

            End If
        Else
            ' Mirror case with ban1 smaller. A leading sum of 0 hands the front position to the
            ' ban2 sum, written with no plus sign.
            Select Case kotae1
                Case Is < -1
                    hyouzi = kotae1.ToString + "&" + ban1.ToString + "&"
                Case -1
                    hyouzi = "-&" + ban1.ToString + "&"
                Case 0
                    hyouzi = ""
                Case 1
                    hyouzi = "&" + ban1.ToString + "&"
                Case Is > 1
                    hyouzi = kotae1.ToString + "&" + ban1.ToString + "&"
            End Select

            If kotae1 = 0 Then

                Select Case bantas1
                    Case Is < -1
                        hyouzi = bantas1.ToString + "&" + ban2.ToString + "&"
                    Case -1
                        hyouzi = "-&" + ban2.ToString + "&"
                    Case 0
                        hyouzi = "0"
                    Case 1
                        hyouzi = "&" + ban2.ToString + "&"
                    Case Is > 1
                        hyouzi = bantas1.ToString + "&" + ban2.ToString + "&"
                End Select
            Else

                Select Case bantas1
                    Case Is < -1
                        hyouzi = hyouzi + bantas1.ToString + "&" + ban2.ToString + "&"
                    Case -1
                        hyouzi = hyouzi + "-&" + ban2.ToString + "&"
                    Case 0
                        hyouzi = hyouzi + ""
                    Case 1
                        hyouzi = hyouzi + "+&" + ban2.ToString + "&"
                    Case Is > 1
                        hyouzi = hyouzi + "+" + bantas1.ToString + "&" + ban2.ToString + "&"
                End Select

            End If

        End If

        monst0 = tougou
        mkota0 = hyouzi

        'ストローククロージングの変数
        stkota0 = "(" + isuu1 + isuu2 + ")&" + ban1.ToString + "&+(" + isuu3 + isuu4 + ")&" + ban2.ToString + "&"
        ' The working above brackets each radicand's coefficients, for example
        ' "(2-2)&5&+(4+1)&3&"; the answer follows as the second step.
        stkota1 = mkota0
        stkota2 = ""


    End Sub

    ''' <summary>
    ''' Shows √(k1²·n) ± √(k2²·n), so each radical must be simplified before combining. The answer
    ''' is (k1+k2)√n, and the working step lists the simplified terms.
    ''' </summary>
    Sub Mojis22() '2√2に関する計算(整数部分)(2,8とかの場合)
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim kazu1, kazu2, ban1 As Integer
        Dim stemp1 As String = ""
        Dim stemp2 As String = ""
        Dim tougou As String
        Dim hyouzi As String
        Dim isuu1 As String = ""
        Dim isuu2 As String = ""
        tougou = ""
        hyouzi = ""
        ' Next's upper bound is exclusive, so n comes from 2, 3, 5, 6, 7 or 10.
        Select Case rnd.Next(0, 6)
            Case 0
                ban1 = 2
            Case 1
                ban1 = 3
            Case 2
                ban1 = 5
            Case 3
                ban1 = 6
            Case 4
                ban1 = 7
            Case 5
                ban1 = 10
            Case 6
                ban1 = 11
            Case 7
                ban1 = 13
            Case 8
                ban1 = 14
            Case 9
                ban1 = 15
            Case 10
                ban1 = 17
            Case 11
                ban1 = 19
            Case 12
                ban1 = 21

        End Select

        ' Redraws until the two radicands differ, which means |k1| ≠ |k2|, and both stay below
        ' 150. For n = 10 this allows only |k| from 1 to 3.
        Do
            kazu1 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                kazu1 = -1 * kazu1
            End If
            kazu2 = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                kazu2 = -1 * kazu2
            End If

        Loop Until kazu1 * kazu1 * ban1 <> kazu2 * kazu2 * ban1 And kazu1 * kazu1 * ban1 < 150 And kazu2 * kazu2 * ban1 < 150

        ' Each term shows the radicand k²·n with only the sign of k. Example: k1 = 3, k2 = −2 and
        ' n = 2 give "&18&-&8&".
        If kazu1 < 0 Then
            stemp1 = "-&" + (kazu1 * kazu1 * ban1).ToString + "&"
        Else
            stemp1 = "&" + (kazu1 * kazu1 * ban1).ToString + "&"
        End If
        If kazu2 < 0 Then
            stemp2 = "-&" + (kazu2 * kazu2 * ban1).ToString + "&"
        Else
            stemp2 = "+&" + (kazu2 * kazu2 * ban1).ToString + "&"
        End If

        tougou = stemp1 + stemp2


        Dim kotae As Integer
        kotae = kazu1 + kazu2

        ' Continuing the example, 3 + (−2) = 1 gives "&2&", matching √18 − √8 = √2.
        Select Case kotae
            Case Is < -1
                hyouzi = kotae.ToString + "&" + ban1.ToString + "&"
            Case -1
                hyouzi = "-&" + ban1.ToString + "&"
            Case 0
                hyouzi = "0"
            Case 1
                hyouzi = "&" + ban1.ToString + "&"
            Case Is > 1
                hyouzi = kotae.ToString + "&" + ban1.ToString + "&"
        End Select

        monst0 = tougou
        mkota0 = hyouzi
        ' The working step writes each term simplified with its signed coefficient, "3&2&-2&2&"
        ' for the example, followed by the answer. Coefficients are never 0 after the draw above,
        ' so only the four listed cases arise.
        Select Case kazu1
            Case Is < -1
                isuu1 = kazu1.ToString + "&" + ban1.ToString + "&"
            Case -1
                isuu1 = "-&" + ban1.ToString + "&"
            Case 1
                isuu1 = "&" + ban1.ToString + "&"
            Case Is > 1
                isuu1 = kazu1.ToString + "&" + ban1.ToString + "&"
        End Select

        Select Case kazu2
            Case Is < -1
                isuu2 = kazu2.ToString + "&" + ban1.ToString + "&"
            Case -1
                isuu2 = "-&" + ban1.ToString + "&"
            Case 1
                isuu2 = "+&" + ban1.ToString + "&"
            Case Is > 1
                isuu2 = "+" + kazu2.ToString + "&" + ban1.ToString + "&"
        End Select
        'ストローククロージングの変数
        stkota0 = isuu1 + isuu2
        stkota1 = hyouzi
        stkota2 = ""


    End Sub

End Class
