' Lists the child nodes of an XML node as a vertical stack of tag rows. AddTagControl walks the
' children in order and creates one row per child through AddNewFileControl. It fills each row
' with the child's name and inner text and grows this control's height to the newest row's bottom.
' Each row is appended to an internal array and placed below the previous one.
Imports System.Xml

Public Class uctrlXMLTags
    Private mFileControls() As uctrlXMLtag = {}
    Private _Node As XmlNode

    Public Property Node() As XmlNode
        Get
            Return _Node
        End Get
        Set(ByVal value As XmlNode)
            _Node = value
        End Set
    End Property
    Private Function AddNewFileControl() As uctrlXMLtag
        ' Expand the channel info array by one
        Dim i = mFileControls.Length

        ReDim Preserve mFileControls(i)

        mFileControls(i) = New uctrlXMLtag
        Me.Controls.Add(mFileControls(i))

        ' set the position and name of the channel info control
        With mFileControls(i)
            .Name = "mFile" & i.ToString
            If mFileControls.Length < 2 Then
                .Left = 3
                .Top = 0
            Else
                .Left = 3
                ' Spacing comes from row 0's height, so rows 40 pixels high sit at Top 0, 40 and
                ' 80.
                .Top = mFileControls(i - 1).Top + mFileControls(0).Height

            End If
            .Tag = i
            .Visible = True
        End With
        Me.Refresh()
        Application.DoEvents()

        ' Return a reference to the newly created channel info control
        Return mFileControls(i)
    End Function
    Public Sub AddTagControl(pNode As XmlNode)
        Dim vControl As uctrlXMLtag = Nothing
        ' Repeated calls append further rows after the existing ones, and every child node gets a
        ' row, including text or comment nodes, which show their XmlNode names.
        For vChildNodeIndex = 0 To pNode.ChildNodes.Count - 1
            Dim vChildNode As XmlNode = pNode.ChildNodes(vChildNodeIndex)
            vControl = AddNewFileControl()
            Application.DoEvents()

            If vControl IsNot Nothing Then
                vControl.TagName = vChildNode.Name
                vControl.TagValue = vChildNode.InnerText
                Me.Height = vControl.Top + vControl.Height
            End If

        Next
        Me.Invalidate()
        Application.DoEvents()
    End Sub

End Class
