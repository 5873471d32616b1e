''' <summary>
''' Keeps Form87's behavior, overriding only oya to return the default Form131 instance.
''' </summary>
Public Class Form137
    Inherits Form87

    Protected Overrides Function oya() As Object
        Return Form131
    End Function

End Class
