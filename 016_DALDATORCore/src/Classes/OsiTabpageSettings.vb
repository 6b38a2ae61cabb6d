' Holds the settings of a tab page and, once OsiControl is set, forwards them to that control's
' live TabPage. Each overridden property reads from the TabPage when OsiControl and its TabPage
' exist, and from the base TabpageData otherwise. Setters write to both, so the base copy stays
' current once the control is detached. Backup, Restore and ClearBackup pass through to the
' TabPage and need an attached OsiControl. Copying restores any pending backup on the source
' before reading its values, and the copy shares the source's OsiControl.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiTabpageSettings
    Inherits DALDATOR.Core.Classes.TabpageData
    Implements DALDATOR.Core.INTERFACEs.ITabpage
#Region " ToString "
    Public Overrides Function ToString() As String
        ' CType to Control needs an implementation that is a Control; any other IOsiControl makes
        ' the cast throw InvalidCastException.
        If OsiControl Is Nothing Then
            Return String.Format("Settings Osi={0},BackupAvailable={1}", "null", Me.BackupAvailable)
        Else
            Return String.Format("Settings Osi={0},BackupAvailable={1}", CType(Me.OsiControl, Control).Name, Me.BackupAvailable)
        End If
    End Function
#End Region
#Region " Ctr "
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The text becomes the file name and the tooltip the full path, with Color.Empty as end
    ''' colour.
    ''' </summary>
    Public Sub New(ByVal fullFilename As String)
        Me.New(fullFilename, System.Drawing.Color.Empty)
    End Sub
    ''' <summary>
    ''' The default image is the Bitmap returned by the Viewer_16 resource, which is a new object on
    ''' each access, so each instance gets a separate Bitmap object.
    ''' </summary>
    Public Sub New(ByVal fullFilename As String, ByVal textEndColor As System.Drawing.Color)
        Me.New(fullFilename, textEndColor, Global.DALDATOR.Core.My.Resources.Viewer_16)
    End Sub
    Public Sub New(ByVal fullFilename As String, ByVal textEndColor As System.Drawing.Color, ByVal image As System.Drawing.Bitmap)
        ' The close button is visible unless stated otherwise.
        Me.New(fullFilename, textEndColor, image, True)
    End Sub
    Public Sub New(ByVal fullFilename As String, ByVal textEndColor As System.Drawing.Color, ByVal image As System.Drawing.Bitmap, ByVal closeBtnVisible As Boolean)
        ' Path.GetFileName keeps only the part after the last directory separator, so
        ' "data\run1.osi" is shown as "run1.osi" while the tooltip keeps the whole path.
        Me.New(System.IO.Path.GetFileName(fullFilename), fullFilename, closeBtnVisible, textEndColor, image)
    End Sub
    ''' <summary>
    ''' Copy constructor; CopyFromTabpageSettings may first trigger a restore on the source.
    ''' </summary>
    Public Sub New(ByVal tabpageSettings As OsiTabpageSettings)
        MyBase.New()
        Me.CopyFromTabpageSettings(tabpageSettings)
    End Sub
#End Region
#Region " New private - inherited shadowing "
    ''' <summary>
    ''' These overloads reorder their arguments, because the base constructor takes the image before
    ''' the start and end colours. Nothing passed for a Color gives its default, Color.Empty.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal tooltipText As String, ByVal closeBtnVisible As Boolean, ByVal textEndColor As System.Drawing.Color)
        MyBase.New(text, tooltipText, closeBtnVisible, Nothing, Nothing, textEndColor)
    End Sub
    Public Sub New(ByVal text As String, ByVal tooltipText As String, ByVal closeBtnVisible As Boolean)
        MyBase.New(text, tooltipText, closeBtnVisible, Nothing, Nothing, Nothing)
    End Sub
    Public Sub New(ByVal text As String, ByVal tooltipText As String, ByVal closeBtnVisible As Boolean, ByVal textEndColor As System.Drawing.Color, ByVal image As System.Drawing.Bitmap)
        MyBase.New(text, tooltipText, closeBtnVisible, image, Nothing, textEndColor)
    End Sub
    Public Sub New(ByVal text As String, ByVal tooltipText As String, ByVal closeBtnVisible As Boolean, ByVal textStartColor As System.Drawing.Color, ByVal textEndColor As System.Drawing.Color, ByVal image As System.Drawing.Bitmap)
        MyBase.New(text, tooltipText, closeBtnVisible, image, textStartColor, textEndColor)
    End Sub
#End Region

#Region " IDisposable Support "
    ' Overrides von DALDATOR.Core.Classes.TabpageData
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Sicherheitskopie n√∂tig?
        If Me.OsiControl IsNot Nothing AndAlso Me.BackupAvailable Then
            ' ClearBackup throws when OsiControl is Nothing, so the backup must be cleared while
            ' the control is still attached.
            Me.ClearBackup()
        End If
        ' Once the reference is dropped, every overridden property reads only the base values,
        ' including during MyBase.Dispose.
        Me.OsiControl = Nothing
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Disposes only settings that are not yet disposed, and always clears the caller's variable
    ''' through ByRef. Calling it on Nothing, or on disposed settings, therefore only resets the
    ''' variable.
    ''' </summary>
    Public Shared Sub Delete(ByRef tabpageSettings As OsiTabpageSettings)
        If tabpageSettings IsNot Nothing Then
            If Not tabpageSettings.IsDisposed Then
                tabpageSettings.Dispose()
            End If
        End If
        tabpageSettings = Nothing
    End Sub
#End Region

    Public Sub CopyFromTabpageSettings(ByVal tabpageSettings As DALDATOR.Core.Classes.OsiTabpageSettings)
        With tabpageSettings
            ' A source with a backup is restored first, so the values copied below are the
            ' restored ones.
            If .BackupAvailable Then
                .Restore() ' restores automatisch diese settings
            End If
            ' These reads go through the overrides, so with a live TabPage the copy takes the tab
            ' page's current text, colours and image rather than the stored base values.
            Me.createInstance(.Text, .ToolTipText, .CloseBtnVisible, .Image, .TextStartColor, .TextEndColor)
            ' Both objects now share one OsiControl, so Backup, Restore and the property setters
            ' of either act on the same tab page.
            Me.OsiControl = tabpageSettings.OsiControl
        End With
    End Sub
    Public Function Copy() As OsiTabpageSettings
        ' The new object shares this object's OsiControl and is tied to the same live tab page.
        Return New OsiTabpageSettings(Me)
    End Function
    ' ###############################################################################################################

    ' ###############################################################################################################
    ' OsiTabpage Backup
    ' ###############################################################################################################
    Public Sub Backup() Implements ITabpageBackup.Backup
        ' Backup, Restore and ClearBackup all throw NotImplementedException when no OsiControl is
        ' attached.
        If Me.OsiControl Is Nothing Then Throw New NotImplementedException
        Me.OsiControl.TabPage.Backup()
    End Sub
    Public Sub Backup(ByVal tabPageData As ITabpageData) Implements ITabpageBackup.Backup
        If Me.OsiControl Is Nothing Then Throw New NotImplementedException
        Me.OsiControl.TabPage.Backup(tabPageData)
    End Sub
    Public Sub Restore() Implements ITabpageBackup.Restore
        If Me.OsiControl Is Nothing Then Throw New NotImplementedException
        Me.OsiControl.TabPage.Restore()
        If Me.OsiControl IsNot Nothing Then
            ' Copying from this same object reads the restored values through the overrides and
            ' passes them to createInstance, so the base fallbacks match the restored tab page.
            Me.CopyFromTabpageSettings(Me)
        End If
    End Sub
    Public Function ClearBackup() As Boolean Implements ITabpageBackup.ClearBackup
        If Me.OsiControl Is Nothing Then Throw New NotImplementedException
        ' Returns False instead of throwing when the control has no TabPage.
        If Me.OsiControl.TabPage Is Nothing Then Return False
        Return Me.OsiControl.TabPage.ClearBackup()
    End Function
    Public ReadOnly Property BackupSupported() As Boolean Implements ITabpageBackup.BackupSupported
        Get
            ' Nothing converted to Boolean is False, so the result is True only when a control
            ' with a TabPage is attached.
            If Me.OsiControl Is Nothing Then Return Nothing
            If Me.OsiControl.TabPage Is Nothing Then Return False
            Return True
        End Get
    End Property
    Public ReadOnly Property BackupAvailable() As Boolean Implements ITabpageBackup.BackupAvailable
        Get
            ' Both missing cases return False, because Nothing becomes False for a Boolean result.
            If Me.OsiControl Is Nothing Then Return Nothing
            If Me.OsiControl.TabPage Is Nothing Then Return Nothing
            Return Me.OsiControl.TabPage.BackupAvailable
        End Get
    End Property
#Region " TabpageData Overrides "
    Public Overrides Property Text() As String
        Get
            ' Every override below follows this pattern: the live TabPage when one is attached,
            ' otherwise the base value.
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.Text
            Else
                Return MyBase.Text
            End If
        End Get
        Set(ByVal value As String)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.Text = value
            End If
            ' The base value is written as well, so it survives when OsiControl is later replaced
            ' or cleared by Dispose.
            MyBase.Text = value
        End Set
    End Property
    Public Overrides Property ToolTipText() As String
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.ToolTipText
            Else
                Return MyBase.ToolTipText
            End If
        End Get
        Set(ByVal value As String)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.ToolTipText = value
            End If
            MyBase.ToolTipText = value
        End Set
    End Property
    Public Overrides Property Control() As System.Windows.Forms.Control
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.Control
            Else
                Return MyBase.Control
            End If
        End Get
        Set(ByVal value As System.Windows.Forms.Control)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.Control = value
            End If
            MyBase.Control = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only; without a TabPage the base parent is reported.
    ''' </summary>
    Public Overrides ReadOnly Property Parent() As ITabControl
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.Parent
            Else
                Return MyBase.Parent
            End If
        End Get
    End Property
    Public Overrides Property CloseBtnVisible() As Boolean
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.CloseBtnVisible
            Else
                Return MyBase.CloseBtnVisible
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.CloseBtnVisible = value
            End If
            MyBase.CloseBtnVisible = value
        End Set
    End Property
    Public Overrides Property Image() As System.Drawing.Bitmap
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.Image
            Else
                Return MyBase.Image
            End If
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.Image = value
            End If
            MyBase.Image = value
        End Set
    End Property
    Public Overrides Property TextStartColor() As System.Drawing.Color
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.TextStartColor
            Else
                Return MyBase.TextStartColor
            End If
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.TextStartColor = value
            End If
            MyBase.TextStartColor = value
        End Set
    End Property
    Public Overrides Property TextEndColor() As System.Drawing.Color
        Get
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Return Me.OsiControl.TabPage.TextEndColor
            Else
                Return MyBase.TextEndColor
            End If
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.OsiControl IsNot Nothing AndAlso Me.OsiControl.TabPage IsNot Nothing Then
                Me.OsiControl.TabPage.TextEndColor = value
            End If
            MyBase.TextEndColor = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Set by CopyFromTabpageSettings or by callers. While it is Nothing, these settings behave as
    ''' a plain TabpageData.
    ''' </summary>
    Private _osiControl As DALDATOR.Core.INTERFACEs.IOsiControl
    Public Property OsiControl() As DALDATOR.Core.INTERFACEs.IOsiControl
        <System.Diagnostics.DebuggerNonUserCode()> Get
            Return _osiControl
        End Get
        <System.Diagnostics.DebuggerNonUserCode()> Set(ByVal value As DALDATOR.Core.INTERFACEs.IOsiControl)
            _osiControl = value
        End Set
    End Property
End Class
End Namespace
