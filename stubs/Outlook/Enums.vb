' Stands in for the Outlook enumerations the code uses, with Outlook's own numbers (the code also
' passes them as plain numbers).

Public Enum OlItemType
    olMailItem = 0
    olAppointmentItem = 1
    olContactItem = 2
    olTaskItem = 3
    olJournalItem = 4
    olNoteItem = 5
    olPostItem = 6
    olDistributionListItem = 7
End Enum

''' <summary>
''' Outlook defines more default folders than these, such as Outbox and Notes, so those numbers have
''' no name here.
''' </summary>
Public Enum OlDefaultFolders
    olFolderDeletedItems = 3
    olFolderSentMail = 5
    olFolderInbox = 6
    olFolderCalendar = 9
    olFolderContacts = 10
    olFolderJournal = 11
    olFolderTasks = 13
    olFolderDrafts = 16
End Enum

Public Enum OlUserPropertyType
    olOutlookInternal = 0
    olText = 1
    olNumber = 3
    olDateTime = 5
    olYesNo = 6
    olCurrency = 14
End Enum

Public Enum OlFlagStatus
    olNoFlag = 0
    olFlagComplete = 1
    olFlagMarked = 2
End Enum

Public Enum OlFolderDisplayMode
    olFolderDisplayNormal = 0
End Enum

Public Enum OlInspectorClose
    olSave = 0
    olDiscard = 1
    olPromptForSave = 2
End Enum

Public Enum OlRecurrenceState
    olApptNotRecurring = 0
    olApptMaster = 1
    olApptOccurrence = 2
    olApptException = 3
End Enum

Public Enum OlSaveAsType
    olMSG = 3
End Enum

Public Enum OlViewType
    olTableView = 0
End Enum

Public Enum OlViewSaveOption
    olViewSaveOptionThisFolderEveryone = 0
    olViewSaveOptionThisFolderOnlyMe = 1
End Enum

Public Enum OlAddressEntryUserType
    olOutlookContactAddressEntry = 10
    olSmtpAddressEntry = 30
End Enum
