Imports System.Text.RegularExpressions

Module Extensions

    ''' <summary>
    ''' Wraps the text in double quotes only when it contains a space. Null or empty gives "".
    ''' </summary>
    Public Function Quote(s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        End If

        Return If(s.IndexOf(" "c) < 0, s, """" & s & """")
    End Function



    <Runtime.CompilerServices.Extension>
    Public Function ToProper(s As String) As String 'for strings

        If String.IsNullOrEmpty(s) Then
            Return ""
        ElseIf gUseRestrictedWordProperCase And s.Contains(" ") Then
            Return CapitalizeTitle(s)
        Else
            ' ToTitleCase leaves words that are entirely upper case unchanged.
            Return Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(s)
        End If
    End Function

    Public Function CapitalizeTitle(title As String) As String
        Try
            ' Split the title into words.
            Dim words As String() = title.Split(" "c)

            For i = 0 To words.Length - 1
                ' The first word is always title-cased, even when it is an exemption. Double
                ' spaces give empty words, which are kept, so the spacing survives the join.
                If i > 0 And gDictionaryOfPropercaseExemptions.ContainsKey(words(i)) Then

                    words(i) = gDictionaryOfPropercaseExemptions(words(i))

                Else

                    Dim capsNeeded = Globalization.CultureInfo.CurrentCulture.TextInfo
                    words(i) = capsNeeded.ToTitleCase(words(i))
                End If
            Next

            ' Return the modified title.

            CapitalizeTitle = String.Join(" ", words)
        Catch ex As Exception
            ' Any failure returns the title unchanged.
            CapitalizeTitle = title
        End Try
    End Function

    ''' <summary>
    ''' Orders elements in natural sort order, which is not restricted to one problem domain.
    ''' A string is split into non-digit chunks and digit chunks. Non-digit chunks are compared
    ''' with the given string comparer, digit chunks are compared by numeric value.
    ''' Examples: 1 &lt; 2 &lt; 10 &lt; a &lt; a1 &lt; a10 &lt; b
    '''           I01 &lt; I1a &lt; I1b &lt; I10 &lt; I10a &lt; I19 &lt; I1000
    '''           Da &lt; MS-DOS &lt; Microsoft Art &lt; Microsoft Word
    ''' </summary>
    ''' <typeparam name="T">The type to be sorted.</typeparam>
    ''' <param name="items">IEnumerable to be sorted.</param>
    ''' <param name="selector">Function to extract the comparand of type string from <typeparamref name="T"/>.</param>
    ''' <param name="stringComparer">StringComparer to be used when comparing non-digit chunks.</param>
    ''' <returns>Sorted IEnumerable containing the same elements as <paramref name="items"/>.</returns>
    ''' <seealso cref="System.StringComparer"/>
    ''' <example>
    ''' <code>
    ''' Dim files = {"I19", "I1a", "I10a", "I01", "I1000", "I10", "I1b"}
    ''' Dim sorted = OrderByNatural(files, Function(t) t, StringComparer.OrdinalIgnoreCase)
    ''' Console.WriteLine(String.Join(", ", sorted))
    ''' ' Output: I01, I1a, I1b, I10, I10a, I19, I1000
    ''' </code>
    ''' </example>
    <Runtime.CompilerServices.Extension>
    Public Function OrderByNatural(Of T)(items As IEnumerable(Of T), selector As Func(Of T, String), Optional stringComparer As StringComparer = Nothing) As IEnumerable(Of T)
        ' Every digit run is zero-padded to the longest run found in any item, so a string compare
        ' matches numeric order. For example, with runs "9" and "10" the width is 2 and "09" sorts
        ' before "10". With no digits at all, Max gives Nothing, the width becomes 0 and nothing
        ' is padded. Items are enumerated twice, so they must be re-enumerable.
        Dim digitRegex = New Regex("\d+", RegexOptions.Compiled)
        Dim maxDigits = items.SelectMany(Function(i) digitRegex.Matches(selector(i)).Cast(Of Match)().Select(Function(digitChunk) CType(digitChunk.Value.Length, Integer?))).Max().GetValueOrDefault()
        Return items.OrderBy(Function(i) digitRegex.Replace(selector(i), Function(digitMatch) digitMatch.Value.PadLeft(maxDigits, "0"c)), If(stringComparer, System.StringComparer.CurrentCulture))
    End Function

    ''' <summary>
    ''' Uses two 1 MiB buffers. The next chunk is read into one buffer while the previous chunk is
    ''' still being written from the other. Waiting before each new write keeps only one write in
    ''' flight.
    ''' </summary>
    Public Sub CopyWithProgress(file As IO.FileInfo, destination As IO.FileInfo, progressCallback As Action(Of Integer))
        Dim Buffer1(1048575) As Byte
        Dim Buffer2(1048575) As Byte
        Dim BufferOneActive As Boolean = False
        Dim lastPercentage As Integer = 0
        Dim percentage As Integer
        Dim totalRead As Integer = 0

        Dim sourceLength As Long = file.Length
        Dim fileSize As Single = sourceLength
        Dim writeTask As Task = Nothing

        Using source = file.OpenRead
            Using target = destination.OpenWrite
                ' OpenWrite does not truncate, so this cuts an existing longer destination down to
                ' the source size.
                target.SetLength(source.Length)

                Dim BytesRead As Long = 0
                ' A zero-length source skips the loop, and the callback is never called.
                Do While BytesRead < sourceLength
                    totalRead = source.Read(If(BufferOneActive, Buffer1, Buffer2), 0, 1048576)
                    ' A source that ends earlier than its starting length stops the copy here.
                    If totalRead = 0 Then Exit Do
                    writeTask?.Wait()
                    writeTask = target.WriteAsync(If(BufferOneActive, Buffer1, Buffer2), 0, totalRead)
                    BufferOneActive = Not BufferOneActive
                    BytesRead += totalRead

                    ' For example, 512 KiB copied of 2 MiB gives 25. The last chunk of a full
                    ' copy gives 100.
                    percentage = (BytesRead / fileSize) * 100

                    ' report progress if this is a new percent value
                    If percentage <> lastPercentage Then
                        progressCallback(percentage)
                        lastPercentage = percentage
                    End If
                Loop

                ' The last write must finish before the streams are disposed.
                writeTask?.Wait()
            End Using
        End Using
    End Sub

End Module
