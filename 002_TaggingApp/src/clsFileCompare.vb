Public Class clsFileCompare


    ''' <summary>
    ''' With recurse, files from all subfolders are compared by file name and length alone, so
    ''' "a\x.mp3" matches "b\x.mp3" of the same length. A missing destination means the whole
    ''' source size is required.
    ''' </summary>
    Public Function CompareFolderFilesAndGetSpaceRequired(pSource As String, pDestination As String, Optional recurse As Boolean = False) As Long
        ' returns the size in bytes of the source files that do not already exist in destination
        Dim vDestinationFiles As IO.FileInfo()
        If IO.Directory.Exists(pDestination) = True Then
            Dim vDestinationDirectory As New IO.DirectoryInfo(pDestination)
            If recurse = True Then
                vDestinationFiles = vDestinationDirectory.GetFiles("*.*", IO.SearchOption.AllDirectories)
            Else
                vDestinationFiles = vDestinationDirectory.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
            End If
        Else
            Return GetDirectorySize(pSource, recurse)
        End If
        Dim vSourceDirectory As New IO.DirectoryInfo(pSource)
        Dim vSourceFiles As IO.FileInfo()
        If recurse = True Then
            vSourceFiles = vSourceDirectory.GetFiles("*.*", IO.SearchOption.AllDirectories)
        Else
            vSourceFiles = vSourceDirectory.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
        End If

        ' A file counts as present when a destination file has its name and length, as the
        ' hash-based Except and Intersect below have always matched them.
        Dim fileEqualityComparer = New FileCompareByNameAndSize
        ' SequenceEqual is order-sensitive, so this early exit applies only when both listings
        ' hold the same files in the same order.
        If vSourceFiles.SequenceEqual(vDestinationFiles, fileEqualityComparer) Then
            Return 0
        End If
        If vSourceFiles.Intersect(vDestinationFiles, fileEqualityComparer).Count = 0 Then
            Return GetDirectorySize(pSource, recurse)
        End If

        Dim vTotalSize As Long = 0
        ' Every source file without a matching destination file is counted, including
        ' same-named source files in different subfolders.
        Dim notInArray As IEnumerable(Of IO.FileInfo) = vSourceFiles.Where(Function(s) Not vDestinationFiles.Contains(s, fileEqualityComparer))
        For Each vFileInfo In notInArray
            vTotalSize += vFileInfo.Length
        Next
        Return vTotalSize

    End Function

    ''' <summary>
    ''' Any failure, such as a missing or unreadable folder, yields 0 bytes.
    ''' </summary>
    Public Function GetDirectorySize(path As String, Optional recurse As Boolean = False) As Long
        Try
            Dim vDirectoryInfo As New System.IO.DirectoryInfo(path)
            If recurse Then
                Return (From fi As System.IO.FileInfo In vDirectoryInfo.EnumerateFiles("*.*", System.IO.SearchOption.AllDirectories)
                        Select fi.Length).Sum()
            End If
            Return (From fi As System.IO.FileInfo In vDirectoryInfo.EnumerateFiles("*.*", System.IO.SearchOption.TopDirectoryOnly)
                    Select fi.Length).Sum()
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns free space minus the required bytes, for example 10,000 free and 3,000 required
    ''' gives 7,000. A result of 0 does not tell a failure apart from an exact fit.
    ''' </summary>
    Public Function CheckIfEnoughDriveSpace(pSourceFolder As String, pDestinationFolder As String, Optional recurse As Boolean = False) As ULong
        Try
            Dim vSourceSize As ULong = CULng(CompareFolderFilesAndGetSpaceRequired(pSourceFolder, pDestinationFolder, recurse))
            Dim vDestinationDirectoryInfo As New System.IO.DirectoryInfo(pDestinationFolder)
            Dim vDrive As New IO.DriveInfo(vDestinationDirectoryInfo.Root.Name)
            Return CULng(vDrive.TotalFreeSpace) - vSourceSize
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class

Public Class FileCompareByName
    Implements IEqualityComparer(Of IO.FileInfo)
    Public Overloads Function Equals(
        ByVal x As IO.FileInfo,
        ByVal y As IO.FileInfo) _
        As Boolean Implements IEqualityComparer(Of IO.FileInfo).Equals
        If x.Name = y.Name Then
            Equals = True
        Else
            Equals = False
        End If
    End Function
    ''' <summary>
    ''' Equals compares names only, and so does this hash. In hash-based Except and
    ''' Intersect, files therefore match when their names agree.
    ''' </summary>
    Public Overloads Function GetHashCode(ByVal fi As IO.FileInfo) _
        As Integer Implements IEqualityComparer(Of IO.FileInfo).GetHashCode
        Return fi.Name.GetHashCode
    End Function
End Class

Public Class FileCompareByNameAndSize
    Implements IEqualityComparer(Of IO.FileInfo)
    Public Overloads Function Equals(
        ByVal x As IO.FileInfo,
        ByVal y As IO.FileInfo) _
        As Boolean Implements IEqualityComparer(Of IO.FileInfo).Equals
        If x.Name = y.Name And x.Length = y.Length Then
            Equals = True
        Else
            Equals = False
        End If
    End Function
    Public Overloads Function GetHashCode(ByVal fi As IO.FileInfo) _
        As Integer Implements IEqualityComparer(Of IO.FileInfo).GetHashCode
        Return (fi.Name & fi.Length).GetHashCode
    End Function
End Class
