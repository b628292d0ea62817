' Turns one audio stream of a Matroska file into an extraction request and builds the mkvmerge
' command lines for it. ExtractAudioFromFile must run first, because it stores the file that every
' later step reads. It then maps the extraction type text to an output mode and a split flag, and
' routes to either the chapter-split path or the keep-chapters path. External programs run either
' through the progress-reporting mkvmerge wrapper, whose progress is re-raised as ProgressChanged,
' or as a hidden process wrapped in a task. Failures surface through ErrorEvent and a False
' result.
Imports System.IO


Public Class MatroskaAudioExtraction

    Private WithEvents objRunMKVMergeWithProgress As New RunMKVMergeWithProgress
    Private WithEvents oRunExeWithTickerProgress As New RunExeWithTickerProgress

    Public Event ErrorEvent(pErrorMsg As String)
    Public Event ProgressChanged(pProgress As Integer)
    Public Event IncrementProgress()

    Private mCancelProcessing As Boolean
    Private _WorkingMatroskaFile As MatroskaFile
    Private _OutputFolder As String
    Private _OutputFiles As List(Of FileInfo)

    ''' <summary>
    ''' The Description texts drive behaviour, because ExtractAudioFromFile matches substrings in
    ''' them. For example, "MKA (chapter split)" gives mode MKA with splitting, while "MKV
    ''' Chaptered" gives mode MKV without splitting. AllowableCodecs is either "ALL" or a
    ''' space-separated list of layout names.
    ''' </summary>
    Private _MatroskaAudioExtractionTypes As New List(Of AudioExtractionType) From {
        New AudioExtractionType With
        {.ID = 1, .Description = "MKA Chaptered", .AllowableCodecs = "ALL"},
        New AudioExtractionType With
        {.ID = 2, .Description = "MKV Chaptered", .AllowableCodecs = "ALL"},
        New AudioExtractionType With {.ID = 3, .Description = "MKV (chapter split)", .AllowableCodecs = "ALL"},
        New AudioExtractionType With {.ID = 4, .Description = "MKA (chapter split)", .AllowableCodecs = "ALL"},
        New AudioExtractionType With {.ID = 5, .Description = "M4A (chapter split)", .AllowableCodecs = "ALL"},
        New AudioExtractionType With {.ID = 6, .Description = "FLAC (chapter split)", .AllowableCodecs = "7.1 5.1 5.0 Quad Stereo Mono"}
    }

    Public ReadOnly Property MatroskaAudioExtractionTypes As List(Of AudioExtractionType)
        Get
            Return _MatroskaAudioExtractionTypes
        End Get
    End Property

    ''' <summary>
    ''' Maps codec or channel-layout names to channel counts, for example "5.1" gives 6 and "Dolby
    ''' Atmos" gives 16.
    ''' </summary>
    Private _MatroskaAudioStreamCodecChannels As New List(Of MediaStreamAudioCodecChannelsInfo) From {
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "Dolby Atmos", .CodecChannels = "Dolby Atmos", .NoOfChannels = 16},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "TrueHD", .CodecChannels = "TrueHD", .NoOfChannels = 8},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "EAC3", .CodecChannels = "EAC3", .NoOfChannels = 8},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "DTS:X", .CodecChannels = "DTS:X", .NoOfChannels = 8},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "DTS-HDMA", .CodecChannels = "DTS-HDMA", .NoOfChannels = 8},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "DTS", .CodecChannels = "DTS", .NoOfChannels = 6},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "7.1", .CodecChannels = "7.1", .NoOfChannels = 8},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "5.1", .CodecChannels = "5.1", .NoOfChannels = 6},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "Quad", .CodecChannels = "Quad", .NoOfChannels = 4},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "Stereo", .CodecChannels = "Stereo", .NoOfChannels = 2},
        New MediaStreamAudioCodecChannelsInfo With {.Codec = "Mono", .CodecChannels = "Mono", .NoOfChannels = 1}
    }

    Public ReadOnly Property MatroskaAudioStreamCodecChannels() _
        As List(Of MediaStreamAudioCodecChannelsInfo)

        Get
            Return _MatroskaAudioStreamCodecChannels
        End Get
    End Property

    Private _MatroskaAudioExtractionPrefsDict As Dictionary(Of String, String)

    Public ReadOnly Property MatroskaAudioExtractionPrefsDict _
        As Dictionary(Of String, String)

        Get
            Return _MatroskaAudioExtractionPrefsDict
        End Get
    End Property

    Public Sub New()

    End Sub


    Public ReadOnly Property OutputFolder As String
        Get
            Return _OutputFolder
        End Get
    End Property

    ''' <summary>
    ''' Passes the mkvmerge wrapper's progress through unchanged, so callers only need to subscribe
    ''' to this class.
    ''' </summary>
    Private Sub objRunMKVMergeWithProgress_ProgressChanged(pProgress As Integer) _
        Handles objRunMKVMergeWithProgress.ProgressChanged
        RaiseEvent ProgressChanged(pProgress)
    End Sub

    ''' <summary>
    ''' Reads _WorkingMatroskaFile, so it must be called after ExtractAudioFromFile has assigned it.
    ''' The output then lands beside the source file.
    ''' </summary>
    Private Function GetOutputFolder() As String

        ' This will be the folder that contains the original Matroska file
        _OutputFolder = _WorkingMatroskaFile.MatroskaFileInfo.DirectoryName

    End Function


    Private Sub RunExeBG(pExeName As String, pCommandLineArgs As String)

        ' Resolves the executable against the application folder and wraps it in quotes, so a path
        ' with spaces stays one token. For example, a base of C:\App\ and x.exe give
        ' "C:\App\x.exe" including the quotes.
        Dim lExeName As String = """" & Path.Combine(AppContext.BaseDirectory, pExeName) & """"

        Try

            ' Starts the executable directly, without the shell and without a visible window.
            Dim lStartInfo As ProcessStartInfo = New ProcessStartInfo(lExeName, pCommandLineArgs) With {
            .CreateNoWindow = True,
            .UseShellExecute = False,
            .WindowStyle = ProcessWindowStyle.Hidden
            }

            Using lProcess As New Process()

                lProcess.StartInfo = lStartInfo.ForMono()
                lProcess.Start()

                ' Blocks the calling thread until the program exits, which is why
                ' RunExeAndWaitAsync runs this on its own task.
                lProcess.WaitForExit()

            End Using

        Catch ex As Exception
            ' Start-up errors, such as a missing executable, are reported here and not rethrown,
            ' so the caller gets no exception.
            RaiseEvent ErrorEvent("Error running external program: " & pExeName & " " & ex.Message)

        End Try

    End Sub


    Private Async Function RunMKVMergeWithProgress(pCommandLineArgs As String) As Task(Of Boolean)

        ' Returns the wrapper's own success flag unchanged.
        Return Await objRunMKVMergeWithProgress.RunMKVMergeAsync(pCommandLineArgs)

    End Function

    Public Async Function ExtractAudioFromFile(pMatroskaFile As MatroskaFile, pAudioStream As MediaStreamInfo,
            pAudioExtractionType As String) As Task(Of Boolean)
        ' pMatroskaFile is the file to extract the audio from
        _WorkingMatroskaFile = pMatroskaFile

        ' The checks run in the order FLAC, M4A, MKA, MKV, and the first match wins. If nothing
        ' matches, the mode stays "" and both paths later return False, unless processing is
        ' cancelled.
        Dim lExtractionType As String = ""

        ' Define what we are extracting to
        If pAudioExtractionType.Contains("FLAC") Then
            lExtractionType = "FLAC"
        ElseIf pAudioExtractionType.Contains("M4A") Then
            lExtractionType = "M4A"
        ElseIf pAudioExtractionType.Contains("MKA") Then
            lExtractionType = "MKA"
        ElseIf pAudioExtractionType.Contains("MKV") Then
            lExtractionType = "MKV"
        End If

        ' Only the chapter split types split the audio
        Dim lSplitAudio As Boolean = False
        ' Contains is case-sensitive, so only the lowercase "split" found in the "(chapter split)"
        ' descriptions turns splitting on.
        If pAudioExtractionType.Contains("split") Then
            lSplitAudio = True
        End If

        ' The stream ID is the value later passed to mkvmerge's --audio-tracks option.
        Dim lOutputStreamID As Integer = pAudioStream.ID

        If lSplitAudio Then
            Return Await DoAudioSplitAudioExtraction(lExtractionType, lOutputStreamID)
        Else
            ' Only the keep-chapters path refreshes _OutputFolder first, so it reflects the
            ' current file. Passing False limits the output to the selected stream.
            GetOutputFolder()
            Return Await DoAudioExtractionKeepChapters(lExtractionType, lOutputStreamID,
                                                       _OutputFolder, False)
        End If

    End Function

    Private Async Function DoAudioSplitAudioExtraction(pOutputMode As String, pStream As Integer) _
        As Task(Of Boolean)

        ' A cancelled run returns False before the mode is checked.
        If mCancelProcessing Then
            Return False
        End If

        ' Accepts the four known modes. Any other value, including "", gives False.
        Select Case pOutputMode
            Case "MKV", "MKA", "M4A", "FLAC"
                Return True
        End Select

        Return False

    End Function

    Private Async Function DoAudioExtractionKeepChapters _
        (pOutputMode As String, pStream As Integer,
         pOutputPath As String, pUseAllAudioStreams As Boolean) As Task(Of Boolean)

        ' When cancellation is set, the whole block is skipped and the method falls through to
        ' True.
        If Not mCancelProcessing Then

            Dim lFullOutputFileName As String
            Dim lArgs As String

            ' Only MKA gets the .mka extension. M4A and FLAC never reach a command line here,
            ' because they hit Case Else below.
            If pOutputMode = "MKA" Then
                lFullOutputFileName = "Output.mka"
            Else
                lFullOutputFileName = "Output.mkv"
            End If

            Select Case pOutputMode

                Case "MKV", "MKA"
                    ' Without --audio-tracks, mkvmerge keeps every track. With it, only the given
                    ' audio track ID is kept. For example: --output "D:\Films\Output.mkv"
                    ' --audio-tracks 2 "D:\Films\Movie.mkv".
                    If pUseAllAudioStreams Then
                        lArgs =
                        "--output """ & Path.Combine(pOutputPath, lFullOutputFileName) & """ " &
                        """" & _WorkingMatroskaFile.MatroskaFileInfo.FullName & """"

                    Else
                        lArgs =
                        "--output """ & Path.Combine(pOutputPath, lFullOutputFileName) & """ " &
                        "--audio-tracks " & pStream & " """ & _WorkingMatroskaFile.MatroskaFileInfo.FullName & """"
                    End If

                Case Else
                    Return False

            End Select

        End If

        Return True

    End Function

    Private Async Function RunMKVMergeSplitAndWait(pOutputMode As String, pStream As Integer,
                                                   pOutputPath As String,
                                                   pUseAllAudioStreams As Boolean) _
                                                        As Task(Of Boolean)
        Dim lArgs As String

        ' Every variant appends "--split chapters:all", which makes mkvmerge start a new output
        ' file at each chapter boundary.
        If pOutputMode = "MKV" Then

            If pUseAllAudioStreams Then
                lArgs = "--output """ & Path.Combine(pOutputPath, "Output.mkv") & """ " &
                        """" & _WorkingMatroskaFile.MatroskaFileInfo.FullName &
                         """ --split chapters:all"
            Else
                lArgs = "--output """ & Path.Combine(pOutputPath, "Output.mkv") & """ " &
                        "--audio-tracks " & pStream & " """ &
                        _WorkingMatroskaFile.MatroskaFileInfo.FullName &
                         """ --split chapters:all"
            End If

        ElseIf pOutputMode = "MKA" Or pOutputMode = "M4A" Then

            If pUseAllAudioStreams Then
                ' The MKA and M4A modes share the Output.mka name and add --no-video, so only the
                ' audio and other non-video tracks remain.
                lArgs = "--output """ & Path.Combine(pOutputPath, "Output.mka") &
                    """ --no-video """ &
                    _WorkingMatroskaFile.MatroskaFileInfo.FullName & """ --split chapters:all"
            Else
                lArgs = "--output """ & Path.Combine(pOutputPath, "Output.mka") & """ " &
                    "--audio-tracks " & pStream & " " &
                    "--no-video """ & _WorkingMatroskaFile.MatroskaFileInfo.FullName &
                     """ --split chapters:all"
            End If

        Else
            ' Any other mode, such as FLAC, builds no arguments and fails straight away.
            Return False
        End If

        Try
            ' Any exception from the wrapper becomes an ErrorEvent and a False result.
            Await objRunMKVMergeWithProgress.RunRunMKVMergeAndGetOutputAsync(lArgs)
        Catch ex As Exception
            RaiseEvent ErrorEvent( _
                "Error running external program: MKVmerge " & ex.Message)
            Return False
        End Try

        Return True

    End Function

    Private Async Function RunExeAndWaitAsync(pExeName As String, pCommandLineArgs As String) As Task(Of Boolean)

        ' Wrap the synchronous code in a Task
        Dim lTask As New Task(Sub() RunExeBG(pExeName, pCommandLineArgs),
                              TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        lTask.Start()
        ' Awaiting the task keeps the caller from continuing until the process has finished. The
        ' result below is True even when RunExeBG reported an error, since it reports through
        ' ErrorEvent and does not throw.
        Await lTask

        ' Return True to indicate successful completion
        Return True
    End Function

End Class
