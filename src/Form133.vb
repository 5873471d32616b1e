''' <summary>
''' Keeps Form83's behavior, overriding only oya to return the default Form131 instance.
''' </summary>
Public Class Form133
    Inherits Form83

    Protected Overrides Function oya() As Object
        Return Form131
    End Function

End Class
