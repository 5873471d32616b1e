''' <summary>
''' Reuses Form82 unchanged, except that its oya override returns Form111.
''' </summary>
Public Class Form112
    Inherits Form82

    Protected Overrides Function oya() As Object
        Return Form111
    End Function

End Class
