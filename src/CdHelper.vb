Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

''' <summary>
''' Tells the runtime to skip its security stack walk on each call into the unmanaged functions
''' declared in this class.
''' </summary>
<System.Security.SuppressUnmanagedCodeSecurity>
Public Class CdHelper

    'const
    Private Const IOCTL_SCSI_PASS_THROUGH As Integer = &H4D004
    Private Const FILE_ATTRIBUTE_NORMAL As UInteger = &H80
    Private Const GENERIC_READ As UInteger = &H80000000UI
    Private Const GENERIC_WRITE As UInteger = &H40000000
    Private Const FILE_SHARE_READ As UInteger = 1
    Private Const FILE_SHARE_WRITE As UInteger = 2
    Private Const OPEN_EXISTING As UInteger = 3
    'Structure
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SCSI_PASS_THROUGH
        Public Length As Short
        Public ScsiStatus As Byte
        Public PathId As Byte
        Public TargetId As Byte
        Public Lun As Byte
        Public CdbLength As Byte
        Public SenseInfoLength As Byte
        Public DataIn As CommandDirection
        Public DataTransferLength As UInteger
        Public TimeOutValue As Integer
        Public DataBufferOffset As IntPtr
        Public SenseInfoOffset As Integer
        ''' <summary>
        ''' ReadMediaType assigns a 16-byte array here to match SizeConst before the structure is
        ''' marshalled.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
        Public cdb As Byte()
        Public Shared Function GetSize() As Integer
            Return Marshal.SizeOf(GetType(SCSI_PASS_THROUGH))
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure SCSI_PASS_THROUGH_WITH_BUFFERS
        Public ScsiPassThrough As SCSI_PASS_THROUGH
        Public Filler As Integer
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=32)>
        Public SenseBuffer As Byte()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=512)>
        Public DataBuffer As Byte()
        Public Shared Function GetSize() As Integer
            Return Marshal.SizeOf(GetType(SCSI_PASS_THROUGH_WITH_BUFFERS))
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure SCSI_ADDRESS
        Public Length As Integer
        Public PortNumber As Byte
        Public PathId As Byte
        Public TargetId As Byte
        Public Lun As Byte
        Public Shared Function GetSize() As Byte
            Return Marshal.SizeOf(GetType(SCSI_ADDRESS))
        End Function
    End Structure
    'API
    <DllImport("kernel32", EntryPoint:="CreateFile", SetLastError:=True)>
    Private Shared Function CreateFile(ByVal fileName As String, ByVal desiredAccess As UInteger, ByVal shareMode As UInteger, ByVal securityAttributes As IntPtr, ByVal creationDisposition As UInteger, ByVal flagsAndAttributes As UInteger, ByVal hTemplateFile As IntPtr) As SafeFileHandle
    End Function
    ''' <summary>
    ''' Overload used for the pass-through call: the buffers block is marshalled in and copied back
    ''' out by reference.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="DeviceIoControl", SetLastError:=True)>
    Private Shared Function DeviceIoControl(ByVal hVol As SafeFileHandle, ByVal controlCode As Integer, ByRef inbuffer As SCSI_PASS_THROUGH_WITH_BUFFERS, ByVal inBufferSize As Integer, ByRef outBuffer As SCSI_PASS_THROUGH_WITH_BUFFERS, ByVal outBufferSize As Integer, <Out> ByRef bytesReturned As Integer, ByVal ovelapped As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Overload used for the address query: no input buffer, and the driver fills a SCSI_ADDRESS.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="DeviceIoControl", SetLastError:=True)>
    Private Shared Function DeviceIoControl(ByVal hVol As SafeFileHandle, ByVal controlCode As Integer, ByVal inbuffer As IntPtr, ByVal inBufferSize As Integer, ByRef outBuffer As SCSI_ADDRESS, ByVal outBufferSize As Integer, <Out> ByRef bytesReturned As Integer, ByVal ovelapped As IntPtr) As Boolean
    End Function

    'Enum
    Public Enum MediaType
        CDROM = &H8
        CDR = &H9
        CDRW = &HA
        DVDROM = &H10
        DVDR = &H11
        DVDRAM = &H12
        [DVDMinusRWOvr] = &H13
        [DVDMinusRWSeq] = &H14
        [DVDMinusRDualSeq] = &H15
        [DVDMinusRDualJump] = &H16
        [DVDPlusRW] = &H1A
        [DVDPlusR] = &H1B
        [DVDPlusRWDual] = &H2A
        [DVDPlusRDual] = &H2B
        BluRayRom = &H40
        BluRayBDRSeq = &H41
        BluRayRRM = &H42
        BluRayRE = &H43
        HDDVDROM = &H50
        HDDVDR = &H51
        HDDVDRAM = &H52
        Unknown = &H0
    End Enum

    ''' <summary>
    ''' Byte-sized to match the one-byte direction field of the native header.
    ''' </summary>
    Private Enum CommandDirection As Byte
        SCSI_IOCTL_DATA_OUT = 0
        SCSI_IOCTL_DATA_IN = 1
        SCSI_IOCTL_DATA_UNSPECIFIED = 2
    End Enum

    ''' <summary>
    ''' Builds a device path from the first character of the drive name. For example, a DriveInfo
    ''' named "E:\" gives "\\.\E:". A failed open throws Win32Exception, and Using closes the handle
    ''' once the query returns or throws.
    ''' </summary>
    Public Shared Function GetMediaType(ByVal di As IO.DriveInfo) As MediaType
        Dim drv As String = String.Format("\\.\{0}:", di.Name(0))
        Using hDevice As SafeFileHandle = CreateFile(drv, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, IntPtr.Zero)
            If (hDevice.IsInvalid OrElse hDevice.IsClosed) Then
                Throw New Win32Exception()
            End If
            Return ReadMediaType(hDevice)
        End Using

    End Function

    ''' <summary>
    ''' Looks up the drive's SCSI address, then issues a 10-byte GET CONFIGURATION (0x46) command
    ''' and turns the reply's profile bytes into a MediaType.
    ''' </summary>
    Private Shared Function ReadMediaType(ByVal hDevice As Object) As MediaType
        Dim addr As SCSI_ADDRESS = GetScsiAddress(hDevice)

        Const GET_CONFIGURATION As Byte = &H46
        Dim ret As Integer

        Dim BIG As New SCSI_PASS_THROUGH_WITH_BUFFERS()
        ' Length is the size of the header alone, not of the whole block with its buffers.
        BIG.ScsiPassThrough.Length = SCSI_PASS_THROUGH.GetSize
        ' Routes the command to the path, target and LUN reported by GetScsiAddress.
        BIG.ScsiPassThrough.PathId = addr.PathId
        BIG.ScsiPassThrough.TargetId = addr.TargetId
        BIG.ScsiPassThrough.Lun = addr.Lun
        BIG.ScsiPassThrough.CdbLength = 10
        BIG.ScsiPassThrough.SenseInfoLength = 32
        BIG.ScsiPassThrough.DataIn = CommandDirection.SCSI_IOCTL_DATA_IN
        ' The lengths match the buffer sizes declared in SCSI_PASS_THROUGH_WITH_BUFFERS: 512 data
        ' bytes and 32 sense bytes. TimeOutValue is counted in seconds.
        BIG.ScsiPassThrough.DataTransferLength = 512
        BIG.ScsiPassThrough.TimeOutValue = 10
        ' Both offsets are measured from the start of the marshalled block, so the driver finds
        ' the buffers inside the same memory it was given.
        BIG.ScsiPassThrough.DataBufferOffset = Marshal.OffsetOf(GetType(SCSI_PASS_THROUGH_WITH_BUFFERS), "DataBuffer")
        BIG.ScsiPassThrough.SenseInfoOffset = Marshal.OffsetOf(GetType(SCSI_PASS_THROUGH_WITH_BUFFERS), "SenseBuffer").ToInt32
        BIG.ScsiPassThrough.cdb = New Byte(15) {}
        BIG.ScsiPassThrough.cdb(0) = GET_CONFIGURATION
        BIG.ScsiPassThrough.cdb(1) = &H2 'Get one configuration
        ' The allocation length spans CDB bytes 7 and 8. With byte 7 left at zero, it asks for 255
        ' bytes, which fits in the 512-byte DataBuffer.
        BIG.ScsiPassThrough.cdb(8) = &HFF 'Size of buffer
        ' On return, BIG holds the driver's output. The byte count written to ret is not read
        ' afterwards.
        Dim success = DeviceIoControl(hDevice, _
           IOCTL_SCSI_PASS_THROUGH, _
           BIG, _
           SCSI_PASS_THROUGH_WITH_BUFFERS.GetSize, _
           BIG, _
           SCSI_PASS_THROUGH_WITH_BUFFERS.GetSize, _
           ret, _
           System.IntPtr.Zero)
        ' The parameterless Win32Exception takes the last Win32 error, which SetLastError=True
        ' keeps for the caller.
        If Not success Then
            Throw New Win32Exception()
        End If
        ' Bytes 6 and 7 of the reply header hold the current profile. For example, byte 6 = 0 and
        ' byte 7 = &H10 give (0 << 4) Or &H10 = &H10, which is DVDROM.
        Return CType(CInt(BIG.DataBuffer(6) << 4) Or BIG.DataBuffer(7), MediaType)
    End Function

    Private Shared Function GetScsiAddress(ByVal hDevice As SafeFileHandle) As SCSI_ADDRESS
        ' Control code that returns the port, path, target and LUN of the device behind the
        ' handle.
        Const IOCTL_SCSI_GET_ADDRESS As Integer = &H41018
        Dim addr As New SCSI_ADDRESS

        Dim ret As Integer
        Dim success = DeviceIoControl(hDevice, _
                                   IOCTL_SCSI_GET_ADDRESS, _
                                   IntPtr.Zero, _
                                   0, _
                                   addr, _
                                   SCSI_ADDRESS.GetSize, _
                                   ret, _
                                   IntPtr.Zero)
        ' Failure surfaces as Win32Exception, so ReadMediaType never sends a command to an
        ' unfilled address.
        If Not success Then
            Throw New Win32Exception()
        End If
        Return addr
    End Function

End Class
