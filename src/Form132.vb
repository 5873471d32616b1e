''' <summary>
''' Keeps Form82's behavior, overriding only oya to return the default Form131 instance.
''' </summary>
Public Class Form132
    Inherits Form82

    Protected Overrides Function oya() As Object
        Return Form131
    End Function

End Class
