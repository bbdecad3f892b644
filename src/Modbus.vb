''' <summary>
''' Computes the Modbus CRC-16 and returns a copy of the data with the checksum appended, low byte
''' then high byte. The 16-bit register is held as two bytes, Chk for the low half and H for the
''' high half, both starting at FF.
''' </summary>
Module Modbus
    Public ReceiveData() As Byte
    Public Function CRC16(ByRef data() As Byte) As Byte()
        Dim Chk As Byte = &HFF                      '检验码
        Dim H As Byte = &HFF                ' 高位元组(开始)
        Dim L As Byte = 1                         ' 低位元组
        Dim MSB As Byte = &HA0                    ' 常数
        Dim LSB As Byte                        ' LSB记录
        Dim PrevChk As Byte
        Dim i As Integer                     ' 迴圈用
        Dim Len As Integer
        Len = UBound(data) - LBound(data)
        Dim SendData(Len + 2) As Byte
        For s = LBound(data) To UBound(data)        '迴圈计算每一数值
            SendData(s) = data(s)
            Chk = Chk Xor data(s)
            For i = 0 To 7                           ' 作八次
                LSB = H                          ' LSB记录
                PrevChk = Chk                    ' 检验码记录
                ' H and Chk shift right as one 16-bit value, with H's old low bit entering Chk bit
                ' 7; when a 1 falls out of Chk, polynomial A001 is applied as MSB and L.
                H = H \ 2                        ' 高位元组右移一位
                Chk = Chk \ 2                    ' 检验码右移一位
                If (LSB And &H1) = &H1 Then
                    Chk = Chk Or &H80           ' 作最左bit设1
                End If
                If (PrevChk And &H1) = &H1 Then
                    H = H Xor MSB                 ' 作Xor
                    Chk = Chk Xor L
                End If
            Next
        Next
        SendData(Len + 1) = Chk
        SendData(Len + 2) = H
        Return SendData
    End Function
End Module
