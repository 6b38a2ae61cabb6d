' Facts about the running system that the device manager shares: operating system type and
' bitness, the Windows and INF folders, whether the user is an administrator, and two Windows
' Update states. The constructor checks the principal and creates the Windows Update COM objects
' once, each inside its own Try, so a failure leaves False or Nothing instead of stopping module
' initialisation. The update properties read the COM objects late-bound and return False when an
' object could not be created.
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.Strings

Namespace Common.DeviceManager.Properties

    Public Module DeviceManger

        Public OP As Enums.OperationSystemType = Classes.Basics.GetOperationSystemType
        Public Bit As Enums.OperationSystemBitType = Classes.Basics.GetOperationSystemBitType

        Sub New()

            Try
                ' The cast needs the thread principal to be a WindowsPrincipal. Any other
                ' principal makes DirectCast throw, and the catch then records False.
                _isAdmin = DirectCast(System.Threading.Thread.CurrentPrincipal, System.Security.Principal.WindowsPrincipal).IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
            Catch ex As Exception
                _isAdmin = False
            End Try

            Try
                ' The field is declared as Object, so the COM members are bound at run time. A
                ' missing or unregistered Windows Update library leaves Nothing.
                _updateInstaller = New WUApiLib.UpdateInstallerClass
            Catch ex As Exception
                _updateInstaller = Nothing
            End Try

            Try
                _systemInformation = New WUApiLib.SystemInformationClass
            Catch ex As Exception
                _systemInformation = Nothing
            End Try

        End Sub


        ''' <summary>
        ''' Entspricht Environment.SystemDirectory.Parent.FullName z.B. C:\Windows
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property WinDir As String
            Get
                ' The Windows folder as the system names it in %windir%; else the parent of the system
                ' folder, e.g. C:\Windows\System32 gives C:\Windows.
                Dim folder As String = Environment.GetEnvironmentVariable("windir")
                If Not String.IsNullOrEmpty(folder) Then Return folder
                Return New IO.DirectoryInfo(Environment.SystemDirectory).Parent.FullName
            End Get
        End Property

        ''' <summary>
        ''' Ist WinDir\INF
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property INFDir As String
            Get
                ' Example: with WinDir C:\Windows this yields C:\Windows\INF.
                Return String.Format("{0}\INF", WinDir)
            End Get
        End Property

        Public _isAdmin As Boolean

        Public ReadOnly Property IsDesignMode() As Boolean
            Get
                ' Always returns False; no designer host is detected here.
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Returns whether the currently logged on user is an admin
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsAdmin() As Boolean
            Get
                Return _isAdmin
            End Get
        End Property

        Dim _updateInstaller As Object


        Public ReadOnly Property WindowsupdateInstallerBusy() As Boolean
            Get
                If _updateInstaller Is Nothing Then Return False
                ' This is a late-bound call. When the installer is missing, the getter reports not
                ' busy instead of failing.
                Return _updateInstaller.IsBusy
            End Get
        End Property

        Dim _systemInformation As Object
        Public ReadOnly Property RebootRequired() As Boolean
            Get
                If _systemInformation Is Nothing Then Return False
                Return _systemInformation.RebootRequired
            End Get
        End Property

    End Module

End Namespace
