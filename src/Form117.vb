''' <summary>
''' Reuses Form87 unchanged, except that its oya override returns Form111.
''' </summary>
Public Class Form117
    Inherits Form87

    Protected Overrides Function oya() As Object
        Return Form111
    End Function

End Class
