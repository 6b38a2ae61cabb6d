' Reports physical, page-file and virtual memory figures from a Windows memory-status snapshot,
' plus the process's managed-heap size and working set. It also offers garbage-collection and
' working-set trimming helpers. The shared constructor calls Refresh once, which picks the 64-bit
' or 32-bit kernel32 structure from Basics.GetOperationSystemBitType and fills the matching cached
' field. The figure properties read whichever structure _Op selects, so their values stay stale
' until Refresh runs again. The unit-taking properties divide a byte count by the integer value of
' a ByteUnit and round the result.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.GC
Imports System.Runtime.InteropServices.UnmanagedType
Imports DALDATOR.Framework.Core.Enums

Namespace Classes
Public NotInheritable Class MemoryEx

    ''' <summary>
    ''' Suffix formats, indexed by how many times BytesToString divided by 1024, from bytes up to
    ''' exabytes.
    ''' </summary>
    Private Shared _bytesToStringFormat() As String = New String() {"{0}bytes", "{0}KB", "{0}MB", "{0}GB", "{0}TB", "{0}PB", "{0}EB"}

#Region "Kernel Methods"
    <DllImport("kernel32.dll", SetLastError:=True)> Friend Shared Function GlobalMemoryStatusEx(ByRef lpBuffer As MEMORYSTATUSEX) As Boolean
    End Function

    Friend Declare Sub GlobalMemoryStatus Lib "kernel32.dll" (ByRef lpBuffer As MEMORYSTATUS)
#End Region

#Region "Kernel32.dll Members"
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (process As IntPtr, minimumWorkingSetSize As IntPtr, maximumWorkingSetSize As IntPtr) As Integer
#End Region

#Region "Working with memory"

    <StructLayout(LayoutKind.Sequential)>
    Friend Structure MEMORYSTATUS
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As Integer
        Public dwAvailPhys As Integer
        Public dwTotalPageFile As Integer
        Public dwAvailPageFile As Integer
        Public dwTotalVirtual As Integer
        Public dwAvailVirtual As Integer
    End Structure


    ''' <summary>
    ''' Two 32-bit and seven 64-bit fields make 64 bytes, the size Refresh writes into dwLength.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend Structure MEMORYSTATUSEX
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As System.UInt64
        Public dwAvailPhys As System.UInt64
        Public dwTotalPageFile As System.UInt64
        Public dwAvailPageFile As System.UInt64
        Public dwTotalVirtual As System.UInt64
        Public dwAvailVirtual As System.UInt64
        Public dwAvailExtendedVirtual As System.UInt64
    End Structure

    ''' <summary>
    ''' Only the snapshot matching _Op is filled, and _Op also decides which one the properties
    ''' read.
    ''' </summary>
    Friend Shared _MEMORYSTATUSEX As MEMORYSTATUSEX
    Friend Shared _MEMORYSTATUS As MEMORYSTATUS
    Friend Shared _Op As OperationSystemBitType


    ''' <summary>
    ''' With a unit whose integer value is 1048576, 8,589,934,592 bytes gives 8192. digits and mode
    ''' go straight to Math.Round.
    ''' </summary>
    Public Shared ReadOnly Property mTotal(Optional unit As ByteUnit = ByteUnit.Byte, Optional digits As Integer = 2, Optional mode As MidpointRounding = MidpointRounding.ToEven) As Single
        Get
            Return CSng(Math.Round(CDbl(TotalPhysical) / CInt(unit), digits, mode))
        End Get
    End Property

    Public Shared ReadOnly Property mFree(Optional unit As ByteUnit = ByteUnit.Byte, Optional digits As Integer = 2, Optional mode As MidpointRounding = MidpointRounding.ToEven) As Single
        Get
            Return CSng(Math.Round(CDbl(AvaliablePhysical) / CInt(unit), digits, mode))
        End Get
    End Property

    ''' <summary>
    ''' Both operands are already rounded to digits, so the difference is taken after rounding
    ''' rather than from raw bytes.
    ''' </summary>
    Public Shared ReadOnly Property mBusy(Optional unit As ByteUnit = ByteUnit.Byte, Optional digits As Integer = 2, Optional mode As MidpointRounding = MidpointRounding.ToEven) As Single
        Get
            Return mTotal(unit, digits, mode) - mFree(unit, digits, mode)
        End Get
    End Property

    ''' <summary>
    ''' GC.GetTotalMemory(False) counts managed heap bytes without forcing a collection first.
    ''' </summary>
    Public Shared ReadOnly Property mTempData(Optional unit As ByteUnit = ByteUnit.Byte, Optional digits As Integer = 2, Optional mode As MidpointRounding = MidpointRounding.ToEven) As Single
        Get
            Return CSng(Math.Round(CDbl(GC.GetTotalMemory(False)) / CInt(unit), digits, mode))
        End Get
    End Property

    Public Shared ReadOnly Property mApplication(Optional unit As ByteUnit = ByteUnit.Byte, Optional digits As Integer = 2, Optional mode As MidpointRounding = MidpointRounding.ToEven) As Single
        Get
            Return CSng(Math.Round(CDbl(Environment.WorkingSet) / CInt(unit), digits, mode))
        End Get
    End Property

    ''' <summary>
    ''' Each pass divides by 1024, so 1,572,864 becomes 1536, then 1.5, giving "1.5MB". Negative or
    ''' small inputs stay in bytes, and Long.MaxValue stops at index 6, about 8EB.
    ''' </summary>
    Public Shared Function BytesToString(bytes As Long) As String
        Dim value As Double = bytes
        Dim formats() As String = _bytesToStringFormat
        Dim index As Integer = 0
        While index < formats.Length AndAlso value >= 1024
            value = 100 * value / 1024 / 100
            index += 1
        End While
        Return String.Format(_bytesToStringFormat(index), Math.Round(value, 2))
    End Function


    Shared Sub New()
        Refresh()
    End Sub

    Public Shared Sub Refresh()
        _Op = Basics.GetOperationSystemBitType()
        If _Op = OperationSystemBitType.x64 Then
            ' GlobalMemoryStatusEx needs dwLength set to the structure size before the call, while
            ' GlobalMemoryStatus sets its own length. For any other bitness neither structure is
            ' filled, and the properties fall back to -1 or 0.
            _MEMORYSTATUSEX.dwLength = 64
            GlobalMemoryStatusEx(_MEMORYSTATUSEX)
        ElseIf _Op = OperationSystemBitType.x86 Then
            GlobalMemoryStatus(_MEMORYSTATUS)
        End If
    End Sub


    ''' <summary>
    ''' Percentage of physical memory in use, from 0 to 100, or -1 when the bitness is neither x64
    ''' nor x86.
    ''' </summary>
    Public Shared ReadOnly Property MemoryLoad() As Integer
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwMemoryLoad
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwMemoryLoad
            End If
            Return -1
        End Get
    End Property

    Public Shared ReadOnly Property TotalPhysical() As System.UInt64
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwTotalPhys
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwTotalPhys
            End If
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property AvaliablePhysical() As UInt64
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwAvailPhys
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwAvailPhys
            End If
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property TotalPageFile() As UInt64
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwTotalPageFile
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwTotalPageFile
            End If
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property AvailablePageFile As UInt64
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwAvailPageFile
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwAvailPageFile
            End If
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property TotalVirtual As UInt64
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwTotalVirtual
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwTotalVirtual
            End If
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property AvailableVirtual As UInt64
        Get
            If _Op = OperationSystemBitType.x64 Then
                Return _MEMORYSTATUSEX.dwAvailVirtual
            ElseIf _Op = OperationSystemBitType.x86 Then
                Return _MEMORYSTATUS.dwAvailVirtual
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Takes a byte count and throws when the available virtual address space is equal to it or
    ''' below it. A negative value never throws, because the unsigned figure is at least 0.
    ''' </summary>
    Public Shared Sub CheckMemory(minimumRequiredMemory As Integer)
        Refresh()
        If AvailableVirtual <= minimumRequiredMemory Then
            Throw New OutOfMemoryException(Helper.Messages.OutOfMemory)
        End If
    End Sub

#End Region

#Region "Working with Garbage collector"

    Public Shared Sub ClearCache()
        Collect()
    End Sub

    ''' <summary>
    ''' Collecting first queues finalizable objects, and WaitForPendingFinalizers lets them run.
    ''' Passing -1 for both sizes then asks Windows to trim the working set as far as it can; that
    ''' last call is made only on NT platforms.
    ''' </summary>
    Public Shared Sub FlushMemory()
        Collect()
        WaitForPendingFinalizers()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, New IntPtr(-1), New IntPtr(-1))
        End If
    End Sub

#End Region
End Class
End Namespace
