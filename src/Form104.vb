''' <summary>
''' Reuses Form84, returning Form101's default instance from oya; Form101's Button21 opens it.
''' </summary>
Public Class Form104
    Inherits Form84

    Protected Overrides Function oya() As Object
        Return Form101
    End Function

End Class
