Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Form141
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st starting at x = xx and baseline yy + 12, wrapping lines by su. With su = 10, a line
    ''' breaks once moji10 reaches 20 or nagasa goes past 270 pixels. Results go straight onto g,
    ''' and nothing is returned.
    ''' </summary>
    Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim moji10 As Integer   '縦方向の文字数
        Dim ya As Integer         'ｙの移動量
        Dim kai As Integer      '改行の場合の開始座標
        Dim nagasa As Integer   '縦に書いている文字の長さ
        Dim nagasa1 As Integer  '分子の長さ
        Dim nagasa2 As Integer  '分母の長さ
        Dim sep As Integer      '分子の中点
        Dim bunsibn As String   '分数の分子の表示部分
        Dim bunbo As String     '分数の分母の表示部分
        Dim kuuhaku As String   '後ろに詰める空白
        Dim sep1 As Boolean     '分数の分子がある場合
        Dim sep2 As Boolean     '分数の分母がある場合
        ' Scratch 50x100 image for brackets and the large root sign. Each use clears part of it,
        ' draws one glyph, and copies it to g scaled vertically. It is disposed on the early exit
        ' and at the end.
        Dim blab As New Bitmap(50, 100)
        Dim grb As Graphics = Graphics.FromImage(blab)

        ' An empty st returns at once, and so does Nothing, because the VB = operator treats
        ' Nothing as "". The scratch bitmap and its Graphics are released first, because they were
        ' already created above.
        If st = "" Then grb.Dispose() : blab.Dispose() : Exit Sub
        Dim gyou As Boolean = False         'gyouは行の折り返し
        sep1 = False
        Dim bbyo2 As Boolean = False       '根号の線を一括して引く
        Dim bunsl As Boolean = False        '分数処理の際の改行中の分数があるかチェック
        Dim bunsl2 As Boolean = False       '分子の根号の線を引くかチェック
        sep2 = False
        Dim buni As Integer             '分数の線の位置
        Dim bunil As Integer            '分数の線の位置
        Dim buny As String              '根号の中の文字列
        Dim bunyl As String             '根号の中の文字列
        Dim seti As Integer             '根号の中で集合記号を使っている時の線の開始位置
        Dim setil As Integer            '集合記号を使っている時の線の開始位置
        Dim setisv As Integer           '集合記号を使っている時の線の開始位置
        Dim setin As Integer            '集合記号の文字の長さ
        Dim kon As Integer              '根号の中の組み文字の長さ
        Dim i As Integer
        ' Everything below uses yy as the baseline, so raised items drawn at yy - 12 land exactly
        ' on the caller's yy.
        yy = 12 + yy    'yyは行の開始点
        ' Line spacing: each wrap adds ya to yy, which leaves room for a fraction's numerator row
        ' (yy - 12) and its denominator row (up to yy + 16).
        ya = 40
        nagasa = 0       '文字の長さを求める
        moji10 = 0    '文字数を求め10文字を超えたら改行する
        ' The upper bound st.Length is evaluated once, so later edits to st do not change the
        ' number of passes. A token that spans several characters is finished in one pass. The
        ' remaining passes then consume the appended padding spaces through the plain-character
        ' branch, which advances nagasa by 14 each.
        For w As Integer = 1 To st.Length    '一旦改行するまでの事前処理を行う
            ' Þ sets and Ý clears sep1, which persists across passes. Inside fraction
            ' denominators, it lowers plain characters from yy + 11 to yy + 15.
            If Strings.Left(st, 1) = "Þ" Then
                sep1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                sep1 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, w) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + nagasa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    nagasa = nagasa + 22
                Else
                    nagasa = nagasa + 15
                End If
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "

                Dim owari As Integer
                owari = st.IndexOf("$")
                bunyl = Strings.Left(st, owari)
                kuuhaku = ""
                ' Builds bunyl.Length + 2 spaces so that st grows by more than it loses, and
                ' passes left in the loop never meet an empty string.
                For kk As Integer = 1 To bunyl.Length + 2
                    kuuhaku = kuuhaku & " "
                Next
                st = st.Remove(0, owari) & kuuhaku
                ' The enclosed text is drawn in one call with fnti and reserved at a fixed 32
                ' pixels per character. Each character adds 1 to moji10.
                g.DrawString(bunyl, fnti, Brushes.Black, xx + nagasa + 3, yy)
                nagasa = nagasa + bunyl.Length * 32
                moji10 = moji10 + bunyl.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels above the baseline, while the ~ and
                ' ¡ branches below draw 3 and 4 at baseline height.
                g.DrawString("2", fntt, Brushes.Black, xx + nagasa + 3, yy - 12)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + nagasa + 3, yy - 12)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + nagasa + 3, yy)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + nagasa + 3, yy)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clears only the top 50x35 of the scratch image, draws the bracket at a negative
                ' x to trim its left bearing, and stretches the 100-pixel-high image to 200 on g.
                ' The result is a bracket twice normal height, starting at yy - 12, so it reaches
                ' both rows of a fraction. The cleared band becomes a 70-pixel white block on g.
                grb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                grb.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(blab, xx + nagasa + 5, yy - 12, 50, 200)
                nagasa = nagasa + 11
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                grb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                grb.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(blab, xx + nagasa + 3, yy - 12, 50, 200)
                ' The closing bracket advances 12 pixels (14 - 5 + 3), one more than the opening
                ' bracket's 11. It is also placed 2 pixels further left within its cell.
                nagasa = nagasa + 14 - 5 + 3
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                grb.FillRectangle(Brushes.White, 0, 0, 50, 35)  'もしくは青
                grb.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(blab, xx + nagasa + 5, yy - 12, 50, 200)
                nagasa = nagasa + 11
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                grb.FillRectangle(Brushes.White, 0, 0, 50, 35)
                grb.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(blab, xx + nagasa + 3, yy - 12, 50, 200)
                nagasa = nagasa + 14 - 5 + 3
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "&" Then       ' "&"から"&"まで集合記号処理　集合記号   &数列&
                ' The &text& token draws a root sign and then lays out the enclosed text. It uses
                ' the same trim-and-pad scheme as the $ branch, so st ends up starting at the
                ' closing &.
                st = st.Remove(0, 1) & "   "

                Dim owari As Integer
                owari = st.IndexOf("&")
                bunyl = Strings.Left(st, owari)    '「数列」が抽出される
                kuuhaku = ""
                For kk As Integer = 1 To bunyl.Length + 2
                    kuuhaku = kuuhaku & " "
                Next
                st = st.Remove(0, owari) & kuuhaku   '  &数列&
                g.DrawString("√", fnt, Brushes.Black, xx + nagasa + 3, yy) ' √の表示
                ' The root sign takes 22 pixels, and buni keeps the x offset where the overline
                ' will begin.
                nagasa = nagasa + 22
                buni = nagasa   '集合記号の開始位置
                For ii As Integer = 1 To bunyl.Length    '分子部首処理
                    ' Widths for the text under the root: lowercase 22 or 15 as above, ^, ~ and ¡
                    ' become small 2, 3 and 4 digits, narrow characters take 14 and others 28.
                    ' Example: "&x&" at nagasa 0 gives 22 for the root and 15 for x, so nagasa
                    ' becomes 37 and the overline runs from xx + 22 to xx + 42.
                    If Strings.Left(bunyl, 1) >= "a" And Strings.Left(bunyl, w) < "{" Then
                        g.DrawString(Strings.Left(bunyl, 1), fntcc, Brushes.Black, xx + nagasa, yy - 6 + 2)
                        If Strings.Left(bunyl, 1) = "m" Or Strings.Left(bunyl, 1) = "w" Then
                            nagasa = nagasa + 22
                        Else
                            nagasa = nagasa + 15
                        End If
                        moji10 = moji10 + 1
                    ElseIf Strings.Left(bunyl, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + nagasa + 4, yy)
                        nagasa = nagasa + 12
                        moji10 = moji10 + 1
                    ElseIf Strings.Left(bunyl, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + nagasa + 4, yy)
                        nagasa = nagasa + 12
                        moji10 = moji10 + 1
                    ElseIf Strings.Left(bunyl, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + nagasa + 4, yy)
                        nagasa = nagasa + 10
                        moji10 = moji10 + 1
                    Else
                        g.DrawString(Strings.Left(bunyl, 1), fnt, Brushes.Black, xx + nagasa, yy)
                        If Strings.Left(bunyl, 1) >= "(" And Strings.Left(bunyl, w) < ":" Then
                            nagasa = nagasa + 14
                            moji10 = moji10 + 1
                        Else
                            nagasa = nagasa + 28
                            moji10 = moji10 + 1
                        End If
                    End If
                    ' Drops the character just drawn, so Strings.Left(bunyl, 1) is always the next
                    ' one.
                    bunyl = bunyl.Remove(0, 1)
                Next
                ' The overline sits at yy + 1, the top of the fnt glyphs, and extends 5 pixels
                ' past the last character.
                g.DrawLine(pen1b, xx + buni, yy + 1, xx + nagasa + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' The @text@ token is drawn as plain fnt text, reserved at 16 pixels per
                ' character, with the same trim-and-pad handling of st.
                st = st.Remove(0, 1) & "   "

                Dim owari As Integer
                owari = st.IndexOf("@")
                bunyl = Strings.Left(st, owari)
                kuuhaku = ""
                For kk As Integer = 1 To bunyl.Length + 2
                    kuuhaku = kuuhaku & " "
                Next
                st = st.Remove(0, owari) & kuuhaku
                g.DrawString(bunyl, fnt, Brushes.Black, xx + nagasa + 3, yy)
                nagasa = nagasa + bunyl.Length * 16
                moji10 = moji10 + bunyl.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' The ¢text¢ token draws text with an arc over it. The sweep from 185 to 355
                ' degrees, which GDI+ measures clockwise from the x-axis, is the upper half of a
                ' 10-pixel-high ellipse.
                st = st.Remove(0, 1) & "   "

                Dim owari As Integer
                owari = st.IndexOf("¢")
                bunyl = Strings.Left(st, owari)
                kuuhaku = ""
                For kk As Integer = 1 To bunyl.Length + 2
                    kuuhaku = kuuhaku & " "
                Next
                st = st.Remove(0, owari) & kuuhaku
                g.DrawString(bunyl, fnt, Brushes.Black, xx + nagasa + 3, yy)
                ' Two-character text gets a 24-pixel-wide arc, and any other length gets 36. The
                ' width reserved is still 16 pixels per character.
                If bunyl.Length = 2 Then
                    g.DrawArc(pen1b, xx + nagasa + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + nagasa + 8, yy - 2, 36, 10, 185, 170)
                End If
                nagasa = nagasa + bunyl.Length * 16
                moji10 = moji10 + bunyl.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Builds ± from a + drawn 2 pixels high and a - drawn 8 pixels low in the same
                ' 17-pixel cell.
                g.DrawString("+", fnt, Brushes.Black, xx + nagasa + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + nagasa + 3, yy + 8)
                nagasa = nagasa + 17
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + nagasa + 3, yy)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + nagasa + 3, yy - 12)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + nagasa + 3, yy - 12)
                nagasa = nagasa + 12
                moji10 = moji10 + 1
            ElseIf Strings.Left(st, 1) = "¶" Then
                ' The large root clears the whole scratch image, draws √, and stretches it to 180
                ' pixels high (1.8 times). A 15x20 white patch from x + 17 then hides part of the
                ' stretched glyph.
                grb.FillRectangle(Brushes.White, 0, 0, 50, 100)
                grb.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(blab, xx + nagasa + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + nagasa + 17, yy - 12, 15, 20)
                nagasa = nagasa + 13
                moji10 = moji10 + 1
                ' bbyo2 and setisv defer the overline at yy - 12 until the next character handled
                ' by the outer Else branch. The line then spans from just after the root to that
                ' character's right edge.
                bbyo2 = True
                setisv = xx + nagasa + 3
            Else
                ' The #numerator/denominator# fraction token.
                If Strings.Left(st, 1) = "#" Then
                    Dim temp As String
                    temp = st
                    temp = temp.Substring(1)
                    ' temp is the text between the opening # and the next #, split at its first /
                    ' into bunsibn and bunbo. mojinagasa then gives the pixel widths nagasa1 and
                    ' nagasa2 that drive centring.
                    temp = SLeft(temp, temp.IndexOf("#"))
                    bunsibn = SLeft(temp, temp.IndexOf("/"))
                    bunbo = SRight(temp, temp.Length - temp.IndexOf("/") - 1)
                    nagasa1 = 0
                    nagasa2 = 0

                    nagasa1 = mojinagasa(bunsibn)
                    nagasa2 = mojinagasa(bunbo)

                    st = st.Remove(0, 1) & "  "
                    Dim owari As Integer
                    owari = st.IndexOf("/")
                    st = st.Remove(0, owari + 1) & "                   　  "
                    owari = st.IndexOf("#")
                    st = st.Remove(0, owari) & "                    　 "

                    ' Every fraction form starts 2 pixels to the right of the previous content.
                    nagasa = nagasa + 2
                    ' A numerator of exactly "0" draws a single 0 on the baseline and ignores the
                    ' denominator.
                    If bunsibn = "0" Then   '0を表すルート
                        g.DrawString("0", fnt, Brushes.Black, xx + nagasa, yy)
                        nagasa = nagasa + 15
                        moji10 = moji10 + 1
                    ElseIf bunbo = "1" Then ' 分子ルート　分母１
                        seti = xx + nagasa
                        ' Numerator layout in one row. √ starts an overline whose length setin is
                        ' the width of everything after the first √, and it is drawn once after
                        ' the loop. & characters work in pairs: the first draws √ and measures the
                        ' text up to the next &, and the second draws an overline kon + 5 long.
                        ' bunsl carries over into later loops, so the & characters must be paired
                        ' within each part.
                        For i = 0 To bunsibn.Length - 1
                            If bunsibn.Substring(i, 1) = "√" Then
                                buny = SRight(bunsibn, bunsibn.Length - bunsibn.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, seti, yy)
                                seti = seti + 15 + 2
                                bunil = seti
                                setin = mojinagasa(buny)
                                bunsl2 = True
                            ElseIf bunsibn.Substring(i, 1) = "&" Then
                                If bunsl = False Then
                                    g.DrawString("√", fnt, Brushes.Black, seti, yy)
                                    bunyl = bunsibn.Substring(i)
                                    seti = seti + 15 + 2
                                    buni = seti
                                    bunyl = SRight(bunyl, bunyl.Length - 1)
                                    bunsl = True
                                    bunyl = SLeft(bunyl, bunyl.IndexOf("&"))
                                    kon = mojinagasa(bunyl)
                                Else
                                    g.DrawLine(pen1b, buni, yy + 1, buni + kon + 5, yy + 1)
                                    bunsl = False
                                End If
                            ElseIf bunsibn.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, seti, yy - 14 + 12)
                                g.DrawString("-", fnt, Brushes.Black, seti, yy - 4 + 11)
                                seti = seti + 14
                            ElseIf bunsibn.Substring(i, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, seti + 4, yy - 12 + 12)
                                seti = seti + 10
                            ElseIf bunsibn.Substring(i, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, seti + 4, yy - 12 + 12)
                                seti = seti + 10
                            ElseIf bunsibn.Substring(i, 1) >= "a" And bunsibn.Substring(i, 1) <= "z" Then
                                g.DrawString(bunsibn.Substring(i, 1), fntcc, Brushes.Black, seti, yy - 12 - 5 + 12)
                                If bunsibn.Substring(i, 1) = "m" Or bunsibn.Substring(i, 1) = "w" Then
                                    seti = seti + 22
                                Else
                                    seti = seti + 15
                                End If
                            Else
                                g.DrawString(bunsibn.Substring(i, 1), fnt, Brushes.Black, seti, yy - 12 + 12)
                                If LenB(bunsibn.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                    seti = seti + 28
                                Else
                                    seti = seti + 14
                                End If
                            End If
                        Next
                        If bunsl2 = True Then
                            g.DrawLine(pen1b, bunil, yy + 1, bunil + setin + 5, yy + 1)
                            bunsl2 = False
                        End If
                        ' With the +2 above, the net advance is nagasa1 - 3 pixels.
                        nagasa = nagasa + nagasa1 - 5
                        ' Both parts and the slash count toward the line limit.
                        moji10 = moji10 + bunsibn.Length + bunbo.Length + 1

                    ElseIf nagasa1 < nagasa2 Then
                        '分子がm　分母がm+n
                        sep = (nagasa2 - nagasa1) / 2
                        ' sep is half the width difference. The / gives a Double, and storing it
                        ' in an Integer rounds halves to even: widths 30 and 45 give 7.5, so sep =
                        ' 8; widths 30 and 43 give 6.5, so sep = 6. In this branch the numerator
                        ' is shifted right by sep, and the denominator starts unshifted at the
                        ' same x.
                        seti = xx + nagasa + 5      '分子の開始座標
                        For i = 0 To bunsibn.Length - 1
                            If bunsibn.Substring(i, 1) = "√" Then
                                buny = SRight(bunsibn, bunsibn.Length - bunsibn.IndexOf("√") - 1)
                                ' Numerator glyphs sit on row yy - 12, and their overlines at yy -
                                ' 11.
                                g.DrawString("√", fnt, Brushes.Black, seti + sep, yy - 12)
                                seti = seti + 15 + 2
                                bunil = seti
                                setin = mojinagasa(buny)
                                bunsl2 = True
                            ElseIf bunsibn.Substring(i, 1) = "&" Then
                                If bunsl = False Then
                                    g.DrawString("√", fnt, Brushes.Black, seti + sep, yy - 12)
                                    bunyl = bunsibn.Substring(i)
                                    seti = seti + 15 + 2
                                    buni = seti
                                    bunyl = SRight(bunyl, bunyl.Length - 1)
                                    bunsl = True
                                    bunyl = SLeft(bunyl, bunyl.IndexOf("&"))
                                    kon = mojinagasa(bunyl)
                                Else
                                    g.DrawLine(pen1b, buni + sep, yy - 11, buni + sep + kon + 5, yy - 11)
                                    bunsl = False
                                End If
                            ElseIf bunsibn.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, seti + sep, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, seti + sep, yy - 4)
                                seti = seti + 14
                            ElseIf bunsibn.Substring(i, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, seti + sep + 4, yy - 12)
                                seti = seti + 10
                            ElseIf bunsibn.Substring(i, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, seti + sep + 4, yy - 12)
                                seti = seti + 10
                            ElseIf bunsibn.Substring(i, 1) >= "a" And bunsibn.Substring(i, 1) <= "z" Then
                                g.DrawString(bunsibn.Substring(i, 1), fntcc, Brushes.Black, seti + sep, yy - 12 - 5 + 2)
                                If bunsibn.Substring(i, 1) = "m" Or bunsibn.Substring(i, 1) = "w" Then
                                    seti = seti + 22
                                Else
                                    seti = seti + 15
                                End If
                            Else
                                g.DrawString(bunsibn.Substring(i, 1), fnt, Brushes.Black, seti + sep, yy - 12)
                                If LenB(bunsibn.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                    seti = seti + 28
                                Else
                                    seti = seti + 14
                                End If
                            End If
                        Next
                        If bunsl2 = True Then
                            g.DrawLine(pen1b, bunil + sep, yy - 11, bunil + sep + setin + 5, yy - 11)
                            bunsl2 = False
                        End If
                        ' The denominator restarts at the numerator's x. Plain characters sit at
                        ' yy + 11, root-related items at yy + 15, and overlines at yy + 16.
                        seti = nagasa + xx + 5  '分母の開始座標
                        For i = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) = "√" Then
                                g.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, seti, 23 + yy - 8)
                                seti = seti + 15 + 2
                                setil = seti
                                ' kon here measures from the √ itself, not after it. The overline
                                ' drawn after the loop is therefore kon - 5 long.
                                bunyl = bunbo.Substring(bunbo.IndexOf("√"))
                                kon = mojinagasa(bunyl)
                                sep2 = True
                            ElseIf bunbo.Substring(i, 1) = "&" Then
                                If bunsl = False Then
                                    g.DrawString("√", fnt, Brushes.Black, seti, 23 + yy - 8)
                                    bunyl = bunbo.Substring(i)
                                    seti = seti + 15 + 2
                                    buni = seti
                                    bunyl = SRight(bunyl, bunyl.Length - 1)
                                    bunsl = True
                                    bunyl = SLeft(bunyl, bunyl.IndexOf("&"))
                                    kon = mojinagasa(bunyl)
                                Else
                                    g.DrawLine(pen1b, buni, 25 + yy - 9, buni + kon + 5, 25 + yy - 9)
                                    bunsl = False
                                End If
                            ElseIf bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                                g.DrawString(bunbo.Substring(i, 1), fntcc, Brushes.Black, seti, 23 + yy - 12 - 5 + 2)
                                If bunbo.Substring(i, 1) = "m" Or bunbo.Substring(i, 1) = "w" Then
                                    seti = seti + 22
                                Else
                                    seti = seti + 15
                                End If
                            ElseIf bunbo.Substring(i, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, seti, 23 + yy - 12 + 2)
                                seti = seti + 10
                            ElseIf bunbo.Substring(i, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, seti, 23 + yy - 12 + 2)
                                seti = seti + 10
                            ElseIf bunbo.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, seti, 23 + yy - 8)
                                sep1 = True
                                seti = seti + 15 + 2
                                g.DrawLine(pen1b, seti, 25 + yy - 9, seti + 18, 25 + yy - 9)
                            ElseIf bunbo.Substring(i, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, seti, 23 + yy - 8)
                                seti = seti + 15 + 2
                                sep1 = True
                                g.DrawLine(pen1b, seti, 25 + yy - 9, seti + 33, 25 + yy - 9)
                            Else
                                ' Chooses the row for a plain denominator character, depending on
                                ' whether sep1 is set.
                                If sep1 = False Then
                                    g.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, seti, 23 + yy - 12)
                                    If LenB(bunbo.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                        seti = seti + 28
                                    Else
                                        seti = seti + 14
                                    End If
                                Else
                                    g.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, seti, 23 + yy - 8)
                                    If LenB(bunbo.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                        seti = seti + 28
                                    Else
                                        seti = seti + 14
                                    End If
                                End If
                            End If
                        Next
                        ' The fraction bar is drawn at yy + 13, between the rows. Example: with
                        ' nagasa = 2 after the gap and nagasa2 = 30, the bar runs from xx + 7 to
                        ' xx + 45 and nagasa becomes 44. A root in the denominator lengthens the
                        ' bar and the advance by 5.
                        If sep2 = True Then
                            g.DrawLine(pen1b, setil, 25 + yy - 9, setil + kon - 5, 25 + yy - 9)
                            sep2 = False
                            g.DrawLine(pen1b, xx + nagasa + 5, 25 + yy - 12, xx + nagasa + nagasa2 + 13 + 5, 25 + yy - 12)
                            nagasa = nagasa + nagasa2 + 7 + 5 + 5
                        Else
                            g.DrawLine(pen1b, xx + nagasa + 5, 25 + yy - 12, xx + nagasa + nagasa2 + 13, 25 + yy - 12)
                            nagasa = nagasa + nagasa2 + 7 + 5
                        End If
                        ' Only the wider part (here the denominator) plus one is added to moji10.
                        moji10 = moji10 + bunbo.ToString.Length + 1

                    Else
                        '分子がm+n   分母がm
                        sep = (nagasa1 - nagasa2) / 2
                        ' The numerator is the wider part or equal, so it starts unshifted. The
                        ' denominator is shifted right by sep, with the same rounding as the other
                        ' branch.
                        seti = xx + nagasa + 5      '分子の開始座標
                        For i = 0 To bunsibn.Length - 1
                            If bunsibn.Substring(i, 1) = "√" Then
                                buny = SRight(bunsibn, bunsibn.Length - bunsibn.IndexOf("√") - 1)
                                ' The numerator uses the same token rules as above but no sep
                                ' offset. Lowercase letters here sit at yy - 17.
                                g.DrawString("√", fnt, Brushes.Black, seti, yy - 12)
                                seti = seti + 15 + 2
                                bunil = seti
                                setin = mojinagasa(buny)
                                bunsl2 = True
                            ElseIf bunsibn.Substring(i, 1) = "&" Then
                                If bunsl = False Then
                                    g.DrawString("√", fnt, Brushes.Black, seti, yy - 12)
                                    bunyl = bunsibn.Substring(i)
                                    seti = seti + 15 + 2
                                    buni = seti
                                    bunyl = SRight(bunyl, bunyl.Length - 1)
                                    bunsl = True
                                    bunyl = SLeft(bunyl, bunyl.IndexOf("&"))
                                    kon = mojinagasa(bunyl)
                                Else
                                    g.DrawLine(pen1b, buni, yy - 11, buni + kon + 5, yy - 11)
                                    bunsl = False
                                End If
                            ElseIf bunsibn.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, seti, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, seti, yy - 4)
                                seti = seti + 14
                            ElseIf bunsibn.Substring(i, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, seti + 4, yy - 12)
                                seti = seti + 10
                            ElseIf bunsibn.Substring(i, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, seti + 4, yy - 12)
                                seti = seti + 10
                            ElseIf bunsibn.Substring(i, 1) >= "a" And bunsibn.Substring(i, 1) <= "z" Then
                                g.DrawString(bunsibn.Substring(i, 1), fntcc, Brushes.Black, seti, yy - 12 - 5)
                                If bunsibn.Substring(i, 1) = "m" Or bunsibn.Substring(i, 1) = "w" Then
                                    seti = seti + 22
                                Else
                                    seti = seti + 15
                                End If
                            Else
                                g.DrawString(bunsibn.Substring(i, 1), fnt, Brushes.Black, seti, yy - 12)
                                If LenB(bunsibn.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                    seti = seti + 28
                                Else
                                    seti = seti + 14
                                End If
                            End If
                        Next
                        If bunsl2 = True Then
                            g.DrawLine(pen1b, bunil, yy - 11, bunil + setin + 5, yy - 11)
                            bunsl2 = False
                        End If
                        seti = nagasa + xx + 5  '分母の開始座標
                        For i = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) = "√" Then
                                ' Every denominator item, including the deferred overlines, is
                                ' offset by sep to centre it under the numerator.
                                g.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, seti + sep, 23 + yy - 8)
                                seti = seti + 15 + 2
                                setil = seti
                                bunyl = bunbo.Substring(bunbo.IndexOf("√"))
                                kon = mojinagasa(bunyl)
                                sep2 = True
                            ElseIf bunbo.Substring(i, 1) = "&" Then
                                If bunsl = False Then
                                    g.DrawString("√", fnt, Brushes.Black, seti + sep, 23 + yy - 8)
                                    bunyl = bunbo.Substring(i)
                                    seti = seti + 15 + 2
                                    buni = seti
                                    bunyl = SRight(bunyl, bunyl.Length - 1)
                                    bunsl = True
                                    bunyl = SLeft(bunyl, bunyl.IndexOf("&"))
                                    kon = mojinagasa(bunyl)
                                Else
                                    g.DrawLine(pen1b, buni + sep, 25 + yy - 9, buni + kon + 5 + sep, 25 + yy - 9)
                                    bunsl = False
                                End If
                            ElseIf bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                                g.DrawString(bunbo.Substring(i, 1), fntcc, Brushes.Black, seti + sep, 23 + yy - 12 - 5 + 2)
                                If bunbo.Substring(i, 1) = "m" Or bunbo.Substring(i, 1) = "w" Then
                                    seti = seti + 22
                                Else
                                    seti = seti + 15
                                End If
                            ElseIf bunbo.Substring(i, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, seti + sep, 23 + yy - 12 + 2)
                                seti = seti + 10
                            ElseIf bunbo.Substring(i, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, seti + sep, 23 + yy - 12 + 2)
                                seti = seti + 10
                            ElseIf bunbo.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, seti + sep, 23 + yy - 8)
                                sep1 = True
                                seti = seti + 15 + 2
                                g.DrawLine(pen1b, seti + sep, 25 + yy - 9, seti + 18 + sep, 25 + yy - 9)
                            ElseIf bunbo.Substring(i, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, seti + sep, 23 + yy - 8)
                                seti = seti + 15 + 2
                                sep1 = True
                                g.DrawLine(pen1b, seti + sep, 25 + yy - 9, seti + 33 + sep, 25 + yy - 9)
                            Else
                                If sep1 = False Then
                                    g.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, seti + sep, 23 + yy - 12)
                                    If LenB(bunbo.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                        seti = seti + 28
                                    Else
                                        seti = seti + 14
                                    End If
                                Else
                                    g.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, seti + sep, 23 + yy - 8)
                                    If LenB(bunbo.Substring(i, 1)) = 2 Then    '１バイト文字ならTrue
                                        seti = seti + 28
                                    Else
                                        seti = seti + 14
                                    End If
                                End If
                            End If
                        Next
                        ' The bar and the advance are sized from nagasa1, because the numerator is
                        ' the wider row here.
                        If sep2 = True Then
                            g.DrawLine(pen1b, setil + sep, 25 + yy - 9, setil + kon - 5 + sep, 25 + yy - 9)
                            sep2 = False
                            g.DrawLine(pen1b, xx + nagasa + 5, 25 + yy - 12, xx + nagasa + nagasa1 + 13 + 5, 25 + yy - 12)
                            nagasa = nagasa + nagasa1 + 7 + 5 + 5
                        Else
                            g.DrawLine(pen1b, xx + nagasa + 5, 25 + yy - 12, xx + nagasa + nagasa1 + 13, 25 + yy - 12)
                            nagasa = nagasa + nagasa1 + 7 + 5
                        End If
                        ' Counts the numerator, as the wider part, plus one.
                        moji10 = moji10 + bunsibn.ToString.Length + 1

                    End If

                Else
                    ' Plain character: 14 pixels and 1 count when LenB equals its length, 12
                    ' pixels for the degree sign, and otherwise 28 pixels and 2 counts.
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + nagasa, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then    '１バイト文字ならTrue
                        nagasa = nagasa + 14
                        moji10 = moji10 + 1
                    ElseIf Strings.Left(st, 1) = "°" Then
                        nagasa = nagasa + 12
                        moji10 = moji10 + 2
                    Else
                        nagasa = nagasa + 28
                        moji10 = moji10 + 2
                    End If
                End If
                ' Draws the pending overline for a preceding ¶ root from setisv to the new right
                ' edge at yy - 12. It only fires after a character handled in this branch.
                If bbyo2 = True Then
                    g.DrawLine(pen1b, setisv, yy - 12, nagasa + xx, yy - 12)
                    bbyo2 = False
                End If
            End If
            ' Wrap test against the limits from su. The closing marker or current character is
            ' still at the front of st, so Mid(st, 2, 1) is the next character to be drawn.
            If moji10 >= (su * 2) Or nagasa > (27 * su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + nagasa, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ' kai keeps the width of the line just finished before nagasa is reset.
                kai = nagasa     '改行の場合の開始座標を定める
                moji10 = 0
                ' The next line starts 40 pixels lower and at x = xx again.
                yy = yy + ya
                nagasa = 0
            End If
            ' Removes the character handled in this pass, or the closing marker of a
            ' multi-character token.
            st = st.Remove(0, 1)    '１文字消す
        Next
        ' Releases the scratch Graphics before the bitmap it draws on.
        grb.Dispose()
        blab.Dispose()
    End Sub


End Class
