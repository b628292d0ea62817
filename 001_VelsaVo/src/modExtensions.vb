Imports System.Runtime.CompilerServices
Imports System.Threading

''' <summary>
''' Members that Mono 6.8 or TagLibSharp 2.3.0 lack, as extension methods that every project
''' importing VelsaVo can call.
''' </summary>
Public Module modExtensions
    ''' <summary>Ends when the process has exited and its redirected output is read; a cancelled token ends the wait with OperationCanceledException.</summary>
    <Extension>
    Public Function WaitForExitAsync(pProcess As Process, Optional pCancellationToken As CancellationToken = Nothing) As Task
        Return Task.Run(Sub()
                            Do Until pProcess.WaitForExit(100)
                                pCancellationToken.ThrowIfCancellationRequested()
                            Loop
                            pProcess.WaitForExit()
                        End Sub, pCancellationToken)
    End Function

    ''' <summary>
    ''' Mono 6.8 ignores ProcessStartInfo.ArgumentList and takes a quoted FileName literally, so before
    ''' a start the quotes come off FileName and the ArgumentList entries move into Arguments, each
    ''' quoted the way Mono splits them. Returns the same start info.
    ''' </summary>
    <Extension>
    Public Function ForMono(pStartInfo As ProcessStartInfo) As ProcessStartInfo
        pStartInfo.FileName = pStartInfo.FileName.Trim(""""c)
        If pStartInfo.ArgumentList.Count > 0 Then
            pStartInfo.Arguments = String.Join(" ", pStartInfo.ArgumentList.Select(Function(a) """" & a.Replace("\", "\\").Replace("""", "\""") & """"))
            pStartInfo.ArgumentList.Clear()
        End If
        Return pStartInfo
    End Function

    ''' <summary>From pMinValue up to, not including, pMaxValue.</summary>
    <Extension>
    Public Function NextInt64(pRandom As Random, pMinValue As Long, pMaxValue As Long) As Long
        Return pMinValue + CLng(Math.Floor(pRandom.NextDouble() * (pMaxValue - pMinValue)))
    End Function

    ''' <summary>
    ''' The disc subtitle: the DISCSUBTITLE field of a Xiph comment (FLAC, Ogg), as in Matroska
    ''' tags; other formats keep it in TagLib's Subtitle. VB has no extension properties, so
    ''' writing it is SetDiscSubtitle.
    ''' </summary>
    <Extension>
    Public Function DiscSubtitle(pTag As TagLib.Tag) As String
        Dim x = XiphCommentOf(pTag)
        Return If(x Is Nothing, pTag.Subtitle, x.GetFirstField("DISCSUBTITLE"))
    End Function

    <Extension>
    Public Sub SetDiscSubtitle(pTag As TagLib.Tag, pValue As String)
        Dim x = XiphCommentOf(pTag)
        If x Is Nothing Then pTag.Subtitle = pValue Else x.SetField("DISCSUBTITLE", pValue)
    End Sub

    Private Function XiphCommentOf(pTag As TagLib.Tag) As TagLib.Ogg.XiphComment
        If TypeOf pTag Is TagLib.Ogg.XiphComment Then Return pTag
        If TypeOf pTag Is TagLib.CombinedTag Then Return DirectCast(pTag, TagLib.CombinedTag).Tags.Select(AddressOf XiphCommentOf).FirstOrDefault(Function(x) x IsNot Nothing)
        Return Nothing
    End Function
End Module
