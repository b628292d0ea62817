''' <summary>
''' Holds seven values for one track in private fields behind public properties that store and
''' return them unchanged, with no validation; every field is a String and starts as Nothing until
''' assigned.
''' </summary>
Public Class clsM3Utrack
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
    ''' StartTime and EndTime are separate text values; nothing here checks that the end comes after
    ''' the start or converts either to a time.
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
    Private _EndTime As String
    Public Property EndTime() As String
        Get
            Return _EndTime
        End Get
        Set(ByVal value As String)
            _EndTime = value
        End Set
    End Property
    ''' <summary>
    ''' FileName and FolderName are kept apart and never combined here, so building a full path is
    ''' left to callers.
    ''' </summary>
    Private _FileName As String
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property
    Private _FolderName As String
    Public Property FolderName() As String
        Get
            Return _FolderName
        End Get
        Set(ByVal value As String)
            _FolderName = value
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
    Private _Artist As String
    Public Property Artist() As String
        Get
            Return _Artist
        End Get
        Set(ByVal value As String)
            _Artist = value
        End Set
    End Property
End Class
