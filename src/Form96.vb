''' <summary>
''' Reuses Form86 as it stands, except oya returns the default Form91 instance.
''' </summary>
Public Class Form96
    Inherits Form86

    Protected Overrides Function oya() As Object
        Return Form91
    End Function

End Class
