''' <summary>
''' UI tests for units 1 to 7. Each unit form is reached through Tangen and driven by button clicks,
''' then checked in one of two ways: by counting dark pixels with Sumi, or by matching its generated
''' strings (monst, mkota, stkota, miti) late-bound or with regular expressions. Sets and Sheets
''' feed the theories with every unit crossed with the twelve set buttons and the five sheet
''' buttons, and Hiraita finds an open form by its Name. xUnit disposes the class instance after
''' each test, and Dispose closes every open form, so the next test starts with none.
''' </summary>
Public Class Units1to7
    Implements IDisposable

    Public Shared ReadOnly Property Sets As IEnumerable(Of Object())
        Get
            ' 7 units × 12 set numbers gives 84 cases, each passed as {n, k}.
            Return From n In Enumerable.Range(1, 7), k In {1, 2, 3, 4, 5, 6, 7, 8, 9, 11, 15, 16} Select New Object() {n, k}
        End Get
    End Property

    Public Shared ReadOnly Property Sheets As IEnumerable(Of Object())
        Get
            ' 7 × 5 gives 35 cases; "13:6" on unit 2 presses Button13 and reads Form26.
            Return From n In Enumerable.Range(1, 7), s In {"10:2", "20:3", "21:4", "13:6", "14:7"} Select New Object() {n, s}
        End Get
    End Property

    Private Shared Function Hiraita(name As String) As Form
        ' OpenForms matches on the form's Name and gives Nothing when no open form has it.
        Return Application.OpenForms(name)
    End Function

    ' y0～y1 の行にある黒い点の数（一部だけの LockBits は Mono では上に書き戻されるので全体を読む）
    Private Shared Function Sumi(img As Image, haba As Integer, y0 As Integer, y1 As Integer) As Integer
        Dim b = CType(img, Bitmap)
        ' In 32bpp ARGB each pixel is stored in memory as blue, green, red, alpha, so byte offset
        ' 0 is blue and offset 3 is alpha.
        Dim d = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), Drawing.Imaging.ImageLockMode.ReadOnly, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim px(d.Stride * d.Height - 1) As Byte
        ' Copies Stride × Height bytes into a managed array and unlocks at once, so the counting
        ' loop works on a snapshot.
        Runtime.InteropServices.Marshal.Copy(d.Scan0, px, 0, px.Length)
        b.UnlockBits(d)
        Dim kazu = 0
        ' Rows y0 to y1-1 and columns 0 to haba-1 are read without clamping, so y1 must not exceed
        ' the height or haba the width; pixel (x, y) starts at y × Stride + x × 4.
        For y = y0 To y1 - 1
            For x = 0 To haba - 1
                ' A point counts when it is dark (blue below 128) and mostly opaque (alpha above
                ' 128).
                If px(y * d.Stride + x * 4) < 128 AndAlso px(y * d.Stride + x * 4 + 3) > 128 Then kazu += 1
            Next
        Next
        Return kazu
    End Function

    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    <InlineData(4)>
    <InlineData(5)>
    <InlineData(6)>
    <InlineData(7)>
    Public Sub Form1noButtonga_TangenwoHiraku(n As Integer)
        Assert.True(Tangen(n).Visible)
    End Sub

    <Theory>
    <MemberData(NameOf(Sets))>
    Public Sub SetButtonga_10MonToKotaewoKaku(n As Integer, k As Integer)
        Dim f = Tangen(n)
        Ctl(Of RadioButton)(f, "RadioButton6").Checked = True
        Ctl(Of Button)(f, "Button" & k).PerformClick()
        Dim pic = Ctl(Of PictureBox)(f, "PictureBox1")
        ' Total ink over the first 610 rows, kept to compare with the answer view.
        Dim mon = Sumi(pic.Image, 600, 0, 610)
        ' Rows 555 to 609 must have ink, or the tenth problem was not drawn.
        Assert.True(Sumi(pic.Image, 600, 555, 610) > 0, "10問目")
        Assert.True(Ctl(Of Button)(f, "Button12").Visible)
        Ctl(Of Button)(f, "Button12").PerformClick()
        ' pic.Image is read again after the click, so the check holds whether the answers go onto
        ' the same bitmap or a new one.
        Assert.True(Sumi(pic.Image, 600, 0, 610) > mon, "答表示")
    End Sub

    <Theory>
    <MemberData(NameOf(Sheets))>
    Public Sub Sheetga_MondaiToKaitouwoKaku(n As Integer, s As String)
        Dim f = Tangen(n)
        Ctl(Of Button)(f, "Button1").PerformClick()
        For t = 3 To 8
            ' For "13:6" the boxes get 1 to 6. For "14:7" TextBox3 to TextBox6 get 7 to 10 and the
            ' last two stay empty. For the other sheets all boxes are empty.
            Ctl(Of TextBox)(f, "TextBox" & t).Text = If(s = "13:6", (t - 2).ToString(), If(s = "14:7" And t < 7, (t + 4).ToString(), ""))
        Next
        Ctl(Of Button)(f, "Button" & s.Split(":"c)(0)).PerformClick()
        ' Sheet k of unit n is found by Name, e.g. "20:3" on unit 4 reads Form43.
        Dim img = Ctl(Of PictureBox)(Hiraita("Form" & n & s.Split(":"c)(1)), "PictureBox1").Image
        ' Across 1300 columns, rows above 1040 must hold the problems and rows from 1040 to the
        ' bottom the answers.
        Assert.True(Sumi(img, 1300, 0, 1040) > 0, "問題")
        Assert.True(Sumi(img, 1300, 1040, img.Height) > 0, "解答")
    End Sub

    <Theory>
    <InlineData(1, 12, 16)>
    <InlineData(2, 7, 7)>
    <InlineData(3, 12, 16)>
    <InlineData(4, 4, 4)>
    <InlineData(5, 4, 4)>
    <InlineData(6, 4, 4)>
    <InlineData(7, 8, 8)>
    Public Sub Tilega_SonoSetdeTangenwoHiraku(n As Integer, tile As Integer, k As Integer)
        Dim f As Object = Tangen(n)
        Ctl(Of Button)(f, "Button" & k).PerformClick()
        ' The look of set k, taken from monst(0) and miti(1) and read late-bound through Object.
        Dim kata As String = f.monst(0) & f.miti(1)
        ' Switching to set 1 first means a later match must come from the tile, not from state
        ' left by set k; no data row uses k = 1.
        Ctl(Of Button)(f, "Button1").PerformClick()
        Ctl(Of Button)(f, "Button24").PerformClick()
        ' The tile picture for set k, e.g. unit 1 uses PictureBox12 for set 16.
        Dim pb = Ctl(Of PictureBox)(Hiraita("Form" & n & "5"), "PictureBox" & tile)
        Assert.NotNull(pb.Image)
        Kurikku(pb)
        Dim f2 As Object = Hiraita("Form" & n & "1")
        ' After the click, the form named Form n1 must be a new instance with the same monst(0)
        ' and miti(1) and ink in rows 555 to 609.
        Assert.NotSame(f, f2)
        Assert.Equal(kata, f2.monst(0) & f2.miti(1))
        Assert.True(Sumi(Ctl(Of PictureBox)(f2, "PictureBox1").Image, 600, 555, 610) > 0)
    End Sub

    ' 単元3 の (ax+by+c)^ の途中式は c の符号で ±2×c×(ax+by)
    <Fact>
    Public Sub Tenkai_NijouNoTochuuShikiNoFugou()
        Dim f As Object = Tangen(3)
        Ctl(Of Button)(f, "Button11").PerformClick()
        For i = 1 To 10
            ' Takes the sign before the last constant, e.g. "-" from "(2x+3y-5)^", and expects
            ' ")^-2×" in the matching stkota entry.
            Dim fugou = Regex.Match(f.monst(i), "([+-])\d+\)\^$").Groups(1).Value
            Assert.Contains(")^" & fugou & "2×", f.stkota(i))
        Next
    End Sub

    ' 単元5 の ex(x+a)(x+b) で a = b の答えは ex(x+a)^（~ は 3 乗）
    <Fact>
    Public Sub Insuubunkai_OnajiInsuuWaNijou()
        KatachiGaDenai(Tangen(5), "Button8", 20, "mkota", 0, "\)~$")
    End Sub

    ' 単元1 の a(bx+cy+d) と (bx+cy+d)×a で、d×a の係数が ±1 の答えは 1 を書かない（+x、-x）
    <Fact>
    Public Sub Bunpai_KeisuuIchiWaKakanai()
        Dim f = Tangen(1)
        ' Both Button3 and Button4 are checked; an answer ending in "+1x" or "-1y" fails.
        For Each k In {3, 4}
            KatachiGaDenai(f, "Button" & k, 200, "mkota", 0, "[-+]1[a-z]$")
        Next
    End Sub

    ' 単元6 の (x+ay)^+p(x+ay)+q の途中式に余分な文字がない
    <Fact>
    Public Sub Insuubunkai_OkikaeNoTochuuShiki()
        Dim f As Object = Tangen(6)
        Ctl(Of Button)(f, "Button16").PerformClick()
        For i = 1 To 10
            ' stkota(i+10) must have no letter straight after a closing parenthesis, such as ")a".
            Assert.DoesNotMatch("\)[a-z]", f.stkota(i + 10))
        Next
    End Sub

    ' 単元6 の (x+ay)^+p(x+ay)+q で p = 0 のときの途中式は (x+ay)^+q
    <Fact>
    Public Sub Insuubunkai_OkikaeNoTochuuShikiNiPGaNai()
        KatachiGaDenai(Tangen(6), "Button9", 20, "stkota", 0, "\)\^\(")
    End Sub

    ' 単元7 の √(a^/b^) と (√(a/b))^ の答えは約分しきる（21～30 の同じ数どうしで n/n が残らない）
    <Theory>
    <InlineData("Button3")>
    <InlineData("Button5")>
    Public Sub Heihoukon_BunsuuWoYakubunSuru(botan As String)
        ' The backreference matches an answer that is only "#n/n#", e.g. "#25/25#".
        KatachiGaDenai(Tangen(7), botan, 100, "mkota", 0, "^#(\d+)/\1#$")
    End Sub

    ' 単元7 の a√b×c√d で a = c = 1 のとき、途中式の根号の前に 1 を書かない
    <Fact>
    Public Sub Heihoukon_TochuuShikiNi1woKakanai()
        ' Checks stkota from offset 10 for a step that starts with "1&".
        KatachiGaDenai(Tangen(7), "Button9", 40, "stkota", 10, "^1&")
    End Sub

    '番号の欄に Integer に入らない数（貼り付けなど）：落ちずに「1～10」のメッセージを出し、欄を空にする
    <Theory>
    <InlineData(1, "Button13")>
    <InlineData(1, "Button14")>
    <InlineData(2, "Button13")>
    <InlineData(2, "Button14")>
    <InlineData(3, "Button13")>
    <InlineData(4, "Button13")>
    <InlineData(5, "Button13")>
    <InlineData(6, "Button13")>
    <InlineData(7, "Button13")>
    Public Sub BangouGaNagasugiru(tan As Integer, botan As String)
        Assert.Equal("", Nagasugiru(Tangen(tan), botan))
    End Sub

    '番号の欄が空：「1～10」のメッセージを出して止まり、空の番号を読めないシートを開かない
    <Theory>
    <InlineData(1, "Button13", "Form16")>
    <InlineData(1, "Button14", "Form17")>
    <InlineData(2, "Button13", "Form26")>
    <InlineData(2, "Button14", "Form27")>
    <InlineData(3, "Button13", "Form36")>
    <InlineData(3, "Button14", "Form37")>
    <InlineData(4, "Button13", "Form46")>
    <InlineData(4, "Button14", "Form47")>
    <InlineData(5, "Button13", "Form56")>
    <InlineData(5, "Button14", "Form57")>
    <InlineData(6, "Button13", "Form66")>
    <InlineData(6, "Button14", "Form67")>
    <InlineData(7, "Button13", "Form76")>
    <InlineData(7, "Button14", "Form77")>
    Public Sub BangouGaKara(tan As Integer, botan As String, sheetmei As String)
        Assert.False(KaraDeHiraku(Tangen(tan), botan, sheetmei))
    End Sub

    <Theory>
    <InlineData("&15&-&11&", 104)>
    <InlineData("√ßá", 51)>
    <InlineData("Æ^~", 34)>
    <InlineData("xmw", 59)>
    <InlineData("×÷あ", 84)>
    <InlineData("1(-", 42)>
    Public Sub Mojinagasa(s As String, naga As Integer)
        ' Calls the module function mojinagasa directly and compares the length value it returns
        ' for each string.
        Assert.Equal(naga, _3年小テスト.mojinagasa(s))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the collection first, because closing a form removes it from OpenForms
        ' during the loop.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

End Class
