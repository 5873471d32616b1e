''' <summary>
''' Reuses Form86 unchanged except that oya returns the default Form121 instance.
''' </summary>
Public Class Form126
    Inherits Form86

    Protected Overrides Function oya() As Object
        Return Form121
    End Function

End Class
