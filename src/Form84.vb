'後半４問（Form74 と同じ並び）
Public Class Form84
    Inherits Form82

    '印刷する問題の番号（j 番目）
    Protected Overridable Function bangou(j As Integer) As Integer
        ' Slot j prints problem j+6, so slots 1 to 4 use problems 7 to 10, with their answers at
        ' monstkota(n), n+10 and n+20.
        Return j + 6
    End Function

    Protected Overrides Sub kaku(a As Integer)
        Dim b As Integer
        Dim n As Integer
        b = 70
        ' Kinds 2 and 22 are rewritten to 1 in the shared moniti(1), so they print with the kind-1
        ' layout and later readers of moniti(1) also see 1.
        If moniti(1) = 2 Then moniti(1) = 1
        If moniti(1) = 22 Then moniti(1) = 1
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For j = 1 To 4
                n = bangou(j)
                ' Odd j uses 190*(j+1)-200, so slots 1 and 2 both sit at y=180 and slots 3 and 4
                ' at y=560. The pitch is 190 px, not 125.
                If j Mod 2 = 0 Then
                    gyou2(650, 190 * j - 200, "(" & StrConv(j.ToString, VbStrConv.Wide) & ")  " & mondai(n), 30)
                Else
                    gyou2(0, 190 * j + 190 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide) & ")  " & mondai(n), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For j = 1 To 4
                n = bangou(j)
                If j Mod 2 = 0 Then
                    gyou2(650, 190 * j + a - 200, "(" & StrConv(j.ToString, VbStrConv.Wide) & ")  " & mondai(n), 35)
                    ' Up to three answers go 60, 120 and 180 px below the problem, indented by
                    ' b=70. An empty entry is skipped and leaves a gap.
                    If monstkota(n) <> "" Then gyou2(b + 650, 190 * j + a - 200 + 60, "=" & monstkota(n), 35)
                    If monstkota(n + 10) <> "" Then gyou2(b + 650, 190 * j + a - 200 + 120, "=" & monstkota(n + 10), 35)
                    If monstkota(n + 20) <> "" Then gyou2(b + 650, 190 * j + a - 200 + 180, "=" & monstkota(n + 20), 35)
                Else
                    gyou2(0, 190 * j + 190 + a - 200, "(" & StrConv(j.ToString, VbStrConv.Wide) & ")  " & mondai(n), 35)
                    If monstkota(n) <> "" Then gyou2(b, 190 * j + 190 + a - 200 + 60, "=" & monstkota(n), 35)
                    If monstkota(n + 10) <> "" Then gyou2(b, 190 * j + 190 + a - 200 + 120, "=" & monstkota(n + 10), 35)
                    If monstkota(n + 20) <> "" Then gyou2(b, 190 * j + 190 + a - 200 + 180, "=" & monstkota(n + 20), 35)
                End If
            Next
        End If
        'モード３（方程式）、５（連立方程式）
        If moniti(1) = 3 Or moniti(1) = 5 Then
            gyou2(0, 90, mondai(0), 20)
            gyou2(0, 90 + a, mondai(0), 20)
            For j = 1 To 4
                n = bangou(j)
                If j Mod 2 = 0 Then
                    mon35(650, 190 * j - 200, a, "(" & StrConv(j.ToString, VbStrConv.Wide) & ")", n, {60, 120, 180}, {120, 180, 240, 300})
                Else
                    ' 190*j-10 equals 190*(j+1)-200, the odd-slot y used above. This layout passes
                    ' four offsets in the last array, not two.
                    mon35(0, 190 * j - 10, a, "(" & StrConv(j.ToString, VbStrConv.Wide) & ")", n, {60, 120, 180}, {120, 180, 240, 300})
                End If
            Next
        End If
    End Sub

End Class
