Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports 漏水控制器

Public Class ModbusTests
    <Fact>
    Public Sub CRC16AppendsLowThenHighByte()
        Dim frame As Byte() = {1, 3, 0, 0, 0, 1}
        ' The two appended bytes are the checksum, low byte first.
        Assert.Equal(New Byte() {1, 3, 0, 0, 0, 1, &H84, &HA}, Modbus.CRC16(frame))
    End Sub
End Class

Public Class IniTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so the constructor clears this shared path before
    ''' every test.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), "part-tests.ini")

    Public Sub New()
        If IO.File.Exists(file) Then IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub WriteINIThenGetINIReadsBackAndOverwrites()
        WriteINI("Port", "Baud", "9600", file)
        WriteINI("Limit", "Upper", "1.5", file)
        WriteINI("Port", "Parity", "0", file)
        ' Writing Baud a second time must replace the value rather than add a second entry.
        WriteINI("Port", "Baud", "19200", file)
        Assert.Equal("19200", GetINI("Port", "Baud", "", file))
        ' The section and key are given in different case here, so the lookup must ignore case.
        Assert.Equal("0", GetINI("port", "PARITY", "", file))
        Assert.Equal("1.5", GetINI("Limit", "Upper", "", file))
    End Sub

    <Fact>
    Public Sub GetINIGivesDefaultWhereFileSectionOrKeyIsMissing()
        ' At this point the file does not exist yet, since the constructor deleted it.
        Assert.Equal("none", GetINI("Port", "Baud", "none", file))
        WriteINI("Port", "Baud", "9600", file)
        Assert.Equal("none", GetINI("Port", "Parity", "none", file))
        ' The key exists, but only under a different section, so the default must come back.
        Assert.Equal("none", GetINI("Limit", "Baud", "none", file))
    End Sub
End Class

Public Class SubModTests
    <Fact>
    Public Sub FloatRegisterHexRoundTrips()
        ' The text comes back as "10", not "10.0", so callers comparing strings must match that
        ' form.
        Assert.Equal("10", Sub_Mod.HexToFloat("41200000"))
        Assert.Equal("41200000", Sub_Mod.FloatToHex("10"))
    End Sub

    <Fact>
    Public Sub TwosComplementRegisterValues()
        ' The two comma-separated bytes form the word 0xFFFE, which is -2 in two's complement.
        Assert.Equal(-2, Str_To_int("255,254"))
        Assert.Equal(CShort(&H1234), Byte_To_Short(&H12, &H34))
        ' The bytes come back low first, the reverse of the argument order Byte_To_Short takes.
        Assert.Equal(New Byte() {&HFE, &HFF}, Short_To_Byte(-2))
    End Sub

    <Fact>
    Public Sub SignAndMagnitudeRegisterValues()
        ' The top bit of the high byte is only a sign flag, so 128,5 gives -5 rather than the
        ' two's complement -32763.
        Assert.Equal(-5, Str_To_int_A("128,5"))
        Assert.Equal(5, Str_To_int_A("0,5"))
        ' Str_To_int2 takes four hex digits, and an 8 in the first digit marks the value as
        ' negative.
        Assert.Equal(-5, Str_To_int2("8005"))
        Assert.Equal(5, Str_To_int2("0005"))
    End Sub

    <Fact>
    Public Sub ByteDisplay()
        Assert.Equal("0A", ByteToHex(10))
        Assert.Equal("00000101", DEC_to_BIN_S(5))
        ' DEC_to_BIN pads to 16 digits and DEC_to_BIN_S to 8; 1025 is 1024 + 1.
        Assert.Equal("0000010000000001", DEC_to_BIN(1025))
    End Sub

    <Fact>
    Public Sub WaitsLastTheirTimeAndPumpMessages()
        Dim ticks As Integer
        ' A Forms timer ticks only while this thread pumps messages, so a nonzero count shows that
        ' both waits keep the message loop running.
        Using timer As New Timer With {.Interval = 10}
            AddHandler timer.Tick, Sub() ticks += 1
            timer.Start()
            Dim watch = Stopwatch.StartNew()
            Sub_Mod.Sleep(100)
            Assert.True(watch.ElapsedMilliseconds >= 100)
            Assert.True(ticks > 0)
            ' The count is reset so the next check covers only Delay.
            ticks = 0
            watch.Restart()
            Sub_Mod.Delay(100)
            Assert.True(watch.ElapsedMilliseconds >= 100)
            Assert.True(ticks > 0)
        End Using
    End Sub

    <Fact>
    Public Sub FuncMD5HashesTrimmedUtf16()
        ' The surrounding spaces are trimmed before hashing, and the digest is printed as
        ' hyphen-separated uppercase hex pairs.
        Assert.Equal("CE-14-73-CF-80-C6-B3-FD-A8-E3-DF-C0-06-AD-C3-15", funcMD5(" abc "))
    End Sub

    <Fact>
    Public Sub ScreenShotSavesPrimaryScreenAsJpeg()
        Dim saved = Path.Combine(Application.StartupPath, "temp.jpg")
        ' The old file is removed so the checks cannot pass on an image left by an earlier run.
        If File.Exists(saved) Then File.Delete(saved)
        ScreenShot()
        Using image = System.Drawing.Image.FromFile(saved)
            Assert.Equal(ImageFormat.Jpeg.Guid, image.RawFormat.Guid)
            Assert.Equal(Screen.PrimaryScreen.Bounds.Size, image.Size)
        End Using
    End Sub

    <Fact>
    Public Sub FindNodeSearchesEveryDepth()
        Dim root As New TreeNode With {.Name = "root"}
        root.Nodes.Add("a", "a").Nodes.Add("b", "b")
        root.Nodes.Add("c", "c")
        ' "b" sits two levels below root, so FindNode must search nested nodes and not only direct
        ' children.
        Assert.Same(root.Nodes("a").Nodes("b"), FindNode(root, "b"))
        Assert.Null(FindNode(root, "x"))
        Assert.Null(FindNode(Nothing, "a"))
    End Sub

    <Fact>
    Public Sub IsDirExistTakesBackslashPaths()
        ' Parent gives the temp folder without a trailing separator, so each path below controls
        ' its own backslashes.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "logs")).Parent.FullName
        Assert.True(isDirExist(folder & "\logs"))
        ' Doubled and trailing backslashes must still resolve to the same folder.
        Assert.True(isDirExist(folder & "\\logs\"))
        Assert.False(isDirExist(folder & "\missing"))
    End Sub
End Class

Public Class MyTests
    <Fact>
    Public Sub ResourcesHoldBitmaps()
        Assert.IsType(Of Bitmap)(漏水控制器.My.Resources.W)
        Assert.IsType(Of Bitmap)(漏水控制器.My.Resources.Z)
    End Sub

    <Fact>
    Public Sub SettingsIsTheSynchronizedDefault()
        Assert.Same(漏水控制器.My.MySettings.Default, 漏水控制器.My.Settings)
        Assert.True(漏水控制器.My.Settings.IsSynchronized)
    End Sub
End Class
