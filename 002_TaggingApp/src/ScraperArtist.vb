' Holds one credited person's details as plain strings, plus a list of thumbnail references, with
' no validation or conversion of any value.
Option Explicit On
Option Strict On

Public Class ScraperArtist

    Private _Name As String
    Private _Role As String
    Private _Biography As String
    Private _tmdbid As String
    ''' <summary>
    ''' Birthday and Deathday are kept as text exactly as set, so any date format passes through
    ''' unparsed.
    ''' </summary>
    Private _Birthday As String
    Private _PlaceOfBirth As String
    Private _Deathday As String

    ''' <summary>
    ''' A public field rather than a property, created empty with each object so callers can add to
    ''' it without a null check; assignment can still replace it.
    ''' </summary>
    Public Thumbs As New List(Of String)

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property Role As String
        Get
            Return _Role
        End Get
        Set(value As String)
            _Role = value
        End Set
    End Property

    Public Property Biography As String
        Get
            Return _Biography
        End Get
        Set(value As String)
            _Biography = value
        End Set
    End Property

    Public Property tmdbid As String
        Get
            Return _tmdbid
        End Get
        Set(value As String)
            _tmdbid = value
        End Set
    End Property

    Public Property Birthday As String
        Get
            Return _Birthday
        End Get
        Set(value As String)
            _Birthday = value
        End Set
    End Property

    Public Property PlaceOfBirth As String
        Get
            Return _PlaceOfBirth
        End Get
        Set(value As String)
            _PlaceOfBirth = value
        End Set
    End Property

    Public Property Deathday As String
        Get
            Return _Deathday
        End Get
        Set(value As String)
            _Deathday = value
        End Set
    End Property

End Class
