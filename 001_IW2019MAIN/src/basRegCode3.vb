' Builds a five-field, colon-joined record (version, creation day, random hex ID, network MAC,
' order number), keeps it in a registry value under LOCAL_MACHINE, and returns it in a reversible
' XOR-and-percent-escaped form for use in URLs. The first RegistryRead loads and decodes the
' stored value, fills the missing fields, recomputes the order number, and writes back only if the
' text changed. It then starts a background thread to fill the MAC when that field is empty. Later
' calls serialize the in-memory fields in m_Str without touching the registry. m_Str_Org holds the
' last text read or written, so that RegistryWrite can skip unchanged writes.
Imports System.Net.NetworkInformation

Module basRegCode3

    Const VERSION = "1"

    Const FIELD_COUNT = 5
    Const REGISTRY_VALUE = "RegCode3"
    Const RND_LEN = 6

    Const IDX_VERSION = 0
    Const IDX_CREATEDATE = 1
    Const IDX_RND = 2
    Const IDX_MAC = 3
    Const IDX_ORDERNO = 4

    Private m_Str() As String = Nothing
    Private m_Str_Org As String = Nothing

    ''' <summary>
    ''' Each character is XORed with the byte at its position modulo the array length, both when
    ''' encoding and when decoding, so the two directions must use the same array.
    ''' </summary>
    Private skey() As Byte = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16}

    Friend Sub Init()
        Try
            RegistryRead()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty string if reading or encoding throws.
    ''' </summary>
    Friend Function GetIdHttp() As String
        Try
            Return HttpEncodeV1(RegistryRead())
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function RegistryRead() As String
        Dim s As String

        ' Only the first call reaches the registry. RegistryWrite always leaves m_Str_Org
        ' non-Nothing, so later calls skip this block.
        If m_Str_Org Is Nothing Then
            s = REG_GetString(HKey.LOCAL_MACHINE, "SOFTWARE\lorsanex.com\Import Wizard 2019", REGISTRY_VALUE)
            m_Str_Org = HttpDecodeV1(s)
            ' On a missing or unrecognised value, processing starts from five Nothing fields. In
            ' VB, Nothing = "" is True, so the checks below fill them.
            If Str_Deserialize(m_Str_Org) = False Then ReDim m_Str(FIELD_COUNT - 1)

            ' Forcing the version to "1" keeps the record acceptable to Str_Deserialize on the
            ' next start.
            m_Str(IDX_VERSION) = VERSION
            If m_Str(IDX_CREATEDATE) = "" Then m_Str(IDX_CREATEDATE) = GenerateCreateDate()
            If m_Str(IDX_RND) = "" Then m_Str(IDX_RND) = GenerateRandomId()

            ' The creation day and random ID persist once set, but the order number is recomputed
            ' on every first read.
            m_Str(IDX_ORDERNO) = GenerateOrderNo()

            ' The record is written before the MAC thread starts. That thread writes again once
            ' the MAC is known.
            RegistryWrite()
            If m_Str(IDX_MAC) = "" Then
                SetMac_background()
            End If
        End If

        RegistryRead = Str_Serialize()
    End Function
    Private Sub RegistryWrite()
        Dim s As String

        s = Str_Serialize()

        If m_Str_Org = s Then Exit Sub

        REG_SetString(HKey.LOCAL_MACHINE, "SOFTWARE\lorsanex.com\Import Wizard 2019", REGISTRY_VALUE, HttpEncodeV1(s))
        m_Str_Org = s
    End Sub

    Private Function Str_Serialize() As String
        Return String.Join(":", m_Str)
    End Function
    Private Function Str_Deserialize(ByVal s As String) As Boolean
        If s Is Nothing Then Return False
        If s.Length < 2 Then Return False

        ' Accepts only text beginning "1:", which matches VERSION and the separator used by
        ' Str_Serialize.
        If s(0) <> "1" Then Return False
        If s(1) <> ":" Then Return False
        m_Str = s.Split(":"c)
        If m_Str.Length <> FIELD_COUNT Then
            ' Pads or truncates to five fields. For example, "1:a:b" gains two Nothing fields and
            ' reserializes as "1:a:b::". Storing that text in m_Str_Org means the padding alone
            ' does not trigger a write.
            ReDim Preserve m_Str(FIELD_COUNT - 1)
            m_Str_Org = Str_Serialize()
        End If
        Return True
    End Function

    Private Function GenerateCreateDate() As String
        ' Two-digit year, then month and day of the local clock.
        Return Format(Now, "yyMMdd")
    End Function
    Private Function GenerateRandomId() As String
        Randomize()

        ' Rnd is in [0,1), so the value is 1 to 16777215, giving 1 to 6 hex digits without zero
        ' padding. For example, Rnd 0.0001 gives Int(1677.72) + 1 = 1678, which becomes "68E".
        Return Hex(Int(Rnd() * (16 ^ 6 - 1)) + 1)
    End Function

    Private Function GenerateOrderNo() As String
        Dim SN As String = Nothing
        Try
            ' Unregistered yields Nothing, which becomes an empty field. If the lookup throws, SN
            ' is left at "-1".
            If LIC_Reg <> eRegistered.FALSE Then
                SN = "-1"
                SN = reggen3_Orderno(LIC_RegStr)
            End If

        Catch ex As Exception

        End Try
        Return SN
    End Function

    Private Sub SetMac_background()
        Dim t As New Threading.Thread(AddressOf SetMac_background2)
        ' As a background thread, it cannot keep the process alive at exit.
        t.IsBackground = True
        t.Start()
    End Sub
    Private Sub SetMac_background2()
        m_Str(IDX_MAC) = GetNetworkMAC()
        RegistryWrite()
    End Sub
    ''' <summary>
    ''' Scores each adapter as its speed (or 1 when unknown), multiplied by 100 for each of DNS,
    ''' gateway and unicast addresses present. The highest score wins, and ties keep the first
    ''' adapter. A 1 Gbps adapter without a gateway scores 1e13, so it loses to a 100 Mbps adapter
    ''' with all three (1e14).
    ''' </summary>
    Private Function GetNetworkMAC() As String
        Dim speed As Double
        Dim max_speed As Double
        Dim max_macid As String = Nothing

        max_speed = 0
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
            Dim macid As String
            macid = nic.GetPhysicalAddress.ToString
            If macid = "" Then Continue For

            speed = nic.Speed
            If speed <= 0 Then speed = 1

            If nic.GetIPProperties.DnsAddresses.Count > 0 Then speed *= 100
            If nic.GetIPProperties.GatewayAddresses.Count > 0 Then speed *= 100
            If nic.GetIPProperties.UnicastAddresses.Count > 0 Then speed *= 100

            If max_speed < speed Then
                max_speed = speed
                max_macid = macid
            End If
        Next nic

        ' Nothing when no adapter has an address. The field then stays empty and is retried on the
        ' next start.
        Return max_macid
    End Function

#Region "http encoding"

    Private Function HttpEncodeV1(ByVal s As String) As String
        '#%&+ und Leerzeichen bei Verwendung innerhalb von url codieren
        Dim i As Integer
        Dim s1 As String
        Dim s2 As String

        If s Is Nothing Then Return Nothing

        s2 = ""
        For i = 0 To s.Length - 1
            ' The escaping below runs after the XOR, so it applies to the XORed characters.
            s1 = Chr(Asc(s(i)) Xor skey(i Mod skey.Length))

            Select Case s1
                Case "#"
                    s1 = "%23"
                Case "%"
                    s1 = "%25"
                Case "+"
                    s1 = "%2B"
                Case "&"
                    s1 = "%26"
                Case " "
                    s1 = "%20"
            End Select
            s2 &= s1
        Next i
        Return s2
    End Function
    ''' <summary>
    ''' Reverses HttpEncodeV1 in the opposite order: first undo the percent escapes, then XOR.
    ''' </summary>
    Private Function HttpDecodeV1(ByVal s As String) As String
        Dim i As Integer
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim b As Byte

        If s Is Nothing Then Return Nothing

        s2 = ""
        s3 = ""

        i = 0
        While i < s.Length
            s1 = s(i)
            If s1 = "%" Then
                ' A "%" needs two following characters. Otherwise it is kept as a literal
                ' character.
                If i + 3 <= s.Length Then
                    If TryParseByte(s.Substring(i + 1, 2), b) Then
                        s3 &= Chr(b)
                    End If
                    ' An unparseable escape such as "%zz" is dropped, but its three characters are
                    ' still consumed.
                    i += 3
                    Continue While
                End If
            End If
            s3 &= s1
            i += 1
        End While

        s = s3

        ' With the escapes undone, each character is back at its position from before escaping, so
        ' the key index lines up with the encoder.
        For i = 0 To s.Length - 1
            s1 = Chr(Asc(s(i)) Xor skey(i Mod skey.Length))
            s2 &= s1
        Next i
        Return s2
    End Function
    Private Function TryParseByte(ByVal hexstr As String, ByRef b As Byte) As Boolean
        Try
            ' "&H" makes CByte read hex, so "2B" gives 43. Anything above FF, or any non-hex text,
            ' throws and yields False.
            b = CByte("&H" & hexstr)
            TryParseByte = True
        Catch ex As Exception
            TryParseByte = False
        End Try
    End Function
#End Region

End Module
