' Holds the metadata for one archive entry: its name, name length, uncompressed and compressed
' sizes, a 16-byte CRC buffer and a packed DOS timestamp. Size, CRC and time setters are Friend,
' so only code in the same assembly fills them in. The modification date is not stored separately;
' it is packed into and unpacked from the 32-bit DOS time value.
Namespace Compression
''' <summary>
''' An entry in a ZipFile
''' </summary>
Public Class clsZIPFileEntry

    Private mnSize As Integer
    Private mnCompressedSize As Integer
    Private mnDosTime As Integer
    Private mnNameLength As Short
    Private mnCrc As Byte()
    Private msName As String


    ''' <summary>
    ''' Creates a new entry
    ''' </summary>
    ''' <param name="sName">Name of the Entry</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sName As String)
        If sName Is Nothing Then
            Throw New ArgumentNullException()
        Else
            ' Sets the DOS time field through the date setter, so a new entry is stamped with the
            ' current local time.
            dtModifiedDateTime = Date.Now
            msName = sName
            ' The stored length counts characters, which the archive offset arithmetic adds
            ' directly as bytes.
            mnNameLength = sName.Length
            mnSize = 0
            mnCompressedSize = 0
            ' New Byte(15) creates 16 bytes, and that length is enforced by the nCrc setter.
            mnCrc = New Byte(15) {}

        End If

    End Sub

#Region "Properties"

    Public ReadOnly Property sName() As String
        Get
            Return msName
        End Get
    End Property

    Public ReadOnly Property nNameLength() As Short
        Get
            Return mnNameLength
        End Get
    End Property

    Public Property nDosTime() As Integer
        Get
            Return mnDosTime
        End Get
        Friend Set(ByVal value As Integer)
            mnDosTime = value
        End Set
    End Property

    ''' <summary>
    ''' Bits 0-4 hold seconds divided by 2, bits 5-10 minutes, 11-15 hours, 16-20 day, 21-24 month
    ''' and 25-31 years since 1980.
    ''' </summary>
    Public Property dtModifiedDateTime() As Date
        Get
            'Seconds 0-29 (so multiply by 2 to get actual Seconds)
            Dim nSecond As Integer = 2 * (mnDosTime And &H1F)
            'Minutes 0-59
            Dim nMinute As Integer = (mnDosTime >> 5) And &H3F
            'Hour 0 - 23
            Dim nHour As Integer = (mnDosTime >> 11) And &H1F
            'Day 1-31
            Dim nDay As Integer = (mnDosTime >> 16) And &H1F
            'Month 1-12
            Dim nMonth As Integer = (mnDosTime >> 21) And &HF
            'Year
            Dim nYear As Integer = ((mnDosTime >> 25) And &H7F) + 1980
            'Create new DateTime Object
            Return New DateTime(nYear, nMonth, nDay, nHour, nMinute, nSecond)

        End Get
        Friend Set(ByVal value As Date)
            ' Shifts bind tighter than Or, so each field lands in its own bits; for 2021-03-07
            ' 14:35:21 the year field is 41, the seconds field 21 >> 1 = 10, and the getter
            ' returns 20 seconds, so odd seconds are lost.
            nDosTime = ((value.Year - 1980) And &H7F) << 25 Or _
                        value.Month << 21 Or _
                        value.Day << 16 Or _
                        value.Hour << 11 Or _
                        value.Minute << 5 Or _
                        value.Second >> 1

        End Set
    End Property

    Public Property nSize() As Integer
        Get
            Return mnSize
        End Get
        Friend Set(ByVal value As Integer)
            If value > Integer.MaxValue Then Throw New ArgumentOutOfRangeException()
            mnSize = value

        End Set
    End Property

    Public Property nCompressedSize() As Integer
        Get
            Return mnCompressedSize
        End Get
        Friend Set(ByVal value As Integer)
            If value > Integer.MaxValue Then Throw New ArgumentOutOfRangeException()
            mnCompressedSize = value

        End Set
    End Property

    Public Property nCrc() As Byte()
        Get
            Return mnCrc
        End Get
        Friend Set(ByVal value As Byte())
            ' The replacement array must have the same length as the current one, which is 16 for
            ' a new entry.
            If Not value.Length = mnCrc.Length Then Throw New ArgumentOutOfRangeException()
            mnCrc = value

        End Set
    End Property

#End Region

End Class
End Namespace
