Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Module Sub_Mod

    '字符转16进制float
    Public Function HexToFloat(ByVal text As String) As String
        Dim tmp() As Byte = {0, 0, 0, 0}
        Dim i As Integer
        For i = 1 To Len(text) Step 2
            ' Hex pairs are read most significant first and stored from index 3 down, which builds
            ' the little-endian layout BitConverter reads on x86; for example, 3F800000 gives
            ' bytes 00 00 80 3F, which reads as 1.0.
            tmp((7 - i) / 2) = Val("&H" & Mid$(text, i, 2))
        Next
        ' The Single goes out through the String return type, so the caller gets its text form.
        Return BitConverter.ToSingle(tmp, 0)
    End Function
    '16进制float转字符
    Public Function FloatToHex(ByVal text As String) As String
        Dim R_Str As String = ""
        Dim tmp(3) As Byte
        Dim Value As Single
        Value = Val(text)
        tmp = BitConverter.GetBytes(Value)
        ' GetBytes gives the low byte first, and each two-digit byte is prepended, so the result
        ' is big-endian hex; 1 becomes 3F800000, which reverses HexToFloat, and non-numeric text
        ' gives 00000000.
        For i = 0 To 3
            If Len(Hex(tmp(i))) = 1 Then
                R_Str = "0" & Hex(tmp(i)) + R_Str
            Else
                R_Str = Hex(tmp(i)) + R_Str
            End If
        Next
        Return R_Str
    End Function
    '8位字节转16进制
    Public Function ByteToHex(ByVal text As Byte) As String
        Dim Rstr As String
        Rstr = Hex(text)
        ' Left-pads to two digits, so 10 gives 0A.
        Rstr = Right("00" & Rstr, 2)
        Return Rstr
    End Function
    Public Function Str_To_int(ByVal s As String) As Integer '字符转成short类型整数
        Dim B(1) As Byte
        Dim Int_value As Integer
        ' Expects two decimal bytes separated by a comma, high byte first; "1,2" gives 258 and
        ' "255,255" gives -1, and a value outside 0 to 255 makes CByte throw.
        B(1) = CByte(Split(s, ",", -1)(0))
        B(0) = CByte(Split(s, ",", -1)(1))
        Int_value = BitConverter.ToInt16(B, 0)
        Return Int_value
    End Function
    Public Function Byte_To_Short(ByVal b1 As Byte, ByVal b2 As Byte) As Int16 '二字节合成短整数
        Dim B(1) As Byte
        Dim Int_value As Integer
        ' b1 is the high byte and b2 the low, so (&HFF, &HFE) gives -2.
        B(1) = b1
        B(0) = b2
        Int_value = BitConverter.ToInt16(B, 0)
        Return Int_value
    End Function
    Public Function Short_To_Byte(ByVal b As Int16) As Byte() '短整数分成两字节
        Dim bt() As Byte
        ' The bytes come in host order, which is low byte first on little-endian machines, the
        ' opposite of Byte_To_Short's argument order.
        bt = BitConverter.GetBytes(b)
        Return bt
    End Function
    Public Function Str_To_int_A(ByVal s As String) As Integer '字符转成short类型整数
        Dim B(1) As Byte
        Dim Int_value As Integer
        Dim MagnitudeMask As Byte = &H7F
        Dim B0 As Byte
        B0 = CByte(Split(s, ",", -1)(0))
        B(0) = CByte(Split(s, ",", -1)(1))
        ' Reads sign-magnitude: bit 7 of the high byte is the sign and the remaining 15 bits the
        ' size, so "128,5" gives -5 and "0,5" gives 5.
        B(1) = B0 And MagnitudeMask
        Int_value = BitConverter.ToInt16(B, 0)
        If (B0 And &H80) = &H80 Then
            Int_value = Int_value * -1
        End If
        Return Int_value
    End Function
    Public Function Str_To_int2(ByVal s As String) As Integer '字符转成short类型整数
        Dim B(1) As Byte
        Dim Int_value As Integer
        Dim MagnitudeMask As Byte = &H7F
        Dim B0 As Byte
        ' Same sign-magnitude rule, but s holds four hex digits split into two pairs, so "8005"
        ' gives -5.
        B0 = CByte("&H" + Microsoft.VisualBasic.Left(s, 2))
        B(0) = CByte("&H" + Microsoft.VisualBasic.Right(s, 2))
        B(1) = B0 And MagnitudeMask
        Int_value = BitConverter.ToInt16(B, 0)
        If (B0 And &H80) = &H80 Then
            Int_value = Int_value * -1
        End If
        Return Int_value
    End Function
    Public Function DEC_to_BIN_S(ByVal Dec As Byte) As String
        Dim BY_Str As String = ""
        Do While Dec > 0
            ' Each remainder is prepended, so the lowest bit ends up last; zero leaves an empty
            ' string, which the padding turns into eight zeros.
            BY_Str = Dec Mod 2 & BY_Str
            Dec \= 2
        Loop
        BY_Str = Right("00000000" & BY_Str, 8)
        Return BY_Str
    End Function
    Public Function DEC_to_BIN(ByVal Dec As Long) As String
        Dim BY_Str As String = ""
        Do While Dec > 0
            BY_Str = Dec Mod 2 & BY_Str
            Dec \= 2
        Loop
        ' Right keeps only the low 16 bits of a larger value, and a negative value gives sixteen
        ' zeros because the loop never runs.
        BY_Str = Right("0000000000000000" & BY_Str, 16)
        Return BY_Str
    End Function

    Public Sub Sleep(ByVal Interval As Integer)
        Dim LastTime As DateTime = DateTime.Now
        Dim IntTime As Long = Interval * TimeSpan.TicksPerMillisecond
        ' Busy-waits while pumping messages with DoEvents, so the UI keeps repainting and other
        ' event handlers can run before this returns.
        While DateTime.Now.Ticks - LastTime.Ticks < IntTime
            Application.DoEvents()
        End While
    End Sub
    Public Sub Delay(ByRef Interval As Double)
        Dim LastTime As DateTime = DateTime.Now
        ' Same wait as Sleep, but it accepts fractional milliseconds.
        Dim IntTime As Double = Interval * TimeSpan.TicksPerMillisecond
        While DateTime.Now.Ticks - LastTime.Ticks < IntTime
            Application.DoEvents()
        End While
    End Sub
    Public Function funcMD5(ByVal str As String) As String '计算加密密码
        Dim md5 As HashAlgorithm = System.Security.Cryptography.CryptoConfig.CreateFromName("MD5")
        ' The trimmed text is hashed as UTF-16 little-endian bytes, and the result is 16
        ' upper-case hex pairs joined by dashes.
        Dim byteArr As Byte() = New System.Text.UnicodeEncoding().GetBytes(Trim(str))
        Dim byteMD5 As Byte() = md5.ComputeHash(byteArr)
        Return BitConverter.ToString(byteMD5)
    End Function

    Public Sub ScreenShot()
        Dim srcPoint As New Point(0, 0)
        Dim srcSize As Size = Screen.PrimaryScreen.Bounds.Size
        Using bmp = New Bitmap(srcSize.Width, srcSize.Height), g = Graphics.FromImage(bmp)
            g.CopyFromScreen(srcPoint, srcPoint, srcSize)
            ' Captures only the primary screen at its own size and overwrites temp.jpg in the
            ' start folder; Using then disposes the graphics and the bitmap.
            bmp.Save(Path.Combine(Application.StartupPath, "temp.jpg"), ImageFormat.Jpeg)
        End Using
    End Sub
    Public Function FindNode(ByVal tnParent As TreeNode, ByVal strValue As String) As TreeNode
        If tnParent Is Nothing Then Return Nothing '如果节点为noting，返回 

        ' Matches on the node's Name, not its Text, and searches depth-first with each parent
        ' checked before its children; the first match found is returned.
        If tnParent.Name = strValue Then Return tnParent '如果节点值为strValue，则返回节点 

        Dim tn As TreeNode = Nothing
        Dim tnChild As TreeNode
        For Each tnChild In tnParent.Nodes
            tn = FindNode(tnChild, strValue)
            If Not tn Is Nothing Then Exit For
        Next
        Return tn
    End Function

    Public Function isDirExist(ByVal strPath As String) As Boolean
        Dim array As String() = strPath.Split("\")
        Dim i As Integer
        ' The path is rebuilt from its non-empty segments with a backslash after each one, and a
        ' leading \\ is kept, so C:\a\\b is checked as C:\a\b\.
        strPath = If(strPath.StartsWith("\\"), "\\", String.Empty)
        For i = 0 To array.Length - 1
            If Not array(i) = "" Then
                strPath = strPath & array(i) & "\"
            End If
        Next i
        Return Directory.Exists(strPath)
    End Function
End Module
