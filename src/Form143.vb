''' <summary>
''' Reuses Form83 unchanged; the only change is that oya returns Form141.
''' </summary>
Public Class Form143
    Inherits Form83

    Protected Overrides Function oya() As Object
        Return Form141
    End Function

End Class
