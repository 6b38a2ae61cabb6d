' One hundred addresses, Add00 to Add99, whose implicit values 0 to 99 match the digits in each
' name, with AddNONE at -1.
Namespace Enums
Public Enum Address
    ''' <summary>
    ''' Implicit numbering starts here at 0 and rises by one per member; the blank lines between
    ''' groups do not change it.
    ''' </summary>
    Add00
    Add01
    Add02
    Add03
    Add04
    Add05
    Add06
    Add07
    Add08
    Add09
    Add10
    Add11
    Add12
    Add13
    Add14
    Add15
    Add16
    Add17
    Add18
    Add19
    Add20
    Add21
    Add22
    Add23
    Add24
    Add25
    Add26
    Add27
    Add28
    Add29
    Add30
    Add31
    Add32
    Add33
    Add34
    Add35
    Add36
    Add37
    Add38
    Add39

    Add40
    Add41
    Add42
    Add43
    Add44
    Add45
    Add46
    Add47
    Add48
    Add49

    Add50
    Add51
    Add52
    Add53
    Add54
    Add55
    Add56
    Add57
    Add58
    Add59

    Add60
    Add61
    Add62
    Add63
    Add64
    Add65
    Add66
    Add67
    Add68
    Add69

    Add70
    Add71
    Add72
    Add73
    Add74
    Add75
    Add76
    Add77
    Add78
    Add79

    Add80
    Add81
    Add82
    Add83
    Add84
    Add85
    Add86
    Add87
    Add88
    Add89

    Add90
    Add91
    Add92
    Add93
    Add94
    Add95
    Add96
    Add97
    Add98
    Add99
    ''' <summary>
    ''' No address (unset or not found).
    ''' </summary>
    AddNONE = -1
End Enum
End Namespace
