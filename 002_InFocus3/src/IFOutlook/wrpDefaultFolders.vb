Namespace IFOutlook
''' <summary>
''' Values match Outlook's default-folder constants; renumbering selects another folder.
''' </summary>
Public Enum wrpDefaultFolders
    Calendar = 9
    Contacts = 10
    Drafts = 16
    Inbox = 6
    SentMail = 5
    Tasks = 13
End Enum
End Namespace
