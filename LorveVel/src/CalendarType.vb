''' <summary>
''' Two integer-backed values naming a calendar kind: Picker is 0 and Drumroll is 1.
''' </summary>
Public Enum CalendarType As Integer
    Picker = 0
    Drumroll = 1
End Enum
