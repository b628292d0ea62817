''' <summary>
''' Holds six values for one track in private fields behind public properties that read and write
''' them unchanged, with no validation, parsing or defaults, so each String property starts as
''' Nothing and Duration as 0 until assigned.
''' </summary>
Public Class clsCUETrack
    Private _TrackName As String
    Public Property TrackName() As String
        Get
            Return _TrackName
        End Get
        Set(ByVal value As String)
            _TrackName = value
        End Set
    End Property

    ''' <summary>
    ''' The start time is stored as text exactly as assigned; any parsing into a time value is left
    ''' to callers.
    ''' </summary>
    Private _StartTime As String
    Public Property StartTime() As String
        Get
            Return _StartTime
        End Get
        Set(ByVal value As String)
            _StartTime = value
        End Set
    End Property

    Private _FileName As String
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property
    Private _PlayTimeSecs As String
    Public Property PlayTimeSecs() As String
        Get
            Return _PlayTimeSecs
        End Get
        Set(ByVal value As String)
            _PlayTimeSecs = value
        End Set
    End Property
    ''' <summary>
    ''' Duration is the only numeric field here, while PlayTimeSecs stays text, so comparing the two
    ''' needs a conversion.
    ''' </summary>
    Private _Duration As Single
    Public Property Duration() As Single
        Get
            Return _Duration
        End Get
        Set(ByVal value As Single)
            _Duration = value
        End Set
    End Property
    Private _Artist As String
    Public Property Artist() As String
        Get
            Return _Artist
        End Get
        Set(value As String)
            _Artist = value
        End Set
    End Property
End Class
