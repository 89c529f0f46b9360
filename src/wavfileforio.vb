' Loads a WAV file whose header follows the 44-byte canonical layout, keeps the header fields and
' the sample bytes in memory, and can write them back out. Read fills the fields from fixed header
' offsets and then reads the data chunk. The path constructor calls Read and discards its Boolean
' result, so a failed load leaves the fields at their defaults. GetByteFromSample reads one
' unsigned 8-bit value per sample and channel from the loaded data. Save rebuilds the header from
' the current field values rather than from the bytes read, while getSummary needs Read to have
' stored the raw header.
Imports System.IO
Imports System.Text

Public Class WavFileForIO

    Public myPath As String = ""
    Public myFormat As Short
    Public myChannels As Short
    Public mySampleRate As Integer
    Public myByteRate As Integer
    Public myBlockAlign As Short
    Public myBitsPerSample As Short
    Public myDataSize As Integer
    ''' <summary>
    ''' Holds the raw 44 bytes from the last Read, and Save never updates it.
    ''' </summary>
    Public myHeader() As Byte
    Public myData() As Byte

    Property Path() As String
        Get
            Return myPath
        End Get
        Set(ByVal value As String)
            myPath = value
        End Set
    End Property

    Property Format() As Short
        Get
            Return myFormat
        End Get
        Set(ByVal value As Short)
            myFormat = value
        End Set
    End Property

    Property Channels() As Short
        Get
            Return myChannels
        End Get
        Set(ByVal value As Short)
            myChannels = value
        End Set
    End Property

    Property SampleRate() As Integer
        Get
            Return mySampleRate
        End Get
        Set(ByVal value As Integer)
            mySampleRate = value
        End Set
    End Property

    Property ByteRate() As Integer
        Get
            Return myByteRate
        End Get
        Set(ByVal value As Integer)
            myByteRate = value
        End Set
    End Property

    Property BlockAlign() As Short
        Get
            Return myBlockAlign
        End Get
        Set(ByVal value As Short)
            myBlockAlign = value
        End Set
    End Property

    Property BitsPerSample() As Short
        Get
            Return myBitsPerSample
        End Get
        Set(ByVal value As Short)
            myBitsPerSample = value
        End Set
    End Property

    ReadOnly Property DataSize() As Integer
        Get
            Return myDataSize
        End Get
    End Property

    Property Data() As Byte()
        Get
            Return myData
        End Get
        Set(ByVal value As Byte())
            myData = value
            ' Tying DataSize to the array here makes the sizes Save writes match the bytes it
            ' writes.
            myDataSize = myData.Length
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal newPath As String)
        myPath = newPath
        Read()
    End Sub

    Public Function Read() As Boolean
        If myPath.Length = 0 Then Return False
        If Not File.Exists(myPath) Then Return False
        Dim info As New IO.FileInfo(myPath)
        Using reader As IO.FileStream = info.OpenRead()
            Dim size As Long = reader.Length
            ' Files shorter than the 44-byte header are rejected before any read.
            If size < 44 Then Return False
            ' read header
            Dim header(43) As Byte
            Try
                reader.Read(header, 0, 44)
                myHeader = header
                ' These offsets follow the canonical layout, where the format chunk is 16 bytes
                ' and the data chunk follows at once, leaving its size at offset 40.
                myFormat = BitConverter.ToInt16(header, 20)
                myChannels = BitConverter.ToInt16(header, 22)
                mySampleRate = BitConverter.ToInt32(header, 24)
                myByteRate = BitConverter.ToInt32(header, 28)
                myBlockAlign = BitConverter.ToInt16(header, 32)
                myBitsPerSample = BitConverter.ToInt16(header, 34)
                myDataSize = BitConverter.ToInt32(header, 40)
            Catch ex As Exception
                Return False
            End Try
            If myDataSize = 0 Then Return False
            If myDataSize < 0 Then Return False
            ' The declared size is clamped to what the file holds, so a 1,044-byte file declaring
            ' 2,000 data bytes reads 1,000.
            If myDataSize > size - 44 Then myDataSize = CInt(size - 44)
            ' read data
            Dim data(myDataSize - 1) As Byte
            Try
                reader.Read(data, 0, myDataSize)
                myData = data
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Using
    End Function

    Public Function GetByteFromSample(ByVal SampleNumber As Long, ByVal channel As Long) As Byte
        Dim datapos As Long
        Select Case myBitsPerSample
            Case 8
                ' Eight-bit samples are interleaved one byte per channel, so stereo sample 10 on
                ' channel 1 sits at 21. Positions past the end give 0 instead of throwing.
                datapos = channel + myChannels * SampleNumber
                If datapos < myData.Length Then
                    Return myData(datapos)
                Else
                    Return 0
                End If
            Case 16
                ' BlockAlign is the size of one sample of all channels, e.g. 4 for 16-bit stereo.
                datapos = channel * 2 + BlockAlign * SampleNumber + 1
                ' The + 1 picks the high byte of the little-endian 16-bit sample, and flipping its
                ' top bit turns signed into unsigned 8-bit: 0x00 becomes 128 and 0xFF, which is
                ' minus one, becomes 127.
                If datapos < myData.Length Then
                    Dim tmp As Integer = myData(datapos)
                    If tmp > 127 Then
                        Return tmp - 128
                    Else
                        Return tmp + 128
                    End If
                Else : Return 0
                End If
            ' Other bit depths are not decoded and always give 0.
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Writes a fresh header from the fields followed by Data, which must already be set by Read or
    ''' by the property, and replaces any existing file at myPath.
    ''' </summary>
    Public Sub Save()
        ' create new header
        Dim myBuffer(43) As Byte
        ' The stream writes straight into myBuffer, so the header is complete in that array after
        ' the writes below.
        Dim MemStr As New IO.MemoryStream(myBuffer, 0, 44, True)
        ' fill header info
        Dim encoder As New System.Text.UTF8Encoding
        MemStr.Write(encoder.GetBytes("RIFF"), 0, 4)
        ' ChunkSize counts everything after its own 8 bytes, which is the 36 remaining header
        ' bytes plus the data.
        MemStr.Write(BitConverter.GetBytes(myDataSize + 36), 0, 4)
        MemStr.Write(encoder.GetBytes("WAVE"), 0, 4)
        MemStr.Write(encoder.GetBytes("fmt "), 0, 4)
        ' The format chunk size is fixed at 16, matching the layout whose offsets Read assumes.
        MemStr.Write(BitConverter.GetBytes(16), 0, 4)
        MemStr.Write(BitConverter.GetBytes(myFormat), 0, 2)
        MemStr.Write(BitConverter.GetBytes(myChannels), 0, 2)
        MemStr.Write(BitConverter.GetBytes(mySampleRate), 0, 4)
        MemStr.Write(BitConverter.GetBytes(myByteRate), 0, 4)
        MemStr.Write(BitConverter.GetBytes(myBlockAlign), 0, 2)
        MemStr.Write(BitConverter.GetBytes(myBitsPerSample), 0, 2)
        MemStr.Write(encoder.GetBytes("data"), 0, 4)
        MemStr.Write(BitConverter.GetBytes(myDataSize), 0, 4)
        ' create file
        Dim myWriter As New IO.FileStream(myPath, IO.FileMode.Create)
        ' write header
        myWriter.Write(myBuffer, 0, myBuffer.Length)
        ' write data
        myWriter.Write(Data, 0, Data.Length)
        ' close file
        myWriter.Close()
    End Sub

    Public Function getSummary() As String
        Dim out As String = ""
        Dim encoder As New System.Text.UTF8Encoding
        ' The first five lines and SubChunk2ID come from the raw header read from disk, while the
        ' rest show the current fields, so the two can disagree once the properties have been
        ' changed.
        out = out & "0" & vbTab & ": ChunkID       = " & encoder.GetString(myHeader, 0, 4) & vbCrLf
        out = out & "4" & vbTab & ": ChunkSize     = " & BitConverter.ToInt32(myHeader, 4) & vbCrLf
        out = out & "8" & vbTab & ": Format        = " & encoder.GetString(myHeader, 8, 4) & vbCrLf
        out = out & "12" & vbTab & ": SubChunk1ID   = " & encoder.GetString(myHeader, 12, 4) & vbCrLf
        out = out & "16" & vbTab & ": SubChunk1Size = " & BitConverter.ToInt32(myHeader, 16) & vbCrLf
        out = out & "20" & vbTab & ": Format        = " & myFormat & vbCrLf
        out = out & "22" & vbTab & ": Channels      = " & myChannels & vbCrLf
        out = out & "24" & vbTab & ": SampleRate    = " & mySampleRate & vbCrLf
        out = out & "28" & vbTab & ": ByteRate      = " & myByteRate & vbCrLf
        out = out & "32" & vbTab & ": BlockAlign    = " & myBlockAlign & vbCrLf
        out = out & "34" & vbTab & ": BitsPerSample = " & myBitsPerSample & vbCrLf
        out = out & "36" & vbTab & ": SubChunk2ID   = " & encoder.GetString(myHeader, 36, 4) & vbCrLf
        out = out & "40" & vbTab & ": Data Size     = " & myDataSize & vbCrLf & vbCrLf
        Return out
    End Function

End Class
