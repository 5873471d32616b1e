''' <summary>
''' Measures text in pixels by adding a fixed width for each character, tested in this order: √, ß
''' and á add 17. Each &amp; flips a flag, so only the first of a pair adds 17. Æ adds 14, and ^ and
''' ~ add 10. Lowercase m and w add 22, and other lowercase letters add 15. Characters taking two
''' Shift_JIS bytes add 28, and anything else adds 14. For example, "a&amp;2&amp;" gives 15 + 17 +
''' 14 + 0 = 46.
''' </summary>
Module Module1

    '分数の中の文字列の長さ（ピクセル）。Gyou2 の分数のループと同じだけ進める
    Public Function mojinagasa(ByVal st As String) As Integer
        Dim naga As Integer = 0
        Dim men As Boolean = False
        For j As Integer = 0 To st.Length - 1
            Dim s As String = st.Substring(j, 1)
            If s = "√" Or s = "ß" Or s = "á" Then
                naga = naga + 17
            ElseIf s = "&" Then
                '&は対で、始めだけ√の幅
                If Not men Then
                    naga = naga + 17
                End If
                men = Not men
            ElseIf s = "Æ" Then
                naga = naga + 14
            ElseIf s = "^" Or s = "~" Then
                naga = naga + 10
            ElseIf s >= "a" And s <= "z" Then
                If s = "m" Or s = "w" Then
                    naga = naga + 22
                Else
                    naga = naga + 15
                End If
            ElseIf System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(s) = 2 Then
                naga = naga + 28
            Else
                naga = naga + 14
            End If
        Next j
        Return naga
    End Function

End Module
