Namespace IFOutlook
''' <summary>
''' Values match Outlook's item class constants; keep them unchanged.
''' </summary>
Public Enum wrpObjectClass
    Appointment = 26
    Contact = 40
    Mail = 43
    Task = 48
End Enum
End Namespace
