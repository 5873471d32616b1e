''' <summary>
''' UI tests for units 8 to 10: set buttons, answer display, the five sheet forms, tile selection,
''' and the shape of generated answers and working steps. Forms are reached through Tangen, and ink
''' is checked with Kaita over pixel bands. Generated arrays such as monst, mondai and stkota are
''' read by reflection on public fields. Open sheets and tile forms are found in OpenForms by type
''' name rather than by Name, and each test calls Tojiru in Finally, including when an assertion
''' fails.
''' </summary>
Public Class Units8to10

    <Theory>
    <InlineData(8)>
    <InlineData(9)>
    <InlineData(10)>
    Public Sub Setto_to_Kotaehyouji(tan As Integer)
        Try
            Dim f = Tangen(tan)
            Dim pb = Ctl(Of PictureBox)(f, "PictureBox1")
            For Each n In {1, 2, 3, 4, 5, 6, 7, 8, 9, 11, 15, 16}
                '答なし（答表示の後は答ありに戻る）
                Ctl(Of RadioButton)(f, "RadioButton6").Checked = True
                Ctl(Of Button)(f, "Button" & n).PerformClick()
                ' Cloned before Button12 so there is a snapshot; if the answers are drawn onto the
                ' same bitmap, comparing pb.Image with itself would never find a change.
                Dim mae = CType(pb.Image.Clone(), Bitmap)
                Assert.True(Kaita(mae, 50, 600), "set " & n)
                Dim b12 = Ctl(Of Button)(f, "Button12")
                Assert.True(b12.Visible, "set " & n)
                b12.PerformClick()
                ' Button12 must hide itself once the answers are shown.
                Assert.False(b12.Visible)
                Dim ato = CType(pb.Image, Bitmap)
                Dim kawatta = False
                ' Compares every second pixel in rows 50 to 600 and columns 0 to 598, leaving both
                ' loops at the first difference.
                For y = 50 To 600 Step 2
                    For x = 0 To 599 Step 2
                        If mae.GetPixel(x, y) <> ato.GetPixel(x, y) Then kawatta = True : Exit For
                    Next
                    If kawatta Then Exit For
                Next
                Assert.True(kawatta, "答表示 set " & n)
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    '各シート：問題の半分と 1040 下の解答の半分に書く。単元 9、10 のシートは自分の選択フォームを読む
    <Theory>
    <InlineData(8, 1, "Button10", "Form82")>
    <InlineData(8, 15, "Button20", "Form83")>
    <InlineData(8, 7, "Button21", "Form84")>
    <InlineData(8, 3, "Button13", "Form86")>
    <InlineData(8, 9, "Button14", "Form87")>
    <InlineData(9, 2, "Button10", "Form92")>
    <InlineData(9, 16, "Button20", "Form93")>
    <InlineData(9, 11, "Button21", "Form94")>
    <InlineData(9, 5, "Button13", "Form96")>
    <InlineData(9, 8, "Button14", "Form97")>
    <InlineData(10, 7, "Button10", "Form102")>
    <InlineData(10, 8, "Button20", "Form103")>
    <InlineData(10, 4, "Button21", "Form104")>
    <InlineData(10, 6, "Button13", "Form106")>
    <InlineData(10, 16, "Button14", "Form107")>
    Public Sub Sheet(tan As Integer, setto As Integer, nbotan As String, sheetmei As String)
        Try
            Dim f = Tangen(tan)
            Ctl(Of Button)(f, "Button" & setto).PerformClick()
            Ctl(Of RadioButton)(f, "RadioButton3").Checked = True
            For n = 3 To 8
                ' TextBox3 to TextBox8 get 8 down to 3, since 11 - n runs from 8 to 3.
                Ctl(f, "TextBox" & n).Text = (11 - n).ToString
            Next
            Ctl(Of Button)(f, nbotan).PerformClick()
            ' First throws when no open form has this type name, which fails the test.
            Dim s = Application.OpenForms.Cast(Of Form)().First(Function(x) x.GetType().Name = sheetmei)
            Dim b = CType(Ctl(Of PictureBox)(s, "PictureBox1").Image, Bitmap)
            ' Reads the public field mondai on the sheet and monst on the selection form; equal
            ' item 1 ties the sheet to this unit's own selection form.
            Dim mondai = CType(s.GetType().GetField("mondai").GetValue(s), String())
            Assert.Equal(CType(f.GetType().GetField("monst").GetValue(f), String())(1), mondai(1))
            '問題の半分、解答の半分（名前の枠の下）
            Assert.True(Kaita(b, 140, 1000))
            Assert.True(Kaita(b, 1180, 1940))
        Finally
            Tojiru()
        End Try
    End Sub

    '番号の欄に Integer に入らない数（貼り付けなど）：落ちずに「1～10」のメッセージを出し、欄を空にする
    <Theory>
    <InlineData(8, "Button13")>
    <InlineData(9, "Button13")>
    <InlineData(10, "Button13")>
    Public Sub BangouGaNagasugiru(tan As Integer, botan As String)
        Try
            Assert.Equal("", Nagasugiru(Tangen(tan), botan))
        Finally
            Tojiru()
        End Try
    End Sub

    '番号の欄が空：「1～10」のメッセージを出して止まり、空の番号を読めないシートを開かない
    <Theory>
    <InlineData(8, "Button13", "Form86")>
    <InlineData(8, "Button14", "Form87")>
    <InlineData(9, "Button13", "Form96")>
    <InlineData(9, "Button14", "Form97")>
    <InlineData(10, "Button13", "Form106")>
    <InlineData(10, "Button14", "Form107")>
    Public Sub BangouGaKara(tan As Integer, botan As String, sheetmei As String)
        Try
            Assert.False(KaraDeHiraku(Tangen(tan), botan, sheetmei))
        Finally
            Tojiru()
        End Try
    End Sub

    '単元 9 の答えに崩れた形が出ない：先頭の「+」（mon4）、根号の前の 1（Mon7, Mon9）、同じ根号の項が二つ（Mon8）
    <Theory>
    <InlineData("Button4", "^\+")>
    <InlineData("Button7", "(^|[+-])1&")>
    <InlineData("Button8", "&(\d+)&.*&\1&")>
    <InlineData("Button9", "(^|[+-])1&")>
    Public Sub Tangen9_KotaeNoKatachi(botan As String, kata As String)
        Try
            ' Each row pairs a set button with a pattern that no mkota answer may match, e.g.
            ' "&(\d+)&.*&\1&" finds the same root number twice.
            KatachiGaDenai(Tangen(9), botan, 200, "mkota", 0, kata)
        Finally
            Tojiru()
        End Try
    End Sub

    '平方根の途中式（Form81 mon4, Mon6）：根号の中の分数は約分し（3/3 にしない）、次の行では平方数を外に出す（6√4 にしない）
    <Theory>
    <InlineData("Button4")>
    <InlineData("Button6")>
    Public Sub Form81_Tochuushiki_YakubunTo_Heihousuu(botan As String)
        Try
            Dim f = Tangen(8)
            For k = 1 To 40
                Ctl(Of Button)(f, botan).PerformClick()
                Dim st = CType(f.GetType().GetField("stkota").GetValue(f), String())
                For i = 1 To 10
                    ' Each fraction written as ¶#a/b# must be fully reduced, with no d from 2 to
                    ' 100 dividing both, so "¶#6/9#" fails at d = 3; the group strings are
                    ' converted for Mod by late binding.
                    For Each m As Match In Regex.Matches(st(i), "¶#(\d+)/(\d+)#")
                        For d = 2 To 100
                            Assert.False(m.Groups(1).Value Mod d = 0 And m.Groups(2).Value Mod d = 0, st(i))
                        Next
                    Next
                    ' Each number after √ or & in the next step must have no square factor d² for
                    ' d from 2 to 20, so "&12" fails at d = 2.
                    For Each m As Match In Regex.Matches(st(i + 10), "[√&](\d+)")
                        For d = 2 To 20
                            Assert.False(m.Groups(1).Value Mod (d * d) = 0, st(i + 10))
                        Next
                    Next
                Next
            Next
        Finally
            Tojiru()
        End Try
    End Sub

    <Theory>
    <InlineData(8, "Button24", "Form85")>
    <InlineData(9, "Button24", "Form95")>
    <InlineData(10, "Button24", "Form105")>
    Public Sub Tile(tan As Integer, nbotan As String, tile As String)
        Try
            Ctl(Of Button)(Tangen(tan), nbotan).PerformClick()
            ' The tile form is found by type name, e.g. Form95 for unit 9.
            Dim t = Application.OpenForms.Cast(Of Form)().First(Function(x) x.GetType().Name = tile)
            'タイル 3 をクリック（PictureBox には PerformClick がない）
            Kurikku(Ctl(t, "PictureBox3"))
            ' Matching on both type and Visible skips any hidden instance of the same form type.
            Dim f = Application.OpenForms.Cast(Of Form)().First(Function(x) x.GetType().Name = "Form" & tan & "1" AndAlso x.Visible)
            Assert.True(Kaita(CType(Ctl(Of PictureBox)(f, "PictureBox1").Image, Bitmap), 50, 600))
        Finally
            Tojiru()
        End Try
    End Sub

End Class
