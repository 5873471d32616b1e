''' <summary>
''' Reuses Form83 as it stands, except oya returns the default Form91 instance.
''' </summary>
Public Class Form93
    Inherits Form83

    Protected Overrides Function oya() As Object
        Return Form91
    End Function

End Class
