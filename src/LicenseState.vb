''' <summary>
''' Possible license conditions, from free and trial use through licensed, expired and blocked.
''' </summary>
Public Enum LicenseState As Integer
    Free = 0
    Trial = 1
    TrialExpired = 2
    Licensed = 3
    Expired = 4
    Blocked = 5
End Enum
