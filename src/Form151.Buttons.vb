' Builds a sheet of six problems in one of two ways: from six typed problem numbers, or by drawing
' one number at random from each of six lists such as "3,5^7,10". It can also save the six lists
' to one Shift-JIS text file and load them back. Both build paths pass each number to SikiAtai and
' copy its results (monst0, stkota0 to stkota8, mkota0, mkind0, miti(1)) into slots 1 to 6 of the
' per-problem arrays. They count two flags into hireinum and Eqnum, then reopen Form153. On save
' the six lists are joined with backslashes, and on load the text is split only when it holds
' exactly five of them. Key handlers limit what can be typed and move focus round each group of
' six boxes with the arrow keys.
Imports System.IO
Imports System.Text
Partial Public Class Form151
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Slots 1 to 6 of monstkota3 through monstkota8 take stkota3 to stkota8 after each SikiAtai
    ''' call in Button2_Click and Button7_Click; slot 0 and slots above 6 are never written in this
    ''' file.
    ''' </summary>
    Public monstkota3(100) As String     '表示用
    Public monstkota4(100) As String     '表示用
    Public monstkota5(100) As String     '表示用
    Public monstkota6(100) As String     '表示用
    Public monstkota7(100) As String     '表示用
    Public monstkota8(100) As String     '表示用

    ''' <summary>
    ''' mkind(i) keeps the mkind0 left by the SikiAtai call for slot i, filled for i = 1 to 6 only.
    ''' </summary>
    Public mkind(100) As Integer
    ''' <summary>
    ''' Number of the six slots whose SikiAtai call left miti(10) at 20; reset to 0 at the start of
    ''' each build so it never carries over from an earlier sheet.
    ''' </summary>
    Public hireinum As Integer
    ''' <summary>
    ''' Number of the six slots whose SikiAtai call left miti(1) at 3; reset together with hireinum.
    ''' </summary>
    Public Eqnum As Integer


    ''' <summary>
    ''' Joins the six list boxes with a backslash between each pair and overwrites the file named in
    ''' ComboBox3. Boxes "1,2", "3^5", "", "7", "8", "9" are written as 1,2\3^5\\7\8\9, so an empty
    ''' box still leaves its separator and the file keeps five of them.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '保存ボタン
        Dim tx9ToSave1 As String = TextBox9.Text
        Dim tx10ToSave2 As String = TextBox10.Text
        Dim tx11ToSave3 As String = TextBox11.Text
        Dim tx12ToSave4 As String = TextBox12.Text
        Dim tx13ToSave5 As String = TextBox13.Text
        Dim tx14ToSave6 As String = TextBox14.Text

        Dim tx9ToSave As String = tx9ToSave1 & "\" & tx10ToSave2 & "\" & tx11ToSave3 & "\" & tx12ToSave4 & "\" & tx13ToSave5 & "\" & tx14ToSave6

        'ディレクトリがない時に作成する
        Dim sw As StreamWriter = Nothing
        ' GetFullPath resolves the relative folder against the process's current directory, so the
        ' save location follows the working directory rather than any fixed place.
        Dim d As String = System.IO.Path.GetFullPath(".\data\3KRmon\")
        Dim dirname As String = d
        ' The folder is created before the file name is checked, so pressing save with no name
        ' still leaves the folder in place.
        If System.IO.Directory.Exists(dirname) = False Then
            MessageBox.Show("フォルダー[" & dirname & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(d)
        End If

        If ComboBox3.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
            Exit Sub

        End If
        Try
            ' shift-JISで書き込む()
            sw = New System.IO.StreamWriter(d & ComboBox3.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.Write(tx9ToSave)
        Catch ex As Exception
            ' A failure such as a bad file name or no write access is only reported; the boxes
            ' keep their text and nothing else is undone.
            MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            '閉じる
            If sw IsNot Nothing Then
                ' sw stays Nothing when the constructor throws, so only a writer that was actually
                ' opened is closed here.
                sw.Close()
                sw.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Reads the file named in ComboBox4 from the same data\3KRmon folder and splits it back into
    ''' the six list boxes in the order Button5_Click wrote them.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        '呼込ボタン
        Dim sr As StreamReader = Nothing
        ' Unlike saving, loading never creates the folder; a missing folder or file surfaces as
        ' the read failure below.
        Dim d As String = System.IO.Path.GetFullPath(".\data\3KRmon\")
        If ComboBox4.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub

        End If
        Dim tx9ToRead As String = ""
        d = d & ComboBox4.Text

        Try
            'shift-jis
            sr = New System.IO.StreamReader(d, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim tx9ToRead1 As String = sr.ReadToEnd()
            tx9ToRead = tx9ToRead1
        Catch ex As Exception
            ' After a failed read tx9ToRead is still empty, so the separator count below is 0 and
            ' all six boxes end up cleared.
            MessageBox.Show(ex.Message, "呼込できませんでした。")
        Finally
            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
            End If
        End Try

        Dim j As Integer

        Dim tx9ToRead2 As String = ""
        Dim tx10ToRead3 As String = ""
        Dim tx11ToRead4 As String = ""
        Dim tx12ToRead5 As String = ""
        Dim tx13ToRead6 As String = ""
        Dim tx14ToRead7 As String = ""
        Dim tx9test1 As String
        tx9test1 = tx9ToRead
        tx9test1 = tx9test1.Replace("\", "")
        ' k is the number of backslashes, found as the length lost by removing them; for
        ' 1,2\3^5\\7\8\9 the length drops by 5.
        Dim k = tx9ToRead.Length - tx9test1.Length
        ' Only text with exactly five separators is split; any other count leaves all six parts
        ' empty, so the boxes are blanked rather than filled out of order.
        If k = 5 Then
            ' Each step takes the text before the next backslash and then drops it with its
            ' separator; in 1,2\3^5\\7\8\9 the third step finds IndexOf 0 and yields an empty
            ' part.
            j = tx9ToRead.IndexOf("\")
            tx9ToRead2 = tx9ToRead.Substring(0, j)
            tx9ToRead = tx9ToRead.Substring(j + 1)
            j = tx9ToRead.IndexOf("\")
            tx10ToRead3 = tx9ToRead.Substring(0, j)
            tx9ToRead = tx9ToRead.Substring(j + 1)
            j = tx9ToRead.IndexOf("\")
            tx11ToRead4 = tx9ToRead.Substring(0, j)
            tx9ToRead = tx9ToRead.Substring(j + 1)
            j = tx9ToRead.IndexOf("\")
            tx12ToRead5 = tx9ToRead.Substring(0, j)
            tx9ToRead = tx9ToRead.Substring(j + 1)
            j = tx9ToRead.IndexOf("\")
            tx13ToRead6 = tx9ToRead.Substring(0, j)
            tx9ToRead = tx9ToRead.Substring(j + 1)
            ' What remains after the fifth separator is the sixth part, including any line ending
            ' left at the end of the file, since ReadToEnd keeps it.
            tx14ToRead7 = tx9ToRead

        End If


        ' The boxes are assigned even when the split was skipped, which is how a failed or
        ' malformed load clears them.
        TextBox9.Text = tx9ToRead2
        TextBox10.Text = tx10ToRead3
        TextBox11.Text = tx11ToRead4
        TextBox12.Text = tx12ToRead5
        TextBox13.Text = tx13ToRead6
        TextBox14.Text = tx14ToRead7


    End Sub

    ''' <summary>
    ''' Opens the sheet for six fixed problem numbers. The key filter allows digits only; an empty
    ''' box counts as 0, which like any number out of range leaves its place on the sheet empty.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim monsvn(6) As Integer
        Dim i As Integer
        ' TryParse also leaves 0 in a slot when the digits are too many for an Integer, so an
        ' overlong entry behaves like an empty box.
        Integer.TryParse(TextBox1.Text, monsvn(1))
        Integer.TryParse(TextBox2.Text, monsvn(2))
        Integer.TryParse(TextBox3.Text, monsvn(3))
        Integer.TryParse(TextBox4.Text, monsvn(4))
        Integer.TryParse(TextBox5.Text, monsvn(5))
        Integer.TryParse(TextBox6.Text, monsvn(6))
        ' Both counts restart for every build so they describe only the six problems made now.
        hireinum = 0
        Eqnum = 0
        For i = 1 To 6
            ' SikiAtai leaves its results in shared variables that are read right after; they must
            ' be copied out before the next call overwrites them.
            SikiAtai(monsvn(i))
            If miti(10) = 20 Then
                hireinum = hireinum + 1
            End If
            ' miti(10) is cleared after it is checked and miti(1) after it is copied, so a value
            ' left by this number cannot be counted or stored again for the next one.
            miti(10) = 0
            If miti(1) = 3 Then
                Eqnum = Eqnum + 1
            End If
            ' Slot i of each per-problem array receives this number's results; slot 0 is not
            ' written.
            mondai(i) = monst0
            moniti(i) = miti(1)
            monstkota0(i) = stkota0
            monstkota1(i) = stkota1
            monstkota2(i) = stkota2
            monstkota3(i) = stkota3
            monstkota4(i) = stkota4
            monstkota5(i) = stkota5
            monstkota6(i) = stkota6
            monstkota7(i) = stkota7
            monstkota8(i) = stkota8

            monkotas(i) = mkota0
            miti(1) = 0
            mkind(i) = mkind0


        Next i
        ' Closing before showing makes Form153 open anew, not merely come to the front if it was
        ' already open.
        Form153.Close()
        Form153.Show()

    End Sub

    ''' <summary>
    ''' Draws one number at random from each of the six list boxes, shows the picks in Label16 to
    ''' Label21, then builds the sheet from them as Button2_Click does from typed numbers. Each box
    ''' goes through the same parse-and-draw block, repeated six times: items are separated by
    ''' commas, and an item a^b stands for every integer from a to b.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim tm As String
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e2 As Integer
        Dim str1 As String, str2 As String, str3 As String, str4 As String
        ' y holds the expanded list from index 1; it starts with room for 300 entries and grows
        ' when a box needs more.
        Dim y(300) As Integer
        ' xx counts entries written to y. zz ends one below the number of entries: it starts as
        ' the comma count and is corrected segment by segment.
        Dim z As Integer, zz As Integer, xx As Integer
        Dim ri(6) As Integer
        str1 = ""
        tm = TextBox9.Text
        str2 = tm
        str2 = str2.Replace(",", "")
        zz = tm.Length - str2.Length
        xx = 0
        ' Grows y to at least ListSize(tm) so every write from index 1 stays inside the array; it
        ' never shrinks, so a smaller later box reuses the larger array.
        ReDim Preserve y(Math.Max(UBound(y), ListSize(tm)))
        ' Each pass consumes the segment up to the next comma; the pass that finds no comma
        ' handles the final segment and ends the loop.
        Do
            str2 = tm
            str2 = str2.Replace(",", "")
            d = tm.Length - str2.Length   'カンマの数
            a = tm.Length     '文字列の長さ
            b = tm.IndexOf(",")  'カンマの「,」の位置
            ' An empty segment adds no entry, so it is skipped and taken off the count.
            If b = 0 Then
                zz = zz - 1
                tm = tm.Substring(1)
            End If
            If b >= 1 Then
                str1 = tm.Substring(0, b)
                ' For a range item the values a, a+1, ... b go into consecutive slots of y, with z
                ' walking from a upward.
                If str1.IndexOf("^") >= 1 Then
                    c = str1.IndexOf("^")
                    str3 = str1.Substring(0, c)
                    str4 = str1.Substring(c + 1)
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    ' The comma count already gave this segment one entry; a range of b-a+1 values
                    ' adds the other b-a.
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If str1 <> "" And str1.Length > 0 Then
                        y(xx + 1) = Integer.Parse(str1)
                        xx = xx + 1
                    End If
                End If
                tm = tm.Substring(b + 1)
            End If


            If b < 0 Then
                If tm.IndexOf("^") >= 1 Then
                    c = tm.IndexOf("^")
                    str3 = Integer.Parse(tm.Substring(0, c))
                    str4 = Integer.Parse(tm.Substring(c + 1))
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If tm <> "" And tm.Length > 0 Then
                        ' At this point zz equals xx, because both count the entries of the
                        ' earlier segments, so zz+1 is the next free slot.
                        y(zz + 1) = Integer.Parse(tm)
                    End If
                End If
            End If

        Loop While b >= 0

        ' Tracing "3,5^7,10": zz starts at 2, y(1)=3, the range fills y(2) to y(4) with 5, 6, 7
        ' and raises zz to 4, and 10 lands in y(5). The bounds 1 and zz+2 then pick an index from
        ' 1 to 5 when the upper bound is exclusive. An empty box leaves zz at 0 and picks y(1),
        ' which holds 0.
        e2 = rnd.Next(1, zz + 2)
        ri(1) = y(e2)
        str1 = ""
        ' Clears the first 101 slots before the next box is parsed, so a slot the next box leaves
        ' unwritten reads 0 rather than a value from this box.
        For i As Integer = 0 To 100
            y(i) = 0
        Next

        ' Same parse and draw for TextBox10, giving ri(2); zz and xx restart from this box's own
        ' comma count.
        tm = TextBox10.Text
        str2 = tm
        str2 = str2.Replace(",", "")
        zz = tm.Length - str2.Length
        xx = 0
        ReDim Preserve y(Math.Max(UBound(y), ListSize(tm)))
        Do
            str2 = tm
            str2 = str2.Replace(",", "")
            d = tm.Length - str2.Length   'カンマの数
            a = tm.Length     '文字列の長さ
            b = tm.IndexOf(",")  'カンマの「,」の位置
            If b = 0 Then
                zz = zz - 1
                tm = tm.Substring(1)
            End If
            If b >= 1 Then
                str1 = tm.Substring(0, b)
                If str1.IndexOf("^") >= 1 Then
                    c = str1.IndexOf("^")
                    str3 = str1.Substring(0, c)
                    str4 = str1.Substring(c + 1)
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If str1 <> "" And str1.Length > 0 Then
                        y(xx + 1) = Integer.Parse(str1)
                        xx = xx + 1
                    End If
                End If
                tm = tm.Substring(b + 1)
            End If


            If b < 0 Then
                If tm.IndexOf("^") >= 1 Then
                    c = tm.IndexOf("^")
                    str3 = Integer.Parse(tm.Substring(0, c))
                    str4 = Integer.Parse(tm.Substring(c + 1))
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If tm <> "" And tm.Length > 0 Then
                        y(zz + 1) = Integer.Parse(tm)
                    End If
                End If
            End If

        Loop While b >= 0

        e2 = rnd.Next(1, zz + 2)
        ri(2) = y(e2)
        str1 = ""
        For i As Integer = 0 To 100
            y(i) = 0
        Next

        ' Same parse and draw for TextBox11, giving ri(3).
        tm = TextBox11.Text
        str2 = tm
        str2 = str2.Replace(",", "")
        zz = tm.Length - str2.Length
        xx = 0
        ReDim Preserve y(Math.Max(UBound(y), ListSize(tm)))
        Do
            str2 = tm
            str2 = str2.Replace(",", "")
            d = tm.Length - str2.Length   'カンマの数
            a = tm.Length     '文字列の長さ
            b = tm.IndexOf(",")  'カンマの「,」の位置
            If b = 0 Then
                zz = zz - 1
                tm = tm.Substring(1)
            End If
            If b >= 1 Then
                str1 = tm.Substring(0, b)
                If str1.IndexOf("^") >= 1 Then
                    c = str1.IndexOf("^")
                    str3 = str1.Substring(0, c)
                    str4 = str1.Substring(c + 1)
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If str1 <> "" And str1.Length > 0 Then
                        y(xx + 1) = Integer.Parse(str1)
                        xx = xx + 1
                    End If
                End If
                tm = tm.Substring(b + 1)
            End If


            If b < 0 Then
                If tm.IndexOf("^") >= 1 Then
                    c = tm.IndexOf("^")
                    str3 = Integer.Parse(tm.Substring(0, c))
                    str4 = Integer.Parse(tm.Substring(c + 1))
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If tm <> "" And tm.Length > 0 Then
                        y(zz + 1) = Integer.Parse(tm)
                    End If
                End If
            End If

        Loop While b >= 0

        e2 = rnd.Next(1, zz + 2)
        ri(3) = y(e2)
        str1 = ""
        For i As Integer = 0 To 100
            y(i) = 0
        Next

        ' Same parse and draw for TextBox12, giving ri(4).
        tm = TextBox12.Text
        str2 = tm
        str2 = str2.Replace(",", "")
        zz = tm.Length - str2.Length
        xx = 0
        ReDim Preserve y(Math.Max(UBound(y), ListSize(tm)))
        Do
            str2 = tm
            str2 = str2.Replace(",", "")
            d = tm.Length - str2.Length   'カンマの数
            a = tm.Length     '文字列の長さ
            b = tm.IndexOf(",")  'カンマの「,」の位置
            If b = 0 Then
                zz = zz - 1
                tm = tm.Substring(1)
            End If
            If b >= 1 Then
                str1 = tm.Substring(0, b)
                If str1.IndexOf("^") >= 1 Then
                    c = str1.IndexOf("^")
                    str3 = str1.Substring(0, c)
                    str4 = str1.Substring(c + 1)
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If str1 <> "" And str1.Length > 0 Then
                        y(xx + 1) = Integer.Parse(str1)
                        xx = xx + 1
                    End If
                End If
                tm = tm.Substring(b + 1)
            End If


            If b < 0 Then
                If tm.IndexOf("^") >= 1 Then
                    c = tm.IndexOf("^")
                    str3 = Integer.Parse(tm.Substring(0, c))
                    str4 = Integer.Parse(tm.Substring(c + 1))
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If tm <> "" And tm.Length > 0 Then
                        y(zz + 1) = Integer.Parse(tm)
                    End If
                End If
            End If

        Loop While b >= 0

        e2 = rnd.Next(1, zz + 2)
        ri(4) = y(e2)
        str1 = ""
        For i As Integer = 0 To 100
            y(i) = 0
        Next

        ' Same parse and draw for TextBox13, giving ri(5).
        tm = TextBox13.Text
        str2 = tm
        str2 = str2.Replace(",", "")
        zz = tm.Length - str2.Length
        xx = 0
        ReDim Preserve y(Math.Max(UBound(y), ListSize(tm)))
        Do
            str2 = tm
            str2 = str2.Replace(",", "")
            d = tm.Length - str2.Length   'カンマの数
            a = tm.Length     '文字列の長さ
            b = tm.IndexOf(",")  'カンマの「,」の位置
            If b = 0 Then
                zz = zz - 1
                tm = tm.Substring(1)
            End If
            If b >= 1 Then
                str1 = tm.Substring(0, b)
                If str1.IndexOf("^") >= 1 Then
                    c = str1.IndexOf("^")
                    str3 = str1.Substring(0, c)
                    str4 = str1.Substring(c + 1)
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If str1 <> "" And str1.Length > 0 Then
                        y(xx + 1) = Integer.Parse(str1)
                        xx = xx + 1
                    End If
                End If
                tm = tm.Substring(b + 1)
            End If


            If b < 0 Then
                If tm.IndexOf("^") >= 1 Then
                    c = tm.IndexOf("^")
                    str3 = Integer.Parse(tm.Substring(0, c))
                    str4 = Integer.Parse(tm.Substring(c + 1))
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If tm <> "" And tm.Length > 0 Then
                        y(zz + 1) = Integer.Parse(tm)
                    End If
                End If
            End If

        Loop While b >= 0

        e2 = rnd.Next(1, zz + 2)
        ri(5) = y(e2)
        str1 = ""
        For i As Integer = 0 To 100
            y(i) = 0
        Next
        ' Same parse and draw for TextBox14, giving ri(6); no clearing follows because y is not
        ' read again.
        tm = TextBox14.Text
        str2 = tm
        str2 = str2.Replace(",", "")
        zz = tm.Length - str2.Length
        xx = 0
        ReDim Preserve y(Math.Max(UBound(y), ListSize(tm)))
        Do
            str2 = tm
            str2 = str2.Replace(",", "")
            d = tm.Length - str2.Length   'カンマの数
            a = tm.Length     '文字列の長さ
            b = tm.IndexOf(",")  'カンマの「,」の位置
            If b = 0 Then
                zz = zz - 1
                tm = tm.Substring(1)
            End If
            If b >= 1 Then
                str1 = tm.Substring(0, b)
                If str1.IndexOf("^") >= 1 Then
                    c = str1.IndexOf("^")
                    str3 = str1.Substring(0, c)
                    str4 = str1.Substring(c + 1)
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If str1 <> "" And str1.Length > 0 Then
                        y(xx + 1) = Integer.Parse(str1)
                        xx = xx + 1
                    End If
                End If
                tm = tm.Substring(b + 1)
            End If


            If b < 0 Then
                If tm.IndexOf("^") >= 1 Then
                    c = tm.IndexOf("^")
                    str3 = Integer.Parse(tm.Substring(0, c))
                    str4 = Integer.Parse(tm.Substring(c + 1))
                    z = CInt(str3)
                    For j As Double = 1 To CDbl(str4) - CDbl(str3) + 1
                        y(xx + 1) = z
                        xx = xx + 1
                        z = z + 1
                    Next
                    zz = zz + CDbl(str4) - CDbl(str3)
                Else
                    If tm <> "" And tm.Length > 0 Then
                        y(zz + 1) = Integer.Parse(tm)
                    End If
                End If
            End If

        Loop While b >= 0

        e2 = rnd.Next(1, zz + 2)
        ri(6) = y(e2)

        ' The labels show the six picks until TextBox_KeyPress blanks them on the next key typed
        ' into any list box.
        Label16.Text = ri(1)
        Label17.Text = ri(2)
        Label18.Text = ri(3)
        Label19.Text = ri(4)
        Label20.Text = ri(5)
        Label21.Text = ri(6)

        ' From here the loop matches Button2_Click, with the drawn numbers in place of typed ones,
        ' so the same resets and copies apply.
        hireinum = 0
        Eqnum = 0
        For i As Integer = 1 To 6
            SikiAtai(ri(i))
            If miti(10) = 20 Then
                hireinum = hireinum + 1
            End If
            miti(10) = 0
            If miti(1) = 3 Then
                Eqnum = Eqnum + 1
            End If
            mondai(i) = monst0
            moniti(i) = miti(1)
            monstkota0(i) = stkota0
            monstkota1(i) = stkota1
            monstkota2(i) = stkota2
            monstkota3(i) = stkota3
            monstkota4(i) = stkota4
            monstkota5(i) = stkota5
            monstkota6(i) = stkota6
            monstkota7(i) = stkota7
            monstkota8(i) = stkota8


            monkotas(i) = mkota0
            mkind(i) = mkind0
            miti(1) = 0

        Next i
        ' Reopened the same way as in Button2_Click so the sheet reflects the new draw.
        Form153.Close()
        Form153.Show()

    End Sub

    ''' <summary>
    ''' Upper bound on the entries a list expands to: each range "a^b" counts b-a+1 (at least 1),
    ''' every other segment counts 1.
    ''' </summary>
    Private Function ListSize(list As String) As Integer
        Dim n As Integer = 0
        ' Split keeps empty segments, so ",3" counts 2, one more than its entries; this only makes
        ' the bound larger, never too small.
        For Each s As String In list.Split(","c)
            Dim c As Integer = s.IndexOf("^")
            If c >= 1 Then
                ' For "5^7" this adds 7-5+1 = 3; a reversed range such as "7^5" gives -1 and is
                ' raised to 1.
                n = n + Math.Max(1, CInt(CDbl(s.Substring(c + 1)) - CDbl(s.Substring(0, c)) + 1))
            Else
                n = n + 1
            End If
        Next
        Return n
    End Function

    ''' <summary>
    ''' Digits and Backspace only; any other key is swallowed by setting Handled, so typed input
    ''' never holds a sign or separator.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same digit-only filter for TextBox2.
    ''' </summary>
    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same digit-only filter for TextBox3.
    ''' </summary>
    Private Sub TextBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox4.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Left and Right move focus round TextBox1 to TextBox6 as a ring; Left from TextBox1 wraps to
    ''' TextBox6.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Left '左矢印が押された時
                TextBox6.Focus()
            Case Keys.Right '右矢印が押された時
                TextBox2.Focus()

        End Select
    End Sub

    Private Sub TextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Left '左矢印が押された時
                TextBox1.Focus()
            Case Keys.Right '右矢印が押された時
                TextBox3.Focus()

        End Select
    End Sub

    Private Sub TextBox3_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox3.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Left '左矢印が押された時
                TextBox2.Focus()
            Case Keys.Right '右矢印が押された時
                TextBox4.Focus()

        End Select
    End Sub

    Private Sub TextBox4_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox4.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Left '左矢印が押された時
                TextBox3.Focus()
            Case Keys.Right '右矢印が押された時
                TextBox5.Focus()

        End Select
    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Left '左矢印が押された時
                TextBox4.Focus()
            Case Keys.Right '右矢印が押された時
                TextBox6.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Right from TextBox6 wraps back to TextBox1, closing the ring.
    ''' </summary>
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Left '左矢印が押された時
                TextBox5.Focus()
            Case Keys.Right '右矢印が押された時
                TextBox1.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Lets through only digits, comma, caret and Backspace, the characters the list parser in
    ''' Button7_Click expects. A typed backslash is refused, which keeps the save file's separator
    ''' out of the parts.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox11.KeyPress, TextBox14.KeyPress, TextBox13.KeyPress, TextBox12.KeyPress, TextBox10.KeyPress, TextBox9.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back And e.KeyChar <> ","c And e.KeyChar <> "^"c Then
            e.Handled = True
        End If
        ' The labels are blanked on every key, accepted or not, so shown picks never sit beside
        ' lists edited after the draw.
        Label16.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        Label19.Text = ""
        Label20.Text = ""
        Label21.Text = ""
    End Sub

    ''' <summary>
    ''' Up and Down move focus round TextBox9 to TextBox14 as a ring; Down from TextBox14 wraps to
    ''' TextBox9.
    ''' </summary>
    Private Sub TextBox14_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox14.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Up '上矢印が押された時
                TextBox13.Focus()
            Case Keys.Down '下矢印が押された時
                TextBox9.Focus()

        End Select

    End Sub

    Private Sub TextBox13_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox13.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Up '上矢印が押された時
                TextBox12.Focus()
            Case Keys.Down '下矢印が押された時
                TextBox14.Focus()

        End Select

    End Sub

    Private Sub TextBox12_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox12.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Up '上矢印が押された時
                TextBox11.Focus()
            Case Keys.Down '下矢印が押された時
                TextBox13.Focus()

        End Select

    End Sub

    Private Sub TextBox11_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox11.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Up '上矢印が押された時
                TextBox10.Focus()
            Case Keys.Down '下矢印が押された時
                TextBox12.Focus()

        End Select

    End Sub

    Private Sub TextBox10_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox10.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Up '上矢印が押された時
                TextBox9.Focus()
            Case Keys.Down '下矢印が押された時
                TextBox11.Focus()

        End Select

    End Sub

    ''' <summary>
    ''' Up from TextBox9 wraps to TextBox14, the other end of the ring.
    ''' </summary>
    Private Sub TextBox9_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox9.KeyDown
        '矢印キーでフォーカス移動
        Select Case e.KeyCode
            Case Keys.Up '上矢印が押された時
                TextBox14.Focus()
            Case Keys.Down '下矢印が押された時
                TextBox10.Focus()

        End Select

    End Sub

End Class
