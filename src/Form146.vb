''' <summary>
''' Reuses Form86 unchanged; the only change is that oya returns Form141.
''' </summary>
Public Class Form146
    Inherits Form86

    Protected Overrides Function oya() As Object
        Return Form141
    End Function

End Class
