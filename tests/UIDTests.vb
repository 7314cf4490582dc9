' These tests write their input into HKLM and delete those keys again: run them under Mono,
' whose registry is a folder of files, not on Windows.
Public Class UIDTests
    Implements IDisposable

    Const CpuKey As String = "HARDWARE\DESCRIPTION\System\CentralProcessor\0"
    Const BiosKey As String = "HARDWARE\DESCRIPTION\System\BIOS"
    Const WindowsKey As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
    Const Fallback As String = "1GS7K4U93RGB9RG6NM0Q"

    ''' <summary>
    ''' Expects alternating names and values; an odd count makes nameValues(i + 1) index past the
    ''' array.
    ''' </summary>
    Private Sub SetValues(ByVal path As String, ByVal ParamArray nameValues() As Object)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(path)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                key.SetValue(nameValues(i), nameValues(i + 1))
            Next
        End Using
    End Sub

    Private Sub SetCpu()
        SetValues(CpuKey, "~Mhz", 2400, "FeatureSet", 7, "Identifier", "x86 Family 6", "Platform ID", 1,
                  "ProcessorNameString", "Core(TM) i7 CPU @ 2.60GHz", "VendorIdentifier", "GenuineIntel")
    End Sub

    ''' <summary>
    ''' xUnit disposes each test's own instance afterwards, so tests start without these keys; False
    ''' ignores keys never created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each path As String In {CpuKey, BiosKey, WindowsKey}
            Registry.LocalMachine.DeleteSubKeyTree(path, False)
        Next
    End Sub

    <Fact>
    Public Sub MainFormShowsBothIdentifiers()
        SetCpu()
        Dim expected As New UID
        Using form As New frmMain
            ' Show raises Load, which fills both text boxes; the check needs UID to return the
            ' same values for the same registry contents.
            form.Show()
            Assert.Equal(expected.uid, form.txtUID.Text)
            Assert.Equal(expected.useruid, form.txtUserUID.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegistryValuesBecomeReformattedFields()
        SetCpu()
        SetValues(BiosKey, "BaseBoardManufacturer", "ASUS", "BaseBoardProduct", "P8H77-M", "BaseBoardVersion", "Rev X.0x",
                  "SystemProductName", "All Series", "BIOSVendor", "AMI", "BIOSVersion", "1072009")
        SetValues(WindowsKey, "ProductId", "00330-80000")
        Dim id As New UID
        ' Traced from the inputs, the fields are joined in order with spaces becoming P,
        ' parentheses X and Y, @ J and the dot h; in mb a hyphen becomes g, while wid drops it and
        ' pads to 20 characters with U.
        Assert.Equal("24007x86PFamilyP61CoreXTMYPi7PCPUPJP2h60GHzGenuineIntel", id.cpu)
        Assert.Equal("ASUSP8H77gMRevPXh0xAllPSeriesAMI1072009", id.mb)
        Assert.Equal("0033080000UUUUUUUUUU", id.wid)
    End Sub

    <Fact>
    Public Sub MissingValueGivesFallback()
        ' VendorIdentifier is left out, no BIOS key is written and ProductId is absent, so every
        ' field is expected to fall back to the same constant.
        SetValues(CpuKey, "~Mhz", 2400, "FeatureSet", 7, "Identifier", "x86 Family 6", "Platform ID", 1,
                  "ProcessorNameString", "Core(TM) i7")
        SetValues(WindowsKey, "CurrentBuild", "19045")
        Dim id As New UID
        Assert.Equal(Fallback, id.cpu)
        Assert.Equal(Fallback, id.mb)
        Assert.Equal(Fallback, id.wid)
    End Sub

    <Fact>
    Public Sub IdentifiersHashFieldsInOrder()
        SetCpu()
        Dim id As New UID
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim hash = Function(s As String) BitConverter.ToString(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(s))).Replace("-", "")
        Const LocalUID As String = "1GS7K4U93RGB9DG6LM0Q"
        ' Hex MD5 of the fields in this order plus a local constant; useruid differs only by
        ' inserting user between sid and wid.
        Assert.Equal(hash(id.cpu & id.hd & id.mb & id.ram & id.sid & id.wid & LocalUID), id.uid)
        Assert.Equal(hash(id.cpu & id.hd & id.mb & id.ram & id.sid & id.user & id.wid & LocalUID), id.useruid)
    End Sub
End Class
