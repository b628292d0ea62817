' Stand-in for the FlacLibSharp library (not served by any registry here): FlacFile with its Vorbis
' comment block, as frmMusicAudioBatchLauncher.ReplayGainAndCoverArtUpdate.vb reads and writes the REPLAYGAIN_* tags. Reading and
' writing the FLAC file is handed on to TagLibSharp.
Namespace FlacLibSharp

    ''' <summary>A FLAC metadata block that the file holds.</summary>
    Public MustInherit Class MetadataBlock
    End Class

    Public Class FlacFile
        Implements IDisposable

        Private _File As TagLib.File

        ''' <summary>Opens a FLAC file; any other file throws.</summary>
        Public Sub New(path As String)
            _File = TagLib.File.Create(path, "audio/x-flac", TagLib.ReadStyle.Average)
            If Not TypeOf _File Is TagLib.Flac.File Then
                _File.Dispose()
                Throw New IOException("Not a FLAC file: " & path)
            End If
            Dim lXiph = TryCast(_File.GetTag(TagLib.TagTypes.Xiph, False), TagLib.Ogg.XiphComment)
            If lXiph IsNot Nothing Then
                Dim lComment As New VorbisComment
                For Each lName As String In lXiph
                    lComment.SetValues(lName, lXiph.GetField(lName))
                Next
                Metadata.Add(lComment)
            End If
        End Sub

        Public ReadOnly Property Metadata As New List(Of MetadataBlock)

        ''' <summary>The file's Vorbis comment block, Nothing when it has none.</summary>
        Public ReadOnly Property VorbisComment As VorbisComment
            Get
                Return Metadata.OfType(Of VorbisComment).FirstOrDefault
            End Get
        End Property

        ''' <summary>Writes the Vorbis comment block back into the file.</summary>
        Public Sub Save()
            Dim lComment = VorbisComment
            If lComment IsNot Nothing Then
                Dim lXiph = DirectCast(_File.GetTag(TagLib.TagTypes.Xiph, True), TagLib.Ogg.XiphComment)
                For Each lName In lXiph.Cast(Of String).ToList
                    If Not lComment.Exists(lName) Then lXiph.RemoveField(lName)
                Next
                For Each lEntry In lComment.Entries
                    lXiph.SetField(lEntry.Key, lEntry.Value.ToArray)
                Next
            End If
            _File.Save()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _File IsNot Nothing Then _File.Dispose()
            _File = Nothing
        End Sub
    End Class

    ''' <summary>The values of one comment field.</summary>
    Public Class VorbisCommentValues
        Inherits List(Of String)
        ''' <summary>The first value.</summary>
        Public ReadOnly Property Value As String
            Get
                Return If(Count > 0, Item(0), String.Empty)
            End Get
        End Property
    End Class

    ''' <summary>Vorbis comment block: field names compare without regard to case.</summary>
    Public Class VorbisComment
        Inherits MetadataBlock

        Friend ReadOnly Entries As New Dictionary(Of String, VorbisCommentValues)(StringComparer.OrdinalIgnoreCase)

        Public Function Exists(key As String) As Boolean
            Return Entries.ContainsKey(key)
        End Function

        Default Public ReadOnly Property Item(key As String) As VorbisCommentValues
            Get
                Return Entries(key)
            End Get
        End Property

        Public Sub AddComment(fieldName As String, value As String)
            If Not Entries.ContainsKey(fieldName) Then Entries(fieldName.ToUpperInvariant) = New VorbisCommentValues
            Entries(fieldName).Add(value)
        End Sub

        Public Sub RemoveComment(fieldName As String)
            Entries.Remove(fieldName)
        End Sub

        Friend Sub SetValues(pFieldName As String, pValues As IEnumerable(Of String))
            RemoveComment(pFieldName)
            For Each lValue In pValues
                AddComment(pFieldName, lValue)
            Next
        End Sub
    End Class

End Namespace
