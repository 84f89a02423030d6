' Stand-in for the Windows component Scripting.FileSystemObject, which Mono has not. CreateObject
' finds this class by its ProgId in the program's folder. Only the members that the program calls:
' the drive (mount point) that holds a path, whether it is ready, and its volume serial, which is
' the device number of that file system, as /proc/self/mountinfo lists it.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function GetDriveName(ByVal path As String) As String
            Dim fullPath As String = IO.Path.GetFullPath(path).TrimEnd("/"c) & "/"
            Return Mounts().Keys.Where(Function(mount) fullPath.StartsWith(mount.TrimEnd("/"c) & "/")).OrderBy(Function(mount) mount.Length).Last()
        End Function

        Public Function GetDrive(ByVal driveName As String) As Drive
            Return New Drive(driveName, Mounts()(driveName))
        End Function

        ' Mount point and device number ("major:minor") of each mount; a later mount on the same
        ' point hides the earlier one.
        Private Shared Function Mounts() As Dictionary(Of String, Integer)
            Dim result As New Dictionary(Of String, Integer)
            For Each line In File.ReadAllLines("/proc/self/mountinfo")
                Dim fields() As String = line.Split(" "c)
                Dim device() As String = fields(2).Split(":"c)
                Dim major As Integer = CInt(device(0)), minor As Integer = CInt(device(1))
                ' The number that stat gives as st_dev.
                result(fields(4).Replace("\040", " ")) = ((major And &HFFF) << 8) Or (minor And &HFF) Or ((minor And &HFFF00) << 12)
            Next
            Return result
        End Function
    End Class

    Public Class Drive
        Private ReadOnly rootPath As String

        Public ReadOnly Property SerialNumber As Integer

        Public Sub New(ByVal rootPath As String, ByVal serialNumber As Integer)
            Me.rootPath = rootPath
            Me.SerialNumber = serialNumber
        End Sub

        Public ReadOnly Property IsReady As Boolean
            Get
                Return Directory.Exists(rootPath)
            End Get
        End Property
    End Class
End Namespace
