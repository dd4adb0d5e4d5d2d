' Exposes six Outlook default folder constants under local names, keeping their values so each
' casts straight back.
Namespace IFOutlook
Public Enum wrpDefaultFolders
    Calendar = Outlook.OlDefaultFolders.olFolderCalendar
    Contacts = Outlook.OlDefaultFolders.olFolderContacts
    Drafts = Outlook.OlDefaultFolders.olFolderDrafts
    Inbox = Outlook.OlDefaultFolders.olFolderInbox
    SentMail = Outlook.OlDefaultFolders.olFolderSentMail
    Tasks = Outlook.OlDefaultFolders.olFolderTasks
End Enum
End Namespace
