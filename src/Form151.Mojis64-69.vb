' Six routines each build one random quadratic-equation exercise with integer roots and write it
' into fields shared with the rest of the form. Each one sets mkind0 and miti(1) to 4, calls syoki
' before writing anything, puts the same Japanese prompt in monst(0) and picks x, y or a as the
' unknown. It then draws nonzero integers from ±1..9 with rnd, redrawing until its constraints
' hold. From those integers it writes the equation text to monst0, the two roots as "v=r1, v=r2"
' to mkota0, and the working to stkota0 through stkota3. In all of these strings a "^" written
' after a letter or bracket marks a square, which the worked numbers below bear out.
Partial Public Class Form151
    Inherits Form

    ''' <summary>
    ''' Poses v^ + (v+s)^ = c, with s = mo+mo2 and c = mo²+mo2², so the roots are -mo and -mo2.
    ''' Example: mo=2, mo2=-5 gives s=-3 and c=29, so the problem is "x^+(x-3)^=29" and the answer
    ''' is "x=-2, x=5". The check at x=-2 is 4+25=29.
    ''' </summary>
    Sub Mojis64()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim mo, mo2, mok2, mok3 As Integer
        Dim kmo, kmo2, kmo3, k1, k2, k3, k5, k6 As String
        kmo = ""
        kmo2 = ""
        kmo3 = ""
        k1 = ""
        k2 = ""
        k3 = ""
        k5 = ""
        k6 = ""

        ' rnd.Next(0, 3) returns 0, 1 or 2, so each letter is reachable.
        Select Case rnd.Next(0, 3)
            Case 0
                kmo = "x"
            Case 1
                kmo = "y"
            Case 2
                kmo = "a"
        End Select

        ' Next(1, 10) yields 1..9, and the coin flip makes it negative half the time. The loop
        ' rejects mo+mo2=0, which would drop the bracket's shift, and mo=mo2, which would give a
        ' double root.
        Do
            mo = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then mo = -1 * mo
            mo2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then mo2 = -1 * mo2
        Loop While mo + mo2 = 0 Or mo = mo2

        mok2 = mo + mo2
        Select Case True
            Case mok2 < 0
                kmo2 = mok2.ToString
            Case mok2 = 0
                kmo2 = ""
            Case mok2 > 0
                kmo2 = "+" & mok2.ToString
        End Select
        ' s² - 2·mo·mo2 equals mo²+mo2². With mo=2 and mo2=-5 this is 9+20=29.
        mok3 = (mo + mo2) * (mo + mo2) - 2 * mo * mo2
        kmo3 = mok3.ToString
        k2 = kmo & "^+(" & kmo & kmo2 & ")^=" & kmo3
        ' The roots are the negated draws, because substituting v=-mo makes v+s equal to mo2.
        k3 = kmo & "=" & (-1 * mo).ToString & ", " & kmo & "=" & (-1 * mo2).ToString
        monst0 = k2
        mkota0 = k3

        ' This is the linear term of the expansion 2v²+2sv+s²-c, with a coefficient of ±1 shown as
        ' a signed bare letter. For the example, 2s=-6 gives "-6x".
        Select Case True
            Case 2 * (mo + mo2) < -1
                k6 = (2 * (mo + mo2)).ToString & kmo
            Case 2 * (mo + mo2) = -1
                k6 = "-" & kmo
            Case 2 * (mo + mo2) = 0
                k6 = ""
            Case 2 * (mo + mo2) = 1
                k6 = "+" & kmo
            Case 2 * (mo + mo2) > 1
                k6 = "+" & (2 * (mo + mo2)).ToString & kmo
        End Select

        ' Moves c to the left side with its sign flipped, so c=29 becomes "-29".
        Select Case True
            Case mok3 < 0
                k5 = "+" & (-1 * mok3).ToString
            Case mok3 = 0
                k5 = ""
            Case mok3 > 0
                k5 = "-" & mok3.ToString
        End Select

        ' Expanded step, e.g. "2x^-6x+9-29=0".
        stkota0 = "2" & kmo & "^" & k6 & "+" & ((mo + mo2) * (mo + mo2)).ToString & k5 & "=0"

        'mo、mo2を足すか引くか
        If mo < 0 Then
            k6 = mo.ToString
        Else
            k6 = "+" & mo.ToString
        End If
        If mo2 < 0 Then
            k5 = mo2.ToString
        Else
            k5 = "+" & mo2.ToString
        End If

        stkota1 = "2(" & kmo & k6 & ")(" & kmo & k5 & ")=0"

        ' The last step repeats the answer, and stkota3 is left empty for this kind.
        stkota2 = k3
        stkota3 = ""

    End Sub
    ''' <summary>
    ''' Poses a substitution problem with X = (v+m0): X^ + (m01+m02)X + m01·m02 = 0, whose roots are
    ''' v = -m01-m0 and v = -m02-m0. Example: m01=2, m02=-5, m0=3 gives "(x+3)^-3(x+3)-10=0" with
    ''' answer "x=-5, x=2".
    ''' </summary>
    Sub Mojis65()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim m0, m01, m02, m04, m05 As Integer
        Dim k, k0, k02, k04, k041, k05, k06 As String
        Dim bm01 As Boolean = False
        Dim bm02 As Boolean = False

        k = ""
        k0 = ""
        k02 = ""
        k04 = ""
        k05 = ""
        k041 = ""
        k06 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                k = "x"
            Case 1
                k = "y"
            Case 2
                k = "a"
        End Select

        '問題式
        Do
            ' Redraws until the roots differ and their sum m04 is nonzero, so the middle X term is
            ' always written.
            m01 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m01 = -1 * m01
            m02 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m02 = -1 * m02

        Loop While m01 = m02 Or m01 + m02 = 0

        ' m0 is nonzero, so k0 always shows a signed shift such as "(x+3)".
        m0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then m0 = -1 * m0
        Select Case True
            Case m0 < 0
                k02 = m0.ToString 'x+()を表示
            Case m0 = 0
                k02 = ""
            Case m0 > 0
                k02 = "+" & m0.ToString
        End Select
        k0 = "(" & k & k02 & ")"
        k05 = k0 & "^"
        m04 = m01 + m02

        ' A coefficient of ±1 is written as a signed bare bracket rather than "1(x+3)".
        Select Case True
            Case m04 < -1
                k05 &= m04.ToString & k0
            Case m04 = -1
                k05 &= "-" & k0
            Case m04 = 0
                k05 &= ""
            Case m04 = 1
                k05 &= "+" & k0
            Case m04 > 1
                k05 &= "+" & m04.ToString & k0
        End Select

        ' m05 is nonzero because both roots are. With m04 nonzero here, the Else branch writes a
        ' positive constant with an explicit "+".
        m05 = m01 * m02

        If m04 = 0 Then
            Select Case m05
                Case < 0
                    k05 &= m05.ToString
                Case = 0
                    k05 &= ""

                Case > 0
                    k05 &= m05.ToString
            End Select

        Else
            Select Case m05
                Case < 0
                    k05 &= m05.ToString
                Case = 0
                    k05 &= ""
                Case > 0
                    k05 &= "+" & m05.ToString
            End Select
        End If
        k05 &= "=0"

        ' Subtracting m0 undoes the substitution. In the example, X=-2 and X=5 become x=-5 and
        ' x=2.
        k06 = k & "=" & (-1 * m01 - 1 * m0).ToString & ", " & k & "=" & (-1 * m02 - 1 * m0).ToString
        monst0 = k05
        mkota0 = k06

        'stkota0
        '{(X+x1)}{(X+x2)}の表示
        If m01 < 0 Then
            k04 = m01.ToString
        Else
            k04 = "+" & m01.ToString
        End If
        If m02 < 0 Then
            k041 = m02.ToString
        Else
            k041 = "+" & m02.ToString
        End If
        stkota0 = "{" & k0 & k04 & "}{" & k0 & k041 & "}=0"

        'stkota1
        'm01からm0を引くか足すか
        Select Case True
            ' Folds m0 into each factor. A zero sum leaves only the letter, so a factor reads "x"
            ' instead of "(x+0)". Example: 3+2 and 3-5 give "(x+5)(x-2)=0".
            Case m0 + m01 < 0
                k04 = "(" & k & (m0 + m01).ToString & ")"
            Case m0 + m01 = 0
                k04 = "" & k & ""
            Case m0 + m01 > 0
                k04 = "(" & k & "+" & (m0 + m01).ToString & ")"
        End Select

        'm02からm0を引くか足すか
        Select Case True
            Case m0 + m02 < 0
                k041 = "(" & k & (m0 + m02).ToString & ")"
            Case m0 + m02 = 0
                k041 = "" & k & ""
            Case m0 + m02 > 0
                k041 = "(" & k & "+" & (m0 + m02).ToString & ")"
        End Select

        stkota1 = (k04 & k041 & "=0")

        stkota2 = k06
        stkota3 = ""


    End Sub
    ''' <summary>
    ''' This has the same layout as Mojis65, but the loop exits only when m02 = -m01, so the
    ''' equation is always (v+m0)^ - m01² = 0. Example: m01=4, m02=-4, m0=-2 gives "(x-2)^-16=0"
    ''' with answer "x=-2, x=6".
    ''' </summary>
    Sub Mojis66()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim m0, m01, m02, m04, m05 As Integer
        Dim k, k0, k02, k04, k041, k05, k06 As String
        Dim bm01 As Boolean = False
        Dim bm02 As Boolean = False

        k = ""
        k0 = ""
        k02 = ""
        k04 = ""
        k05 = ""
        k041 = ""
        k06 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                k = "x"
            Case 1
                k = "y"
            Case 2
                k = "a"
        End Select

        '問題式
        Do
            ' The condition keeps redrawing while the sum is nonzero. Together with m01≠m02, this
            ' forces opposite nonzero roots.
            m01 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m01 = -1 * m01
            m02 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m02 = -1 * m02

        Loop While m01 = m02 Or m01 + m02 <> 0

        m0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then m0 = -1 * m0
        Select Case True
            Case m0 < 0
                k02 = m0.ToString 'x+()を表示
            Case m0 = 0
                k02 = ""
            Case m0 > 0
                k02 = "+" & m0.ToString
        End Select
        k0 = "(" & k & k02 & ")"
        k05 = k0 & "^"
        ' m04 is always 0 here, so no X term is appended.
        m04 = m01 + m02

        Select Case True
            Case m04 < -1
                k05 &= m04.ToString & k0
            Case m04 = -1
                k05 &= "-" & k0
            Case m04 = 0
                k05 &= ""
            Case m04 = 1
                k05 &= "+" & k0
            Case m04 > 1
                k05 &= "+" & m04.ToString & k0
        End Select

        m05 = m01 * m02

        ' m05 = -m01² is always negative, so its own minus sign joins it to the squared bracket,
        ' as in "-16".
        If m04 = 0 Then
            Select Case m05
                Case < 0
                    k05 &= m05.ToString
                Case = 0
                    k05 &= ""

                Case > 0
                    k05 &= m05.ToString
            End Select

        Else
            Select Case m05
                Case < 0
                    k05 &= m05.ToString
                Case = 0
                    k05 &= ""
                Case > 0
                    k05 &= "+" & m05.ToString
            End Select
        End If
        k05 &= "=0"

        ' With m0=-2 and X=±4, the roots are -4+2=-2 and 4+2=6.
        k06 = k & "=" & (-1 * m01 - 1 * m0).ToString & ", " & k & "=" & (-1 * m02 - 1 * m0).ToString
        monst0 = k05
        mkota0 = k06

        'stkota0
        '{(X+x1)}{(X+x2)}の表示
        If m01 < 0 Then
            k04 = m01.ToString
        Else
            k04 = "+" & m01.ToString
        End If
        If m02 < 0 Then
            k041 = m02.ToString
        Else
            k041 = "+" & m02.ToString
        End If
        ' For the example this gives "{(x-2)+4}{(x-2)-4}=0".
        stkota0 = "{" & k0 & k04 & "}{" & k0 & k041 & "}=0"

        'stkota1
        'm01からm0を引くか足すか
        Select Case True
            Case m0 + m01 < 0
                k04 = "(" & k & (m0 + m01).ToString & ")"
            Case m0 + m01 = 0
                k04 = "" & k & ""
            Case m0 + m01 > 0
                k04 = "(" & k & "+" & (m0 + m01).ToString & ")"
        End Select

        'm02からm0を引くか足すか
        Select Case True
            Case m0 + m02 < 0
                k041 = "(" & k & (m0 + m02).ToString & ")"
            Case m0 + m02 = 0
                k041 = "" & k & ""
            Case m0 + m02 > 0
                k041 = "(" & k & "+" & (m0 + m02).ToString & ")"
        End Select

        ' For the example this gives "(x+2)(x-6)=0". When m0 = -m01 the first factor is just the
        ' letter, giving a form like "x(x-6)=0".
        stkota1 = (k04 & k041 & "=0")

        stkota2 = k06
        stkota3 = ""
    End Sub
    ''' <summary>
    ''' Poses (v+m03)(v+m04) = m07(±v+q), which rearranges to (v+m01)(v+m02)=0. Example: m01=1,
    ''' m02=2, m03=6, m04=-1 gives m07=2 and "(x+6)(x-1)=2(x-4)". Expanding gives x²+5x-6 = 2x-8, so
    ''' x²+3x+2=0 and the answer is "x=-1, x=-2".
    ''' </summary>
    Sub Mojis67()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim n, m01, m02, m03, m04, m05, m06, m07 As Integer
        Dim k, km01, km02, km03, km07, k04, k06 As String
        Dim bm01, bm02 As Boolean
        bm01 = False
        bm02 = False

        k = ""
        km01 = ""
        km02 = ""
        km03 = ""
        km07 = ""
        k04 = ""
        k06 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                k = "x"
            Case 1
                k = "y"
            Case 2
                k = "a"
        End Select

        ' The draw is accepted only when all of these hold: |m03|≠|m04|; the product and the sum
        ' of m03, m04 both differ from those of m01, m02; the common factor m07 exceeds 1; the
        ' reduced linear coefficient is ±1; and the reduced constant's magnitude matches neither
        ' |m03| nor |m04|.
        Do
            Do
                ' Different magnitudes give distinct roots with a nonzero sum.
                m01 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then m01 = -1 * m01
                m02 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then m02 = -1 * m02
            Loop While Math.Abs(m01) = Math.Abs(m02)

            m03 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m03 = -1 * m03

            m04 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m04 = -1 * m04

            ' m05 and m06 are the linear and constant gaps between the two quadratics. In the
            ' example, 5-3=2 and -6-2=-8.
            m05 = m03 + m04 - (m01 + m02)
            m06 = m03 * m04 - (m01 * m02)
            m07 = 1
            n = 1

            ' Keeps the largest n in 1..200 that divides both gaps. A zero remainder also counts
            ' for negative values, and |m06| is at most 162, so the range covers every divisor.
            ' For 2 and -8 the result is 2.
            Do
                If m05 Mod n = 0 And m06 Mod n = 0 Then
                    m07 = n
                End If

                n = n + 1
            Loop Until n > 200

            ' The division is exact because m07 divides both values. "/" yields a Double that is
            ' stored back as an Integer.
            m05 = m05 / m07
            m06 = m06 / m07
        Loop Until Math.Abs(m03) <> Math.Abs(m04) And m01 * m02 <> m03 * m04 And m01 + m02 <> m03 + m04 And m07 <> 1 And Math.Abs(m05) = 1 And Math.Abs(m06) <> Math.Abs(m03) And Math.Abs(m06) <> Math.Abs(m04)

        Select Case True
            Case m03 < 0
                km03 = m03.ToString 'x+()を表示
            Case m03 = 0
                km03 = ""
            Case m03 > 0
                km03 = "+" & m03.ToString
        End Select

        Select Case True
            Case m04 < 0
                km07 = m04.ToString 'x+()を表示
            Case m04 = 0
                km07 = ""
            Case m04 > 0
                km07 = "+" & m04.ToString
        End Select

        ' The left side is written from m03 and m04, e.g. "(x+6)(x-1)=".
        k04 = "(" & k & km03 & ")" & "(" & k & km07 & ")="

        ' If the reduced linear coefficient is negative, both parts are negated and the minus sign
        ' goes before m07, so the bracket starts with the letter.
        m05 = (m03 + m04 - (m01 + m02)) / m07
        m06 = (m03 * m04 - m01 * m02) / m07
        If m05 < 0 Then
            m05 = -1 * m05
            m06 = -1 * m06
            k04 &= "-" & m07.ToString & "("
        Else
            k04 &= m07.ToString & "("
        End If

        ' After the sign flip and the |m05|=1 condition, the bracket opens with the bare letter,
        ' e.g. "2(x".
        Select Case True
            Case m05 < -1
                k04 = k04 & m05.ToString & k
            Case m05 = -1
                k04 = k04 & "-" & k
            Case m05 = 0
                k04 = k04
            Case m05 = 1
                k04 &= k
            Case m05 > 1
                k04 = k04 & m05.ToString & k
        End Select

        ' The constant keeps its sign, so -4 gives "2(x-4" and the closing bracket follows.
        If m05 = 0 Then
            Select Case m06
                Case < 0
                    k04 = k04 & m06.ToString
                Case = 0
                    k04 = k04
                Case > 0
                    k04 = k04 & m06.ToString
            End Select
        Else
            Select Case m06
                Case < 0
                    k04 = k04 & m06.ToString
                Case = 0
                    k04 = k04
                Case > 0
                    k04 = k04 & "+" & m06.ToString
            End Select
        End If

        k04 &= ")"
        k06 = k & "=" & (-1 * m01).ToString & ", " & k & "=" & (-1 * m02).ToString
        monst0 = k04
        mkota0 = k06

        'stkota0
        m05 = (m03 + m04 - (m01 + m02)) / m07
        ' Together with the line above, this restores the unflipped reduced values, because the
        ' display block may have negated both.
        m06 = (m03 * m04 - m01 * m02) / m07

        ' stkota0 is the expanded left side followed by the right side moved across with flipped
        ' signs, e.g. "x^+5x-6-2x+8=0".
        Select Case True
            Case m03 + m04 < -1
                km03 = (m03 + m04).ToString & k
            Case m03 + m04 = -1
                km03 = "-" & k
            Case m03 + m04 = 0
                km03 = ""
            Case m03 + m04 = 1
                km03 = "+" & k
            Case m03 + m04 > 1
                km03 = "+" & (m03 + m04).ToString & k
        End Select

        Select Case True
            Case m03 * m04 < 0
                km07 = (m03 * m04).ToString
            Case m03 * m04 = 0
                km07 = ""
            Case m03 * m04 > 0
                km07 = "+" & (m03 * m04).ToString
        End Select

        ' The right side's linear term is m07·m05, written with the opposite sign. In the example,
        ' 2·1 becomes "-2x".
        Select Case True
            Case m07 * m05 < -1
                km01 = "+" & (-1 * m07 * m05) & k
            Case m07 * m05 = -1
                km01 = "+" & k
            Case m07 * m05 = 0
                km01 = ""
            Case m07 * m05 = 1
                km01 = "-" & k
            Case m07 * m05 > 1
                km01 = "-" & (m05 * m07).ToString & k
        End Select

        Select Case True
            Case m07 * m06 < 0
                km02 = "+" & (-1 * m07 * m06).ToString
            Case m07 * m06 = 0
                km02 = ""
            Case m07 * m06 > 0
                km02 = "-" & (m07 * m06).ToString
        End Select

        stkota0 = k & "^" & km03 & km07 & km01 & km02 & "=0"

        'stkota1
        Select Case True
            ' Combines like terms: 5-2=3 for the linear term and -6-(-8)=2 for the constant,
            ' giving "x^+3x+2=0".
            Case m03 + m04 - m05 * m07 < -1
                km03 = (m03 + m04 - m07 * m05).ToString & k
            Case m03 + m04 - m05 * m07 = -1
                km03 = "-" & k
            Case m03 + m04 - m05 * m07 = 0
                km03 = ""
            Case m03 + m04 - m05 * m07 = 1
                km03 = "+" & k
            Case m03 + m04 - m05 * m07 > 1
                km03 = "+" & (m03 + m04 - m07 * m05).ToString & k
        End Select

        Select Case True
            Case m03 * m04 - m07 * m06 < 0
                km07 = (m03 * m04 - m07 * m06).ToString
            Case m03 * m04 - m07 * m06 = 0
                km07 = ""
            Case m03 * m04 - m07 * m06 > 0
                km07 = "+" & (m03 * m04 - m07 * m06).ToString
        End Select
        stkota1 = k & "^" & km03 & km07 & "=0"

        Select Case True
            Case m01 < 0
                km01 = m01.ToString
            Case m01 = 0
                km01 = ""
            Case m01 > 0
                km01 = "+" & m01.ToString
        End Select

        Select Case True
            Case m02 < 0
                km02 = m02.ToString
            Case m02 = 0
                km02 = ""
            Case m02 > 0
                km02 = "+" & m02.ToString
        End Select

        ' The factored step uses the original roots, e.g. "(x+1)(x+2)=0".
        stkota2 = "(" & k & km01 & ")(" & k & km02 & ")=0"
        If m01 = 0 Then stkota2 = k & "(" & k & km02 & ")=0"
        If m02 = 0 Then stkota2 = k & "(" & k & km01 & ")=0"

        ' Here stkota3 carries the answer, because this kind uses four steps.
        stkota3 = k06
    End Sub


    ''' <summary>
    ''' Uses the same draw and constraints as Mojis67, but poses everything on one side as m07(...)
    ''' ± (v+m03)(v+m04) = 0. For m01=1, m02=2, m03=6, m04=-1 the problem is "2(x-4)-(x+6)(x-1)=0".
    ''' This expands to -x²-3x-2=0, so the roots are again -1 and -2.
    ''' </summary>
    Sub Mojis68()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim n, m01, m02, m03, m04, m05, m06, m07 As Integer
        Dim k, km01, km02, km03, km04, km05, km06, km07, km08 As String
        Dim bm01, bm02 As Boolean
        bm01 = False
        bm02 = False

        k = ""
        km01 = ""
        km02 = ""
        km03 = ""
        km04 = ""
        km05 = ""
        km06 = ""
        km07 = ""
        km08 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                k = "x"
            Case 1
                k = "y"
            Case 2
                k = "a"
        End Select

        Do
            Do
                m01 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then m01 = -1 * m01
                m02 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then m02 = -1 * m02
            Loop While Math.Abs(m01) = Math.Abs(m02)

            m03 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m03 = -1 * m03

            m04 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m04 = -1 * m04

            m05 = m03 + m04 - (m01 + m02)
            m06 = m03 * m04 - (m01 * m02)
            m07 = 1
            n = 1

            Do
                If m05 Mod n = 0 And m06 Mod n = 0 Then
                    m07 = n
                End If

                n = n + 1
            Loop Until n > 200

            m05 = m05 / m07
            m06 = m06 / m07
        Loop Until Math.Abs(m03) <> Math.Abs(m04) And m01 * m02 <> m03 * m04 And m01 + m02 <> m03 + m04 And m07 <> 1 And Math.Abs(m05) = 1 And Math.Abs(m06) <> Math.Abs(m03) And Math.Abs(m06) <> Math.Abs(m04)

        Select Case True
            Case m03 < 0
                km03 = m03.ToString 'x+()を表示
            Case m03 = 0
                km03 = ""
            Case m03 > 0
                km03 = "+" & m03.ToString
        End Select

        Select Case True
            Case m04 < 0
                km07 = m04.ToString 'x+()を表示
            Case m04 = 0
                km07 = ""
            Case m04 > 0
                km07 = "+" & m04.ToString
        End Select

        ' km08 holds the product with "=0" already attached, so it must be appended last.
        km08 = "(" & k & km03 & ")(" & k & km07 & ")=0"

        m05 = (m03 + m04 - (m01 + m02)) / m07
        m06 = (m03 * m04 - m01 * m02) / m07
        ' Mojis67's equation moved to one side is m07(m05·v+m06) - product = 0. When m05<0 the
        ' whole equation is multiplied by -1, which flips both inner signs and turns the joining
        ' "-" into "+".
        If m05 < 0 Then
            m05 = -1 * m05
            m06 = -1 * m06
            km05 = m07.ToString & "("
            km04 = "+"
        Else
            km05 = m07.ToString & "("
            km04 = "-"
        End If

        Select Case True
            Case m05 < -1
                km05 = km05 & m05.ToString & k
            Case m05 = -1
                km05 = km05 & "-" & k
            Case m05 = 0
                km05 = km05
            Case m05 = 1
                km05 &= k
            Case m05 > 1
                km05 = km05 & m05.ToString & k
        End Select

        If m05 = 0 Then
            Select Case m06
                Case < 0
                    km05 = km05 & m06.ToString
                Case = 0
                    km05 = km05
                Case > 0
                    km05 = km05 & m06.ToString
            End Select
        Else
            Select Case m06
                Case < 0
                    km05 = km05 & m06.ToString
                Case = 0
                    km05 = km05
                Case > 0
                    km05 = km05 & "+" & m06.ToString
            End Select
        End If

        ' Assembles the bracket, the joining sign and the product, e.g. "2(x-4)" & "-" &
        ' "(x+6)(x-1)=0".
        km05 &= ")" & km04 & km08

        km06 = k & "=" & (-1 * m01).ToString & ", " & k & "=" & (-1 * m02).ToString
        monst0 = km05
        mkota0 = km06

        'stkota0
        m05 = (m03 + m04 - (m01 + m02)) / m07
        ' Together with the line above, this restores the reduced values that the sign
        ' normalisation may have negated. The working steps that follow match Mojis67's, so the
        ' example again yields "x^+5x-6-2x+8=0" and "x^+3x+2=0".
        m06 = (m03 * m04 - m01 * m02) / m07

        Select Case True
            Case m03 + m04 < -1
                km03 = (m03 + m04).ToString & k
            Case m03 + m04 = -1
                km03 = "-" & k
            Case m03 + m04 = 0
                km03 = ""
            Case m03 + m04 = 1
                km03 = "+" & k
            Case m03 + m04 > 1
                km03 = "+" & (m03 + m04).ToString & k
        End Select

        Select Case True
            Case m03 * m04 < 0
                km07 = (m03 * m04).ToString
            Case m03 * m04 = 0
                km07 = ""
            Case m03 * m04 > 0
                km07 = "+" & (m03 * m04).ToString
        End Select

        Select Case True
            Case m07 * m05 < -1
                km01 = "+" & (-1 * m07 * m05) & k
            Case m07 * m05 = -1
                km01 = "+" & k
            Case m07 * m05 = 0
                km01 = ""
            Case m07 * m05 = 1
                km01 = "-" & k
            Case m07 * m05 > 1
                km01 = "-" & (m05 * m07).ToString & k
        End Select

        Select Case True
            Case m07 * m06 < 0
                km02 = "+" & (-1 * m07 * m06).ToString
            Case m07 * m06 = 0
                km02 = ""
            Case m07 * m06 > 0
                km02 = "-" & (m07 * m06).ToString
        End Select

        stkota0 = k & "^" & km03 & km07 & km01 & km02 & "=0"

        'stkota1
        Select Case True
            Case m03 + m04 - m05 * m07 < -1
                km03 = (m03 + m04 - m07 * m05).ToString & k
            Case m03 + m04 - m05 * m07 = -1
                km03 = "-" & k
            Case m03 + m04 - m05 * m07 = 0
                km03 = ""
            Case m03 + m04 - m05 * m07 = 1
                km03 = "+" & k
            Case m03 + m04 - m05 * m07 > 1
                km03 = "+" & (m03 + m04 - m07 * m05).ToString & k
        End Select

        Select Case True
            Case m03 * m04 - m07 * m06 < 0
                km07 = (m03 * m04 - m07 * m06).ToString
            Case m03 * m04 - m07 * m06 = 0
                km07 = ""
            Case m03 * m04 - m07 * m06 > 0
                km07 = "+" & (m03 * m04 - m07 * m06).ToString
        End Select
        stkota1 = k & "^" & km03 & km07 & "=0"

        Select Case True
            Case m01 < 0
                km01 = m01.ToString
            Case m01 = 0
                km01 = ""
            Case m01 > 0
                km01 = "+" & m01.ToString
        End Select

        Select Case True
            Case m02 < 0
                km02 = m02.ToString
            Case m02 = 0
                km02 = ""
            Case m02 > 0
                km02 = "+" & m02.ToString
        End Select

        ' For the example this gives "(x+1)(x+2)=0".
        stkota2 = "(" & k & km01 & ")" & "(" & k & km02 & ")=0"
        If m01 = 0 Then stkota2 = k & "(" & k & km02 & ")=0"
        If m02 = 0 Then stkota2 = k & "(" & k & km01 & ")=0"

        ' The answer goes in the fourth step, as in Mojis67.
        stkota3 = km06
    End Sub


    ''' <summary>
    ''' Poses the expanded equation v²+sv+p=0 with its three terms in a random order, where
    ''' s=m01+m02 and p=m01·m02. The roots are -m01 and -m02. Example: m01=2, m02=3 gives s=5 and
    ''' p=6, so one possible problem is "6+5x+x^=0" with answer "x=-2, x=-3".
    ''' </summary>
    Sub Mojis69()
        mkind0 = 4
        syoki()
        miti(1) = 4
        monst(0) = "次の2次方程式を解きなさい。"
        Dim m01, m02, m03, m04 As Integer
        Dim km01, km02, k02, k03, k04, k05, k06 As String
        Dim b As Boolean
        b = True

        k02 = ""
        km01 = ""
        km02 = ""

        k03 = ""
        k04 = ""
        k05 = ""
        k06 = ""

        Select Case rnd.Next(0, 3)
            Case 0
                k02 = "x"
            Case 1
                k02 = "y"
            Case 2
                k02 = "a"
        End Select

        Do
            ' Redraws on equal magnitudes, which would make s zero or the roots equal. It also
            ' redraws when s and p are both negative, because the term orderings below handle only
            ' the other three sign combinations.
            m01 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m01 = -1 * m01
            m02 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then m02 = -1 * m02
            m03 = m01 + m02
            m04 = m01 * m02
            If m03 < 0 And m04 < 0 Then
                b = False
            Else
                b = True
            End If

        Loop While Math.Abs(m01) = Math.Abs(m02) Or b = False

        ' k04 holds |s| with the letter, and a magnitude of 1 is shown as the bare letter. The
        ' joining sign comes from the chosen ordering.
        Select Case True
            Case m03 < -1
                k04 = Math.Abs(m03).ToString & k02
            Case m03 = -1
                k04 = k02
            Case m03 = 0
                k04 = ""
            Case m03 = 1
                k04 = k02
            Case m03 > 1
                k04 = m03.ToString & k02
        End Select

        ' k05 holds |p|, and its sign is likewise supplied by the ordering.
        Select Case True
            Case m04 < 0
                k05 = Math.Abs(m04).ToString
            Case m04 = 0
                k05 = ""
            Case m04 > 0
                k05 = Math.Abs(m04).ToString
        End Select

        k06 = (k02 & "^" & k04 & k05)

        ' Both positive: four outcomes, the last two identical. With s=5 and p=6, possible layouts
        ' are "6+5x+x^", "5x+6+x^" and "5x+x^+6".
        If m03 > 0 And m04 > 0 Then
            Select Case rnd.Next(0, 4)
                Case 0
                    k06 = k05 & "+" & k04 & "+" & k02 & "^"
                Case 1
                    k06 = k04 & "+" & k05 & "+" & k02 & "^"
                Case 2
                    k06 = k04 & "+" & k02 & "^+" & k05
                Case 3
                    k06 = k04 & "+" & k02 & "^+" & k05
            End Select
        End If

        ' Positive sum and negative product. For example, m01=4 and m02=-1 give s=3 and p=-4,
        ' written "3x-4+x^" or "3x+x^-4".
        If m03 > 0 And m04 < 0 Then
            If rnd.Next(0, 2) < 1 Then
                k06 = k04 & "-" & k05 & "+" & k02 & "^"
            Else
                k06 = k04 & "+" & k02 & "^-" & k05
            End If
        End If
        ' Negative sum and positive product. For example, m01=-2 and m02=-3 give s=-5 and p=6,
        ' written "6-5x+x^" or "6+x^-5x".
        If m03 < 0 And m04 > 0 Then
            If rnd.Next(0, 2) < 1 Then
                k06 = k05 & "-" & k04 & "+" & k02 & "^"
            Else
                k06 = k05 & "+" & k02 & "^-" & k04
            End If
        End If

        k06 &= "=0"

        ' The roots are the negated draws, e.g. "x=-2, x=-3".
        k03 = k02 & "=" & (-1 * m01).ToString & ", " & k02 & "=" & (-1 * m02).ToString
        monst0 = k06
        mkota0 = k03

        'stkota0
        'x^2+(x1+x2)x+x1x2=0
        Select Case True
            ' The first step restates the equation in standard order with signed terms, e.g.
            ' "x^+5x+6=0".
            Case m01 + m02 < -1
                km01 = (m01 + m02).ToString & k02
            Case m01 + m02 = -1
                km01 = "-" & k02
            Case m01 + m02 = 0
                km01 = ""
            Case m01 + m02 = 1
                km01 = "+" & k02
            Case m01 + m02 > 1
                km01 = "+" & (m01 + m02).ToString & k02
        End Select

        Select Case True
            Case m02 * m01 < 0
                km02 = (m01 * m02).ToString
            Case m02 * m01 = 0
                km02 = ""
            Case m02 * m01 > 0
                km02 = "+" & (m01 * m02).ToString
        End Select
        stkota0 = k02 & "^" & km01 & km02 & "=0"

        'stkota1
        Select Case True
            ' The second step factors it, e.g. "(x+2)(x+3)=0", and the third repeats the answer.
            Case m01 < 0
                km01 = m01.ToString
            Case m01 = 0
                km01 = ""
            Case m01 > 0
                km01 = "+" & m01.ToString
        End Select
        Select Case True
            Case m02 < 0
                km02 = m02.ToString
            Case m02 = 0
                km02 = ""
            Case m02 > 0
                km02 = "+" & m02.ToString
        End Select
        stkota1 = ("(" & k02 & km01 & ")" & "(" & k02 & km02 & ")=0")

        stkota2 = k03
        stkota3 = ""

    End Sub
End Class
