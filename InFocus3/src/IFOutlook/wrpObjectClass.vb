' Renames four Outlook item class constants, keeping the Outlook values unchanged.
Namespace IFOutlook
Public Enum wrpObjectClass
    Appointment = Outlook.OlObjectClass.olAppointment
    Contact = Outlook.OlObjectClass.olContact
    Mail = Outlook.OlObjectClass.olMail
    Task = Outlook.OlObjectClass.olTask
End Enum
End Namespace
