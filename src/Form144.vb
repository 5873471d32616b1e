''' <summary>
''' Reuses Form84 as it is, except that oya now returns Form141.
''' </summary>
Public Class Form144
    Inherits Form84

    Protected Overrides Function oya() As Object
        Return Form141
    End Function

End Class
