''' <summary>
''' Reuses Form84 unchanged except that oya returns the default Form121 instance.
''' </summary>
Public Class Form124
    Inherits Form84

    Protected Overrides Function oya() As Object
        Return Form121
    End Function

End Class
