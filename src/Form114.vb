''' <summary>
''' Reuses Form84 unchanged, except that its oya override returns Form111.
''' </summary>
Public Class Form114
    Inherits Form84

    Protected Overrides Function oya() As Object
        Return Form111
    End Function

End Class
