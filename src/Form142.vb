''' <summary>
''' Reuses Form82 as it is, except that oya now returns Form141.
''' </summary>
Public Class Form142
    Inherits Form82

    Protected Overrides Function oya() As Object
        Return Form141
    End Function

End Class
