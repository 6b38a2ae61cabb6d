' Defines ready-made buttons that differ from DevicePyrTaskButton only in the PyrTask value their
' constructors pass up, each together with False as the second argument. The four ByDialog classes
' reuse the Auto button for the same task and then switch on the dialog flag in its settings, so
' they inherit the task and change only that flag.
Namespace DALDATOR.Devices.Forms
''' <summary>
''' Parameterless constructors let the designer create these buttons; the task is fixed at
''' construction, here loadPyr.
''' </summary>
Public Class DevicePyrLoadpyrButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.loadPyr, False)
    End Sub
End Class

Public Class DevicePyrLoadpyrsButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.LoadPyrs, False)
    End Sub
End Class

Public Class DevicePyrLoadAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.LoadAuto, False)
    End Sub
End Class

Public Class DevicePyrSavePyrButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.SavePyr, False)
    End Sub
End Class

Public Class DevicePyrSavePyrsButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.SavePyrs, False)
    End Sub
End Class


Public Class DevicePyrSaveAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.SaveAuto, False)
    End Sub
End Class

Public Class DevicePyrDeletepyrButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.DeletePyr, False)
    End Sub
End Class

Public Class DevicePyrDeletepyrsButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.DeletePyrs, False)
    End Sub
End Class

Public Class DevicePyrDeleteAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.DeleteAuto, False)
    End Sub
End Class

Public Class DevicePyrPrintpyrButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.PrintPyr, False)
    End Sub
End Class

Public Class DevicePyrPrintpyrsButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.PrintPyrs, False)
    End Sub
End Class

Public Class DevicePyrPrintAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.PrintAuto, False)
    End Sub
End Class

''' <summary>
''' VB runs the implicit MyBase.New() first, so DevicePyrLoadAutoButton has already passed LoadAuto
''' and False to DevicePyrTaskButton before bShowdialog is set to True; Settings must therefore be
''' non-Nothing once the base constructors return.
''' </summary>
Public Class DevicePyrLoadAutoByDialogButton : Inherits DevicePyrLoadAutoButton
    Public Sub New()
        Me.Settings.bShowdialog = True
    End Sub
End Class

Public Class DevicePyrSaveAutoByDialogButton : Inherits DevicePyrSaveAutoButton
    Public Sub New()
        Me.Settings.bShowdialog = True
    End Sub
End Class

Public Class DevicePyrDeleteAutoByDialogButton : Inherits DevicePyrDeleteAutoButton
    Public Sub New()
        Me.Settings.bShowdialog = True
    End Sub
End Class

Public Class DevicePyrPrintAutoByDialogButton : Inherits DevicePyrPrintAutoButton
    Public Sub New()
        Me.Settings.bShowdialog = True
    End Sub
End Class

Public Class DevicePyrBackupForAllDevicesButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.BackupForAllDevices, False)
    End Sub
End Class

Public Class DevicePyrRestoreForAllDevicesButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.RestoreForAllDevices, False)
    End Sub
End Class

Public Class DevicePyrDeleteForAllDevicesButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.DeleteForAllDevices, False)
    End Sub
End Class

''' <summary>
''' Constructed with PrintForAllDevices, the fourth ForAllDevices task after backup, restore and
''' delete.
''' </summary>
Public Class PrintPyrDeleteForAllDevicesButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.PrintForAllDevices, False)
    End Sub
End Class

Public Class DevicePyrRestoreAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.RestoreAuto, False)
    End Sub
End Class
Public Class DevicePyrBackupAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.BackupAuto, False)
    End Sub
End Class

''' <summary>
''' Passes DeleteBackup, and the next class passes PrintBackup; neither task value carries the Auto
''' suffix that these class names do.
''' </summary>
Public Class DevicePyrDeleteBackupAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.DeleteBackup, False)
    End Sub
End Class

Public Class DevicePyrPrintBackupAutoButton : Inherits DevicePyrTaskButton
    Sub New()
        MyBase.New(Py.PyrTask.PrintBackup, False)
    End Sub
End Class

End Namespace
