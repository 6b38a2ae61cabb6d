Namespace INTERFACEs

End Namespace
