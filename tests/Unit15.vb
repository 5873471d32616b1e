''' <summary>
''' Tests for Form151, opened through Form1's button 15. Most tests fill text boxes, press a button,
''' and look for dark pixels with Kaita in PictureBox1 of the sheet form found by type name:
''' Form152, Form153 or Form154. Others read Form151's public fields directly. In Rokumon, question
''' i sits at x = 650 × ((i + 1) Mod 2) and y = 250 × ((i − 1) \ 2) + 150, and its answer is 1040 px
''' lower. For example, i = 4 gives x = 650 and y = 400. Each UI test disposes all forms in Finally.
''' File tests swap CurrentDirectory to a fresh temp folder through sagyou and restore it afterward.
''' SikiAtai_Zenbu runs on a background thread with a 120 s join, so a hang fails the test instead
''' of blocking.
''' </summary>
Public Class Unit15

    'Form1 のボタン 15 で Form151 を開く
    Private Function hiraku() As Form151
        Return CType(Tangen(15), Form151)
    End Function

    Private Function sheet(namae As String) As Bitmap
        Dim s = Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = namae)
        Return CType(Ctl(Of PictureBox)(s, "PictureBox1").Image, Bitmap)
    End Function

    '作業フォルダーを data\3Kmon、data\3KRmon のある一時フォルダーに
    Private Function sagyou() As String
        Dim mae = Environment.CurrentDirectory
        Dim d = IO.Path.Combine(IO.Path.GetTempPath(), "u15_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(d, "data", "3Kmon"))
        IO.Directory.CreateDirectory(IO.Path.Combine(d, "data", "3KRmon"))
        Environment.CurrentDirectory = d
        Return mae
    End Function

    '一覧：Form152（1～72）と Form154（101～196）の縦長の一枚に、最後の段まで書く
    <Fact>
    Public Sub Ichiran()
        Try
            hiraku().Button1.PerformClick()
            For Each namae In {"Form152", "Form154"}
                Dim b = sheet(namae)
                Assert.True(Kaita(b, 0, 1300, 100, 300), namae)
                '最後の段（右の列）の答え
                Assert.True(Kaita(b, 650, 1300, b.Height - 100, b.Height - 1), namae)
            Next
            Assert.True(sheet("Form154").Height > sheet("Form152").Height)
        Finally
            Tojiru()
        End Try
    End Sub

    '６問（Button2）：どのモードでも問題の半分に書き、解答の半分は問題の半分と違う。範囲外の番号（モード０）と空の欄は空
    <Theory>
    <InlineData("1,2,5,6,9,10")>
    <InlineData("30,107,18,149,195,194")>
    <InlineData("60,80,196,0,73,39")>
    <InlineData("1,,5,6,9,")>
    Public Sub Rokumon(bangou As String)
        Try
            Dim f = hiraku()
            Dim n = bangou.Split(","c)
            For i = 1 To 6
                Ctl(f, "TextBox" & i).Text = n(i - 1)
            Next
            f.Button2.PerformClick()
            Dim b = sheet("Form153")
            For i = 1 To 6
                Dim x = 650 * ((i + 1) Mod 2)
                Dim y = 250 * ((i - 1) \ 2) + 150
                Dim v = Val(n(i - 1))
                Dim aru = (v >= 1 And v <= 72) Or (v >= 101 And v <= 196)
                Assert.True(aru = Kaita(b, x, x + 640, y - 25, y + 200), "問題 " & n(i - 1))
                Assert.True(aru = Kaita(b, x, x + 640, y + 1040 - 25, y + 1240), "解答 " & n(i - 1))
                Dim tigau = False
                For yy = y - 45 To y + 200 Step 2
                    For xx = x To x + 640 Step 2
                        If b.GetPixel(xx, yy) <> b.GetPixel(xx, yy + 1040) Then tigau = True : Exit For
                    Next
                    If tigau Then Exit For
                Next
                Assert.True(aru = tigau, n(i - 1))
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    'ランダム（Button7）：リストから１つずつ選んで Label16～21 に出し、Form153 を開く
    <Fact>
    Public Sub Random()
        Try
            Dim f = hiraku()
            Dim risuto = {"3,5^8,101", "72", "150^152", "7,196", "18,60", "194"}
            For i = 0 To 5
                Ctl(f, "TextBox" & (i + 9)).Text = risuto(i)
            Next
            f.Button7.PerformClick()
            Assert.Contains(CInt(f.Label16.Text), {3, 5, 6, 7, 8, 101})
            Assert.Equal("72", f.Label17.Text)
            Assert.Contains(CInt(f.Label18.Text), {150, 151, 152})
            Assert.Contains(CInt(f.Label19.Text), {7, 196})
            Assert.Contains(CInt(f.Label20.Text), {18, 60})
            Assert.Equal("194", f.Label21.Text)
            Assert.True(Kaita(sheet("Form153"), 0, 1300, 1190, 1900))
        Finally
            Tojiru()
        End Try
    End Sub

    'ランダム：空の区切り（先頭の「,」）は飛ばし、300 をこえる数になるリストも読む
    <Theory>
    <InlineData(",7", 7, 7)>
    <InlineData("101^196,101^196,101^196,101^196", 101, 196)>
    Public Sub Random_Risuto(risuto As String, mi As Integer, ma As Integer)
        Try
            Dim f = hiraku()
            f.TextBox9.Text = risuto
            f.Button7.PerformClick()
            Assert.InRange(CInt(f.Label16.Text), mi, ma)
        Finally
            Tojiru()
        End Try
    End Sub

    '保存して消して呼び込むと元に戻る（data\3Kmon、data\3KRmon）
    <Fact>
    Public Sub Hozon_Yobikomi()
        Dim mae = sagyou()
        Try
            Dim f = hiraku()
            Dim ti = {"1", "72", "101", "196", "18", "60"}
            Dim tr = {"3,5^8", "101", "7,9", "150^152", "1", "196"}
            For i = 1 To 6
                Ctl(f, "TextBox" & i).Text = ti(i - 1)
                Ctl(f, "TextBox" & (i + 8)).Text = tr(i - 1)
            Next
            f.ComboBox1.Text = "k1" : f.Button3.PerformClick()
            f.ComboBox3.Text = "r1" : f.Button5.PerformClick()
            f.Button8.PerformClick() : f.Button9.PerformClick()
            Assert.Equal("", f.TextBox1.Text)
            Assert.Equal("", f.TextBox9.Text)
            f.ComboBox2.Text = "k1" : f.Button4.PerformClick()
            f.ComboBox4.Text = "r1" : f.Button6.PerformClick()
            For i = 1 To 6
                Assert.Equal(ti(i - 1), Ctl(f, "TextBox" & i).Text)
                Assert.Equal(tr(i - 1), Ctl(f, "TextBox" & (i + 8)).Text)
            Next
        Finally
            Tojiru()
            Environment.CurrentDirectory = mae
        End Try
    End Sub

    '呼込は「\」がちょうど５つ（６つの欄）のときだけ分ける。ほかは全部空に
    <Theory>
    <InlineData("1\2\3\4\5\6", "1|2|3|4|5|6")>
    <InlineData("1\2\3\4\5", "|||||")>
    <InlineData("1\2\3\4\5\6\7", "|||||")>
    Public Sub Yobikomi_Bunkatsu(naiyou As String, kekka As String)
        Dim mae = sagyou()
        Try
            IO.File.WriteAllText("data/3Kmon/k", naiyou)
            IO.File.WriteAllText("data/3KRmon/r", naiyou)
            Dim f = hiraku()
            f.ComboBox2.Text = "k" : f.Button4.PerformClick()
            f.ComboBox4.Text = "r" : f.Button6.PerformClick()
            Dim k = kekka.Split("|"c)
            For i = 1 To 6
                Assert.Equal(k(i - 1), Ctl(f, "TextBox" & i).Text)
                Assert.Equal(k(i - 1), Ctl(f, "TextBox" & (i + 8)).Text)
            Next
        Finally
            Tojiru()
            Environment.CurrentDirectory = mae
        End Try
    End Sub

    'syoki：前の問題の途中式が次の問題に残らない（194 は途中式を作らない）
    <Fact>
    Public Sub Syoki_Tochuushiki()
        Try
            Dim f = hiraku()
            Dim n = {"18", "194", "195", "194", "1", "194"}
            For i = 1 To 6
                Ctl(f, "TextBox" & i).Text = n(i - 1)
            Next
            f.Button2.PerformClick()
            For Each i In {2, 4, 6}
                For Each st In {f.monstkota0, f.monstkota1, f.monstkota2, f.monstkota3, f.monstkota4, f.monstkota5, f.monstkota6, f.monstkota7, f.monstkota8}
                    Assert.Equal("", st(i))
                Next
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    '1～72、101～196 のどの番号も、何度作っても例外なし、止まらない
    <Fact>
    Public Sub SikiAtai_Zenbu()
        Dim f = New Form151()
        Dim ayamari As Exception = Nothing
        Dim t As New Threading.Thread(
            Sub()
                Try
                    For r = 1 To 2000
                        For n = 1 To 196
                            If n <= 72 Or n > 100 Then
                                f.SikiAtai(n)
                                Assert.NotEqual("", f.monst0)
                                '195、196 の途中式を上にずらしても同じ式が２度出ない
                                If n > 194 And f.stkota3 <> "" Then Assert.NotEqual(f.stkota2, f.stkota3)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    ayamari = ex
                End Try
            End Sub)
        t.IsBackground = True
        t.Start()
        Assert.True(t.Join(120000), "止まった")
        Assert.Null(ayamari)
        f.Dispose()
    End Sub

    '素因数分解：７乗以上の素因数も落とさない（最初の因数でも、あとの因数でも）
    <Theory>
    <InlineData(128, "8^×2")>
    <InlineData(4374, "2×27^×3")>
    Public Sub Soinsubunkai(num As Integer, kekka As String)
        Dim f = New Form151()
        Try
            Assert.Equal(kekka, f.Soinsubunkai(num))
        Finally
            f.Dispose()
        End Try
    End Sub

    '何度作っても、答え（mkota0）や途中式に崩れた形が出ない
    <Theory>
    <InlineData(56, "mkota0", "~")>
    <InlineData(69, "stkota0", "\)\^\(")>
    <InlineData(72, "stkota1", "\)[a-z]")>
    <InlineData(103, "mkota0", "#(\d+)/\1#")>
    <InlineData(108, "mkota0", "&(4|9|16|25|36|49|64|81)&")>
    <InlineData(118, "mkota0", "#\d*[02468](√\d+)?/\d*[02468]#")>
    <InlineData(128, "mkota0", "^\+")>
    <InlineData(177, "stkota1", "=&")>
    <InlineData(182, "mkota0", "&0&")>
    <InlineData(193, "stkota1", "^[a-z]=")>
    Public Sub SikiAtai_Katachi(bangou As Integer, namae As String, dame As String)
        Dim f = New Form151()
        Try
            For r = 1 To 3000
                f.SikiAtai(bangou)
                Dim st = CStr(GetType(Form151).GetField(namae).GetValue(f))
                Assert.False(Regex.IsMatch(st, dame), bangou & " " & namae & ": " & st)
            Next
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
