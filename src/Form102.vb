''' <summary>
''' Reuses Form82, returning Form101's default instance from oya; Form101's Button10 opens it.
''' </summary>
Public Class Form102
    Inherits Form82

    Protected Overrides Function oya() As Object
        Return Form101
    End Function

End Class
