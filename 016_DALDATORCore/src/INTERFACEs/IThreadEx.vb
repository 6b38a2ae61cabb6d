Imports System.ComponentModel

Namespace INTERFACEs

    ''' <summary>
    ''' Only a setter method and read-only properties are offered, so BaseClass changes only through
    ''' SetBaseClass.
    ''' </summary>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface IThreadEx
        Inherits IThreadExFunction, IThreadExProperty, IThreadExEvent

        ''' <summary>
        ''' Nur wenn von außen ein Object erzeugt sein kann, ruft sich das hier abgekapselte Object nochmal selbst auf
        ''' ansonsten ist Kapselung nach Außen hin nicht gewährleistet
        ''' </summary>
        ''' <remarks>Potentielle Fehlerquelle</remarks>
        Sub SetThreadEx(ByVal value As IThreadEx)

        Sub SetBaseClass(ByVal value As IBaseClass)

        ReadOnly Property BaseClass() As IBaseClass

        ''' <summary>
        ''' IThreadEx exposes IsDisposing only; IThreadExCollection declares both IsDisposing and
        ''' IsDisposed.
        ''' </summary>
        ReadOnly Property IsDisposing As Boolean
    End Interface

End Namespace
