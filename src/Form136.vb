''' <summary>
''' Keeps Form86's behavior, overriding only oya to return the default Form131 instance.
''' </summary>
Public Class Form136
    Inherits Form86

    Protected Overrides Function oya() As Object
        Return Form131
    End Function

End Class
