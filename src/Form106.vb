''' <summary>
''' Reuses Form86 with oya returning Form101; opened once TextBox3 to TextBox8 pass.
''' </summary>
Public Class Form106
    Inherits Form86

    Protected Overrides Function oya() As Object
        Return Form101
    End Function

End Class
