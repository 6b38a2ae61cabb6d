' Tab page settings for an Osi control that mirror a live tab page once one is attached. Each
' overridden property reads from OsiControl.TabPage when both OsiControl and its TabPage are set,
' and falls back to the base TabpageData value otherwise. Setters write to both places, so the
' base values match whatever was last set. Backup, Restore and ClearBackup are delegated to the
' attached tab page and throw NotImplementedException when no control is attached.
' CopyFromTabpageSettings, used by the copy constructor and Copy, rebuilds the base values from
' another instance after restoring that instance's backup.
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace Classes

 <DebuggerNonUserCode>
 Public Class OsiTabpageSettings
  Inherits TabpageData
  Implements ITabpage

#Region " Attributes "
  ''' <summary>
  ''' This link switches every overridden property between the attached tab page and the base
  ''' values.
  ''' </summary>
  Private _osiControl As IOsiControl
#End Region

#Region " ToString "
  ''' <summary>
  ''' OsiControl is cast to Control to show its Name, so this requires the attached IOsiControl to
  ''' be a Control.
  ''' </summary>
  Public Overrides Function ToString() As String
   If Me.OsiControl Is Nothing Then Return String.Format("Settings Osi={0},BackupAvailable={1}", "null", Me.BackupAvailable)
   Return String.Format("Settings Osi={0},BackupAvailable={1}", DirectCast(Me.OsiControl, Control).Name, Me.BackupAvailable)
  End Function
#End Region

#Region " Constructurs "
  Sub New()
   MyBase.New()
  End Sub
  Public Sub New(fullFilename As String)
   Me.New(fullFilename, Color.Empty)
  End Sub
  Public Sub New(fullFilename As String, textEndColor As Color)
   ' The Viewer_16 resource returns a new Bitmap on each access, so each instance holds a bitmap
   ' of its own.
   Me.New(fullFilename, textEndColor, My.Resources.Viewer_16)
  End Sub
  Public Sub New(fullFilename As String, textEndColor As Color, image As Bitmap)
   Me.New(fullFilename, textEndColor, image, True)
  End Sub
  ''' <summary>
  ''' The tab text is the file name part of fullFilename and the tooltip is the whole path. A path
  ''' ending in run.dat gives the tab text run.dat.
  ''' </summary>
  Public Sub New(fullFilename As String, textEndColor As Color, image As Bitmap, closeBtnVisible As Boolean)
   Me.New(IO.Path.GetFileName(fullFilename), fullFilename, closeBtnVisible, textEndColor, image)
  End Sub
  ''' <summary>
  ''' CopyFromTabpageSettings may restore the source's backup first, so copying can change the
  ''' source's attached tab page.
  ''' </summary>
  Public Sub New(tabpageSettings As OsiTabpageSettings)
   MyBase.New()
   Me.CopyFromTabpageSettings(tabpageSettings)
  End Sub
  Public Sub New(text As String, tooltipText As String, closeBtnVisible As Boolean, textEndColor As Color)
   MyBase.New(text, tooltipText, closeBtnVisible, Nothing, Color.Empty, textEndColor)
  End Sub
  Public Sub New(text As String, tooltipText As String, closeBtnVisible As Boolean)
   MyBase.New(text, tooltipText, closeBtnVisible, Nothing, Color.Empty, Color.Empty)
  End Sub
  Public Sub New(text As String, tooltipText As String, closeBtnVisible As Boolean, textEndColor As Color, image As Bitmap)
   MyBase.New(text, tooltipText, closeBtnVisible, image, Color.Empty, textEndColor)
  End Sub
  Public Sub New(text As String, tooltipText As String, closeBtnVisible As Boolean, textStartColor As Color, textEndColor As Color, image As Bitmap)
   MyBase.New(text, tooltipText, closeBtnVisible, image, textStartColor, textEndColor)
  End Sub
#End Region

#Region " Destructor "
  ''' <summary>
  ''' Any backup on the attached tab page is cleared, and OsiControl is detached before the base
  ''' disposes. During that cleanup, the overridden properties therefore return base values instead
  ''' of reaching the live tab page.
  ''' </summary>
  Protected Overrides Sub Dispose(disposing As Boolean)
   If Me.OsiControl IsNot Nothing AndAlso Me.BackupAvailable Then Me.ClearBackup()
   Me.OsiControl = Nothing
   MyBase.Dispose(disposing)
  End Sub
#End Region

#Region " Static Methods "
  ''' <summary>
  ''' The argument is ByRef so the caller's variable is set to Nothing. Settings that are Nothing or
  ''' already disposed are left untouched.
  ''' </summary>
  Public Shared Sub Delete(ByRef tabpageSettings As OsiTabpageSettings)
   If tabpageSettings Is Nothing Then Exit Sub
   If tabpageSettings.IsDisposed Then Exit Sub
   tabpageSettings.Dispose()
   tabpageSettings = Nothing
  End Sub
#End Region

#Region " Public Methods "
  ''' <summary>
  ''' tempTabpageSettings is the same object as tabpageSettings, not a copy. Restoring its backup
  ''' first means createInstance receives the restored values, read through the overridden
  ''' properties and so from the live tab page when one is attached. A Nothing argument fails on the
  ''' first member access.
  ''' </summary>
  Public Sub CopyFromTabpageSettings(tabpageSettings As OsiTabpageSettings)
   Dim tempTabpageSettings As OsiTabpageSettings = tabpageSettings
   If tempTabpageSettings.BackupAvailable Then tempTabpageSettings.Restore()
   Me.createInstance(tempTabpageSettings.Text,
                     tempTabpageSettings.ToolTipText,
                     tempTabpageSettings.CloseBtnVisible,
                     tempTabpageSettings.Image,
                     tempTabpageSettings.TextStartColor,
                     tempTabpageSettings.TextEndColor
                     )
   ' The result is attached to the same control as the source, so its properties read the same
   ' live tab page.
   Me.OsiControl = tabpageSettings.OsiControl
   tempTabpageSettings = Nothing
  End Sub
  Public Function Copy() As OsiTabpageSettings
   Return New OsiTabpageSettings(Me)
  End Function
  ''' <summary>
  ''' With no attached control there is no tab page to back up, so the call throws rather than
  ''' returning quietly.
  ''' </summary>
  Public Sub Backup() Implements ITabpage.Backup
   If Me.OsiControl Is Nothing Then Throw New NotImplementedException
   Me.OsiControl.TabPage.Backup()
  End Sub
  Public Sub Backup(tabPageData As ITabpageData)
   If Me.OsiControl Is Nothing Then Throw New NotImplementedException
   Me.OsiControl.TabPage.Backup(tabPageData)
  End Sub
  ''' <summary>
  ''' After the tab page restores itself, CopyFromTabpageSettings(Me) pulls the restored values into
  ''' the base fields.
  ''' </summary>
  Public Sub Restore() Implements ITabpage.Restore
   If Me.OsiControl Is Nothing Then Throw New NotImplementedException
   Me.OsiControl.TabPage.Restore()
   If Me.OsiControl IsNot Nothing Then Me.CopyFromTabpageSettings(Me)
  End Sub
  ''' <summary>
  ''' Returns False when the control has no tab page, but throws when there is no control at all.
  ''' </summary>
  Public Function ClearBackup() As Boolean Implements ITabpage.ClearBackup
   If Me.OsiControl Is Nothing Then Throw New NotImplementedException
   If Me.OsiControl.TabPage Is Nothing Then Return False
   Return Me.OsiControl.TabPage.ClearBackup
  End Function
#End Region

#Region " Properties "
  ''' <summary>
  ''' Unlike BackupAvailable, this only tells whether a tab page is attached, not whether a backup
  ''' exists.
  ''' </summary>
  Public ReadOnly Property BackupSupported As Boolean
   Get
    If Me.OsiControl Is Nothing Then Return False
    If Me.OsiControl.TabPage Is Nothing Then Return False
    Return True
   End Get
  End Property
  ReadOnly Property BackupAvailable As Boolean Implements ITabpage.BackupAvailable
   Get
    If Me.OsiControl Is Nothing Then Return False
    If Me.OsiControl.TabPage Is Nothing Then Return False
    Return Me.OsiControl.TabPage.BackupAvailable
   End Get
  End Property

  ''' <summary>
  ''' All the overridden tab properties follow the same rule: the live tab page is used when
  ''' OsiControl and its TabPage are both set, and the base value otherwise. The setter updates
  ''' both.
  ''' </summary>
  Public Overrides Property Text As String Implements ITabpageData.Text
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.Text
    Return MyBase.Text
   End Get
   Set(value As String)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.Text = value
    MyBase.Text = value
   End Set
  End Property
  Public Overrides Property ToolTipText As String Implements ITabpageData.ToolTipText
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.ToolTipText
    Return MyBase.ToolTipText
   End Get
   Set(value As String)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.ToolTipText = value
    MyBase.ToolTipText = value
   End Set
  End Property
  Public Overrides Property Control As System.Windows.Forms.Control Implements ITabpageData.Control
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.Control
    Return MyBase.Control
   End Get
   Set(value As System.Windows.Forms.Control)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.Control = value
    MyBase.Control = value
   End Set
  End Property
  ''' <summary>
  ''' This property is read-only, so there is no setter to mirror a value into the base.
  ''' </summary>
  Public Overrides ReadOnly Property Parent As ITabControl Implements ITabpageData.Parent
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.Parent
    Return MyBase.Parent
   End Get
  End Property
  Public Overrides Property CloseBtnVisible As Boolean Implements ITabpageData.CloseBtnVisible
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.CloseBtnVisible
    Return MyBase.CloseBtnVisible
   End Get
   Set(value As Boolean)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.CloseBtnVisible = value
    MyBase.CloseBtnVisible = value
   End Set
  End Property
  Public Overrides Property Image As System.Drawing.Bitmap Implements ITabpageData.Image
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.Image
    Return MyBase.Image
   End Get
   Set(value As Drawing.Bitmap)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.Image = value
    MyBase.Image = value
   End Set
  End Property
  Public Overrides Property TextStartColor As System.Drawing.Color Implements ITabpageData.TextStartColor
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.TextStartColor
    Return MyBase.TextStartColor
   End Get
   Set(value As System.Drawing.Color)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.TextStartColor = value
    MyBase.TextStartColor = value
   End Set
  End Property
  Public Overrides Property TextEndColor As System.Drawing.Color Implements ITabpageData.TextEndColor
   Get
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Return Me.OsiControl.TabPage.TextEndColor
    Return MyBase.TextEndColor
   End Get
   Set(value As System.Drawing.Color)
    If Not Me.OsiControl Is Nothing AndAlso Not Me.OsiControl.TabPage Is Nothing Then Me.OsiControl.TabPage.TextEndColor = value
    MyBase.TextEndColor = value
   End Set
  End Property

  ''' <summary>
  ''' Setting or clearing the control switches every overridden property between the live tab page
  ''' and the base values at once. No values are copied at that moment.
  ''' </summary>
  Public Property OsiControl As IOsiControl
   <DebuggerNonUserCode> Get
    Return Me._osiControl
   End Get
   <DebuggerNonUserCode> Set(value As IOsiControl)
    Me._osiControl = value
   End Set
  End Property
#End Region

 End Class

End Namespace
