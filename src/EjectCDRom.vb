' Ejects the media from every CD-ROM drive through Win32 calls. Main lists the logical drives,
' keeps those that GetDriveType reports as DRIVE_CDROM, and passes each to Eject as a
' two-character name such as "D:". Eject opens the volume as \\.\D:, then retries lock, dismount,
' allow-removal and eject in that order, and closes the handle afterwards. A failed open throws
' IOException, which also stops Main before any later drives are handled.
Imports System.Runtime.InteropServices

Public Class EjectCDRom
    ''' <summary>
    ''' Win32's failure value for CreateFile, compared by value against the returned handle.
    ''' </summary>
    Private Shared ReadOnly INVALID_HANDLE_VALUE As IntPtr = -1
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_SHARE_READ As Integer = &H1

    Private Const FSCTL_LOCK_VOLUME = &H90018
    Private Const FSCTL_DISMOUNT_VOLUME = &H90020
    Private Const IOCTL_STORAGE_EJECT_MEDIA = &H2D4808
    Private Const IOCTL_STORAGE_LOAD_MEDIA = &H2D480C
    Private Const IOCTL_STORAGE_MEDIA_REMOVAL = &H2D4804

    ''' <summary>
    ''' Only DRIVE_CDROM is tested; the others name the remaining results GetDriveType can return.
    ''' </summary>
    Private Const DRIVE_UNKNOWN = 0
    Private Const DRIVE_NO_ROOT_DIR = 1
    Private Const DRIVE_REMOVABLE = 2
    Private Const DRIVE_FIXED = 3
    Private Const DRIVE_REMOTE = 4
    Private Const DRIVE_CDROM = 5
    Private Const DRIVE_RAMDISK = 6

    <DllImport("kernel32.dll", EntryPoint:="CreateFile")> _
    Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFLagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")> _
    Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl")> _
    Private Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Byte-array overload, used for IOCTL_STORAGE_MEDIA_REMOVAL because that call needs an input
    ''' buffer; the IntPtr overload passes none.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl")> _
    Private Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As Byte(), ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="GetDriveType")> _
    Private Shared Function GetDriveType(ByVal nDrive As String) As Integer
    End Function

    Public Shared Sub Main()
        Dim Drives() As String = System.Environment.GetLogicalDrives()
        For i As Integer = 0 To Drives.Length - 1
            Dim drive As String = Drives(i)
            Dim driveType As Integer = EjectCDRom.GetDriveType(drive)
            If driveType = DRIVE_CDROM Then
                ' Drive roots come back as "D:\"; cutting the backslash makes the device path name
                ' the volume rather than its root directory.
                drive = drive.Substring(0, 2)
                EjectCDRom.Eject(drive)
            End If
        Next
    End Sub

    Public Shared Sub Eject(ByVal drive As String)
        Console.WriteLine("ドライブ{0}のメディアを排出", drive)
        Dim hDevice As IntPtr = EjectCDRom.CreateFile(String.Format("\\.\{0}", drive), GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hDevice.Equals(INVALID_HANDLE_VALUE) Then
            Throw New System.IO.IOException("CreateFile failed")
        End If
        ' Allows at most 20 passes: numTries grows after every pass that does not reach the eject,
        ' so the test numTries > 19 ends the loop after the 20th.
        Dim numTries As Integer = 0
        Dim bytes() As Byte
        Do
            ' A failed lock waits 25 ms before the next pass, up to about 20 × 25 = 500 ms in all;
            ' failed dismount or removal calls retry with no wait.
            If EjectCDRom.DeviceIoControl(hDevice, FSCTL_LOCK_VOLUME, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, IntPtr.Zero) Then
                If EjectCDRom.DeviceIoControl(hDevice, FSCTL_DISMOUNT_VOLUME, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, IntPtr.Zero) Then
                    ' A single zero byte is a PREVENT_MEDIA_REMOVAL value of false, which allows
                    ' the media to be removed.
                    ReDim bytes(0)
                    bytes(0) = 0
                    If EjectCDRom.DeviceIoControl(hDevice, IOCTL_STORAGE_MEDIA_REMOVAL, bytes, bytes.Length, IntPtr.Zero, 0, 0, IntPtr.Zero) Then
                        ' The eject result is not checked; the loop ends either way once removal
                        ' has been allowed.
                        EjectCDRom.DeviceIoControl(hDevice, IOCTL_STORAGE_EJECT_MEDIA, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, IntPtr.Zero)
                        Exit Do
                    End If
                End If
            Else
                System.Threading.Thread.Sleep(25)
            End If
            numTries += 1
            If numTries > 19 Then
                Exit Do
            End If
        Loop
        ' Runs after every path out of the loop, so the handle is closed whether or not the eject
        ' sequence succeeded.
        EjectCDRom.CloseHandle(hDevice)
    End Sub

End Class
