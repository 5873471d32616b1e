''' <summary>
''' Reuses Form83, returning Form101's default instance from oya; Form101's Button20 opens it.
''' </summary>
Public Class Form103
    Inherits Form83

    Protected Overrides Function oya() As Object
        Return Form101
    End Function

End Class
