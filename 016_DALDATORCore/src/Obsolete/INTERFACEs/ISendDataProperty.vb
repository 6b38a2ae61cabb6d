Namespace Obsolete.INTERFACEs
End Namespace
