<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Start

    <Fact>
    Public Sub Form1ga_MainForm()
        Dim f = New _3年小テスト.Form1()
        Assert.Equal(15, f.Controls.OfType(Of Button)().Count())
    End Sub

End Class
