''' <summary>
''' Starts at 1, so the default value 0 matches no member.
''' </summary>
Public Enum enum_SQLArt
    ''' <summary>
    ''' Select
    ''' </summary>
    [Select] = 1
    Update = 2
    Delete = 3
    Insert = 4
    Create = 5
    Drop = 6
    ''' <summary>
    ''' SQL Statement ausführen
    ''' </summary>
    Executes = 10
End Enum
