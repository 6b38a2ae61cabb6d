' Four lock states with explicit values 0 to 3; the default, 0, stands for both unlocked and
' unlock-temporary.
Namespace Enums
Public Enum ParamKeyLock
    Unlocked_UnlockTemporary = 0 'default
    LockTemporary = 1
    UnlockPermanently = 2
    LockPermanently = 3
End Enum
End Namespace
