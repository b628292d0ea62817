Imports DevExpress.XtraDiagram

''' <summary>
''' Remix Channel Layout (frmRemixAudio, frmRemixDef): remixes, special remix + resample +
''' re-encode; and the rules they rest on (the pan filter built from the matrix editor's lines,
''' the Penteo 4.1 fix's channel order, files the chosen remix does not take).
''' </summary>
<Collection("Audio")>
Public Class AudioRemixTests
    Implements IDisposable

    ' The answers given to this class's windows do not reach other tests.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Clear()
    End Sub

    Private Shared Function LoadRemixScreen(pFolder As String, pTick As Action(Of frmRemixAudio)) As frmRemixAudio
        Dim lForm = ShowForm(New frmRemixAudio)
        pTick(lForm)
        CallPrivate(lForm, "CheckIfRemixOptionSelected")
        CallPrivate(lForm, "GetNumberOfSourceChannelsToFind")
        CallPrivate(lForm, "ImportFolderFiles", New DirectoryInfo(pFolder), True)
        lForm.cboOutputFiles.Text = "Remix Folder (under Source)"
        Return lForm
    End Function

    <Fact>
    Public Sub AddsASilentCentreToQuadsAndFolds71To51InParallel()
        Dim lFolder = NewFolder("remix")
        MakeAudio(Path.Combine(lFolder, "01 quad.flac"), "quad", 4)
        MakeAudio(Path.Combine(lFolder, "02 quad.flac"), "quad", 4)
        MakeAudio(Path.Combine(lFolder, "03 seven.flac"), "7.1", 8)
        MakeAudio(Path.Combine(lFolder, "04 stereo.flac"), "stereo", 2)
        Dim lSix = MakeAudio(Path.Combine(lFolder, "05 six.flac"), "5.1", 6)
        Using lForm = LoadRemixScreen(lFolder, Sub(f)
                                                   f.chkExpertMode.Checked = True
                                                   f.chkAddSilentChannelToQuad.Checked = True
                                                   f.chkRemix7pt1To5pt1.Checked = True
                                                   f.chkRemoveCentreAndSubChannels.Checked = True
                                               End Sub)
            ' The stereo file fits none of the ticked remixes and is not listed.
            Assert.Equal(4, lForm.GridView1.DataRowCount)
            ClickAndWait(lForm, "btnConvert_Click", "Completed 4 files")
        End Using
        Dim lOut = Path.Combine(lFolder, "Remixed")
        Assert.Equal("48000 5 5.0 3", Probe(Path.Combine(lOut, "01 quad.flac")))
        Assert.Equal("48000 5 5.0 3", Probe(Path.Combine(lOut, "02 quad.flac")))
        Assert.Equal("-inf", ChannelPeaks(Path.Combine(lOut, "02 quad.flac"))(2))
        Assert.Equal("48000 6 5.1 3", Probe(Path.Combine(lOut, "03 seven.flac")))
        Assert.False(File.Exists(Path.Combine(lOut, "04 stereo.flac")))
        ' Dropping the centre and LFE keeps each other channel (each at its own level) in its place.
        Dim lPeaks = ChannelPeaks(lSix)
        Assert.Equal({lPeaks(0), lPeaks(1), lPeaks(4), lPeaks(5)}, ChannelPeaks(Path.Combine(lOut, "05 six.flac")).ToArray)
        Assert.Equal("48000 4 quad 3", Probe(Path.Combine(lFolder, "01 quad.flac")))
    End Sub

    <Fact>
    Public Sub ResamplesAndReencodesToEac3OrFlac()
        Dim lFolder = NewFolder("resample")
        MakeAudio(Path.Combine(lFolder, "01 five.flac"), "5.1", 6)
        MakeAudio(Path.Combine(lFolder, "02 quad.flac"), "quad", 4)
        Using lForm = LoadRemixScreen(lFolder, Sub(f) f.chkRemixSpecial.Checked = True)
            Assert.Equal(2, lForm.GridView1.DataRowCount)
            lForm.chkUseEAC3.Checked = True
            SetPrivate(lForm, "_UsesEAC3", True)
            lForm.cboResampleRate.Text = "44.1 kHz"
            ClickAndWait(lForm, "btnConvert_Click", "Completed 2 files")

            ' The same files re-encoded as FLAC at a compression level, resampled to 96 kHz.
            lForm.chkUseEAC3.Checked = False
            SetPrivate(lForm, "_UsesEAC3", False)
            lForm.cboCompression.Text = "8"
            lForm.cboResampleRate.Text = "96 kHz"
            ClickAndWait(lForm, "btnConvert_Click", "Completed 2 files")
        End Using
        Dim lOut = Path.Combine(lFolder, "Remixed")
        Assert.Equal("44100 6 5.1(side) 3", Probe(Path.Combine(lOut, "01 five.eac3")))
        Assert.Equal("44100 4 quad(side) 3", Probe(Path.Combine(lOut, "02 quad.eac3")))
        Assert.Equal("96000 6 5.1 3", Probe(Path.Combine(lOut, "01 five.flac")))
        Assert.Equal("96000 4 quad 3", Probe(Path.Combine(lOut, "02 quad.flac")))
    End Sub

    <Fact>
    Public Sub Penteo41FixMovesLfeAndRearsBehindASilentCentre()
        Dim lFolder = NewFolder("penteo")
        ' A Penteo 4.1 upmix in six channels: FL FR LFE BL BR and an unused sixth channel.
        Dim lFile = MakeAudio(Path.Combine(lFolder, "01.flac"), "6c", 6, pSilent:={5})
        Assert.True(New clsConversion().DoRemix4pt1for6ch(lFile, "#REMIXED#"))
        Dim lBefore = ChannelPeaks(lFile)
        Dim lAfter = ChannelPeaks(Path.Combine(lFolder, "Remixed", "01.flac"))
        Assert.Equal({lBefore(0), lBefore(1), "-inf", lBefore(2), lBefore(3), lBefore(4)}, lAfter.ToArray)
    End Sub

    <Fact>
    Public Sub PanFilterComesFromTheLinesDrawnInTheMatrixEditor()
        Using lDef = ShowForm(New frmRemixDef)
            lDef.cboInputLayout.SelectedIndex = lDef.cboInputLayout.Properties.Items.IndexOf("5.1")
            lDef.cboOutputLayout.SelectedIndex = lDef.cboOutputLayout.Properties.Items.IndexOf("Stereo")
            Dim lPoint = Function(pTag As String) DirectCast(lDef.DiagramControl1.Items.Cast(Of Object).First(Function(i) CStr(DirectCast(i, DiagramItem).Tag) = pTag), DiagramContainer).Items(1)
            For Each lLine In {("iFL|1", "oFL|1", "1"), ("iFC|3", "oFL|1", "0.707"), ("iFR|2", "oFR|2", "1"), ("iFC|3", "oFR|2", "0.707")}
                lDef.DiagramControl1.Items.Add(New DiagramConnector With {.BeginItem = lPoint(lLine.Item1), .EndItem = lPoint(lLine.Item2), .Content = lLine.Item3})
            Next
            CallPrivate(lDef, "GetFFMpegFilter")
            Assert.Equal("stereo|c0=0.707*c0+0.707*c2|c1=0.707*c1+0.707*c2", lDef.RemixChannelsList)
            Assert.Equal(6, lDef.UserDefinedRemixNoOfInputChannels)
        End Using
    End Sub

    <Fact>
    Public Sub AppliesTheUserMatrixDrawnInTheMatrixEditor()
        Dim lFolder = NewFolder("remixuser")
        MakeAudio(Path.Combine(lFolder, "01 five.flac"), "5.1", 6)
        MakeAudio(Path.Combine(lFolder, "02 quad.flac"), "quad", 4)
        ' The matrix editor: 5.1 in, stereo out, centre shared by both sides; saved under a name.
        Dialogs("frmRemixDef") = Sub(f)
                                     Dim lDef = DirectCast(f, frmRemixDef)
                                     lDef.cboInputLayout.SelectedIndex = lDef.cboInputLayout.Properties.Items.IndexOf("5.1")
                                     lDef.cboOutputLayout.SelectedIndex = lDef.cboOutputLayout.Properties.Items.IndexOf("Stereo")
                                     Dim lPoint = Function(pTag As String) DirectCast(lDef.DiagramControl1.Items.Cast(Of Object).First(Function(i) CStr(DirectCast(i, DiagramItem).Tag) = pTag), DiagramContainer).Items(1)
                                     For Each lLine In {("iFL|1", "oFL|1"), ("iFC|3", "oFL|1"), ("iFR|2", "oFR|2"), ("iFC|3", "oFR|2")}
                                         lDef.DiagramControl1.Items.Add(New DiagramConnector With {.BeginItem = lPoint(lLine.Item1), .EndItem = lPoint(lLine.Item2)})
                                     Next
                                     lDef.txtChannelMappingName.Text = "Fold"
                                     CallPrivate(lDef, "btnSave_Click", Nothing, EventArgs.Empty)
                                 End Sub
        Using lForm = LoadRemixScreen(lFolder, Sub(f) f.ChkRemixUserDefined.Checked = True)
            ' Only the file with the matrix's input channel count is listed.
            Assert.Equal(1, lForm.GridView1.DataRowCount)
            ClickAndWait(lForm, "btnConvert_Click", "Completed 1 files")
        End Using
        Dialogs.TryRemove("frmRemixDef", Nothing)
        Assert.Equal("48000 2 stereo 3", Probe(Path.Combine(lFolder, "Remixed", "01 five.flac")))
        Assert.True(File.Exists(Path.Combine(gAppDataPath, "ChannelMapping-Fold.xml")))
    End Sub

End Class
