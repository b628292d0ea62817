Imports DevExpress.XtraEditors

''' <summary>
''' Holds one audio track's properties as text, either as reported or as one layer after splitting.
''' The constructor sets every string to "" so the splitters can call Split, Trim and Contains on
''' them directly. If a caller later assigns Nothing to one of these properties, the splitter throws
''' and ends in its error message and Nothing result.
''' </summary>
Public Class clsAudioStream
    Public Sub New()
        StreamInfo = ""
        Format = ""
        FormatProfile = ""
        BitDepth = ""
        SamplingRate = ""
        Channels = ""
        ChannelPositions = ""
        CompressionMode = ""
        EncodingCode = ""
        AudioExractionType = ""
    End Sub
    Public Property StreamNo As Integer
    Public Property VideoCount As Integer
    Public Property StreamInfo As String
    Public Property Format As String
    Public Property FormatProfile As String
    Public Property BitDepth As String
    Public Property SamplingRate As String
    Public Property Channels As String
    Public Property ChannelPositions As String
    Public Property CompressionMode As String
    Public Property isSubStream As Boolean  'Set True if stream is a sub stream of a Soundtrack (e.g. DTS-HD MA is a substream of X)
    Public Property EncodingCode As String  'handles the complexities of different named codecs for VelsaVo (e.g. DTS MA TrueHD Atmist dts_hd_ma)
    Public Property AudioExractionType As String
End Class
Public Class clsAudioStreams
    ''' <summary>
    ''' The result can be Nothing. The splitters return Nothing after showing an error message, and
    ''' a layer count other than 2 or 3 reaches End Function without a Return, which in Visual Basic
    ''' yields Nothing. Callers must check the result before using it.
    ''' </summary>
    Public Function GetAudioStreamSubStreams(pStream As clsAudioStream) As List(Of clsAudioStream)
        Select Case pStream.Format
            Case "PCM"
                ' The list holds pStream itself, not a copy, so changes to the returned entry also
                ' change the caller's object.
                Return New List(Of clsAudioStream) From {pStream}
            Case "DTS"
                Return GetDTSAudioStreamSubStreams(pStream)
            Case Else
                If pStream.Format.Contains(" / ") Then
                    Return GetDolbyAudioStreamSubStreams(pStream)
                Else
                    Return New List(Of clsAudioStream) From {pStream}
                End If
        End Select
    End Function
    ''' <summary>
    ''' Returns a list of sub streams for a given DTS MA (XLL) or HR (XBR) or HD HRA (XLL_X) stream
    ''' </summary>
    ''' <param name="pStream"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDTSAudioStreamSubStreams(pStream As clsAudioStream) As List(Of clsAudioStream)
        Dim mSubStreams As New List(Of clsAudioStream)
        ' The separator includes the spaces on both sides. So "96/24" stays one token, while "MA /
        ' Core" splits into {"MA", "Core"}. RemoveEmptyEntries drops zero-length pieces, for
        ' example the one left by a trailing " / ".
        Dim mArray As String() = {" / "}
        Dim mFormatProfileArray As String() = pStream.FormatProfile.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
        ' The profile count alone decides how many entries come back. Every other property is
        ' split on its own and falls back to the whole text when its count differs. For example,
        ' FormatProfile "MA / Core" with Channels "7.1" gives two entries that both show 7.1.
        Dim mProfileCount As Integer = mFormatProfileArray.Count

        Try
            Select Case mProfileCount
                Case 2
                    'This case handles DTS with XCH and XXCH channels. 
                    'These pertain to a further extension possible to legacy DTS only. XXCH is and extension to XCH.
                    'We ignore these profiles in this module, as we reduce legacy DTS to just Stereo downmix stream with the DTS ES substreams: 5.1 downmix, 6.1 full stream with Matrix channel (e.g. 3.0.1 or XCH)
                    Dim mSubstream1 As New clsAudioStream
                    Dim mSubstream2 As New clsAudioStream

                    'FormatProfile - assume array of 2: e.g. {MA/Core} or array of one: e.g. {HRA}
                    If mFormatProfileArray.Count = 2 Then
                        mSubstream1.FormatProfile = mFormatProfileArray(0).Trim
                        mSubstream2.FormatProfile = mFormatProfileArray(1).Trim
                    Else
                        mSubstream1.FormatProfile = pStream.FormatProfile.Trim
                        mSubstream2.FormatProfile = pStream.FormatProfile.Trim
                    End If

                    'CompressionMode - assume array of 2: e.g. {Lossless / Lossy}
                    Dim mCompressionModeArray As String() = pStream.CompressionMode.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mCompressionModeArray.Count = 2 Then
                        mSubstream1.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream2.CompressionMode = mCompressionModeArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.CompressionMode = pStream.CompressionMode

                        'substream
                        mSubstream2.CompressionMode = pStream.CompressionMode
                    End If

                    'SampleRate - assume array of 2: e.g. {96 kHz / 48 kHz}
                    'Note: handle case where Samplerate arry has only one value e.g. {96 kHz}. In that case write used it for both streeams
                    Dim mSamplingRateArray As String() = pStream.SamplingRate.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mSamplingRateArray.Count = 2 Then
                        mSubstream1.SamplingRate = mSamplingRateArray(0).Trim
                        mSubstream2.SamplingRate = mSamplingRateArray(1).Trim
                        ' Empty pieces are already removed by the split, so this only fires when
                        ' the first piece is whitespace. For example, "  / 48 kHz" gives {" ", "48
                        ' kHz"}. A single value such as "96 kHz" gives Count 1 and takes the Else
                        ' branch instead.
                        If mSubstream1.SamplingRate = "" Then
                            'base stream: handle case where Samplerate arry has only one value e.g. {96 kHz}. In that case use it for both streeams
                            mSubstream1.SamplingRate = mSamplingRateArray(1).Trim
                        End If
                    Else
                        'base stream
                        mSubstream1.SamplingRate = pStream.SamplingRate

                        'substream
                        mSubstream2.SamplingRate = pStream.SamplingRate
                    End If

                    'Channels - assume array of 2: e.g. {5.1 / 2.0}
                    Dim mChannelsArray As String() = pStream.Channels.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelsArray.Count = 2 Then
                        mSubstream1.Channels = mChannelsArray(0).Trim
                        mSubstream2.Channels = mChannelsArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.Channels = pStream.Channels

                        'substream
                        mSubstream2.Channels = pStream.Channels
                    End If

                    'ChannelPositions - assume array of 2: e.g. {L R C LFE Ls Rs / L R}
                    Dim mChannelPositionArray As String() = pStream.ChannelPositions.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelPositionArray.Count = 2 Then
                        mSubstream1.ChannelPositions = mChannelPositionArray(0).Trim
                        mSubstream2.ChannelPositions = mChannelPositionArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.ChannelPositions = pStream.ChannelPositions

                        'substream
                        mSubstream2.ChannelPositions = pStream.ChannelPositions
                    End If

                    'flag the substream
                    mSubstream2.isSubStream = True

                    'BitDepth: for DTS HD MA TrueHD Atmos for without Dolby Audio we use default DTS HD MA TrueHD Atmos encoding code 
                    Dim mBitDepthText As String = "16"
                    With pStream
                        If .BitDepth.Contains("24") Then mBitDepthText = "24"
                        'base stream
                        mSubstream1.Format = "DTS"
                        ' In the two-layer DTS case both entries keep the parent StreamNo. Only
                        ' the three-layer cases number the extra entries upward.
                        mSubstream1.StreamNo = .StreamNo
                        mSubstream1.BitDepth = mBitDepthText
                        mSubstream1.StreamInfo = MakeStreamInfoString(mSubstream1)

                        'substream
                        mSubstream2.Format = "DTS"
                        mSubstream2.StreamNo = .StreamNo
                        mSubstream2.BitDepth = mBitDepthText
                        ' The leading spaces and parentheses indent the extension entry under the
                        ' base entry in the displayed text. isSubStream carries the same fact as a
                        ' flag.
                        mSubstream2.StreamInfo = "   (" & MakeStreamInfoString(mSubstream2) & ")"
                    End With

                    'EncodeCode for the DTS substream
                    mSubstream1.EncodingCode = GetSDTSubStreamEncoding(mSubstream1.FormatProfile)
                    mSubstream2.EncodingCode = GetSDTSubStreamEncoding(mSubstream2.FormatProfile)

                    'add substream            
                    mSubStreams.Add(mSubstream1)
                    mSubStreams.Add(mSubstream2)

                    Return mSubStreams

                ' The three layers map in order to the base, extension and core entries, each of
                ' which gets a profile token.
                Case 3
                    'This case handles DTS with only Core channels e.g. a 5.1 Dolby Digital stream area which are a further extension possible. We ignore these
                    'profiles in this module, as we reduce legacy DTS to just Stereo downmix stream with the DTS ES substreams: 5.1 downmix, 6.1 full stream with 
                    'Matrix channel (e.g. 3.0.1 or XCH)
                    Dim mSubstream1 As New clsAudioStream
                    Dim mSubstream2 As New clsAudioStream
                    Dim mSubstream3 As New clsAudioStream

                    'FormatProfile - assume array of 3: e.g. {MA / Core (Ext)} or array of one: e.g. {HRA}
                    If mFormatProfileArray.Count = 3 Then
                        mSubstream1.FormatProfile = mFormatProfileArray(0).Trim
                        mSubstream2.FormatProfile = mFormatProfileArray(1).Trim
                        mSubstream3.FormatProfile = mFormatProfileArray(2).Trim
                    End If

                    'CompressionMode - assume array of 3: e.g. {Lossless / Lossy / Lossy}
                    Dim mCompressionModeArray As String() = pStream.CompressionMode.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    ' With two modes, the base and extension entries share the first mode and the
                    ' core gets the second. For example, "Lossless / Lossy" gives Lossless,
                    ' Lossless, Lossy. With any other count only the first two entries get the
                    ' whole text, and the core entry keeps "".
                    If mCompressionModeArray.Count = 3 Then
                        mSubstream1.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream2.CompressionMode = mCompressionModeArray(1).Trim
                        mSubstream3.CompressionMode = mCompressionModeArray(2).Trim
                    ElseIf mCompressionModeArray.Count = 2 Then
                        'core substream will only have compression mode array of 2: e.g. {Lossless / Lossy}
                        mSubstream1.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream2.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream3.CompressionMode = mCompressionModeArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.CompressionMode = pStream.CompressionMode

                        'substream
                        mSubstream2.CompressionMode = pStream.CompressionMode
                    End If

                    'SampleRate - assume array of 3: e.g. {96 kHz / 48 kHz / 48 kHz}
                    'Note: handle case where Samplerate array has only one value e.g. {96 kHz}. In that case use it for both substreams
                    Dim mSamplingRateArray As String() = pStream.SamplingRate.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    ' With two rates, all three entries take the second one, so "96 kHz / 48 kHz"
                    ' gives 48 kHz each. With one rate, or more than three, no branch matches and
                    ' all three keep "". That empty text is then passed on to ConvertTokHz.
                    If mSamplingRateArray.Count = 3 Then
                        mSubstream1.SamplingRate = mSamplingRateArray(0).Trim
                        mSubstream2.SamplingRate = mSamplingRateArray(1).Trim
                        mSubstream3.SamplingRate = mSamplingRateArray(2).Trim
                        If mSubstream1.SamplingRate = "" Then
                            'base stream: handle case where Samplerate array has only one value e.g. {96 kHz}. In that case use it for both substreams
                            mSubstream1.SamplingRate = mSamplingRateArray(1).Trim
                        End If
                    ElseIf mSamplingRateArray.Count = 2 Then
                        'core substream.
                        mSubstream1.SamplingRate = mSamplingRateArray(1).Trim 'note: use element 1, as element 0 is for HRA/MA?X
                        mSubstream2.SamplingRate = mSamplingRateArray(1).Trim
                        mSubstream3.SamplingRate = mSamplingRateArray(1).Trim
                    End If

                    'Channels - assume array of 3: e.g. {5.1 / 5.1 / 2.0}
                    Dim mChannelsArray As String() = pStream.Channels.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelsArray.Count = 3 Then
                        mSubstream1.Channels = mChannelsArray(0).Trim
                        mSubstream2.Channels = mChannelsArray(1).Trim
                        mSubstream3.Channels = mChannelsArray(2).Trim
                    Else
                        'base stream
                        mSubstream1.Channels = pStream.Channels

                        'substream
                        mSubstream2.Channels = pStream.Channels

                        'core substream
                        mSubstream3.Channels = pStream.Channels
                    End If

                    'ChannelPositions - assume array of 3: e.g. {L R C LFE Ls Rs / L R C LFE Ls Rs / L R}
                    'Note: core stream has one limitation: we assume the channel labels for the core substream are same as other substreams, 
                    'although in reality they would provide positions for the downmixed Dolby Digital DD core e.g. {L R}
                    Dim mChannelPositionArray As String() = pStream.ChannelPositions.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelPositionArray.Count = 3 Then
                        mSubstream1.ChannelPositions = mChannelPositionArray(0).Trim
                        mSubstream2.ChannelPositions = mChannelPositionArray(1).Trim
                        mSubstream3.ChannelPositions = mChannelPositionArray(2).Trim
                    Else
                        'base stream
                        mSubstream1.ChannelPositions = pStream.ChannelPositions

                        'substream
                        mSubstream2.ChannelPositions = pStream.ChannelPositions

                        'core substream
                        mSubstream3.ChannelPositions = pStream.ChannelPositions
                    End If

                    'flag the substreams
                    mSubstream2.isSubStream = True
                    mSubstream3.isSubStream = True

                    'BitDepth: for DTS HD MA (X) TrueHD Atmos without Dolby Audio we use default DTS HD MA X encoding code 
                    Dim mBitDepthText As String = "16"
                    With pStream
                        If .BitDepth.Contains("24") Then mBitDepthText = "24"
                        'base stream
                        mSubstream1.Format = "DTS"
                        mSubstream1.StreamNo = .StreamNo
                        mSubstream1.BitDepth = mBitDepthText
                        mSubstream1.StreamInfo = MakeStreamInfoString(mSubstream1)

                        'substream
                        mSubstream2.Format = "DTS"
                        ' Example: a parent StreamNo of 2 gives entries numbered 2, 3 and 4.
                        mSubstream2.StreamNo = .StreamNo + 1
                        mSubstream2.BitDepth = mBitDepthText
                        mSubstream2.StreamInfo = "   (" & MakeStreamInfoString(mSubstream2) & ")"

                        'core substream
                        mSubstream3.Format = "DTS"
                        mSubstream3.StreamNo = .StreamNo + 2
                        mSubstream3.BitDepth = mBitDepthText
                        mSubstream3.StreamInfo = "   (" & MakeStreamInfoString(mSubstream3) & ")"
                    End With

                    'EncodeCode for the DTS subtreams
                    mSubstream1.EncodingCode = GetSDTSubStreamEncoding(mSubstream1.FormatProfile)
                    mSubstream2.EncodingCode = GetSDTSubStreamEncoding(mSubstream2.FormatProfile)
                    mSubstream3.EncodingCode = GetSDTSubStreamEncoding(mSubstream3.FormatProfile)

                    'add substreams            
                    mSubStreams.Add(mSubstream1)
                    mSubStreams.Add(mSubstream2)
                    mSubStreams.Add(mSubstream3)

                    Return mSubStreams

            End Select
        Catch ex As Exception
            ' Any exception inside the split, such as one from a Nothing property, is shown in a
            ' message box. The method then returns Nothing rather than a partial list.
            XtraMessageBox.Show("Error getting Audio Sub Streams: " & ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns encoding code for a DTS substream 
    ''' </summary>
    ''' <param name="pFormatProfile">String containing profile e.g. "MA / Core (Ext)"</param>
    ''' <returns>encoding code as per VelsaVo</returns>
    ''' <remarks>List supported codes as per MediaInfo to build the strings: dts, dts_hd_ma, dts_96_24, dts_es, dts_hd_hra</remarks>
    Private Function GetSDTSubStreamEncoding(pFormatProfile As String) As String
        ' Matching is on the whole trimmed token. A profile carrying extra text, such as "Core
        ' (Ext)", falls to Case Else, shows a message box for that entry and is encoded as plain
        ' "dts". "X" returns "". No path returns Nothing.
        Select Case pFormatProfile
            Case "X"
                Return ""
            Case "MA"
                Return "dts_hd_ma"
            Case "96/24"
                Return "dts_96_24"
            Case "HR"
                Return "dts_hd_hra"
            Case "ES"
                Return "dts_es"
            Case "Core"
                Return "dts"
            Case Else
                XtraMessageBox.Show("Unknown DTS Format Profile: " & pFormatProfile)
                Return "dts"
        End Select
    End Function
    Private Function GetDolbyAudioStreamSubStreams(pStream As clsAudioStream) As List(Of clsAudioStream)
        Dim mSubStreams As New List(Of clsAudioStream)
        Dim mArray As String() = {" / "}
        ' Dolby layers are read from Format itself, and FormatProfile stays "" on every entry. For
        ' example, "TrueHD / AC-3" gives entries with Format TrueHD and AC-3.
        Dim mFormatArray As String() = pStream.Format.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
        Dim mProfileCount As Integer = mFormatArray.Count

        Try
            Select Case mProfileCount
                ' Both two-layer Dolby entries keep the parent StreamNo. They get no EncodingCode,
                ' so it stays "" from the constructor. Only the three-layer case calls
                ' GetSDolbySubStreamEncoding.
                Case 2
                    Dim mSubstream1 As New clsAudioStream
                    Dim mSubstream2 As New clsAudioStream

                    'Format - assume array of 2: e.g. {Atmos / Core (Ext)}
                    mSubstream1.Format = mFormatArray(0).Trim
                    mSubstream2.Format = mFormatArray(1).Trim

                    'CompressionMode - assume array of 2: e.g. {Lossless / Lossy}
                    Dim mCompressionModeArray As String() = pStream.CompressionMode.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mCompressionModeArray.Count = 2 Then
                        mSubstream1.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream2.CompressionMode = mCompressionModeArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.CompressionMode = pStream.CompressionMode

                        'substream
                        mSubstream2.CompressionMode = pStream.CompressionMode
                    End If

                    'SampleRate - assume array of 2: e.g. {96 kHz / 48 kHz}
                    'Note: handle case where Samplerate arry has only one value e.g. {96 kHz}. In that case write used it for both streeams
                    Dim mSamplingRateArray As String() = pStream.SamplingRate.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mSamplingRateArray.Count = 2 Then
                        mSubstream1.SamplingRate = mSamplingRateArray(0).Trim
                        mSubstream2.SamplingRate = mSamplingRateArray(1).Trim
                        ' This follows the same rule as the DTS branch: only a whitespace first
                        ' piece triggers this.
                        If mSubstream1.SamplingRate = "" Then
                            'base stream: handle case where Samplerate arry has only one value e.g. {96 kHz}. In that case use it for both streeams
                            mSubstream1.SamplingRate = mSamplingRateArray(1).Trim
                        End If
                    Else
                        'base stream
                        mSubstream1.SamplingRate = pStream.SamplingRate

                        'substream
                        mSubstream2.SamplingRate = pStream.SamplingRate
                    End If

                    'Channels - assume array of 2: e.g. {5.1 / 2.0}
                    Dim mChannelsArray As String() = pStream.Channels.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelsArray.Count = 2 Then
                        mSubstream1.Channels = mChannelsArray(0).Trim
                        mSubstream2.Channels = mChannelsArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.Channels = pStream.Channels

                        'substream
                        mSubstream2.Channels = pStream.Channels
                    End If

                    'ChannelPositions - assume array of 2: e.g. {L R C LFE Ls Rs / L R}
                    Dim mChannelPositionArray As String() = pStream.ChannelPositions.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelPositionArray.Count = 2 Then
                        mSubstream1.ChannelPositions = mChannelPositionArray(0).Trim
                        mSubstream2.ChannelPositions = mChannelPositionArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.ChannelPositions = pStream.ChannelPositions

                        'substream
                        mSubstream2.ChannelPositions = pStream.ChannelPositions
                    End If

                    'flag the substream
                    mSubstream2.isSubStream = True

                    'BitDepth: for Dolby Digital TrueHD Atmos without Dolby Audio we use default Dolby Digital TRueHD Atmos encoding code 
                    Dim mBitDepthText As String = "16"
                    With pStream
                        If .BitDepth.Contains("24") Then mBitDepthText = "24"
                        'base stream
                        mSubstream1.StreamNo = .StreamNo
                        mSubstream1.BitDepth = mBitDepthText
                        mSubstream1.StreamInfo = MakeStreamInfoString(mSubstream1)

                        'substream
                        mSubstream2.StreamNo = .StreamNo
                        mSubstream2.BitDepth = mBitDepthText
                        mSubstream2.StreamInfo = "   (" & MakeStreamInfoString(mSubstream2) & ")"
                    End With

                    'add substream            
                    mSubStreams.Add(mSubstream1)
                    mSubStreams.Add(mSubstream2)

                    Return mSubStreams

                ' Entries map in order to the Format pieces. For example, "Atmos / TrueHD / AC-3"
                ' with StreamNo 1 gives entries 1, 2 and 3 with codes "", "truehd" and "ac3".
                Case 3
                    Dim mSubstream1 As New clsAudioStream
                    Dim mSubstream2 As New clsAudioStream
                    Dim mSubstream3 As New clsAudioStream

                    'Format - assume array of 3: e.g. {Atmos / TrueHD / Core (Ext)}
                    mSubstream1.Format = mFormatArray(0).Trim
                    mSubstream2.Format = mFormatArray(1).Trim
                    mSubstream3.Format = mFormatArray(2).Trim

                    'CompressionMode - assume array of 3: e.g. {Lossless / Lossy / Lossy}
                    Dim mCompressionModeArray As String() = pStream.CompressionMode.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    ' This follows the same rule as the DTS branch: two modes give base and
                    ' extension the first mode and the core the second, and any other count leaves
                    ' the core at "".
                    If mCompressionModeArray.Count = 3 Then
                        mSubstream1.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream2.CompressionMode = mCompressionModeArray(1).Trim
                        mSubstream3.CompressionMode = mCompressionModeArray(2).Trim
                    ElseIf mCompressionModeArray.Count = 2 Then
                        'core substream will only have compression mode array of 2: e.g. {Lossless / Lossy}
                        mSubstream1.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream2.CompressionMode = mCompressionModeArray(0).Trim
                        mSubstream3.CompressionMode = mCompressionModeArray(1).Trim
                    Else
                        'base stream
                        mSubstream1.CompressionMode = pStream.CompressionMode

                        'substream
                        mSubstream2.CompressionMode = pStream.CompressionMode
                    End If

                    'SampleRate - assume array of 3: e.g. {96 kHz / 48 kHz/ 48 kHz}
                    'Note: handle case where Samplerate array has only one value e.g. {96 kHz}. In that case use it for both substreams
                    Dim mSamplingRateArray As String() = pStream.SamplingRate.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    ' This follows the same rule as the DTS branch: two rates give all three
                    ' entries the second rate, and one rate leaves all three at "".
                    If mSamplingRateArray.Count = 3 Then
                        mSubstream1.SamplingRate = mSamplingRateArray(0).Trim
                        mSubstream2.SamplingRate = mSamplingRateArray(1).Trim
                        mSubstream3.SamplingRate = mSamplingRateArray(2).Trim
                        If mSubstream1.SamplingRate = "" Then
                            'base stream: handle case where Samplerate array has only one value e.g. {96 kHz}. In that case use it for both substreams
                            mSubstream1.SamplingRate = mSamplingRateArray(1).Trim
                        End If
                    ElseIf mSamplingRateArray.Count = 2 Then
                        'core substream.
                        mSubstream1.SamplingRate = mSamplingRateArray(1).Trim 'note: use element 1, as element 0 of is for HRA/MA
                        mSubstream2.SamplingRate = mSamplingRateArray(1).Trim
                        mSubstream3.SamplingRate = mSamplingRateArray(1).Trim
                    End If

                    'Channels - assume array of 3: e.g. {5.1 / 5.1 / 2.0}
                    Dim mChannelsArray As String() = pStream.Channels.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelsArray.Count = 3 Then
                        mSubstream1.Channels = mChannelsArray(0).Trim
                        mSubstream2.Channels = mChannelsArray(1).Trim
                        mSubstream3.Channels = mChannelsArray(2).Trim
                    Else
                        'base stream
                        mSubstream1.Channels = pStream.Channels

                        'substream
                        mSubstream2.Channels = pStream.Channels

                        'core substream
                        mSubstream3.Channels = pStream.Channels
                    End If

                    'ChannelPositions - assume array of 3: e.g. {L R C LFE Ls Rs / L R C LFE Ls Rs / L R}
                    'Note: core stream has one limitation: we assume the channel labels for the core substream are same as other substreams, 
                    'although in reality they would provide positions for the downmixed Dolby Digital DD core e.g. {L R}
                    Dim mChannelPositionArray As String() = pStream.ChannelPositions.Split(mArray, StringSplitOptions.RemoveEmptyEntries)
                    If mChannelPositionArray.Count = 3 Then
                        mSubstream1.ChannelPositions = mChannelPositionArray(0).Trim
                        mSubstream2.ChannelPositions = mChannelPositionArray(1).Trim
                        mSubstream3.ChannelPositions = mChannelPositionArray(2).Trim
                    Else
                        'base stream
                        mSubstream1.ChannelPositions = pStream.ChannelPositions

                        'substream
                        mSubstream2.ChannelPositions = pStream.ChannelPositions

                        'core substream
                        mSubstream3.ChannelPositions = pStream.ChannelPositions
                    End If

                    'flag the substreams
                    mSubstream2.isSubStream = True
                    mSubstream3.isSubStream = True

                    'BitDepth: for Dolby Digital TrueHD Atmos without Dolby Audio we use default Dolby Digital TrueHD Atmos encoding code 
                    Dim mBitDepthText As String = "16"
                    With pStream
                        If .BitDepth.Contains("24") Then mBitDepthText = "24"
                        'base stream
                        mSubstream1.StreamNo = .StreamNo
                        mSubstream1.BitDepth = mBitDepthText
                        mSubstream1.StreamInfo = MakeStreamInfoString(mSubstream1)

                        'substream
                        mSubstream2.StreamNo = .StreamNo + 1
                        mSubstream2.BitDepth = mBitDepthText
                        mSubstream2.StreamInfo = "   (" & MakeStreamInfoString(mSubstream2) & ")"

                        'core substream
                        mSubstream3.StreamNo = .StreamNo + 2
                        mSubstream3.BitDepth = mBitDepthText
                        mSubstream3.StreamInfo = "   (" & MakeStreamInfoString(mSubstream3) & ")"
                    End With

                    'EncodeCode for the Dolby subtreams
                    mSubstream1.EncodingCode = GetSDolbySubStreamEncoding(mSubstream1.Format)
                    mSubstream2.EncodingCode = GetSDolbySubStreamEncoding(mSubstream2.Format)
                    mSubstream3.EncodingCode = GetSDolbySubStreamEncoding(mSubstream3.Format)

                    'add substreams            
                    mSubStreams.Add(mSubstream1)
                    mSubStreams.Add(mSubstream2)
                    mSubStreams.Add(mSubstream3)

                    Return mSubStreams

            End Select
        Catch ex As Exception
            XtraMessageBox.Show("Error getting Audio Sub Streams: " & ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' An unknown Dolby format shows a message box and returns "", the same value as "Atmos". This
    ''' function runs once per entry, so several unmatched pieces show several boxes.
    ''' </summary>
    Private Function GetSDolbySubStreamEncoding(pFormatProfile As String) As String
        Select Case pFormatProfile
            Case "Atmos"
                Return ""
            Case "TrueHD"
                Return "truehd"
            Case "AC-3"
                Return "ac3"
            Case Else
                XtraMessageBox.Show("Unknown Dolby Format Profile: " & pFormatProfile)
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Builds the display text in the order Format, Profile, Channels, BitDepth/Rate and Mode. For
    ''' example, "DTS", "MA", "7.1", "24", "48 kHz" and "Lossless" give "DTS MA 7.1Ch 24/", then the
    ''' ConvertTokHz result, then " Lossless".
    ''' </summary>
    Private Function MakeStreamInfoString(pStream As clsAudioStream) As String
        Dim mStreamInfo As String = ""
        With pStream
            mStreamInfo = .Format.Trim & " " & .FormatProfile.Trim
            'exception for object based stream with "Object Based" e.g. "TrueHD Atmos / Core 5.1 44/16 Lossless / Lossy compression" (not "TrueHD Atmos / Core Object.5.1 44/16 Lossless / Lossy compression")
            If .Channels <> "Object Based" Then mStreamInfo &= " " & .Channels & "Ch"
            mStreamInfo &= " " & GetCombinedBitDepthAndSampleRate(.BitDepth, .SamplingRate) & " " & .CompressionMode
        End With
        Return mStreamInfo
    End Function
    ''' <summary>
    ''' There is no As clause, so the return type is Object; the caller joins it into the display
    ''' text with &amp;.
    ''' </summary>
    Private Function GetCombinedBitDepthAndSampleRate(pBitDepth As String, pSampleRate As String)
        'Bitdepth is nothing for lossy. In this case we only return sample rate
        If pBitDepth.Trim = "" Then
            Return ConvertTokHz(pSampleRate)
        Else
            Return String.Format("{0}/{1}", pBitDepth, ConvertTokHz(pSampleRate))
        End If
    End Function
End Class
