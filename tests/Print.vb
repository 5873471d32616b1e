''' <summary>
''' UI tests for the print and copy paths reached from Form21. Button1 and then Button10 lead to the
''' default Form22. A 300 ms WinForms timer checks every open form except those two, and OkOsu
''' recursively clicks the first "OK" or "Yes" button it finds, adding its caption to the shared
''' osita list. The timer only ticks while a message loop runs, which here means inside the modal
''' dialogs the tested click opens. The print test counts files in the user's PDF folder and polls
''' 60 times at 500 ms, up to 30 seconds, for a new one. The clipboard test clears osita and expects
''' "Yes" and then "OK". insatsuzumi keeps Form22 referenced after it closes.
''' </summary>
Public Class Print

    Private Shared osita As New List(Of String)

    ' 印刷した用紙は放さない：mono では、印刷に使った図とその Graphics をファイナライザーが片づけると
    ' libgdiplus（cairo）が落ちることがある
    Private Shared insatsuzumi As Form

    Private Shared Sub OkOsu(ctl As Control)
        For Each c As Control In ctl.Controls
            If TypeOf c Is Button AndAlso (c.Text = "OK" Or c.Text = "Yes") Then
                osita.Add(c.Text)
                CType(c, Button).PerformClick()
                Exit Sub
            End If
            OkOsu(c)
        Next
    End Sub

    ' 印刷ボタン: プリンタとページ設定のダイアログでOKを押すと、cups-pdf がPDFを書く
    <Fact>
    Public Sub InsatsuDePdfGaDekiru()
        Dim pdf = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        IO.Directory.CreateDirectory(pdf)
        Dim mae = IO.Directory.GetFiles(pdf).Length
        Dim f21 = _3年小テスト.My.MyProject.Forms.Form21
        f21.Show()
        f21.Button1.PerformClick()
        f21.Button10.PerformClick()
        Dim f22 = _3年小テスト.My.MyProject.Forms.Form22
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                   If f IsNot f21 AndAlso f IsNot f22 Then OkOsu(f)
                               Next
                           End Sub
        t.Start()
        f22.Button1.PerformClick()
        t.Stop()
        insatsuzumi = f22
        f22.Close()
        f21.Close()
        Dim i = 0
        Do While IO.Directory.GetFiles(pdf).Length = mae And i < 60
            Threading.Thread.Sleep(500)
            i = i + 1
        Loop
        Assert.True(IO.Directory.GetFiles(pdf).Length > mae)
    End Sub

    ' 用紙の図をクリックして「はい」でクリップボードへ写し、「コピーしました」が出る
    ' (mono の X11 のクリップボードは図を持たないので、図そのものは読めない)
    <Fact>
    Public Sub ClipboardNiUtsusu()
        Dim f21 = _3年小テスト.My.MyProject.Forms.Form21
        f21.Show()
        f21.Button1.PerformClick()
        f21.Button10.PerformClick()
        Dim f22 = _3年小テスト.My.MyProject.Forms.Form22
        osita.Clear()
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                   If f IsNot f21 AndAlso f IsNot f22 Then OkOsu(f)
                               Next
                           End Sub
        t.Start()
        Kurikku(f22.PictureBox1)
        t.Stop()
        f22.Close()
        f21.Close()
        Assert.Equal({"Yes", "OK"}, osita)
    End Sub

End Class
