'テストで共通に使うもの：Form1 から単元を開く、コントロールを名前で探してクリックする、黒い点を探す、フォームを閉じる
Module Tegaru

    'Form1 のボタン n で単元 n の選択フォームを開く
    Function Tangen(n As Integer) As Form
        Dim f1 = _3年小テスト.My.MyProject.Forms.Form1
        f1.Show()
        Ctl(Of Button)(f1, "Button" & n).PerformClick()
        ' Finds the opened form by name, for example n = 15 gives "Form151". The result is Nothing
        ' if the click opened no such form.
        Return Application.OpenForms("Form" & n & "1")
    End Function

    Function Ctl(f As Form, name As String) As Control
        ' Searches child controls at every depth and takes the first match. An unknown name
        ' throws, because the array it indexes is empty.
        Return f.Controls.Find(name, True)(0)
    End Function

    Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(Ctl(f, name), T)
    End Function

    'PictureBox などのクリック（PerformClick がない）
    Sub Kurikku(c As Control)
        ' OnClick is protected, so it is invoked through reflection to raise Click with empty
        ' arguments, the same way a user click would.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    '黒い点がある（x0 から x1、y0 から y1 の間、2 px おき）
    Function Kaita(b As Bitmap, x0 As Integer, x1 As Integer, y0 As Integer, y1 As Integer) As Boolean
        ' Both ranges are clamped to the bitmap's last row and column, so callers may pass bounds
        ' past the edge. A sampled pixel counts as drawn when its red value is below 128.
        For y = y0 To Math.Min(y1, b.Height - 1) Step 2
            For x = x0 To Math.Min(x1, b.Width - 1) Step 2
                If b.GetPixel(x, y).R < 128 Then Return True
            Next
        Next
        Return False
    End Function

    Function Kaita(b As Bitmap, y0 As Integer, y1 As Integer) As Boolean
        ' Checks the full width of the bitmap between rows y0 and y1.
        Return Kaita(b, 0, b.Width - 1, y0, y1)
    End Function

    '番号の欄に kazu（ふだんは Integer に入らない数）を入れてボタンを押す（出たメッセージはタイマーで閉じる）。そのあとの欄の文字
    Function Nagasugiru(f As Form, botan As String, Optional kazu As String = "99999999999") As String
        Ctl(f, "TextBox3").Text = kazu
        ' The ticks run inside the loop of any modal box the click opens and close it, which lets
        ' PerformClick return. Using disposes the timer once the click has finished.
        Using t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       m.Close()
                                   Next
                               End Sub
            t.Start()
            Ctl(Of Button)(f, botan).PerformClick()
        End Using
        Return Ctl(f, "TextBox3").Text
    End Function

    '番号の欄を空にしてボタンを押す。そのあとシート（型の名前 sheetmei）が開いているか
    Function KaraDeHiraku(f As Form, botan As String, sheetmei As String) As Boolean
        ' An empty kazu leaves the number field blank before the same button press and message
        ' handling.
        Nagasugiru(f, botan, "")
        Return Application.OpenForms.Cast(Of Form)().Any(Function(x) x.GetType().Name = sheetmei)
    End Function

    'セットのボタンを kaisuu 回押し、そのたびに 10 問の配列 hairetsu（mkota、stkota。番号は i + zure）に形 kata が出ないことを確かめる
    Sub KatachiGaDenai(f As Form, botan As String, kaisuu As Integer, hairetsu As String, zure As Integer, kata As String)
        For t = 1 To kaisuu
            Ctl(Of Button)(f, botan).PerformClick()
            For i = 1 To 10
                ' CallByName reads the array field named by hairetsu through late binding. zure
                ' shifts which ten elements are checked, for example zure = 10 checks 11 to 20.
                Assert.DoesNotMatch(kata, CStr(CallByName(f, hairetsu, CallType.Get)(i + zure)))
            Next
        Next
    End Sub

    Sub Tojiru()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            ' The collection is copied first because disposing a form removes it from OpenForms
            ' while the loop runs.
            f.Dispose()
        Next
    End Sub

End Module
