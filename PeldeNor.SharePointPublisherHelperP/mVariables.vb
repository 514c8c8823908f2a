''' <summary>
''' State shared by the helper, the processor and the add-in, which import this module by name.
''' </summary>
Public Module mVariables

    ''' <summary>
    ''' The Outlook folder types that have common lists. Folders of other types get None.
    ''' </summary>
    Public Enum enDefaultFolderMode
        None = 0
        MailFolder
        AppointmentFolder
        TaskFolder
        JournalFolder
        ContactFolder
    End Enum

    ''' <summary>
    ''' The first four are the jobs the add-in hands to the processor in parameter field 0. The
    ''' others are the processor's answers through the pipe, and differ from those four and from
    ''' the add-in's other messages: 0 for a changed mapping, 3 and 4 for a licence.
    ''' </summary>
    Public Enum enActionMode
        SF_TO_SHAREPOINT = 0
        OWA_NEW_APPOINTMENT = 1
        DELETE_FROM_SHAREPOINT = 2
        PUBLISH_FOLDER = 3
        SEND_DELETE_ACTION = 5
        BATCH_FINISH_NO_NOTICE = 6
        BATCH_UPDATE_SUCCESS = 7
        UPDATE_SUCCESS = 8
    End Enum

    ''' <summary>
    ''' Messages to the add-in through the pipe, besides enActionMode's answers.
    ''' </summary>
    Public Enum confMessage
        MappingChanged = 0
    End Enum

    ''' <summary>
    ''' Field types as the mapping forms keep them: Outlook's own codes, plus the codes GetDataType
    ''' names Note and Choice.
    ''' </summary>
    Public Enum OlUserPropertyType
        olText = 1
        olNumber = 3
        olDateTime = 5
        olHTML = 1000000
        olChoice = 2000000
    End Enum

    Public intOutlookVersion As Integer
    ''' <summary>
    ''' True inside Outlook, where the Redemption session takes Outlook's own MAPI session.
    ''' </summary>
    Public blnAddinMode As Boolean
    ''' <summary>
    ''' What the list dialogs chose: "" to stop, "NEW" for a new list, or a list's key.
    ''' </summary>
    Public SelectedKey As String = ""
    Public objUISettings As cUISettings
    Public objSelectedConfigureList As cConfiguredList
    Public DefaultFolderMode As enDefaultFolderMode
    Public CommonConfiguredLists As cConfiguredLists
    Public PreviousSelectedTab As String = ""
    Public strRootFolderPath As String = ""
    Public RootFolderEntryID As String = ""
    Public RootFolderStoreID As String = ""
    Public fChooseList As fChooseSharePointList
    Public fList As fChooseLists
    Public fMappingDialog As fMappings
    Public fCommonList As fChooseCommonLists
    Public fCommonMappingDialog As fCommonMappings
    Public fProgressDialog As frmProgressDialog
    Public strActualInnerListName As String = ""
    ''' <summary>
    ''' Keyed by site URL, so each site is connected to once per run.
    ''' </summary>
    Public dicSharePointConnections As New Dictionary(Of String, cSharePointConnection)
    Public blnDisconnectedNetworkMessageDisplayed As Boolean
    Public blnCommonList As Boolean
    Public intOutlookItemType As Integer
    ''' <summary>
    ''' Set to stop publishing a whole folder before its next item.
    ''' </summary>
    Public blnSkipBatchProcessing As Boolean

    ''' <summary>
    ''' The SharePoint user signed in last, kept in HKCU\Software\PeldeNor\DPOS under the value
    ''' names below.
    ''' </summary>
    Public CurrentUserID As String = ""
    Public CurrentUserLoginName As String = ""
    Public CurrentUserEmailAddress As String = ""
    Public CurrrentUserDisplayName As String = ""
    Public Const CurrentUserIDRegName As String = "CurrentUserID"
    Public Const CurrentUserLoginNameRegName As String = "CurrentUserLoginName"
    Public Const CurrentUserEmailRegName As String = "CurrentUserEmail"
    Public Const CurrentUserDisplayNameRegName As String = "CurrentUserDisplayName"

End Module
