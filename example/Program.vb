Imports System.IO
Imports 漏水控制器

Module Program
    Sub Main()
        ' Read one holding register (function 3) at address 0 of slave 1.
        Dim frame = Modbus.CRC16(New Byte() {1, 3, 0, 0, 0, 1})
        Console.WriteLine("read frame:  " & BitConverter.ToString(frame))

        ' FloatToHex takes the number as text, and HexToFloat turns the hex string back into text.
        Dim hex = FloatToHex("12.5")
        Console.WriteLine("12.5 as hex: " & hex & ", back: " & HexToFloat(hex))

        Dim ini = Path.Combine(Path.GetTempPath(), "example.ini")
        WriteINI("Port", "Baud_Rate", "9600", ini)
        ' GetINI falls back to "?" only when the section or key is missing.
        Console.WriteLine("Baud_Rate:   " & GetINI("Port", "Baud_Rate", "?", ini))
    End Sub
End Module
