<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Start

    <Fact>
    Public Sub Form1ga_MainForm()
        Dim app = New _3年小テスト.My.MyApplication()
        ' OnCreateMainForm and MainForm are both protected, so the test uses reflection to let the
        ' generated application choose its startup form and then read that form back.
        GetType(_3年小テスト.My.MyApplication).GetMethod("OnCreateMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(app, Nothing)
        Dim f = GetType(Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase).GetProperty("MainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(app)
        Assert.IsType(Of _3年小テスト.Form1)(f)
    End Sub

End Class
