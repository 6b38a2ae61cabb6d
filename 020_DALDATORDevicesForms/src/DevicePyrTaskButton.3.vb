' One small button class per Py.PyrTask value. Each passes its task and False to the
' DevicePyrTaskButton constructor and adds nothing else. The ByDialog classes derive from the
' matching Auto button and, after base construction, also set Settings.bShowdialog to True. The
' remaining groups cover single, plural, all-devices and auto-backup tasks.
Namespace DALDATOR.Devices.Forms
Public Class DevicePyrLoadpyrButton
    Inherits DevicePyrTaskButton
    Public Sub New()
        ' The second constructor argument is False for every button in this file.
        MyBase.New(Py.PyrTask.Loadpyr, False)
    End Sub
End Class

''' <summary>
''' Plural-named classes map to the plural task values Loadpyrs, Savepyrs, Deletepyrs and Printpyrs.
''' </summary>
Public Class DevicePyrLoadpyrsButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.Loadpyrs, False)
    End Sub

End Class
''' <summary>
''' The Load, Save, Delete and Print Auto buttons use the XML task values, not the pyr ones.
''' </summary>
Public Class DevicePyrLoadAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.LoadXML, False)
    End Sub

End Class


Public Class DevicePyrSavePyrButton
    Inherits DevicePyrTaskButton
    Public Sub New()
        MyBase.New(Py.PyrTask.savepyr, False)
    End Sub
End Class

Public Class DevicePyrSavePyrsButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.Savepyrs, False)
    End Sub

End Class
Public Class DevicePyrSaveAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.SaveXML, False)
    End Sub

End Class


Public Class DevicePyrDeletepyrButton
    Inherits DevicePyrTaskButton
    Public Sub New()
        MyBase.New(Py.PyrTask.deletepyr, False)
    End Sub
End Class

Public Class DevicePyrDeletepyrsButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.Deletepyrs, False)
    End Sub

End Class
Public Class DevicePyrDeleteAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.DeleteXML, False)
    End Sub

End Class

Public Class DevicePyrPrintpyrButton
    Inherits DevicePyrTaskButton
    Public Sub New()
        MyBase.New(Py.PyrTask.printpyr, False)
    End Sub
End Class

Public Class DevicePyrPrintpyrsButton
    Inherits DevicePyrTaskButton
    Public Sub New()
        MyBase.New(Py.PyrTask.Printpyrs, False)
    End Sub
End Class
Public Class DevicePyrPrintAutoButton
    Inherits DevicePyrTaskButton
    Public Sub New()
        MyBase.New(Py.PyrTask.PrintXML, False)
    End Sub
End Class


''' <summary>
''' This class and the next three ByDialog classes keep their parent's XML task and only switch
''' bShowdialog on. Setting it after MyBase.New overrides whatever value the base constructor left
''' in Settings.
''' </summary>
Public Class DevicePyrLoadAutoByDialogButton
    Inherits DevicePyrLoadAutoButton
    Public Sub New()
        MyBase.New()
        Me.Settings.bShowdialog = True
    End Sub
End Class
Public Class DevicePyrSaveAutoByDialogButton
    Inherits DevicePyrSaveAutoButton
    Public Sub New()
        MyBase.New()
        Me.Settings.bShowdialog = True
    End Sub
End Class
Public Class DevicePyrDeleteAutoByDialogButton
    Inherits DevicePyrDeleteAutoButton
    Public Sub New()
        MyBase.New()
        Me.Settings.bShowdialog = True
    End Sub
End Class
Public Class DevicePyrPrintAutoByDialogButton
    Inherits DevicePyrPrintAutoButton
    Public Sub New()
        MyBase.New()
        Me.Settings.bShowdialog = True
    End Sub
End Class

''' <summary>
''' The four classes starting here use the all-device tasks backupall, restoreall, deleteall and
''' printall.
''' </summary>
Public Class DevicePyrBackupForAllDevicesButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.backupall, False)
    End Sub

End Class

Public Class DevicePyrRestoreForAllDevicesButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.restoreall, False)
    End Sub

End Class

Public Class DevicePyrDeleteForAllDevicesButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.deleteall, False)
    End Sub

End Class

Public Class PrintPyrDeleteForAllDevicesButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.printall, False)
    End Sub

End Class

''' <summary>
''' These four use the backup-auto task values restoreauto, backupauto, deleteauto and printauto,
''' which are separate from the XML tasks of the Auto buttons above.
''' </summary>
Public Class DevicePyrRestoreAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.restoreauto, False)
    End Sub

End Class

Public Class DevicePyrBackupAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.backupauto, False)
    End Sub

End Class
Public Class DevicePyrDeleteBackupAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.deleteauto, False)
    End Sub

End Class
Public Class DevicePyrPrintBackupAutoButton
    Inherits DevicePyrTaskButton

    Public Sub New()
        MyBase.New(Py.PyrTask.printauto, False)
    End Sub

End Class
End Namespace
