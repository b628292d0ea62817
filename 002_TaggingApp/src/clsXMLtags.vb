' Loads an XML tag file into a flat list of XMLtag entries and answers lookups by tag name. The
' constructor walks each child of the root element except fileinfo, and ProcessNode recurses
' through nested elements, recording each as a tag with its text and its nesting flags. Find and
' GetUniqueTags then merge repeated names into single slash-separated values.
Imports System.IO
Imports System.Xml

Public Class clsXMLtags

    Private _Tags As List(Of XMLtag)
    Private _Nodes As List(Of XmlNode)
    Public ReadOnly Property Tags As List(Of XMLtag)
        Get
            Return _Tags
        End Get
    End Property

    Public ReadOnly Property Nodes As List(Of XmlNode)
        Get
            Return _Nodes
        End Get
    End Property

    ''' <summary>
    ''' With an empty or missing path both lists stay empty; a malformed file makes XmlDocument.Load
    ''' throw to the caller.
    ''' </summary>
    Public Sub New(Optional ByVal pFileName As String = "")
        _Tags = New List(Of XMLtag)
        _Nodes = New List(Of XmlNode)
        If pFileName <> "" Then
            If File.Exists(pFileName) Then
                Dim vXMLdoc = New XmlDocument
                vXMLdoc.Load(pFileName)
                Dim xnode As XmlNode = vXMLdoc.DocumentElement 'skip the declaration
                If xnode IsNot Nothing AndAlso xnode.HasChildNodes Then
                    Dim i As Integer
                    For i = 0 To xnode.ChildNodes.Count - 1
                        Dim n As XmlNode = xnode.ChildNodes(i)
                        If n.Name <> "fileinfo" Then
                            ProcessNode(n)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Public Sub LoadXMLNodesFromNFO(pFileName As String)
        If pFileName <> "" Then
            If File.Exists(pFileName) Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' An element with several children becomes a container tag with empty Data, and each child is
    ''' then processed. One with a single child, e.g. &lt;title&gt;Song&lt;/title&gt;, becomes a tag
    ''' holding its InnerText "Song", and that child is then visited; a text child has no children,
    ''' so it adds nothing. Nodes with no children add no tag.
    ''' </summary>
    Private Sub ProcessNode(pNode As XmlNode, Optional pIsChildNode As Boolean = False)
        Dim vHasChildren As Boolean
        If pNode.ChildNodes.Count > 1 Then
            vHasChildren = True
            _Tags.Add(New XMLtag With {.TagKey = pNode.Name, .Data = "", .HasChildren = vHasChildren, .IsChildNode = pIsChildNode})
            Dim i As Integer
            For i = 0 To pNode.ChildNodes.Count - 1
                Dim n As XmlNode = pNode.ChildNodes(i)
                ProcessNode(n, True)
            Next
        Else
            vHasChildren = False
            If pNode.ChildNodes.Count = 1 Then
                ' A nested fileinfo element with a single child is recorded as a container with
                ' empty Data.
                If pNode.Name = "fileinfo" Then
                    _Tags.Add(New XMLtag With {.TagKey = pNode.Name, .Data = "", .HasChildren = True, .IsChildNode = pIsChildNode})
                Else
                    _Tags.Add(New XMLtag With {.TagKey = pNode.Name, .Data = pNode.InnerText, .HasChildren = vHasChildren, .IsChildNode = pIsChildNode})
                End If
                ProcessNode(pNode.FirstChild, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins the Data of every tag with this key in list order, e.g. two artist tags A and B give
    ''' "A / B"; an empty first value is replaced by the next value rather than joined to it. The
    ''' flag tells a key whose values are all empty, which returns "", from an absent key, which
    ''' returns --NOT FOUND--.
    ''' </summary>
    Public Function Find(ByVal pTagKey As String) As String
        Dim RetVal As String = ""
        Dim vFound As Boolean = False
        For Each Tag In _Tags
            If Tag.TagKey = pTagKey Then
                If RetVal = "" Then
                    RetVal = Tag.Data
                Else
                    RetVal = RetVal & " / " & Tag.Data
                End If
                vFound = True
            End If
        Next
        If vFound Then
            Return RetVal
        Else
            Return "--NOT FOUND--"
        End If
    End Function

    ''' <summary>
    ''' Collects keys in first-seen order, then builds one tag per key with its Data taken from
    ''' Find; these tags keep the default False flags.
    ''' </summary>
    Public Function GetUniqueTags() As List(Of XMLtag)
        Dim vKeys As List(Of String) = New List(Of String)
        Dim vUniqueTags = New List(Of XMLtag)

        For Each Tag In _Tags
            If Not vKeys.Contains(Tag.TagKey) Then
                vKeys.Add(Tag.TagKey)
            End If
        Next
        If vKeys.Count > 0 Then
            For Each key As String In vKeys
                Dim vdata As String = Find(key)
                vUniqueTags.Add(New XMLtag With {.TagKey = key, .Data = vdata})
            Next
        End If
        Return vUniqueTags
    End Function

End Class
''' <summary>
''' One flattened entry: IsChildNode is True for anything found below a top-level element, and
''' HasChildren marks container tags.
''' </summary>
Public Class XMLtag
    Property TagKey As String
    Property Data As String
    Property IsChildNode As Boolean = False
    Property HasChildren As Boolean = False
End Class
