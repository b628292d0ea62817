''' <summary>
''' Holds the details of one audio stream as plain values. Every property reads and writes its own
''' private field, with no parsing, validation or conversion. StreamNo, VideoCount and isSubStream
''' are numbers or flags; everything else is kept as text, so values such as sampling rate or bit
''' depth stay in whatever form the caller stored them. Callers set each value and read it back
''' unchanged.
''' </summary>
Public Class clsAudioStream
    ''' <summary>
    ''' No initializer, so a new instance reports stream number 0 until a caller sets it, the same
    ''' starting value that VideoCount is given explicitly.
    ''' </summary>
    Private mStreamNo As Integer
    Private mVideoCount As Integer = 0
    ''' <summary>
    ''' Text fields start as an empty string, so an unset value reads back as "" rather than
    ''' Nothing. None of the setters check their input, so a caller can still store Nothing.
    ''' </summary>
    Private mStreamInfo As String = ""
    Private mCodecID As String = ""
    Private mFormat As String = ""
    Private mFormatProfile As String = ""
    Private mBitDepth As String = ""
    Private mSamplingRate As String = ""
    Private mChannels As String = ""
    Private mChannelPositions As String = ""
    Private mCompressionMode As String = ""
    ''' <summary>
    ''' Starts False, so a stream counts as not being a substream until a caller sets this.
    ''' </summary>
    Private mIsSubStream As Boolean = False
    Private mEncodingCode As String = ""
    Private mDialNorm As String = ""

    ''' <summary>
    ''' Getters return the stored field as is, so two reads with no set in between always give the
    ''' same value.
    ''' </summary>
    Public Property StreamNo As Integer
        Get
            Return mStreamNo
        End Get
        Set(value As Integer)
            mStreamNo = value
        End Set
    End Property
    Public Property VideoCount As Integer
        Get
            Return mVideoCount
        End Get
        Set(value As Integer)
            mVideoCount = value
        End Set
    End Property
    Public Property StreamInfo As String
        Get
            Return mStreamInfo
        End Get
        Set(value As String)
            mStreamInfo = value
        End Set
    End Property
    Public Property CodecID As String
        Get
            Return mCodecID
        End Get
        Set(value As String)
            mCodecID = value
        End Set
    End Property
    Public Property Format As String
        Get
            Return mFormat
        End Get
        Set(value As String)
            mFormat = value
        End Set
    End Property
    Public Property FormatProfile As String
        Get
            Return mFormatProfile
        End Get
        Set(value As String)
            mFormatProfile = value
        End Set
    End Property
    Public Property BitDepth As String
        Get
            Return mBitDepth
        End Get
        Set(value As String)
            mBitDepth = value
        End Set
    End Property
    Public Property SamplingRate As String
        Get
            Return mSamplingRate
        End Get
        Set(value As String)
            mSamplingRate = value
        End Set
    End Property
    Public Property Channels As String
        Get
            Return mChannels
        End Get
        Set(value As String)
            mChannels = value
        End Set
    End Property
    Public Property ChannelPositions As String
        Get
            Return mChannelPositions
        End Get
        Set(value As String)
            mChannelPositions = value
        End Set
    End Property
    Public Property CompressionMode As String
        Get
            Return mCompressionMode
        End Get
        Set(value As String)
            mCompressionMode = value
        End Set
    End Property
    Public Property isSubStream As Boolean
        Get
            Return mIsSubStream
        End Get
        Set(value As Boolean)
            mIsSubStream = value
        End Set
    End Property
    Public Property EncodingCode As String
        Get
            Return mEncodingCode
        End Get
        Set(value As String)
            mEncodingCode = value
        End Set
    End Property
    Public Property DialNorm As String
        Get
            Return mDialNorm
        End Get
        Set(value As String)
            mDialNorm = value
        End Set
    End Property
End Class
