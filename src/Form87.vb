'選択４問（Form77 と同じ並び）：番号は選択フォームの TextBox3～6
Public Class Form87
    Inherits Form84

    Protected Overrides Function bangou(j As Integer) As Integer
        ' Slot j uses box TextBox(j+2), and its text is converted to Integer on return.
        Return oyakontororu("TextBox" & (j + 2).ToString).Text
    End Function

End Class
