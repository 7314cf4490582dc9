' Builds a machine fingerprint by collecting hardware and account values (memory size, processor,
' C: volume, baseboard, account SID parts, Windows product ID) into public string fields, then
' hashing them into two identifiers. Each collector reads from WMI or the registry, substitutes a
' fixed fallback string when that fails, and passes its result through Reformat. The constructor
' pads each field to at least 20 characters with "U" and then derives uid and useruid, which read
' those fields, so both hashes must be computed after all the fields are set.
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Management
Class UID
    Public cpu As String
    Public ram As String
    Public mac As String
    Public hd As String
    Public mb As String
    Public sid As String
    Public wid As String
    Public uid As String
    Public user As String
    Public useruid As String
    Public Sub New()
        ' Padding only lengthens short values; values already 20 or more characters keep their
        ' full length.
        ram = GetRam().PadRight(20, "U")
        cpu = GetProcessorId().PadRight(20, "U")
        hd = GetVolumeSerial().PadRight(20, "U")
        mb = GetMotherBoardID().PadRight(20, "U")
        sid = GetSID().PadRight(20, "U")
        user = GetUserSID().PadRight(20, "U")
        wid = GetWindowsID().PadRight(20, "U")
        ' These two calls come last because they read cpu, hd, mb, ram, sid, wid and user; calling
        ' them earlier would hash empty fields.
        uid = GetUID()
        useruid = GetUserUID()
    End Sub
    Private Function GetRam() As String
        Return Reformat(My.Computer.Info.TotalPhysicalMemory.ToString)
    End Function
    ' Return Processor ID of first cpu. 
    Private Function GetProcessorId() As String
        Dim strProcessorId As String = String.Empty
        Try
            Dim oQuery As SelectQuery = New SelectQuery("Win32_processor")
            Dim oSearcher As ManagementObjectSearcher = New ManagementObjectSearcher(oQuery)
            Dim oReturnCollection As ManagementObjectCollection = oSearcher.Get
            ' Each instance overwrites strProcessorId, so the value kept comes from the last
            ' processor the query returns.
            For Each oManagementObject In oReturnCollection
                strProcessorId = oManagementObject("processorId").ToString + oManagementObject("MaxClockSpeed").ToString()
            Next
        Catch ex As Exception
            ' Reached only when the WMI query throws; a missing registry value makes ToString fail
            ' on Nothing and falls through to the constant below.
            Dim mainKey As RegistryKey = Registry.LocalMachine
            Dim subKey As RegistryKey = mainKey.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0", False)
            Try
                strProcessorId = String.Empty
                strProcessorId = subKey.GetValue("~Mhz").ToString + _
                subKey.GetValue("FeatureSet").ToString + _
                subKey.GetValue("Identifier").ToString + _
                subKey.GetValue("Platform ID").ToString + _
                subKey.GetValue("ProcessorNameString").ToString + _
                subKey.GetValue("VendorIdentifier").ToString
            Catch ex2 As Exception
                strProcessorId = "1GS7K4U93RGB9RG6NM0Q"
            End Try
        End Try
        Return Reformat(strProcessorId)
    End Function

    Private Function GetMACAddress() As String
        Dim strMACAddress As String = ""
        Dim i As Integer
        Dim arrMAC As Integer()
        Dim j As Integer
        Try
            Dim query As New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim queryCollection As ManagementObjectCollection = query.GetInstances()
            ReDim arrMAC(23)
            j = 0
            Dim MO As ManagementObject
            ' Adapters with a MAC address alternate between the two halves of arrMAC: the 1st,
            ' 3rd, ... add their 12 character codes into slots 0-11 and the 2nd, 4th, ... into
            ' slots 12-23.
            For Each MO In queryCollection
                If Not MO("MacAddress") = Nothing Then
                    strMACAddress = MO("MacAddress").ToString()
                    strMACAddress = strMACAddress.Replace(":", String.Empty)
                    j = j + 1
                    If j Mod 2 = 1 Then
                        For i = 1 To 12
                            arrMAC(i - 1) += Asc(GetChar(strMACAddress, i))
                        Next

                    Else
                        For i = 1 To 12
                            arrMAC(i + 11) += Asc(GetChar(strMACAddress, i))
                        Next
                    End If

                End If
                MO.Dispose()
            Next
            strMACAddress = ""
            ' With an odd count, slots 12-23 receive the codes of "0123456789AB" and j is raised
            ' so it is even; the divisor j/2 is then the number of entries added to slots 12-23.
            ' With one adapter, j becomes 2 and the divisor is 1, so the result is its 12 hex
            ' digits followed by "0123456789AB".
            If j > 0 Then
                If j Mod 2 = 1 Then
                    arrMAC(12) += Asc("0"c)
                    arrMAC(13) += Asc("1"c)
                    arrMAC(14) += Asc("2"c)
                    arrMAC(15) += Asc("3"c)
                    arrMAC(16) += Asc("4"c)
                    arrMAC(17) += Asc("5"c)
                    arrMAC(18) += Asc("6"c)
                    arrMAC(19) += Asc("7"c)
                    arrMAC(20) += Asc("8"c)
                    arrMAC(21) += Asc("9"c)
                    arrMAC(22) += Asc("A"c)
                    arrMAC(23) += Asc("B"c)
                    j = j + 1
                End If

                For i = 0 To 23
                    ' Chr receives a Double here, which VB converts to an integer code by
                    ' rounding.
                    strMACAddress = strMACAddress + Chr(arrMAC(i) / (j / 2))
                Next
            Else
                strMACAddress = "1GS7K4U93RGB9RG6NM0Q"
            End If


        Catch ex As Exception
            strMACAddress = "1GS7K4U93RGB9RG6NM0Q"
        End Try
        Return Reformat(strMACAddress)
    End Function

    ' Return a hardware identifier 
    Private Function GetVolumeSerial(Optional ByVal strDriveLetter As String = "C") As String
        Dim strSerial As String = ""
        Try
            Dim disk As ManagementObject = New ManagementObject( _
                String.Format("win32_logicaldisk.deviceid=""{0}:""", strDriveLetter))
            disk.Get()
            strSerial = disk("VolumeSerialNumber").ToString + disk("Size").ToString()
        Catch e As Exception
            strSerial = "1GS7K4U93RGB9RG6NM0Q"
        End Try
        Return Reformat(strSerial)
    End Function

    ' Return Motherboard Serial Number for first motherboard assuming motherboard's serial number is available 

    Private Function GetMotherBoardID() As String
        Dim strSerialNumber As String = String.Empty
        Try
            Dim oQuery As SelectQuery = New SelectQuery("Win32_BaseBoard")
            Dim oSearcher As ManagementObjectSearcher = New ManagementObjectSearcher(oQuery)
            Dim oReturnCollection As ManagementObjectCollection = oSearcher.Get
            For Each oManagementObject In oReturnCollection
                strSerialNumber = oManagementObject("SerialNumber").ToString
            Next
        Catch ex As Exception
            Dim mainKey As RegistryKey = Registry.LocalMachine
            Dim subKey As RegistryKey = mainKey.OpenSubKey("HARDWARE\DESCRIPTION\System\BIOS", False)
            Try
                strSerialNumber = String.Empty
                strSerialNumber = subKey.GetValue("BaseBoardManufacturer").ToString + _
                        subKey.GetValue("BaseBoardProduct").ToString + _
                        subKey.GetValue("BaseBoardVersion").ToString + _
                        subKey.GetValue("SystemProductName").ToString + _
                         subKey.GetValue("BIOSVendor").ToString + _
                        subKey.GetValue("BIOSVersion").ToString
            Catch ex2 As Exception
                strSerialNumber = "1GS7K4U93RGB9RG6NM0Q"
            End Try
        End Try
        Return Reformat(strSerialNumber)
    End Function

    ' Get SID
    Private Function GetSID() As String
        Dim strSID As String = ""
        Try
            Dim objSID = System.Security.Principal.WindowsIdentity.GetCurrent
            Dim s As String = objSID.User.ToString
            Dim n As Integer = 0
            Dim i As Integer = 1
            Dim c As String
            ' GetChar is 1-based. Dashes are counted and dropped, and only characters between the
            ' 4th and 7th dash are kept: "S-1-5-21-111-222-333-1001" yields "111222333".
            For i = 1 To s.Length
                c = GetChar(s, i)
                If c = "-" Then
                    n = n + 1
                ElseIf n > 3 And n < 7 Then
                    strSID = strSID + c
                End If
            Next
        Catch ex As Exception
            strSID = "1GS7K4U93RGB9RG6NM0Q"
        End Try
        Return Reformat(strSID)

    End Function

    Private Function GetUserSID() As String
        Dim strSID As String = ""
        Try
            Dim objSID = System.Security.Principal.WindowsIdentity.GetCurrent
            Dim s As String = objSID.User.ToString
            Dim n As Integer = 0
            Dim i As Integer = 1
            Dim c As String
            For i = 1 To s.Length
                c = GetChar(s, i)
                ' The Continue skips the dash itself, so only characters after the 7th dash are
                ' kept: "S-1-5-21-111-222-333-1001" yields "1001".
                If c = "-" Then n = n + 1 : Continue For
                If n > 6 Then strSID = strSID + c
            Next
        Catch ex As Exception
            strSID = "1GS7K4U93RGB9RG6NM0Q"
        End Try
        Return Reformat(strSID)
    End Function


    Private Function GetWindowsID() As String
        Dim strWindowsID As String = ""
        Try
            Dim mainKey As RegistryKey = Registry.LocalMachine
            Dim subKey As RegistryKey = mainKey.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion", False)
            Try
                ' When the ProductId value is absent, ToString on Nothing throws and the inner
                ' handler substitutes the constant, which the Replace below leaves without dashes.
                strWindowsID = subKey.GetValue("ProductId").ToString
            Catch ex As Exception
                strWindowsID = "1GS7K4U93RGB9RG6NM0Q"
            End Try
            strWindowsID = strWindowsID.Replace("-", String.Empty)
        Catch ex As Exception
            strWindowsID = "1GS7K4U93RGB9RG6NM0Q"
        End Try
        Return Reformat(strWindowsID)
    End Function

    Private Function GetUID() As String
        Dim strLocalUID As String = "1GS7K4U93RGB9DG6LM0Q"
        ' The MD5 hex is upper-cased and then passed through Reformat, which leaves digits and A-F
        ' unchanged, so uid is 32 uppercase hex characters.
        Dim strUID As String = Reformat(MD5CalcString(cpu & hd & mb & ram & sid & wid & strLocalUID).ToUpper)
        Return strUID
    End Function

    Private Function GetUserUID() As String
        Dim strLocalUID As String = "1GS7K4U93RGB9DG6LM0Q"
        ' Same hash as GetUID with the account's trailing SID part (user) inserted, so it also
        ' varies per account on one machine.
        Dim strUID As String = Reformat(MD5CalcString(cpu & hd & mb & ram & sid & user & wid & strLocalUID).ToUpper)
        Return strUID
    End Function

    ''' <summary>
    ''' Maps each character code so that ASCII input comes out as digits and letters: codes below
    ''' 0x30 are raised by 0x30, codes 0x3A-0x40 and 0x5B-0x60 are raised by 10, and codes above
    ''' 0x7A are lowered by 5. For example "-" (0x2D) becomes 0x5D, then 0x67 "g"; ":" (0x3A)
    ''' becomes 0x44 "D".
    ''' </summary>
    Private Function Reformat(ByVal txt As String) As String
        Dim aStr As String = ""
        Dim na As Integer
        Try
            For i As Integer = 1 To txt.Length
                na = Asc(GetChar(txt, i))
                ' The checks below then apply to the raised value, which is why "-" goes through
                ' two shifts.
                If na < &H30 Then na = na + &H30
                If na > &H5A And na < &H61 Then
                    na = na + &HA
                ElseIf na > &H39 And na < &H41 Then
                    na = na + &HA
                ElseIf na > &H7A Then
                    na = na - &H5
                End If
                aStr += Chr(na)
            Next
        Catch ex As Exception
            ' A Nothing argument makes txt.Length throw, so the whole result becomes this
            ' constant.
            aStr = "1GS7K4U93RGB9DG6LM0QD84LS9G7Q0VJ"
        End Try
        Return aStr
    End Function

    'MD5 for VB.NET 
    Private Function MD5CalcString(ByVal strData As String) As String
        Try
            Dim objMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim arrData() As Byte
            Dim arrHash() As Byte
            ' First convert the string to bytes (using UTF8 encoding for unicode characters)
            arrData = System.Text.Encoding.UTF8.GetBytes(strData)
            ' Hash contents of this byte array
            arrHash = objMD5.ComputeHash(arrData)
            objMD5 = Nothing
            ' Convert the byte array to hexadecimal string prior to
            ' returning to caller
            Return ByteArrayToString(arrHash)
        Catch ex As Exception
            Return "1GS7K4U93RGB9DG6LM0QD84LS9G7Q0VJ"
        End Try
    End Function

    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Try
            Dim sb As New System.Text.StringBuilder(arrInput.Length)
            For i As Integer = 0 To arrInput.Length - 1
                ' "X2" writes each byte as two hex digits, so a 16-byte MD5 hash gives 32
                ' characters, lowercased on return.
                sb.Append(arrInput(i).ToString("X2"))
            Next i
            Return sb.ToString().ToLower()
        Catch ex As Exception
            Return "1GS7K4U93RGB9DG6LM0QD84LS9G7Q0VJ"
        End Try
    End Function

End Class
