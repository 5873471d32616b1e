Partial Public Class Form101
    Inherits Form

    'Form101のメンバー変数です
    Dim img As New Bitmap(1300, 610)
    ''' <summary>
    ''' A 1300×610 canvas and its Graphics, created together when the form is constructed.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img) 'Graphicオブジェクトの宣言
    ''' <summary>
    ''' Every drawing call in Gyou23 targets g3, so it must be assigned before Gyou23 is called.
    ''' </summary>
    Dim g3 As Graphics 'Graphicオブジェクトの宣言
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic font used for lowercase letters, which are drawn 4 px above the regular baseline.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Small font used for the raised or lowered digits and the exponent "2".
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)

    ''' <summary>
    ''' xx and yy give the top-left of the first line. su sets the line length: a wrap happens after
    ''' su*2 half-width units or once x exceeds 27*su pixels. The string is drawn and consumed;
    ''' nothing is returned.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' x is the pen offset from xx. non1 counts half-width units on the current line, with a
        ' full-width character counting 2.
        Dim st1, st2 As String, x, y, i, non1, max, w2, non2, sta, h, kai, htt, hon, hon2, szz, rootx As Integer
        Dim siki1, siki2 As String
        ' Scratch bitmap for the bracket characters. A bracket is drawn into it and then stretched
        ' onto g3, which is why both objects are disposed at the end.
        Dim Bmp2 As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(Bmp2)

        max = 40 '一行の高さ
        ' Numerators are drawn at yy-12, so this shift puts the top of a stacked fraction at the
        ' caller's yy.
        yy = 12 + yy
        x = 0 '初期値
        non1 = 0
        Dim bottom As Boolean

        ' The bound is fixed from the length of st at loop entry, while every pass removes one
        ' character at the end of the loop. The branches that cut out spans pad st with spaces so
        ' it never runs short before the loop ends. The trailing spaces are later drawn as
        ' ordinary blanks.
        For i = 1 To st.Length '一行に入る文字数まで繰り返し
            ' This marker and the next one only switch the bottom flag. When bottom is set, plain
            ' denominator characters in a fraction are drawn 4 px lower.
            If Strings.Left(st, 1) = "Þ" Then
                bottom = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                bottom = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                non1 = non1 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   " '$削除
                y = st.IndexOf("$") '$おき
                siki1 = Strings.Left(st, y) '$まで文字取り出し
                siki2 = ""
                For k = 1 To siki1.Length + 2
                    siki2 = siki2 & " "
                Next k
                st = st.Remove(0, y) & siki2 'シキ部分削除

                ' This span is drawn in fnti and advances 32 px per character.
                g3.DrawString(siki1, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + siki1.Length * 32
                non1 = non1 + siki1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then  'ナンジョウ？
                ' Raised small digits sit 12 px above the line and use one half-width unit.
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                ' The "~" and "¡" markers draw a small 3 or 4 level with the normal text rather
                ' than raised.
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clears the top 35 rows of the scratch bitmap, then draws the bracket into it.
                ' DrawImage stretches the 50×100 bitmap to 50×200, so the bracket comes out twice
                ' as tall and covers both rows of a stacked fraction.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(Bmp2, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(Bmp2, xx + x + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px, against 11 for opening ones.
                x = x + 14 - 5 + 3
                non1 = non1 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(Bmp2, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then  '有理数の閉じ括弧
                g2.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(Bmp2, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "&" Then   'ルート＆さく
                ' Same span extraction as "$". The text between the two "&" markers is drawn under
                ' a root sign instead of as a single string.
                st = st.Remove(0, 1) & "   " '$削除
                y = st.IndexOf("&") '$おき
                siki1 = Strings.Left(st, y) '$まで文字取り出し
                siki2 = ""
                For k = 1 To siki1.Length + 2
                    siki2 = siki2 & " "
                Next k
                st = st.Remove(0, y) & siki2 'シキ部分削除

                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)

                x = x + 22
                rootx = x


                For j = 1 To siki1.Length
                    If Strings.Left(siki1, 1) >= "a" And Strings.Left(siki1, i) < "{" Then
                        g3.DrawString(Strings.Left(siki1, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                        If Strings.Left(siki1, 1) = "m" Or Strings.Left(siki1, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If
                        non1 = non1 + 1

                    ElseIf Strings.Left(siki1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                        x = x + 12
                        non1 = non1 + 1
                    Else
                        ' Other characters use the regular font. Those from "(" up to before ":"
                        ' in comparison order advance 14 px; all the rest advance 28 px.
                        g3.DrawString(Strings.Left(siki1, 1), fnt, Brushes.Black, xx + x, yy)

                        If Strings.Left(siki1, 1) >= "(" And Strings.Left(siki1, i) < ":" Then
                            x = x + 14
                            non1 = non1 + 1
                        Else
                            x = x + 28
                            non1 = non1 + 1
                        End If
                    End If

                    ' siki1 is consumed from the front, so each pass looks at its next character.
                    siki1 = siki1.Remove(0, 1)
                Next j

                'ここでひげひっぱる
                g3.DrawLine(pen1b, xx + rootx, yy + 1, xx + x, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   " '@削除
                y = st.IndexOf("@") '@おき
                siki1 = Strings.Left(st, y) '@まで文字取り出し
                siki2 = ""
                For k = 1 To siki1.Length + 2
                    siki2 = siki2 & " "
                Next k
                st = st.Remove(0, y) & siki2 'シキ部分削除

                ' A span between "@" markers is drawn upright in the regular font at 16 px per
                ' character, half the advance of the italic "$" span.
                g3.DrawString(siki1, fnt, Brushes.Black, xx + x + 3, yy)

                x = x + siki1.Length * 16
                non1 = non1 + siki1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   " '$削除
                y = st.IndexOf("¢") '$おき
                siki1 = Strings.Left(st, y) '$まで文字取り出し
                siki2 = ""
                For k = 1 To siki1.Length + 2
                    siki2 = siki2 & " "
                Next k
                st = st.Remove(0, y) & siki2 'シキ部分削除

                g3.DrawString(siki1, fnt, Brushes.Black, xx + x + 3, yy)
                ' The arc starts at 185° and sweeps 170°, which bows it upward over the text. It
                ' is 24 px wide for a two-character span and 36 px wide otherwise.
                If siki1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + siki1.Length * 16
                non1 = non1 + siki1.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then  '+-
                ' The plus sign is drawn 2 px high and the minus 8 px low, stacking them into a
                ' single ± glyph 17 px wide.
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                non1 = non1 + 1


            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then  'ナンジョウ？
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                non1 = non1 + 1

            ElseIf Strings.Left(st, 1) = "#" Then

                ' A fraction is written "#numerator/denominator#". st1 takes the text up to "/"
                ' and st2 the text up to the closing "#". That "#" stays at the front of st for
                ' the removal at the bottom of the loop. The long pads keep st from running short.
                st = st.Remove(0, 1) & "  " '#削除
                y = st.IndexOf("/") '#/おき
                st1 = Strings.Left(st, y) '#まで文字取り出し
                st = st.Remove(0, y + 1) & "                                       　  " 'シキ部分削除
                y = st.IndexOf("#")
                st2 = Strings.Left(st, y)
                st = st.Remove(0, y) & "                                    　 "
                x = x + 2
                'st1の処理
                If st1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    non1 = non1 + 1

                ElseIf st2 = "1" Then
                    g3.DrawString(st1, fnt, Brushes.Black, xx + x, yy)
                    x = x + (st1.Length * 15)
                    non1 = non1 + st1.ToString.Length

                ElseIf st1.ToString.Length < st2.ToString.Length Then
                    ' Example: st1 = "1" and st2 = "x+1" give sta = (3 - 1) * 7 = 14, so the
                    ' numerator starts 14 px further right.
                    sta = (st2.ToString.Length - st1.ToString.Length) * 7
                    w2 = xx + x + 5
                    kai = 0 'かいふくそう
                    htt = 0
                    hon = 0
                    hon2 = 0
                    szz = 0
                    For k = 0 To st1.Length - 1
                        ' A root in the numerator makes kai 6 and records in htt where its
                        ' overline begins.
                        If st1.Substring(k, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, w2 + sta, yy - 12)
                            htt = w2 + sta + 15 + 5
                            w2 = w2 + 15 + 2
                            kai = 6
                            hon2 = 2
                        ElseIf st1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, w2 + sta, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, w2 + sta, yy - 4)
                            w2 = w2 + 14

                        ElseIf st1.Substring(k, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, w2 + sta + 4, yy - 12 + 2)
                            w2 = w2 + 10
                        ElseIf st1.Substring(k, 1) >= "a" And st1.Substring(k, 1) <= "z" Then
                            g3.DrawString(st1.Substring(k, 1), fntcc, Brushes.Black, w2 + sta, yy - 12 - 5 + 2)
                            w2 = w2 + 14
                        Else

                            g3.DrawString(st1.Substring(k, 1), fnt, Brushes.Black, w2 + sta, yy - 12)
                            w2 = w2 + 14
                        End If

                        If kai = 6 Then 'ひげ線の描く
                            If st1.Substring(k, 1) = "+" Or st1.Substring(k, 1) = "-" Then
                                szz = w2 + sta + 5 - 14
                            End If
                        End If

                    Next k
                    If kai = 6 Then
                        hon = w2 + sta + 5
                        If hon > szz And szz > 0 Then
                            g3.DrawLine(pen1b, htt, yy - 11, szz, yy - 11)
                        Else
                            g3.DrawLine(pen1b, htt, yy - 11, hon, yy - 11)
                        End If
                    End If

                    For k = 0 To st2.Length - 1

                        If st2.Substring(k, 1) >= "a" And st2.Substring(k, 1) <= "z" Then
                            g3.DrawString(st2.Substring(k, 1), fntcc, Brushes.Black, xx + x + 5 + (15 * k), 23 + yy - 12 - 5 + 2)
                        ElseIf st2.Substring(k, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + (15 * k), 23 + yy - 12 + 2)
                        ElseIf st2.Substring(k, 1) = "ß" Then  'ひげ
                            ' A root sign in the denominator sets bottom for the rest of the line.
                            ' It draws a short overline starting one slot to the right: 10 px long
                            ' for "ß" and 25 px long for "á".
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + (15 * k), 23 + yy - 8)
                            bottom = True
                            g3.DrawLine(pen1b, xx + x + 5 + 10 + (15 * (k + 1)), 25 + yy - 9, xx + x + 5 + 10 + (15 * (k + 1)) + 10, 25 + yy - 9)

                        ElseIf st2.Substring(k, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + (15 * k), 23 + yy - 8)
                            bottom = True
                            g3.DrawLine(pen1b, xx + x + 5 + 10 + (15 * (k + 1)), 25 + yy - 9, xx + x + 5 + 10 + (15 * (k + 1)) + 25, 25 + yy - 9)
                        Else
                            If bottom = False Then
                                g3.DrawString(st2.Substring(k, 1), fnt, Brushes.Black, xx + x + 5 + (15 * k), 23 + yy - 12)
                            Else
                                g3.DrawString(st2.Substring(k, 1), fnt, Brushes.Black, xx + x + 5 + (15 * k), 23 + yy - 8)
                            End If

                        End If

                    Next

                    ' Continuing the example: h = 3 * 13 + 5 = 44. The bar runs from xx+x+5 to
                    ' xx+x+57 at yy+13, and x advances 56. non1 grows by 4, the denominator length
                    ' plus one.
                    h = (st2.ToString.Length * 13) + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + h + 13, 25 + yy - 12)
                    x = x + h + 7 + 5
                    non1 = non1 + st2.ToString.Length + 1

                Else
                    ' Here the numerator is at least as long as the denominator, so sta shifts the
                    ' denominator instead. hon2 adds 2 more px when the numerator holds a root.
                    sta = (st1.ToString.Length - st2.ToString.Length) * 7
                    w2 = xx + x + 5
                    kai = 0 'かいふくそう
                    htt = 0
                    hon = 0
                    hon2 = 0
                    szz = 0
                    For k = 0 To st1.Length - 1
                        If st1.Substring(k, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, w2, yy - 12)
                            htt = w2 + 15 + 5
                            w2 = w2 + 15 + 2
                            kai = 6
                            hon2 = 2
                        ElseIf st1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, w2, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, w2, yy - 4)
                            w2 = w2 + 14
                        ElseIf st1.Substring(k, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, w2 + 4, yy - 12)
                            w2 = w2 + 10
                        ElseIf st1.Substring(k, 1) >= "a" And st1.Substring(k, 1) <= "z" Then
                            g3.DrawString(st1.Substring(k, 1), fntcc, Brushes.Black, w2, yy - 12 - 5 + 2)
                            w2 = w2 + 14
                        Else

                            g3.DrawString(st1.Substring(k, 1), fnt, Brushes.Black, w2, yy - 12)
                            w2 = w2 + 14
                        End If
                        If kai = 6 Then 'ひげ線の描く
                            If st1.Substring(k, 1) = "+" Or st1.Substring(k, 1) = "-" Then
                                szz = w2 + 5 - 14
                            End If
                        End If

                    Next k
                    If kai = 6 Then
                        hon = w2 + 5
                        If hon > szz And szz > 0 Then
                            g3.DrawLine(pen1b, htt, yy - 11, szz, yy - 11)
                        Else
                            g3.DrawLine(pen1b, htt, yy - 11, hon, yy - 11)
                        End If
                    End If
                    For k = 0 To st2.Length - 1
                        If st2.Substring(k, 1) >= "a" And st2.Substring(k, 1) <= "z" Then
                            g3.DrawString(st2.Substring(k, 1), fntcc, Brushes.Black, xx + x + 5 + sta + hon2 + (15 * k), 23 + yy - 12 - 5 + 2)
                        ElseIf st2.Substring(k, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + sta + hon2 + (15 * k), 23 + yy - 12 + 2)
                        ElseIf st2.Substring(k, 1) = "ß" Then  'ひげ
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + sta + hon2 + (15 * k), 23 + yy - 8)
                            bottom = True
                            g3.DrawLine(pen1b, xx + x + 15 + sta + hon2 + (15 * (k + 1)), 25 + yy - 9, xx + x + 15 + sta + hon2 + (15 * (k + 1)) + 10, 25 + yy - 9)
                        ElseIf st2.Substring(k, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + sta + hon2 + (15 * k), 23 + yy - 8)
                            bottom = True
                            g3.DrawLine(pen1b, xx + x + 15 + sta + hon2 + (15 * (k + 1)), 25 + yy - 9, xx + x + 15 + sta + hon2 + (15 * (k + 1)) + 25, 25 + yy - 9)
                        Else
                            If bottom = False Then
                                g3.DrawString(st2.Substring(k, 1), fnt, Brushes.Black, xx + x + 5 + sta + hon2 + (15 * k), 23 + yy - 12)
                            Else
                                g3.DrawString(st2.Substring(k, 1), fnt, Brushes.Black, xx + x + 5 + sta + hon2 + (15 * k), 23 + yy - 8)
                            End If

                        End If

                    Next
                    ' The bar width comes from the numerator length. kai widens the bar and the
                    ' advance by 6 px when the numerator holds a root.
                    h = (st1.ToString.Length * 14) + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + h + 7 + kai, 25 + yy - 12)
                    x = x + h + 7 + 5 + kai - 5
                    non1 = non1 + st1.ToString.Length + 1
                End If

            Else
                ' When the character's Length equals its LenB, it advances 14 px and counts as one
                ' unit. Otherwise it advances 28 px, or 12 px for "°", and counts as two units.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    non1 = non1 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If

                    non1 = non1 + 2
                End If
            End If

            '一文字前です
            '一行の文字数を超えたら、x初期化・x初期化+40

            '一行に入る字数（二行）を超えた案分場合、'。'やこんま（，）は、その次は連ならない
            If non1 >= su * 2 Or x > 27 * su Then '半角全角を何とかする

                ' Position 1 still holds the current character, so Mid(st, 2, 1) is the next one.
                ' A following period or comma is drawn at the end of this line and removed, with a
                ' space appended in its place, so it never starts the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                non2 = x
                ' Example: with su = 20, a wrap happens once 40 half-width units have been drawn
                ' or x passes 540 px. The pen then returns to the left edge 40 px lower.
                non1 = 0
                    yy = yy + max
                    x = 0

            End If

            ' Drops the character just handled. For span markers this is the closing marker left
            ' at the front of st.
            st = st.Remove(0, 1) '一文字削除

        Next

        g2.Dispose()
        Bmp2.Dispose()
    End Sub
    '最小公倍数を求めるファンクション
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        ' bai ends as the greatest common divisor of aa and bb, and (aa / bai)
        ' * (bb / bai) * bai is the least common multiple. For 12 and 18, bai = 6 and the result
        ' is 2 * 3 * 6 = 36. With aa = 0 the result is 0.
        Dim bai, x As Integer
        ' The upper bound is at least 1, so a zero input still makes one pass and bai is never
        ' left at 0. The scan takes as many steps as the larger magnitude.
        For x = 1 To Math.Max(Math.Max(Math.Abs(aa), Math.Abs(bb)), 1)
            If aa Mod x = 0 And bb Mod x = 0 Then
                bai = x
            End If
        Next

        ' bai divides both values exactly, so converting the quotient back to Integer loses
        ' nothing.
        aa = aa / bai
        bb = bb / bai
        ' If the least common multiple falls outside the Integer range, this multiplication
        ' overflows.
        x = aa * bb * bai
        Smallbai = x


    End Function


End Class
