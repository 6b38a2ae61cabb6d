#Region "Imports"

Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.Enums
Imports System.Runtime.InteropServices

#End Region

Namespace Classes

    ''' <summary>
    ''' Holds one snapshot of the system memory figures in shared fields. Every reading property
    ''' returns that snapshot, so call Refresh first to get current values.
    ''' </summary>
    Public NotInheritable Class MemoryEx

#Region "API"

        ''' <summary>
        ''' SetLastError lets Marshal.GetLastWin32Error report why a failed call failed.
        ''' </summary>
        <DllImport("kernel32.dll", SetLastError:=True)> _
        Friend Shared Function GlobalMemoryStatusEx(ByRef lpBuffer As MEMORYSTATUSEX) As Boolean
        End Function

        Friend Declare Sub GlobalMemoryStatus Lib "kernel32.dll" (ByRef lpBuffer As MEMORYSTATUS)

        ''' <summary>
        ''' Eight 32-bit fields, 32 bytes in all. Sequential layout keeps them in the order Windows
        ''' writes them.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Friend Structure MEMORYSTATUS
            Dim dwLength As Integer
            Dim dwMemoryLoad As Integer
            Dim dwTotalPhys As Integer
            Dim dwAvailPhys As Integer
            Dim dwTotalPageFile As Integer
            Dim dwAvailPageFile As Integer
            Dim dwTotalVirtual As Integer
            Dim dwAvailVirtual As Integer
        End Structure

        ''' <summary>
        ''' Two 32-bit fields followed by seven 64-bit ones: 4 + 4 + 7 × 8 = 64 bytes. Refresh
        ''' writes this size into dwLength.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Friend Structure MEMORYSTATUSEX
            Dim dwLength As Integer
            Dim dwMemoryLoad As Integer
            '----uint totalPhys high bit-------
            Dim dwTotalPhys As UInt64
            '----uint availPhys high bit-------
            Dim dwAvailPhys As UInt64
            '----uint totalPageFile high bit-------
            Dim dwTotalPageFile As UInt64
            '----uint availPageFile high bit-------
            Dim dwAvailPageFile As UInt64
            '----uint totalVirtual high bit-------
            Dim dwTotalVirtual As UInt64
            '----uint avilVirtual high bit------- 
            Dim dwAvailVirtual As UInt64
            '----uint avilExtenedVirtual high bit------- 
            Dim dwAvailExtendedVirtual As UInt64
        End Structure

#End Region

#Region "Referenced API Parameters"

        ''' <summary>
        ''' These fields are shared, so every caller in the process reads and overwrites the same
        ''' snapshot.
        ''' </summary>
        Friend Shared _MEMORYSTATUSEX As New MEMORYSTATUSEX
        Friend Shared _MEMORYSTATUS As New MEMORYSTATUS
        Friend Shared _Op As OperationSystemBitType

#End Region

#Region "Methods"

        ''' <summary>
        ''' Fills the snapshot on first use of the class. Readings taken without an explicit Refresh
        ''' come from that first moment.
        ''' </summary>
        Shared Sub New()
            Refresh()
        End Sub

        ''' <summary>
        ''' Retrive the current Memory-Usage
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub Refresh()
            ' The properties switch on this same _Op, so they read the structure that the last
            ' Refresh filled.
            _Op = Basics.GetOperationSystemBitType
            Select Case _Op
                Case OperationSystemBitType.x64
                    ' GlobalMemoryStatusEx needs dwLength set to the structure size (64 bytes)
                    ' before the call.
                    _MEMORYSTATUSEX.dwLength = 64
                    GlobalMemoryStatusEx(_MEMORYSTATUSEX)
                Case OperationSystemBitType.x86
                    ' For any other bit type neither structure is filled, and the properties fall
                    ' back to -1 or 0.
                    GlobalMemoryStatus(_MEMORYSTATUS)
            End Select
        End Sub

        ''' <summary>
        ''' Returns a value between 0-100 for the approximate instantaneous number of utilized the physical memory
        ''' </summary>
        ''' <value>value between 0-100</value>
        ''' <returns>value between 0-100</returns>
        ''' <remarks>Retrives < see cref = 'MEMORYSTATUS.dwMemoryLoad' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwMemoryLoad' /> (64)bit</remarks>
        Public Shared ReadOnly Property MemoryLoad() As Integer
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwMemoryLoad
                    Case OperationSystemBitType.x86
                        Return _MEMORYSTATUS.dwMemoryLoad
                    ' -1 marks an unknown OS bit type and lies outside the normal 0-100 range.
                    Case Else
                        Return -1
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the total amount of the physical memory
        ''' </summary>
        ''' <value>ByteUnit</value>
        ''' <returns>ByteUnit</returns>
        ''' <remarks>Retrives < see cref = 'MEMORYSTATUS.dwTotalPhys' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwTotalPhys' /> (64)bit</remarks>
        Public Shared ReadOnly Property TotalPhysical() As ULong
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwTotalPhys
                    Case OperationSystemBitType.x86
                        Return CType(_MEMORYSTATUS.dwTotalPhys, ULong)
                    Case Else
                        ' 0 is returned when the OS bit type is neither x64 nor x86. The same
                        ' fallback applies to the other byte properties.
                        Return 0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the available memory
        ''' </summary>
        ''' <value>ByteUnit</value>
        ''' <returns>ByteUnit</returns>
        ''' <remarks>Retrives < see cref = 'MEMORYSTATUS.dwAvailPhys' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwAvailPhys' /> (64)bit</remarks>
        Public Shared ReadOnly Property AvaliablePhysical() As ULong
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwAvailPhys
                    Case OperationSystemBitType.x86
                        Return CType(_MEMORYSTATUS.dwAvailPhys, ULong)
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the total amount of paging   <paramref /> file, in    <paramref /> bytes.
        ''' </summary>
        ''' <value>Special Unit data</value>
        ''' <returns>Special Unit data</returns>
        ''' <remarks>Retrives < see cref = 'MEMORYSTATUS.dwTotalPageFile' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwTotalPageFile' /> (64)bit</remarks>
        Public Shared ReadOnly Property TotalPageFile() As ULong
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwTotalPageFile
                    Case OperationSystemBitType.x86
                        Return CType(_MEMORYSTATUS.dwTotalPageFile, ULong)
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the total available paging file, in bytes.
        ''' </summary>
        ''' <value>Special Unit data</value>
        ''' <returns>Special Unit data</returns>
        ''' <remarks>Retrives < see cref = 'MEMORYSTATUS.dwAvailPageFile' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwAvailPageFile' /> (64)bit</remarks>
        Public Shared ReadOnly Property AvailablePageFile() As ULong
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwAvailPageFile
                    Case OperationSystemBitType.x86
                        Return CType(_MEMORYSTATUS.dwAvailPageFile, ULong)
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the total size of the user-mode portion of the virtual address in Bytes
        ''' </summary>
        ''' <value></value>
        ''' <returns> the total amount of virtual memory, in bytes.</returns>
        ''' <remarks>Retrives < see cref = 'MEMORYSTATUS.dwTotalVirtual' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwTotalVirtual' /> (64)bit</remarks>
        Public Shared ReadOnly Property TotalVirtual() As ULong
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwTotalVirtual
                    Case OperationSystemBitType.x86
                        Return CType(_MEMORYSTATUS.dwTotalVirtual, ULong)
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the total size of unreserved and uncommitted memory portion of the virtual address in Bytes
        ''' </summary>
        ''' <value></value>
        ''' <returns>Specifies the unreserved and uncommitted memory in the user-mode portion of the virtual address space of the calling process</returns>
        ''' <remarks>Retrives <see cref = 'MEMORYSTATUS.dwAvailVirtual' /> (32)bit or < see cref = 'MEMORYSTATUSEX.dwAvailVirtual' /> (64)bit</remarks>
        Public Shared ReadOnly Property AvailableVirtual() As ULong
            Get
                Select Case _Op
                    Case OperationSystemBitType.x64
                        Return _MEMORYSTATUSEX.dwAvailVirtual
                    Case OperationSystemBitType.x86
                        Return CType(_MEMORYSTATUS.dwAvailVirtual, ULong)
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Check the current memory usage to find out if the required requirements can be met
        ''' </summary>
        ''' <param name="minimumRequiredMemory">Minimum required Memory to work</param>
        ''' <remarks></remarks>
        Public Shared Sub CheckMemory(ByVal minimumRequiredMemory As Integer)
            Refresh()
            ' Equality also throws. With an unknown OS bit type AvailableVirtual is 0, so any
            ' minimum of 0 or more throws.
            If AvailableVirtual <= minimumRequiredMemory Then
                Throw New OutOfMemoryException(Messages.OutOfMemory)
            End If
        End Sub

        Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr, ByVal minimumWorkingSetSize As IntPtr, ByVal maximumWorkingSetSize As IntPtr) As Integer

        ''' <summary>
        ''' Flush the Memory-Pool
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub ClearCache()
            ' Forces a collection of all generations. Finalizers are not waited for here.
            GC.Collect()
        End Sub

        ''' <summary>
        ''' Flush the memory pool and garbage collector, and call the private API to garbage collection
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub FlushMemory()
            GC.Collect()
            ' Waiting lets finalizers release what the collection found before the working set is
            ' trimmed.
            GC.WaitForPendingFinalizers()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' Passing -1 for both sizes asks Windows to remove as many pages as possible from
                ' the process working set. Pages come back on demand. This only happens on Win32NT
                ' platforms.
                SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess.Handle, New IntPtr(-1), New IntPtr(-1))
            End If
        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' The byte count is divided as a Double by the numeric value of unit, then rounded to
        ''' digits places. For example, a divisor of 1024 turns 8589934592 into 8388608. A Single
        ''' holds about 7 significant digits, so large byte counts lose precision. The value comes
        ''' from the last snapshot.
        ''' </summary>
        Public Shared ReadOnly Property mTotal(Optional ByVal unit As ByteUnit = ByteUnit.Byte, Optional ByVal digits As Integer = 2, Optional ByVal mode As MidpointRounding = MidpointRounding.ToEven) As Single
            Get
                Return CType(Math.Round(TotalPhysical / CInt(unit), digits, mode), Single)
            End Get
        End Property

        Public Shared ReadOnly Property mFree(Optional ByVal unit As ByteUnit = ByteUnit.Byte, Optional ByVal digits As Integer = 2, Optional ByVal mode As MidpointRounding = MidpointRounding.ToEven) As Single
            Get
                Return CType(Math.Round(AvaliablePhysical / CInt(unit), digits, mode), Single)
            End Get
        End Property

        ''' <summary>
        ''' Get the Application memory usage 
        ''' </summary>
        ''' <returns>The amount of utilized memory in Byte</returns>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property mBusy(Optional ByVal unit As ByteUnit = ByteUnit.Byte, Optional ByVal digits As Integer = 2, Optional ByVal mode As MidpointRounding = MidpointRounding.ToEven) As Single
            Get
                ' Both parts are rounded before subtracting. The result can therefore differ from
                ' rounding the exact difference by one step in the last digit.
                Return mTotal(unit, digits, mode) - mFree(unit, digits, mode)
            End Get
        End Property

        Public Shared ReadOnly Property mTempData(Optional ByVal unit As ByteUnit = ByteUnit.Byte, Optional ByVal digits As Integer = 2, Optional ByVal mode As MidpointRounding = MidpointRounding.ToEven) As Single
            Get
                ' False returns the current managed heap estimate without forcing a collection
                ' first.
                Return CType(Math.Round(GC.GetTotalMemory(False) / CInt(unit), digits, mode), Single)
            End Get
        End Property

        Public Shared ReadOnly Property mApplication(Optional ByVal unit As ByteUnit = ByteUnit.Byte, Optional ByVal digits As Integer = 2, Optional ByVal mode As MidpointRounding = MidpointRounding.ToEven) As Single
            Get
                ' Environment.WorkingSet is read live, not from the snapshot.
                Return CType(Math.Round(Environment.WorkingSet / CInt(unit), digits, mode), Single)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' One entry per 1024-fold step from bytes to exabytes. The number sits directly before the
        ''' unit, with no space between.
        ''' </summary>
        Private Shared _bytesToStringFormat As String() = {"{0}bytes", "{0}KB", "{0}MB", "{0}GB", "{0}TB", "{0}PB", "{0}EB"}

        ''' <summary>
        ''' Convert Bytes to note bytes
        ''' </summary>
        ''' <param name="bytes">The Bytes need to be converted</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function BytesToString(ByVal bytes As Long) As String
            Dim result = CDbl(bytes)
            ' Long.MaxValue (2^63) takes six divisions to fall below 1024 and ends at exactly 8,
            ' so index stays between 0 and 6. Negative input never divides and prints in bytes,
            ' e.g. "-5bytes".
            Dim index As Integer = 0
            For Each fmt As String In _bytesToStringFormat
                If result >= 1024 Then
                    ' (100 * result / 1024) / 100 equals result / 1024. For example, 1536 becomes
                    ' 1.5 with index 1, giving "1.5KB".
                    result = (100 * result / 1024) / 100
                    index += 1
                Else
                    Exit For
                End If
            Next
            ' Rounds to two decimals with banker's rounding. String.Format uses the current
            ' culture's decimal separator.
            Return String.Format(_bytesToStringFormat(index), Math.Round(result, 2, MidpointRounding.ToEven))
        End Function

    End Class

End Namespace
