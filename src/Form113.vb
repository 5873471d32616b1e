''' <summary>
''' Reuses Form83 unchanged, except that its oya override returns Form111.
''' </summary>
Public Class Form113
    Inherits Form83

    Protected Overrides Function oya() As Object
        Return Form111
    End Function

End Class
