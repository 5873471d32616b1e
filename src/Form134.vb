''' <summary>
''' Keeps Form84's behavior, overriding only oya to return the default Form131 instance.
''' </summary>
Public Class Form134
    Inherits Form84

    Protected Overrides Function oya() As Object
        Return Form131
    End Function

End Class
