' Lays out one marked-up string of math text on the form's g3 surface, character by character and
' with line wrapping, and adds a least-common-multiple helper. Gyou23 keeps a horizontal offset a
' and a width count b. Each pass reads the first character of st, draws it or the segment it
' opens, advances a and b, and then drops one character from the front. Marker characters select
' superscripts, stretched brackets, roots with overlines, arcs, ± and stacked fractions. A segment
' closed by a matching mark is cut out of st in one pass, and st is padded with trailing spaces to
' make up for it. When b or a passes the limits set by su, drawing moves down 40 pixels and
' restarts at xx, while Smallbai reduces two numbers by their largest common divisor and
' multiplies back to their least common multiple.
Option Strict Off
Option Explicit On
Partial Public Class Form141
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' xx and yy place the first line, and su is the line length in full-width characters: a wide
	''' character adds 2 to b, and the wrap test is b &gt;= su*2 or a &gt; 27*su. st is a ByVal
	''' copy, so consuming it here leaves the caller's string unchanged.
	''' </summary>
	Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
		
		
		Dim a, b, c, d, e As Integer
		Dim f, h, i, j, k, l, m, n, o As Integer
		Dim p, q, r As String
		Dim kanji As Boolean
		Dim s As String
		
		' Scratch 50x100 bitmap for bracket glyphs. It is drawn onto g3 at 50x200, so each bracket
		' comes out twice as tall.
		Dim bm As New Bitmap(50, 100)
		Dim g4 As Graphics = Graphics.FromImage(bm)
		
		
		' c is the line pitch: each wrap adds 40 to yy.
		c = 40
		
		
		' Plain text sits 12 below the given yy, which leaves room for superscripts and fraction
		' numerators drawn 12 above this baseline.
		yy = 12 + yy
		
		a = 0
		b = 0
		
        ' The pass count is fixed at the starting length of st, because a For bound is evaluated
        ' once. A pass that swallows a whole segment pads st with spaces, and the passes left over
        ' at the end draw those spaces, so Left, Mid and Remove never run past the end.
        For x As Integer = 1 To st.Length
            ' Þ and Ý only switch the kanji flag and draw nothing. The flag later moves plain
            ' denominator characters 4 pixels lower.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                kanji = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then 
                kanji = False
            Else
                ' Letter path: the character is drawn in fntcc, 4 pixels above the baseline. m and
                ' w take 22 pixels instead of 15, and each letter adds 1 to b.
                If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, x) < "{" Then
                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                    
                    If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                        a = a + 22
                    Else
                        a = a + 15
                    End If
                    b = b + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                        ' For a $...$ segment, the opening mark is dropped and r takes the text up
                        ' to the closing mark. st keeps that closing mark at its front, so the
                        ' Remove at the end of this pass deletes it. For "$ab$c", r is "ab", which
                        ' is drawn in fnti, and a grows by 64 and b by 2. With no closing mark, e
                        ' is -1 and Left raises an ArgumentException.
                        st = st.Remove(0, 1) & "   "
                        e = st.IndexOf("$")
                        r = Microsoft.VisualBasic.Left(st, e)
                        s = ""
                        For sp As Integer = 1 To r.Length + 2
                            s = s & " "
                        Next 
                        st = st.Remove(0, e) & s
                        g3.DrawString(r, fnti, Brushes.Black, xx + a + 3, yy)
                        a = a + r.Length * 32
                        b = b + r.Length
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 
                        ' g3, the fonts and pen1b must be assigned before Gyou23 runs.
                        g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 
                        ' Ò and Ó draw a small 2 or 3 12 pixels above the baseline, while ~ and ¡
                        ' draw 3 or 4 on the baseline. Each adds 12 to a and 1 to b.
                        g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then 
                        g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then 
                        g3.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1
                        
                        'かっこの変換
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then 
                        
                        ' Only the top 50x35 of the bitmap is cleared to white before the glyph is
                        ' drawn 7 pixels left of its edge. After the twofold stretch, this white
                        ' block covers 50x70 of g3 from yy-12 down.
                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        g4.DrawString("(", fnt, Brushes.Black, -7, 0)
                        
                        g3.DrawImage(bm, xx + a + 5, yy - 12, 50, 200)
                        
                        a = a + 11
                        
                        b = b + 1
                        
                        
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then 
                        
                        
                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        g4.DrawString(")", fnt, Brushes.Black, -4, 0)
                        
                        g3.DrawImage(bm, xx + a + 3, yy - 12, 50, 200)
                        
                        ' Closing brackets advance 12 (14 - 5 + 3), where opening ones advance 11.
                        a = a + 14 - 5 + 3
                        
                        b = b + 1
                        
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then 
                        
                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        g4.DrawString("{", fnt, Brushes.Black, -7, 0)
                        
                        g3.DrawImage(bm, xx + a + 5, yy - 12, 50, 200)
                        
                        a = a + 11
                        
                        b = b + 1
                        
                        
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then 
                        
                        g4.FillRectangle(Brushes.White, 0, 0, 50, 35)
                        g4.DrawString("}", fnt, Brushes.Black, -4, 0)
                        
                        g3.DrawImage(bm, xx + a + 3, yy - 12, 50, 200)
                        
                        a = a + 14 - 5 + 3
                        
                        b = b + 1
                        
                        'ルートの変換
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then 
                        ' A &...& segment is a square root. r is cut out as for $, √ is drawn, and
                        ' o records where the radicand starts so that the overline spans from o to
                        ' the final a.
                        st = st.Remove(0, 1) & "   "
                        e = st.IndexOf("&")
                        r = Microsoft.VisualBasic.Left(st, e)
                        s = ""
                        For sp As Integer = 1 To r.Length + 2
                            s = s & " "
                        Next 
                        st = st.Remove(0, e) & s
                        
                        g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                        
                        a = a + 22
                        
                        o = a
                        ' The radicand repeats the letter and ^ rules of the outer loop on r,
                        ' removing its first character each pass. Other characters are drawn in
                        ' fnt and take 14 pixels when the range test puts them between ( and 9 in
                        ' code order, otherwise 28.
                        For rx As Integer = 1 To r.Length
                            If Microsoft.VisualBasic.Left(r, 1) >= "a" And Microsoft.VisualBasic.Left(r, x) < "{" Then
                                g3.DrawString(Microsoft.VisualBasic.Left(r, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                                
                                If Microsoft.VisualBasic.Left(r, 1) = "m" Or Microsoft.VisualBasic.Left(r, 1) = "w" Then
                                    a = a + 22
                                Else
                                    a = a + 15
                                End If
                                b = b + 1
                            Else
                                If Microsoft.VisualBasic.Left(r, 1) = "^" Then
                                    g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                                    a = a + 12
                                    b = b + 1
                                Else
                                    
                                    g3.DrawString(Microsoft.VisualBasic.Left(r, 1), fnt, Brushes.Black, xx + a, yy)
                                    If Microsoft.VisualBasic.Left(r, 1) >= "(" And Microsoft.VisualBasic.Left(r, x) < ":" Then
                                        a = a + 14
                                        b = b + 1
                                    Else
                                        a = a + 28
                                        b = b + 1
                                    End If
                                End If
                            End If
                            r = r.Remove(0, 1)
                        Next 
                        ' Example: for &x+1&, o is the start a plus 22, x adds 15, and + and 1 add
                        ' 14 each, so the overline runs 43 pixels at yy+1, just above the text.
                        g3.DrawLine(pen1b, xx + o, yy + 1, xx + a, yy + 1)
                        
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then 
                        ' An @...@ segment is drawn as plain fnt text at 16 pixels per character.
                        st = st.Remove(0, 1) & "   "
                        e = st.IndexOf("@")
                        r = Microsoft.VisualBasic.Left(st, e)
                        s = ""
                        For sp As Integer = 1 To r.Length + 2
                            s = s & " "
                        Next 
                        st = st.Remove(0, e) & s
                        g3.DrawString(r, fnt, Brushes.Black, xx + a + 3, yy)
                        a = a + r.Length * 16
                        b = b + r.Length
                        
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then 
                        st = st.Remove(0, 1) & "   "
                        e = st.IndexOf("¢")
                        r = Microsoft.VisualBasic.Left(st, e)
                        s = ""
                        For sp As Integer = 1 To r.Length + 2
                            s = s & " "
                        Next 
                        st = st.Remove(0, e) & s
                        g3.DrawString(r, fnt, Brushes.Black, xx + a + 3, yy)
                        ' A ¢...¢ segment also gets an arc over the text. GDI+ angles run
                        ' clockwise from the x axis, so a 170-degree sweep from 185 covers the top
                        ' half of the 10-pixel-high ellipse. Two characters get a 24-pixel-wide
                        ' arc, and any other length gets 36.
                        If r.Length = 2 Then
                            g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                        End If
                        a = a + r.Length * 16
                        b = b + r.Length
                        
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then 
                        ' Æ stacks + over - to form ±.
                        g3.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                        g3.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                        a = a + 17
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then 
                        g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then 
                        ' In a #p/q# fraction, p is the text up to the slash and q the text up to
                        ' the closing #. That closing # stays at the front of st for the final
                        ' Remove. The long paddings, which include full-width spaces, keep st long
                        ' enough for the passes the fraction took.
                        st = st.Remove(0, 1) & "  "
                        e = st.IndexOf("/")
                        p = Microsoft.VisualBasic.Left(st, e)
                        st = st.Remove(0, e + 1) & "                                       　  "
                        e = st.IndexOf("#")
                        q = Microsoft.VisualBasic.Left(st, e)
                        st = st.Remove(0, e) & "                                    　 "
                        a = a + 2
                        ' A numerator of 0 is drawn alone, and a denominator of 1 leaves only the
                        ' numerator, so neither case draws a bar.
                        If p = "0" Then
                            g3.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                            a = a + 15
                            b = b + 1
                        Else
                            If q = "1" Then
                                g3.DrawString(p, fnt, Brushes.Black, xx + a, yy)
                                a = a + p.Length * 15
                                b = b + p.ToString.Length
                            Else
                                ' For a shorter numerator, f shifts it right by 7 pixels per
                                ' missing character to centre it. For 1/12, f is 7, the 1 sits at
                                ' xx+a+12, the 12 starts at xx+a+5, the bar runs to xx+a+44, and a
                                ' grows by 43 beyond the 2 added above.
                                If p.ToString.Length < q.ToString.Length Then
                                    
                                    f = (q.ToString.Length - p.ToString.Length) * 7
                                    i = xx + a + 5
                                    j = 0 : k = 0 : l = 0
                                    n = 0
                                    m = 0
                                    ' In the numerator pass, i is the running x and text sits 12
                                    ' above the baseline. A √ sets j to 6, n to 2 and k to where
                                    ' its overline starts. Later + or - signs set m, so the
                                    ' overline stops at the last sign instead of at the
                                    ' numerator's end.
                                    For i2 As Integer = 0 To p.Length - 1
                                        If p.Substring(i2, 1) = "√" Then
                                            g3.DrawString("√", fnt, Brushes.Black, i + f, yy - 12)
                                            k = i + f + 15 + 5
                                            i = i + 15 + 2
                                            j = 6
                                            n = 2
                                        ElseIf p.Substring(i2, 1) = "Æ" Then
                                            g3.DrawString("+", fnt, Brushes.Black, i + f, yy - 14)
                                            g3.DrawString("-", fnt, Brushes.Black, i + f, yy - 4)
                                            i = i + 14
                                        ElseIf p.Substring(i2, 1) = "^" Then
                                            g3.DrawString("2", fntt, Brushes.Black, i + f + 4, yy - 12 + 2)
                                            i = i + 10
                                        ElseIf p.Substring(i2, 1) >= "a" And p.Substring(i2, 1) <= "z" Then
                                            g3.DrawString(p.Substring(i2, 1), fntcc, Brushes.Black, i + f, yy - 12 - 5 + 2)
                                            i = i + 14
                                        Else
                                            g3.DrawString(p.Substring(i2, 1), fnt, Brushes.Black, i + f, yy - 12)
                                            i = i + 14
                                        End If
                                        If j = 6 Then
                                            If p.Substring(i2, 1) = "+" Or p.Substring(i2, 1) = "-" Then
                                                m = i + f + 5 - 14
                                            End If
                                        End If
                                    Next 
                                    ' The overline at yy-11 is drawn only when the numerator held
                                    ' a √. It runs to m when a sign followed the root, otherwise
                                    ' to l, 5 pixels past the last character.
                                    If j = 6 Then
                                        l = i + f + 5
                                        If l > m And m > 0 Then
                                            g3.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                                        Else
                                            g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                                        End If
                                    End If
                                    ' In the denominator pass, characters are spaced 15 apart, 11
                                    ' below the baseline. ß and á draw a √ and an overline of 10
                                    ' or 25 pixels starting one slot on. They also set kanji,
                                    ' which stays set for the rest of the call, so later plain
                                    ' denominator characters drop 4 pixels.
                                    For j2 As Integer = 0 To q.Length - 1
                                        If q.Substring(j2, 1) >= "a" And q.Substring(j2, 1) <= "z" Then
                                            g3.DrawString(q.Substring(j2, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * j2, 23 + yy - 12 - 5 + 2)
                                        ElseIf q.Substring(j2, 1) = "^" Then
                                            g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * j2, 23 + yy - 12 + 2)
                                        ElseIf q.Substring(j2, 1) = "ß" Then
                                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * j2, 23 + yy - 8)
                                            kanji = True
                                            g3.DrawLine(pen1b, xx + a + 15 + 15 * (j2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (j2 + 1) + 10, 25 + yy - 9)
                                        ElseIf q.Substring(j2, 1) = "á" Then
                                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * j2, 23 + yy - 8)
                                            kanji = True
                                            g3.DrawLine(pen1b, xx + a + 15 + 15 * (j2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (j2 + 1) + 25, 25 + yy - 9)
                                        Else
                                            If Not kanji Then
                                                g3.DrawString(q.Substring(j2, 1), fnt, Brushes.Black, xx + a + 5 + 15 * j2, 23 + yy - 12)
                                            Else
                                                g3.DrawString(q.Substring(j2, 1), fnt, Brushes.Black, xx + a + 5 + 15 * j2, 23 + yy - 8)
                                            End If
                                        End If
                                    Next 
                                    ' The bar length follows the denominator at 13 pixels per
                                    ' character. The bar is drawn 13 below the baseline, between
                                    ' the two rows.
                                    h = q.ToString.Length * 13 + 5
                                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 13, 25 + yy - 12)
                                    a = a + h + 7 + 5 '分子　分母　5
                                    b = b + q.ToString.Length + 1
                                Else
                                    
                                    ' When the numerator is at least as long, f shifts the
                                    ' denominator right instead, by 7 per extra numerator
                                    ' character, and n adds 2 more when the numerator holds a √.
                                    ' For 12/5, f is 7, the 5 sits at xx+a+12, h is 33, the bar
                                    ' runs to xx+a+40, and a grows by 40.
                                    f = (p.ToString.Length - q.ToString.Length) * 7
                                    i = xx + a + 5
                                    j = 0 : k = 0 : l = 0
                                    n = 0
                                    m = 0
                                    For i2 As Integer = 0 To p.Length - 1
                                        If p.Substring(i2, 1) = "√" Then
                                            g3.DrawString("√", fnt, Brushes.Black, i, yy - 12)
                                            k = i + 15 + 5
                                            i = i + 15 + 2
                                            j = 6
                                            n = 2
                                        ElseIf p.Substring(i2, 1) = "Æ" Then
                                            g3.DrawString("+", fnt, Brushes.Black, i, yy - 14)
                                            g3.DrawString("-", fnt, Brushes.Black, i, yy - 4)
                                            i = i + 14
                                        ElseIf p.Substring(i2, 1) = "^" Then
                                            g3.DrawString("2", fntt, Brushes.Black, i + 4, yy - 12)
                                            i = i + 10
                                        ElseIf p.Substring(i2, 1) >= "a" And p.Substring(i2, 1) <= "z" Then
                                            g3.DrawString(p.Substring(i2, 1), fntcc, Brushes.Black, i, yy - 12 - 5 + 2)
                                            i = i + 14
                                        Else
                                            g3.DrawString(p.Substring(i2, 1), fnt, Brushes.Black, i, yy - 12)
                                            i = i + 14
                                        End If
                                        If j = 6 Then
                                            If p.Substring(i2, 1) = "+" Or p.Substring(i2, 1) = "-" Then
                                                m = i + 5 - 14
                                            End If
                                        End If
                                    Next 
                                    If j = 6 Then
                                        l = i + 5
                                        If l > m And m > 0 Then
                                            g3.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                                        Else
                                            g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                                        End If
                                    End If
                                    
                                    For j2 As Integer = 0 To q.Length - 1
                                        If q.Substring(j2, 1) >= "a" And q.Substring(j2, 1) <= "z" Then
                                            g3.DrawString(q.Substring(j2, 1), fntcc, Brushes.Black, xx + a + 5 + f + n + 15 * j2, 23 + yy - 12 - 5 + 2)
                                        ElseIf q.Substring(j2, 1) = "^" Then
                                            g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + f + n + 15 * j2, 23 + yy - 12 + 2)
                                        ElseIf q.Substring(j2, 1) = "ß" Then
                                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + f + n + 15 * j2, 23 + yy - 8)
                                            kanji = True
                                            g3.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (j2 + 1), 25 + yy - 9, xx + a + 15 + f + n + 15 * (j2 + 1) + 10, 25 + yy - 9)
                                        ElseIf q.Substring(j2, 1) = "á" Then
                                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + f + n + 15 * j2, 23 + yy - 8)
                                            kanji = True
                                            g3.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (j2 + 1), 25 + yy - 9, xx + a + 15 + f + n + 15 * (j2 + 1) + 25, 25 + yy - 9)
                                        Else
                                            If Not kanji Then
                                                g3.DrawString(q.Substring(j2, 1), fnt, Brushes.Black, xx + a + 5 + f + n + 15 * j2, 23 + yy - 12)
                                            Else
                                                g3.DrawString(q.Substring(j2, 1), fnt, Brushes.Black, xx + a + 5 + f + n + 15 * j2, 23 + yy - 8)
                                            End If
                                        End If
                                    Next 
                                    h = p.ToString.Length * 14 + 5
                                    ' j is 6 when the numerator has a √, and it lengthens both the
                                    ' bar and the advance.
                                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 7 + j, 25 + yy - 12)
                                    a = a + h + 7 + 5 + j - 5 '分子　分母　仮分数のとき5
                                    b = b + p.ToString.Length + 1
                                End If
                            End If
                        End If
                        'ここまで分数編
                    Else
                        
                        ' Any other character is drawn in fnt on the baseline. When its Length
                        ' equals its LenB, it counts as narrow: 14 pixels and 1 unit of b.
                        ' Otherwise it takes 28 pixels, or 12 for °, and 2 units.
                        g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                        
                        If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                            a = a + 14
                            b = b + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                a = a + 12
                            Else
                                a = a + 28
                            End If
                            b = b + 2
                        End If
                        
                    End If
                End If
            End If
            ' The wrap test runs after every pass, markers included; with su = 10, a line breaks
            ' once b reaches 20 or a passes 270. A comma or full stop that would start the next
            ' line is drawn at the end of this one instead. Appending a space and removing the
            ' current character leaves it at the front, where the Remove below deletes it, so st
            ' keeps its length.
            If b >= su * 2 Or a > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                
                ' a and b restart from 0, so the next line begins at xx, 40 pixels lower.
                yy = yy + c
                a = 0
            End If
            
            ' Drops the character, or closing mark, handled in this pass.
            st = st.Remove(0, 1)
        Next 
        
		
		' Only the scratch bitmap and its Graphics are disposed here; g3 is left as it is.
		g4.Dispose()
		bm.Dispose()
	End Sub
	
	''' <summary>
	''' Returns the least common multiple as the reduced aa times the reduced bb times cc, where cc
	''' is the largest common divisor found. For 12 and 18, cc is 6, the reduced values are 2 and 3,
	''' and the result is 36. The sign follows the product of the signs, so -4 and 6 give -12.
	''' </summary>
	Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
		Dim cc As Integer
		Dim i As Integer
        ' Divisors up to the smaller magnitude, or up to 400 if that is larger, are tried. i = 1
        ' always divides, so cc is never 0. With a 0 argument every i divides it, so cc comes from
        ' the other number and the result is 0.
        For i = 1 To Math.Max(400, Math.Min(Math.Abs(aa), Math.Abs(bb))) Step 1
            If aa Mod i = 0 And bb Mod i = 0 Then
                cc = i
            End If
        Next 
		' With Option Strict Off, / yields a Double that is converted back to Integer. The
		' division is exact because cc divides both numbers.
		aa = aa / cc
		bb = bb / cc
		
		Smallbai = aa * bb * cc
	End Function
	
End Class
