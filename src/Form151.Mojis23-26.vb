' Generates randomized exercises that combine terms built as a squared coefficient times a
' radicand, and fills shared form fields with the problem, the final answer and intermediate step
' lines. Each Sub picks radicands from a fixed list and draws signed coefficients from -10..10,
' never 0. It rejects draws whose a*a*n products reach 100, then writes the products between
' Chr(38) delimiters. The answer sums the coefficients for each radicand and writes the group with
' the smaller radicand first. Mojis26 instead pairs one such term with a reduced fraction b/m on
' the same radicand.
Imports System.Drawing.FontStyle
Imports System.Math
Imports System.Data.OleDb

Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a three-term problem in which two terms share radicand n and one uses a different
    ''' radicand m, so the answer has at most two groups.
    ''' </summary>
    Sub Mojis23() '問題１～
        mkind0 = 1
        syoki()
        miti(1) = 2
        ' The prompt reads "Compute the following."; every Sub here sets it after the same mkind0,
        ' syoki and miti(1) sequence.
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer, b As Integer, n As Integer, m As Integer, x As Integer, y As Integer
        Dim ka1 As String, ka2 As String, ka3 As String
        Dim hyo0 As String
        Dim hyo1 As String
        Dim hyo2 As String
        Dim hyo3 As String
        Dim hyo4 As String
        Dim kot As String, kom As String
        Dim kot1 As String, kot2 As String, kot3 As String
        kot = ""
        kom = ""
        kot1 = ""
        kot2 = ""
        kot3 = ""

        ' Draws two different radicands; rnd.Next(0, 6) returns 0 to 5, so n and m come from 2, 3,
        ' 5, 6, 7 and 10.
        Do
            Select Case rnd.Next(0, 6)
                Case 0
                    n = 2
                Case 1
                    n = 3
                Case 2
                    n = 5
                Case 3
                    n = 6
                Case 4
                    n = 7
                Case 5
                    n = 10
                Case 6
                    n = 11
                Case 7
                    n = 13
                Case 8
                    n = 14
                Case 9
                    n = 15
                Case 10
                    n = 17
                Case 11
                    n = 19
                Case 12
                    n = 21
            End Select
            Select Case rnd.Next(0, 6)
                Case 0
                    m = 2
                Case 1
                    m = 3
                Case 2
                    m = 5
                Case 3
                    m = 6
                Case 4
                    m = 7
                Case 5
                    m = 10
                Case 6
                    m = 11
                Case 7
                    m = 13
                Case 8
                    m = 14
                Case 9
                    m = 15
                Case 10
                    m = 17
                Case 11
                    m = 19
                Case 12
                    m = 21
            End Select
        Loop While n = m
        ' Redraws until every displayed product a*a*n, b*b*n and y*y*m stays below 100. Each
        ' coefficient is 1..10 with a coin-flip sign, so it is never 0. With n = 10, for example,
        ' only |a| <= 3 passes (3*3*10 = 90).
        Do

            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            y = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                y = -1 * y
            End If

        Loop While Not (a * a * n < 100 And b * b * n < 100 And y * y * m < 100)
        ' The first term carries no leading plus, while later terms always carry an explicit sign.
        ' The sign comes from the coefficient and the product is always positive, e.g. a = -3, n =
        ' 2 gives -&18&.
        If a < 0 Then
            hyo0 = "-" & Chr(38) & (a * a * n).ToString & Chr(38)
        Else
            hyo0 = Chr(38) & (a * a * n).ToString & Chr(38)
        End If
        If b < 0 Then
            hyo1 = "-" & Chr(38) & (b * b * n).ToString & Chr(38)
        Else
            hyo1 = "+" & Chr(38) & (b * b * n).ToString & Chr(38)
        End If
        If y < 0 Then
            hyo2 = "-" & Chr(38) & (y * y * m).ToString & Chr(38)
        Else
            hyo2 = "+" & Chr(38) & (y * y * m).ToString & Chr(38)
        End If
        ' The m term is placed either last or between the two n terms, with equal chance.
        If rnd.Next(0, 2) < 1 Then
            kot = hyo0 + hyo1 + hyo2
        Else
            kot = hyo0 + hyo2 + hyo1
        End If
        ' x is the combined coefficient of radicand n. Example: n = 2, m = 3, a = 3, b = -1, y = 2
        ' gives the problem &18&-&2&+&12&, x = 2, and, since n < m, the answer 2&2&+2&3&.
        x = a + b

        ' The group with the smaller radicand is written first. When n > m the m group leads and
        ' the n group is appended with an explicit sign. When x = 0 (b = -a) the n group is
        ' dropped and only the m group remains.
        If n > m Then
            Select Case y
                Case Is < -1
                    kom = y.ToString & Chr(38) & m.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & m.ToString & Chr(38)
                Case Is = 0
                    kom = ""
                Case Is = 1
                    kom = Chr(38) & m.ToString & Chr(38)
                Case Is > 1
                    kom = y.ToString & Chr(38) & m.ToString & Chr(38)
            End Select
            Select Case x

                Case Is < -1
                    ' x.ToString already carries the minus sign for negatives, so only positive
                    ' values get an explicit plus. A coefficient of ±1 is written as the sign
                    ' alone.
                    kom = kom & x.ToString & Chr(38) & n.ToString & Chr(38)
                Case Is = -1
                    kom = kom & "-" & Chr(38) & n.ToString & Chr(38)
                Case Is = 0
                    kom = kom
                Case Is = 1
                    kom = kom & "+" & Chr(38) & n.ToString & Chr(38)
                Case Is > 1
                    kom = kom & "+" & x.ToString & Chr(38) & n.ToString & Chr(38)
            End Select
        Else
            ' Otherwise the n group leads, e.g. x = -1 becomes -&n& with no digit.
            Select Case x

                Case Is < -1
                    kom = x.ToString & Chr(38) & n.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & n.ToString & Chr(38)
                Case Is = 0
                    kom = ""
                Case Is = 1
                    kom = Chr(38) & n.ToString & Chr(38)
                Case Is > 1
                    kom = x.ToString & Chr(38) & n.ToString & Chr(38)
            End Select
            ' If the n group cancelled, the m group is written alone without a leading plus.
            If x = 0 Then
                Select Case y
                    Case Is < -1
                        kom = y.ToString & Chr(38) & m.ToString & Chr(38)
                    Case Is = -1
                        kom = "-" & Chr(38) & m.ToString & Chr(38)
                    Case Is = 0
                        kom = "0"
                    Case Is = 1
                        kom = Chr(38) & m.ToString & Chr(38)
                    Case Is > 1
                        kom = y.ToString & Chr(38) & m.ToString & Chr(38)
                End Select
            Else
                Select Case y
                    Case Is < -1
                        kom = kom & y.ToString & Chr(38) & m.ToString & Chr(38)
                    Case Is = -1
                        kom = kom & "-" & Chr(38) & m.ToString & Chr(38)
                    Case Is = 0
                        kom = "0"
                    Case Is = 1
                        kom = kom & "+" & Chr(38) & m.ToString & Chr(38)
                    Case Is > 1
                        kom = kom & "+" & y.ToString & Chr(38) & m.ToString & Chr(38)
                End Select
            End If

        End If
        ' Publishes the problem and the answer; the rest builds the step line with each term's
        ' coefficient pulled out of its radicand.
        monst0 = kot
        mkota0 = kom
        ' a, b and y are never 0, so these selects need no zero case; only the first term omits
        ' the plus.
        Select Case a
            Case Is < -1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot1 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot1 = Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        Select Case b
            Case Is < -1
                kot2 = b.ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot2 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot2 = "+" & Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot2 = "+" & b.ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        Select Case y
            Case Is < -1
                kot3 = y.ToString & Chr(38) & m.ToString & Chr(38)
            Case Is = -1
                kot3 = "-" & Chr(38) & m.ToString & Chr(38)
            Case Is = 1
                kot3 = "+" & Chr(38) & m.ToString & Chr(38)
            Case Is > 1
                kot3 = "+" & y.ToString & Chr(38) & m.ToString & Chr(38)
        End Select
        ' The step line always uses the order a, b, y. It equals the problem text only when every
        ' coefficient is ±1 (a*a*n then prints as n) and the problem used that same order. Nothing
        ' simplifies in that case, so the steps collapse to the answer alone.
        stkota0 = kot1 + kot2 + kot3
        stkota1 = kom
        stkota2 = ""
        If stkota0 = kot Then
            stkota0 = kom
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub
    ''' <summary>
    ''' Four-term version: two terms on radicand n (coefficients a, b) and two on m (x, z). y and c
    ''' hold the combined coefficients.
    ''' </summary>
    Sub Mojis24() '問題１～
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer, b As Integer, n As Integer, m As Integer, x As Integer, y As Integer, z As Integer, c As Integer
        Dim ka1 As String, ka2 As String, ka3 As String
        Dim hyo0 As String
        Dim hyo1 As String
        Dim hyo2 As String
        Dim hyo3 As String
        Dim hyo4 As String
        Dim kot As String, kom As String
        Dim kot1 As String, kot2 As String, kot3 As String, kot4 As String
        kot = ""
        kom = ""
        kot1 = ""
        kot2 = ""
        kot3 = ""
        kot4 = ""

        ' rnd.Next(0, 7) reaches all seven cases, so n and m are two distinct values from 2, 3, 5,
        ' 6, 7, 10 and 15.
        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    n = 2
                Case 1
                    n = 3
                Case 2
                    n = 5
                Case 3
                    n = 6
                Case 4
                    n = 7
                Case 5
                    n = 10
                Case 6
                    n = 15
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    m = 2
                Case 1
                    m = 3
                Case 2
                    m = 5
                Case 3
                    m = 6
                Case 4
                    m = 7
                Case 5
                    m = 10
                Case 6
                    m = 15
            End Select
        Loop While n = m
        ' Besides the below-100 limit, a = b and x = z are rejected, so the two terms on one
        ' radicand never print identically. Opposite signs stay allowed, so a combined coefficient
        ' can still be 0.
        Do

            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            x = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                x = -1 * x
            End If
            z = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                z = -1 * z
            End If

        Loop While Not (a * a * n < 100 And b * b * n < 100 And x * x * m < 100 And z * z * m < 100) Or a = b Or x = z
        If a < 0 Then
            hyo0 = "-" & Chr(38) & (a * a * n).ToString & Chr(38)
        Else
            hyo0 = Chr(38) & (a * a * n).ToString & Chr(38)
        End If
        If b < 0 Then
            hyo1 = "-" & Chr(38) & (b * b * n).ToString & Chr(38)
        Else
            hyo1 = "+" & Chr(38) & (b * b * n).ToString & Chr(38)
        End If
        If x < 0 Then
            hyo2 = "-" & Chr(38) & (x * x * m).ToString & Chr(38)
        Else
            hyo2 = "+" & Chr(38) & (x * x * m).ToString & Chr(38)
        End If
        If z < 0 Then
            hyo3 = "-" & Chr(38) & (z * z * m).ToString & Chr(38)
        Else
            hyo3 = "+" & Chr(38) & (z * z * m).ToString & Chr(38)
        End If
        ' hyo0 always leads and hyo3 always follows hyo2; only the position of hyo1 varies among
        ' the three orders.
        Select Case rnd.Next(0, 3)
            Case 0
                kot = hyo0 + hyo1 + hyo2 + hyo3
            Case 1
                kot = hyo0 + hyo2 + hyo1 + hyo3
            Case 2
                kot = hyo0 + hyo2 + hyo3 + hyo1
        End Select

        ' Example: n = 3, m = 2, a = 2, b = -5, x = 1, z = 3 gives y = -3 and c = 4. Since n > m
        ' the m group leads, giving 4&2&-3&3&.
        y = a + b
        c = x + z
        If n > m Then
            Select Case c
                Case Is < -1
                    kom = c.ToString & Chr(38) & m.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & m.ToString & Chr(38)
                Case Is = 0
                    kom = ""
                Case Is = 1
                    kom = Chr(38) & m.ToString & Chr(38)
                Case Is > 1
                    kom = c.ToString & Chr(38) & m.ToString & Chr(38)
            End Select
            ' When the leading group cancels, the other group is written alone without a plus, or
            ' 0 when both cancel.
            If c = 0 Then
                Select Case y
                    Case Is < -1
                        kom = y.ToString & Chr(38) & n.ToString & Chr(38)
                    Case Is = -1
                        kom = "-" & Chr(38) & n.ToString & Chr(38)
                    Case Is = 0
                        kom = "0"
                    Case Is = 1
                        kom = Chr(38) & n.ToString & Chr(38)
                    Case Is > 1
                        kom = y.ToString & Chr(38) & n.ToString & Chr(38)
                End Select
            Else
                Select Case y
                    Case Is < -1
                        kom = kom & y.ToString & Chr(38) & n.ToString & Chr(38)
                    Case Is = -1
                        kom = kom & "-" & Chr(38) & n.ToString & Chr(38)
                    Case Is = 0
                        kom = kom
                    Case Is = 1
                        kom = kom & "+" & Chr(38) & n.ToString & Chr(38)
                    Case Is > 1
                        kom = kom & "+" & y.ToString & Chr(38) & n.ToString & Chr(38)
                End Select
            End If

        Else
            Select Case y
                Case Is < -1
                    kom = y.ToString & Chr(38) & n.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & n.ToString & Chr(38)
                Case Is = 0
                    kom = ""
                Case Is = 1
                    kom = Chr(38) & n.ToString & Chr(38)
                Case Is > 1
                    kom = y.ToString & Chr(38) & n.ToString & Chr(38)
            End Select
            ' Mirror of the branch above with the n group leading: y = 0 leaves only the c group,
            ' and both zero gives 0.
            If y = 0 Then
                Select Case c
                    Case Is < -1
                        kom = c.ToString & Chr(38) & m.ToString & Chr(38)
                    Case Is = -1
                        kom = "-" & Chr(38) & m.ToString & Chr(38)
                    Case Is = 0
                        kom = "0"
                    Case Is = 1
                        kom = Chr(38) & m.ToString & Chr(38)
                    Case Is > 1
                        kom = c.ToString & Chr(38) & m.ToString & Chr(38)
                End Select
            Else
                Select Case c
                    Case Is < -1
                        kom = kom & c.ToString & Chr(38) & m.ToString & Chr(38)
                    Case Is = -1
                        kom = kom & "-" & Chr(38) & m.ToString & Chr(38)
                    Case Is = 0
                        kom = kom
                    Case Is = 1
                        kom = kom & "+" & Chr(38) & m.ToString & Chr(38)
                    Case Is > 1
                        kom = kom & "+" & c.ToString & Chr(38) & m.ToString & Chr(38)
                End Select
            End If
        End If
        monst0 = kot
        mkota0 = kom
        Select Case a
            Case Is < -1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot1 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot1 = Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        Select Case b
            Case Is < -1
                kot2 = b.ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot2 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot2 = "+" & Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot2 = "+" & b.ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        Select Case x
            Case Is < -1
                kot3 = x.ToString & Chr(38) & m.ToString & Chr(38)
            Case Is = -1
                kot3 = "-" & Chr(38) & m.ToString & Chr(38)
            Case Is = 1
                kot3 = "+" & Chr(38) & m.ToString & Chr(38)
            Case Is > 1
                kot3 = "+" & x.ToString & Chr(38) & m.ToString & Chr(38)
        End Select
        Select Case z
            Case Is < -1
                kot4 = z.ToString & Chr(38) & m.ToString & Chr(38)
            Case Is = -1
                kot4 = "-" & Chr(38) & m.ToString & Chr(38)
            Case Is = 1
                kot4 = "+" & Chr(38) & m.ToString & Chr(38)
            Case Is > 1
                kot4 = "+" & z.ToString & Chr(38) & m.ToString & Chr(38)
        End Select
        ' Matches the problem text only for order case 0 with all four coefficients ±1.
        stkota0 = kot1 + kot2 + kot3 + kot4
        stkota1 = kom
        stkota2 = ""
        If stkota0 = kot Then
            stkota0 = kom
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub
    ''' <summary>
    ''' Like Mojis24, but the second term on each radicand gets a printed multiplier g or h. Its
    ''' contribution to the combined coefficient is therefore b*g or z*h rather than b or z.
    ''' </summary>
    Sub Mojis25() '問題１～
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer, b As Integer, n As Integer, m As Integer, x As Integer, y As Integer, z As Integer, c As Integer, g As Integer, h As Integer
        Dim ka1 As String, ka2 As String, ka3 As String
        Dim hyo0 As String
        Dim hyo1 As String
        Dim hyo2 As String
        Dim hyo3 As String
        Dim hyo4 As String
        Dim hyo5 As String
        Dim hyo6 As String
        Dim hyo7 As String
        Dim kot As String, kom As String
        Dim kot1 As String, kot2 As String, kot3 As String, kot4 As String
        hyo0 = ""
        hyo1 = ""
        hyo2 = ""
        hyo3 = ""
        hyo4 = ""
        hyo5 = ""
        kot = ""
        kom = ""
        kot1 = ""
        kot2 = ""
        kot3 = ""
        kot4 = ""

        Do
            Select Case rnd.Next(0, 7)
                Case 0
                    n = 2
                Case 1
                    n = 3
                Case 2
                    n = 5
                Case 3
                    n = 6
                Case 4
                    n = 7
                Case 5
                    n = 10
                Case 6
                    n = 15
            End Select
            Select Case rnd.Next(0, 7)
                Case 0
                    m = 2
                Case 1
                    m = 3
                Case 2
                    m = 5
                Case 3
                    m = 6
                Case 4
                    m = 7
                Case 5
                    m = 10
                Case 6
                    m = 15
            End Select
        Loop While n = m
        Do

            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            x = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                x = -1 * x
            End If
            z = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                z = -1 * z
            End If

        Loop While Not (a * a * n < 100 And b * b * n < 100 And x * x * m < 100 And z * z * m < 100) Or a = b Or x = z
        ' g and h are drawn from 1..6 and kept different; a multiplier of 1 is not printed.
        Do
            g = rnd.Next(1, 7)
            h = rnd.Next(1, 7)
        Loop While g = h
        If a < 0 Then
            hyo0 = "-" & Chr(38) & (a * a * n).ToString & Chr(38)
        Else
            hyo0 = Chr(38) & (a * a * n).ToString & Chr(38)
        End If
        If b < 0 Then
            If g = 1 Then
                hyo1 = "-" & Chr(38) & (b * b * n).ToString & Chr(38)
            Else
                ' The multiplier stands before the product. For example, b = -2, g = 3, n = 5
                ' renders -3&20&, which contributes -6 to the n coefficient.
                hyo1 = "-" & g.ToString & Chr(38) & (b * b * n).ToString & Chr(38)
            End If
        Else
            If g = 1 Then
                hyo1 = "+" & Chr(38) & (b * b * n).ToString & Chr(38)
            Else
                hyo1 = "+" & g.ToString & Chr(38) & (b * b * n).ToString & Chr(38)
            End If
        End If
        If x < 0 Then
            hyo2 = "-" & Chr(38) & (x * x * m).ToString & Chr(38)
        Else
            hyo2 = "+" & Chr(38) & (x * x * m).ToString & Chr(38)
        End If
        If z < 0 Then
            If h = 1 Then
                hyo3 = "-" & Chr(38) & (z * z * m).ToString & Chr(38)
            Else
                hyo3 = "-" & h.ToString & Chr(38) & (z * z * m).ToString & Chr(38)
            End If
        Else
            If h = 1 Then
                hyo3 = "+" & Chr(38) & (z * z * m).ToString & Chr(38)
            Else
                hyo3 = "+" & h.ToString & Chr(38) & (z * z * m).ToString & Chr(38)
            End If
        End If
        ' Same three orders as Mojis24: hyo0 first, hyo3 after hyo2, and hyo1 moving.
        Select Case rnd.Next(0, 3)
            Case 0
                kot = hyo0 + hyo1 + hyo2 + hyo3
            Case 1
                kot = hyo0 + hyo2 + hyo1 + hyo3
            Case 2
                kot = hyo0 + hyo2 + hyo3 + hyo1
        End Select
        ' Example: a = 1, b = -2, g = 3, n = 5 gives y = 1 + (-6) = -5, so the n group reads
        ' -5&5&.
        y = a + b * g
        c = x + z * h
        If n > m Then
            Select Case c
                Case Is < -1
                    kom = c.ToString & Chr(38) & m.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & m.ToString & Chr(38)
                Case Is = 0
                    kom = ""
                Case Is = 1
                    kom = Chr(38) & m.ToString & Chr(38)
                Case Is > 1
                    kom = c.ToString & Chr(38) & m.ToString & Chr(38)
            End Select
            If c = 0 Then
                Select Case y
                    Case Is < -1
                        kom = y.ToString & Chr(38) & n.ToString & Chr(38)
                    Case Is = -1
                        kom = "-" & Chr(38) & n.ToString & Chr(38)
                    Case Is = 0
                        kom = "0"
                    Case Is = 1
                        kom = Chr(38) & n.ToString & Chr(38)
                    Case Is > 1
                        kom = y.ToString & Chr(38) & n.ToString & Chr(38)
                End Select
            Else
                Select Case y
                    Case Is < -1
                        kom = kom & y.ToString & Chr(38) & n.ToString & Chr(38)
                    Case Is = -1
                        kom = kom & "-" & Chr(38) & n.ToString & Chr(38)
                    Case Is = 0
                        kom = kom
                    Case Is = 1
                        kom = kom & "+" & Chr(38) & n.ToString & Chr(38)
                    Case Is > 1
                        kom = kom & "+" & y.ToString & Chr(38) & n.ToString & Chr(38)
                End Select
            End If

        Else
            ' Branch with n < m: the n group leads, and the m group is appended or stands alone
            ' when y is 0.
            Select Case y
                Case Is < -1
                    kom = y.ToString & Chr(38) & n.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & n.ToString & Chr(38)
                Case Is = 0
                    kom = ""
                Case Is = 1
                    kom = Chr(38) & n.ToString & Chr(38)
                Case Is > 1
                    kom = y.ToString & Chr(38) & n.ToString & Chr(38)
            End Select
            If y = 0 Then
                Select Case c
                    Case Is < -1
                        kom = c.ToString & Chr(38) & m.ToString & Chr(38)
                    Case Is = -1
                        kom = "-" & Chr(38) & m.ToString & Chr(38)
                    Case Is = 0
                        kom = "0"
                    Case Is = 1
                        kom = Chr(38) & m.ToString & Chr(38)
                    Case Is > 1
                        kom = c.ToString & Chr(38) & m.ToString & Chr(38)
                End Select
            Else
                Select Case c
                    Case Is < -1
                        kom = kom & c.ToString & Chr(38) & m.ToString & Chr(38)
                    Case Is = -1
                        kom = kom & "-" & Chr(38) & m.ToString & Chr(38)
                    Case Is = 0
                        kom = kom
                    Case Is = 1
                        kom = kom & "+" & Chr(38) & m.ToString & Chr(38)
                    Case Is > 1
                        kom = kom & "+" & c.ToString & Chr(38) & m.ToString & Chr(38)
                End Select
            End If
        End If

        monst0 = kot
        mkota0 = kom
        Select Case a
            Case Is < -1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot1 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot1 = Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        ' The step line prints the folded coefficient b*g, e.g. -6&5& for the example above, so
        ' the multiplier no longer appears separately.
        Select Case b * g
            Case Is < -1
                kot2 = (b * g).ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot2 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot2 = "+" & Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot2 = "+" & (b * g).ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        Select Case x
            Case Is < -1
                kot3 = x.ToString & Chr(38) & m.ToString & Chr(38)
            Case Is = -1
                kot3 = "-" & Chr(38) & m.ToString & Chr(38)
            Case Is = 1
                kot3 = "+" & Chr(38) & m.ToString & Chr(38)
            Case Is > 1
                kot3 = "+" & x.ToString & Chr(38) & m.ToString & Chr(38)
        End Select
        Select Case z * h
            Case Is < -1
                kot4 = (z * h).ToString & Chr(38) & m.ToString & Chr(38)
            Case Is = -1
                kot4 = "-" & Chr(38) & m.ToString & Chr(38)
            Case Is = 1
                kot4 = "+" & Chr(38) & m.ToString & Chr(38)
            Case Is > 1
                kot4 = "+" & (z * h).ToString & Chr(38) & m.ToString & Chr(38)
        End Select
        stkota0 = kot1 + kot2 + kot3 + kot4
        stkota1 = kom
        stkota2 = ""
        ' With |a|, |b|, |x| and |z| all 1 and order case 0, the multiplied terms print the same
        ' in both strings. The step line then reproduces the problem and collapses to the answer.
        If stkota0 = kot Then
            stkota0 = kom
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub
    ''' <summary>
    ''' Two-term version: a term a*a*n between Chr(38) delimiters plus a second term built from a
    ''' reduced fraction b/m on the same n. The answer is the single coefficient a + b/m on n,
    ''' reduced.
    ''' </summary>
    Sub Mojis26() '問題27
        mkind0 = 1
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer, b As Integer, n As Integer, m As Integer, x As Integer, y As Integer, z As Integer, c As Integer, g As Integer, h As Integer
        Dim ka1 As String, ka2 As String, ka3 As String
        Dim hyo0 As String
        Dim hyo1 As String
        Dim hyo2 As String
        Dim hyo3 As String
        Dim hyo4 As String
        Dim hyo5 As String
        Dim hyo6 As String
        Dim hyo7 As String
        Dim kot As String, kom As String
        Dim kot1 As String, kot2 As String, kot3 As String, kot4 As String
        hyo0 = ""
        hyo1 = ""
        hyo2 = ""
        hyo3 = ""
        hyo4 = ""
        hyo5 = ""
        kot = ""
        kom = ""
        kot1 = ""
        kot2 = ""
        kot3 = ""
        kot4 = ""

        ' rnd.Next(0, 8) reaches all eight cases, so n comes from 2, 3, 5, 6, 7, 10, 14 and 15.
        Select Case rnd.Next(0, 8)
            Case 0
                n = 2
            Case 1
                n = 3
            Case 2
                n = 5
            Case 3
                n = 6
            Case 4
                n = 7
            Case 5
                n = 10
            Case 6
                n = 14
            Case 7
                n = 15
        End Select

        ' Same below-100 limit on a*a*n as the other Subs; a is never 0.
        Do
            a = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
        Loop While Not a * a * n < 100
        ' Draws a signed numerator b and a denominator m in 1..10 and reduces b/m. Because m <=
        ' 10, keeping the last common divisor from 1..10 yields their greatest common divisor, so
        ' the / divisions are exact.
        Do
            b = rnd.Next(1, 11)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            m = rnd.Next(1, 11)
            x = b
            y = m
            Dim temp As Integer
            temp = 1
            For i = 1 To 10
                If x Mod i = 0 And y Mod i = 0 Then
                    temp = i
                End If
            Next
            b = x / temp
            m = y / temp
        Loop Until Not y = 1 And Math.Abs(b * n) < 100

        ' a is never 0, so the first term gets a minus only when a is negative and no sign
        ' otherwise.
        If a < 0 Then
            hyo0 = "-" & Chr(38) & (a * a * n).ToString & Chr(38)
        Else
            hyo0 = Chr(38) & (a * a * n).ToString & Chr(38)
        End If
        ' The displayed second term uses n*b over m, reduced the same way. m <= 10 keeps the
        ' divisor scan exact even though n*b can exceed 10. Example: n = 2, b = 1, m = 2 reduces
        ' 2/2 to 1/1 and takes the y = 1 form.
        x = n * b
        y = m
        Dim temph As Integer
        temph = 1
        For i = 1 To 10
            If x Mod i = 0 And y Mod i = 0 Then
                temph = i
            End If
        Next
        x = x / temph
        y = y / temph
        ' The markup depends on whether the denominator reduced to 1 and on whether n has one
        ' digit. The absolute value is written because the sign is prefixed separately below.
        If y = 1 Then
            If n.ToString.Length = 1 Then
                hyo1 = "Þ#" & System.Math.Abs(x).ToString & "/" & "ß" & n.ToString & "#Ý"
            Else

                hyo1 = "Þ#" & System.Math.Abs(x).ToString & "/" & "á" & n.ToString & "#Ý"
            End If

        Else
            If n.ToString.Length = 1 Then
                hyo1 = "Þ#" & System.Math.Abs(x).ToString & "/" & y.ToString & "ß" & n.ToString & "#Ý"
            Else

                hyo1 = "Þ#" & System.Math.Abs(x).ToString & "/" & y.ToString & "á" & n.ToString & "#Ý"
            End If

        End If

        ' The sign follows b, since n and the divisor are positive.
        If x < 0 Then
            hyo1 = "-" & hyo1
        Else
            hyo1 = "+" & hyo1
        End If
        kot = hyo0 + hyo1

        ' Combines a + b/m over the common denominator m as x = a*m + b, then reduces. Example: a
        ' = 3, b = 1, m = 2, n = 2 gives 7/2, rendered as #7√2/2#.
        x = a * m + b
        y = m

        Dim temphg As Integer
        temphg = 1
        For i = 1 To 10
            If x Mod i = 0 And y Mod i = 0 Then
                temphg = i
            End If
        Next
        x = x / temphg
        y = y / temphg
        ' With denominator 1 the answer uses the Chr(38) form of the integer exercises. x = 0 also
        ' lands here, because every divisor up to m divides 0, so y reduces to 1 and the answer is
        ' 0.
        If y = 1 Then
            Select Case x
                Case Is < -1
                    kom = x.ToString & Chr(38) & n.ToString & Chr(38)
                Case Is = -1
                    kom = "-" & Chr(38) & n.ToString & Chr(38)
                Case Is = 0
                    kom = "0"
                Case Is = 1
                    kom = Chr(38) & n.ToString & Chr(38)
                Case Is > 1
                    kom = x.ToString & Chr(38) & n.ToString & Chr(38)
            End Select
        Else
            ' A fractional answer puts the sign outside the # marks and the absolute numerator
            ' inside; a numerator of ±1 is not printed.
            Select Case x
                Case Is < -1
                    kom = "-#" & System.Math.Abs(x).ToString & "√" & n.ToString & "/" & y.ToString & "#"
                Case Is = -1
                    kom = "-" & "#√" & n.ToString & "/" & y.ToString & "#"
                Case Is = 0
                    kom = "0"
                Case Is = 1
                    kom = "#" & "√" & n.ToString & "/" & y.ToString & "#"
                Case Is > 1
                    kom = "#" & System.Math.Abs(x).ToString & "√" & n.ToString & "/" & y.ToString & "#"
            End Select
        End If
        monst0 = kot
        mkota0 = kom
        Select Case a
            Case Is < -1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
            Case Is = -1
                kot1 = "-" & Chr(38) & n.ToString & Chr(38)
            Case Is = 1
                kot1 = Chr(38) & n.ToString & Chr(38)
            Case Is > 1
                kot1 = a.ToString & Chr(38) & n.ToString & Chr(38)
        End Select
        ' The step line writes a followed by b/m in # fraction form, or as a plain signed
        ' coefficient when m reduced to 1.
        If m = 1 Then
            Select Case b
                Case Is < -1
                    kot2 = b.ToString & Chr(38) & n.ToString & Chr(38)
                Case Is = -1
                    kot2 = "-" & Chr(38) & n.ToString & Chr(38)
                Case Is = 1
                    kot2 = "+" & Chr(38) & n.ToString & Chr(38)
                Case Is > 1
                    kot2 = "+" & b.ToString & Chr(38) & n.ToString & Chr(38)
            End Select
        Else
            If b < 0 Then
                kot2 = "-" & "#" & System.Math.Abs(b).ToString & "/" & m.ToString & "#" & Chr(38) & n.ToString & Chr(38)
            Else
                kot2 = "+" & "#" & System.Math.Abs(b).ToString & "/" & m.ToString & "#" & Chr(38) & n.ToString & Chr(38)
            End If
        End If

        stkota0 = kot1 + kot2
        stkota1 = kom
        stkota2 = ""
        ' As in the other Subs, an exact match with the problem text drops the step lines and
        ' leaves only the answer.
        If stkota0 = kot Then
            stkota0 = kom
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub
End Class
