' Combinable flags selecting which registry key changes to report.
Namespace Classes
<Flags()>
Public Enum RegChangeNotifyFilter
    Key = 1            '		REG_NOTIFY_CHANGE_NAME 
    Attribute = 2
    Value = 4            'REG_NOTIFY_CHANGE_LAST_SET 
    Security = 8
End Enum
End Namespace
