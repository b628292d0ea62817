' Stand-in for the NAudio.Flac library (not served by any registry here): FlacReader gives the decoded
' PCM of a FLAC file (WaveFormat, Length, Read), as clsWavSamples.vb reads it. Decoding is handed on to the
' flac tool (ffmpeg when flac is missing) into a temporary WAV file, read with NAudio's WaveFileReader.
Imports NAudio.Wave

Namespace NAudio.Flac

    Public Class FlacReader
        Inherits WaveStream

        Private ReadOnly _TempWav As String
        Private _Reader As WaveFileReader

        Public Sub New(fileName As String)
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("FLAC file not found", fileName)
            _TempWav = Path.Combine(Path.GetTempPath(), "flacreader-" & Guid.NewGuid.ToString("N") & ".wav")
            If Not Decode("flac", $"-d -s -f -o ""{_TempWav}"" ""{fileName}""") Then
                If Not Decode("ffmpeg", $"-v error -y -i ""{fileName}"" -map 0:a:0 -f wav ""{_TempWav}""") Then
                    DeleteTemp()
                    Throw New InvalidDataException("Could not decode FLAC file (flac/ffmpeg): " & fileName)
                End If
            End If
            _Reader = New WaveFileReader(_TempWav)
        End Sub

        Private Function Decode(pTool As String, pArguments As String) As Boolean
            Try
                Using lProcess = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(pTool, pArguments) With {
                        .UseShellExecute = False, .CreateNoWindow = True, .RedirectStandardError = True})
                    lProcess.StandardError.ReadToEnd()
                    lProcess.WaitForExit()
                    Return lProcess.ExitCode = 0 AndAlso File.Exists(_TempWav)
                End Using
            Catch ex As ComponentModel.Win32Exception
                Return False ' tool not installed
            End Try
        End Function

        Public Overrides ReadOnly Property WaveFormat As WaveFormat
            Get
                Return _Reader.WaveFormat
            End Get
        End Property

        ''' <summary>Length of the decoded PCM in bytes.</summary>
        Public Overrides ReadOnly Property Length As Long
            Get
                Return _Reader.Length
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Return _Reader.Position
            End Get
            Set(value As Long)
                _Reader.Position = value
            End Set
        End Property

        ''' <summary>Fills the buffer as far as the PCM reaches.</summary>
        Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
            Dim lTotal As Integer = 0
            Do While lTotal < count
                Dim lRead As Integer = _Reader.Read(buffer, offset + lTotal, count - lTotal)
                If lRead = 0 Then Exit Do
                lTotal += lRead
            Loop
            Return lTotal
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _Reader IsNot Nothing Then
                _Reader.Dispose()
                _Reader = Nothing
                DeleteTemp()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub DeleteTemp()
            Try
                If File.Exists(_TempWav) Then File.Delete(_TempWav)
            Catch ex As IOException
            End Try
        End Sub
    End Class

End Namespace
