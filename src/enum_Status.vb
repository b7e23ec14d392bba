''' <summary>
''' Starts at 1, so an unassigned variable holds 0, matching no member.
''' </summary>
Public Enum enum_Status
    ''' <summary>
    ''' Neue Struktur anlegen
    ''' </summary>
    Neu = 1
    ''' <summary>
    ''' Bestehende Struktur verändern.
    ''' </summary>
    Bearbeiten = 2
End Enum
