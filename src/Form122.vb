''' <summary>
''' Reuses Form82 unchanged except that oya returns the default Form121 instance.
''' </summary>
Public Class Form122
    Inherits Form82

    Protected Overrides Function oya() As Object
        Return Form121
    End Function

End Class
