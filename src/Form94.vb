''' <summary>
''' Reuses Form84 as it stands, except oya returns the default Form91 instance.
''' </summary>
Public Class Form94
    Inherits Form84

    Protected Overrides Function oya() As Object
        Return Form91
    End Function

End Class
