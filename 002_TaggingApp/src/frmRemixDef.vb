' Lets the user wire input speaker channels to output speaker channels on a DevExpress diagram and
' turns that wiring into an FFmpeg "pan" filter string. Picking a layout in either combo box
' builds one fixed box per channel, tagged "i" or "o" plus "name|number". Each connector drawn
' from an input box's bottom point to an output box's top point fires diagram events; these
' relabel the connectors feeding that output with an equal-power gain and rebuild the filter text.
' The diagram items and their tags are the only model: every helper rescans DiagramControl1.Items.
' Save copies the results into fields read through the read-only properties, and can store the
' diagram as a ChannelMapping-*.xml file that the restore button later reloads.
Imports DevExpress.Diagram.Core
Imports DevExpress.Utils
Imports DevExpress.XtraDiagram
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Dialog form; callers read the remix result from the public read-only properties after it closes.
''' </summary>
Public Class frmRemixDef
    Private _NoOfSourceChannels As Integer = 0
    ''' <summary>
    ''' Output channel count; it is assigned only when the output layout combo changes, not when a
    ''' saved mapping is restored.
    ''' </summary>
    Private _NoOfOutputChannels As Integer = 0
    Private _VSpacing As Integer = 60
    ''' <summary>
    ''' Horizontal step between channel boxes: box n sits at x = (n - 1) * 90 + 10, so channel 3 is
    ''' at x = 190.
    ''' </summary>
    Private _HSpacing As Integer = 90

    ''' <summary>
    ''' Layout name to channel list; the combo handlers look up their lowercase keys here and create
    ''' one box per entry in ChannelNames, in list order.
    ''' </summary>
    Private ChannelMappingDict As New Dictionary(Of String, clsChannleMapping.ChannelMap)

    ''' <summary>
    ''' These three fields back the public properties and are filled by GetFFMpegFilter and the Save
    ''' button.
    ''' </summary>
    Private mUserDefinedRemixNoOfInputChannels As Integer = 0
    Private mRemixLayoutOutputName As String = ""
    Private mRemixChannelsList As String = ""

    ''' <summary>
    ''' Builds the fixed table of known speaker layouts and their channel label order; that order
    ''' decides each box's 1-based channel number.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ChannelMappingDict.Add("mono", New clsChannleMapping.ChannelMap(1, "mono", New List(Of String) From {"FC"}))
        ChannelMappingDict.Add("stereo", New clsChannleMapping.ChannelMap(2, "stereo", New List(Of String) From {"FL", "FR"}))
        ChannelMappingDict.Add("3.0", New clsChannleMapping.ChannelMap(2, "3.0", New List(Of String) From {"FL", "FR", "FC"}))
        ChannelMappingDict.Add("3.0(back)", New clsChannleMapping.ChannelMap(2, "3.0(back)", New List(Of String) From {"FL", "FR", "BC"}))
        ChannelMappingDict.Add("quad", New clsChannleMapping.ChannelMap(4, "quad", New List(Of String) From {"FL", "FR", "BL", "BR"}))
        ChannelMappingDict.Add("quad(side)", New clsChannleMapping.ChannelMap(4, "quad(side)", New List(Of String) From {"FL", "FR", "SL", "SR"}))
        ' The key "4.0.4" carries the layout name "cube", matching the name GetOutputInfo gives an
        ' 8-channel output without a front centre.
        ChannelMappingDict.Add("4.0.4", New clsChannleMapping.ChannelMap(8, "cube", New List(Of String) From {"FL", "FR", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("5.0", New clsChannleMapping.ChannelMap(5, "5.0", New List(Of String) From {"FL", "FR", "FC", "BL", "BR"}))
        ChannelMappingDict.Add("5.0(side)", New clsChannleMapping.ChannelMap(5, "5.0(side)", New List(Of String) From {"FL", "FR", "FC", "SL", "SR"}))
        ChannelMappingDict.Add("5.1", New clsChannleMapping.ChannelMap(6, "5.1", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR"}))
        ChannelMappingDict.Add("5.1(side)", New clsChannleMapping.ChannelMap(6, "5.1(side)", New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR"}))
        ChannelMappingDict.Add("7.0", New clsChannleMapping.ChannelMap(7, "7.0", New List(Of String) From {"FL", "FR", "FC", "BL", "BR", "SL", "SR"}))
        ChannelMappingDict.Add("7.1", New clsChannleMapping.ChannelMap(8, "7.1", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR"}))

        ChannelMappingDict.Add("5.1.4", New clsChannleMapping.ChannelMap(10, "5.1.4", New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("7.1.4 Dolby Atmos", New clsChannleMapping.ChannelMap(8, "7.1.4 Dolby Atmos", New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("7.1.4", New clsChannleMapping.ChannelMap(12, "7.1.4", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("9.1.4", New clsChannleMapping.ChannelMap(14, "9.1.4", New List(Of String) From {"FL", "FR", "FC", "LFE", "LW", "RW", "SL", "SR", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("9.1.6 Dolby Atmos", New clsChannleMapping.ChannelMap(16, "9.1.6 Dolby Atmos", New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "LW", "RW", "TFL", "TFR", "TSL", "TSR", "TBL", "TBR"}))
        ChannelMappingDict.Add("9.1.6", New clsChannleMapping.ChannelMap(16, "9.1.6", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TSL", "TSR", "TBL", "TBR"}))
        ChannelMappingDict.Add("22.2", New clsChannleMapping.ChannelMap(24, "22.2", New List(Of String) From {"FWL", "FWR", "FC", "LFE", "BL", "BR", "FLC", "FRC", "BC", "LFE2", "SL", "SR", "TFL", "TFR", "TFC", "TC", "TBL", "TBR", "TSL", "TSR", "TBC", "BFC", "BFL", "BFR"}))

    End Sub

    ''' <summary>
    ''' Fills the combos, sets the diagram's look, and starts in connector-drawing mode so the user
    ''' can link channels straight away.
    ''' </summary>
    Private Sub frmRemixDef_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddChannelLayouts()

        DiagramControl1.OptionsView.Theme = ThemeRegistrator.GetTheme("Linear")

        DiagramControl1.ScrollPos = New PointFloat(0, 0)
        DiagramControl1.OptionsBehavior.ActiveTool = DiagramControl1.OptionsBehavior.ConnectorTool

        'check if we have any saved channel mappings
        Dim dirAppPath As IO.DirectoryInfo = New IO.DirectoryInfo(gAppDataPath)

        ' Saved mappings are any files named ChannelMapping-*.xml in the app data folder; restore
        ' is offered only if at least one exists.
        Dim oLogFiles As IO.FileInfo() = dirAppPath.GetFiles("ChannelMapping-*.xml")

        If oLogFiles.OrderBy(Function(x) x.Name).Count > 0 Then
            btnRestoreSavedRemix.Enabled = True
        Else
            btnRestoreSavedRemix.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' The display texts must still match the Select Case strings in the SelectedIndexChanged
    ''' handlers once lowercased and trimmed, e.g. "Quad" becomes "quad"; a text with no matching
    ''' case creates no boxes.
    ''' </summary>
    Private Sub AddChannelLayouts()

        'Populate Input Channel List
        Dim repo As RepositoryItemComboBox = cboInputLayout.Properties
        repo.Items.Clear()
        repo.Items.Add("Stereo")
        repo.Items.Add("3.0")
        repo.Items.Add("Quad")
        repo.Items.Add("5.0")
        repo.Items.Add("5.1")
        repo.Items.Add("7.1")
        repo.Items.Add("5.1.4")
        repo.Items.Add("7.1.4 Dolby Atmos")
        repo.Items.Add("7.1.4")
        repo.Items.Add("9.1.4")
        repo.Items.Add("9.1.6 Dolby Atmos")
        repo.Items.Add("9.1.6")
        repo.Items.Add("22.2")

        'Populate Output Channel List
        Dim repoA As RepositoryItemComboBox = cboOutputLayout.Properties
        repoA.Items.Clear()
        repoA.Items.Add("Stereo")
        repoA.Items.Add("Quad")
        repoA.Items.Add("Quad(side)")
        repoA.Items.Add("4.0.4")
        repoA.Items.Add("5.0")
        repoA.Items.Add("5.1")
        repoA.Items.Add("7.1")
        repoA.Items.Add("5.1.4")
        repoA.Items.Add("7.1.4 Dolby Atmos")
        repoA.Items.Add("7.1.4")
        repoA.Items.Add("9.1.4")
        repoA.Items.Add("9.1.6 Dolby Atmos")
        repoA.Items.Add("9.1.6")
        repoA.Items.Add("22.2")
    End Sub

    ''' <summary>
    ''' Removes the top-level diagram items for one side: "Input" drops items tagged "i...", any
    ''' other value except "Both" drops items tagged "o...", and "Both" empties the whole diagram.
    ''' </summary>
    Private Sub ClearDiagramChannels(pInputOrOutput As String)
        ' Matches are gathered first and removed in a second loop, so the Items collection is not
        ' changed while it is being enumerated.
        Dim lstRemove As New List(Of DevExpress.XtraDiagram.DiagramItem)

        If pInputOrOutput = "Both" Then
            DiagramControl1.Items.Clear()
        Else
        'remove all objects with tag starting with i or o
            For Each d In DiagramControl1.Items

                ' Items without a tag, such as connectors, are never picked by either branch.
                If pInputOrOutput = "Input" Then
                    If Not d.Tag Is Nothing Then
                        If d.Tag.ToString.StartsWith("i") Then
                            lstRemove.Add(d)
                        End If
                    End If
                Else
                    If Not d.Tag Is Nothing Then
                        If d.Tag.ToString.StartsWith("o") Then
                            lstRemove.Add(d)
                        End If
                    End If
                End If


            Next

            For Each dlr In lstRemove
                DiagramControl1.Items.Remove(dlr)
            Next

            ' The filter text is cleared only on a one-sided clear; the "Both" branch leaves it as
            ' it was.
            txtFFmpegFilter.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Replaces all input boxes with the channels of the chosen layout, numbered from 1 in
    ''' ChannelMappingDict order, e.g. 5.1 gives FL(1), FR(2), FC(3), LFE(4), BL(5), BR(6).
    ''' </summary>
    Private Sub cboInputLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboInputLayout.SelectedIndexChanged
        ClearDiagramChannels("Input")

        Dim mNo = 1

        Dim item As String

        ' The text is lowercased, so each case string must be lowercase too; the Atmos cases apply
        ' ToLower to a literal for this reason.
        Select Case cboInputLayout.Text.ToLower.Trim
            Case "stereo"

                For Each item In ChannelMappingDict("stereo").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "3.0"


                For Each item In ChannelMappingDict("3.0").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "quad"

                For Each item In ChannelMappingDict("quad").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item


            Case "5.0"


                For Each item In ChannelMappingDict("5.0").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "5.1"


                For Each item In ChannelMappingDict("5.1").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "7.1"

                For Each item In ChannelMappingDict("7.1").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "5.1.4"


                For Each item In ChannelMappingDict("5.1.4").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "7.1.4"

                For Each item In ChannelMappingDict("7.1.4").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "9.1.4"


                For Each item In ChannelMappingDict("9.1.4").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "9.1.6"

                For Each item In ChannelMappingDict("9.1.6").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "22.2"

                For Each item In ChannelMappingDict("22.2").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item
            ' "Case Is =" with the lowercased literal compares against "7.1.4 dolby atmos", which
            ' is what the lowered combo text becomes.
            Case Is = "7.1.4 Dolby Atmos".ToLower

                For Each item In ChannelMappingDict("7.1.4 Dolby Atmos").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item

            Case Is = "9.1.6 Dolby Atmos".ToLower

                For Each item In ChannelMappingDict("9.1.6 Dolby Atmos").ChannelNames
                    CreateChannel(True, mNo, item)
                    mNo = mNo + 1
                Next item

        End Select

        ' Scrolls back to the origin so the rebuilt row of boxes, which starts at x = 10, is in
        ' view.
        DiagramControl1.ScrollPos = New PointFloat(0, 0)
        DiagramControl1.Invalidate()

    End Sub

    ''' <summary>
    ''' Same as the input handler, but it builds the lower row of output boxes and also records how
    ''' many were made.
    ''' </summary>
    Private Sub cboOutputLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOutputLayout.SelectedIndexChanged
        ClearDiagramChannels("Output")

        Dim mNo = 1

        Dim item As String

        ' Includes "quad(side)" and "4.0.4", which only the output combo offers.
        Select Case cboOutputLayout.Text.ToLower.Trim
            Case "stereo"

                For Each item In ChannelMappingDict("stereo").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "quad"

                For Each item In ChannelMappingDict("quad").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "quad(side)"

                For Each item In ChannelMappingDict("quad(side)").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "4.0.4"


                For Each item In ChannelMappingDict("4.0.4").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "5.0"


                For Each item In ChannelMappingDict("5.0").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item

            Case "5.1"


                For Each item In ChannelMappingDict("5.1").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "7.1"

                For Each item In ChannelMappingDict("7.1").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "5.1.4"


                For Each item In ChannelMappingDict("5.1.4").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "7.1.4"

                For Each item In ChannelMappingDict("7.1.4").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "9.1.4"


                For Each item In ChannelMappingDict("9.1.4").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "9.1.6"

                For Each item In ChannelMappingDict("9.1.6").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case "22.2"

                For Each item In ChannelMappingDict("22.2").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item
            Case Is = "7.1.4 Dolby Atmos".ToLower

                For Each item In ChannelMappingDict("7.1.4 Dolby Atmos").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item

            Case Is = "9.1.6 Dolby Atmos".ToLower

                For Each item In ChannelMappingDict("9.1.6 Dolby Atmos").ChannelNames
                    CreateChannel(False, mNo, item)
                    mNo = mNo + 1
                Next item

        End Select

        ' mNo is one past the last channel number, so a 5.1 selection (6 names) leaves mNo = 7 and
        ' stores 6.
        _NoOfOutputChannels = mNo - 1

        DiagramControl1.ScrollPos = New PointFloat(0, 0)
        DiagramControl1.Invalidate()

    End Sub

    ''' <summary>
    ''' Adds one channel box: inputs sit in a row at y = 100 and outputs at y = 400, each row
    ''' stepping right by _HSpacing from x = 10.
    ''' </summary>
    Private Sub CreateChannel(pInput As Boolean, ChannlelNo As Integer, pChannelName As String)
        Dim mVertPos As Integer

        If pInput = True Then
            mVertPos = 100
        Else
            mVertPos = 400
        End If


        Dim s As DiagramContainer

        If pInput Then
            ' The label shows name and number, e.g. "FL   (1)"; the tag "iFL|1" goes to both the
            ' connection point shape and the container, so connectors and the filter builder can
            ' read the channel number from either.
            s = CreateInputContainer(pChannelName & "   " & "(" & ChannlelNo & ")", "i" & pChannelName & "|" & ChannlelNo)
            s.Position = New PointFloat((ChannlelNo - 1) * _HSpacing + 10, mVertPos)
            s.Tag = "i" & pChannelName & "|" & ChannlelNo

            ' Channel boxes cannot be deleted by the user; only the clear routines remove them,
            ' which keeps channel numbers continuous.
            s.CanDelete = False

        Else
            s = CreateOutputContainer(pChannelName & "   " & "(" & ChannlelNo & ")", "o" & pChannelName & "|" & ChannlelNo)
            s.Position = New PointFloat((ChannlelNo - 1) * _HSpacing + 10, mVertPos)
            s.Tag = "o" & pChannelName & "|" & ChannlelNo

            s.CanDelete = False
        End If

        DiagramControl1.Items.Add(s)

    End Sub
    ''' <summary>
    ''' Rejects a new connector unless both ends are attached to a shape, so every stored connector
    ''' links an input point to an output point.
    ''' </summary>
    Private Sub diagramControl1_AddingNewItem(ByVal sender As Object, ByVal e As DevExpress.XtraDiagram.DiagramAddingNewItemEventArgs) Handles DiagramControl1.AddingNewItem
        Dim connect As DiagramConnector = TryCast(e.Item, DiagramConnector)
        If connect IsNot Nothing Then
            If connect.BeginItem Is Nothing OrElse connect.EndItem Is Nothing Then
                e.Cancel = True
            End If
        End If
        ' The begin point is fixed (CanDragBeginPoint False) while the end can be dragged to
        ' another output, which raises ConnectionChanged with the old output as OldItem.
        connect.EndArrow = ArrowDescriptions.Filled90
        connect.EndArrowSize = New SizeF(12, 12)
        connect.BeginPointRestrictions = CType(2, ConnectorPointRestrictions)
        connect.Appearance.BorderColor = Color.Black
        connect.Appearance.BorderSize = 2
        connect.Appearance.ForeColor = Color.Black
        connect.CanMove = True
        connect.CanCopy = False
        connect.CanDelete = True
        connect.CanDragBeginPoint = False
        connect.CanDragEndPoint = True

    End Sub

    ''' <summary>
    ''' Gives every connector the diagram creates, including ones drawn with the connector tool, a
    ''' straight line with a filled arrow toward the output.
    ''' </summary>
    Private Sub DiagramControl1_ItemInitializing(sender As Object, e As DevExpress.XtraDiagram.DiagramItemInitializingEventArgs) Handles DiagramControl1.ItemInitializing
        Dim connect As DiagramConnector = TryCast(e.Item, DiagramConnector)
        If connect IsNot Nothing Then
            connect.Type = ConnectorType.Straight
            connect.EndArrow = ArrowDescriptions.Filled90
            connect.EndArrowSize = New SizeF(12, 12)
            connect.Appearance.BorderColor = Color.Black
            connect.Appearance.BorderSize = 2
            connect.Appearance.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Before a connection changes, resets the gain labels on the connectors entering the begin and
    ''' end items: one connector gets a blank label, n connectors each get GetRoot(n).
    ''' </summary>
    Private Sub DiagramControl1_ConnectionChanging(sender As Object, e As DiagramConnectionChangingEventArgs) Handles DiagramControl1.ConnectionChanging
        Dim connect As DiagramConnector = e.Connector
        Dim bItem As DiagramItem = connect.BeginItem
        If bItem IsNot Nothing Then
            'Multiple connectors support

            If bItem.IncomingConnectors.Count = 1 Then
                bItem.IncomingConnectors(0).Content = ""
            ElseIf bItem.IncomingConnectors.Count > 1 Then
                For X As Integer = 0 To (bItem.IncomingConnectors.Count - 1)
                    bItem.IncomingConnectors(X).Content = GetRoot(bItem.IncomingConnectors.Count)
                Next X
            End If

        End If

        Dim eItem As DiagramItem = connect.EndItem
        If eItem IsNot Nothing Then

            If eItem.IncomingConnectors.Count = 1 Then
                eItem.IncomingConnectors(0).Content = ""
                ' With one incoming connector on the end item there is nothing to share, so the
                ' handler stops after blanking its label.
                Exit Sub
            ElseIf eItem.IncomingConnectors.Count > 1 Then
                For X As Integer = 0 To (eItem.IncomingConnectors.Count - 1)
                    eItem.IncomingConnectors(X).Content = GetRoot(eItem.IncomingConnectors.Count)
                Next X
            End If
        End If

    End Sub

    ''' <summary>
    ''' After a connection changes, relabels connectors at the item the connector left (OldItem), at
    ''' its begin item and at its end item, then rebuilds the filter.
    ''' </summary>
    Private Sub DiagramControl1_ConnectionChanged(sender As Object, e As DevExpress.XtraDiagram.DiagramConnectionChangedEventArgs) Handles DiagramControl1.ConnectionChanged
        Dim connect As DiagramConnector = e.Connector
        Dim oItem As DiagramItem = e.OldItem
        ' The output the connector was moved away from now has one fewer input, e.g. three feeds
        ' at 0.577 become two at 0.707.
        If oItem IsNot Nothing Then
            If oItem.IncomingConnectors.Count = 1 Then
                oItem.IncomingConnectors(0).Content = ""
            ElseIf oItem.IncomingConnectors.Count > 1 Then
                For X As Integer = 0 To (oItem.IncomingConnectors.Count - 1)
                    oItem.IncomingConnectors(X).Content = GetRoot(oItem.IncomingConnectors.Count)
                Next X
            End If
        End If

        Dim bItem As DiagramItem = connect.BeginItem
        If bItem IsNot Nothing Then
            'Multiple connectors support

            If bItem.IncomingConnectors.Count = 1 Then
                bItem.IncomingConnectors(0).Content = ""
            ElseIf bItem.IncomingConnectors.Count > 1 Then
                For X As Integer = 0 To (bItem.IncomingConnectors.Count - 1)
                    bItem.IncomingConnectors(X).Content = GetRoot(bItem.IncomingConnectors.Count)
                Next X
            End If

        End If

        Dim eItem As DiagramItem = connect.EndItem
        If eItem IsNot Nothing Then

            If eItem.IncomingConnectors.Count = 1 Then
                eItem.IncomingConnectors(0).Content = ""
                ' The early exit also rebuilds the filter, so both paths leave txtFFmpegFilter
                ' current.
                GetFFMpegFilter()
                Exit Sub
            ElseIf eItem.IncomingConnectors.Count > 1 Then
                For X As Integer = 0 To (eItem.IncomingConnectors.Count - 1)
                    eItem.IncomingConnectors(X).Content = GetRoot(eItem.IncomingConnectors.Count)
                Next X
            End If
        End If

        GetFFMpegFilter()

    End Sub

    ''' <summary>
    ''' For each connector being deleted, relabels the connectors entering its begin and end items
    ''' and rebuilds the filter; shapes in the deleted set are skipped.
    ''' </summary>
    Private Sub DiagramControl1_DeletingItems(sender As Object, e As DiagramDeletingItemsEventArgs) Handles DiagramControl1.DeletingItems
        For Each item As DiagramItem In e.Items
            Dim connector As DiagramConnector = TryCast(item, DiagramConnector)
            If connector IsNot Nothing Then
                Dim bItem As DiagramItem = connector.BeginItem
                If bItem IsNot Nothing Then
                    'Multiple Connectors Support
                    If bItem.IncomingConnectors.Count = 1 Then
                        bItem.IncomingConnectors(0).Content = ""
                    ElseIf bItem.IncomingConnectors.Count > 1 Then
                        For X As Integer = 0 To (bItem.IncomingConnectors.Count - 1)
                            bItem.IncomingConnectors(X).Content = GetRoot(bItem.IncomingConnectors.Count)
                        Next X
                    End If

                    ' The filter is rebuilt once per attached end of each deleted connector, so
                    ' deleting several connectors rebuilds it several times.
                    GetFFMpegFilter()

                End If

                Dim eItem As DiagramItem = connector.EndItem
                If eItem IsNot Nothing Then
                    'Multiple Connectors Support
                    If eItem.IncomingConnectors.Count = 1 Then
                        eItem.IncomingConnectors(0).Content = ""
                    ElseIf eItem.IncomingConnectors.Count > 1 Then
                        For X As Integer = 0 To (eItem.IncomingConnectors.Count - 1)
                            eItem.IncomingConnectors(X).Content = GetRoot(eItem.IncomingConnectors.Count)
                        Next X
                    End If

                    GetFFMpegFilter()

                End If
            End If
        Next item
    End Sub

    ''' <summary>
    ''' Runs the same relabel-and-rebuild for a connector added to or removed from the diagram's
    ''' item list; items that are not connectors are ignored.
    ''' </summary>
    Private Sub DiagramControl1_ItemsChanged(sender As Object, e As DiagramItemsChangedEventArgs) Handles DiagramControl1.ItemsChanged
        Dim connect As DiagramConnector = TryCast(e.Item, DiagramConnector)
        If connect IsNot Nothing Then
            Dim bItem As DiagramItem = connect.BeginItem
            If bItem IsNot Nothing Then
                'Multiple Connectors Support
                If bItem.IncomingConnectors.Count = 1 Then
                    bItem.IncomingConnectors(0).Content = ""
                ElseIf bItem.IncomingConnectors.Count > 1 Then
                    For X As Integer = 0 To (bItem.IncomingConnectors.Count - 1)
                        bItem.IncomingConnectors(X).Content = GetRoot(bItem.IncomingConnectors.Count)
                    Next X
                End If
                GetFFMpegFilter()

            End If

            Dim eItem As DiagramItem = connect.EndItem
            If eItem IsNot Nothing Then
                'Multiple Connectors Support
                If eItem.IncomingConnectors.Count = 1 Then
                    eItem.IncomingConnectors(0).Content = ""
                ElseIf eItem.IncomingConnectors.Count > 1 Then
                    For X As Integer = 0 To (eItem.IncomingConnectors.Count - 1)
                        eItem.IncomingConnectors(X).Content = GetRoot(eItem.IncomingConnectors.Count)
                    Next X
                End If

                GetFFMpegFilter()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Gain label for n inputs summed into one output, 1/sqrt(n) to three places: 2 gives 0.707, 3
    ''' gives 0.577, 4 gives 0.5, 5 gives 0.447. Any other count gives an empty label.
    ''' </summary>
    Private Function GetRoot(pIn As Integer) As String
        Select Case pIn
            Case 2
                Return "0.707"
            Case 3
                Return "0.577"
            Case 4
                Return "0.5"
            Case 5
                Return "0.447"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Builds an input channel box, 80 by 60, whose children are fixed: Items(0) is the labelled
    ''' rectangle and Items(1) is the connection point. GetChannelMapping relies on that index.
    ''' </summary>
    Public Function CreateInputContainer(pHeader As String, pTag As String) As DiagramContainer
        Dim container = New DiagramContainer() With {
                .Header = "",
                .ItemsCanSelect = False,
                .ItemsCanMove = False
                }
        container.CanResize = False
        container.DragMode = CType(1, ContainerDragMode)
        container.ShowHeader = False
        ' The container itself refuses connector ends, so links can only attach to the small point
        ' shape inside it.
        container.CanAttachConnectorBeginPoint = False
        container.CanAttachConnectorEndPoint = False
        container.X = 0
        container.Y = 0
        container.Width = 80
        container.Height = 60
        With container
            .Appearance.BorderColor = Color.Blue
            .Appearance.BorderSize = 0

            .Items.Add(CreateChannelShape(pHeader))
            ' For an input the point sits at the bottom of the box, facing the output row below.
            .Items.Add(CreateInputPointShape(New PointFloat(container.Width * 0.5, container.Height), pTag, container))

        End With

        Return container
    End Function
    ''' <summary>
    ''' Labelled rectangle inset 2 units on each side of the 80 by 60 container (76 by 56 at 2,2);
    ''' it can't take connectors, so clicks on the label don't start links.
    ''' </summary>
    Private Function CreateChannelShape(pChannelLabel As String) As DiagramShape
        Dim shape = New DiagramShape(BasicShapes.Rectangle, 2, 2, 76, 56)
        shape.CanResize = False
        shape.CanMove = False
        shape.CanAttachConnectorBeginPoint = False
        shape.CanAttachConnectorEndPoint = False
        shape.Content = pChannelLabel
        shape.Appearance.Options.UseTextOptions = True
        shape.Appearance.Options.UseFontBold = True
        Return shape
    End Function


    ''' <summary>
    ''' Output counterpart of CreateInputContainer: same size and child order, red border, with the
    ''' connection point on the top edge.
    ''' </summary>
    Public Function CreateOutputContainer(pHeader As String, pTag As String) As DiagramContainer
        Dim container = New DiagramContainer() With {
                .Header = "",
                .ItemsCanSelect = False,
                .ItemsCanMove = False
                }
        container.CanResize = False
        container.DragMode = CType(1, ContainerDragMode)
        container.ShowHeader = False
        container.CanAttachConnectorBeginPoint = False
        container.CanAttachConnectorEndPoint = False
        container.X = 0
        container.Y = 0
        container.Width = 80
        container.Height = 60
        With container
            .Appearance.BorderColor = Color.Red
            .Appearance.BorderSize = 0

            .Items.Add(CreateChannelShape(pHeader))
            .Items.Add(CreateOutputPointShape(New PointFloat(container.Width * 0.5, container.Y), pTag, container))

        End With

        Return container
    End Function
    ''' <summary>
    ''' Connection point for an input box. Its position comes from the container, not the position
    ''' argument: with the container at 0,0 it lands at (32, 44), with its connection point at (32,
    ''' 48).
    ''' </summary>
    Private Function CreateInputPointShape(position As PointFloat, pTag As String, pContainer As DiagramContainer) As DiagramShape
        Dim shape = New DiagramShape()
        shape.Tag = pTag
        shape.Shape = BasicShapes.Ellipse
        shape.Size = New SizeF(1, 1)
        shape.Position = New PointFloat(pContainer.X + pContainer.Width * 0.5 - 8, pContainer.Y - 8 + pContainer.Height - 8)
        shape.ConnectionPoints = New PointCollection(New PointFloat() {New PointFloat(pContainer.X + pContainer.Width * 0.5 - 8, pContainer.Y - 4 + pContainer.Height - 8)})

        ' Input points accept only connector begins, so every link runs from input to output.
        shape.CanAttachConnectorBeginPoint = True
        shape.CanAttachConnectorEndPoint = False

        With shape
            .Appearance.BackColor = Color.Black
        End With
        Return shape
    End Function
    ''' <summary>
    ''' Connection point for an output box, placed at (32, 0) for a container at 0,0 and accepting
    ''' only connector ends.
    ''' </summary>
    Private Function CreateOutputPointShape(position As PointFloat, pTag As String, pContainer As DiagramContainer) As DiagramShape
        Dim shape = New DiagramShape()
        shape.Tag = pTag
        shape.Shape = BasicShapes.Ellipse
        shape.Size = New SizeF(1, 1)
        shape.Position = New PointFloat(pContainer.X + pContainer.Width * 0.5 - 8, pContainer.Y)
        shape.ConnectionPoints = New PointCollection(New PointFloat() {New PointFloat(pContainer.X + pContainer.Width * 0.5 - 8, pContainer.Y)})

        shape.CanAttachConnectorBeginPoint = False
        shape.CanAttachConnectorEndPoint = True

        With shape
            .Appearance.BackColor = Color.Red
        End With
        Return shape
    End Function

    ''' <summary>
    ''' Number of input boxes counted when the filter was last built or saved; Cancel sets it to 0.
    ''' </summary>
    Public ReadOnly Property UserDefinedRemixNoOfInputChannels() As Integer
        Get
            Return mUserDefinedRemixNoOfInputChannels
        End Get

    End Property
    ''' <summary>
    ''' Output layout name from GetOutputInfo, e.g. "5.1" or "cube".
    ''' </summary>
    Public ReadOnly Property RemixLayoutName() As String

        Get
            Return mRemixLayoutOutputName
        End Get

    End Property

    ''' <summary>
    ''' GetFFMpegFilter stores the layout name plus channel terms without "pan=". The Save button's
    ''' branch for existing text stores the textbox content as it stands.
    ''' </summary>
    Public ReadOnly Property RemixChannelsList() As String
        Get
            Return mRemixChannelsList
        End Get
    End Property


    ''' <summary>
    ''' Count of boxes created by the last output combo selection.
    ''' </summary>
    Public ReadOnly Property RemixNoOfOutputChannels() As Integer
        Get
            Return _NoOfOutputChannels
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt on every read: the 1-based channel number of each top-level input item, in diagram
    ''' item order, e.g. tag "iFL|1" yields 1.
    ''' </summary>
    Public ReadOnly Property RemixInputChannelsList() As List(Of Integer)
        Get

            Dim lInputChannels As New List(Of Integer)

            For Each item In DiagramControl1.Items
                If Not item.Tag Is Nothing Then
                    If item.Tag.ToString.StartsWith("i") Then

                        ' Input tags have the form "i<name>|<number>", so index 1 of the split is
                        ' the channel number.
                        Dim channelStr() As String = item.Tag.ToString.Split("|")

                        lInputChannels.Add(GetInt(channelStr(1)))

                    End If
                End If
            Next

            Return lInputChannels

        End Get

    End Property


    ''' <summary>
    ''' Unlike ClearDiagramChannels("Both"), this also clears the filter text.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        DiagramControl1.Items.Clear()
        txtFFmpegFilter.Text = ""
    End Sub

    ''' <summary>
    ''' Finishes the dialog: makes sure a filter exists, records the result, optionally saves the
    ''' diagram under the entered name, then closes.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' With no filter text yet, one is built; if that fails (an "Error" layout makes
        ' GetFFMpegFilter exit early), the form stays open. On success the fields are already set
        ' and the else branch is skipped.
        If txtFFmpegFilter.Text = "" Then
            GetFFMpegFilter()
            If txtFFmpegFilter.Text = "" Then
                Exit Sub
            End If
        Else
            ' The filter text already exists, possibly edited by hand, so the counts and layout
            ' name are re-read from the diagram and the text is taken as it stands.
            Dim mInputNoOfChannels As Integer = 0
            Dim mInputChannelLayout As String = ""
            GetInputInfo(mInputNoOfChannels, mInputChannelLayout)

            mUserDefinedRemixNoOfInputChannels = mInputNoOfChannels

            Dim mOutputNoOfChannels As Integer = 0
            Dim mOutputChannelLayout As String = ""
            GetOutputInfo(mOutputNoOfChannels, mOutputChannelLayout)

            mRemixLayoutOutputName = mOutputChannelLayout
            mRemixChannelsList = txtFFmpegFilter.Text
            'Put FFmpeg Filter on Clipboard

            Windows.Forms.Clipboard.SetText(mRemixChannelsList)

        End If

        'save the CurrentChannel mapping if a name has been entered
        Try
            ' A blank name skips saving; the form still closes below.
            If txtChannelMappingName.Text.Trim <> "" Then
                ' The file name is the cleaned name between the fixed prefix and ".xml", matching
                ' the pattern the restore button and Load search for.
                Dim pMappingFilename As String = "ChannelMapping-" & RemoveIllegalCharacters(txtChannelMappingName.Text.Trim, False) & ".xml"

                'Check if file exists
                If IO.File.Exists(IO.Path.Combine(gAppDataPath, pMappingFilename)) Then
                    ' Yes overwrites the file, Cancel returns to the form without closing, and No
                    ' closes without saving.
                    Dim dlgResult As DialogResult = XtraMessageBox.Show("Channel Mapping File with current name exists. Do you want to Overwrite?", "Mapping File Exists", MessageBoxButtons.YesNoCancel)

                    If dlgResult = Windows.Forms.DialogResult.Yes Then
                        'Overwrite
                        DiagramControl1.SaveDocument(IO.Path.Combine(gAppDataPath, pMappingFilename))
                    ElseIf dlgResult = Windows.Forms.DialogResult.Cancel Then
                        'Just quit
                        Exit Sub
                    Else
                        'No so close without saving
                        Me.Close()
                    End If
                Else
                    ' SaveDocument writes the whole diagram, boxes, tags and connectors, so a
                    ' restore rebuilds the same wiring.
                    DiagramControl1.SaveDocument(IO.Path.Combine(gAppDataPath, pMappingFilename))
                End If

            End If
        Catch ex As Exception
            ' On a save failure the form stays open so the user can try again.
            XtraMessageBox.Show("Error Saving Channel Mapping to file: " & " " & ex.Message)
            Exit Sub
        End Try

        ' Reached after a save, after an overwrite, or when no name was entered.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the pan filter from the current wiring: checks both sides, then joins one term per
    ''' output box after the output layout name, e.g. "pan=stereo|c0=c0|c1=c1". The result goes to
    ''' the textbox, the fields and the clipboard.
    ''' </summary>
    Private Sub GetFFMpegFilter()
        Dim mPan As String = ""
        Dim mVol As String = ""
        Dim mOutputChannel As String = ""

        Dim mInputNoOfChannels As Integer = 0
        Dim mInputChannelLayout As String = ""
        GetInputInfo(mInputNoOfChannels, mInputChannelLayout)

        ' GetInputInfo and GetOutputInfo report problems by putting a text containing "Error" in
        ' the layout argument; that text is shown and nothing is changed.
        If mInputChannelLayout.Contains("Error") Then
            XtraMessageBox.Show(mInputChannelLayout, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim mOutputNoOfChannels As Integer = 0
        Dim mOutputChannelLayout As String = ""
        GetOutputInfo(mOutputNoOfChannels, mOutputChannelLayout)

        If mOutputChannelLayout.Contains("Error") Then
            XtraMessageBox.Show(mOutputChannelLayout, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The input layout name is used only for the error check; the filter names only the output
        ' layout.
        mUserDefinedRemixNoOfInputChannels = mInputNoOfChannels

        mRemixChannelsList = ""
        mRemixLayoutOutputName = mOutputChannelLayout

        ' Terms follow the order of output boxes in the diagram; an output with no incoming
        ' connector adds an empty term, so it does not appear in the filter.
        For Each dfb In DiagramControl1.Items

            If Not dfb.Tag Is Nothing Then
                If dfb.Tag.ToString.StartsWith("o") Then
                    Call GetChannelMapping(dfb, mVol, mOutputChannel)
                    mPan = mPan & mOutputChannel
                End If
            End If


        Next

        ' E.g. layout "stereo" and terms "|c0=c0" and "|c1=0.707*c0+0.707*c1" give
        ' "stereo|c0=c0|c1=0.707*c0+0.707*c1".
        mRemixChannelsList = mOutputChannelLayout & mPan
        txtFFmpegFilter.Text = "pan=" & mRemixChannelsList

        Windows.Forms.Clipboard.SetText("pan=" & mRemixChannelsList)

    End Sub
    ''' <summary>
    ''' Builds one output's pan term in pOutputChannel from the connectors entering the box's
    ''' connection point, Items(1). It always returns True, and an unconnected output yields "".
    ''' </summary>
    Private Function GetChannelMapping(pItem As DiagramContainer, ByRef pInputChannel As String, ByRef pOutputChannel As String) As Boolean

        Dim filter As String

        'logic is  start with first connector
        'a) First time is  output put out 'inchannel = outchannel' 
        'if Output currently only mapped from one input item strip  ''c & zero base the channel numbers
        If pItem.Items(1).IncomingConnectors.Count = 0 Then
            pOutputChannel = ""
            Return True
        Else
            ' Strips "o" from a tag such as "oFR|2" to get "FR|2"; the number after "|" is then
            ' turned into the zero-based output name "c1".
            pOutputChannel = CType(pItem.Tag, String).Replace("o", "")

            'Separate out Channellabel and original position and set position base to zero
            Dim mSplit() = pOutputChannel.Split("|")
            pOutputChannel = "c" & (GetInt(mSplit(1)) - 1)

            'otherwise everytime through loop add inchannel mixing channel layout
            'b) If multiple on when connector starts put out 'volume*inchannel+' 
            'c) Last one remove the '+'
            Try
                ' The first connector opens the term as "|cN=", each later one appends "+"; e.g.
                ' two feeds labelled 0.707 from inputs 1 and 3 into output 1 give
                ' "|c0=0.707*c0+0.707*c2".
                For X As Integer = 0 To pItem.Items(1).IncomingConnectors.Count - 1

                    filter = ""

                    If X = 0 Then

                        ' The gain comes from the connector's label as parsed by GetSingle; a gain
                        ' of 0 or 1 writes no factor, so a lone connector maps straight across.
                        Dim inVol As Single = GetSingle(pItem.Items(1).IncomingConnectors(X).Content)

                        'set to "" if 0 or 1 (0 is used to indicate something has been connected)
                        If inVol <> 0 And inVol <> 1 Then
                            ' Invariant culture keeps the decimal point as "." whatever the system
                            ' locale, and "0.000" gives three decimals, e.g. 0.5 becomes "0.500".
                            filter = inVol.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture) & "*"
                        End If

                        'Separate out Channellabel and original position and set position base to zero
                        Dim mChannel = pItem.Items(1).IncomingConnectors(X).BeginItem.Tag.Split("|")

                        ' BeginItem is the input connection point, whose tag carries the input
                        ' number; because & binds more loosely than -, the expression is "c"
                        ' followed by that number minus one.
                        pOutputChannel = "|" & pOutputChannel & "=" & filter & "c" & GetInt(mChannel(1)) - 1.ToString
                    Else

                        Dim inVol As Single = GetSingle(pItem.Items(1).IncomingConnectors(X).Content)

                        'set to "" if 0 or 1 (0 is used to indicate something has been connected)
                        If inVol <> 0 And inVol <> 1 Then
                            filter = inVol.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture) & "*"
                        End If


                        'Separate out Channellabel and original position and set position base to zero
                        Dim mChannel = pItem.Items(1).IncomingConnectors(X).BeginItem.Tag.Split("|")

                        pOutputChannel = pOutputChannel & "+" & filter & "c" & GetInt(mChannel(1)) - 1.ToString
                    End If
                Next

            Catch ex As Exception

            End Try

            ' If walking the connectors throws, the term built so far is kept.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Counts top-level output boxes and maps the count to an FFmpeg layout name, using whether FC
    ''' or LFE is present to choose between layouts with the same count. Rejected counts return text
    ''' containing "Error".
    ''' </summary>
    Private Sub GetOutputInfo(ByRef pNumberofOutputChannels As Integer, ByRef pOutputChannelLayout As String)

        Dim mHasFC = False
        Dim mHasLFE = False

        ' Both outputs are reset here, so callers always get a fresh count and name.
        pOutputChannelLayout = ""
        pNumberofOutputChannels = 0

        For Each dfb In DiagramControl1.Items

            If Not dfb.Tag Is Nothing Then
                If dfb.Tag.ToString.StartsWith("o") Then
                    pNumberofOutputChannels = pNumberofOutputChannels + 1
                    ' Substring tests on tags such as "oFC|3"; "oTFC|15" does not contain "oFC",
                    ' so top channels are not counted as front centre.
                    If dfb.Tag.ToString.Contains("oFC") Then
                        mHasFC = True
                    End If
                    If dfb.Tag.ToString.Contains("oLFE") Then
                        mHasLFE = True
                    End If
                End If

            End If

        Next

        Select Case pNumberofOutputChannels
            Case 0
                pOutputChannelLayout = "Error: You must define at least 2 output channels"
                Exit Sub
            ' Three outputs are rejected with the same message as one, although the text asks only
            ' for at least two.
            Case 1, 3
                pOutputChannelLayout = "Error: You must define at least 2 output channels"
                Exit Sub
            Case 2
                pOutputChannelLayout = "stereo"
            Case 4
                pOutputChannelLayout = "quad"
            ' Five outputs: FC alone gives "5.0", LFE alone gives "4.1", both give an error, and
            ' neither falls back to "5.0".
            Case 5
                If mHasFC Then
                    pOutputChannelLayout = "5.0"
                End If
                If mHasLFE Then
                    pOutputChannelLayout = "4.1"
                End If

                If mHasFC And mHasLFE Then
                    pOutputChannelLayout = "Error: You cannot have both C and LFE in a 5 channel file"
                End If

                If pOutputChannelLayout = "" Then
                    pOutputChannelLayout = "5.0"
                End If

            Case 6
                pOutputChannelLayout = "5.1"
            Case 7
                pOutputChannelLayout = "Error: 7 channel output not supported"
            ' Eight outputs without FC, as with the 4.0.4 set FL FR BL BR TFL TFR TBL TBR, are
            ' named "cube".
            Case 8
                If mHasFC Then
                    pOutputChannelLayout = "7.1"
                Else
                    pOutputChannelLayout = "cube"
                End If
            Case 10
                pOutputChannelLayout = "5.1.4"
            Case 12
                pOutputChannelLayout = "7.1.4"
            Case 14
                pOutputChannelLayout = "9.1.4"
            Case 16
                pOutputChannelLayout = "9.1.6"
            ' Counts 9, 11, 13, 15 and 17 to 23 leave the layout empty, which GetFFMpegFilter
            ' accepts as no error.
            Case 17 To 23
            Case 24
                pOutputChannelLayout = "22.2"

        End Select

    End Sub

    ''' <summary>
    ''' Input counterpart of GetOutputInfo: counts top-level input boxes and returns a layout name
    ''' or an "Error" text.
    ''' </summary>
    Private Sub GetInputInfo(ByRef pNumberofInputChannels As Integer, ByRef pInputChannelLayout As String)

        Dim mHasC = False
        Dim mHasLFE = False

        ' Only the count is reset; the layout argument keeps the caller's value in every case that
        ' doesn't assign it (callers pass "").
        pNumberofInputChannels = 0

        For Each dfb In DiagramControl1.Items

            If Not dfb.Tag Is Nothing Then
                If dfb.Tag.ToString.StartsWith("i") Then
                    pNumberofInputChannels = pNumberofInputChannels + 1
                    ' These tests compare the whole tag with exactly "iC" or "iLFE".
                    If dfb.Tag.ToString = "iC" Then
                        mHasC = True
                    End If
                    If dfb.Tag.ToString = "iLFE" Then
                        mHasLFE = True
                    End If
                End If

            End If

        Next

        ' Mapping: 0 or 1 is an error, 2 Stereo, 3 3.0, 4 Quad, 6 5.1, 7 error, 8 7.1, 16 9.1.6.
        Select Case pNumberofInputChannels
            Case 0
                pInputChannelLayout = "Error: You must define at least 2 input channels"
                Exit Sub
            Case 1
                pInputChannelLayout = "Error: You must define at least 2 input channels"
                Exit Sub
            Case 2
                pInputChannelLayout = "Stereo"
            Case 3
                pInputChannelLayout = "3.0"
            Case 4
                pInputChannelLayout = "Quad"
            ' Five inputs: C alone gives "5.0", LFE alone "4.1", both an error; neither leaves the
            ' caller's value.
            Case 5
                If mHasC Then
                    pInputChannelLayout = "5.0"
                End If
                If mHasLFE Then
                    pInputChannelLayout = "4.1"
                End If

                If mHasC And mHasLFE Then
                    pInputChannelLayout = "Error: You cannot have both C and LFE in a 5 channel file"
                    Exit Sub
                End If

            Case 6
                pInputChannelLayout = "5.1"
            Case 7
                pInputChannelLayout = "Error: 7 channel input not supported"
            Case 8
                pInputChannelLayout = "7.1"
            ' Counts 9 to 15 and 17 to 24, including 10, 12, 14 and 24, leave the layout
            ' untouched.
            Case 9 To 15
            Case 16
                pInputChannelLayout = "9.1.6"
            Case 17 To 23
            Case 24
        End Select

    End Sub


    ''' <summary>
    ''' Checked means drawing mode (connector tool); unchecked sets no tool, so the mouse selects
    ''' and moves items.
    ''' </summary>
    Private Sub chkbtnCreateLink_CheckedChanged(sender As Object, e As EventArgs) Handles chkbtnCreateLink.CheckedChanged
        If chkbtnCreateLink.Checked Then
            DiagramControl1.OptionsBehavior.ActiveTool = DiagramControl1.OptionsBehavior.ConnectorTool
        Else
            DiagramControl1.OptionsBehavior.ActiveTool = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Works the other way round from the link button: checked turns the connector tool off.
    ''' </summary>
    Private Sub chbtnSelect_CheckedChanged(sender As Object, e As EventArgs) Handles chbtnSelect.CheckedChanged
        If chbtnSelect.Checked Then
            DiagramControl1.OptionsBehavior.ActiveTool = Nothing
        Else
            DiagramControl1.OptionsBehavior.ActiveTool = DiagramControl1.OptionsBehavior.ConnectorTool
        End If

    End Sub

    ''' <summary>
    ''' Resets the input count to 0 so a caller reading UserDefinedRemixNoOfInputChannels sees no
    ''' user remix.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mUserDefinedRemixNoOfInputChannels = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists saved mapping files, lets the user pick one, loads that diagram in place of the
    ''' current one and rebuilds the filter from it.
    ''' </summary>
    Private Sub btnRestoreSavedRemix_Click(sender As Object, e As EventArgs) Handles btnRestoreSavedRemix.Click


        Try

            Dim mappings As New List(Of clsUserMappingFile)

            ' Errors raised inside this block are passed on to the outer handler.
            Try
                ' The same search as in Load, sorted by file name so the list order is stable.
                Dim dirAppPath As IO.DirectoryInfo = New IO.DirectoryInfo(gAppDataPath)

                Dim oLogFiles As IO.FileInfo() = dirAppPath.GetFiles("ChannelMapping-*.xml")

                For Each oFile In oLogFiles.OrderBy(Function(x) x.Name)

                    ' The display name is the file name with the prefix and ".xml" removed, e.g.
                    ' "ChannelMapping-Surround.xml" shows as "Surround".
                    mappings.Add(New clsUserMappingFile() With {.FileName = oFile.Name, .MappingName = oFile.Name.Replace("ChannelMapping-", "").Replace(".xml", "")})

                Next

                If mappings.Count > 0 Then

                    Dim frmMappings As New frmSelectUserDefChannelMapping
                    frmMappings.MappingsList = mappings
                    frmMappings.ShowDialog()

                    ' Closing the picker without choosing leaves the diagram unchanged.
                    If frmMappings.SelectedMapping Is Nothing Then
                        Exit Sub
                    Else
                        Dim mapping = frmMappings.SelectedMapping

                        txtChannelMappingName.Text = mapping.MappingName

                        ' Loading replaces every diagram item with the saved wiring; the layout
                        ' combos and the output channel count are not updated.
                        DiagramControl1.LoadDocument(IO.Path.Combine(gAppDataPath, mapping.FileName))
                        GetFFMpegFilter()

                    End If
                End If
            Catch ex As Exception
                ' Rethrows unchanged so the outer handler shows one error message.
                Throw
            End Try


        Catch ex As Exception
            ' Any failure while listing, picking or loading ends up here, and the form stays open.
            XtraMessageBox.Show("Error Restoring Channel Mapping to file: " & " " & ex.Message)
        End Try

    End Sub
End Class
