''' <summary>
''' Reuses Form87 with oya returning Form101; opened once TextBox3 to TextBox6 pass.
''' </summary>
Public Class Form107
    Inherits Form87

    Protected Overrides Function oya() As Object
        Return Form101
    End Function

End Class
