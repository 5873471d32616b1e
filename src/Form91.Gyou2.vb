Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st starting at xx, yy, one character or marker per pass, and wraps to a new line when
    ''' the line is full. An empty st draws nothing. xx and yy are ByVal, so the caller never sees
    ''' the line moves made here.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' dotx is the pen's x, measured from xx on the current line, and j is the count the wrap
        ' test checks. The wrap test compares both against su, and both return to 0 on every new
        ' line.
        Dim dotx, mozisu As Integer
        Dim i, j, eatopos, eapos, zenpos, syokisite, nagasa, gyoumatsu As Integer
        Dim k, zat1, termi, konji As Integer
        Dim bunsuu, siki, jou As String
        Dim syokaisu, naibunagasa, jounagasa As Integer
        Dim bunsuupos, bunsuupos2, bunsuumozisu As Integer
        Dim bun As String
        Dim restr As String

        Dim fourier As Boolean

        Dim kaihi, bunsuuflag, bunsuunaibun2 As Boolean
        Dim syokaiflag, koumozikaihiflag As Boolean

        Dim idou As Integer

        Dim restr3 As String

        '初期化
        Dim img As New Bitmap(50, 100) '分数を描画するための領域を作る
        ' This local img hides the form's img inside Gyou2, so every g.DrawImage(img, ...) below
        ' copies this scratch bitmap, while text is drawn straight through the form's g. g2 keeps
        ' whatever glyph was drawn last into the scratch, which is why each bracket or root branch
        ' clears it before drawing.
        Dim g2 As Graphics = Graphics.FromImage(img)

        ' An exit here must dispose g2 and img itself, because it skips the disposal at the end of
        ' the method.
        If st = "" Then g2.Dispose() : img.Dispose() : Exit Sub

        ' The flags are locals, so each call starts with no pending root, overline or lowered
        ' denominator from an earlier call.
        fourier = False
        kaihi = False
        syokaiflag = False
        bunsuunaibun2 = False
        bunsuuflag = False
        koumozikaihiflag = False

        ' Line pitch in pixels. Every wrap moves yy down by this amount.
        mozisu = 40 'データ数

        ' All later offsets are relative to this shifted yy. For example, a raised digit at yy-12
        ' lands on the caller's yy.
        yy = 12 + yy

        dotx = 0
        j = 0
        ' The loop count is fixed at the starting length of st, and every pass ends by removing
        ' st's first character. Markers that eat several characters pad the tail with spaces, so
        ' that Remove always finds a character to take.
        For i = 1 To st.Length '文字数分ループさせる

            ' "Þ" and "Ý" only set and clear kaihi. They draw nothing and still count as one pass.
            If Strings.Left(st, 1) = "Þ" Then
                ' kaihi is read only in the denominator loops of the fraction branch, where it
                ' moves characters 4 px lower. Outside a fraction, a Þ changes nothing that is
                ' drawn.
                kaihi = True

            ElseIf Strings.Left(st, 1) = "Ý" Then
                kaihi = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                ' Letters use fntcc at yy-4 (yy - 6 + 2), 4 px above the baseline used for other
                ' text, and each one counts 1 toward j.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + dotx, yy - 6 + 2) 'xx,yy座標にa〜z,0〜9を表示

                ' "m" and "w" advance 22 px and other letters 15 px. The same widths are used
                ' inside roots and fractions.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then '1文字ずつを表示した後１文字分ずらす
                    dotx = dotx + 22
                Else
                    dotx = dotx + 15
                End If
                j = j + 1 '文字数進める

            ElseIf Strings.Left(st, 1) = "$" Then
                ' The marker is removed and three spaces are appended, so st keeps its length for
                ' the loop. From here st starts with the raised text, up to the closing $.
                st = st.Remove(0, 1) + "   " ''$を消す
                ' A closing $ must follow. Without one, eatopos is -1 and Strings.Left raises an
                ' ArgumentException.
                eatopos = st.IndexOf("$") '$が出てくる場所特定
                ' For example, with st = "$ab$cd", bun is "ab", and after the cut below st is
                ' "$cd" followed by pad spaces.
                bun = Strings.Left(st, eatopos) '上付きため$までの文字切り出し
                restr = ""
                ' The pad of bun.Length + 2 spaces stands in for the characters this one pass
                ' consumed. The loop later reaches some of these spaces and draws them as blanks
                ' through the final Else, each adding 14 to dotx and 1 to j.
                For k = 1 To bun.Length + 2 '文字数+２分文字列作る
                    restr = restr + " " 'スペースで初期化
                Next
                ' The closing marker is left at index 0 on purpose: the Remove at the end of this
                ' pass deletes it, so it is never drawn.
                st = st.Remove(0, eatopos) + restr '"ため$まで切り取り

                ' The whole span is drawn in one call with fnti, on the baseline rather than
                ' raised. "$ab$" moves dotx by 64 and j by 2, so the wrap test counts it as two
                ' characters.
                g.DrawString(bun, fnti, Brushes.Black, xx + dotx + 3, yy)
                'bunの文字列描画
                dotx = dotx + bun.Length * 32
                j = j + bun.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" are raised 12 px. "~", "¡" and "^" are drawn on the baseline. All of
                ' them advance 12 px.
                g.DrawString("2", fntt, Brushes.Black, xx + dotx + 3, yy - 12)
                dotx = dotx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + dotx + 3, yy - 12)
                dotx = dotx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + dotx + 3, yy)
                dotx = dotx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + dotx + 3, yy)
                dotx = dotx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' A new Bitmap starts transparent, and only the top 35 rows are cleared to white.
                ' The 50×100 image is drawn into 50×200, which doubles the glyph's height.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' The glyph is drawn at x = -7 in the scratch image. The image is then placed 5 px
                ' right of dotx and 12 px above yy.
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + dotx + 5, yy - 12, 50, 200)
                dotx = dotx + 11
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' The closing glyph is drawn at x = -4 and placed at dotx+3, 2 px further left
                ' than the opening bracket's +5.
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img, xx + dotx + 3, yy - 12, 50, 200)

                ' The closing-bracket advance works out to 12 px, against 11 for the opening
                ' bracket.
                dotx = dotx + (14 - 5 + 3)
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                ' Braces use the same positions and advances as round brackets, and only the glyph
                ' differs.
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + dotx + 5, yy - 12, 50, 200)
                dotx = dotx + 11
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img, xx + dotx + 3, yy - 12, 50, 200)
                dotx = dotx + (14 - 5 + 3)
                j = j + 1

            ElseIf Strings.Left(st, 1) = "&" Then  '上線


                ' & marks a square-root span. Its text is cut out with the same padding rule as $,
                ' drawn one character at a time after a √, and then covered by a single overline.
                st = st.Remove(0, 1) + "   " ''&を消す
                eatopos = st.IndexOf("&") '&が出てくる場所特定

                bun = Strings.Left(st, eatopos) '&までの文字切り出し
                restr = ""
                For k = 1 To bun.Length + 2 '文字数+２分文字列作る
                    restr = restr + " " 'スペースで初期化
                Next
                st = st.Remove(0, eatopos) + restr '&まで切り取り


                g.DrawString("√", fnt, Brushes.Black, xx + dotx + 3, yy)
                dotx = dotx + 22
                ' bunsuupos keeps the x, relative to xx, where the overline will start: just past
                ' the √ sign.
                bunsuupos = dotx

                ' Each pass draws the first character of bun and then removes it, so the loop
                ' walks bun once from left to right.
                For zat1 = 1 To bun.Length


                    If Strings.Left(bun, 1) >= "a" And Strings.Left(bun, i) < "{" Then
                        g.DrawString(Strings.Left(bun, 1), fntcc, Brushes.Black, xx + dotx, yy - 6 + 2) 'xx,yy座標にa〜z,0〜9を表示
                        If Strings.Left(bun, 1) = "m" Or Strings.Left(bun, 1) = "w" Then
                            dotx = dotx + 22
                        Else
                            dotx = dotx + 15
                        End If
                        j = j + 1

                    ElseIf Strings.Left(bun, 1) = "^" Then
                        ' Inside a root, the small 2 and 3 are drawn 4 px right of dotx instead of
                        ' 3. ¡ advances 10 here, against 12 outside a root.
                        g.DrawString("2", fntt, Brushes.Black, xx + dotx + 4, yy)
                        dotx = dotx + 12
                        j = j + 1
                    ElseIf Strings.Left(bun, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, xx + dotx + 4, yy)
                        dotx = dotx + 12
                        j = j + 1
                    ElseIf Strings.Left(bun, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, xx + dotx + 4, yy)
                        dotx = dotx + 10
                        j = j + 1

                    Else
                        ' Other characters use fnt on the baseline. Both cases below add only 1 to
                        ' j, even the 28 px advance, whereas the final Else of Gyou2 counts a wide
                        ' character as 2.
                        g.DrawString(Strings.Left(bun, 1), fnt, Brushes.Black, xx + dotx, yy)
                        If Strings.Left(bun, 1) >= "(" And Strings.Left(bun, i) < ":" Then
                            dotx = dotx + 14
                            j = j + 1
                        Else
                            dotx = dotx + 28
                            j = j + 1
                        End If

                    End If

                    bun = bun.Remove(0, 1)
                Next

                ' The overline starts just after the √ and ends 5 px past the last character, at
                ' yy+1.
                g.DrawLine(pen1b, xx + bunsuupos, yy + 1, xx + dotx + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then '大上線


                ' An @ span is cut out like $, then drawn in one call with fnt, 3 px right of
                ' dotx. No line is drawn for it in this branch.
                st = st.Remove(0, 1) + "   " ''@を消す
                eatopos = st.IndexOf("@") '@が出てくる場所特定

                bun = Strings.Left(st, eatopos) '@までの文字切り出し
                restr = ""
                For k = 1 To bun.Length + 2 '文字数+２分文字列作る
                    restr = restr + " " 'スペースで初期化
                Next
                st = st.Remove(0, eatopos) + restr '@まで切り取り
                g.DrawString(bun, fnt, Brushes.Black, xx + dotx + 3, yy)
                ' An @ span advances 16 px per character, whatever each character's width.
                dotx = dotx + bun.Length * 16
                j = j + bun.Length

            ElseIf Strings.Left(st, 1) = "¢" Then  '大上線


                ' A ¢ span uses the same cut, font and 16 px per character as @, and adds an arc
                ' starting 8 px into the span. For example, "¢ab¢" draws a 24 px wide arc and
                ' moves dotx by 32.
                st = st.Remove(0, 1) + "   " ''¢を消す
                eatopos = st.IndexOf("¢") '¢が出てくる場所特定
                bun = Strings.Left(st, eatopos) '¢までの文字切り出し
                restr = ""
                For k = 1 To bun.Length + 2 '文字数+２分文字列作る
                    restr = restr + " " 'スペースで初期化
                Next
                st = st.Remove(0, eatopos) + restr '¢まで切り取り
                g.DrawString(bun, fnt, Brushes.Black, xx + dotx + 3, yy)
                ' The arc uses a width of 24 for two characters and 36 otherwise. Starting at 185°
                ' and sweeping 170°, it draws only the upper half, as a cap over the text.
                If bun.Length = 2 Then
                    g.DrawArc(pen1b, xx + dotx + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + dotx + 8, yy - 2, 36, 10, 185, 170)
                End If
                dotx = dotx + bun.Length * 16
                j = j + bun.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' The plus and minus are stacked 10 px apart to form one ±.
                g.DrawString("+", fnt, Brushes.Black, xx + dotx + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + dotx + 3, yy + 8)
                ' The ± advances 17 px, more than the 14 of a half-width character and less than
                ' the 22 after an & root sign.
                dotx = dotx + 17
                j = j + 1

            ElseIf Strings.Left(st, 1) = "^" Then '2
                ' ^ draws a small 2 on the baseline, whereas Ò raises the same digit by 12 px.
                g.DrawString("2", fntt, Brushes.Black, xx + dotx + 3, yy)
                dotx = dotx + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then '2
                g.DrawString("2", fntt, Brushes.Black, xx + dotx + 3, yy - 12)
                dotx = dotx + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3
                g.DrawString("3", fntt, Brushes.Black, xx + dotx + 3, yy - 12)
                dotx = dotx + 12

                j = j + 1
            ElseIf Strings.Left(st, 1) = "¶" Then '√(
                ' All 100 rows are cleared here and the image is stretched to 180 high, a factor
                ' of 1.8. The white rectangle then paints over the area 12–27 px right of the
                ' image's left edge.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("√", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + dotx + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + dotx + 17, yy - 12, 15, 20)
                ' With this 13 px advance, syokaisu below ends up 16 px right of where the ¶ pass
                ' began.
                dotx = dotx + 13
                j = j + 1
                ' syokaisu records where the overline after this root begins. The line is drawn
                ' once a character handled by the final Else branch has been placed.
                syokaiflag = True
                syokaisu = xx + dotx + 3

            Else
                If Strings.Left(st, 1) = "#" Then '分数

                    ' A fraction is written #numerator/denominator#. For example, "#12/5#" gives
                    ' bunsuu "12/5", siki "12" and jou "5".
                    bunsuu = st
                    bunsuu = bunsuu.Substring(1)  '#を消す
                    ' The text between the two #s must contain "/". siki is taken before its
                    ' position and jou after it.
                    bunsuu = SLeft(bunsuu, bunsuu.IndexOf("#"))
                    siki = SLeft(bunsuu, bunsuu.IndexOf("/"))
                    jou = SRight(bunsuu, bunsuu.Length - bunsuu.IndexOf("/") - 1)
                    nagasa = 0
                    jounagasa = 0
                    ' nagasa and jounagasa serve as the pixel widths of the two parts. They decide
                    ' which part is shifted to the centre and how long the fraction bar is.
                    nagasa = mojinagasa(siki)
                    jounagasa = mojinagasa(jou)
                    ' st is now cut in three steps, each one padded at the end. "#12/5#xy" becomes
                    ' "12/5#xy", then "5#xy", then "#xy", and the Remove at the end of this pass
                    ' drops that last #.
                    st = st.Remove(0, 1) + "  " '最初の#を削除

                    ' IndexOf finds the first / in st, so the numerator must not contain a /, or
                    ' the cut would stop inside it.
                    eatopos = st.IndexOf("/") '/が出てくる場所特定
                    ' These pads include one full-width space, unlike the other pads, which are
                    ' all half-width.
                    st = st.Remove(0, eatopos + 1) + "                   　  " '分数右を切り取り、上記長さ分の文字列を後ろに追加
                    eatopos = st.IndexOf("#") '#が出てくる場所特定
                    st = st.Remove(0, eatopos) + "                    　 " '#まで切り取り、後ろにスペース追加

                    ' Every fraction starts 2 px after the preceding text.
                    dotx = dotx + 2
                    ' A numerator of "0" draws only the 0. The denominator is not drawn and no bar
                    ' is made.
                    If siki = "0" Then '0なら
                        g.DrawString("0", fnt, Brushes.Black, xx + dotx, yy)
                        dotx = dotx + 15
                        j = j + 1

                    ElseIf jou = "1" Then '分母が1なら
                        ' zenpos is the absolute x for this loop. It starts at xx + dotx, without
                        ' the extra 5 px margin the barred fractions use.
                        zenpos = xx + dotx

                        ' When the denominator is "1", only the numerator is drawn on the text
                        ' line, with no bar. j still counts both parts plus the slash.
                        For termi = 0 To siki.Length - 1
                            ' A √ starts an overline over everything after the first √ in siki.
                            ' Its width is kept in bunsuumozisu, and the line is drawn once the
                            ' loop ends.
                            If siki.Substring(termi, 1) = "√" Then
                                restr3 = SRight(siki, siki.Length - siki.IndexOf("√") - 1)
                                g.DrawString("√", fnt, Brushes.Black, zenpos, yy)
                                zenpos = zenpos + 15 + 2
                                bunsuupos2 = zenpos
                                bunsuumozisu = mojinagasa(restr3)
                                bunsuuflag = True
                            Else
                                If siki.Substring(termi, 1) = "&" Then
                                    ' The first "&" draws √ and measures the text up to the next
                                    ' "&". The second "&" draws the overline over that width. The
                                    ' same flag carries across the numerator and denominator
                                    ' loops, so the "&"s must be paired.
                                    If bunsuunaibun2 = False Then
                                        g.DrawString("√", fnt, Brushes.Black, zenpos, yy)
                                        bun = siki.Substring(termi)
                                        zenpos = zenpos + 15 + 2
                                        bunsuupos = zenpos
                                        bun = SRight(bun, bun.Length - 1)

                                        bunsuunaibun2 = True
                                        bun = SLeft(bun, bun.IndexOf("&"))
                                        naibunagasa = mojinagasa(bun)

                                    Else
                                        ' When the denominator is 1, the overline sits at yy+1 on
                                        ' the text line, not at the raised numerator height.
                                        g.DrawLine(pen1b, bunsuupos, yy + 1, bunsuupos + naibunagasa + 5, yy + 1)
                                        bunsuunaibun2 = False
                                    End If
                                Else
                                    If siki.Substring(termi, 1) = "Æ" Then
                                        ' Here the ± halves sit at yy-2 and yy+7, and letters
                                        ' below sit at yy-5. Everything is on the text line, not
                                        ' raised as a numerator.
                                        g.DrawString("+", fnt, Brushes.Black, zenpos, yy - 14 + 12)
                                        g.DrawString("-", fnt, Brushes.Black, zenpos, yy - 4 + 11)
                                        zenpos = zenpos + 14
                                    Else
                                        If siki.Substring(termi, 1) = "^" Then
                                            g.DrawString("2", fntt, Brushes.Black, zenpos + 4, yy - 12 + 12)
                                            zenpos = zenpos + 10
                                        Else
                                            If siki.Substring(termi, 1) = "~" Then
                                                g.DrawString("3", fntt, Brushes.Black, zenpos + 4, yy - 12 + 12)
                                                zenpos = zenpos + 10
                                            Else
                                                If siki.Substring(termi, 1) >= "a" And siki.Substring(termi, 1) <= "z" Then
                                                    g.DrawString(siki.Substring(termi, 1), fntcc, Brushes.Black, zenpos, yy - 12 - 5 + 12)
                                                    If siki.Substring(termi, 1) = "m" Or siki.Substring(termi, 1) = "w" Then
                                                        zenpos = zenpos + 22
                                                    Else
                                                        zenpos = zenpos + 15
                                                    End If
                                                Else
                                                    g.DrawString(siki.Substring(termi, 1), fnt, Brushes.Black, zenpos, yy - 12 + 12)

                                                    ' A character for which LenB gives 2 advances 28,
                                                    ' and any other character advances 14.
                                                    If LenB(siki.Substring(termi, 1)) = 2 Then
                                                        zenpos = zenpos + 28
                                                    Else
                                                        zenpos = zenpos + 14
                                                    End If

                                                End If
                                            End If
                                        End If

                                    End If

                                End If

                            End If
                        Next

                        If bunsuuflag = True Then
                            g.DrawLine(pen1b, bunsuupos2, yy + 1, bunsuupos2 + bunsuumozisu + 5, yy + 1)
                            bunsuuflag = False
                        End If

                        ' Together with the 2 px added before, dotx grows by nagasa - 3 in total.
                        ' For example, a numerator width of 30 moves dotx by 27.
                        dotx = dotx + nagasa - 5

                        ' For example, "#12/1#" adds 2 + 1 + 1 = 4 to j, although only "12" is
                        ' drawn.
                        j = j + siki.Length + jou.Length + 1

                    Else
                        ' The numerator is drawn at yy-12, the denominator at about yy+11, and the
                        ' bar at yy+13 (25+yy-12).
                        If nagasa < jounagasa Then '分母の方が長い時

                            ' This is the numerator's shift, so it sits centred over a longer
                            ' denominator. CInt rounds halves to even: a gap of 15 gives 8, and a
                            ' gap of 13 gives 6.
                            idou = CInt((jounagasa - nagasa) / 2) '分子が分母より小さい時動かす幅


                            ' The numerator starts 5 px into the fraction. idou is added at each
                            ' draw and never to zenpos, so zenpos keeps the plain advance.
                            zenpos = xx + dotx + 5

                            For syokisite = 0 To siki.Length - 1
                                If siki.Substring(syokisite, 1) = "√" Then
                                    restr3 = SRight(siki, siki.Length - siki.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, Brushes.Black, zenpos + idou, yy - 12)
                                    zenpos = zenpos + 15 + 2
                                    bunsuupos2 = zenpos
                                    bunsuumozisu = mojinagasa(restr3)
                                    bunsuuflag = True
                                Else
                                    If siki.Substring(syokisite, 1) = "&" Then
                                        If bunsuunaibun2 = False Then
                                            g.DrawString("√", fnt, Brushes.Black, zenpos + idou, yy - 12)
                                            bun = siki.Substring(syokisite)
                                            zenpos = zenpos + 15 + 2
                                            bunsuupos = zenpos
                                            bun = SRight(bun, bun.Length - 1)

                                            bunsuunaibun2 = True
                                            bun = SLeft(bun, bun.IndexOf("&"))
                                            naibunagasa = mojinagasa(bun)

                                        Else
                                            ' This overline sits at yy-11, just above the raised
                                            ' numerator row, and is shifted by idou like the text
                                            ' beneath it.
                                            g.DrawLine(pen1b, bunsuupos + idou, yy - 11, bunsuupos + idou + naibunagasa + 5, yy - 11)
                                            bunsuunaibun2 = False
                                        End If
                                    Else
                                        If siki.Substring(syokisite, 1) = "Æ" Then
                                            g.DrawString("+", fnt, Brushes.Black, zenpos + idou, yy - 14)
                                            g.DrawString("-", fnt, Brushes.Black, zenpos + idou, yy - 4)
                                            zenpos = zenpos + 14
                                        Else
                                            If siki.Substring(syokisite, 1) = "^" Then
                                                g.DrawString("2", fntt, Brushes.Black, zenpos + idou + 4, yy - 12)
                                                zenpos = zenpos + 10
                                            Else
                                                If siki.Substring(syokisite, 1) = "~" Then
                                                    g.DrawString("3", fntt, Brushes.Black, zenpos + idou + 4, yy - 12)
                                                    zenpos = zenpos + 10
                                                Else
                                                    If siki.Substring(syokisite, 1) >= "a" And siki.Substring(syokisite, 1) <= "z" Then
                                                        ' Numerator letters sit at yy-15 here, 3 px above
                                                        ' the other numerator characters at yy-12.
                                                        g.DrawString(siki.Substring(syokisite, 1), fntcc, Brushes.Black, zenpos + idou, yy - 12 - 5 + 2)
                                                        If siki.Substring(syokisite, 1) = "m" Or siki.Substring(syokisite, 1) = "w" Then
                                                            zenpos = zenpos + 22
                                                        Else
                                                            zenpos = zenpos + 15

                                                        End If
                                                    Else
                                                        g.DrawString(siki.Substring(syokisite, 1), fnt, Brushes.Black, zenpos + idou, yy - 12)

                                                        If LenB(siki.Substring(syokisite, 1)) = 2 Then
                                                            zenpos = zenpos + 28
                                                        Else
                                                            zenpos = zenpos + 14
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If

                                    End If

                                End If
                            Next

                            If bunsuuflag = True Then
                                ' The √ overline waits until the whole numerator has been drawn,
                                ' then runs from just past the √ for bunsuumozisu + 5 px.
                                g.DrawLine(pen1b, bunsuupos2 + idou, yy - 11, bunsuupos2 + idou + bunsuumozisu + 5, yy - 11)

                                bunsuuflag = False
                            End If


                            ' The denominator starts at the same x as the numerator and is not
                            ' shifted, since it is the wider part.
                            zenpos = dotx + xx + 5

                            For konji = 0 To jou.Length - 1
                                ' Here bun keeps the √ sign itself, unlike restr3 in the
                                ' numerator. The overline for this root is drawn after the loop
                                ' and ends 5 px short of that measured width.
                                If jou.Substring(konji, 1) = "√" Then
                                    ' In the denominator, a root sign sits at yy+15, plain
                                    ' characters at yy+11, letters at yy+8, and the small 2 and 3
                                    ' at yy+13.
                                    g.DrawString(jou.Substring(konji, 1), fnt, Brushes.Black, zenpos, 23 + yy - 8)
                                    zenpos = zenpos + 15 + 2
                                    eapos = zenpos
                                    bun = jou.Substring(jou.IndexOf("√"))
                                    naibunagasa = mojinagasa(bun)
                                    koumozikaihiflag = True
                                Else
                                    If jou.Substring(konji, 1) = "&" Then
                                        If bunsuunaibun2 = False Then
                                            g.DrawString("√", fnt, Brushes.Black, zenpos, 23 + yy - 8)
                                            bun = jou.Substring(konji)
                                            zenpos = zenpos + 15 + 2
                                            bunsuupos = zenpos
                                            bun = SRight(bun, bun.Length - 1)

                                            bunsuunaibun2 = True
                                            bun = SLeft(bun, bun.IndexOf("&"))
                                            naibunagasa = mojinagasa(bun)
                                        Else
                                            ' This overline sits at yy+16, 3 px below the fraction
                                            ' bar at yy+13.
                                            g.DrawLine(pen1b, bunsuupos, 25 + yy - 9, bunsuupos + naibunagasa + 5, 25 + yy - 9)

                                            bunsuunaibun2 = False
                                        End If
                                    Else
                                        If jou.Substring(konji, 1) >= "a" And jou.Substring(konji, 1) <= "z" Then
                                            g.DrawString(jou.Substring(konji, 1), fntcc, Brushes.Black, zenpos, 23 + yy - 12 - 5 + 2)
                                            If jou.Substring(konji, 1) = "m" Or jou.Substring(konji, 1) = "w" Then
                                                zenpos = zenpos + 22
                                            Else
                                                zenpos = zenpos + 15
                                            End If

                                        Else
                                            If jou.Substring(konji, 1) = "^" Then
                                                g.DrawString("2", fntt, Brushes.Black, zenpos, 23 + yy - 12 + 2)

                                                zenpos = zenpos + 10
                                            Else
                                                If jou.Substring(konji, 1) = "~" Then
                                                    g.DrawString("3", fntt, Brushes.Black, zenpos, 23 + yy - 12 + 2)
                                                    zenpos = zenpos + 10

                                                Else
                                                    If jou.Substring(konji, 1) = "ß" Then
                                                        g.DrawString("√", fnt, Brushes.Black, zenpos, 23 + yy - 8)
                                                        ' kaihi stays True after this for the rest of the
                                                        ' call, until a "Ý" clears it. Later denominator
                                                        ' characters are then drawn 4 px lower.
                                                        kaihi = True
                                                        zenpos = zenpos + 15 + 2
                                                        ' ß draws a fixed 18 px overline and á a fixed 33 px
                                                        ' one, neither measured from the text. zenpos moves
                                                        ' only past the √, so the characters that follow
                                                        ' fall under the line.
                                                        g.DrawLine(pen1b, zenpos, 25 + yy - 9, zenpos + 18, 25 + yy - 9)
                                                    Else
                                                        If jou.Substring(konji, 1) = "á" Then
                                                            g.DrawString("√", fnt, Brushes.Black, zenpos, 23 + yy - 8)
                                                            zenpos = zenpos + 15 + 2
                                                            kaihi = True
                                                            g.DrawLine(pen1b, zenpos, 25 + yy - 9, zenpos + 33, 25 + yy - 9)
                                                        Else
                                                            ' kaihi picks the denominator baseline: 23+yy-12
                                                            ' normally, or 23+yy-8 under a root.
                                                            If kaihi = False Then

                                                                g.DrawString(jou.Substring(konji, 1), fnt, Brushes.Black, zenpos, 23 + yy - 12)


                                                                If LenB(jou.Substring(konji, 1)) = 2 Then
                                                                    zenpos = zenpos + 28
                                                                Else
                                                                    zenpos = zenpos + 14
                                                                End If

                                                            Else
                                                                g.DrawString(jou.Substring(konji, 1), fnt, Brushes.Black, zenpos, 23 + yy - 8)


                                                                If LenB(jou.Substring(konji, 1)) = 2 Then
                                                                    zenpos = zenpos + 28
                                                                Else
                                                                    zenpos = zenpos + 14
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' With a √ in the denominator, the bar is 5 px longer and dotx moves 5
                            ' px further. Example for jounagasa 40: the bar runs from dotx+5 to
                            ' dotx+58, and dotx grows by 57 instead of 52.
                            If koumozikaihiflag = True Then
                                g.DrawLine(pen1b, eapos, 25 + yy - 9, eapos + naibunagasa - 5, 25 + yy - 9)
                                koumozikaihiflag = False
                                g.DrawLine(pen1b, xx + dotx + 5, 25 + yy - 12, xx + dotx + jounagasa + 13 + 5, 25 + yy - 12)
                                dotx = dotx + jounagasa + 7 + 5 + 5
                            Else
                                g.DrawLine(pen1b, xx + dotx + 5, 25 + yy - 12, xx + dotx + jounagasa + 13, 25 + yy - 12)
                                dotx = dotx + jounagasa + 7 + 5
                            End If

                            ' j counts only the longer part of the fraction plus 1, because both
                            ' parts share the same horizontal space.
                            j = j + jou.ToString.Length + 1
                        Else
                            ' Equal widths also land here, with idou 0. The numerator starts at
                            ' the left and the denominator is shifted by idou.
                            idou = CInt((nagasa - jounagasa) / 2)
                            ' Here the numerator is the wider part, so it is drawn from zenpos
                            ' with no shift and the denominator takes idou. For example, nagasa 40
                            ' and jounagasa 20 give idou 10.
                            zenpos = xx + dotx + 5
                            For konji = 0 To siki.Length - 1
                                If siki.Substring(konji, 1) = "√" Then
                                    restr3 = SRight(siki, siki.Length - siki.IndexOf("√") - 1)
                                    g.DrawString("√", fnt, Brushes.Black, zenpos, yy - 12)
                                    zenpos = zenpos + 15 + 2
                                    bunsuupos2 = zenpos
                                    bunsuumozisu = mojinagasa(restr3)
                                    bunsuuflag = True
                                Else
                                    If siki.Substring(konji, 1) = "&" Then
                                        If bunsuunaibun2 = False Then
                                            g.DrawString("√", fnt, Brushes.Black, zenpos, yy - 12)
                                            bun = siki.Substring(konji)
                                            zenpos = zenpos + 15 + 2
                                            bunsuupos = zenpos
                                            bun = SRight(bun, bun.Length - 1)

                                            bunsuunaibun2 = True
                                            bun = SLeft(bun, bun.IndexOf("&"))
                                            naibunagasa = mojinagasa(bun)

                                        Else
                                            g.DrawLine(pen1b, bunsuupos, yy - 11, bunsuupos + naibunagasa + 5, yy - 11)
                                            bunsuunaibun2 = False
                                        End If
                                    Else
                                        If siki.Substring(konji, 1) = "Æ" Then
                                            g.DrawString("+", fnt, Brushes.Black, zenpos, yy - 14)
                                            g.DrawString("-", fnt, Brushes.Black, zenpos, yy - 4)
                                            zenpos = zenpos + 14
                                        Else
                                            If siki.Substring(konji, 1) = "^" Then
                                                g.DrawString("2", fntt, Brushes.Black, zenpos + 4, yy - 12)
                                                zenpos = zenpos + 10
                                            Else
                                                If siki.Substring(konji, 1) = "~" Then
                                                    g.DrawString("3", fntt, Brushes.Black, zenpos + 4, yy - 12)
                                                    zenpos = zenpos + 10
                                                Else
                                                    If siki.Substring(konji, 1) >= "a" And siki.Substring(konji, 1) <= "z" Then
                                                        ' Letters here sit at yy-17, 2 px higher than
                                                        ' numerator letters in the longer-denominator
                                                        ' branch.
                                                        g.DrawString(siki.Substring(konji, 1), fntcc, Brushes.Black, zenpos, yy - 12 - 5)
                                                        If siki.Substring(konji, 1) = "m" Or siki.Substring(konji, 1) = "w" Then
                                                            zenpos = zenpos + 22
                                                        Else
                                                            zenpos = zenpos + 15
                                                        End If
                                                    Else
                                                        g.DrawString(siki.Substring(konji, 1), fnt, Brushes.Black, zenpos, yy - 12)

                                                        If LenB(siki.Substring(konji, 1)) = 2 Then
                                                            zenpos = zenpos + 28
                                                        Else
                                                            zenpos = zenpos + 14
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If

                                    End If

                                End If
                            Next

                            If bunsuuflag = True Then
                                g.DrawLine(pen1b, bunsuupos2, yy - 11, bunsuupos2 + bunsuumozisu + 5, yy - 11)
                                bunsuuflag = False
                            End If

                            ' The denominator starts again at the fraction's left edge. Every draw
                            ' below adds idou to centre it under the numerator.
                            zenpos = dotx + xx + 5

                            For konji = 0 To jou.Length - 1
                                If jou.Substring(konji, 1) = "√" Then
                                    g.DrawString(jou.Substring(konji, 1), fnt, Brushes.Black, zenpos + idou, 23 + yy - 8)
                                    zenpos = zenpos + 15 + 2
                                    eapos = zenpos
                                    bun = jou.Substring(jou.IndexOf("√"))
                                    naibunagasa = mojinagasa(bun)
                                    koumozikaihiflag = True
                                Else
                                    If jou.Substring(konji, 1) = "&" Then
                                        If bunsuunaibun2 = False Then
                                            g.DrawString("√", fnt, Brushes.Black, zenpos + idou, 23 + yy - 8)
                                            bun = jou.Substring(konji)
                                            zenpos = zenpos + 15 + 2
                                            bunsuupos = zenpos
                                            bun = SRight(bun, bun.Length - 1)

                                            bunsuunaibun2 = True
                                            bun = SLeft(bun, bun.IndexOf("&"))
                                            naibunagasa = mojinagasa(bun)
                                        Else
                                            ' This overline moves with the denominator by idou,
                                            ' and so do the fixed ß and á lines below.
                                            g.DrawLine(pen1b, bunsuupos + idou, 25 + yy - 9, bunsuupos + naibunagasa + 5 + idou, 25 + yy - 9)

                                            bunsuunaibun2 = False
                                        End If
                                    Else
                                        If jou.Substring(konji, 1) >= "a" And jou.Substring(konji, 1) <= "z" Then
                                            g.DrawString(jou.Substring(konji, 1), fntcc, Brushes.Black, zenpos + idou, 23 + yy - 12 - 5 + 2)
                                            If jou.Substring(konji, 1) = "m" Or jou.Substring(konji, 1) = "w" Then
                                                zenpos = zenpos + 22
                                            Else
                                                zenpos = zenpos + 15
                                            End If

                                        Else
                                            If jou.Substring(konji, 1) = "^" Then
                                                g.DrawString("2", fntt, Brushes.Black, zenpos + idou, 23 + yy - 12 + 2)

                                                zenpos = zenpos + 10
                                            Else
                                                If jou.Substring(konji, 1) = "~" Then
                                                    g.DrawString("3", fntt, Brushes.Black, zenpos + idou, 23 + yy - 12 + 2)
                                                    zenpos = zenpos + 10

                                                Else
                                                    If jou.Substring(konji, 1) = "ß" Then
                                                        g.DrawString("√", fnt, Brushes.Black, zenpos + idou, 23 + yy - 8)
                                                        kaihi = True
                                                        zenpos = zenpos + 15 + 2
                                                        g.DrawLine(pen1b, zenpos + idou, 25 + yy - 9, zenpos + 18 + idou, 25 + yy - 9)
                                                    Else
                                                        If jou.Substring(konji, 1) = "á" Then
                                                            g.DrawString("√", fnt, Brushes.Black, zenpos + idou, 23 + yy - 8)
                                                            zenpos = zenpos + 15 + 2
                                                            kaihi = True
                                                            g.DrawLine(pen1b, zenpos + idou, 25 + yy - 9, zenpos + 33 + idou, 25 + yy - 9)
                                                        Else
                                                            If kaihi = False Then

                                                                g.DrawString(jou.Substring(konji, 1), fnt, Brushes.Black, zenpos + idou, 23 + yy - 12)

                                                                If LenB(jou.Substring(konji, 1)) = 2 Then
                                                                    zenpos = zenpos + 28

                                                                Else
                                                                    zenpos = zenpos + 14
                                                                End If

                                                            Else
                                                                g.DrawString(jou.Substring(konji, 1), fnt, Brushes.Black, zenpos + idou, 23 + yy - 8)


                                                                If LenB(jou.Substring(konji, 1)) = 2 Then
                                                                    zenpos = zenpos + 28
                                                                Else
                                                                    zenpos = zenpos + 14
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            If koumozikaihiflag = True Then
                                g.DrawLine(pen1b, eapos + idou, 25 + yy - 9, eapos + naibunagasa - 5 + idou, 25 + yy - 9)
                                koumozikaihiflag = False
                                g.DrawLine(pen1b, xx + dotx + 5, 25 + yy - 12, xx + dotx + nagasa + 13 + 5, 25 + yy - 12)
                                dotx = dotx + nagasa + 7 + 5 + 5
                            Else
                                ' The bar follows the numerator width. For example, nagasa 40
                                ' draws it from dotx+5 to dotx+53 and moves dotx by 52.
                                g.DrawLine(pen1b, xx + dotx + 5, 25 + yy - 12, xx + dotx + nagasa + 13, 25 + yy - 12)

                                dotx = dotx + nagasa + 7 + 5

                            End If

                            ' For example, "#123/4#" adds 3 + 1 = 4 to j, and the denominator adds
                            ' nothing.
                            j = j + siki.ToString.Length + 1
                        End If
                    End If


                Else
                    ' When Length equals LenB, the character advances 14 and counts 1. Otherwise
                    ' it advances 28 and counts 2, except "°", which advances only 12 but still
                    ' counts 2.
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + dotx, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        '半角の文字を描画
                        dotx = dotx + 14
                        j = j + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            dotx = dotx + 12
                        Else
                            dotx = dotx + 28
                        End If
                        j = j + 2

                    End If

                End If
                '============================================
                '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
                '分数を超えても何もしなかったら実行
                '============================================
                If syokaiflag = True Then

                    ' The overline runs from syokaisu to the current x, 12 px above yy. The check
                    ' sits inside the final Else, so markers handled by the earlier branches never
                    ' close it.
                    g.DrawLine(pen1b, syokaisu, yy - 12, dotx + xx, yy - 12)
                    ' The # fraction handling sits inside the same Else, so a fraction right after
                    ' ¶ also closes the overline. The line then ends after the fraction's full
                    ' width.
                    syokaiflag = False

                End If
            End If

            ' For su = 20, the line wraps once j reaches 40 or dotx passes 540. j counts
            ' full-width characters as 2.
            If (j >= su * 2 Or dotx > 27 * su) Then

                ' If the next character is one of these punctuation marks, it is drawn at the end
                ' of this line so the new line never starts with it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The mark is drawn at the current dotx with no advance, because the line ends
                    ' straight after it.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + dotx, yy)
                    ' Appending a space and then dropping the current character leaves the
                    ' punctuation at index 0. The Remove below then takes it out without drawing
                    ' it again, and st keeps its length.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                '次の行に移る
                gyoumatsu = dotx
                ' Both counters restart for the new line. xx is never changed, so every wrapped
                ' line starts at the caller's x.
                j = 0
                ' Each new line starts mozisu (40) px lower and at dotx 0.
                yy = yy + mozisu '次の行に移る位置へ
                dotx = 0
            End If
            st = st.Remove(0, 1)
        Next

        ' Only the scratch bitmap and its Graphics are released here. The form's g stays open for
        ' later calls.
        g2.Dispose()
        img.Dispose()
    End Sub

End Class
