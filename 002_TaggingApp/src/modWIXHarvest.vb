' Builds a WiX fragment listing every file in a folder and in its bs1770gain-tools subfolder,
' saved as ProductComponents.wsx in the folder's parent. HarvestFileForFolder opens a module-level
' writer and writes ten spare GUIDs. It then makes four passes: Component blocks for the top-level
' files, Component blocks for the subfolder, then ComponentRef lines for the top-level files and
' the subfolder. WriteToWXSFile writes only through that shared writer, so HarvestFileForFolder
' must open it first.
Imports System.IO
Imports DevExpress.XtraEditors

Module modWIXHarvest
    Private _objWriter As StreamWriter
    Private _OutputFileName As String = ""

    Public Sub HarvestFileForFolder(ByVal pFolder As String)
        Dim loFolder As DirectoryInfo = New DirectoryInfo(pFolder)
        ' GetFiles on this folder throws if the subfolder does not exist; the outer handler then
        ' shows the error and stops the harvest with a partly written file.
        Dim loFolder64 As DirectoryInfo = New DirectoryInfo(pFolder & "\bs1770gain-tools")

        ' The output goes one level up, e.g. C:\Build\Release gives
        ' C:\Build\ProductComponents.wsx.
        _OutputFileName = loFolder.Parent.FullName & "\ProductComponents.wsx"
        Try
            ' AppendText adds to an existing file, so the old output is deleted first to start
            ' empty.
            If File.Exists(_OutputFileName) Then File.Delete(_OutputFileName)

            _objWriter = File.AppendText(_OutputFileName)

            'Generate Spare GUIDs
            For i = 1 To 10
                _objWriter.WriteLine("Spare Guid=" & Guid.NewGuid.ToString())

            Next
            _objWriter.Write(Environment.NewLine)

            'Core Files
            For Each aFile As FileInfo In loFolder.GetFiles("*.*").OrderBy(Function(x) x.Name)
                ' DoEvents lets the UI repaint during long folder scans.
                Application.DoEvents()
                WriteToWXSFile(aFile.Name, 1)
            Next
            _objWriter.Write(Environment.NewLine)

            'bsgain64
            For Each aFile64 As FileInfo In loFolder64.GetFiles("*.*").OrderBy(Function(x) x.Name)
                Application.DoEvents()
                WriteToWXSFile(aFile64.Name, 3)
            Next
            _objWriter.Write(Environment.NewLine)

            'Core Files
            For Each aFile As FileInfo In loFolder.GetFiles("*.*").OrderBy(Function(x) x.Name)
                Application.DoEvents()
                WriteToWXSFile(aFile.Name, 2)
            Next
            _objWriter.Write(Environment.NewLine)

            'bsgain64
            For Each aFile64 As FileInfo In loFolder64.GetFiles("*.*").OrderBy(Function(x) x.Name)
                Application.DoEvents()
                WriteToWXSFile(aFile64.Name, 2)
            Next
            _objWriter.Write(Environment.NewLine)

            _objWriter.Close()
            _objWriter.Dispose()
        Catch ex As Exception
            ' Closing on failure releases the file handle and leaves whatever was written so far.
            If _objWriter IsNot Nothing Then _objWriter.Close()
            XtraMessageBox.Show("Error in HarvestFileForFolder: " & _OutputFileName & " file - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' pType 1 writes a component sourced from the folder root, 3 from bs1770gain-tools, 4 from
    ''' mp4box, and 2 only a ComponentRef; any other value writes nothing. The Id is the file name
    ''' with spaces and hyphens removed, e.g. "my-file 1.dll" becomes "myfile1.dll". A failure is
    ''' reported per file and the caller's loop continues.
    ''' </summary>
    Private Sub WriteToWXSFile(ByVal pFileName As String, ByVal pType As Integer)
        Try
            If pType = 1 Then
                _objWriter.Write("<Component Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & " Guid=" & AddQuotes(Guid.NewGuid.ToString) & " Win64=" & AddQuotes("yes") & ">")
                _objWriter.Write(Environment.NewLine)
                _objWriter.Write("<File Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & " Source=" & AddQuotes("$(var.sourceFolder)\" & pFileName) & " KeyPath=""yes"" Checksum=""yes""/>")
                _objWriter.Write(Environment.NewLine)
                _objWriter.Write("</Component>")
                _objWriter.Write(Environment.NewLine)
            ElseIf pType = 2 Then
                _objWriter.Write("<ComponentRef Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & "/>")
                _objWriter.Write(Environment.NewLine)
            ElseIf pType = 3 Then
                _objWriter.Write("<Component Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & " Guid=" & AddQuotes(Guid.NewGuid.ToString) & " Win64=" & AddQuotes("yes") & ">")
                _objWriter.Write(Environment.NewLine)
                _objWriter.Write("<File Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & " Source=" & AddQuotes("$(var.sourceFolder)\bs1770gain-tools\" & pFileName) & " KeyPath=""yes"" Checksum=""yes""/>")
                _objWriter.Write(Environment.NewLine)
                _objWriter.Write("</Component>")
                _objWriter.Write(Environment.NewLine)
            ElseIf pType = 4 Then
                _objWriter.Write("<Component Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & " Guid=" & AddQuotes(Guid.NewGuid.ToString) & " Win64=" & AddQuotes("yes") & ">")
                _objWriter.Write(Environment.NewLine)
                _objWriter.Write("<File Id=" & AddQuotes(pFileName.Replace(" ", "").Replace("-", "")) & " Source=" & AddQuotes("$(var.sourceFolder)\mp4box\" & pFileName) & " KeyPath=""yes"" Checksum=""yes""/>")
                _objWriter.Write(Environment.NewLine)
                _objWriter.Write("</Component>")
                _objWriter.Write(Environment.NewLine)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pFileName & " file - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the text in double quotes without escaping it, so abc becomes "abc".
    ''' </summary>
    Private Function AddQuotes(ByVal pIn As String) As String
        Return """" & pIn & """"
    End Function

End Module
