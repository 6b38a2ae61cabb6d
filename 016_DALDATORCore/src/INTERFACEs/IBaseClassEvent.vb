' Declares two parameterless change events, each paired with a same-named On method.
Namespace INTERFACEs
    Public Interface IBaseClassEvent

        Event ClassNameChanged()
        Sub OnClassNameChanged()

        Event ClassTypeChanged()
        Sub OnClassTypeChanged()


    End Interface
End Namespace
