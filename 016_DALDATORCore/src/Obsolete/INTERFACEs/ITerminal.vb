' Disposable terminal that raises PropertyChanged and exposes its ITerminalReader.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums

Namespace Obsolete.INTERFACEs
    Partial Public Interface ITerminal
        Inherits Core.INTERFACEs.IDisposableEx
        Inherits System.ComponentModel.INotifyPropertyChanged

        ReadOnly Property TerminalReader() As ITerminalReader
    End Interface
End Namespace
