''' <summary>
''' Each text is a Public module field rather than a Const, so LoadLanguages can overwrite it at run
''' time. Code that reads a field after a load gets the new text. A string already copied into a
''' control or variable before the load keeps the old one.
''' </summary>
Public Module mLanguages

''' <summary>
''' In Windows Forms control text, a single &amp; marks the following letter as the keyboard
''' mnemonic and is not shown. &amp;&amp; displays one literal ampersand.
''' </summary>
Public LANG_KNOW_MORE_ADFS As String = "Know more on AD FS && URN parameters"

''' <summary>
''' The first lookup after subReadPhrases in LoadLanguages, under label 30. If subReadPhrases
''' raises, control goes to the handler before this line, so this and every other text keep their
''' current values.
''' </summary>
Public LANG_CONFIRM As String = "Confirm"

''' <summary>
''' The line continuation only splits the source line. The resulting value is the single sentence on
''' the next line.
''' </summary>
Public LANG_CHOOSE_FIELDS_FOR_AUTO_CREATION_IN_SP As String = "" & _
                                "Choose Outlook fields for which corresponding new SharePoint fields would be created"

''' <summary>
''' Ends in the single ellipsis character, not three periods. LoadLanguages loads it under label 50,
''' right after LANG_CHOOSE_FIELDS_FOR_AUTO_CREATION_IN_SP.
''' </summary>
Public LANG_CHOOSE_OUTLOOK_FIELDS As String = "Choose Outlook Fields…"


''' <summary>
''' A one-word text, loaded under label 60. A phrase that gives a longer word here changes nothing
''' else in this module.
''' </summary>
Public LANG_ADD As String = "Add"

''' <summary>
''' Loaded under label 70. Has the same intent as CONST_DIALOG_SELECT_MAILBOX, but the two are
''' separate fields with separate keys.
''' </summary>
Public LANG_SELECT_A_MAILBOX As String = "Select a mailbox"

''' <summary>
''' Loaded under label 80. If a lookup before this one raises, the field keeps its English default.
''' </summary>
Public LANG_NONE As String = "None"

''' <summary>
''' Loaded under label 90. The text carries no marker, so it is shown exactly as loaded.
''' </summary>
Public LANG_INVALID_USERNAME_PASSWORD As String = "Invalid User name or Password"

''' <summary>
''' The text has no trailing space or colon. Any name shown after it is joined outside this module.
''' Loaded under label 100, the last label before the unlabelled CONST_ block.
''' </summary>
Public LANG_CONNECT_TO As String = "Connect to"

''' <summary>
''' Despite the CONST_ prefix, this is a mutable Public field. LoadLanguages reassigns it just like
''' the LANG_ fields. Turning it into a Const would break that assignment.
''' </summary>
Public CONST_INVALID_FOLDER As String = "Invalid Folder"

''' <summary>
''' Loaded without a label of its own in LoadLanguages, so Erl() reports a failure here as 100. The
''' "(+)" wording is plain text and is copied through unchanged.
''' </summary>
Public CONST_CLICK_PLUS_TO_ADD_FOLDER As String = "Click the plus (+) button to add the selected folder"

''' <summary>
''' Same wording as CONST_CLICK_PLUS_TO_ADD_FOLDER apart from the last noun. Each is loaded from its
''' own key in the unlabelled block.
''' </summary>
Public CONST_CLICK_PLUS_TO_ADD_MAILBOX As String = "Click the plus (+) button to add the selected mailbox"

''' <summary>
''' Sits in the unlabelled block after LANG_CONNECT_TO. A failed lookup for this key is reported
''' with Erl() 100.
''' </summary>
Public CONST_DIALOG_SELECT_MAILBOX As String = "Select an exchange mailbox to monitor"

''' <summary>
''' Ends with a period, and loading keeps it. Reported under 100 if its lookup fails.
''' </summary>
Public CONST_CHECK_PERMISSION As String = "Inadequate permission over the folder/items."

''' <summary>
''' The field name and the default text refer to different versions. LoadLanguages reads the key by
''' the field name, so a phrase entry must use the name as spelled here.
''' </summary>
Public CONST_OUTLOOK2003_NEEDED As String = "Outlook 2007 or later required to use this application!"

''' <summary>
''' Carries no marker. Any file name shown with it is added outside this module. Reported under 100
''' on failure.
''' </summary>
Public CONST_ERROR_RUNNING_EXE As String = "Exception occured when running the file"

''' <summary>
''' Paired with CONST_HIDE_REPORT. Both are loaded one after the other in the unlabelled block, so
''' one failed lookup can leave them in different languages.
''' </summary>
Public CONST_VIEW_REPORT As String = "View Report"

''' <summary>
''' Loaded straight after CONST_VIEW_REPORT. If that lookup raises, this field is never reached and
''' keeps its prior text.
''' </summary>
Public CONST_HIDE_REPORT As String = "Hide Report"

''' <summary>
''' The pieces are joined with no separator added, so each piece ends in its own space. Dropping the
''' space after "on the" would give "on theexception". The same holds for
''' CONST_EXCEPTION_DESCRIPTION_2.
''' </summary>
Public CONST_EXCEPTION_DESCRIPTION As String = "" & _
                        "An unknown exception has occured. A report on the " & _
                        "exception has been generated. It is highly recommended that " & _
                        "you send this report to us to help diagnose the exception."

''' <summary>
''' The first labelled assignment after the unlabelled CONST_ block, at label 110. From here on,
''' Erl() points at each text's own label again.
''' </summary>
Public LANG_LOGIN_AUTHENTICATION_MODE As String = "Authentication Mode"

''' <summary>
''' Loaded under label 120. The text begins a run of checkbox captions named with the chk prefix.
''' </summary>
Public LANG_chkHideProgressDialog As String = "Hide progress dialog shown in SharePoint Upload"

''' <summary>
''' Loaded under label 130. Plain sentence with no marker and no trailing punctuation.
''' </summary>
Public LANG_chkOpenItemAfterSuccessfulPublish As String = "Open the newly published SharePoint item in a web browser"

''' <summary>
''' The caption's wording is fixed by whatever phrase is loaded. The field name and key stay
''' "AllowMultipleItems" whatever the text says. Label 140.
''' </summary>
Public LANG_chkAllowMultipleItems As String = "Don't allow multiple Outlook items for publishing"

''' <summary>
''' A label shown next to LANG_chkAllowMultipleItems, loaded under label 150 right after it.
''' </summary>
Public LANG_lblMultipleItemsWarning As String = "If selected, only the first item of the multiple selected Outlook item would be published to SharePoint"

''' <summary>
''' Loaded under label 160. No [X] marker, unlike LANG_CONFIRMATION_FOLDER_PUBLISHING, which names
''' the folder.
''' </summary>
Public LANG_chkPromptFolderPublish As String = "When publishing the whole contents of a folder, prompt me for confirmation to go ahead"

''' <summary>
''' The version list is plain text, not a marker. A translation repeats it as written. Label 170.
''' </summary>
Public LANG_gbUIPlacementDesc As String = "Placement for DataPublisher toolbars in Outlook 2007, 2010, 2013 and 2016"

''' <summary>
''' Label 180. Pairs with LANG_lblnspectorWindow, loaded four steps later under 220.
''' </summary>
Public LANG_lblExplorerWindow As String = "In Explorer window"

''' <summary>
''' Paired with LANG_LAST_PLACEMENT. The two are loaded in order under 190 and 200.
''' </summary>
Public LANG_FIRST_PLACEMENT As String = "First Placement"

''' <summary>
''' Loaded under label 200, right after LANG_FIRST_PLACEMENT.
''' </summary>
Public LANG_LAST_PLACEMENT As String = "Last Placement"

''' <summary>
''' Label 210. Mirrors LANG_chkDedicatedRibbonTabInspector, with a separate key for each window
''' type.
''' </summary>
Public LANG_chkDedicatedRibbonTabExplorer As String = "Use a dedicated tab on Explorer window"

''' <summary>
''' The key must match the field name as spelled here, the missing letter included, because
''' LoadLanguages looks it up by that exact string. Label 220.
''' </summary>
Public LANG_lblnspectorWindow As String = "In Inspector window"

''' <summary>
''' Loaded under label 230, the Inspector counterpart of LANG_chkDedicatedRibbonTabExplorer.
''' </summary>
Public LANG_chkDedicatedRibbonTabInspector As String = "Use a dedicated tab on Inspector window"

''' <summary>
''' Loaded under label 240. It is the last text of the placement group.
''' </summary>
Public LANG_lblRibbonRestartRequired As String = "Please note that changes in these settings would be applied only after Outlook restart"

''' <summary>
''' A question heading for the five opt texts that follow. It is loaded first of them, under 250.
''' </summary>
Public LANG_lblProcessedEmailsDesc As String = "What do you want to do with the processed Outlook items?"

''' <summary>
''' Label 260. The parenthesised part is literal text and goes through the load unchanged.
''' </summary>
Public LANG_optMoveToNone As String = "Nothing (leave it intact in its original location)"

''' <summary>
''' The quoted subfolder name is literal text, not a marker. A translation has to decide for itself
''' whether to keep it. Label 270.
''' </summary>
Public LANG_optCopyToSubfolder As String = "Copy to 'Published' subfolder within the parent folder"

''' <summary>
''' Differs from LANG_optCopyToSubfolder only in its first word. Loaded under 280.
''' </summary>
Public LANG_optMoveToSubfolder As String = "Move to 'Published' subfolder within the parent folder"

''' <summary>
''' Label 290. The folder itself is not named in the text.
''' </summary>
Public LANG_optCopyToThisFolder As String = "Copy to the following Outlook folder"

''' <summary>
''' Move counterpart of LANG_optCopyToThisFolder, loaded under 300.
''' </summary>
Public LANG_optMoveToThisFolder As String = "Move to the following Outlook folder"

''' <summary>
''' First of five item-type labels loaded in sequence, under 310 through 350.
''' </summary>
Public LANG_lblForMailItems As String = "For Mail Items"

''' <summary>
''' Label 320 in the item-type sequence.
''' </summary>
Public LANG_lblForAppointmentItems As String = "For Appointment Items"

''' <summary>
''' Label 330 in the item-type sequence.
''' </summary>
Public LANG_lblForTaskItems As String = "For Task Items"

''' <summary>
''' The name drops the "For" that the other item-type labels carry, but the key matches the name
''' exactly. Label 340.
''' </summary>
Public LANG_lblJournalItems As String = "For Journal Items"

''' <summary>
''' Last of the item-type labels, under 350. It also lacks the "For" in its name.
''' </summary>
Public LANG_lblContactItems As String = "For Contact Items"

''' <summary>
''' First of five notify captions, loaded under 360 through 400 in the order mail, appointment,
''' task, journal, contact.
''' </summary>
Public LANG_chkNotifyUsersOnNewMailPublished As String = "Notify the following users when a new Outlook mail item is published to SharePoint"

''' <summary>
''' Label 370. It matches LANG_chkNotifyUsersOnNewMailPublished except for the item type.
''' </summary>
Public LANG_chkNotifyUsersOnNewAppointmentPublished As String = "Notify the following users when a new Outlook appointment item is published to SharePoint"

''' <summary>
''' Label 380 in the notify sequence.
''' </summary>
Public LANG_chkNotifyUsersOnNewTaskPublished As String = "Notify the following users when a new Outlook task item is published to SharePoint"

''' <summary>
''' Label 390 in the notify sequence.
''' </summary>
Public LANG_chkNotifyUsersOnNewJournalPublished As String = "Notify the following users when a new Outlook journal item is published to SharePoint"

''' <summary>
''' Label 400, the last of the notify captions.
''' </summary>
Public LANG_chkNotifyUsersOnNewContactPublished As String = "Notify the following users when a new Outlook contact item is published to SharePoint"

''' <summary>
''' Loaded under label 410 right after the notify captions.
''' </summary>
Public LANG_chkDisplayEmailBeforeSending As String = "Display the notification email before sending"

''' <summary>
''' One-word text under label 420. Different from LANG_CHOOSE_A_LIST and LANG_CHOOSE_A_LANGUAGE,
''' which have their own keys.
''' </summary>
Public LANG_CHOOSE As String = "Choose"

''' <summary>
''' Label 430. Several messages, such as LANG_CLICK_SAVE_TO_CONTINUE, quote this word inside their
''' own text rather than reading this field.
''' </summary>
Public LANG_SAVE As String = "Save"

''' <summary>
''' First of five section names loaded in sequence under 440 through 480.
''' </summary>
Public LANG_GENERAL As String = "General"

''' <summary>
''' Section name under label 450.
''' </summary>
Public LANG_USER_INTERFACE As String = "User Interface"

''' <summary>
''' Section name under label 460.
''' </summary>
Public LANG_POST_PROCESSING As String = "Post Processing"

''' <summary>
''' Section name under label 470.
''' </summary>
Public LANG_NOTIFICATIONS As String = "Notifications"

''' <summary>
''' Last section name in the run, under label 480.
''' </summary>
Public LANG_PERSONAL_SETTINGS As String = "Personal Settings"

''' <summary>
''' Ends with a colon, so any folder names shown after it come from elsewhere. Label 490.
''' </summary>
Public LANG_lblNewAutomatic As String = "You have added new Outlook folder for automatic publishing:"

''' <summary>
''' Loaded under 500. The name carries a digit but needs no first-numbered partner in this module.
''' </summary>
Public LANG_lblNew2 As String = "What do you want to do with the existing mail items in the above folders?"

''' <summary>
''' Label 510. Pairs with LANG_optNothing as the two choices after LANG_lblNew2.
''' </summary>
Public LANG_optNew As String = "Publish all existing Outlook items to SharePoint"

''' <summary>
''' Label 520. It is the second option after LANG_optNew.
''' </summary>
Public LANG_optNothing As String = "Do Nothing"

''' <summary>
''' Loaded under label 530. Plain one-word text.
''' </summary>
Public LANG_PROCEED As String = "Proceed"

''' <summary>
''' Label 540. The question mark is part of the phrase and is copied through.
''' </summary>
Public LANG_WHAT_DO_YOU_WANT_TO_DO As String = "What do you want to do?"

''' <summary>
''' Loaded under label 550. No marker, so the folder is not named in this text.
''' </summary>
Public LANG_lblSelectAnOption As String = "Specify an Outlook Folder for automatic publishing to a SharePoint List"

''' <summary>
''' Three periods here, while several other texts use the single ellipsis character. Both come
''' through a load unchanged, as the phrase provides them.
''' </summary>
Public LANG_cmdPickFolder As String = "Select Folder..."

''' <summary>
''' Label 570. The slash is literal text. A translation is free to replace it.
''' </summary>
Public LANG_lblSelectedMailbox As String = "New Selected mailbox/folder"

''' <summary>
''' The single &amp; here is not doubled as in LANG_KNOW_MORE_ADFS, so where this is used as control
''' text the rule noted there applies to it. Label 580.
''' </summary>
Public LANG_cmdAddFolder As String = "Confirm & Add"

''' <summary>
''' Loaded under label 590, before the activate and deactivate buttons.
''' </summary>
Public LANG_lblMonitoredFoldersList As String = "Monitored Folders list"

''' <summary>
''' Label 600. Paired with LANG_cmdDeactivateAll, loaded right after under 610.
''' </summary>
Public LANG_cmdActivateAll As String = "Activate All"

''' <summary>
''' Loaded under label 610. The hyphen is part of the text.
''' </summary>
Public LANG_cmdDeactivateAll As String = "De-activate All"

''' <summary>
''' Ends with a period while most checkbox texts do not. Loading copies the phrase exactly, trailing
''' punctuation included.
''' </summary>
Public LANG_chkPublishUnprocessedItemsAtStartup As String = "Publish un-processed items from these monitored folders to SharePoint at Outlook Startup."

''' <summary>
''' Label 630. LANG_REMOVE_ALL follows under 640 with its own key.
''' </summary>
Public LANG_REMOVE As String = "Remove"

''' <summary>
''' Loaded under 640, straight after LANG_REMOVE.
''' </summary>
Public LANG_REMOVE_ALL As String = "Remove All"

''' <summary>
''' Label 650. Shares its default with CONST_EXIT, which is loaded much later without a label.
''' </summary>
Public LANG_EXIT As String = "Exit"

''' <summary>
''' Loaded under label 660, the first of four tab or group names.
''' </summary>
Public LANG_AUTO_LIVE_PUBLISHING As String = "Automatic Real-time publishing"

''' <summary>
''' Label 670. Separate from LANG_lblUpgradeOption, which holds the longer description.
''' </summary>
Public LANG_AUTO_UPGRADE As String = "Automatic upgrade"

''' <summary>
''' Label 680 in the group-name run.
''' </summary>
Public LANG_AUTOMATIONS As String = "Automations"

''' <summary>
''' Label 690, the last of the group-name run.
''' </summary>
Public LANG_ATTACHMENTS As String = "Attachments"

''' <summary>
''' Loaded under 700. It begins the run of publishing-behaviour checkboxes that ends at 800.
''' </summary>
Public LANG_chkUpdateExistingSharePointItem As String = "Allow update to existing/published SharePoint item"

''' <summary>
''' Label 710. The name says "Case" while the text speaks of an item. Only the key string matters to
''' the load.
''' </summary>
Public LANG_chkEmbedCaseURL As String = "Embed shortcut to the SharePoint item URL into the processed Outlook item"

''' <summary>
''' Loaded under label 720.
''' </summary>
Public LANG_chkEmbedPublishedIDToOutlookItemSubject As String = "Embed the published SharePoint item ID in the corresponding subject of the Outlook item"

''' <summary>
''' The quotes and the final period are literal text. Label 730.
''' </summary>
Public LANG_chkMarkCompleteToPublishedOutlookItem As String = "Mark 'complete' for processed Outlook Items."

''' <summary>
''' Label 740. It is a negated caption, so a translation has to keep the "do not" sense.
''' </summary>
Public LANG_chkNotAllowRePublish As String = "Do not allow re-publishing of already published Outlook Items"

''' <summary>
''' Label 750. LANG_chkDeleteOutlookItem, loaded next, describes the follow-up step after a removal.
''' </summary>
Public LANG_chkDeleteSharePointCase As String = "Allow removal of published SharePoint list item via Outlook"

''' <summary>
''' Loaded under label 760, right after LANG_chkDeleteSharePointCase.
''' </summary>
Public LANG_chkDeleteOutlookItem As String = "Delete the Outlook item after successful removal of the published SharePoint item"

''' <summary>
''' Label 770 in the attachments group.
''' </summary>
Public LANG_chkUploadAttachments As String = "Retain attachments in SharePoint Item"

''' <summary>
''' Label 780. The error label happens to match a module field's position number but is only the
''' label of this assignment.
''' </summary>
Public LANG_chkRemoveAttachmentsFromOutlookItem As String = "Remove attachments from processed Outlook item"

''' <summary>
''' The key keeps the "ckh" spelling of the field name, and LoadLanguages looks it up that way.
''' Label 790.
''' </summary>
Public LANG_ckhUploadEmails As String = "Upload Outlook item as MSG file attachment"

''' <summary>
''' Loaded under 800, closing the publishing-behaviour checkboxes.
''' </summary>
Public LANG_chkRetainEmbeddedImages As String = "Retain embedded images in SharePoint item"

''' <summary>
''' Label 810. It heads the two upgrade options that follow.
''' </summary>
Public LANG_lblUpgradeOption As String = "Choose a upgrade option for SharePoint Publisher Addin on all workstations"

''' <summary>
''' The web address is plain text in the phrase. Nothing in this module builds or checks it. Label
''' 820.
''' </summary>
Public LANG_optAMTSite As String = "Auto-check of new version from www.peldenor.com and offer to install if a new version is available"

''' <summary>
''' Loaded under label 830 as the second upgrade option.
''' </summary>
Public LANG_optNetworkShare As String = "Controlled Upgrade - from an admin specified network folder share"

''' <summary>
''' The file name is literal text inside the phrase. Label 840.
''' </summary>
Public LANG_lblUNCPath As String = "Specify the UNC network path where the VersionInfo.txt file is located"

''' <summary>
''' Label 850. The "NOTE:" prefix is part of the phrase and is not added by code here.
''' </summary>
Public LANG_lblUNCPAthInfo As String = "NOTE: This network path should be accessible by all members, otherwise, automatic upgrade won't work."

''' <summary>
''' Loaded under 860. The key repeats the field name exactly as spelled.
''' </summary>
Public LANG_chkDisplayMessageToMemberOnNewVersionAvailiability As String = "Display a message to the member on new version availiability"

''' <summary>
''' Label 870. Other texts quote a similar "Team Settings" path inside their own sentences rather
''' than reading this field.
''' </summary>
Public LANG_TEAM_SETTINGS As String = "Team Settings"

''' <summary>
''' Loaded under label 880.
''' </summary>
Public LANG_ADMINISTRATIVE_PANEL As String = "Administrative Panel"

''' <summary>
''' The same [X] marker appears in this text and in LANG_lblExistingListsFolder. Only the
''' surrounding words differ.
''' </summary>
Public LANG_lblExistingLists As String = "Existing SharePoint Lists that are already mapped and configured for [X] type"

''' <summary>
''' Loaded under 900, straight after LANG_lblExistingLists under 890.
''' </summary>
Public LANG_lblExistingListsFolder As String = "Existing SharePoint Lists that are already mapped and configured for [X] folder"

''' <summary>
''' First of three link buttons loaded under 910, 920 and 930. Ends in three periods.
''' </summary>
Public LANG_cmdNewLink As String = "New SharePoint Link..."

''' <summary>
''' Label 920. Ends in three periods like LANG_cmdNewLink.
''' </summary>
Public LANG_cmdEditLink As String = "Edit SharePoint Link..."

''' <summary>
''' Label 930. Unlike the other two link buttons, it has no trailing dots.
''' </summary>
Public LANG_cmdDeleteLink As String = "Delete SharePoint Link"

''' <summary>
''' Loaded under label 940.
''' </summary>
Public LANG_SHAREPOINT_SITE As String = "SharePoint Site"

''' <summary>
''' Label 950. LANG_FORM_CLASS and LANG_DEFAULT_FORM are separate keys.
''' </summary>
Public LANG_FORM As String = "Form"

''' <summary>
''' Label 960. LANG_cmdAdminConfigureCommonLists shares this default but is loaded under 1330.
''' </summary>
Public LANG_CONFIGURE_COMMON_SHAREPOINT_LISTS As String = "Configure Common SharePoint Lists"

''' <summary>
''' Label 970, followed by the [X] variant under 980.
''' </summary>
Public LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_THIS_FOLDER As String = "Configure SharePoint Lists for this folder"

''' <summary>
''' Unlike LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_THIS_FOLDER, this text carries [X] inside quotes. The
''' two are loaded from separate keys.
''' </summary>
Public LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_X_FOLDER As String = "Configure SharePoint Lists for '[X]' folder"

''' <summary>
''' Loaded under label 990. Begins the mapping-dialog group.
''' </summary>
Public LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING As String = "Please select a configured list from the list box to continue with Mapping fields!"

''' <summary>
''' [X] sits inside quotes at the end of the question, the same form as
''' LANG_CONFIRMATION_FOLDER_PUBLISHING.
''' </summary>
Public LANG_CONFIRMATION_DELETE_MAPPING As String = "Are you sure you want to permanently remove the Mapping settings '[X]'?"

''' <summary>
''' Ends in a colon, and the list itself is not part of this text. Label 1010.
''' </summary>
Public LANG_CHOOSE_AN_EXISTING_MAPPING As String = "Choose a SharePoint list below to copy the mappings configuration:"

''' <summary>
''' Loaded under label 1020.
''' </summary>
Public LANG_EXISTING_MAPPING As String = "Existing Mappings"

''' <summary>
''' Label 1030. LANG_FOR_OUTLOOK_FOLDER under 1260 is a different key with similar wording.
''' </summary>
Public LANG_FROM_OUTLOOK_FOLDER As String = "From Outlook Folder:"

''' <summary>
''' Loaded under label 1040.
''' </summary>
Public LANG_COPY_AND_CONFIRM As String = "Copy and Confirm"

''' <summary>
''' Label 1050. Plain text with no marker.
''' </summary>
Public LANG_OUTLOOK_ITEM_TYPE As String = "Outlook Item Type"

''' <summary>
''' Label 1060. Its wording is close to LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING, but it comes
''' from its own key.
''' </summary>
Public LANG_WARNING_CHOOSE_A_MAPPING_TO_COPY As String = "Please select a configured list from the list box to copy the Mapping settings!"

''' <summary>
''' The dash and the direction are plain text. Label 1070.
''' </summary>
Public LANG_COMMON_FIELDS_MAPPING As String = "Common Fields Mapping - Outlook to SharePoint"

''' <summary>
''' First of the form-choice texts, loaded under 1080.
''' </summary>
Public LANG_WHICH_FORM_TO_USE As String = "Which Form do you want to use?"

''' <summary>
''' Label 1090, the first of two choices after LANG_WHICH_FORM_TO_USE.
''' </summary>
Public LANG_DEFAULT_FORM As String = "Default form"

''' <summary>
''' Label 1100, the second choice.
''' </summary>
Public LANG_CUSTOM_FORM As String = "Custom Form"

''' <summary>
''' Loaded under label 1110.
''' </summary>
Public LANG_SPECIFY_MESSAGE_CLASS As String = "Specify the message class for your custom form"

''' <summary>
''' Label 1120.
''' </summary>
Public LANG_AVAILABLE_CLASS As String = "Available Class"

''' <summary>
''' Label 1130.
''' </summary>
Public LANG_CUSTOM_FORM_NAME As String = "Custom Form Name"

''' <summary>
''' The key is "LANG_LOAD" while the default reads differently. A phrase is matched by key only.
''' Label 1140.
''' </summary>
Public LANG_LOAD As String = "Show"

''' <summary>
''' Loaded under label 1150.
''' </summary>
Public LANG_lblSelectListPublish As String = "SharePoint list to which items from this folder would be published to"

''' <summary>
''' Label 1160.
''' </summary>
Public LANG_lblMapFieldsBetween As String = "Mapping of fields between Outlook and SharePoint"

''' <summary>
''' Ends in three periods. Label 1170.
''' </summary>
Public LANG_SPECIFY_URL As String = "Specify URL..."

''' <summary>
''' Loaded under label 1180.
''' </summary>
Public LANG_CLEAR As String = "Clear"

''' <summary>
''' The &amp; in this text is single, as in LANG_cmdAddFolder. Label 1190.
''' </summary>
Public LANG_cmdAutoCreateSPFields As String = "Auto Create & Map Fields..."

''' <summary>
''' Ends with a colon. Label 1200.
''' </summary>
Public LANG_lblSelectMailorPost As String = "Select a mail or post item:"

''' <summary>
''' First of two field-group headings, under 1210 and 1220.
''' </summary>
Public LANG_PREDEFINED_FIELDS As String = "Predefined Fields"

''' <summary>
''' Label 1220.
''' </summary>
Public LANG_USER_DEFINED_FIELDS As String = "User Defined Fields"

''' <summary>
''' First of three column headings loaded under 1230, 1240 and 1250.
''' </summary>
Public LANG_OUTLOOK_FIELD As String = "Outlook Field"

''' <summary>
''' Column heading under label 1240.
''' </summary>
Public LANG_DATA_TYPE As String = "Data Type"

''' <summary>
''' Column heading under label 1250.
''' </summary>
Public LANG_SHAREPOINT_FIELD As String = "SharePoint Field"

''' <summary>
''' Ends with a colon, like LANG_FROM_OUTLOOK_FOLDER. Label 1260.
''' </summary>
Public LANG_FOR_OUTLOOK_FOLDER As String = "For Outlook Folder:"

''' <summary>
''' Loaded under label 1270.
''' </summary>
Public LANG_RETRIEVE_FROM_FIRST_ITEM As String = "Retrieve from the first item"

''' <summary>
''' Label 1280. Pairs with LANG_FOR_THE_FOLLOWING_FIELDS.
''' </summary>
Public LANG_FOR_ALL_UNMAPPED_FIELDS As String = "For all unmapped fields"

''' <summary>
''' Ends in three periods. Label 1290.
''' </summary>
Public LANG_FOR_THE_FOLLOWING_FIELDS As String = "For the following fields..."

''' <summary>
''' Loaded under label 1300.
''' </summary>
Public LANG_FORM_CLASS As String = "Form Class"


''' <summary>
''' Ends in three periods, while LANG_ADMIN_SETTINGS_DATA_SOURCE uses the ellipsis character. Label
''' 1310.
''' </summary>
Public LANG_cmdAdminSettingsDataSource As String = "Configure Team Settings Data Source..."

''' <summary>
''' Same default as LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_THIS_FOLDER, and likewise loaded from its
''' own key.
''' </summary>
Public LANG_cmdAdminConfigureListsForFolder As String = "Configure SharePoint Lists for this folder"

''' <summary>
''' Same default as LANG_CONFIGURE_COMMON_SHAREPOINT_LISTS, and loaded from its own key.
''' </summary>
Public LANG_cmdAdminConfigureCommonLists As String = "Configure Common SharePoint Lists"

''' <summary>
''' Loaded under label 1340.
''' </summary>
Public LANG_cmdAdminConfigureSettings As String = "Advanced Team Options..."

''' <summary>
''' The "dn" prefix is kept in the key as written. Label 1350.
''' </summary>
Public LANG_dnAdvanced As String = "My Options..."

''' <summary>
''' Label 1360. Differs from LANG_cmdAdminSettingsDataSource in its first word and has its own key.
''' </summary>
Public LANG_cmdTeamSettingsDataSource As String = "Set Team Settings Data Source..."

''' <summary>
''' Loaded under label 1370.
''' </summary>
Public LANG_cmdPersonalSettings As String = "My Personal Settings..."

''' <summary>
''' Label 1380.
''' </summary>
Public LANG_cmdAutomation As String = "Automatic Publishing..."

''' <summary>
''' Loaded under label 1390.
''' </summary>
Public LANG_cmdSyncSettings As String = "Sync Settings"

''' <summary>
''' Label 1400.
''' </summary>
Public LANG_CURRENT_VIEW As String = "Current View"

''' <summary>
''' First of three verbs loaded in a row under 1410, 1420 and 1430.
''' </summary>
Public LANG_UPDATE As String = "Update"

''' <summary>
''' Label 1420.
''' </summary>
Public LANG_DELETE As String = "Delete"

''' <summary>
''' Label 1430.
''' </summary>
Public LANG_OPEN As String = "Open"

''' <summary>
''' Label 1440. No trailing dots, unlike LANG_PUBLISH_CALENDAR_TO.
''' </summary>
Public LANG_PUBLISH_TO As String = "Publish To"

''' <summary>
''' Loaded under label 1450.
''' </summary>
Public LANG_PUBLISH_FOLDER_TO As String = "Publish Folder To"

''' <summary>
''' Ends in three periods. Label 1460.
''' </summary>
Public LANG_PUBLISH_CALENDAR_TO As String = "Publish Calendar to..."

''' <summary>
''' First of the help-menu texts, loaded under 1470 through 1530.
''' </summary>
Public LANG_HELP As String = "Help"

''' <summary>
''' Label 1480.
''' </summary>
Public LANG_HELP_TOPICS As String = "Help Topics"

''' <summary>
''' Label 1490.
''' </summary>
Public LANG_LICENSE_INFORMATION As String = "License Information"

''' <summary>
''' Label 1500.
''' </summary>
Public LANG_VIDEO_TOUR As String = "Video Tour"

''' <summary>
''' Label 1510.
''' </summary>
Public LANG_HOME_PAGE As String = "Home Page"

''' <summary>
''' Label 1520.
''' </summary>
Public LANG_CHECK_UPDATES As String = "Check Updates"

''' <summary>
''' Label 1530, the last of the help-menu texts.
''' </summary>
Public LANG_ABOUT As String = "About"

''' <summary>
''' [X] and [Y] are literal markers inside the text, and LoadLanguages copies them unchanged from
''' whatever phrase it loads. A translated phrase has to carry the same markers, spelled the same
''' way, for any later text replacement to find them.
''' </summary>
Public LANG_CHECKING_UNPROCESSED_ITEM As String = "Checking for Outlook items [X] of [Y]"

''' <summary>
''' Same two markers as LANG_CHECKING_UNPROCESSED_ITEM. A translation may move them within the
''' sentence but must keep both.
''' </summary>
Public LANG_PUBLISHING_ITEM As String = "Publishing Outlook items [X] of [Y]"

''' <summary>
''' [X] sits inside quotes after "at". The translated phrase must keep it.
''' </summary>
Public LANG_DELETED_FROM_SHAREPOINT As String = "Deleted from SharePoint at '[X]'"

''' <summary>
''' [X] sits in mid-sentence with no quotes around it.
''' </summary>
Public LANG_ITEM_ALREADY_PUBLISHED_EARLIER As String = "This Outlook item [X] has already been published earlier!"

''' <summary>
''' [ID] is a separate marker from [X] and [Y]. All five "new item published" texts below rely on it
''' being spelled exactly this way.
''' </summary>
Public LANG_NEW_MAIL_PUBLISHED As String = "New Outlook mail item #[ID] published in SharePoint"

''' <summary>
''' Uses the same [ID] marker as LANG_NEW_MAIL_PUBLISHED. Label 1590.
''' </summary>
Public LANG_NEW_APPOINTMENT_PUBLISHED As String = "New Outlook appointment item #[ID] published in SharePoint"

''' <summary>
''' [ID] marker. Label 1600.
''' </summary>
Public LANG_NEW_TASK_PUBLISHED As String = "New Outlook task item #[ID] published in SharePoint"

''' <summary>
''' [ID] marker. Label 1610.
''' </summary>
Public LANG_NEW_JOURNAL_PUBLISHED As String = "New Outlook journal item #[ID] published in SharePoint"

''' <summary>
''' [ID] marker. Label 1620, the last of the five "new item published" texts.
''' </summary>
Public LANG_NEW_CONTACT_PUBLISHED As String = "New Outlook contact item #[ID] published in SharePoint"

''' <summary>
''' This text holds three markers: [ID], [X] and [Y]. A translation may change their order but must
''' keep all three.
''' </summary>
Public LANG_MAIL_TEMPLATE As String = "This is an alert to notify you that a new SharePoint list item #[ID] has been published on [X] by [Y]. Link Below:"

''' <summary>
''' Ends with a colon. The time value itself is not part of this text. Label 1640.
''' </summary>
Public LANG_PUBLISHED_TIME As String = "Published Time:"

''' <summary>
''' [ID] only. The update and removal texts that follow use the same marker.
''' </summary>
Public LANG_NEW_ITEM_PUBLISHED As String = "New Item #[ID] published in SharePoint List"

''' <summary>
''' Uses [ID] like LANG_NEW_ITEM_PUBLISHED. Label 1660.
''' </summary>
Public LANG_EXISTING_ITEM_UPDATED As String = "Existing Item #[ID] updated in SharePoint List"

''' <summary>
''' Uses [ID]. Label 1670.
''' </summary>
Public LANG_ITEM_REMOVED_FROM_SHAREPOINT As String = "Item #[ID] removed from SharePoint List"

''' <summary>
''' Two sentences in one phrase with no marker. Label 1680.
''' </summary>
Public LANG_SHAREPOINT_LIST_NOT_CONFIGURED_FOR_PUBLISHING As String = "A SharePoint list has not been configured yet to be used for publishing this Outlook Item. Please contact your administrator"

''' <summary>
''' Loaded under label 1690.
''' </summary>
Public LANG_TEAM_SETTINGS_SYNC As String = "Team Settings and mappings synced successfully."

''' <summary>
''' The number of days is fixed in the text rather than held in a marker, so a translation has to
''' repeat it. Label 1700.
''' </summary>
Public LANG_TRAIL_EXTENDED As String = "The trial of this product is successfully extended to 15 more days"

''' <summary>
''' Loaded under label 1710.
''' </summary>
Public LANG_LICENSE_APPLIED_SUCCESSFULLY As String = "License succesfully applied for all users of this product"

''' <summary>
''' [X] sits inside quotes in the middle of the question. The marker has to stay when the sentence
''' is reordered.
''' </summary>
Public LANG_CONFIRMATION_FOLDER_PUBLISHING As String = "You are about to publish the whole contents of this folder '[X]' to SharePoint. Do you want to go ahead?"

''' <summary>
''' The "Team Settings &gt; Team Settings Data Source" path is literal text. Label 1730.
''' </summary>
Public LANG_WARNING_SETUP_SETTINGS_LIST_FIRST As String = "You need to first setup the Team Settings list in your SharePoint site. Go to Team Settings > Team Settings Data Source"

''' <summary>
''' The plural form. LANG_CONFIRMATION_REMOVE_ITEM_FROM_SHAREPOINT, under 1750, is the singular one.
''' Label 1740.
''' </summary>
Public LANG_CONFIRMATION_REMOVE_ITEMS_FROM_SHAREPOINT As String = "Are you sure you want to remove the SharePoint items corresponding to the selected Outlook items?"

''' <summary>
''' Singular counterpart of the text above. Label 1750.
''' </summary>
Public LANG_CONFIRMATION_REMOVE_ITEM_FROM_SHAREPOINT As String = "Are you sure you want to remove the SharePoint item corresponding to this particular Outlook item?"

''' <summary>
''' The plural reset confirmation. Label 1760.
''' </summary>
Public LANG_CONFIRMATION_UNTAG_RESET_ITEMS As String = "Are you sure you want to reset all references and links of the published SharePoint items from these Outlook items?"

''' <summary>
''' The singular reset confirmation. Label 1770.
''' </summary>
Public LANG_CONFIRMATION_UNTAG_RESET_ITEM As String = "Are you sure you want to reset all references and links of the published SharePoint item from this Outlook item?"

''' <summary>
''' Tooltip texts here use [X] and [Y], and the update, withdraw and open tooltips also use [ID]. A
''' translated tooltip missing one of them loses that piece of information.
''' </summary>
Public LANG_PUBLISH_ITEMS_TO_SHAREPOINT_TOOLTIP As String = "Publish selected Outlook items to the SharePoint list '[X]' under '[Y]'"

''' <summary>
''' [ID], [X] and [Y] all appear, with [Y] unquoted. A translation should keep all three.
''' </summary>
Public LANG_UPDATE_ITEM_TOOLTIP As String = "Update SharePoint Item #[ID] in '[X]' list, located under [Y]"

''' <summary>
''' Carries no marker, unlike the other tooltips. Label 1800.
''' </summary>
Public LANG_RESET_UNTAG_TOOLTIP As String = "Remove references and links to published SharePoint items from the selected Outlook items"

''' <summary>
''' Loaded under label 1810, before LANG_WITHDRAW_TOOLTIP under 1820.
''' </summary>
Public LANG_WITHDRAW As String = "Withdraw"

''' <summary>
''' Uses [ID], [X] and [Y], the same markers as LANG_UPDATE_ITEM_TOOLTIP.
''' </summary>
Public LANG_WITHDRAW_TOOLTIP As String = "Remove SharePoint Item #[ID] from '[X]' list, located under [Y]"

''' <summary>
''' Only [ID] appears here. No [X] or [Y] is expected.
''' </summary>
Public LANG_OPEN_TOOLTIP As String = "Open the corresponding SharePoint item #[ID] in your web browser"

''' <summary>
''' Loaded under label 1840.
''' </summary>
Public LANG_DESTINATION_SHAREPOINT_LISTS_SPECIFIC_FOLDER As String = "Destination SharePoint lists specific for this Folder"

''' <summary>
''' [X] follows a dash here, unlike the folder-specific text above, which carries no marker.
''' </summary>
Public LANG_DESTINATION_SHAREPOINT_LISTS_FOR_TYPES As String = "Destination SharePoint lists - [X]"

''' <summary>
''' Same [X]/[Y] layout as LANG_PUBLISH_ITEMS_TO_SHAREPOINT_TOOLTIP.
''' </summary>
Public LANG_PUBLISH_FOLDER_TO_SHAREPOINT_TOOLTIP As String = "Publish all items of this Outlook folder to the SharePoint list '[X]' under '[Y]'"

''' <summary>
''' First of three column headings loaded under 1870, 1880 and 1890.
''' </summary>
Public LANG_FOLDER As String = "Folder"

''' <summary>
''' Label 1880.
''' </summary>
Public LANG_SHAREPOINT_LIST As String = "SharePoint List"

''' <summary>
''' Label 1890.
''' </summary>
Public LANG_ACTIVE As String = "Active"

''' <summary>
''' Loaded under label 1900.
''' </summary>
Public LANG_CONFIRMATION_REMOVE_ALL_MONITORED_FOLDERS As String = "Are you sure you want to remove all the folders from the Monitored list?"

''' <summary>
''' [X] sits inside quotes. A translation may use its own quote style as long as the marker stays.
''' </summary>
Public LANG_FOLDER_ALREADY_MONITORED As String = "The Folder '[X]' is already monitored!"

''' <summary>
''' Label 1920.
''' </summary>
Public LANG_CONFIRMATION_REMOVE_SELECTED_FOLDERS_FROM_LIST As String = "Are you sure you want to remove the selected folders from the list?"

''' <summary>
''' [X] appears once, inside quotes. The second sentence carries no marker.
''' </summary>
Public LANG_SHAREPOINT_LIST_DOES_NOT_EXIST As String = "It seems the SharePoint list '[X]' does not exist. Try to specify a new SharePoint list"

''' <summary>
''' Loaded under label 1940.
''' </summary>
Public LANG_WARNING_REQUIRE_AT_LEAST_ONE_FIELD_MAPPING As String = "You need to map at least one Outlook field to a SharePoint field to continue!"

''' <summary>
''' Two markers, [X] and [Y], in one sentence. Both must survive translation.
''' </summary>
Public LANG_WARNING_DUPLICATE_MAPPING As String = "'[X]' and '[Y]' cannot be mapped to the same SharePoint field. You can map multiple Outlook fields to a single SharePoint field having a note data type (eg. description field) only!"

''' <summary>
''' Label 1960.
''' </summary>
Public LANG_CONFIGURE_MAPPING_OUTLOOK_AND_SHAREPOINT As String = "Now configure fields mapping between Outlook and SharePoint"

''' <summary>
''' Loaded under label 1970.
''' </summary>
Public LANG_CONFIRMATION_RESET_MAPPING As String = "Are you sure you want to unlink the SharePoint list and the mapping information?"

''' <summary>
''' [X] sits before "days" here and in LANG_DAYS_LEFT. Keep the marker in both translated phrases.
''' </summary>
Public LANG_LICENSE_DESC As String = "This product can be evaluated for [X] days before you decide if the application meets your requirements. To use the application further, you need a valid license."

''' <summary>
''' If a caller puts 12 in place of [X], the English default reads "You have 12 days left to
''' evaluate the product." Label 1990.
''' </summary>
Public LANG_DAYS_LEFT As String = "You have [X] days left to evaluate the product."

''' <summary>
''' First of the registration texts, loaded under 2000 through 2080.
''' </summary>
Public LANG_REGISTER As String = "Register"

''' <summary>
''' Label 2010.
''' </summary>
Public LANG_REGISTERED_EMAIL As String = "Registered Email"

''' <summary>
''' The key keeps the field name's spelling exactly. Label 2020.
''' </summary>
Public LANG_REGISTREATION_KEY As String = "Registration Key"

''' <summary>
''' Label 2030.
''' </summary>
Public LANG_ACTIVATE As String = "Activate"

''' <summary>
''' Label 2040.
''' </summary>
Public LANG_PURCHASE_LICENSE As String = "Purchase a License"

''' <summary>
''' Label 2050. The "NOTE:" prefix is part of the phrase.
''' </summary>
Public LANG_LICENSE_NOTE As String = "NOTE: Registration requires a live connection to our server!"

''' <summary>
''' Label 2060.
''' </summary>
Public LANG_LICENSE_ENTER_AGAIN As String = "Registered Email and license key are required fields!"

''' <summary>
''' Label 2070.
''' </summary>
Public LANG_LICENSE_INVALID As String = "Invalid License Information!"

''' <summary>
''' Label 2080, the last of the registration texts.
''' </summary>
Public LANG_LICENSE_FAILED_POSSIBLE_REASON As String = "Possible Reason: Please check your internet connection!"

''' <summary>
''' Loaded under label 2090. The field comes back in whatever language was just loaded.
''' </summary>
Public LANG_CHOOSE_A_LANGUAGE As String = "Choose a language"

''' <summary>
''' Label 2100.
''' </summary>
Public LANG_SPECIFY_UNIQUE_NAME As String = "Specify a unique name for the new field."

''' <summary>
''' Label 2110.
''' </summary>
Public LANG_FIELD_NAME As String = "Field name"

''' <summary>
''' Label 2120.
''' </summary>
Public LANG_CONFIRMATION_NEW_FIELDS_AUTO_CREATED_IN_SHAREPOINT As String = "New fields in SharePoint list will be automatically created and mapped for any of the unmapped helpdesk Outlook fields."

''' <summary>
''' Loaded under label 2130.
''' </summary>
Public LANG_ALL_FIELDS_ALREADY_MAPPED As String = "No umapped fields : All the Outlook fields are already mapped to corresponding SharePoint fields."

''' <summary>
''' Label 2140.
''' </summary>
Public LANG_COMMON_LIST As String = "Common list"

''' <summary>
''' Label 2150.
''' </summary>
Public LANG_PUBLISHER_SPECIFIC_OUTLOOK_VIEWS As String = "SharePoint Publisher specific Outlook Views"

''' <summary>
''' Label 2160. It is the last labelled line before the unlabelled CONST_ block, so errors in that
''' block are reported as 2160.
''' </summary>
Public LANG_FOLDER_SPECIFIC_OUTLOOK_VIEWS As String = "Original Outlook views specific for this folder"

''' <summary>
''' Each piece ends in a space because &amp; inserts none between pieces. Example: "from this "
''' &amp; "application" reads "from this application".
''' </summary>
Public CONST_EXCEPTION_DESCRIPTION_2 As String = "" & _
                       "The information contained in this report is taken from this " & _
                       "application for quality control only, not for marketing purposes " & _
                       "or for monitoring individual users or machines. You can opt to view " & _
                       "the detail of the report by clicking 'View Report' button."

''' <summary>
''' Ends with a comma, so whatever follows it on screen is joined outside this module. Reported
''' under 2160 if its lookup fails.
''' </summary>
Public CONST_EXCEPTION_LEARN As String = "To learn more about the error reporting,"

''' <summary>
''' Loaded in the unlabelled block after CONST_EXCEPTION_DESCRIPTION_2. Erl() 2160 on failure.
''' </summary>
Public CONST_SEND_DIRECTLY As String = "Send directly"

''' <summary>
''' Unlabelled. Erl() 2160 on failure.
''' </summary>
Public CONST_OPEN_EMAIL As String = "Open Email"

''' <summary>
''' The last of the unlabelled block that ends before label 2170.
''' </summary>
Public CONST_TEMPORARY_LICENSE_ALREADY_USED As String = "Sorry, the temporary license has already been used!"

''' <summary>
''' The name is used as it stands. LoadLanguages reads the key "LNGUNREG" under label 2170.
''' </summary>
Public LNGUNREG As String = "Unregistered version!"

''' <summary>
''' Two sentences in one phrase. Label 2180, which is also what the two unlabelled lines after it
''' report.
''' </summary>
Public LNGTRIALENDED As String = "The trial period is over! You need to register to use this application further!"

''' <summary>
''' The key keeps the field name's spelling. An error on this lookup is reported as 2180.
''' </summary>
Public CONST_ATTENDTION_NEEDED As String = "Attention Needed!"

''' <summary>
''' CONST_EXIT and LANG_EXIT share the default "Exit" yet are separate fields with separate keys.
''' Changing one leaves the other as it is.
''' </summary>
Public CONST_EXIT As String = "Exit"

''' <summary>
''' Differs from LANG_cmdAdminSettingsDataSource only in its trailing ellipsis character. Each field
''' is loaded from its own key.
''' </summary>
Public LANG_ADMIN_SETTINGS_DATA_SOURCE As String = "Configure Team Settings Data Source…"

''' <summary>
''' Ends in " :" with a space. The text is taken as given, so a translation controls its own
''' punctuation.
''' </summary>
Public LANG_lblSPSettingsListLocation As String = "SharePoint list 'TeamPublisherSettings' where configurations logic and settings data are stored :"

''' <summary>
''' Ends in the ellipsis character. Label 2210.
''' </summary>
Public LANG_cmdImportURLFromFile As String = "Import URL from file…"

''' <summary>
''' Loaded under label 2220.
''' </summary>
Public LANG_cmdTest As String = "Test Configuration"

''' <summary>
''' The list name 'TeamPublisherSettings' appears inside the text. A translated phrase has to repeat
''' that name itself, because nothing in this module inserts it.
''' </summary>
Public LANG_lblImportantInfoAdminDesc As String = "SharePoint Publisher requires a dedicated SharePoint list (named as 'TeamPublisherSettings') to store fields mappings and other team specific settings data. The same SharePoint list will be used by other SharePoint Publisher add-ins to publish Outlook items to SharePoint. So make sure this SharePoint list is accessible to all members."

''' <summary>
''' No trailing dots, unlike LANG_cmdImportURLFromFile. Label 2240.
''' </summary>
Public LANG_cmdExportURLToFile As String = "Export URL To file"

''' <summary>
''' Label 2250.
''' </summary>
Public LANG_RESET As String = "Reset"

''' <summary>
''' Label 2260.
''' </summary>
Public LANG_BROWSE As String = "Browse"

''' <summary>
''' [SITE_URL] is a different marker from [X]. LANG_DATA_SOURCE_CONNECTION_SUCCEED,
''' LANG_DATA_SOURCE_CONNECTION_FAILED and LANG_NO_DATA_SOURCE_FOUND use the same spelling.
''' </summary>
Public LANG_CONFIRMATION_RESET_DATA_SOURCE As String = "Are you sure you want to reset the connection from the Settings Data Source list '[SITE_URL]'?"

''' <summary>
''' Uses the [SITE_URL] marker. Label 2280.
''' </summary>
Public LANG_DATA_SOURCE_CONNECTION_SUCCEED As String = "Connection to Team Configurations list succeeded under '[SITE_URL]'"

''' <summary>
''' [SITE_URL] plus a quoted button word that is plain text. Label 2290.
''' </summary>
Public LANG_DATA_SOURCE_CONNECTION_FAILED As String = "Connection to Team Configurations list under '[SITE_URL]' failed! If you click 'Save', it would create a new one."

''' <summary>
''' Loaded under label 2300.
''' </summary>
Public LANG_ADMIN_ENTER_SETTING_LIST_URL As String = "Please specify a SharePoint site where the Team Settings list is located."

''' <summary>
''' The quoted word is plain text, not a reference to LANG_SAVE. It ends in the ellipsis character.
''' Label 2310.
''' </summary>
Public LANG_CLICK_SAVE_TO_CONTINUE As String = "Now click 'Save' to continue…"

''' <summary>
''' Same embedded list name as LANG_lblImportantInfoAdminDesc and LANG_lblImportantInfoDesc.
''' </summary>
Public LANG_ADMIN_NOTE_SETTINGS_LIST_CREATED As String = "(Note: If the list 'TeamPublisherSettings' does not exist in the specified site, a new one will be created automatically)"

''' <summary>
''' Label 2330.
''' </summary>
Public LANG_ENTER_VALID_URL As String = "Please enter a valid SharePoint website!"

''' <summary>
''' Three periods inside the text. Label 2340.
''' </summary>
Public LANG_PLEASE_WAIT_RETRIEVING As String = "Please wait... retrieving lists"

''' <summary>
''' Label 2350.
''' </summary>
Public LANG_PLEASE_WAIT_PROCESSING As String = "Please wait... processing request"

''' <summary>
''' Label 2360.
''' </summary>
Public LANG_CHOOSE_A_LIST As String = "Choose a SharePoint List"

''' <summary>
''' Label 2370.
''' </summary>
Public LANG_ENTER_OR_CHOOSE_LIST_URL As String = "Enter or Choose SharePoint site or List URL"

''' <summary>
''' Label 2380.
''' </summary>
Public LANG_RETRIEVE As String = "Retrieve"

''' <summary>
''' Label 2390.
''' </summary>
Public LANG_SHOW_SUBSITES As String = "Show sub-sites"

''' <summary>
''' Label 2400.
''' </summary>
Public LANG_SELECT_PARTICULAR_LIST As String = "Select a particular list"

''' <summary>
''' Label 2410.
''' </summary>
Public LANG_WARNING_ENTER_LIST_URL As String = "Enter SharePoint site URL"

''' <summary>
''' Label 2420.
''' </summary>
Public LANG_MAP_FIELDS_OUTLOOK_SHAREPOINT As String = "Map fields between Outlook to SharePoint"

''' <summary>
''' Label 2430.
''' </summary>
Public LANG_CONTINUE As String = "Continue"

''' <summary>
''' Label 2440.
''' </summary>
Public LANG_CANCEL As String = "Cancel"

''' <summary>
''' Three periods at the end. Label 2450.
''' </summary>
Public LANG_NEW_SITE As String = "New Site..."

''' <summary>
''' Three periods at the end. Label 2460.
''' </summary>
Public LANG_NEW_LIST As String = "New List..."

''' <summary>
''' Label 2470.
''' </summary>
Public LANG_PLEASE_SELECT_A_LIST_TO_CONTINUE As String = "Please select a SharePoint list to continue!"

''' <summary>
''' Four periods at the end, copied through unchanged. Label 2480.
''' </summary>
Public LANG_PLEASE_WAIT As String = "Please wait...."

''' <summary>
''' Label 2490.
''' </summary>
Public LANG_ENTER_NEW_SITE_INFO As String = "Enter New Site Info"

''' <summary>
''' First of the new-site form labels, loaded under 2500 through 2550.
''' </summary>
Public LANG_DESCRIPTION As String = "Description"

''' <summary>
''' Label 2510.
''' </summary>
Public LANG_CREATE As String = "Create"

''' <summary>
''' Label 2520.
''' </summary>
Public LANG_TITLE As String = "Title"

''' <summary>
''' Label 2530.
''' </summary>
Public LANG_URL_NAME As String = "URL Name"

''' <summary>
''' Label 2540.
''' </summary>
Public LANG_LANGUAGE As String = "Language"

''' <summary>
''' Label 2550.
''' </summary>
Public LANG_USE_SAME_PERMISSIONS_AS_PARENT_SITE As String = "Use same permissions as parent site"

''' <summary>
''' Ends in the ellipsis character. Label 2560.
''' </summary>
Public LANG_FIELDS As String = "Fields…"

''' <summary>
''' Label 2570. LANG_LIST_NAME shares this default but is loaded from a different key.
''' </summary>
Public LANG_LIST As String = "List"

''' <summary>
''' Label 2580.
''' </summary>
Public LANG_MANDATORY_FIELDS As String = "Mandatory Fields"

''' <summary>
''' Starts lower-case and ends with a colon. The phrase controls both. Label 2590.
''' </summary>
Public LANG_TO_BE_CREATED_UNDER As String = "to be created under:"

''' <summary>
''' Label 2600.
''' </summary>
Public LANG_TEMPLATE As String = "Template"

''' <summary>
''' Label 2610.
''' </summary>
Public LANG_ENTER_LIST_INFO As String = "Enter Information for new list"

''' <summary>
''' The default text is the same as LANG_LIST's, but the two are loaded from separate keys. A
''' language may therefore give them different words.
''' </summary>
Public LANG_LIST_NAME As String = "List"

''' <summary>
''' First of the login texts, loaded under 2630 through 2670.
''' </summary>
Public LANG_DOMAIN As String = "Domain"

''' <summary>
''' Label 2640.
''' </summary>
Public LANG_USER_NAME As String = "User Name"

''' <summary>
''' Label 2650.
''' </summary>
Public LANG_PASSWORD As String = "Password"

''' <summary>
''' Label 2660.
''' </summary>
Public LANG_LOGIN_REMEMBER As String = "Remember"

''' <summary>
''' Label 2670.
''' </summary>
Public LANG_OPTIONAL As String = "Optional"

''' <summary>
''' Label 2680.
''' </summary>
Public LANG_OK As String = "OK"

''' <summary>
''' Heading paired with LANG_lblImportantInfoDesc. Label 2690.
''' </summary>
Public LANG_lblImportantInfo As String = "Important Information"

''' <summary>
''' The list name is part of the sentence rather than a marker, so every translation must spell it
''' unchanged.
''' </summary>
Public LANG_lblImportantInfoDesc As String = "SharePoint Publisher stores the settings of the mapping fields and configured SharePoint lists to a dedicated SharePoint list (named as 'TeamPublisherSettings'). Individual member needs to specify the path to this dedicated SharePoint list, to be able to publish from Outlook to SharePoint."

''' <summary>
''' Uses [SITE_URL]. Label 2710.
''' </summary>
Public LANG_NO_DATA_SOURCE_FOUND As String = "There is no Team Configurations list present under '[SITE_URL]'"

''' <summary>
''' Label 2720.
''' </summary>
Public LANG_DATA_SOURCE_SPECIFY As String = "Please specify a SharePoint site where the Team Configurations list is located!"

''' <summary>
''' [X] sits at the end with no quotes. Label 2730.
''' </summary>
Public LANG_SELECT_OUTLOOK_FOLDER_OTHER_THAN As String = "Please select an Outlook folder other than [X]"

''' <summary>
''' [X] sits before "type". Label 2740.
''' </summary>
Public LANG_SELECT_OUTLOOK_FOLDER_OF_TYPE As String = "Please select an Outlook folder of [X] type"

''' <summary>
''' Loaded under label 2750.
''' </summary>
Public LANG_KNOWLEDGE_BASE As String = "PeldeNor Knowledge-Base Site"

''' <summary>
''' Label 2760.
''' </summary>
Public LANG_CHECK_SUPPORT_SUBSCRIPTION As String = "Check validity of your Support Contract"

''' <summary>
''' Nearly the same sentence as LANG_optAMTSite, but loaded from its own key under 2770.
''' </summary>
Public LANG_AUTO_CHECK_NEW_VERSION_FROM_WWW As String = "Auto-check new version from www.peldenor.com and offer to install if a new version is available"


''' <summary>
''' Replaces each text in this module with the LangPhrase stored in objPhrases under a key spelled
''' exactly like the field name. The assignments run one at a time with no rollback. If lookup
''' number n raises an error, the first n-1 texts are already in the new language and the rest keep
''' what they held before, which is the English default on a first call. Renaming a field without
''' changing its key string keeps loading the old entry. Omitting LangIndex passes 1 to
''' subReadPhrases.
''' </summary>
Public Sub LoadLanguages(Optional ByVal LangIndex As Integer = 1)
10:     On Error GoTo L1

20:     subReadPhrases(LangIndex)

30:     LANG_CONFIRM = objPhrases("LANG_CONFIRM").LangPhrase

40:     LANG_CHOOSE_FIELDS_FOR_AUTO_CREATION_IN_SP = objPhrases("LANG_CHOOSE_FIELDS_FOR_AUTO_CREATION_IN_SP").LangPhrase

50:     LANG_CHOOSE_OUTLOOK_FIELDS = objPhrases("LANG_CHOOSE_OUTLOOK_FIELDS").LangPhrase

60:     LANG_ADD = objPhrases("LANG_ADD").LangPhrase

70:     LANG_SELECT_A_MAILBOX = objPhrases("LANG_SELECT_A_MAILBOX").LangPhrase

80:     LANG_NONE = objPhrases("LANG_NONE").LangPhrase

90:     LANG_INVALID_USERNAME_PASSWORD = objPhrases("LANG_INVALID_USERNAME_PASSWORD").LangPhrase

100:    LANG_CONNECT_TO = objPhrases("LANG_CONNECT_TO").LangPhrase

        ' These CONST_ lines carry no numeric label, so Erl() still holds the last label reached.
        ' A failure on any of them is reported as 100, the LANG_CONNECT_TO line. Give a new line
        ' its own label if the error report has to point at it.
        CONST_INVALID_FOLDER = objPhrases("CONST_INVALID_FOLDER").LangPhrase

        ' No label, so Erl() still reports 100 from LANG_CONNECT_TO.
        CONST_CLICK_PLUS_TO_ADD_FOLDER = objPhrases("CONST_CLICK_PLUS_TO_ADD_FOLDER").LangPhrase

        ' Unlabelled, so it is reported as 100.
        CONST_CLICK_PLUS_TO_ADD_MAILBOX = objPhrases("CONST_CLICK_PLUS_TO_ADD_MAILBOX").LangPhrase

        ' Unlabelled, so it is reported as 100.
        CONST_DIALOG_SELECT_MAILBOX = objPhrases("CONST_DIALOG_SELECT_MAILBOX").LangPhrase

        ' Unlabelled, so it is reported as 100.
        CONST_CHECK_PERMISSION = objPhrases("CONST_CHECK_PERMISSION").LangPhrase

        ' The key is the field name as written, whatever the default text says. Reported as 100.
        CONST_OUTLOOK2003_NEEDED = objPhrases("CONST_OUTLOOK2003_NEEDED").LangPhrase

        ' Unlabelled, so it is reported as 100.
        CONST_ERROR_RUNNING_EXE = objPhrases("CONST_ERROR_RUNNING_EXE").LangPhrase

        ' Unlabelled. If this lookup raises, CONST_HIDE_REPORT on the next line keeps its prior
        ' text.
        CONST_VIEW_REPORT = objPhrases("CONST_VIEW_REPORT").LangPhrase

        ' Unlabelled, so it is reported as 100.
        CONST_HIDE_REPORT = objPhrases("CONST_HIDE_REPORT").LangPhrase

        ' The loaded phrase replaces the whole joined sentence. The piece-by-piece layout of the
        ' default plays no part here. Reported as 100.
        CONST_EXCEPTION_DESCRIPTION = objPhrases("CONST_EXCEPTION_DESCRIPTION").LangPhrase

110:    LANG_LOGIN_AUTHENTICATION_MODE = objPhrases("LANG_LOGIN_AUTHENTICATION_MODE").LangPhrase

120:    LANG_chkHideProgressDialog = objPhrases("LANG_chkHideProgressDialog").LangPhrase

130:    LANG_chkOpenItemAfterSuccessfulPublish = objPhrases("LANG_chkOpenItemAfterSuccessfulPublish").LangPhrase

140:    LANG_chkAllowMultipleItems = objPhrases("LANG_chkAllowMultipleItems").LangPhrase

150:    LANG_lblMultipleItemsWarning = objPhrases("LANG_lblMultipleItemsWarning").LangPhrase

160:    LANG_chkPromptFolderPublish = objPhrases("LANG_chkPromptFolderPublish").LangPhrase

170:    LANG_gbUIPlacementDesc = objPhrases("LANG_gbUIPlacementDesc").LangPhrase

180:    LANG_lblExplorerWindow = objPhrases("LANG_lblExplorerWindow").LangPhrase

190:    LANG_FIRST_PLACEMENT = objPhrases("LANG_FIRST_PLACEMENT").LangPhrase

200:    LANG_LAST_PLACEMENT = objPhrases("LANG_LAST_PLACEMENT").LangPhrase

210:    LANG_chkDedicatedRibbonTabExplorer = objPhrases("LANG_chkDedicatedRibbonTabExplorer").LangPhrase

220:    LANG_lblnspectorWindow = objPhrases("LANG_lblnspectorWindow").LangPhrase

230:    LANG_chkDedicatedRibbonTabInspector = objPhrases("LANG_chkDedicatedRibbonTabInspector").LangPhrase

240:    LANG_lblRibbonRestartRequired = objPhrases("LANG_lblRibbonRestartRequired").LangPhrase

250:    LANG_lblProcessedEmailsDesc = objPhrases("LANG_lblProcessedEmailsDesc").LangPhrase

260:    LANG_optMoveToNone = objPhrases("LANG_optMoveToNone").LangPhrase

270:    LANG_optCopyToSubfolder = objPhrases("LANG_optCopyToSubfolder").LangPhrase

280:    LANG_optMoveToSubfolder = objPhrases("LANG_optMoveToSubfolder").LangPhrase

290:    LANG_optCopyToThisFolder = objPhrases("LANG_optCopyToThisFolder").LangPhrase

300:    LANG_optMoveToThisFolder = objPhrases("LANG_optMoveToThisFolder").LangPhrase

310:    LANG_lblForMailItems = objPhrases("LANG_lblForMailItems").LangPhrase

320:    LANG_lblForAppointmentItems = objPhrases("LANG_lblForAppointmentItems").LangPhrase

330:    LANG_lblForTaskItems = objPhrases("LANG_lblForTaskItems").LangPhrase

340:    LANG_lblJournalItems = objPhrases("LANG_lblJournalItems").LangPhrase

350:    LANG_lblContactItems = objPhrases("LANG_lblContactItems").LangPhrase

360:    LANG_chkNotifyUsersOnNewMailPublished = objPhrases("LANG_chkNotifyUsersOnNewMailPublished").LangPhrase

370:    LANG_chkNotifyUsersOnNewAppointmentPublished = objPhrases("LANG_chkNotifyUsersOnNewAppointmentPublished").LangPhrase

380:    LANG_chkNotifyUsersOnNewTaskPublished = objPhrases("LANG_chkNotifyUsersOnNewTaskPublished").LangPhrase

390:    LANG_chkNotifyUsersOnNewJournalPublished = objPhrases("LANG_chkNotifyUsersOnNewJournalPublished").LangPhrase

400:    LANG_chkNotifyUsersOnNewContactPublished = objPhrases("LANG_chkNotifyUsersOnNewContactPublished").LangPhrase

410:    LANG_chkDisplayEmailBeforeSending = objPhrases("LANG_chkDisplayEmailBeforeSending").LangPhrase

420:    LANG_CHOOSE = objPhrases("LANG_CHOOSE").LangPhrase

430:    LANG_SAVE = objPhrases("LANG_SAVE").LangPhrase

440:    LANG_GENERAL = objPhrases("LANG_GENERAL").LangPhrase

450:    LANG_USER_INTERFACE = objPhrases("LANG_USER_INTERFACE").LangPhrase

460:    LANG_POST_PROCESSING = objPhrases("LANG_POST_PROCESSING").LangPhrase

470:    LANG_NOTIFICATIONS = objPhrases("LANG_NOTIFICATIONS").LangPhrase

480:    LANG_PERSONAL_SETTINGS = objPhrases("LANG_PERSONAL_SETTINGS").LangPhrase

490:    LANG_lblNewAutomatic = objPhrases("LANG_lblNewAutomatic").LangPhrase

500:    LANG_lblNew2 = objPhrases("LANG_lblNew2").LangPhrase

510:    LANG_optNew = objPhrases("LANG_optNew").LangPhrase

520:    LANG_optNothing = objPhrases("LANG_optNothing").LangPhrase

530:    LANG_PROCEED = objPhrases("LANG_PROCEED").LangPhrase

540:    LANG_WHAT_DO_YOU_WANT_TO_DO = objPhrases("LANG_WHAT_DO_YOU_WANT_TO_DO").LangPhrase

550:    LANG_lblSelectAnOption = objPhrases("LANG_lblSelectAnOption").LangPhrase

560:    LANG_cmdPickFolder = objPhrases("LANG_cmdPickFolder").LangPhrase

570:    LANG_lblSelectedMailbox = objPhrases("LANG_lblSelectedMailbox").LangPhrase

580:    LANG_cmdAddFolder = objPhrases("LANG_cmdAddFolder").LangPhrase

590:    LANG_lblMonitoredFoldersList = objPhrases("LANG_lblMonitoredFoldersList").LangPhrase

600:    LANG_cmdActivateAll = objPhrases("LANG_cmdActivateAll").LangPhrase

610:    LANG_cmdDeactivateAll = objPhrases("LANG_cmdDeactivateAll").LangPhrase

620:    LANG_chkPublishUnprocessedItemsAtStartup = objPhrases("LANG_chkPublishUnprocessedItemsAtStartup").LangPhrase

630:    LANG_REMOVE = objPhrases("LANG_REMOVE").LangPhrase

640:    LANG_REMOVE_ALL = objPhrases("LANG_REMOVE_ALL").LangPhrase

650:    LANG_EXIT = objPhrases("LANG_EXIT").LangPhrase

660:    LANG_AUTO_LIVE_PUBLISHING = objPhrases("LANG_AUTO_LIVE_PUBLISHING").LangPhrase

670:    LANG_AUTO_UPGRADE = objPhrases("LANG_AUTO_UPGRADE").LangPhrase

680:    LANG_AUTOMATIONS = objPhrases("LANG_AUTOMATIONS").LangPhrase

690:    LANG_ATTACHMENTS = objPhrases("LANG_ATTACHMENTS").LangPhrase

700:    LANG_chkUpdateExistingSharePointItem = objPhrases("LANG_chkUpdateExistingSharePointItem").LangPhrase

710:    LANG_chkEmbedCaseURL = objPhrases("LANG_chkEmbedCaseURL").LangPhrase

720:    LANG_chkEmbedPublishedIDToOutlookItemSubject = objPhrases("LANG_chkEmbedPublishedIDToOutlookItemSubject").LangPhrase

730:    LANG_chkMarkCompleteToPublishedOutlookItem = objPhrases("LANG_chkMarkCompleteToPublishedOutlookItem").LangPhrase

740:    LANG_chkNotAllowRePublish = objPhrases("LANG_chkNotAllowRePublish").LangPhrase

750:    LANG_chkDeleteSharePointCase = objPhrases("LANG_chkDeleteSharePointCase").LangPhrase

760:    LANG_chkDeleteOutlookItem = objPhrases("LANG_chkDeleteOutlookItem").LangPhrase

770:    LANG_chkUploadAttachments = objPhrases("LANG_chkUploadAttachments").LangPhrase

780:    LANG_chkRemoveAttachmentsFromOutlookItem = objPhrases("LANG_chkRemoveAttachmentsFromOutlookItem").LangPhrase

790:    LANG_ckhUploadEmails = objPhrases("LANG_ckhUploadEmails").LangPhrase

800:    LANG_chkRetainEmbeddedImages = objPhrases("LANG_chkRetainEmbeddedImages").LangPhrase

810:    LANG_lblUpgradeOption = objPhrases("LANG_lblUpgradeOption").LangPhrase

820:    LANG_optAMTSite = objPhrases("LANG_optAMTSite").LangPhrase

830:    LANG_optNetworkShare = objPhrases("LANG_optNetworkShare").LangPhrase

840:    LANG_lblUNCPath = objPhrases("LANG_lblUNCPath").LangPhrase

850:    LANG_lblUNCPAthInfo = objPhrases("LANG_lblUNCPAthInfo").LangPhrase

860:    LANG_chkDisplayMessageToMemberOnNewVersionAvailiability = objPhrases("LANG_chkDisplayMessageToMemberOnNewVersionAvailiability").LangPhrase

870:    LANG_TEAM_SETTINGS = objPhrases("LANG_TEAM_SETTINGS").LangPhrase

880:    LANG_ADMINISTRATIVE_PANEL = objPhrases("LANG_ADMINISTRATIVE_PANEL").LangPhrase

890:    LANG_lblExistingLists = objPhrases("LANG_lblExistingLists").LangPhrase

900:    LANG_lblExistingListsFolder = objPhrases("LANG_lblExistingListsFolder").LangPhrase

910:    LANG_cmdNewLink = objPhrases("LANG_cmdNewLink").LangPhrase

920:    LANG_cmdEditLink = objPhrases("LANG_cmdEditLink").LangPhrase

930:    LANG_cmdDeleteLink = objPhrases("LANG_cmdDeleteLink").LangPhrase

940:    LANG_SHAREPOINT_SITE = objPhrases("LANG_SHAREPOINT_SITE").LangPhrase

950:    LANG_FORM = objPhrases("LANG_FORM").LangPhrase

960:    LANG_CONFIGURE_COMMON_SHAREPOINT_LISTS = objPhrases("LANG_CONFIGURE_COMMON_SHAREPOINT_LISTS").LangPhrase

970:    LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_THIS_FOLDER = objPhrases("LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_THIS_FOLDER").LangPhrase

980:    LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_X_FOLDER = objPhrases("LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_X_FOLDER").LangPhrase

990:    LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING = objPhrases("LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING").LangPhrase

1000:   LANG_CONFIRMATION_DELETE_MAPPING = objPhrases("LANG_CONFIRMATION_DELETE_MAPPING").LangPhrase

1010:   LANG_CHOOSE_AN_EXISTING_MAPPING = objPhrases("LANG_CHOOSE_AN_EXISTING_MAPPING").LangPhrase

1020:   LANG_EXISTING_MAPPING = objPhrases("LANG_EXISTING_MAPPING").LangPhrase

1030:   LANG_FROM_OUTLOOK_FOLDER = objPhrases("LANG_FROM_OUTLOOK_FOLDER").LangPhrase

1040:   LANG_COPY_AND_CONFIRM = objPhrases("LANG_COPY_AND_CONFIRM").LangPhrase

1050:   LANG_OUTLOOK_ITEM_TYPE = objPhrases("LANG_OUTLOOK_ITEM_TYPE").LangPhrase

1060:   LANG_WARNING_CHOOSE_A_MAPPING_TO_COPY = objPhrases("LANG_WARNING_CHOOSE_A_MAPPING_TO_COPY").LangPhrase

1070:   LANG_COMMON_FIELDS_MAPPING = objPhrases("LANG_COMMON_FIELDS_MAPPING").LangPhrase

1080:   LANG_WHICH_FORM_TO_USE = objPhrases("LANG_WHICH_FORM_TO_USE").LangPhrase

1090:   LANG_DEFAULT_FORM = objPhrases("LANG_DEFAULT_FORM").LangPhrase

1100:   LANG_CUSTOM_FORM = objPhrases("LANG_CUSTOM_FORM").LangPhrase

1110:   LANG_SPECIFY_MESSAGE_CLASS = objPhrases("LANG_SPECIFY_MESSAGE_CLASS").LangPhrase

1120:   LANG_AVAILABLE_CLASS = objPhrases("LANG_AVAILABLE_CLASS").LangPhrase

1130:   LANG_CUSTOM_FORM_NAME = objPhrases("LANG_CUSTOM_FORM_NAME").LangPhrase

1140:   LANG_LOAD = objPhrases("LANG_LOAD").LangPhrase

1150:   LANG_lblSelectListPublish = objPhrases("LANG_lblSelectListPublish").LangPhrase

1160:   LANG_lblMapFieldsBetween = objPhrases("LANG_lblMapFieldsBetween").LangPhrase

1170:   LANG_SPECIFY_URL = objPhrases("LANG_SPECIFY_URL").LangPhrase

1180:   LANG_CLEAR = objPhrases("LANG_CLEAR").LangPhrase

1190:   LANG_cmdAutoCreateSPFields = objPhrases("LANG_cmdAutoCreateSPFields").LangPhrase

1200:   LANG_lblSelectMailorPost = objPhrases("LANG_lblSelectMailorPost").LangPhrase

1210:   LANG_PREDEFINED_FIELDS = objPhrases("LANG_PREDEFINED_FIELDS").LangPhrase

1220:   LANG_USER_DEFINED_FIELDS = objPhrases("LANG_USER_DEFINED_FIELDS").LangPhrase

1230:   LANG_OUTLOOK_FIELD = objPhrases("LANG_OUTLOOK_FIELD").LangPhrase

1240:   LANG_DATA_TYPE = objPhrases("LANG_DATA_TYPE").LangPhrase

1250:   LANG_SHAREPOINT_FIELD = objPhrases("LANG_SHAREPOINT_FIELD").LangPhrase

1260:   LANG_FOR_OUTLOOK_FOLDER = objPhrases("LANG_FOR_OUTLOOK_FOLDER").LangPhrase

1270:   LANG_RETRIEVE_FROM_FIRST_ITEM = objPhrases("LANG_RETRIEVE_FROM_FIRST_ITEM").LangPhrase

1280:   LANG_FOR_ALL_UNMAPPED_FIELDS = objPhrases("LANG_FOR_ALL_UNMAPPED_FIELDS").LangPhrase

1290:   LANG_FOR_THE_FOLLOWING_FIELDS = objPhrases("LANG_FOR_THE_FOLLOWING_FIELDS").LangPhrase

1300:   LANG_FORM_CLASS = objPhrases("LANG_FORM_CLASS").LangPhrase

1310:   LANG_cmdAdminSettingsDataSource = objPhrases("LANG_cmdAdminSettingsDataSource").LangPhrase

1320:   LANG_cmdAdminConfigureListsForFolder = objPhrases("LANG_cmdAdminConfigureListsForFolder").LangPhrase

1330:   LANG_cmdAdminConfigureCommonLists = objPhrases("LANG_cmdAdminConfigureCommonLists").LangPhrase

1340:   LANG_cmdAdminConfigureSettings = objPhrases("LANG_cmdAdminConfigureSettings").LangPhrase

1350:   LANG_dnAdvanced = objPhrases("LANG_dnAdvanced").LangPhrase

1360:   LANG_cmdTeamSettingsDataSource = objPhrases("LANG_cmdTeamSettingsDataSource").LangPhrase

1370:   LANG_cmdPersonalSettings = objPhrases("LANG_cmdPersonalSettings").LangPhrase

1380:   LANG_cmdAutomation = objPhrases("LANG_cmdAutomation").LangPhrase

1390:   LANG_cmdSyncSettings = objPhrases("LANG_cmdSyncSettings").LangPhrase

1400:   LANG_CURRENT_VIEW = objPhrases("LANG_CURRENT_VIEW").LangPhrase

1410:   LANG_UPDATE = objPhrases("LANG_UPDATE").LangPhrase

1420:   LANG_DELETE = objPhrases("LANG_DELETE").LangPhrase

1430:   LANG_OPEN = objPhrases("LANG_OPEN").LangPhrase

1440:   LANG_PUBLISH_TO = objPhrases("LANG_PUBLISH_TO").LangPhrase

1450:   LANG_PUBLISH_FOLDER_TO = objPhrases("LANG_PUBLISH_FOLDER_TO").LangPhrase

1460:   LANG_PUBLISH_CALENDAR_TO = objPhrases("LANG_PUBLISH_CALENDAR_TO").LangPhrase

1470:   LANG_HELP = objPhrases("LANG_HELP").LangPhrase

1480:   LANG_HELP_TOPICS = objPhrases("LANG_HELP_TOPICS").LangPhrase

1490:   LANG_LICENSE_INFORMATION = objPhrases("LANG_LICENSE_INFORMATION").LangPhrase

1500:   LANG_VIDEO_TOUR = objPhrases("LANG_VIDEO_TOUR").LangPhrase

1510:   LANG_HOME_PAGE = objPhrases("LANG_HOME_PAGE").LangPhrase

1520:   LANG_CHECK_UPDATES = objPhrases("LANG_CHECK_UPDATES").LangPhrase

1530:   LANG_ABOUT = objPhrases("LANG_ABOUT").LangPhrase

1540:   LANG_CHECKING_UNPROCESSED_ITEM = objPhrases("LANG_CHECKING_UNPROCESSED_ITEM").LangPhrase

1550:   LANG_PUBLISHING_ITEM = objPhrases("LANG_PUBLISHING_ITEM").LangPhrase

1560:   LANG_DELETED_FROM_SHAREPOINT = objPhrases("LANG_DELETED_FROM_SHAREPOINT").LangPhrase

1570:   LANG_ITEM_ALREADY_PUBLISHED_EARLIER = objPhrases("LANG_ITEM_ALREADY_PUBLISHED_EARLIER").LangPhrase

1580:   LANG_NEW_MAIL_PUBLISHED = objPhrases("LANG_NEW_MAIL_PUBLISHED").LangPhrase

1590:   LANG_NEW_APPOINTMENT_PUBLISHED = objPhrases("LANG_NEW_APPOINTMENT_PUBLISHED").LangPhrase

1600:   LANG_NEW_TASK_PUBLISHED = objPhrases("LANG_NEW_TASK_PUBLISHED").LangPhrase

1610:   LANG_NEW_JOURNAL_PUBLISHED = objPhrases("LANG_NEW_JOURNAL_PUBLISHED").LangPhrase

1620:   LANG_NEW_CONTACT_PUBLISHED = objPhrases("LANG_NEW_CONTACT_PUBLISHED").LangPhrase

1630:   LANG_MAIL_TEMPLATE = objPhrases("LANG_MAIL_TEMPLATE").LangPhrase

1640:   LANG_PUBLISHED_TIME = objPhrases("LANG_PUBLISHED_TIME").LangPhrase

1650:   LANG_NEW_ITEM_PUBLISHED = objPhrases("LANG_NEW_ITEM_PUBLISHED").LangPhrase

1660:   LANG_EXISTING_ITEM_UPDATED = objPhrases("LANG_EXISTING_ITEM_UPDATED").LangPhrase

1670:   LANG_ITEM_REMOVED_FROM_SHAREPOINT = objPhrases("LANG_ITEM_REMOVED_FROM_SHAREPOINT").LangPhrase

1680:   LANG_SHAREPOINT_LIST_NOT_CONFIGURED_FOR_PUBLISHING = objPhrases("LANG_SHAREPOINT_LIST_NOT_CONFIGURED_FOR_PUBLISHING").LangPhrase

1690:   LANG_TEAM_SETTINGS_SYNC = objPhrases("LANG_TEAM_SETTINGS_SYNC").LangPhrase

1700:   LANG_TRAIL_EXTENDED = objPhrases("LANG_TRAIL_EXTENDED").LangPhrase

1710:   LANG_LICENSE_APPLIED_SUCCESSFULLY = objPhrases("LANG_LICENSE_APPLIED_SUCCESSFULLY").LangPhrase

1720:   LANG_CONFIRMATION_FOLDER_PUBLISHING = objPhrases("LANG_CONFIRMATION_FOLDER_PUBLISHING").LangPhrase

1730:   LANG_WARNING_SETUP_SETTINGS_LIST_FIRST = objPhrases("LANG_WARNING_SETUP_SETTINGS_LIST_FIRST").LangPhrase

1740:   LANG_CONFIRMATION_REMOVE_ITEMS_FROM_SHAREPOINT = objPhrases("LANG_CONFIRMATION_REMOVE_ITEMS_FROM_SHAREPOINT").LangPhrase

1750:   LANG_CONFIRMATION_REMOVE_ITEM_FROM_SHAREPOINT = objPhrases("LANG_CONFIRMATION_REMOVE_ITEM_FROM_SHAREPOINT").LangPhrase

1760:   LANG_CONFIRMATION_UNTAG_RESET_ITEMS = objPhrases("LANG_CONFIRMATION_UNTAG_RESET_ITEMS").LangPhrase

1770:   LANG_CONFIRMATION_UNTAG_RESET_ITEM = objPhrases("LANG_CONFIRMATION_UNTAG_RESET_ITEM").LangPhrase

1780:   LANG_PUBLISH_ITEMS_TO_SHAREPOINT_TOOLTIP = objPhrases("LANG_PUBLISH_ITEMS_TO_SHAREPOINT_TOOLTIP").LangPhrase

1790:   LANG_UPDATE_ITEM_TOOLTIP = objPhrases("LANG_UPDATE_ITEM_TOOLTIP").LangPhrase

1800:   LANG_RESET_UNTAG_TOOLTIP = objPhrases("LANG_RESET_UNTAG_TOOLTIP").LangPhrase

1810:   LANG_WITHDRAW = objPhrases("LANG_WITHDRAW").LangPhrase

1820:   LANG_WITHDRAW_TOOLTIP = objPhrases("LANG_WITHDRAW_TOOLTIP").LangPhrase

1830:   LANG_OPEN_TOOLTIP = objPhrases("LANG_OPEN_TOOLTIP").LangPhrase

1840:   LANG_DESTINATION_SHAREPOINT_LISTS_SPECIFIC_FOLDER = objPhrases("LANG_DESTINATION_SHAREPOINT_LISTS_SPECIFIC_FOLDER").LangPhrase

1850:   LANG_DESTINATION_SHAREPOINT_LISTS_FOR_TYPES = objPhrases("LANG_DESTINATION_SHAREPOINT_LISTS_FOR_TYPES").LangPhrase

1860:   LANG_PUBLISH_FOLDER_TO_SHAREPOINT_TOOLTIP = objPhrases("LANG_PUBLISH_FOLDER_TO_SHAREPOINT_TOOLTIP").LangPhrase

1870:   LANG_FOLDER = objPhrases("LANG_FOLDER").LangPhrase

1880:   LANG_SHAREPOINT_LIST = objPhrases("LANG_SHAREPOINT_LIST").LangPhrase

1890:   LANG_ACTIVE = objPhrases("LANG_ACTIVE").LangPhrase

1900:   LANG_CONFIRMATION_REMOVE_ALL_MONITORED_FOLDERS = objPhrases("LANG_CONFIRMATION_REMOVE_ALL_MONITORED_FOLDERS").LangPhrase

1910:   LANG_FOLDER_ALREADY_MONITORED = objPhrases("LANG_FOLDER_ALREADY_MONITORED").LangPhrase

1920:   LANG_CONFIRMATION_REMOVE_SELECTED_FOLDERS_FROM_LIST = objPhrases("LANG_CONFIRMATION_REMOVE_SELECTED_FOLDERS_FROM_LIST").LangPhrase

1930:   LANG_SHAREPOINT_LIST_DOES_NOT_EXIST = objPhrases("LANG_SHAREPOINT_LIST_DOES_NOT_EXIST").LangPhrase

1940:   LANG_WARNING_REQUIRE_AT_LEAST_ONE_FIELD_MAPPING = objPhrases("LANG_WARNING_REQUIRE_AT_LEAST_ONE_FIELD_MAPPING").LangPhrase

1950:   LANG_WARNING_DUPLICATE_MAPPING = objPhrases("LANG_WARNING_DUPLICATE_MAPPING").LangPhrase

1960:   LANG_CONFIGURE_MAPPING_OUTLOOK_AND_SHAREPOINT = objPhrases("LANG_CONFIGURE_MAPPING_OUTLOOK_AND_SHAREPOINT").LangPhrase

1970:   LANG_CONFIRMATION_RESET_MAPPING = objPhrases("LANG_CONFIRMATION_RESET_MAPPING").LangPhrase

1980:   LANG_LICENSE_DESC = objPhrases("LANG_LICENSE_DESC").LangPhrase

1990:   LANG_DAYS_LEFT = objPhrases("LANG_DAYS_LEFT").LangPhrase

2000:   LANG_REGISTER = objPhrases("LANG_REGISTER").LangPhrase

2010:   LANG_REGISTERED_EMAIL = objPhrases("LANG_REGISTERED_EMAIL").LangPhrase

2020:   LANG_REGISTREATION_KEY = objPhrases("LANG_REGISTREATION_KEY").LangPhrase

2030:   LANG_ACTIVATE = objPhrases("LANG_ACTIVATE").LangPhrase

2040:   LANG_PURCHASE_LICENSE = objPhrases("LANG_PURCHASE_LICENSE").LangPhrase

2050:   LANG_LICENSE_NOTE = objPhrases("LANG_LICENSE_NOTE").LangPhrase

2060:   LANG_LICENSE_ENTER_AGAIN = objPhrases("LANG_LICENSE_ENTER_AGAIN").LangPhrase

2070:   LANG_LICENSE_INVALID = objPhrases("LANG_LICENSE_INVALID").LangPhrase

2080:   LANG_LICENSE_FAILED_POSSIBLE_REASON = objPhrases("LANG_LICENSE_FAILED_POSSIBLE_REASON").LangPhrase

2090:   LANG_CHOOSE_A_LANGUAGE = objPhrases("LANG_CHOOSE_A_LANGUAGE").LangPhrase

2100:   LANG_SPECIFY_UNIQUE_NAME = objPhrases("LANG_SPECIFY_UNIQUE_NAME").LangPhrase

2110:   LANG_FIELD_NAME = objPhrases("LANG_FIELD_NAME").LangPhrase

2120:   LANG_CONFIRMATION_NEW_FIELDS_AUTO_CREATED_IN_SHAREPOINT = objPhrases("LANG_CONFIRMATION_NEW_FIELDS_AUTO_CREATED_IN_SHAREPOINT").LangPhrase

2130:   LANG_ALL_FIELDS_ALREADY_MAPPED = objPhrases("LANG_ALL_FIELDS_ALREADY_MAPPED").LangPhrase

2140:   LANG_COMMON_LIST = objPhrases("LANG_COMMON_LIST").LangPhrase

2150:   LANG_PUBLISHER_SPECIFIC_OUTLOOK_VIEWS = objPhrases("LANG_PUBLISHER_SPECIFIC_OUTLOOK_VIEWS").LangPhrase

2160:   LANG_FOLDER_SPECIFIC_OUTLOOK_VIEWS = objPhrases("LANG_FOLDER_SPECIFIC_OUTLOOK_VIEWS").LangPhrase

        ' These five lines have no label either, so an error on any of them is reported with Erl()
        ' 2160, the LANG_FOLDER_SPECIFIC_OUTLOOK_VIEWS line.
        CONST_EXCEPTION_DESCRIPTION_2 = objPhrases("CONST_EXCEPTION_DESCRIPTION_2").LangPhrase

        ' Unlabelled, so Erl() reports 2160.
        CONST_EXCEPTION_LEARN = objPhrases("CONST_EXCEPTION_LEARN").LangPhrase

        ' Unlabelled, so Erl() reports 2160.
        CONST_SEND_DIRECTLY = objPhrases("CONST_SEND_DIRECTLY").LangPhrase

        ' Unlabelled, so Erl() reports 2160.
        CONST_OPEN_EMAIL = objPhrases("CONST_OPEN_EMAIL").LangPhrase

        ' Unlabelled. A failure here still reports 2160 and leaves LNGUNREG and everything after
        ' it unchanged.
        CONST_TEMPORARY_LICENSE_ALREADY_USED = objPhrases("CONST_TEMPORARY_LICENSE_ALREADY_USED").LangPhrase

2170:   LNGUNREG = objPhrases("LNGUNREG").LangPhrase

2180:   LNGTRIALENDED = objPhrases("LNGTRIALENDED").LangPhrase

        ' Unlabelled like the blocks above, so an error on this line or the next is reported as
        ' 2180, the LNGTRIALENDED line.
        CONST_ATTENDTION_NEEDED = objPhrases("CONST_ATTENDTION_NEEDED").LangPhrase

        ' Loaded separately from LANG_EXIT under 650. A failure here reports 2180 and stops before
        ' LANG_ADMIN_SETTINGS_DATA_SOURCE.
        CONST_EXIT = objPhrases("CONST_EXIT").LangPhrase

2190:   LANG_ADMIN_SETTINGS_DATA_SOURCE = objPhrases("LANG_ADMIN_SETTINGS_DATA_SOURCE").LangPhrase

2200:   LANG_lblSPSettingsListLocation = objPhrases("LANG_lblSPSettingsListLocation").LangPhrase

2210:   LANG_cmdImportURLFromFile = objPhrases("LANG_cmdImportURLFromFile").LangPhrase

2220:   LANG_cmdTest = objPhrases("LANG_cmdTest").LangPhrase

2230:   LANG_lblImportantInfoAdminDesc = objPhrases("LANG_lblImportantInfoAdminDesc").LangPhrase

2240:   LANG_cmdExportURLToFile = objPhrases("LANG_cmdExportURLToFile").LangPhrase

2250:   LANG_RESET = objPhrases("LANG_RESET").LangPhrase

2260:   LANG_BROWSE = objPhrases("LANG_BROWSE").LangPhrase

2270:   LANG_CONFIRMATION_RESET_DATA_SOURCE = objPhrases("LANG_CONFIRMATION_RESET_DATA_SOURCE").LangPhrase

2280:   LANG_DATA_SOURCE_CONNECTION_SUCCEED = objPhrases("LANG_DATA_SOURCE_CONNECTION_SUCCEED").LangPhrase

2290:   LANG_DATA_SOURCE_CONNECTION_FAILED = objPhrases("LANG_DATA_SOURCE_CONNECTION_FAILED").LangPhrase

2300:   LANG_ADMIN_ENTER_SETTING_LIST_URL = objPhrases("LANG_ADMIN_ENTER_SETTING_LIST_URL").LangPhrase

2310:   LANG_CLICK_SAVE_TO_CONTINUE = objPhrases("LANG_CLICK_SAVE_TO_CONTINUE").LangPhrase

2320:   LANG_ADMIN_NOTE_SETTINGS_LIST_CREATED = objPhrases("LANG_ADMIN_NOTE_SETTINGS_LIST_CREATED").LangPhrase

2330:   LANG_ENTER_VALID_URL = objPhrases("LANG_ENTER_VALID_URL").LangPhrase

2340:   LANG_PLEASE_WAIT_RETRIEVING = objPhrases("LANG_PLEASE_WAIT_RETRIEVING").LangPhrase

2350:   LANG_PLEASE_WAIT_PROCESSING = objPhrases("LANG_PLEASE_WAIT_PROCESSING").LangPhrase

2360:   LANG_CHOOSE_A_LIST = objPhrases("LANG_CHOOSE_A_LIST").LangPhrase

2370:   LANG_ENTER_OR_CHOOSE_LIST_URL = objPhrases("LANG_ENTER_OR_CHOOSE_LIST_URL").LangPhrase

2380:   LANG_RETRIEVE = objPhrases("LANG_RETRIEVE").LangPhrase

2390:   LANG_SHOW_SUBSITES = objPhrases("LANG_SHOW_SUBSITES").LangPhrase

2400:   LANG_SELECT_PARTICULAR_LIST = objPhrases("LANG_SELECT_PARTICULAR_LIST").LangPhrase

2410:   LANG_WARNING_ENTER_LIST_URL = objPhrases("LANG_WARNING_ENTER_LIST_URL").LangPhrase

2420:   LANG_MAP_FIELDS_OUTLOOK_SHAREPOINT = objPhrases("LANG_MAP_FIELDS_OUTLOOK_SHAREPOINT").LangPhrase

2430:   LANG_CONTINUE = objPhrases("LANG_CONTINUE").LangPhrase

2440:   LANG_CANCEL = objPhrases("LANG_CANCEL").LangPhrase

2450:   LANG_NEW_SITE = objPhrases("LANG_NEW_SITE").LangPhrase

2460:   LANG_NEW_LIST = objPhrases("LANG_NEW_LIST").LangPhrase

2470:   LANG_PLEASE_SELECT_A_LIST_TO_CONTINUE = objPhrases("LANG_PLEASE_SELECT_A_LIST_TO_CONTINUE").LangPhrase

2480:   LANG_PLEASE_WAIT = objPhrases("LANG_PLEASE_WAIT").LangPhrase

2490:   LANG_ENTER_NEW_SITE_INFO = objPhrases("LANG_ENTER_NEW_SITE_INFO").LangPhrase

2500:   LANG_DESCRIPTION = objPhrases("LANG_DESCRIPTION").LangPhrase

2510:   LANG_CREATE = objPhrases("LANG_CREATE").LangPhrase

2520:   LANG_TITLE = objPhrases("LANG_TITLE").LangPhrase

2530:   LANG_URL_NAME = objPhrases("LANG_URL_NAME").LangPhrase

2540:   LANG_LANGUAGE = objPhrases("LANG_LANGUAGE").LangPhrase

2550:   LANG_USE_SAME_PERMISSIONS_AS_PARENT_SITE = objPhrases("LANG_USE_SAME_PERMISSIONS_AS_PARENT_SITE").LangPhrase

2560:   LANG_FIELDS = objPhrases("LANG_FIELDS").LangPhrase

2570:   LANG_LIST = objPhrases("LANG_LIST").LangPhrase

2580:   LANG_MANDATORY_FIELDS = objPhrases("LANG_MANDATORY_FIELDS").LangPhrase

2590:   LANG_TO_BE_CREATED_UNDER = objPhrases("LANG_TO_BE_CREATED_UNDER").LangPhrase

2600:   LANG_TEMPLATE = objPhrases("LANG_TEMPLATE").LangPhrase

2610:   LANG_ENTER_LIST_INFO = objPhrases("LANG_ENTER_LIST_INFO").LangPhrase

2620:   LANG_LIST_NAME = objPhrases("LANG_LIST_NAME").LangPhrase

2630:   LANG_DOMAIN = objPhrases("LANG_DOMAIN").LangPhrase

2640:   LANG_USER_NAME = objPhrases("LANG_USER_NAME").LangPhrase

2650:   LANG_PASSWORD = objPhrases("LANG_PASSWORD").LangPhrase

2660:   LANG_LOGIN_REMEMBER = objPhrases("LANG_LOGIN_REMEMBER").LangPhrase

2670:   LANG_OPTIONAL = objPhrases("LANG_OPTIONAL").LangPhrase

2680:   LANG_OK = objPhrases("LANG_OK").LangPhrase

2690:   LANG_lblImportantInfo = objPhrases("LANG_lblImportantInfo").LangPhrase

2700:   LANG_lblImportantInfoDesc = objPhrases("LANG_lblImportantInfoDesc").LangPhrase

2710:   LANG_NO_DATA_SOURCE_FOUND = objPhrases("LANG_NO_DATA_SOURCE_FOUND").LangPhrase

2720:   LANG_DATA_SOURCE_SPECIFY = objPhrases("LANG_DATA_SOURCE_SPECIFY").LangPhrase

2730:   LANG_SELECT_OUTLOOK_FOLDER_OTHER_THAN = objPhrases("LANG_SELECT_OUTLOOK_FOLDER_OTHER_THAN").LangPhrase

2740:   LANG_SELECT_OUTLOOK_FOLDER_OF_TYPE = objPhrases("LANG_SELECT_OUTLOOK_FOLDER_OF_TYPE").LangPhrase

2750:   LANG_KNOWLEDGE_BASE = objPhrases("LANG_KNOWLEDGE_BASE").LangPhrase

2760:   LANG_CHECK_SUPPORT_SUBSCRIPTION = objPhrases("LANG_CHECK_SUPPORT_SUBSCRIPTION").LangPhrase

2770:   LANG_AUTO_CHECK_NEW_VERSION_FROM_WWW = objPhrases("LANG_AUTO_CHECK_NEW_VERSION_FROM_WWW").LangPhrase

2775:   LANG_KNOW_MORE_ADFS = objPhrases("LANG_KNOW_MORE_ADFS").LangPhrase

' Both the normal path and the handler leave through this label. Code placed between the last
' assignment and here runs only when every lookup succeeded.
L0:
2780:   Exit Sub

' Any runtime error in this procedure lands here, including one raised inside subReadPhrases or by
' any lookup. The error is passed to subGlobalErrorHandler along with Erl() and the procedure
' name. Resume L0 then clears it, so the caller returns normally and cannot tell from the call
' that loading stopped part-way.
L1:
2790:   subGlobalErrorHandler(Err, Erl(), "LoadLanguages", "")
2800:   Resume L0

End Sub

End Module
