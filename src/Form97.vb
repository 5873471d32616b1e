''' <summary>
''' Reuses Form87 as it stands, except oya returns the default Form91 instance.
''' </summary>
Public Class Form97
    Inherits Form87

    Protected Overrides Function oya() As Object
        Return Form91
    End Function

End Class
