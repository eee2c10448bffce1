Option Strict Off
Option Explicit On
''' <summary>
''' A network packet as bytes, read and written in network byte order (big-endian): the NTP
''' time check builds its request and reads the reply through it.
''' </summary>
Friend Class NetDataClass
    Private data() As Byte

    ''' <summary>A zeroed packet of the given length.</summary>
    Public Sub New(ByVal size As Integer)
        ReDim data(size - 1)
    End Sub

    ''' <summary>Wraps a received packet.</summary>
    Public Sub New(ByVal bytes() As Byte)
        data = bytes
    End Sub

    Public Property ByteData() As Byte()
        Get
            Return data
        End Get
        Set(ByVal value As Byte())
            data = value
        End Set
    End Property

    Private Function UInt32At(ByVal offset As Integer) As UInteger
        Return (CUInt(data(offset)) << 24) Or (CUInt(data(offset + 1)) << 16) Or (CUInt(data(offset + 2)) << 8) Or CUInt(data(offset + 3))
    End Function

    ''' <summary>An unsigned 32.32 fixed-point number of 8 bytes: NTP's seconds since 1900.</summary>
    Public Property Ufp64Data(ByVal offset As Integer) As Double
        Get
            Return UInt32At(offset) + UInt32At(offset + 4) / 4294967296.0
        End Get
        Set(ByVal value As Double)
            Dim seconds As ULong = CULng(Math.Floor(value))
            Dim fraction As ULong = CULng(Math.Floor((value - Math.Floor(value)) * 4294967296.0))
            Dim whole As ULong = (seconds << 32) Or (fraction And &HFFFFFFFFUL)
            For i = 0 To 7
                data(offset + i) = CByte((whole >> (56 - 8 * i)) And &HFFUL)
            Next
        End Set
    End Property

    ''' <summary>An unsigned 16.16 fixed-point number of 4 bytes.</summary>
    Public ReadOnly Property Ufp32Data(ByVal offset As Integer) As Double
        Get
            Return UInt32At(offset) / 65536.0
        End Get
    End Property

    ''' <summary>A signed 16.16 fixed-point number of 4 bytes.</summary>
    Public ReadOnly Property Sfp32Data(ByVal offset As Integer) As Double
        Get
            Return BitConverter.ToInt32(BitConverter.GetBytes(UInt32At(offset)), 0) / 65536.0
        End Get
    End Property

    ''' <summary>Four bytes as ASCII text, trailing NULs left off.</summary>
    Public ReadOnly Property TextData(ByVal offset As Integer) As String
        Get
            Return System.Text.Encoding.ASCII.GetString(data, offset, 4).TrimEnd(Chr(0))
        End Get
    End Property

    ''' <summary>Four bytes as an IPv4 address.</summary>
    Public ReadOnly Property IPAddressData(ByVal offset As Integer) As System.Net.IPAddress
        Get
            Return New System.Net.IPAddress(New Byte() {data(offset), data(offset + 1), data(offset + 2), data(offset + 3)})
        End Get
    End Property
End Class
