Imports System.IO.Compression
Imports MMHUpdater

''' <summary>MMHUpdate.exe unpacks the update zip named on its command line over its own folder.</summary>
Public Class ProgramTests
    Private Shared Function RunMain(ParamArray args As String()) As String
        Dim output As New StringWriter
        Dim original = Console.Out
        Console.SetOut(output)
        Try
            Program.Main(args)
        Finally
            Console.SetOut(original)
        End Try
        Return output.ToString
    End Function

    <Fact>
    Public Sub UnpacksTheZipOverItsOwnFolder()
        Dim work = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "mmhupdate-" & Guid.NewGuid().ToString("N"))).FullName
        Dim name = Path.GetFileName(work)
        Dim target = Path.Combine(AppContext.BaseDirectory, name, "new.txt")
        Try
            ' The second update overwrites what the first one unpacked.
            For Each content In {"updated", "updated again"}
                Dim source = Directory.CreateDirectory(Path.Combine(work, content, name)).FullName
                File.WriteAllText(Path.Combine(source, "new.txt"), content)
                Dim zip = Path.Combine(work, content & ".zip")
                ZipFile.CreateFromDirectory(Path.GetDirectoryName(source), zip)

                Assert.Contains("MMH Updated Successfully", RunMain(zip))
                Assert.Equal(content, File.ReadAllText(target))
            Next
        Finally
            Directory.Delete(work, True)
            If Directory.Exists(Path.GetDirectoryName(target)) Then Directory.Delete(Path.GetDirectoryName(target), True)
        End Try
    End Sub

    <Fact>
    Public Sub ReportsAMissingZip()
        Assert.Contains("DOWNLOAD UPDATE FILE DOES NOT EXIST", RunMain(Path.Combine(Path.GetTempPath(), "no-such-update.zip")))
    End Sub
End Class
