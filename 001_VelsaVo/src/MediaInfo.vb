Imports System.Runtime.InteropServices

''' <summary>
''' Reads media properties through the native MediaInfo library (libmediainfo.so.0, Debian
''' package libmediainfo0v5), using its UTF-8 entry points.
''' </summary>
Public Class MediaInfo
    Implements IDisposable

    Private Const MediaInfoLibrary As String = "libmediainfo.so.0"
    <DllImport(MediaInfoLibrary)> Private Shared Function MediaInfoA_New() As IntPtr
    End Function
    <DllImport(MediaInfoLibrary)> Private Shared Sub MediaInfoA_Delete(Handle As IntPtr)
    End Sub
    <DllImport(MediaInfoLibrary)> Private Shared Function MediaInfoA_Open(Handle As IntPtr, FileName As String) As IntPtr
    End Function
    <DllImport(MediaInfoLibrary)> Private Shared Sub MediaInfoA_Close(Handle As IntPtr)
    End Sub
    <DllImport(MediaInfoLibrary)> Private Shared Function MediaInfoA_Inform(Handle As IntPtr, Reserved As IntPtr) As IntPtr
    End Function
    <DllImport(MediaInfoLibrary)> Private Shared Function MediaInfoA_Get(Handle As IntPtr, StreamKind As StreamKind, StreamNumber As IntPtr, Parameter As String, KindOfInfo As InfoKind, KindOfSearch As InfoKind) As IntPtr
    End Function
    <DllImport(MediaInfoLibrary)> Private Shared Function MediaInfoA_GetI(Handle As IntPtr, StreamKind As StreamKind, StreamNumber As IntPtr, Parameter As IntPtr, KindOfInfo As InfoKind) As IntPtr
    End Function
    <DllImport(MediaInfoLibrary)> Private Shared Function MediaInfoA_Option(Handle As IntPtr, [Option] As String, Value As String) As IntPtr
    End Function

    Private _Handle As IntPtr

    Public Sub New()
        _Handle = MediaInfoA_New()
        MediaInfoA_Option(_Handle, "CharSet", "UTF-8")
    End Sub

    Public Sub New(pFileName As String)
        Me.New()
        Open(pFileName)
    End Sub

    ''' <summary>Returns 1 when the file was opened, 0 otherwise.</summary>
    Public Function Open(pFileName As String) As Integer
        Return MediaInfoA_Open(_Handle, pFileName).ToInt32
    End Function

    Public Sub Close()
        MediaInfoA_Close(_Handle)
    End Sub

    ''' <summary>The whole text report, one "Name : Value" line per property.</summary>
    Public Function Inform() As String
        Return Marshal.PtrToStringAnsi(MediaInfoA_Inform(_Handle, IntPtr.Zero))
    End Function

    ''' <summary>A property by name, e.g. Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name); "" when absent.</summary>
    Public Function Get_(pStreamKind As StreamKind, pStreamNumber As Integer, pParameter As String, pKindOfInfo As InfoKind, pKindOfSearch As InfoKind) As String
        Return Marshal.PtrToStringAnsi(MediaInfoA_Get(_Handle, pStreamKind, New IntPtr(pStreamNumber), pParameter, pKindOfInfo, pKindOfSearch))
    End Function

    ''' <summary>A property by position; in the Menu stream InfoKind.Name gives a chapter's time and InfoKind.Text its title.</summary>
    Public Function Get_(pStreamKind As StreamKind, pStreamNumber As Integer, pParameter As Integer, pKindOfInfo As InfoKind) As String
        Return Marshal.PtrToStringAnsi(MediaInfoA_GetI(_Handle, pStreamKind, New IntPtr(pStreamNumber), New IntPtr(pParameter), pKindOfInfo))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _Handle <> IntPtr.Zero Then
            MediaInfoA_Close(_Handle)
            MediaInfoA_Delete(_Handle)
            _Handle = IntPtr.Zero
        End If
    End Sub
End Class
