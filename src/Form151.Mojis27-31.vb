' Generates five kinds of square-root arithmetic drill problems for the form, one in each of
' Mojis27 to Mojis31. Each routine sets mkind0 and calls syoki. It then fills the shared form
' fields: miti(1), the instruction monst(0), the question string monst0, the answer mkota0 and the
' worked steps stkota0 to stkota2. Numbers come from the shared rnd generator, and GoTo retries or
' Do loops reject unwanted draws. A number between & signs is treated as a radicand by the
' coefficient arithmetic, and the other marker characters pass through unchanged.
Option Strict Off
Option Explicit On
Partial Public Class Form151
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Builds n4·√(n1·n2) plus or minus a ¶-marked n1/n2 term, and expects a single combined root
	''' over n2.
	''' </summary>
	Sub Mojis27()

		' mkind0 is set before syoki runs, and every field below is written after syoki, so this
		' order must stay.
		mkind0 = CStr(1)
		syoki()

		'ここに問題を作る作業をする

		miti(1) = 2


		monst(0) = "次の計算をしなさい。"

		Dim n1, n2, n4, n6, n7, n8, n9 As Integer

		Dim w1, w6, w111, w13, w18 As String

		w1 = ""
		w6 = ""
		w111 = ""
		w13 = ""
		w18 = ""


		Dim t1, t3 As Integer

		Dim t5 As Integer

		' Picks one of 12 ordered pairs of distinct primes from 2, 3, 5 and 7, so n1·n2 is
		' square-free and n2 is prime.
		t5 = rnd.Next(0, 12)

		Select Case t5
			Case 0
				n1 = 2
				n2 = 3
			Case 1
				n1 = 2
				n2 = 5
			Case 2
				n1 = 2
				n2 = 7
			Case 3
				n1 = 3
				n2 = 5
			Case 4
				n1 = 3
				n2 = 7
			Case 5
				n1 = 5
				n2 = 7
			Case 6
				n1 = 3
				n2 = 2
			Case 7
				n1 = 5
				n2 = 2
			Case 8
				n1 = 7
				n2 = 2
			Case 9
				n1 = 5
				n2 = 3
			Case 10
				n1 = 7
				n2 = 3
			Case 11
				n1 = 7
				n2 = 5
		End Select

		' n4 is a nonzero coefficient from -10 to 10, because the upper bound of Next is
		' exclusive.
		n4 = rnd.Next(1, 11)
		t1 = rnd.Next(0, 2)
		If t1 < 1 Then
			n4 = -1 * n4
		End If

		' A coefficient of ±1 is written as a bare sign, so n4 = -1 with the primes 2 and 3 gives
		' "-&6&". n4 is never 0, so there is no zero case.
		Select Case n4
			Case Is < -1
				w1 = n4.ToString & "&" & (n2 * n1).ToString & "&"
			Case -1
				w1 = "-" & "&" & (n2 * n1).ToString & "&"
			Case 1
				w1 = "&" & (n2 * n1).ToString & "&"
			Case Is > 1
				w1 = n4.ToString & "&" & (n2 * n1).ToString & "&"

		End Select

		w111 = "¶#" & n1.ToString & "/" & n2.ToString & "#"
		' w18 is the same second term rewritten as √(n1·n2)/n2, and it is used only in the worked
		' step.
		w18 = "#√" & (n1 * n2).ToString & "/" & n2.ToString & "#"

		t3 = rnd.Next(0, 2)
		If t3 < 1 Then
			n6 = -1
			w111 = "-" & w111
			w18 = "-" & w18
		Else
			n6 = 1
			w111 = "+" & w111
			w18 = "+" & w18
		End If

		w6 = w1 & w111
		' The sum n4·√(n1n2) + n6·√(n1n2)/n2 has the coefficient (n4·n2 + n6)/n2, with n9 as
		' numerator and n7 as denominator. For example, n1=2, n2=3, n4=2 and n6=+1 give 7/3, shown
		' as "#7√6/3#".
		n9 = n4 * n2 + n6
		n7 = n2
		Dim ii As Integer

		n8 = 1
		ii = 1
		' Keeps the largest ii up to 10 that divides both parts. n7 is at most 7, so this range
		' covers every common divisor.
		Do

			If n9 Mod ii = 0 And n7 Mod ii = 0 Then
				n8 = ii
			End If
			ii = ii + 1
		Loop While ii <= 10

		' The / operator yields a Double, which converts back to Integer under Option Strict Off.
		' n8 divides both values exactly, so nothing is rounded.
		n9 = n9 / n8
		n7 = n7 / n8

		' A denominator of 1 uses the plain coefficient form. Otherwise the #…/…# fraction form is
		' used, with the sign written outside it.
		If n7 = 1 Then

			Select Case n9
				Case Is < -1
					w13 = n9.ToString & "&" & (n1 * n2).ToString & "&"
				Case -1
					w13 = "-" & "&" & (n1 * n2).ToString & "&"
				Case 0
					w13 = "0"
				Case 1
					w13 = "&" & (n1 * n2).ToString & "&"
				Case Is > 1
					w13 = n9.ToString & "&" & (n1 * n2).ToString & "&"

			End Select

		Else

			Select Case n9
				Case Is < -1
					w13 = "-#" & (Math.Abs(n9)).ToString & "√" & (n1 * n2).ToString & "/" & n7.ToString & "#"
				Case -1
					w13 = "-#√" & (n1 * n2).ToString & "/" & n7.ToString & "#"
				Case 0
					w13 = "0"
				Case 1
					w13 = "#√" & (n1 * n2).ToString & "/" & n7.ToString & "#"
				Case Is > 1
					w13 = "#" & (Math.Abs(n9)).ToString & "√" & (n1 * n2).ToString & "/" & n7.ToString & "#"
			End Select

		End If
		monst0 = w6
		mkota0 = w13
		'斜線の答えW13

		stkota0 = w1 & w18
		stkota1 = w13
		stkota2 = ""
		' A step identical to the question adds nothing, so the answer moves into the first step
		' and the later steps are cleared.
		If stkota0 = w6 Then
			stkota0 = w13
			stkota1 = ""
			stkota2 = ""
		End If

	End Sub

	''' <summary>
	''' Builds a sum of two roots with distinct square-free radicands plus a fraction term over √n1,
	''' and expects the simplified sum.
	''' </summary>
	Sub Mojis28()
		mkind0 = CStr(1)
		syoki()

		'ここに問題を作る作業をする

		miti(1) = 2


		monst(0) = "次の計算をしなさい。"

		Dim n1, n2, n3, n4, n5, n6 As Integer

		Dim w1, w2, w4, w8, w9, w10, w13, w14 As String

		w1 = ""
		w2 = ""
		w4 = ""
		w8 = ""
		w9 = ""
		w10 = ""
		w13 = ""
		w14 = ""


		Dim t0, t1, t2 As Integer

		n10:
		' Radicands come from 2, 3, 5, 6, 7, 10, 14 and 15, all square-free, so no simplified root
		' can shrink further. The draw repeats until n1 and n2 differ.
		t0 = rnd.Next(0, 8)
		Select Case t0
			Case 0
				n1 = 2
			Case 1
				n1 = 3
			Case 2
				n1 = 5
			Case 3
				n1 = 6
			Case 4
				n1 = 7
			Case 5
				n1 = 10
			Case 6
				n1 = 14
			Case 7
				n1 = 15
		End Select

		t1 = rnd.Next(0, 8)
		Select Case t1
			Case 0
				n2 = 2
			Case 1
				n2 = 3
			Case 2
				n2 = 5
			Case 3
				n2 = 6
			Case 4
				n2 = 7
			Case 5
				n2 = 10
			Case 6
				n2 = 14
			Case 7
				n2 = 15
		End Select

		'ルート√の中の数は同じになってはいけないから
		If n1 = n2 Then
			GoTo n10
		End If

		n10a:
		'くくりだす前の係数は決める
		n4 = rnd.Next(1, 11)
		t1 = rnd.Next(0, 2)
		If t1 < 1 Then
			n4 = -1 * n4
		End If
		' Redraws until the unsimplified radicand n4²·n1 is below 100. For example, n1 = 15 allows
		' |n4| up to 2 (60), because 3 would give 135.
		If n4 * n4 * n1 < 100 Then
		Else
			GoTo n10a
		End If

		n5a:
		'くくりだす前の係数は決める
		n5 = rnd.Next(1, 11)
		t1 = rnd.Next(0, 2)
		If t1 < 1 Then
			n5 = -1 * n5
		End If
		If n5 * n5 * n2 < 100 Then
		Else
			GoTo n5a
		End If

		' n3 is the coefficient the fraction term reduces to, since |n1·n3| over √n1 equals
		' |n3|·√n1, which is the value w14 shows.
		n3 = rnd.Next(1, 11)
		t2 = rnd.Next(0, 2)
		If t2 < 1 Then
			n3 = -1 * n3
		End If

		w1 = "&" & (n4 * n4 * n1).ToString & "&"
		w4 = "&" & (n5 * n5 * n2).ToString & "&"
		' The marker after / depends on whether n1 has one digit or two.
		If n1.ToString.Length = 1 Then
			w2 = "Þ#" & (Math.Abs(n1 * n3)).ToString & "/ß" & n1.ToString & "#Ý"
		Else
			w2 = "Þ#" & (Math.Abs(n1 * n3)).ToString & "/á" & n1.ToString & "#Ý"
		End If

		' w8 and w9 are the simplified forms of w1 and w4; for example, n4 = 3 and n1 = 2 turn
		' &18& into 3&2&. A coefficient of 1 is dropped.
		If Math.Abs(n4) = 1 Then
			w8 = "&" & (n1).ToString & "&"
		Else
			w8 = (Math.Abs(n4)).ToString & "&" & (n1).ToString & "&"
		End If

		If Math.Abs(n5) = 1 Then
			w9 = "&" & (n2).ToString & "&"
		Else
			w9 = Math.Abs(n5).ToString & "&" & (n2).ToString & "&"
		End If


		If Math.Abs(n3) = 1 Then
			w14 = "&" & (n1).ToString & "&"
		Else
			w14 = Math.Abs(n3).ToString & "&" & (n1).ToString & "&"
		End If

		If n3 < 0 Then
			w2 = "-" & w2
			w14 = "-" & w14
		Else
			w2 = "+" & w2
			w14 = "+" & w14
		End If

		Dim t4 As Integer
		'以下は同じ操作
		t4 = rnd.Next(0, 2)
		' t4 decides whether the n2 term or the n1 term leads the question. The leading term gets
		' no plus sign when positive, and later terms always carry a sign, so the always-signed
		' fraction term is never placed first.
		If t4 < 1 Then

			If n5 < 0 Then
				w4 = "-" & w4
				w9 = "-" & w9
			Else
				w4 = w4
				w9 = w9
			End If

			If n4 < 0 Then
				w1 = "-" & w1
				w8 = "-" & w8
			Else
				w1 = "+" & w1
				w8 = "+" & w8
			End If

			' stkota0 uses the same term order as the question, so each simplified piece lines up
			' with its original.
			Select Case rnd.Next(0, 2)
				Case 0
					w13 = w4 & w1 & w2
					stkota0 = w9 & w8 & w14
				Case 1
					w13 = w4 & w2 & w1

					stkota0 = w9 & w14 & w8

			End Select
		Else

			If n5 < 0 Then
				w4 = "-" & w4
				w9 = "-" & w9
			Else
				w4 = "+" & w4
				w9 = "+" & w9
			End If

			If n4 < 0 Then
				w1 = "-" & w1
				w8 = "-" & w8
			Else
				w1 = w1
				w8 = w8
			End If

			Select Case rnd.Next(0, 2)
				Case 0
					w13 = w1 & w4 & w2
					stkota0 = w8 & w9 & w14
				Case 1
					w13 = w1 & w2 & w4

					stkota0 = w8 & w14 & w9

			End Select
		End If


		' The answer lists the smaller radicand first, and n6 = n4 + n3 merges the two √n1 terms.
		' n5 is never 0, so the n2 term is always present.
		If n2 < n1 Then
			Select Case n5
				Case Is < -1
					w10 = n5.ToString & "&" & n2.ToString & "&"
				Case -1
					w10 = "-" & "&" & n2.ToString & "&"
				Case 1
					w10 = "&" & n2.ToString & "&"
				Case Is > 1
					w10 = n5.ToString & "&" & n2.ToString & "&"

			End Select


			n6 = n4 + n3

			Select Case n6
				Case Is < -1
					w10 = w10 & n6.ToString & "&" & n1.ToString & "&"
				Case -1
					w10 = w10 & "-" & "&" & n1.ToString & "&"
				' When the √n1 terms cancel, only the n2 term remains.
				Case 0
					w10 = w10
				Case 1
					w10 = w10 & "+" & "&" & n1.ToString & "&"
				Case Is > 1
					w10 = w10 & "+" & n6.ToString & "&" & n1.ToString & "&"

			End Select
		Else
			n6 = n4 + n3

			Select Case n6
				Case Is < -1
					w10 = n6.ToString & "&" & n1.ToString & "&"
				Case -1
					w10 = "-" & "&" & n1.ToString & "&"
				Case 0
					w10 = ""
				Case 1
					w10 = "&" & n1.ToString & "&"
				Case Is > 1
					w10 = n6.ToString & "&" & n1.ToString & "&"

			End Select

			Select Case n5
				Case Is < -1
					w10 = w10 & n5.ToString & "&" & n2.ToString & "&"
				Case -1
					w10 = w10 & "-" & "&" & n2.ToString & "&"
				Case 1
					w10 = w10 & "+" & "&" & n2.ToString & "&"
				Case Is > 1
					w10 = w10 & "+" & n5.ToString & "&" & n2.ToString & "&"

			End Select
			' If n6 is 0, the answer would start with the plus sign of the n2 term, so it is
			' removed; for example, "+3&5&" becomes "3&5&".
			If w10.StartsWith("+") Then w10 = w10.Substring(1)

		End If

		monst0 = w13
		mkota0 = w10

		stkota1 = w10

		If stkota0 = w13 Then
			stkota0 = w10
			stkota1 = ""
			stkota2 = ""
		End If

	End Sub

	''' <summary>
	''' Extends the Mojis28 pattern with a second fraction term over √n2 with coefficient n11. Both
	''' radicands can then collect two coefficients, and the answer can be 0.
	''' </summary>
	Sub Mojis29()
		mkind0 = CStr(1)
		syoki()

		'ここに問題を作る作業をする

		miti(1) = 2


		monst(0) = "次の計算をしなさい。"

		Dim n1, n2, n3, n4, n5, n6, n9, n11 As Integer

		Dim w1, w2, w4, w7, w8, w9, w10, w13, w14 As String
		Dim w19 As String

		w1 = ""
		w2 = ""
		w4 = ""
		w7 = ""
		w8 = ""
		w9 = ""
		w10 = ""
		w13 = ""
		w14 = ""
		w19 = ""


		Dim t0, t1, t2 As Integer


		n10:
		t0 = rnd.Next(0, 8)
		Select Case t0
			Case 0
				n1 = 2
			Case 1
				n1 = 3
			Case 2
				n1 = 5
			Case 3
				n1 = 6
			Case 4
				n1 = 7
			Case 5
				n1 = 10
			Case 6
				n1 = 14
			Case 7
				n1 = 15
		End Select

		t1 = rnd.Next(0, 8)
		Select Case t1
			Case 0
				n2 = 2
			Case 1
				n2 = 3
			Case 2
				n2 = 5
			Case 3
				n2 = 6
			Case 4
				n2 = 7
			Case 5
				n2 = 10
			Case 6
				n2 = 14
			Case 7
				n2 = 15
		End Select
		'ルート√の中の数は同じになってはいけないから
		If n1 = n2 Then
			GoTo n10
		End If

		n10a:
		'くくりだす前の係数は決める
		n4 = rnd.Next(1, 11)
		t1 = rnd.Next(0, 2)
		If t1 < 1 Then
			n4 = -1 * n4
		End If
		If n4 * n4 * n1 < 100 Then
		Else
			GoTo n10a
		End If

		n5a:
		'くくりだす前の係数は決める
		n5 = rnd.Next(1, 11)
		t1 = rnd.Next(0, 2)
		If t1 < 1 Then
			n5 = -1 * n5
		End If
		If n5 * n5 * n2 < 100 Then
		Else
			GoTo n5a
		End If

		n3 = rnd.Next(1, 11)
		t2 = rnd.Next(0, 2)
		If t2 < 1 Then
			n3 = -1 * n3
		End If

		' n11 does for n2 what n3 does for n1, and w7 and w19 are its fraction and simplified
		' forms.
		n11 = rnd.Next(1, 11)
		t2 = rnd.Next(0, 2)
		If t2 < 1 Then
			n11 = -1 * n11
		End If

		w1 = "&" & (n4 * n4 * n1).ToString & "&"
		w4 = "&" & (n5 * n5 * n2).ToString & "&"
		If n1.ToString.Length = 1 Then
			w2 = "Þ#" & (Math.Abs(n1 * n3)).ToString & "/ß" & n1.ToString & "#Ý"
		Else
			w2 = "Þ#" & (Math.Abs(n1 * n3)).ToString & "/á" & n1.ToString & "#Ý"
		End If

		If n2.ToString.Length = 1 Then
			w7 = "Þ#" & (Math.Abs(n2 * n11)).ToString & "/ß" & n2.ToString & "#Ý"
		Else
			w7 = "Þ#" & (Math.Abs(n2 * n11)).ToString & "/á" & n2.ToString & "#Ý"
		End If

		w1 = "&" & (n4 * n4 * n1).ToString & "&"
		w4 = "&" & (n5 * n5 * n2).ToString & "&"
		If n1.ToString.Length = 1 Then
			w2 = "Þ#" & (Math.Abs(n1 * n3)).ToString & "/ß" & n1.ToString & "#Ý"
		Else
			w2 = "Þ#" & (Math.Abs(n1 * n3)).ToString & "/á" & n1.ToString & "#Ý"
		End If

		If Math.Abs(n4) = 1 Then
			w8 = "&" & n1.ToString & "&"
		Else
			w8 = Math.Abs(n4).ToString & "&" & n1.ToString & "&"
		End If

		If Math.Abs(n5) = 1 Then
			w9 = "&" & n2.ToString & "&"
		Else
			w9 = Math.Abs(n5).ToString & "&" & n2.ToString & "&"
		End If

		If Math.Abs(n3) = 1 Then
			w14 = "&" & (n1).ToString & "&"
		Else
			w14 = Math.Abs(n3).ToString & "&" & (n1).ToString & "&"
		End If

		If Math.Abs(n11) = 1 Then
			w19 = "&" & (n2).ToString & "&"
		Else
			w19 = Math.Abs(n11).ToString & "&" & (n2).ToString & "&"
		End If

		If n11 < 0 Then
			w7 = "-" & w7
			w19 = "-" & w19
		Else
			w7 = "+" & w7
			w19 = "+" & w19
		End If

		If n3 < 0 Then
			w2 = "-" & w2
			w14 = "-" & w14
		Else
			w2 = "+" & w2
			w14 = "+" & w14
		End If

		Dim t4 As Integer
		'以下は同じ操作
		t4 = rnd.Next(0, 2)
		If t4 < 1 Then

			If n5 < 0 Then
				w4 = "-" & w4
				w9 = "-" & w9
			Else
				w4 = w4
				w9 = w9
			End If

			If n4 < 0 Then
				w1 = "-" & w1
				w8 = "-" & w8
			Else
				w1 = "+" & w1
				w8 = "+" & w8
			End If

			' The three trailing terms are placed in one of their six orders, and stkota0 mirrors
			' that order term for term.
			Select Case rnd.Next(0, 6)
				Case 0
					w13 = w4 & w1 & w2 & w7
					stkota0 = w9 & w8 & w14 & w19
				Case 1
					w13 = w4 & w1 & w7 & w2
					stkota0 = w9 & w8 & w19 & w14
				Case 2
					w13 = w4 & w7 & w1 & w2
					stkota0 = w9 & w19 & w8 & w14
				Case 3
					w13 = w4 & w7 & w2 & w1
					stkota0 = w9 & w19 & w14 & w8
				Case 4
					w13 = w4 & w2 & w1 & w7
					stkota0 = w9 & w14 & w8 & w19
				Case 5
					w13 = w4 & w2 & w7 & w1
					stkota0 = w9 & w14 & w19 & w8
			End Select
		Else

			If n5 < 0 Then
				w4 = "-" & w4
				w9 = "-" & w9
			Else
				w4 = "+" & w4
				w9 = "+" & w9
			End If

			If n4 < 0 Then
				w1 = "-" & w1
				w8 = "-" & w8
			Else
				w1 = w1
				w8 = w8
			End If

			Select Case rnd.Next(0, 6)
				Case 0
					w13 = w1 & w4 & w2 & w7
					stkota0 = w8 & w9 & w14 & w19
				Case 1
					w13 = w1 & w4 & w7 & w2
					stkota0 = w8 & w9 & w19 & w14
				Case 2
					w13 = w1 & w7 & w4 & w2
					stkota0 = w8 & w19 & w9 & w14
				Case 3
					w13 = w1 & w7 & w2 & w4
					stkota0 = w8 & w19 & w14 & w9
				Case 4
					w13 = w1 & w2 & w7 & w4
					stkota0 = w8 & w14 & w19 & w9
				Case 5
					w13 = w1 & w2 & w4 & w7
					stkota0 = w8 & w14 & w9 & w19
			End Select
		End If


		' The answer coefficients are n6 = n4 + n3 on √n1 and n9 = n5 + n11 on √n2, and either can
		' be 0. For example, n5 = 2 and n11 = -2 give n9 = 0, so only the n1 term is written; if
		' n6 is also 0, the answer is "0".
		If n2 < n1 Then
			n9 = n5 + n11
			Select Case n9
				Case Is < -1
					w10 = n9.ToString & "&" & n2.ToString & "&"
				Case -1
					w10 = "-" & "&" & n2.ToString & "&"
				Case 0
					w10 = ""
				Case 1
					w10 = "&" & n2.ToString & "&"
				Case Is > 1
					w10 = n9.ToString & "&" & n2.ToString & "&"

			End Select


			n6 = n4 + n3

			' With the n2 term gone, the n1 term is rewritten so it leads without a plus sign.
			If n9 = 0 Then
				Select Case n6
					Case Is < -1
						w10 = n6.ToString & "&" & n1.ToString & "&"
					Case -1
						w10 = "-" & "&" & n1.ToString & "&"
					Case 0
						w10 = "0"
					Case 1
						w10 = "&" & n1.ToString & "&"
					Case Is > 1
						w10 = n6.ToString & "&" & n1.ToString & "&"

				End Select
			Else
				Select Case n6
					Case Is < -1
						w10 = w10 & n6.ToString & "&" & n1.ToString & "&"
					Case -1
						w10 = w10 & "-" & "&" & n1.ToString & "&"
					Case 0
						w10 = w10
					Case 1
						w10 = w10 & "+" & "&" & n1.ToString & "&"
					Case Is > 1
						w10 = w10 & "+" & n6.ToString & "&" & n1.ToString & "&"

				End Select
			End If

		Else
			n6 = n4 + n3

			Select Case n6
				Case Is < -1
					w10 = n6.ToString & "&" & n1.ToString & "&"
				Case -1
					w10 = "-" & "&" & n1.ToString & "&"
				Case 0
					w10 = ""
				Case 1
					w10 = "&" & n1.ToString & "&"
				Case Is > 1
					w10 = n6.ToString & "&" & n1.ToString & "&"

			End Select

			n9 = n5 + n11

			' The same rule mirrored: when the √n1 coefficient vanishes, the n2 term is written as
			' the leading term.
			If n6 = 0 Then
				Select Case n9
					Case Is < -1
						w10 = n9.ToString & "&" & n2.ToString & "&"
					Case -1
						w10 = "-" & "&" & n2.ToString & "&"
					Case 0
						w10 = "0"
					Case 1
						w10 = "&" & n2.ToString & "&"
					Case Is > 1
						w10 = n9.ToString & "&" & n2.ToString & "&"

				End Select
			Else

				Select Case n9
					Case Is < -1
						w10 = w10 & n9.ToString & "&" & n2.ToString & "&"
					Case -1
						w10 = w10 & "-" & "&" & n2.ToString & "&"
					Case 0
						w10 = w10
					Case 1
						w10 = w10 & "+" & "&" & n2.ToString & "&"
					Case Is > 1
						w10 = w10 & "+" & n9.ToString & "&" & n2.ToString & "&"

				End Select
			End If

		End If

		monst0 = w13
		mkota0 = w10

		stkota1 = w10

		If stkota0 = w13 Then
			stkota0 = w10
			stkota1 = ""
			stkota2 = ""
		End If

	End Sub

	''' <summary>
	''' Builds a ¶-marked n4²·n1/n2 term, √(n5²·n1n2) and a fraction term over √(n1n2). All three
	''' reduce to multiples of √(n1n2), so the expected answer is one combined term.
	''' </summary>
	Sub Mojis30()
		mkind0 = CStr(1)
		syoki()

		'ここに問題を作る作業をする

		miti(1) = 2


		monst(0) = "次の計算をしなさい。"

		Dim n1, n2, n3, n4, n5, n6, n7, n9, n10 As Integer

		Dim w4, w5, w8, w9, w10, w11, w12, w13 As String

		w4 = ""
		w5 = ""
		w8 = ""
		w9 = ""
		w10 = ""
		w11 = ""
		w12 = ""
		w13 = ""


		Dim t2 As Integer

		' The range of n4 shrinks with n1 so that n4²·n1 stays below 100: up to 7 for n1 = 2 (98),
		' up to 5 for 3 (75), and up to 3 for 5 and 7 (45 and 63).
		Select Case rnd.Next(0, 12)
			Case 0
				n1 = 2
				n2 = 3
				n4 = rnd.Next(1, 8)
			Case 1
				n1 = 2
				n2 = 5
				n4 = rnd.Next(1, 8)
			Case 2
				n1 = 2
				n2 = 7
				n4 = rnd.Next(1, 8)
			Case 3
				n1 = 3
				n2 = 5
				n4 = rnd.Next(1, 6)
			Case 4
				n1 = 3
				n2 = 7
				n4 = rnd.Next(1, 6)
			Case 5
				n1 = 5
				n2 = 7
				n4 = rnd.Next(1, 4)
			Case 6
				n1 = 3
				n2 = 2
				n4 = rnd.Next(1, 6)
			Case 7
				n1 = 5
				n2 = 2
				n4 = rnd.Next(1, 4)
			Case 8
				n1 = 7
				n2 = 2
				n4 = rnd.Next(1, 4)
			Case 9
				n1 = 5
				n2 = 3
				n4 = rnd.Next(1, 4)
			Case 10
				n1 = 7
				n2 = 3
				n4 = rnd.Next(1, 4)
			Case 11
				n1 = 7
				n2 = 5
				n4 = rnd.Next(1, 4)
		End Select

		n7 = n1 * n2

		If rnd.Next(0, 2) < 1 Then
			n4 = -1 * n4
		Else
			n4 = n4
		End If

		'オリジナルをくくりだす位置をずらして作る

		n5a:
		n5 = rnd.Next(1, 11)
		t2 = rnd.Next(0, 2)
		If t2 < 1 Then
			n5 = -1 * n5
		End If
		' n5 is redrawn until n5²·n7 is below 100. Since n7 is at least 6, |n5| can be at most 4.
		If n5 * n5 * n7 < 100 Then
		Else
			GoTo n5a
		End If


		n3 = rnd.Next(1, 11)
		t2 = rnd.Next(0, 2)
		If t2 < 1 Then
			n3 = -1 * n3
		End If

		w4 = "&" & (n5 * n5 * n7).ToString & "&"
		If n7.ToString.Length = 1 Then
			w5 = "Þ#" & (Math.Abs(n7 * n3)).ToString & "/ß" & n7.ToString & "#Ý"
		Else
			w5 = "Þ#" & (Math.Abs(n7 * n3)).ToString & "/á" & n7.ToString & "#Ý"
		End If

		If Math.Abs(n3) = 1 Then
			w8 = "&" & (n7).ToString & "&"
		Else
			w8 = Math.Abs(n3).ToString & "&" & (n7).ToString & "&"
		End If


		If n3 < 0 Then
			w5 = "-" & w5
			w8 = "-" & w8
		Else
			w5 = "+" & w5
			w8 = "+" & w8
		End If

		' The ¶ term holds n4²·n1/n2, which equals n4²·n7/n2², so it reduces to (|n4|/n2)·√n7, as
		' w11 shows.
		w9 = "¶#" & (n4 * n4 * n1).ToString & "/" & n2.ToString & "#"

		If Math.Abs(n5) = 1 Then
			w10 = "&" & (n7).ToString & "&"
		Else
			w10 = Math.Abs(n5).ToString & "&" & (n7).ToString & "&"
		End If

		w11 = "#" & (Math.Abs(n4)) & "/" & n2.ToString & "#" & "&" & (n7).ToString & "&"


		Dim t4 As Integer
		'以下は同じ操作
		t4 = rnd.Next(0, 2)
		' The same leading-term sign rule as Mojis28 applies: the term placed first has no plus
		' sign when positive.
		If t4 < 1 Then

			If n4 < 0 Then
				w9 = "-" & w9
				w11 = "-" & w11
			Else
				w9 = w9
				w11 = w11
			End If

			If n5 < 0 Then
				w4 = "-" & w4
				w10 = "-" & w10
			Else
				w4 = "+" & w4
				w10 = "+" & w10
			End If

			Select Case rnd.Next(0, 2)
				Case 0
					w12 = w9 & w4 & w5
					stkota0 = w11 & w10 & w8
				Case 1
					w12 = w9 & w5 & w4

					stkota0 = w11 & w8 & w10

			End Select
		Else

			If n4 < 0 Then
				w9 = "-" & w9
				w11 = "-" & w11
			Else
				w9 = "+" & w9
				w11 = "+" & w11
			End If

			If n5 < 0 Then
				w4 = "-" & w4
				w10 = "-" & w10
			Else
				w4 = w4
				w10 = w10
			End If

			Select Case rnd.Next(0, 2)
				Case 0
					w12 = w4 & w9 & w5
					stkota0 = w10 & w11 & w8
				Case 1
					w12 = w4 & w5 & w9

					stkota0 = w10 & w8 & w11

			End Select
		End If


		' The total coefficient on √n7 is n4/n2 + n3 + n5, kept as the numerator n6 over n9 = n2.
		' For example, n1=2, n2=3, n4=3, n3=1 and n5=1 give 9/3, which reduces by 3 to 3 and is
		' shown as "3&6&".
		n6 = n4 + n3 * n2 + n5 * n2
		n9 = n2
		Dim ii As Integer

		n10 = 1
		ii = 1
		' Finds the largest common divisor up to 100, and n9 is a prime of at most 7. Mod also
		' returns 0 for negative multiples.
		Do

			If n6 Mod ii = 0 And n9 Mod ii = 0 Then
				n10 = ii
			End If
			ii = ii + 1
		Loop While ii <= 100

		n6 = n6 / n10
		n9 = n9 / n10

		' n6 can be 0 when n4 is a multiple of n2 that cancels n2·(n3 + n5), giving the answer
		' "0".
		If n9 = 1 Then

			Select Case n6
				Case Is < -1
					w13 = n6.ToString & "&" & n7.ToString & "&"
				Case -1
					w13 = "-" & "&" & n7.ToString & "&"
				Case 0
					w13 = "0"
				Case 1
					w13 = "&" & n7.ToString & "&"
				Case Is > 1
					w13 = n6.ToString & "&" & n7.ToString & "&"

			End Select

		Else

			Select Case n6
				Case Is < -1
					w13 = "-#" & (Math.Abs(n6)).ToString & "√" & n7.ToString & "/" & n9.ToString & "#"
				Case -1
					w13 = "-#√" & n7.ToString & "/" & n9.ToString & "#"
				Case 0
					w13 = "0"
				Case 1
					w13 = "#√" & n7.ToString & "/" & n9.ToString & "#"
				Case Is > 1
					w13 = "#" & (Math.Abs(n6)).ToString & "√" & n7.ToString & "/" & n9.ToString & "#"
			End Select

		End If
		monst0 = w12
		mkota0 = w13
		'斜線の答えW13

		stkota1 = w13

		If stkota0 = w12 Then
			stkota0 = w13
			stkota1 = ""
			stkota2 = ""
		End If

	End Sub

	''' <summary>
	''' Builds a·(√b ± √c) or (√b ± √c)×√a and expects the expanded, simplified sum. The distributed
	''' form is shown as the worked step.
	''' </summary>
	Sub Mojis31()
		mkind0 = CStr(1)
		syoki()

		'ここに問題を作る作業をする

		miti(1) = 2


		monst(0) = "次の計算をしなさい。"

		Dim n1, n3 As Integer

		Dim w1, w2, w3, w4, w5, w6, w7, w9 As String

		w1 = ""
		w2 = ""
		w3 = ""
		w4 = ""
		w5 = ""
		w6 = ""
		w7 = ""
		w9 = ""


		Dim a, b, c, h1, h2 As Integer
		Dim inb, inc, hh As Integer

		' The allowed values are 2, 3, 5, 6, 7, 8, 10, 12, 14, 15, 18 and 20, and b and c are
		' redrawn together until they differ.
		Do
			a = rnd.Next(2, 21)
		Loop Until (a <> 4 And a <> 9 And a <> 11 And a <> 13 And a <> 16 And a <> 17 And a <> 19)
		Do

			Do
				b = rnd.Next(2, 21)
			Loop Until (b <> 4 And b <> 9 And b <> 11 And b <> 13 And b <> 16 And b <> 17 And b <> 19)
			Do
				c = rnd.Next(2, 21)
			Loop Until (c <> 4 And c <> 9 And c <> 11 And c <> 13 And c <> 16 And c <> 17 And c <> 19)
		Loop While (b = c)

		w1 = "&" & (a).ToString & "&"
		w2 = "&" & (b).ToString & "&"
		w3 = "&" & (c).ToString & "&"
		' n3 is the sign of the √c term as a number, and w9 is the same sign as text.
		n1 = rnd.Next(0, 2)
		If n1 < 1 Then
			n3 = -1
			w9 = "-"
		Else
			n3 = 1
			w9 = "+"
		End If

		n1 = rnd.Next(0, 2)
		If n1 < 1 Then
			w6 = w1 & "(" & w2 & w9 & w3 & ")"
			stkota0 = w1 & w2 & w9 & w1 & w3

		Else
			w6 = "(" & w2 & w9 & w3 & ")×" & w1
			stkota0 = w2 & w1 & w9 & w3 & w1

		End If

		'aとbの場合
		h1 = a * b
		' The product a·b is simplified by pulling out hh, the largest i up to 20 whose square
		' divides it. a·b is at most 400, so 20 is enough. For example, a = 6 and b = 10 give 60,
		' hh = 2 and 2&15&, while a = 2 and b = 8 give 16 and the integer 4.
		hh = 1
		Dim i As Integer
		For i = 1 To 20
			If h1 Mod (i * i) = 0 Then
				hh = i
			End If
		Next i
		' The / operator gives a Double, which converts back exactly because hh² divides h1.
		h1 = h1 / hh / hh
		inb = hh

		If h1 = 1 Then
			w4 = inb.ToString
		Else
			If inb = 1 Then
				w4 = "&" & h1.ToString & "&"
			Else
				w4 = inb.ToString & "&" & h1.ToString & "&"

			End If
		End If

		'aとcの場合
		h2 = a * c

		hh = 1
		For i = 1 To 20
			If h2 Mod (i * i) = 0 Then
				hh = i
			End If
		Next i
		h2 = h2 / hh / hh
		inc = hh

		' The √c term takes the sign w9 in front, so it always begins with + or -.
		If h2 = 1 Then
			w5 = w9 & inc.ToString
		Else
			If inc = 1 Then
				w5 = w9 & "&" & h2.ToString & "&"
			Else
				w5 = w9 & inc.ToString & "&" & h2.ToString & "&"
			End If
		End If

		w7 = w4 & w5

		' Equal radicands merge into one term with coefficient inb + n3·inc. That coefficient
		' cannot be 0, because that would need a·b = a·c, and b differs from c.
		If h1 = h2 Then
			w7 = (inb + inc * n3).ToString & "&" & h1.ToString & "&"
			If inb + inc * n3 = 1 Then w7 = "&" & h1.ToString & "&"
			If inb + inc * n3 = -1 Then w7 = "-" & "&" & h1.ToString & "&"
		End If

		' When both products are perfect squares, the answer is just the integer sum.
		If h1 = 1 And h2 = 1 Then
			w7 = (inb + inc * n3).ToString
		End If


		monst0 = w6
		mkota0 = w7

		stkota1 = w7

		If stkota0 = w6 Then
			stkota0 = w7
			stkota1 = ""
			stkota2 = ""
		End If

	End Sub

End Class
