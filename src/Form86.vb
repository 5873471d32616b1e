'選択６問（Form76 と同じ並び）：番号は選択フォームの TextBox3～8
Public Class Form86
    Inherits Form83

    Protected Overrides Function bangou(i As Integer) As Integer
        ' Slot i uses box TextBox(i+2), and its text is converted to Integer on return.
        Return oyakontororu("TextBox" & (i + 2).ToString).Text
    End Function

End Class
