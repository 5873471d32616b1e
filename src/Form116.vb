''' <summary>
''' Reuses Form86 unchanged, except that its oya override returns Form111.
''' </summary>
Public Class Form116
    Inherits Form86

    Protected Overrides Function oya() As Object
        Return Form111
    End Function

End Class
