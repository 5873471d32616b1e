''' <summary>
''' UI tests for the unit selection forms 11 to 14 and the sheets, tile pickers and problem
''' generators they open. Sentaku reaches a form through the project's default-instance property
''' named "Form" &amp; n &amp; k. Kuro counts dark pixels on a 3-pixel grid of a picture box image,
''' and Kigen runs a body on a background thread under a time limit. Most tests press buttons and
''' then either count ink in fixed pixel bands or read late-bound string arrays such as monst, mkota
''' and stkota with CallByName. Tests that show forms call Tojiru in Finally, so it also runs when
''' an assertion fails.
''' </summary>
Public Class Units11to14

    '単元 n の Form n k の既定のインスタンス（k を略すと選択フォーム）
    Shared Function Sentaku(n As Integer, Optional k As Integer = 1) As Form
        ' Reads the property by reflection from My.MyProject.MyForms, so n = 13 with the default k
        ' gives "Form131" and k = 6 gives "Form136"; when no property has that name, GetProperty
        ' returns Nothing and the call throws.
        Return CType(GetType(_3年小テスト.My.MyProject.MyForms).GetProperty("Form" & n & k).GetValue(_3年小テスト.My.MyProject.Forms), Form)
    End Function

    '黒い点の数（3 px おき）
    Shared Function Kuro(img As Image, y0 As Integer, y1 As Integer) As Integer
        ' The image must really be a Bitmap, or the cast throws.
        Dim b = CType(img, Bitmap), n = 0
        ' Rows run from y0 up to the smaller of y1 and the height, every third row and column; a
        ' 600-wide image over rows 60 to 600 gives 180 rows by 200 columns, at most 36000 points,
        ' so thresholds like 50 or 100 need only a little ink. If y0 is at or past the height, the
        ' result is 0.
        For y = y0 To Math.Min(y1, b.Height) - 1 Step 3
            For x = 0 To b.Width - 1 Step 3
                ' A point counts when red is below 128 and it is not fully transparent.
                If b.GetPixel(x, y).R < 128 AndAlso b.GetPixel(x, y).A > 0 Then n += 1
            Next
        Next
        Return n
    End Function

    '時間内に終わらない（止まる）と失敗。別のスレッドではフォームを表示しない（mono が落ちる）
    Shared Sub Kigen(act As Action)
        Dim err As Exception = Nothing
        ' The exception is caught and stored on the worker thread, because an unhandled one there
        ' would never reach the test thread.
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              act()
                                          Catch ex As Exception
                                              err = ex
                                          End Try
                                      End Sub)
        ' A background thread does not keep the process alive, so a body that never returns is
        ' abandoned instead of blocking exit.
        t.IsBackground = True
        t.Start()
        ' Join waits at most 60000 ms and returns False while the body is still running, which
        ' fails the test with "time limit".
        Assert.True(t.Join(60000), "time limit")
        ' Rethrows with the full ToString text so the worker's own stack trace shows in the
        ' failure.
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ''' <summary>
    ''' These are the twelve set buttons, the same set numbers used by Units1to7.Sets and
    ''' Units8to10.
    ''' </summary>
    Shared ReadOnly setto As String() = {"Button1", "Button2", "Button3", "Button4", "Button5", "Button6", "Button7", "Button8", "Button9", "Button11", "Button15", "Button16"}

    <Theory>
    <InlineData(11)>
    <InlineData(12)>
    <InlineData(13)>
    <InlineData(14)>
    Public Sub Form1kara_SubeteNoSettoTo答表示(n As Integer)
        Try
            _3年小テスト.My.MyProject.Forms.Form1.Show()
            ' Opens the unit from the main menu: for n = 12 this clicks Button12 on Form1 and
            ' expects Form121 to be shown.
            Ctl(Of Button)(_3年小テスト.My.MyProject.Forms.Form1, "Button" & n).PerformClick()
            Dim c = Sentaku(n)
            Assert.True(c.Visible)
            Dim pb = Ctl(Of PictureBox)(c, "PictureBox1")
            For Each b In setto
                ' Re-checked before each set, because pressing Button12 in the previous round may
                ' have changed the mode.
                Ctl(Of RadioButton)(c, "RadioButton6").Checked = True
                Ctl(Of Button)(c, b).PerformClick()
                Assert.True(Kuro(pb.Image, 60, 600) > 50, b)
                Assert.True(Ctl(c, "Button12").Visible, b)
                ' Wiping the image white first means the count after Button12 measures only what
                ' the answer click draws, not what the set click left.
                Using gr = Graphics.FromImage(pb.Image)
                    gr.Clear(Color.White)
                End Using
                Ctl(Of Button)(c, "Button12").PerformClick()
                Assert.True(Kuro(pb.Image, 60, 600) > 50, b & " 答表示")
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    '方程式（モード３）と連立方程式（モード５）のシート５種：問題と解答の両方が書かれる
    <Theory>
    <InlineData(11, "Button11")>
    <InlineData(12, "Button8")>
    <InlineData(13, "Button9")>
    <InlineData(14, "Button6")>
    <InlineData(14, "Button15")>
    Public Sub Sheet_MondaiToKaitou(n As Integer, b As String)
        Try
            Dim c = Sentaku(n)
            c.Show()
            Ctl(Of Button)(c, b).PerformClick()
            ' TextBox3 to TextBox8 get 4 to 9, so every numbered box has a value before any sheet
            ' button is pressed.
            For t = 3 To 8
                Ctl(c, "TextBox" & t).Text = (t + 1).ToString()
            Next
            ' Each entry is button:k, and k picks the sheet form, so "Button13:6" on unit 14 reads
            ' Form146.
            For Each s In {"Button10:2", "Button20:3", "Button21:4", "Button13:6", "Button14:7"}
                Ctl(Of Button)(c, s.Split(":"c)(0)).PerformClick()
                ' The k part is a string and is converted to Integer when passed to Sentaku.
                Dim f = Sentaku(n, s.Split(":"c)(1))
                Dim img = Ctl(Of PictureBox)(f, "PictureBox1").Image
                Assert.True(Kuro(img, 120, 1000) > 100, s)
                ' The lower band must hold more ink than the 120–1000 band, not just some ink.
                Assert.True(Kuro(img, 1160, 1940) > Kuro(img, 120, 1000), s)
                ' Closed before the next button opens another sheet.
                f.Close()
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    <Theory>
    <InlineData(11)>
    <InlineData(12)>
    <InlineData(13)>
    <InlineData(14)>
    Public Sub Tile_SettoWoYomu(n As Integer)
        Try
            Dim c = Sentaku(n)
            c.Show()
            Ctl(Of Button)(c, "Button24").PerformClick()
            ' The tile form is looked up by its Name, e.g. "Form135" for unit 13.
            Dim t = Application.OpenForms("Form" & n & "5")
            Kurikku(Ctl(t, "PictureBox10"))
            ' The selection form is fetched again instead of reusing c, so the checks look at
            ' whatever instance the default-instance property now returns.
            c = Sentaku(n)
            Assert.True(c.Visible)
            ' Late-bound read of monst(10); an empty string there means the set was not filled
            ' through index 10.
            Assert.False(String.IsNullOrEmpty(CallByName(c, "monst", CallType.Get)(10)))
            Assert.True(Kuro(Ctl(Of PictureBox)(c, "PictureBox1").Image, 60, 600) > 50)
        Finally
            Tojiru()
        End Try
    End Sub

    '解の公式（Form131 Mon9, Mon10）：判別式が 0 のもの（√0）は出さない
    <Theory>
    <InlineData("Button9")>
    <InlineData("Button11")>
    Public Sub Form131_KaiNoKoushiki_Root0Nashi(b As String)
        Try
            Dim c = Sentaku(13)
            c.Show()
            ' Forty clicks of ten answers each check 400 generated strings, mkota(1) to mkota(10).
            For k = 1 To 40
                Ctl(Of Button)(c, b).PerformClick()
                For i = 1 To 10
                    Dim s As String = CallByName(c, "mkota", CallType.Get)(i)
                    Assert.DoesNotContain("&0&", s)
                    Assert.DoesNotContain("√0", s)
                Next
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    '平方根の方程式（Form131 Mon8）：答えの根号の中に平方数（√4 など）を残さない
    <Fact>
    Public Sub Form131_HeihoukonNoKotae_HeihousuuNashi()
        Try
            Dim c = Sentaku(13)
            c.Show()
            ' The pattern catches a root of 4, 9, 16, 25 or 36 directly followed by & or /, as in
            ' "√9/".
            KatachiGaDenai(c, "Button8", 200, "mkota", 0, "[&√](4|9|16|25|36)[&/]")
        Finally
            Tojiru()
        End Try
    End Sub

    '素因数分解（Form131, Form141）：6 乗より上の素因数も落とさない（2 の 7 乗 = 8^×2、2×3 の 7 乗 = 2×27^×3）
    <Theory>
    <InlineData(13)>
    <InlineData(14)>
    Public Sub Soinsubunkai_NanajouIjou(n As Integer)
        ' The form is only created, not shown, and Soinsubunkai is called late-bound through
        ' Object, so this test needs no Finally with Tojiru.
        Dim c As Object = Sentaku(n)
        Assert.Equal("8^×2", c.Soinsubunkai(128))
        Assert.Equal("2×27^×3", c.Soinsubunkai(4374))
    End Sub

    '番号の欄に Integer に入らない数（貼り付けなど）：落ちずに「1～10」のメッセージを出し、欄を空にする
    <Theory>
    <InlineData(11, "Button13")>
    <InlineData(11, "Button14")>
    <InlineData(12, "Button13")>
    <InlineData(13, "Button13")>
    <InlineData(14, "Button13")>
    Public Sub BangouGaNagasugiru(tan As Integer, botan As String)
        Try
            Assert.Equal("", Nagasugiru(Tangen(tan), botan))
        Finally
            Tojiru()
        End Try
    End Sub

    '番号の欄が空：「1～10」のメッセージを出して止まり、空の番号を読めないシートを開かない（シートの Name はどれも Form82 なので、KaraDeHiraku は型で見る）
    <Theory>
    <InlineData(11, "Button13", "Form116")>
    <InlineData(11, "Button14", "Form117")>
    <InlineData(12, "Button13", "Form126")>
    <InlineData(12, "Button14", "Form127")>
    <InlineData(13, "Button13", "Form136")>
    <InlineData(13, "Button14", "Form137")>
    <InlineData(14, "Button13", "Form146")>
    <InlineData(14, "Button14", "Form147")>
    Public Sub BangouGaKara(tan As Integer, botan As String, sheetmei As String)
        Try
            ' sheetmei is a type name, e.g. Form136 for unit 13 with Button13; False means no
            ' sheet of that type opened.
            Assert.False(KaraDeHiraku(Tangen(tan), botan, sheetmei))
        Finally
            Tojiru()
        End Try
    End Sub

    '係数（"", "+", "-" は 1, 1, -1）
    Shared Function Kei(s As String) As Integer
        If s = "" Or s = "+" Then Return 1
        If s = "-" Then Return -1
        ' Other text such as "-3" or "+12" gives -3 and 12; text that is not a number throws and
        ' fails the test.
        Return Integer.Parse(s)
    End Function

    '(s+a)(s+b)=cs+d の途中式は s^+Bs+C=0 と (s+p)(s+q)=0（B=a+b-c, C=ab-d）。Mon12 は止まらない
    <Theory>
    <InlineData("Mon10")>
    <InlineData("Mon11")>
    <InlineData("Mon12")>
    Public Sub Form111_TochuushikiWaJibunNoShiki(m As String)
        ' The whole check runs inside Kigen, so a generator that loops forever fails at the time
        ' limit instead of hanging the run.
        Kigen(Sub()
                  Dim c = Sentaku(11)
                  ' r1 reads monst(i) as (s+a)(s+b)=cs+d: group 2 is a, 3 is b, 4 the optional
                  ' coefficient of the letter on the right and 5 the optional constant.
                  Dim r1 As New Regex("^\(([a-z])([+-]\d+)\)\([a-z]([+-]\d+)\)=(?:([+-]?\d*)[a-z])?([+-]?\d+)?$")
                  ' r2 reads stkota(i+10) as s^+Bs+C=0, with B in group 2 and C in group 3; the B
                  ' term needs a sign, and a missing term means B = 0.
                  Dim r2 As New Regex("^([a-z])\^(?:([+-]\d*)[a-z])?([+-]\d+)?=0$")
                  ' r3 reads stkota(i+20) as (s+p)(s+q)=0, with p and q in groups 2 and 3.
                  Dim r3 As New Regex("^\(([a-z])([+-]\d+)\)\([a-z]([+-]\d+)\)=0$")
                  For k = 1 To 200
                      CallByName(c, m, CallType.Method)
                      For i = 1 To 10
                          Dim m1 = r1.Match(CallByName(c, "monst", CallType.Get)(i))
                          Dim m2 = r2.Match(CallByName(c, "stkota", CallType.Get)(i + 10))
                          Dim m3 = r3.Match(CallByName(c, "stkota", CallType.Get)(i + 20))
                          ' The problem text is the failure message, so a failing case shows which
                          ' equation broke the format.
                          Assert.True(m1.Success And m2.Success And m3.Success, CallByName(c, "monst", CallType.Get)(i))
                          Dim a = Integer.Parse(m1.Groups(2).Value), bb = Integer.Parse(m1.Groups(3).Value)
                          ' In "=x+2" group 4 matches empty and Kei gives 1; with no letter term
                          ' the group is unmatched and c is 0, and d is 0 likewise when no
                          ' constant is written.
                          Dim cc = If(m1.Groups(4).Success, Kei(m1.Groups(4).Value), 0)
                          Dim d = If(m1.Groups(5).Success, Integer.Parse(m1.Groups(5).Value), 0)
                          Dim p = Integer.Parse(m3.Groups(2).Value), q = Integer.Parse(m3.Groups(3).Value)
                          Dim bq = If(m2.Groups(2).Success, Kei(m2.Groups(2).Value), 0)
                          Dim cq = If(m2.Groups(3).Success, Integer.Parse(m2.Groups(3).Value), 0)
                          ' Worked case: (x+1)(x+4)=2x+2 gives a=1, b=4, c=2, d=2, so B = 1+4-2 =
                          ' 3 and C = 4-2 = 2, i.e. x^+3x+2=0, and (x+1)(x+2)=0 has p+q = 3 and pq
                          ' = 2.
                          Assert.Equal(a + bb - cc, bq)
                          Assert.Equal(a * bb - d, cq)
                          Assert.Equal(bq, p + q)
                          Assert.Equal(cq, p * q)
                      Next
                  Next
              End Sub)
    End Sub

End Class
