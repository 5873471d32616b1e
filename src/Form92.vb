''' <summary>
''' Reuses Form82 as it stands, except oya returns the default Form91 instance.
''' </summary>
Public Class Form92
    Inherits Form82

    Protected Overrides Function oya() As Object
        Return Form91
    End Function

End Class
