Imports System.IO
Imports System.IO.Compression

Module Program
    Sub Main(args As String())
        Try
            Dim pZipFile As String = If(args.Length > 0, args(0), "")
            Dim pDir As New DirectoryInfo("c:\")
            If pZipFile = "" Then
                ' With no argument, every zip matching the pattern in the root of C: is visited in
                ' name order, so the last one wins; for example, "MMHUpdate-1.zip" and
                ' "MMHUpdate-2.zip" leave pZipFile set to the second.
                For Each sFile As FileInfo In pDir.EnumerateFiles("MMHUpdate-*.zip").OrderBy(Function(x) x.Name)
                    pZipFile = sFile.FullName
                Next
            End If
            ' No argument and no matching file means there is nothing to apply, so the program
            ' ends without output.
            If pZipFile = "" Then Exit Sub
            ' Main is synchronous, so .Result blocks until the delayed extraction task finishes.
            Dim pResult As String = UnZipUpdateFile(pZipFile).Result
            If pResult = "SUCCESS" Then
                Console.WriteLine("MMH Updated Successfully")
            Else
                Console.WriteLine(pResult)
            End If
            Console.WriteLine(pResult)

        Catch ex As Exception
            Console.WriteLine("ERROR: " & ex.Message)
        End Try
    End Sub
    Private Async Function UnZipUpdateFile(ByVal pFileName As String) As Task(Of String)
        Await Task.Delay(1500)
        Console.WriteLine("UnZipUpdateFile: pFileName=" & pFileName)
        If File.Exists(pFileName) Then
            Console.WriteLine("UnZipUpdateFile: " & pFileName & " exists")
            Try
                Await Task.Delay(500)
                Using archive As ZipArchive = ZipFile.Open(pFileName, ZipArchiveMode.Read)
                    ' Files are extracted into the running program's own folder, and the True flag
                    ' overwrites existing files.
                    archive.ExtractToDirectory(AppContext.BaseDirectory, True)
                End Using
                Return "SUCCESS"
            Catch ex As Exception
                ' Extraction failures come back as text rather than being thrown, so Main prints
                ' them like any other result.
                Return "ERROR: " & ex.Message
            End Try
        Else
            Return "DOWNLOAD UPDATE FILE DOES NOT EXIST"
        End If
    End Function
End Module
