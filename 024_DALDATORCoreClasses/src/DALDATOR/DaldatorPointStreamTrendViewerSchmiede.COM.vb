Imports DALDATOR.Core.Classes
Imports Microsoft.Win32
Imports System.Text
Imports System.Reflection
Imports DALDATOR.Core.INTERFACEs

Namespace Global.DALDATOR

    <System.Runtime.InteropServices.ProgId("DALDATOR.ViewerSchmiede")> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Partial Public Class DaldatorPointStreamTrendViewerSchmiede
        Inherits Core.Classes.DaldatorPointStreamTrendViewerExplorer
        ' Diese Funktion nimmt beim Registrierungsvorgang des Steuerelements 
        ' einen einzelnen Zeichenfolgenparameter entgegen: den Pfad des Steuerelements
        <System.Runtime.InteropServices.ComRegisterFunction()> _
        Public Shared Sub RegisterClass(ByVal key As String)
            ' Registryschlüssel, der das Objekt identifiziert, das gerade registriert wird.
            Dim keyProgID As RegistryKey
            ' The key arrives as a full path starting with HKEY_CLASSES_ROOT\. OpenSubKey below
            ' works relative to ClassesRoot, so the prefix has to be removed first.
            Dim keyCLSID As RegistryKey
            Dim keyControl As RegistryKey

            ' Zeichenfolgen-Generator, der den Schlüssel mit dem richtigen Format versieht
            Dim sb As New StringBuilder(key)

            ' Entfernen von "HKEY_CLASSES_ROOT\" vom Registrierungsschlüssel. Abgleich ist Groß-/Kleinschreibung-empfindlich.
            sb.Replace("HKEY_CLASSES_ROOT\", "")

            ' Öffnen des CLSID-Schlüssels des Steuerelements.
            keyCLSID = Registry.ClassesRoot.OpenSubKey(sb.ToString(), True)

            ' Erstellung eines neuen Registrierungsschlüssels unter dem CLSID-Schlüssel des Steuerelements
            ' Der Steueelement-Registrierungsschlüssel gibt an, dass dieses Objekt auf zwei 
            ' Container anwendbar ist: VBA- und Internet Explorer-Formulare. Das Gegenteil würde durch 
            ' Festlegung des Werts des Steuerelement-Registrierungsschlüssels gleich Null (empty string) 
            ' angegeben.
            keyControl = keyCLSID.CreateSubKey("Control")
            ' Only the existence of the empty Control key matters, so it is closed at once without
            ' writing a value.
            keyControl.Close()

            ' Bearbeiten des mit dem Steueelement verknüpften untergeordneten InprocServer32-Schlüssels, um die
            ' vollständige Versionsanforderung aufzuheben. Wir müssen den 
            ' Steuerelement-Registrierungsschlüssel einfüllen, um anzugeben, dass er ohne den Code-Attributwert 
            ' verwendbar ist.
            keyProgID = keyCLSID.OpenSubKey("InprocServer32", True)
            ' CodeBase gives COM the file location of the assembly, so it can be loaded from
            ' outside the global assembly cache. If InprocServer32 is absent, OpenSubKey returns
            ' Nothing and this line throws.
            keyProgID.SetValue("CodeBase", System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
            keyProgID.Close()

            keyCLSID.Close()
        End Sub

        ' Diese funktion nimmt beim Deinstallieren des Steuerelements einen einzelnen Zeichenfolgenparameter 
        ' entgegen: den Pfad des Steueelements.
        <System.Runtime.InteropServices.ComUnregisterFunction()> _
        Public Shared Sub UnregisterClass(ByVal key As String)
            ' Registryschlüssel, der das Objekt identifiziert, das gerade deinstalliert wird.
            Dim keyCLSID As RegistryKey
            ' Both deletions pass False, so an absent subkey or value is ignored and unregistering twice
            ' does not throw. The CLSID key itself must still exist.
            Dim keyProgID As RegistryKey

            ' Zeichenfolgen-Generator, der den Schlüssel mit dem richtigen Format versieht
            Dim sb As New StringBuilder(key)

            ' Entfernen von "HKEY_CLASSES_ROOT\" vom Schlüssel. Abgleich ist Groß-/Kleinschreibung-empfindlich
            sb.Replace("HKEY_CLASSES_ROOT\", "")

            ' Identifizieren des CLSID des Steuerelements.
            keyCLSID = Registry.ClassesRoot.OpenSubKey(sb.ToString, True)

            ' Brechen Sie die verknüpfung des Kindsteuerelementes mit dem CLSID zurück.
            keyCLSID.DeleteSubKey("Control", False)

            ' Löschen des CodeBase-Werts unter InprocServer32 des Steuerelements.
            keyProgID = keyCLSID.OpenSubKey("InprocServer32", True)
            If Not (keyProgID Is Nothing) Then
                keyProgID.DeleteValue("CodeBase", False)
                keyProgID.Close()
            End If

            keyCLSID.Close()
        End Sub

        ''' <summary>
        ''' WithEvents is needed so the Handles clause on _dragDrop__FilesDropped can attach to this
        ''' field.
        ''' </summary>
        Private WithEvents _DragDrop As Core.Classes.ToolDragDropFile
        Private WithEvents _FileManager As Core.Classes.PointStreamViewerFileManager

        ''' <summary>
        ''' The file manager must exist before the menu is built, because the preview and print
        ''' items take it as an argument.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            _DragDrop = New Core.Classes.ToolDragDropFile(Me)
            _FileManager = New Core.Classes.PointStreamViewerFileManager(New Core.Classes.FileManagerData(Nothing, Nothing, Nothing), Me)
            Me.Size = New Size(200, 200)
            ' The 200 by 200 size only applies until the control gets a parent. Fill then
            ' stretches it over the parent's client area.
            Me.Dock = DockStyle.Fill
            ' Items appear in the order they are added: file commands, a separator, then the zoom
            ' and view commands.
            Me.ContextMenuStrip = New ContextMenuStrip
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemFilePreview(_FileManager, Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemFilePrint(_FileManager, Me))
            Me.ContextMenuStrip.Items.Add(New ToolStripSeparator)
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomOff(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomOn(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomX(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomY(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomStepbackward(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomStepforward(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomStepup(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemZoomStepdown(Me))
            Me.ContextMenuStrip.Items.Add(New Core.Classes.ToolMenuItemCarSystemShowTotalView(Me))
        End Sub

        Private Sub _dragDrop__FilesDropped(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.FilesDroppedEventArgs) Handles _DragDrop._FilesDropped
            LoadFileArrayAsync(e.FileArray)
        End Sub

    End Class


End Namespace
