'前半６問（Form73 と同じ並び）
Public Class Form83
    Inherits Form82

    '印刷する問題の番号（i 番目）
    Protected Overridable Function bangou(i As Integer) As Integer
        ' Slot i prints problem i, so slots 1 to 6 use mondai(1) to mondai(6) and answers from
        ' monstkota(1) to monstkota(6).
        Return i
    End Function

    ''' <summary>
    ''' Draws the problems at the top, then the same problems with their answers a pixels lower.
    ''' </summary>
    Protected Overrides Sub kaku(a As Integer)
        Dim b As Integer
        Dim n As Integer
        b = 70
        ' Kinds 2 and 22 are rewritten to 1 in the shared moniti(1), so they use the kind-1 layout
        ' and later readers of moniti(1) see 1.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                n = bangou(i)
                ' Slots pair up on rows, with odd slots on the left at x=0 and even slots on the
                ' right at x=650. Odd i uses 125*(i+1)-100, so slots 1 and 2 sit at y=150, 3 and 4
                ' at 400, and 5 and 6 at 650.
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(n), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(n), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 6
                n = bangou(i)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + a - 100, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(n), 35)
                    ' The answers from monstkota(n), n+10 and n+20 go 60, 120 and 180 px under the
                    ' problem, indented by b. An empty one is skipped but its row stays reserved.
                    If monstkota(n) <> "" Then gyou2(b + 650, 125 * i + a - 100 + 60, "=" & monstkota(n), 35)
                    If monstkota(n + 10) <> "" Then gyou2(b + 650, 125 * i + a - 100 + 120, "=" & monstkota(n + 10), 35)
                    If monstkota(n + 20) <> "" Then gyou2(b + 650, 125 * i + a - 100 + 180, "=" & monstkota(n + 20), 35)
                Else
                    gyou2(0, 125 * i + 125 + a - 100, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")  " & mondai(n), 35)
                    If monstkota(n) <> "" Then gyou2(b, 125 * i + 125 + a - 100 + 60, "=" & monstkota(n), 35)
                    If monstkota(n + 10) <> "" Then gyou2(b, 125 * i + 125 + a - 100 + 120, "=" & monstkota(n + 10), 35)
                    If monstkota(n + 20) <> "" Then gyou2(b, 125 * i + 125 + a - 100 + 180, "=" & monstkota(n + 20), 35)
                End If
            Next
        End If
        'モード３（方程式）、５（連立方程式）
        If moniti(1) = 3 Or moniti(1) = 5 Then
            gyou2(0, 90, mondai(0), 20)
            gyou2(0, 90 + a, mondai(0), 20)
            For i = 1 To 6
                n = bangou(i)
                If i Mod 2 = 0 Then
                    mon35(650, 125 * i - 100, a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")", n, {60, 120, 180}, {120, 180})
                Else
                    ' 125*i+25 equals 125*(i+1)-100, so these odd rows match the rows above.
                    mon35(0, 125 * i + 25, a, "(" & StrConv(i.ToString, VbStrConv.Wide) & ")", n, {60, 120, 180}, {120, 180})
                End If
            Next
        End If
    End Sub

End Class
