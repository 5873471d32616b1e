''' <summary>
''' Reuses Form87 unchanged except that oya returns the default Form121 instance.
''' </summary>
Public Class Form127
    Inherits Form87

    Protected Overrides Function oya() As Object
        Return Form121
    End Function

End Class
