'問題一覧の文字式 101～196（Form151 の Button1 の後半）
Public Class Form154
    Inherits Form152

    Protected Overrides Function kazu() As Integer
        Return 96
    End Function
    ''' <summary>
    ''' Adds 100 to i, so an index of 1 becomes 101.
    ''' </summary>
    Protected Overrides Function bangou(i As Integer) As Integer
        Return i + 100
    End Function

End Class
