''' <summary>
''' Enum, die angibt, ob es um eine Gruppe oder einen User geht.
''' </summary>
Public Enum Enum_GroOrUserTab
    ''' <summary>
    ''' Gruppe
    ''' </summary>
    Grp = 1
    ''' <summary>
    ''' User
    ''' </summary>
    User = 2

End Enum
