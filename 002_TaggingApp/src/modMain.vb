''' <summary>
''' Data holders for MusicBrainz lookups and the tags edited from them. ArtistMBInfo keeps one
''' artist search result and formats it as a single display row. clsMusicBrainzRelease holds
''' album-level fields and raises PropertyChanged from each setter so that bound controls refresh.
''' Its Discs list holds clsDisc entries, and each clsDisc holds its own list of clsTrack.
''' CustomListItem pairs a display string with an arbitrary object.
''' </summary>
Public Class ArtistMBInfo

    Private _ArtistName As String = ""
    Private _ArtistID As String = ""
    Private _Country As String = ""
    Private _Disambiguation As String = ""

    ''' <summary>
    ''' The parameters arrive as name, country, disambiguation, ID, which is not the order the
    ''' fields are declared in, so callers must pass the ID last.
    ''' </summary>
    Public Sub New(pArtistName As String, pCountry As String, pDisambiguation As String, pArtistID As String)
        _ArtistName = pArtistName
        _Country = pCountry
        _Disambiguation = pDisambiguation
        _ArtistID = pArtistID
    End Sub

    ''' <summary>
    ''' Builds one row from three fields passed through FixedLengthString with widths 30, 4 and 40.
    ''' Country and disambiguation are trimmed before sizing, so the columns depend only on the
    ''' widths given. The ID is left out of the row, so callers read it from ArtistID.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return $"{FixedLengthString(_ArtistName, 30)} | {FixedLengthString(_Country.Trim, 4)}{FixedLengthString(_Disambiguation.Trim, 40)}"

    End Function

    Public ReadOnly Property ArtistName As String
        Get
            Return _ArtistName
        End Get
    End Property

    Public ReadOnly Property ArtistID As String
        Get
            Return _ArtistID
        End Get
    End Property

    Public ReadOnly Property Country As String
        Get
            Return _Country
        End Get
    End Property

    Public ReadOnly Property Disambiguation As String
        Get
            Return _Disambiguation
        End Get
    End Property

End Class
Public Class clsMusicBrainzRelease
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private mDiscs As List(Of clsDisc) = New List(Of clsDisc)
    Private mAlbumArtist As String

    Private mAlbumName As String
    Private mYear As String
    Private mYearFirst As String
    Private mGenre As String
    Private mComment As String = ""
    Private mReleaseGroupID As String
    Private mReleaseID As String
    Private mArtistID As String
    Private mAlbumArtistID As String

    Private mFornat As String
    Private mCovertArt As System.Drawing.Image = Nothing
    Private mDiscArt As System.Drawing.Image = Nothing

    ''' <summary>
    ''' CallerMemberName would supply the calling member's name, but every setter here passes its
    ''' name explicitly. Each name must match the property name exactly, or bindings will not see
    ''' the change.
    ''' </summary>
    Private Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Public Property AlbumArtist As String
        Get
            Return mAlbumArtist
        End Get
        Set(value As String)
            mAlbumArtist = value
            ' The event fires on every assignment, even when the new value equals the old one.
            NotifyPropertyChanged("AlbumArtist")
        End Set
    End Property

    Public Property AlbumName As String
        Get
            Return mAlbumName
        End Get
        Set(value As String)
            mAlbumName = value
            NotifyPropertyChanged("AlbumName")
        End Set
    End Property

    Public Property Year As String
        Get
            Return mYear
        End Get
        Set(value As String)
            mYear = value
            NotifyPropertyChanged("Year")
        End Set
    End Property

    Public Property YearFirst As String
        Get
            Return mYearFirst
        End Get
        Set(value As String)
            mYearFirst = value
            NotifyPropertyChanged("YearFirst")
        End Set
    End Property

    Public Property Genre As String
        Get
            Return mGenre
        End Get
        Set(value As String)
            mGenre = value
            NotifyPropertyChanged("Genre")
        End Set
    End Property
    Public Property Comment As String
        Get
            Return mComment
        End Get
        Set(value As String)
            mComment = value
            NotifyPropertyChanged("Comment")
        End Set
    End Property

    Public Property Musicbrainz_ReleaseGroupID As String
        Get
            Return mReleaseGroupID
        End Get
        Set(value As String)
            mReleaseGroupID = value
            NotifyPropertyChanged("Musicbrainz_ReleaseGroupID")
        End Set
    End Property

    Public Property Musicbrainz_ReleaseID As String
        Get
            Return mReleaseID
        End Get
        Set(value As String)
            mReleaseID = value
            NotifyPropertyChanged("Musicbrainz_ReleaseID")
        End Set
    End Property

    Public Property Musicbrainz_ArtistID As String
        Get
            Return mArtistID
        End Get
        Set(value As String)
            mArtistID = value
            NotifyPropertyChanged("Musicbrainz_ArtistID")
        End Set
    End Property

    Public Property Musicbrainz_AlbumArtistID As String
        Get
            Return mAlbumArtistID
        End Get
        Set(value As String)
            mAlbumArtistID = value
            NotifyPropertyChanged("Musicbrainz_AlbumArtistID")
        End Set
    End Property

    Public Property FormatType As String
        Get
            Return mFornat
        End Get
        Set(value As String)
            mFornat = value
            NotifyPropertyChanged("FormatType")
        End Set
    End Property

    ''' <summary>
    ''' The property and its event name are both "CovertArt", so bindings must use that spelling.
    ''' </summary>
    Public Property CovertArt As Image
        Get
            Return mCovertArt
        End Get
        Set(value As Image)
            mCovertArt = value
            NotifyPropertyChanged("CovertArt")
        End Set
    End Property

    Public Property DiscArt As Image
        Get
            Return mDiscArt
        End Get
        Set(value As Image)
            mDiscArt = value
            NotifyPropertyChanged("DiscArt")
        End Set
    End Property

    ''' <summary>
    ''' PropertyChanged fires only when the whole list is replaced. Adding or removing discs through
    ''' the returned List(Of clsDisc) raises no event, because List does not notify.
    ''' </summary>
    Public Property Discs As List(Of clsDisc)
        Get
            Return mDiscs
        End Get
        Set(value As List(Of clsDisc))
            mDiscs = value
            NotifyPropertyChanged("Discs")
        End Set
    End Property

End Class
''' <summary>
''' One medium of a release. DiscNo starts at 1 and Format starts empty, so a new disc is a usable
''' first disc before any data is filled in.
''' </summary>
Public Class clsDisc

    Public Property DiscNo As Integer = 1

    Public Property Format As String = ""

    ''' <summary>
    ''' Each disc is created with its own empty track list, so tracks can be added at once without a
    ''' null check.
    ''' </summary>
    Public Property Tracks As List(Of clsTrack) = New List(Of clsTrack)

End Class

''' <summary>
''' One track row. None of its values has an initial value, so the strings start as Nothing and the
''' integers start at 0.
''' </summary>
Public Class clsTrack
    Public Property TracNo As Integer
    Public Property Title As String
    Public Property Artist As String
    Public Property Musicbrainz_ArtistID As String
    Public Property Length As Integer
End Class

Public Class clsMusicBrainzArtist
    Public Property Artist As String
    Public Property Country As String
    Public Property Disambiguation As String
End Class

#Region "  List Controls  "

''' <summary>
''' Lets a list control show Value while carrying any object in Tag, such as an ArtistMBInfo, for
''' lookup after the user selects a row.
''' </summary>
Public Class CustomListItem

    Private m_Value As String
    Private m_Tag As Object

    Public Property Value() As String
        Get
            Return Me.m_Value
        End Get
        Set
            ' Inside this parameterless Set, Value is the implicit setter parameter, not the
            ' property, so this line stores the incoming value rather than calling the property
            ' again.
            Me.m_Value = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return Me.m_Tag
        End Get
        Set
            Me.m_Tag = Value
        End Set
    End Property

End Class

#End Region
