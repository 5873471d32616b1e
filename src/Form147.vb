''' <summary>
''' Reuses Form87 as it is, except that oya now returns Form141.
''' </summary>
Public Class Form147
    Inherits Form87

    Protected Overrides Function oya() As Object
        Return Form141
    End Function

End Class
