''' <summary>
''' The channel player's waveform work for one file: reads the per-channel samples for the
''' waveform view (frmWaveforms3, opened when they are ready) and measures each channel's DR.
''' While it works it can be shown as a small progress panel. Tasks holds the work still running;
''' finished work removes itself.
''' </summary>
Public Class uctrlChannelWaveForms
    Private _ProgressShown As Boolean = False
    Private _DRMeter As New clsDRMeter
    Private ReadOnly _Tasks As New List(Of Task)

    Public ReadOnly Property ProgressShown As Boolean
        Get
            Return _ProgressShown
        End Get
    End Property

    ''' <summary>Per-channel DR of the last file started (complete once Tasks is empty).</summary>
    Public ReadOnly Property DRMeter As clsDRMeter
        Get
            Return _DRMeter
        End Get
    End Property

    Public ReadOnly Property Tasks As List(Of Task)
        Get
            SyncLock _Tasks
                Return _Tasks.ToList
            End SyncLock
        End Get
    End Property

    Private Sub uctrlChannelWaveForms_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then _ProgressShown = True
    End Sub

    ''' <summary>
    ''' Starts the DR measurement and the sample reading for pFileName; the waveform view opens
    ''' (owned by pOwner's form) once the samples are read.
    ''' </summary>
    Public Sub Start(pFileName As String, pOwner As Control)
        _ProgressShown = False
        _DRMeter = New clsDRMeter
        Dim lDRMeter As clsDRMeter = _DRMeter
        Track(Task.Run(Async Function()
                           Await lDRMeter.GetDRFromFile(pFileName, True)
                       End Function))
        Track(Task.Run(Sub()
                           ' The view is found by name, so this control still builds and measures DR in
                           ' a build that leaves the view out (see the README).
                           Dim lViewType As Type = GetType(uctrlChannelWaveForms).Assembly.GetType("TaggingApp.frmWaveforms3")
                           If lViewType Is Nothing Then Exit Sub
                           Dim lSamples As New clsWavSamples(pFileName)
                           If Not lSamples.GetSamplesFromFile() OrElse lSamples.ChannelsSampleLists Is Nothing Then Exit Sub
                           pOwner.BeginInvoke(Sub()
                                                  Dim lView As Object = Activator.CreateInstance(lViewType, pFileName, lSamples.ChannelsSampleLists.Count)
                                                  lView.ChannelsSampleLists = lSamples.ChannelsSampleLists
                                                  lView.LastTs = lSamples.LastTs
                                                  lView.Show(pOwner.FindForm)
                                                  lView.CreateWaveForms()
                                              End Sub)
                       End Sub))
    End Sub

    Private Sub Track(pTask As Task)
        SyncLock _Tasks
            _Tasks.Add(pTask)
        End SyncLock
        pTask.ContinueWith(Sub(t)
                               SyncLock _Tasks
                                   _Tasks.Remove(pTask)
                               End SyncLock
                           End Sub)
    End Sub
End Class
