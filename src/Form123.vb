''' <summary>
''' Reuses Form83 unchanged except that oya returns the default Form121 instance.
''' </summary>
Public Class Form123
    Inherits Form83

    Protected Overrides Function oya() As Object
        Return Form121
    End Function

End Class
