''' <summary>
''' Holds program-wide shared state as public module fields: serial-port settings and status flags,
''' a read buffer with its byte count, numeric limits, path and text values, and a
''' language-switching table.
''' </summary>
Module Public_Mod


    Public MSC_Port As Integer
    Public Baud_Rate As Integer
    Public Auto_Login As Boolean
    Public Parity As Integer
    Public NBytes As Integer
    Public StopBits As Integer
    Public load_ok As Boolean
    Public Port_Open As Boolean
    Public RD_Buffer() As Byte
    Public RD_Buffer_num As Long
    Public Formnum As Integer
    Public Upper_limit As Double
    Public Lower_limit As Double
    Public Public_data, Provider_Database, Public_Path As String
    Public publiczq As Long
    Public publiccw As Long
    Public 语言index As Integer
    Public addnum As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so this has 101 slots, 0 to 100.
    ''' </summary>
    Public 语言切换(100) As String
    Public Structure 语言_Type
        Dim 中文 As String
        Dim 英文 As String
    End Structure
    Public Read_index As String
    Public ReturnRead_4x_2byte As String

End Module
