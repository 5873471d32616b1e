Option Strict Off
Option Explicit On
Partial Public Class Form21
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' xx and yy are the origin in g3. A line is full once b, which counts narrow characters as 1
	''' and wide ones as 2, reaches su*2, or once a passes 27*su pixels.
	''' </summary>
	Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
		
		Dim i As Integer
		Dim bai As Integer
		Dim yLen As Integer
		Dim sp As Integer
		Dim a As Integer
		Dim b As Integer
		Dim c As Integer
		Dim d As Integer
		Dim iLen As Integer
		Dim iSp As Integer
		Dim sk As Integer
		Dim x1 As Integer
		Dim x2 As Integer
		Dim y1 As Integer
		Dim y2 As Integer
		Dim n1 As Integer
		Dim m2 As Integer
		
		Dim pst As String
		Dim ast As String
		Dim bst As String
		Dim dst As String
		
		Dim dnt As String
		Dim shv As Boolean
		
		Dim s As Integer
		Dim s2 As Integer
		Dim s3 As Integer
		
		' Scratch image for bracket glyphs. It is drawn into g3 at 50x200, so each bracket comes
		' out twice as tall as it was rendered.
		Dim bmp As New Bitmap(50, 100)
		Dim g1 As Graphics = g1.FromImage(bmp)
		
		yLen = 40
		' Baseline sits 12 px below yy, so raised numerators and superscripts drawn at yy-12 still
		' start at the caller's yy.
		yy = 12 + yy
		a = 0
		b = 0
		
		' The bound is read once from st's starting length. Each pass handles Left(st, 1) and
		' removes it at the label below, so any branch that eats more than one character must pad
		' st.
		For i = 1 To st.Length
			
			' Þ and Ý draw nothing and go straight to the wrap check. shv only changes fraction
			' denominators, which it lowers by 4 px.
			If Strings.Left(st, 1) = "Þ" Then
				shv = True
				GoTo suzuki
			End If
			
			If Strings.Left(st, 1) = "Ý" Then
				shv = False
				GoTo suzuki
			End If
			
			' Lowercase letters use fntcc 2 px above the baseline. m and w get 22 px and other
			' letters 15.
			If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
				g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
				
				If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
					a = a + 22
				Else
					a = a + 15
				End If
				
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "$" Then 
				' Run cutting, traced for "$ab$c": it becomes "ab$c   ", then pst is "ab" and st
				' becomes "$c" plus seven spaces. The closing "$" is removed at the end of the
				' pass, and the next pass sees "c".
				st = st.Remove(0, 1) + "   "
				iLen = st.IndexOf("$")
				pst = Strings.Left(st, iLen)
				dst = ""
				For iSp = 1 To pst.Length + 2
					dst = dst + " "
				Next 
				st = st.Remove(0, iLen) + dst
				
				g3.DrawString(pst, fnti, Brushes.Black, xx + a + 3, yy)
				
				' Italic runs advance 32 px per character.
				a = a + pst.Length * 32
				b = b + pst.Length
				
			ElseIf Strings.Left(st, 1) = "Ò" Then  ' right 2
				' Ò and Ó raise small digits 12 px. ~ and ¡ draw the same small font on the
				' baseline.
				g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
				a = a + 12
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "Ó" Then ' right 3
				g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
				
				a = a + 12
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "~" Then '  right 3
				g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
				
				a = a + 12
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "¡" Then   ' right 4
				g3.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
				
				a = a + 12
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "Í" Then   ' (
				' Only the top 35 rows are cleared before the glyph is redrawn, shifted left to
				' sit near the image edge. The whole 100-px image is then stretched to 200.
				g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
				g1.DrawString("(", fnt, Brushes.Black, -7, 0)
				g3.DrawImage(bmp, xx + a + 5, yy - 12, 50, 200)
				a = a + 11
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "Ì" Then   ' )
				g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
				g1.DrawString(")", fnt, Brushes.Black, -4, 0)
				g3.DrawImage(bmp, xx + a + 3, yy - 12, 50, 200)
				' Net advance is 12 px.
				a = a + 14 - 5 + 3
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "Ú" Then 
				g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
				g1.DrawString("{", fnt, Brushes.Black, -7, 0)
				g3.DrawImage(bmp, xx + a + 5, yy - 12, 50, 200)
				a = a + 11
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "Ù" Then 
				g1.FillRectangle(Brushes.White, 0, 0, 50, 35)
				g1.DrawString("}", fnt, Brushes.Black, -4, 0)
				g3.DrawImage(bmp, xx + a + 3, yy - 12, 50, 200)
				a = a + 14 - 5 + 3
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "&" Then 
				
				' The & run is a square root whose radicand is laid out one character at a time
				' below.
				st = st.Remove(0, 1) + "   "
				iLen = st.IndexOf("&")
				pst = Strings.Left(st, iLen)
				dst = ""
				For iSp = 1 To pst.Length + 2
					dst = dst + " "
				Next 
				st = st.Remove(0, iLen) + dst
				
				g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
				
				a = a + 22
				
				' m2 marks where the radicand starts, so the overline at the end spans only the
				' radicand and not the √ glyph.
				m2 = a
				
				For sk = 1 To pst.Length
					
					If Strings.Left(pst, 1) >= "a" And Strings.Left(pst, i) < "{" Then
						g3.DrawString(Strings.Left(pst, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
						
						If Strings.Left(pst, 1) = "m" Or Strings.Left(pst, 1) = "w" Then
							a = a + 22
						Else
							a = a + 15
						End If
						
						b = b + 1
						
					ElseIf Strings.Left(pst, 1) = "^" Then 
						g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
						a = a + 12
						b = b + 1
					Else
						g3.DrawString(Strings.Left(pst, 1), fnt, Brushes.Black, xx + a, yy)
						' Characters from "(" to "9" (digits, operators and brackets) advance 14
						' px, and anything else 28.
						If Strings.Left(pst, 1) >= "(" And Strings.Left(pst, i) < ":" Then
							a = a + 14
							b = b + 1
						Else
							a = a + 28
							b = b + 1
						End If
					End If
					
					' pst is consumed from the front, so Left(pst, 1) is the current character on
					' each pass.
					pst = pst.Remove(0, 1)
				Next 
				
				' Overline 1 px below yy, from the radicand's start to the final offset.
				g3.DrawLine(pen1b, xx + m2, yy + 1, xx + a, yy + 1)
				
			ElseIf Strings.Left(st, 1) = "@" Then 
				st = st.Remove(0, 1) + "   "
				iLen = st.IndexOf("@")
				pst = Strings.Left(st, iLen)
				dst = ""
				For iSp = 1 To pst.Length + 2
					dst = dst + " "
				Next 
				st = st.Remove(0, iLen) + dst
				
				g3.DrawString(pst, fnt, Brushes.Black, xx + a + 3, yy)
				' Plain runs advance 16 px per character.
				a = a + pst.Length * 16
				b = b + pst.Length
			ElseIf Strings.Left(st, 1) = "¢" Then 
				st = st.Remove(0, 1) + "   "
				iLen = st.IndexOf("¢")
				pst = Strings.Left(st, iLen)
				dst = ""
				For iSp = 1 To pst.Length + 2
					dst = dst + " "
				Next 
				st = st.Remove(0, iLen) + dst
				
				g3.DrawString(pst, fnt, Brushes.Black, xx + a + 3, yy)
				If pst.Length = 2 Then
					' Angles 185° to 355° sweep through 270°, the top of a 10-px-tall ellipse,
					' giving an arc over the run. It is 24 px wide for two characters and 36
					' otherwise.
					g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
				Else
					g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
				End If
				a = a + pst.Length * 16
				b = b + pst.Length
				
			ElseIf Strings.Left(st, 1) = "Æ" Then 
				' Plus and minus are stacked 10 px apart.
				g3.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
				g3.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
				a = a + 17
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "^" Then 
				g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
				a = a + 12
				b = b + 1
								
			ElseIf Strings.Left(st, 1) = "Ò" Then  ' right 2
				g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
				a = a + 12
				b = b + 1
				
			ElseIf Strings.Left(st, 1) = "Ó" Then ' right 3
				g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
				
				a = a + 12
				b = b + 1
								
			ElseIf Strings.Left(st, 1) = "#" Then 
				st = st.Remove(0, 1) + "  "
				iLen = st.IndexOf("/")
				pst = Strings.Left(st, iLen)
				' For "#12/3#x", pst is "12", ast is "3", and st is left as "#x" plus padding. The
				' closing "#" goes at the end of the pass.
				st = st.Remove(0, iLen + 1) + "                                       " + ChrW(&H3000) + "  "
				iLen = st.IndexOf("#")
				ast = Strings.Left(st, iLen)
				st = st.Remove(0, iLen) + "                                    " + ChrW(&H3000) + " "
				a = a + 2
				' A zero numerator is drawn as one "0" whatever the denominator. A denominator of
				' "1" puts only the numerator inline at 15 px per character.
				If pst = "0" Then
					g3.DrawString("0", fnt, Brushes.Black, xx + a, yy)
					a = a + 15
					b = b + 1
				ElseIf ast = "1" Then 
					g3.DrawString(pst, fnt, Brushes.Black, xx + a, yy)
					a = a + pst.Length * 15
					b = b + pst.ToString.Length
				ElseIf pst.ToString.Length < ast.ToString.Length Then 
					
					' Shifts the shorter numerator right by about half a 14-px character per
					' missing character. For one character over three, s3 is 14.
					s3 = (ast.ToString.Length - pst.ToString.Length) * 7
					
					' x1 is the numerator pen and y1 the overline start. x2 is 6 once a root
					' appears and widens the bar, sp is 2 once a root appears, and n1 is where the
					' overline stops.
					x1 = xx + a + 5
					x2 = 0
					y1 = 0
					y2 = 0
					sp = 0
					n1 = 0
					
					For c = 0 To pst.Length - 1
						If pst.Substring(c, 1) = "√" Then
							g3.DrawString("√", fnt, Brushes.Black, x1 + s3, yy - 12)
							y1 = x1 + 15 + 5
							x1 = x1 + 15 + 2
							x2 = 6
							sp = 2
						ElseIf pst.Substring(c, 1) = "Æ" Then 
							
							g3.DrawString("+", fnt, Brushes.Black, x1 + s3, yy - 14)
							g3.DrawString("-", fnt, Brushes.Black, x1 + s3, yy - 4)
							x1 = x1 + 14
						ElseIf pst.Substring(c, 1) = "^" Then 
							g3.DrawString("2", fntt, Brushes.Black, x1 + s3 + 4, yy - 12 + 2)
							x1 = x1 + 10
							
						ElseIf pst.Substring(c, 1) >= "a" And pst.Substring(c, 1) <= "z" Then 
							g3.DrawString(pst.Substring(c, 1), fntcc, Brushes.Black, x1 + s3, yy - 12 - 5 + 2)
							x1 = x1 + 14
							
						Else
							g3.DrawString(pst.Substring(c, 1), fnt, Brushes.Black, x1 + s3, yy - 12)
							x1 = x1 + 14
						End If
						
						If x2 = 6 Then
							
							If pst.Substring(c, 1) = "+" Or pst.Substring(c, 1) = "-" Then
								' Tracing "√3+1" from X: √ sets y1 to X+20, "3" moves x1 to X+31,
								' and "+" moves it to X+45, making n1 X+36. The overline then
								' covers only the "3". n1 keeps the last + or -.
								n1 = x1 + 5 - 14
							End If
						End If
						
					Next 
					
					If x2 = 6 Then
						
						y2 = x1 + 5
						' The overline is drawn at yy-11. It runs to n1 when a sign followed the
						' root, otherwise to 5 px past the numerator.
						If y2 > n1 And n1 > 0 Then
							g3.DrawLine(pen1b, y1 + s3, yy - 11, n1 + s3, yy - 11)
						Else
							g3.DrawLine(pen1b, y1 + s3, yy - 11, y2 + s3, yy - 11)
						End If
					End If
					
					For d = 0 To ast.Length - 1
						If ast.Substring(d, 1) >= "a" And ast.Substring(d, 1) <= "z" Then
							' The denominator row sits about 23 px under the numerator, at 15 px
							' per character. The fraction bar is drawn at yy+13.
							g3.DrawString(ast.Substring(d, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * d, 23 + yy - 12 - 5 + 2)
						ElseIf ast.Substring(d, 1) = "^" Then 
							g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * d, 23 + yy - 12 + 2)
							
						ElseIf ast.Substring(d, 1) = "ß" Then 
							
							' ß and á draw a root with a 10- or 25-px overline. Setting shv lowers
							' the rest of the denominator by 4 px, and it stays set for later
							' fractions in this call.
							g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * d, 23 + yy - 8)
							shv = True
							
							g3.DrawLine(pen1b, xx + a + 15 + 15 * (d + 1), 25 + yy - 9, xx + a + 15 + 15 * (d + 1) + 10, 25 + yy - 9)
						ElseIf ast.Substring(d, 1) = "á" Then 
							
							g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * d, 23 + yy - 8)
							shv = True
							
							g3.DrawLine(pen1b, xx + a + 15 + 15 * (d + 1), 25 + yy - 9, xx + a + 15 + 15 * (d + 1) + 25, 25 + yy - 9)
							
						Else
							If shv = False Then
								g3.DrawString(ast.Substring(d, 1), fnt, Brushes.Black, xx + a + 5 + 15 * d, 23 + yy - 12)
							Else
								g3.DrawString(ast.Substring(d, 1), fnt, Brushes.Black, xx + a + 5 + 15 * d, 23 + yy - 8)
							End If
						End If
					Next 
					
					' Bar width follows the denominator. For ast "12", iLen is 31 and the bar runs
					' from a+5 to a+44 (plus x2), with a advancing by 43+x2.
					iLen = ast.ToString.Length * 13 + 5
					g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + iLen + 13 + x2, 25 + yy - 12)
					
					a = a + iLen + 7 + 5 + x2
					b = b + ast.ToString.Length + 1
					
				Else
					' Here the numerator is at least as long, so s3 shifts the denominator
					' instead. sp nudges it 2 px further when the numerator has a root.
					s3 = (pst.ToString.Length - ast.ToString.Length) * 7
					
					x1 = xx + a + 5
					x2 = 0
					y1 = 0
					y2 = 0
					sp = 0
					n1 = 0
					
					For c = 0 To pst.Length - 1
						If pst.Substring(c, 1) = "√" Then
							g3.DrawString("√", fnt, Brushes.Black, x1, yy - 12)
							y1 = x1 + 15 + 5
							x1 = x1 + 15 + 2
							x2 = 6
							sp = 2
						ElseIf pst.Substring(c, 1) = "Æ" Then 
							
							g3.DrawString("+", fnt, Brushes.Black, x1, yy - 14)
							g3.DrawString("-", fnt, Brushes.Black, x1, yy - 4)
							x1 = x1 + 14
						ElseIf pst.Substring(c, 1) = "^" Then 
							g3.DrawString("2", fntt, Brushes.Black, x1 + 4, yy - 12)
							x1 = x1 + 10
							
						ElseIf pst.Substring(c, 1) >= "a" And pst.Substring(c, 1) <= "z" Then 
							g3.DrawString(pst.Substring(c, 1), fntcc, Brushes.Black, x1, yy - 12 - 5 + 2)
							x1 = x1 + 14
							
						Else
							g3.DrawString(pst.Substring(c, 1), fnt, Brushes.Black, x1, yy - 12)
							x1 = x1 + 14
						End If
						
						If x2 = 6 Then
							
							If pst.Substring(c, 1) = "+" Or pst.Substring(c, 1) = "-" Then
								n1 = x1 + 5 - 14
							End If
						End If
					Next 
					
					If x2 = 6 Then
						
						y2 = x1 + 5
						If y2 > n1 And n1 > 0 Then
							g3.DrawLine(pen1b, y1, yy - 11, n1, yy - 11)
						Else
							g3.DrawLine(pen1b, y1, yy - 11, y2, yy - 11)
						End If
					End If
					
					
					For d = 0 To ast.Length - 1
						If ast.Substring(d, 1) >= "a" And ast.Substring(d, 1) <= "z" Then
							g3.DrawString(ast.Substring(d, 1), fntcc, Brushes.Black, xx + a + 5 + s3 + sp + 15 * d, 23 + yy - 12 - 5 + 2)
						ElseIf ast.Substring(d, 1) = "^" Then 
							g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + s3 + sp + 15 * d, 23 + yy - 12 + 2)
							
						ElseIf ast.Substring(d, 1) = "ß" Then 
							
							g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + s3 + sp + 15 * d, 23 + yy - 8)
							shv = True
							
							g3.DrawLine(pen1b, xx + a + 15 + s3 + sp + 15 * (d + 1), 25 + yy - 9, xx + a + 15 + s3 + sp + 15 * (d + 1) + 10, 25 + yy - 9)
						ElseIf ast.Substring(d, 1) = "á" Then 
							
							g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + s3 + sp + 15 * d, 23 + yy - 8)
							shv = True
							
							g3.DrawLine(pen1b, xx + a + 15 + s3 + sp + 15 * (d + 1), 25 + yy - 9, xx + a + 15 + s3 + sp + 15 * (d + 1) + 25, 25 + yy - 9)
							
						Else
							If shv = False Then
								g3.DrawString(ast.Substring(d, 1), fnt, Brushes.Black, xx + a + 5 + s3 + sp + 15 * d, 23 + yy - 12)
							Else
								g3.DrawString(ast.Substring(d, 1), fnt, Brushes.Black, xx + a + 5 + s3 + sp + 15 * d, 23 + yy - 8)
							End If
						End If
					Next 
					
					' For pst "12", iLen is 33 and the bar runs from a+5 to a+40+x2, with a
					' advancing by 40+x2.
					iLen = pst.ToString.Length * 14 + 5
					g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + iLen + 7 + x2, 25 + yy - 12)
					
					a = a + iLen + 7 + 5 + x2 - 5
					b = b + pst.ToString.Length + 1
				End If
				
			Else
				
				' Any other character is drawn in fnt at the baseline.
				g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
				
				' A character whose LenB equals its length counts as narrow: 14 px and width 1.
				' Others count 2, and ° advances only 12 px.
				If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
					
					a = a + 14
					b = b + 1
					
				Else
					
					If Strings.Left(st, 1) = "°" Then
						a = a + 12
					Else
						a = a + 28
					End If
					
					b = b + 2
				End If
				
			End If
			
suzuki: 
			' Line full: start a new line yLen lower at offset 0.
			If b >= su * 2 Or a > 27 * su Then
				
				' A following comma or full stop is drawn at the end of the full line rather than
				' starting the next one. It is removed from st, and a space is appended to keep
				' the length.
				If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
					g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
					st = st + " "
					st = st.Remove(0, 1)
				End If
				d = a
				b = 0
				yy = yy + yLen
				a = 0
				
			End If
			
			' Drops the character just handled, or a run's closing delimiter.
			st = st.Remove(0, 1)
		Next
		g1.Dispose()
		bmp.Dispose()
	End Sub
	
	Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
		
		Dim i, a, b As Integer
		
		' Divisors from 1 up to the smaller magnitude, and at least up to 400, are tried. Because 1
		' always divides, a is never zero.
		For i = 1 To Math.Max(400, Math.Min(Math.Abs(aa), Math.Abs(bb)))
			
			' i rises, so a ends as the largest common divisor. When both inputs are zero every i
			' divides, and a is 400.
			If aa Mod i = 0 And bb Mod i = 0 Then
				a = i
			End If
			
		Next 
		' For 4 and 6, a is 2, giving 2 * 3 * 2 = 12.
		aa = aa / a
		bb = bb / a
		b = aa * bb * a
		Smallbai = b
	End Function
End Class
