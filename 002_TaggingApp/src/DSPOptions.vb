''' <summary>
''' The remix operations frmRemixAudio runs per file, each through clsConversion with the output
''' placement the screen chose (its backup parent folder: "" overwrites, "#REMIXED#" writes a
''' Remixed folder beside the source, anything else is a user folder).
''' </summary>
Public Class DSPOptions
    Private ReadOnly _BackUpParentFolder As String
    Private ReadOnly _ChannelsToInvert As String

    ''' <param name="pChannelsToInvert">Channels for InvertChannelPhase, one digit each from 1 ("13").</param>
    Public Sub New(pBackUpParentFolder As String, Optional pChannelsToInvert As String = "1")
        _BackUpParentFolder = pBackUpParentFolder
        _ChannelsToInvert = If(pChannelsToInvert = "", "1", pChannelsToInvert)
    End Sub

    ''' <summary>
    ''' User-defined matrix. pRemixType is the pan expression from the remix definition screen;
    ''' pProgress (may be Nothing) receives the percent done.
    ''' </summary>
    Public Function RemixChannels(pFileName As String, pInputChannels As List(Of Integer), pProgress As Action(Of Integer), pRemixType As String) As Boolean
        Dim lConversion As New clsConversion
        If pInputChannels IsNot Nothing Then lConversion.UserDefinedInputChannelsList = pInputChannels
        If pProgress IsNot Nothing Then AddHandler lConversion.Progress, Sub(p) pProgress(p)
        ' Outputs are counted from the "|cN=" clauses of the expression.
        Dim lOutputs As Integer = System.Text.RegularExpressions.Regex.Matches(pRemixType, "\|\s*c\d+\s*[=<]").Count
        Return lConversion.DoUserDefinedRemix(pFileName, _BackUpParentFolder, pRemixType, lOutputs > 8)
    End Function

    Public Function AddSilentChannelToQuad(pFileName As String) As Boolean
        Return New clsConversion().DoAddSilentChannelToQuad(pFileName, _BackUpParentFolder)
    End Function

    Public Function AddSilentCandLFEToQuad(pFileName As String) As Boolean
        Return New clsConversion().DoAddSilentCandLFEToQuad(pFileName, _BackUpParentFolder)
    End Function

    Public Function AddSilentCto5chFile(pFileName As String) As Boolean
        Return New clsConversion().DoAddSilentCTo5CHfile(pFileName, _BackUpParentFolder)
    End Function

    Public Function AddSilentLFEto5chFile(pFileName As String) As Boolean
        Return New clsConversion().DoAddSilentLFETo5CHfile(pFileName, _BackUpParentFolder)
    End Function

    ''' <summary>5.0 to quad.</summary>
    Public Function RemoveSilentCentreChannel(pFileName As String) As Boolean
        Return New clsConversion().DoDoRemoveCentreChannel(pFileName, _BackUpParentFolder)
    End Function

    ''' <summary>5.1 to quad (centre and LFE removed).</summary>
    Public Function RemoveSilentCentreChannel5p1(pFileName As String) As Boolean
        Return New clsConversion().DoRemoveCentreAndSubChannels(pFileName, _BackUpParentFolder)
    End Function

    Public Function Remix7pt1to5pt1(pFileName As String) As Boolean
        Return New clsConversion().RemixTo5pt1From7pt1(pFileName, _BackUpParentFolder)
    End Function

    ''' <summary>Inverts the polarity of the channels chosen on the screen.</summary>
    Public Function InvertChannelPhase(pFileName As String) As Boolean
        Dim lOutput As String = ""
        Return New clsConversion().InvertChannelPhase(pFileName, _BackUpParentFolder, lOutput, _ChannelsToInvert)
    End Function

    Public Function ConvertDTSFLACtoPCMFLAC(pFileName As String) As Boolean
        Return New clsConversion().DoConvertDTSFLACtoPCMFLAC(pFileName, _BackUpParentFolder)
    End Function

    Public Function RemixPenteo41Channels(pFileName As String) As Boolean
        Return New clsConversion().DoRemix4pt1for6ch(pFileName, _BackUpParentFolder)
    End Function

    Public Function MoveQuadChannelsToRear(pFileName As String) As Boolean
        Return New clsConversion().MoveQuadChannelsToRear(pFileName, _BackUpParentFolder)
    End Function

    Public Function QuadRearChannelsMovetoSLSR(pFileName As String) As Boolean
        Return New clsConversion().DoUpdateChannelMap(pFileName, _BackUpParentFolder, "quad(side)")
    End Function

    Public Function QuadRearChannelsMovetoBLBR(pFileName As String) As Boolean
        Return New clsConversion().DoUpdateChannelMap(pFileName, _BackUpParentFolder, "quad")
    End Function

    Public Function Channels5p1RearsMovetoSLSR(pFileName As String) As Boolean
        Return New clsConversion().DoUpdateChannelMap(pFileName, _BackUpParentFolder, "5.1(side)")
    End Function

    Public Function Channels5p1SidesMovetoBLBR(pFileName As String) As Boolean
        Return New clsConversion().DoUpdateChannelMap(pFileName, _BackUpParentFolder, "5.1")
    End Function

    ''' <summary>5.0: true digital silence in the centre.</summary>
    Public Function RefreshSilentChannels5p0(pFileName As String) As Boolean
        Return New clsConversion().DoDoRefreshSilentCentre(pFileName, _BackUpParentFolder)
    End Function

    ''' <summary>5.1: true digital silence in the centre and LFE.</summary>
    Public Function RefreshSilentChannels5p1(pFileName As String) As Boolean
        Return New clsConversion().DDoRefreshSilentCentreAndLFE(pFileName, _BackUpParentFolder)
    End Function
End Class
