' Builds and drives an Outlook ribbon add-in on Add-in Express, with one tab for the main Explorer
' window and one for item Inspector windows, for publishing Outlook items to SharePoint lists.
' AddinInitialize fills the shared state first (blnEval, oua, ounCurrNameSpace, objTeamSettings,
' language phrases, the Outlook version), because the ribbon handlers later read all of it. Folder
' switches run FolderSwitch, which shows or hides the publish menus. Selection changes run
' Explorer_Item_Selection_Change, which picks HideAll, ShowMultipleItemsMode or ShowFields, and
' those set captions and visibility from the item's "SharePointItemID", "SharePointList" and
' "SharePointSite" fields. The dynamic menus are rebuilt in OnCreate handlers, and each generated
' list button stores its target key in SuperTip, which ExecuteListsRibbon reads back and passes to
' PublishItems_Ribbon.
Imports AddinExpress.MSO
Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mLanguages
Imports Microsoft.Office.Interop

''' <summary>
''' The Guid and ProgId are the COM identity under which Office loads this module, so changing
''' either registers it as a different add-in.
''' </summary>
<System.Runtime.InteropServices.Guid("E98F8023-5A0C-4919-829B-611D4998C288"), System.Runtime.InteropServices.ProgId("SharePointPublisherPAddin.AddinModule")>
Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    ''' <summary>
    ''' Explorer-side tab. Every control below it uses the Ribbons value 16777216L, and every
    ''' control under the Inspector tab uses 98559L, so a new control must copy the value of the tab
    ''' it belongs to.
    ''' </summary>
    Friend WithEvents TPOSExplorerMail As AddinExpress.MSO.ADXRibbonTab
    ''' <summary>
    ''' Inspector-side tab. adxOutlookEvents_NewInspector makes it visible and ShowFieldsInspector
    ''' fills in its buttons.
    ''' </summary>
    Friend WithEvents TPOSInspector As AddinExpress.MSO.ADXRibbonTab
    Friend WithEvents TPOSExplorerMailGroup As AddinExpress.MSO.ADXRibbonGroup
    ''' <summary>
    ''' Settings drop-down in the Explorer group. It holds the folder-list, common-list,
    ''' advanced-options, automation and credential-cache buttons, and ShowFields makes it visible
    ''' only when blnEval is True.
    ''' </summary>
    Friend WithEvents dnAdminSettingsM As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents cmdUpdateM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdDeleteM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdUntagM As AddinExpress.MSO.ADXRibbonButton
    ''' <summary>
    ''' Dynamic Explorer menu. Its contents are rebuilt by dnPublishToM_OnCreate each time Office
    ''' asks for them, so the items added in InitializeComponent are only the menu itself and its
    ''' image.
    ''' </summary>
    Friend WithEvents dnPublishToM As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents sepMail1 As AddinExpress.MSO.ADXRibbonSeparator
    ''' <summary>
    ''' Dynamic views menu, rebuilt by dnViewsM_OnCreate. ExecuteViewRibbon walks its Controls to
    ''' move the check image.
    ''' </summary>
    Friend WithEvents dnViewsM As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents dnHelpPopupM As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents cmdAdminConfigureListsForFolderM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdAdminConfigureCommonListsM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdAdminConfigureSettingsM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdAutomationM As AddinExpress.MSO.ADXRibbonButton
    ''' <summary>
    ''' Dynamic menu for publishing a whole folder. It is filled by
    ''' ListAllSPSitesInDropDownRibbon_Folder, whose buttons carry a "*FOLDER*" prefix in SuperTip.
    ''' </summary>
    Friend WithEvents dnPublishToFolderM As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents cmdHelpTopicsM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdRegisterM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdProductPageM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdAboutM As AddinExpress.MSO.ADXRibbonButton
    ''' <summary>
    ''' Source of the ExplorerFolderSwitch, ExplorerSelectionChange, NewInspector and Quit handlers
    ''' below.
    ''' </summary>
    Friend WithEvents adxOutlookEvents As AddinExpress.MSO.ADXOutlookAppEvents
    Friend WithEvents TPOSInspectorGroup As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents cmdUpdateI As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdDeleteI As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdUntagI As AddinExpress.MSO.ADXRibbonButton
    ''' <summary>
    ''' Inspector copy of the Publish To menu. It is built by the same
    ''' ListAllSPSitesInDropDownRibbon with blnExplorer False, so it finds its folder from the open
    ''' item instead of the active explorer.
    ''' </summary>
    Friend WithEvents dnPublishTo As AddinExpress.MSO.ADXRibbonMenu

    ''' <summary>
    ''' Gate for folder-switch handling. It becomes True either in AddinInitialize for Outlook
    ''' versions below 14 or on the first OnRibbonBeforeCreate, and OnRibbonBeforeCreate returns at
    ''' once when it is already True, so that method's body runs at most once.
    ''' </summary>
    Private blnRibbonLoaded As Boolean = False
    ''' <summary>
    ''' Last selection returned by GetCurrentSelectedItemExplorer. Its EntryID is compared with the
    ''' new selection's to skip redundant redraws, and InvalidateRibbon sets it to Nothing to force
    ''' a full redraw.
    ''' </summary>
    Private objSelectedItem As Object = Nothing

    ''' <summary>
    ''' Explorer and Inspector Open buttons. Both call OpenTicketFromSharePointInWebBrowser, and the
    ''' Show methods add " #" plus the item id to their captions.
    ''' </summary>
    Friend WithEvents cmdOpenInSharePointM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdOpenInSharePointI As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdCheckUpdateM As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmdSupportSubscriptionM As ADXRibbonButton
    ''' <summary>
    ''' Inspector Register button. ShowFieldsInspector hides it first and then shows it only when
    ''' blnEval is False.
    ''' </summary>
    Friend WithEvents cmdRegisterI As ADXRibbonButton
    ''' <summary>
    ''' Menu entry under Settings that runs subClearUserCredentials.
    ''' </summary>
    Friend WithEvents cmdResetPassword As ADXRibbonButton
    ''' <summary>
    ''' Shared image list loaded from the resource stream. Index 0 ("publish") is used by both
    ''' Publish To menus and index 1 ("publish_folder") by dnPublishToFolderM, so reordering the
    ''' images changes those menus' icons.
    ''' </summary>
    Friend WithEvents il32 As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Container that owns every control created in InitializeComponent and the separators and
    ''' buttons created at run time with components as the owner.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
        Me.TPOSExplorerMail = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.TPOSExplorerMailGroup = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.dnAdminSettingsM = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.cmdAdminConfigureListsForFolderM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdAdminConfigureCommonListsM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdAdminConfigureSettingsM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdAutomationM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdResetPassword = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.sepMail1 = New AddinExpress.MSO.ADXRibbonSeparator(Me.components)
        Me.cmdUpdateM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdDeleteM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdUntagM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdOpenInSharePointM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.dnPublishToM = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.il32 = New System.Windows.Forms.ImageList(Me.components)
        Me.dnPublishToFolderM = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.dnViewsM = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.dnHelpPopupM = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.cmdHelpTopicsM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdRegisterM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdProductPageM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdCheckUpdateM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdSupportSubscriptionM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdAboutM = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.TPOSInspector = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.TPOSInspectorGroup = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.cmdUpdateI = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdDeleteI = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdUntagI = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.cmdOpenInSharePointI = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.dnPublishTo = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.cmdRegisterI = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.adxOutlookEvents = New AddinExpress.MSO.ADXOutlookAppEvents(Me.components)
        '
        'TPOSExplorerMail
        '
        Me.TPOSExplorerMail.Caption = "PeldeNor SharePoint Publisher"
        Me.TPOSExplorerMail.Controls.Add(Me.TPOSExplorerMailGroup)
        Me.TPOSExplorerMail.Id = "adxRibbonTab_754d9b9503ea44989c08d6e1ed7e556a"
        Me.TPOSExplorerMail.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'TPOSExplorerMailGroup
        '
        Me.TPOSExplorerMailGroup.Caption = "PeldeNor SharePoint Publisher"
        Me.TPOSExplorerMailGroup.Controls.Add(Me.dnAdminSettingsM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.sepMail1)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.cmdUpdateM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.cmdDeleteM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.cmdUntagM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.cmdOpenInSharePointM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.dnPublishToM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.dnPublishToFolderM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.dnViewsM)
        Me.TPOSExplorerMailGroup.Controls.Add(Me.dnHelpPopupM)
        Me.TPOSExplorerMailGroup.Id = "adxRibbonGroup_1099521587924ebb87a161af4e870f44"
        Me.TPOSExplorerMailGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TPOSExplorerMailGroup.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'dnAdminSettingsM
        '
        Me.dnAdminSettingsM.Caption = "Settings..."
        Me.dnAdminSettingsM.Controls.Add(Me.cmdAdminConfigureListsForFolderM)
        Me.dnAdminSettingsM.Controls.Add(Me.cmdAdminConfigureCommonListsM)
        Me.dnAdminSettingsM.Controls.Add(Me.cmdAdminConfigureSettingsM)
        Me.dnAdminSettingsM.Controls.Add(Me.cmdAutomationM)
        Me.dnAdminSettingsM.Controls.Add(Me.cmdResetPassword)
        Me.dnAdminSettingsM.Id = "adxRibbonMenu_feb1c6a9a46648afad6c24d3c3730aa1"
        Me.dnAdminSettingsM.ImageMso = "SiteCollectionAdmins"
        Me.dnAdminSettingsM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.dnAdminSettingsM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.dnAdminSettingsM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdAdminConfigureListsForFolderM
        '
        Me.cmdAdminConfigureListsForFolderM.Caption = "Configure SharePoint Lists for this folder"
        Me.cmdAdminConfigureListsForFolderM.Id = "adxRibbonButton_62aacadc28874ab49d79dcc07710ea25"
        Me.cmdAdminConfigureListsForFolderM.ImageMso = "SubmitOptions"
        Me.cmdAdminConfigureListsForFolderM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdAdminConfigureListsForFolderM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdAdminConfigureCommonListsM
        '
        Me.cmdAdminConfigureCommonListsM.Caption = "Configure Common SharePoint Lists"
        Me.cmdAdminConfigureCommonListsM.Id = "adxRibbonButton_85091d430721450d9368f0517d20acef"
        Me.cmdAdminConfigureCommonListsM.ImageMso = "SubmitOptions"
        Me.cmdAdminConfigureCommonListsM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdAdminConfigureCommonListsM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdAdminConfigureSettingsM
        '
        Me.cmdAdminConfigureSettingsM.Caption = "Advanced Team Options..."
        Me.cmdAdminConfigureSettingsM.Id = "adxRibbonButton_eae7137acbff430e8d9367984edf1618"
        Me.cmdAdminConfigureSettingsM.ImageMso = "ComAddInsDialog"
        Me.cmdAdminConfigureSettingsM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdAdminConfigureSettingsM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdAutomationM
        '
        Me.cmdAutomationM.Caption = "Automatic Publishing..."
        Me.cmdAutomationM.Id = "adxRibbonButton_8abd6b9252824a5e8b5ab307ab448931"
        Me.cmdAutomationM.ImageMso = "AdministrationHome"
        Me.cmdAutomationM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdAutomationM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdResetPassword
        '
        Me.cmdResetPassword.Caption = "Clear SharePoint Credential Cache"
        Me.cmdResetPassword.Id = "adxRibbonButton_03503b675c0f482ebe49558585e2e634"
        Me.cmdResetPassword.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdResetPassword.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'sepMail1
        '
        Me.sepMail1.Id = "adxRibbonSeparator_7d0cc61edd6844d2ad8581b87ff73ad8"
        Me.sepMail1.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdUpdateM
        '
        Me.cmdUpdateM.Caption = "Update"
        Me.cmdUpdateM.Id = "adxRibbonButton_551559c19ce24bb59f6cb90dd1d22ac6"
        Me.cmdUpdateM.ImageMso = "ReviewAcceptChange"
        Me.cmdUpdateM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdUpdateM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.cmdUpdateM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdDeleteM
        '
        Me.cmdDeleteM.Caption = "Delete"
        Me.cmdDeleteM.Id = "adxRibbonButton_2f2f6fcbb9ca4ec1843cc2560a99e3cb"
        Me.cmdDeleteM.ImageMso = "ReviewRejectChange"
        Me.cmdDeleteM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdDeleteM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.cmdDeleteM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdUntagM
        '
        Me.cmdUntagM.Caption = "Untag"
        Me.cmdUntagM.Id = "adxRibbonButton_af410013205848bfba94ce6c3e37c164"
        Me.cmdUntagM.ImageMso = "PageNumbersRemove"
        Me.cmdUntagM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdUntagM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.cmdUntagM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdOpenInSharePointM
        '
        Me.cmdOpenInSharePointM.Caption = "Open"
        Me.cmdOpenInSharePointM.Id = "adxRibbonButton_66102a75d67e4a42b9dd04bd68490799"
        Me.cmdOpenInSharePointM.ImageMso = "WebPagePreview"
        Me.cmdOpenInSharePointM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdOpenInSharePointM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.cmdOpenInSharePointM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'dnPublishToM
        '
        Me.dnPublishToM.Caption = "Publish To..."
        Me.dnPublishToM.Dynamic = True
        Me.dnPublishToM.Id = "adxRibbonMenu_3add8bb8e9824df7b898151ad637dead"
        Me.dnPublishToM.Image = 0
        Me.dnPublishToM.ImageList = Me.il32
        Me.dnPublishToM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.dnPublishToM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.dnPublishToM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'il32
        '
        Me.il32.ImageStream = CType(resources.GetObject("il32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il32.TransparentColor = System.Drawing.Color.Transparent
        Me.il32.Images.SetKeyName(0, "publish")
        Me.il32.Images.SetKeyName(1, "publish_folder")
        '
        'dnPublishToFolderM
        '
        Me.dnPublishToFolderM.Caption = "Publish Folder To..."
        Me.dnPublishToFolderM.Dynamic = True
        Me.dnPublishToFolderM.Id = "adxRibbonMenu_4f1040d3103b43669bb281247c382803"
        Me.dnPublishToFolderM.Image = 1
        Me.dnPublishToFolderM.ImageList = Me.il32
        Me.dnPublishToFolderM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.dnPublishToFolderM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.dnPublishToFolderM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'dnViewsM
        '
        Me.dnViewsM.Caption = "Current View"
        Me.dnViewsM.Dynamic = True
        Me.dnViewsM.Id = "adxRibbonMenu_ea22fc7fba844b9280521dda91205025"
        Me.dnViewsM.ImageMso = "WatchWindow"
        Me.dnViewsM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.dnViewsM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.dnViewsM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'dnHelpPopupM
        '
        Me.dnHelpPopupM.Caption = "Help"
        Me.dnHelpPopupM.Controls.Add(Me.cmdHelpTopicsM)
        Me.dnHelpPopupM.Controls.Add(Me.cmdRegisterM)
        Me.dnHelpPopupM.Controls.Add(Me.cmdProductPageM)
        Me.dnHelpPopupM.Controls.Add(Me.cmdCheckUpdateM)
        Me.dnHelpPopupM.Controls.Add(Me.cmdSupportSubscriptionM)
        Me.dnHelpPopupM.Controls.Add(Me.cmdAboutM)
        Me.dnHelpPopupM.Id = "adxRibbonMenu_9d0c98cb36434494beff993b44bfb8df"
        Me.dnHelpPopupM.ImageMso = "Help"
        Me.dnHelpPopupM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.dnHelpPopupM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        Me.dnHelpPopupM.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdHelpTopicsM
        '
        Me.cmdHelpTopicsM.Caption = "Help Topics"
        Me.cmdHelpTopicsM.Id = "adxRibbonButton_9e975a47369045af97c8415bdbcf4837"
        Me.cmdHelpTopicsM.ImageMso = "Help"
        Me.cmdHelpTopicsM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdHelpTopicsM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdRegisterM
        '
        Me.cmdRegisterM.Caption = "License Information"
        Me.cmdRegisterM.Id = "adxRibbonButton_425d4f8e03694f489de9079cfda124a4"
        Me.cmdRegisterM.ImageMso = "NeedPassword"
        Me.cmdRegisterM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdRegisterM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdProductPageM
        '
        Me.cmdProductPageM.Caption = "Home Page"
        Me.cmdProductPageM.Id = "adxRibbonButton_0a60cf06bbec4b6f8df5e01a72ce1f8c"
        Me.cmdProductPageM.ImageMso = "HyperlinkInsert"
        Me.cmdProductPageM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdProductPageM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdCheckUpdateM
        '
        Me.cmdCheckUpdateM.Caption = "Check Updates"
        Me.cmdCheckUpdateM.Id = "adxRibbonButton_d57a9dd03b2544f296ff2e1f92df577c"
        Me.cmdCheckUpdateM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdCheckUpdateM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdSupportSubscriptionM
        '
        Me.cmdSupportSubscriptionM.Caption = "Support Subscription"
        Me.cmdSupportSubscriptionM.Id = "adxRibbonButton_f2d077148da94eb3b931aafcaff5c4b8"
        Me.cmdSupportSubscriptionM.ImageMso = "HyperlinkInsert"
        Me.cmdSupportSubscriptionM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdSupportSubscriptionM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdAboutM
        '
        Me.cmdAboutM.Caption = "About"
        Me.cmdAboutM.Id = "adxRibbonButton_bf4c195e136b45f1b3dcea14bb59a601"
        Me.cmdAboutM.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdAboutM.Ribbons = CType(16777216L, AddinExpress.MSO.ADXRibbons)
        '
        'TPOSInspector
        '
        Me.TPOSInspector.Caption = "PeldeNor SharePoint Publisher"
        Me.TPOSInspector.Controls.Add(Me.TPOSInspectorGroup)
        Me.TPOSInspector.Id = "adxRibbonTab_f2aeeb0e1dd946dbbf194bf5fa930f60"
        Me.TPOSInspector.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        '
        'TPOSInspectorGroup
        '
        Me.TPOSInspectorGroup.Caption = "PeldeNor SharePoint Publisher"
        Me.TPOSInspectorGroup.Controls.Add(Me.cmdUpdateI)
        Me.TPOSInspectorGroup.Controls.Add(Me.cmdDeleteI)
        Me.TPOSInspectorGroup.Controls.Add(Me.cmdUntagI)
        Me.TPOSInspectorGroup.Controls.Add(Me.cmdOpenInSharePointI)
        Me.TPOSInspectorGroup.Controls.Add(Me.dnPublishTo)
        Me.TPOSInspectorGroup.Controls.Add(Me.cmdRegisterI)
        Me.TPOSInspectorGroup.Id = "adxRibbonGroup_ff5ea4f8749b4c95b2542511fe498192"
        Me.TPOSInspectorGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TPOSInspectorGroup.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        '
        'cmdUpdateI
        '
        Me.cmdUpdateI.Caption = "Update"
        Me.cmdUpdateI.Id = "adxRibbonButton_cc3029ed101f468f831c4f398d8eaad0"
        Me.cmdUpdateI.ImageMso = "ReviewAcceptChange"
        Me.cmdUpdateI.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdUpdateI.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        Me.cmdUpdateI.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdDeleteI
        '
        Me.cmdDeleteI.Caption = "Delete"
        Me.cmdDeleteI.Id = "adxRibbonButton_2381ed30233c4d0f82158374bef20afa"
        Me.cmdDeleteI.ImageMso = "ReviewRejectChange"
        Me.cmdDeleteI.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdDeleteI.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        Me.cmdDeleteI.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdUntagI
        '
        Me.cmdUntagI.Caption = "Untag"
        Me.cmdUntagI.Id = "adxRibbonButton_3fee0e2c5d7c4c01bf57a1004cac0f4b"
        Me.cmdUntagI.ImageMso = "PageNumbersRemove"
        Me.cmdUntagI.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdUntagI.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        Me.cmdUntagI.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdOpenInSharePointI
        '
        Me.cmdOpenInSharePointI.Caption = "Open"
        Me.cmdOpenInSharePointI.Id = "adxRibbonButton_1c0b9f293b1f457396efb74bbd5376d2"
        Me.cmdOpenInSharePointI.ImageMso = "WebPagePreview"
        Me.cmdOpenInSharePointI.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdOpenInSharePointI.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        Me.cmdOpenInSharePointI.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'dnPublishTo
        '
        Me.dnPublishTo.Caption = "Publish To..."
        Me.dnPublishTo.Dynamic = True
        Me.dnPublishTo.Id = "adxRibbonMenu_f2ec2dbe0aaa4291b272a8c3b03be950"
        Me.dnPublishTo.Image = 0
        Me.dnPublishTo.ImageList = Me.il32
        Me.dnPublishTo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.dnPublishTo.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        Me.dnPublishTo.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'cmdRegisterI
        '
        Me.cmdRegisterI.Caption = "Register"
        Me.cmdRegisterI.Id = "adxRibbonButton_680222f7a11f418488b9c9a80cc9c5a1"
        Me.cmdRegisterI.ImageMso = "NeedPassword"
        Me.cmdRegisterI.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmdRegisterI.Ribbons = CType(98559L, AddinExpress.MSO.ADXRibbons)
        Me.cmdRegisterI.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AddinModule
        '
        Me.AddinName = "PeldeNor SharePoint Publisher Personal Add-in"
        Me.Description = "Publish your Outlook data to SharePoint seamlessly"
        Me.DisplayAlerts = False
        Me.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook

    End Sub

    ''' <summary>
    ''' Creates the container on first request, so the framework never receives Nothing even when it
    ''' asks before InitializeComponent has run.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        GetContainer = components
    End Function

    ''' <summary>
    ''' Runs during COM registration of the assembly and hands the type to the library's own
    ''' registration routine.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        ADXAddinModule.ADXRegister(t)
    End Sub

    ''' <summary>
    ''' Counterpart run during COM unregistration.
    ''' </summary>
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        ADXAddinModule.ADXUnregister(t)
    End Sub

    ''' <summary>
    ''' Adds nothing to the base behaviour. The override only delegates.
    ''' </summary>
    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

    ''' <summary>
    ''' Visual styles are turned on before InitializeComponent, so every control and form created
    ''' afterwards in this process is drawn with them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shadows the base property so callers get this module's type and can reach its Public
    ''' members, such as InvalidateRibbon and Reload_Folder_Switch, without casting.
    ''' </summary>
    Public Shared Shadows ReadOnly Property CurrentInstance() As AddinModule
        Get
            Return CType(AddinExpress.MSO.ADXAddinModule.CurrentInstance, AddinModule)
        End Get
    End Property

    ''' <summary>
    ''' Typed view of HostApplication. AddinInitialize and OnRibbonBeforeCreate read the Outlook
    ''' version and the MAPI namespace through it.
    ''' </summary>
    Public ReadOnly Property OutlookApp() As Outlook._Application
        Get
            Return CType(HostApplication, Outlook._Application)
        End Get
    End Property

    ''' <summary>
    ''' Teardown runs with errors ignored, so a failure in the client-side cleanup does not stop the
    ''' shared helper's subEnd from running afterwards.
    ''' </summary>
    Private Sub AddinModule_AddinFinalize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AddinFinalize

        On Error Resume Next

20:     Call subEndClientAddin()
10:     Call SharePointPublisherHelperP.mCommonCodes.subEnd()
        ' Clears any error left by the suppressed calls, so it does not leak to code that runs
        ' later.
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Order matters here: objTeamSettings must exist before any ribbon handler runs, because
    ''' ShowFields and ShowFieldsInspector exit when it is Nothing, and the language phrases must be
    ''' loaded before SetExplorerButtonsLicenseVisibility copies them into captions. The Outlook
    ''' version is written to the registry only when it is positive. For versions below 14,
    ''' blnRibbonLoaded is set at once. For example, version 12 allows folder switches to be handled
    ''' right away, while version 16 waits for OnRibbonBeforeCreate.
    ''' </summary>
    Private Sub AddinModule_AddinInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AddinInitialize
10:     On Error GoTo L0

        ' blnEval gates nearly every Visible assignment in this module. With it True, the publish
        ' menus and per-item buttons can appear, and this module sets it only here, to True.
        blnEval = True
20:     objAddinInstance = CurrentInstance
30:     oua = Me.OutlookApp
40:     ounCurrNameSpace = Me.OutlookApp.GetNamespace("MAPI")

50:     SharePointPublisherHelperP.mAddin.objTeamSettings = New SharePointPublisherHelperP.cGlobalSettings
60:     SharePointPublisherHelperP.mAddin.objTeamSettings.ReadSettings(True)

70:     Call InitializeLanguagePhrases()
80:     SharePointPublisherHelperP.mVariables.intOutlookVersion = SharePointPublisherHelperP.mOutlookCode.OutlookVersion2(Me.OutlookApp)
85:     If SharePointPublisherHelperP.mVariables.intOutlookVersion > 0 Then SharePointPublisherHelperP.mCommonCodes.WriteSettingToRegistry("", "intOutlookVersion", SharePointPublisherHelperP.mVariables.intOutlookVersion)

90:     If SharePointPublisherHelperP.mVariables.intOutlookVersion < 14 Then
100:       blnRibbonLoaded = True
110:    End If
120:    Call PopulateTPOViews()
130:    Exit Sub
' Hands the error, the VB line label from Erl and the routine name to the global handler. The
' remaining setup steps, including PopulateTPOViews, are skipped.
L0:     subGlobalErrorHandler(Err, Erl, "Main.AddinModule_AddinInitialize", "")
    End Sub

    ''' <summary>
    ''' Shows the hidden fSilentForm on top and starts its timerStartup, leaving further startup
    ''' work to that form rather than to this event.
    ''' </summary>
    Private Sub AddinModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AddinStartupComplete
40: On Error GoTo L0

50: fSilentForm.TopMost = True
60: fSilentForm.Show()
70: fSilentForm.timerStartup.Enabled = True

80: Exit Sub
' Errors in showing the form or enabling its timer go to the global handler with this routine's
' name.
L0: subGlobalErrorHandler(Err, Erl, "Main.AddinModule_AddinStartupComplete", "")
    End Sub

    ''' <summary>
    ''' Runs its body only once, on the first call. It refreshes the Outlook version, adds
    ''' fncAppVersion to the Explorer group caption, and runs FolderSwitch on the default Inbox, so
    ''' the publish menus have the right visibility before any folder switch event arrives. The
    ''' namespace is held as Object and released through ReleaseCOM once it has been used.
    ''' </summary>
    Private Sub AddinModule_OnRibbonBeforeCreate(ByVal sender As Object, ByVal ribbonId As String) Handles Me.OnRibbonBeforeCreate
10: On Error GoTo L0

20: If blnRibbonLoaded Then Exit Sub

30: SharePointPublisherHelperP.mVariables.intOutlookVersion = SharePointPublisherHelperP.mOutlookCode.OutlookVersion2(Me.OutlookApp)
40: blnRibbonLoaded = True

660: TPOSExplorerMailGroup.Caption = String.Concat("PeldeNor SharePoint Publisher (Personal) (", SharePointPublisherHelperP.modErrorHandling.fncAppVersion, ")")
710: If Me.OutlookApp IsNot Nothing Then
720:     Dim oufCurrentSelectFolder As Object = Nothing
730:     oufCurrentSelectFolder = Me.OutlookApp.GetNamespace("MAPI")
740:     If oufCurrentSelectFolder IsNot Nothing Then
750:         Call FolderSwitch(oufCurrentSelectFolder.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox))
760:         Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(oufCurrentSelectFolder)
770:         oufCurrentSelectFolder = Nothing
780:     End If
790: End If
800: Exit Sub
' Failures while setting up the initial ribbon state are reported here. blnRibbonLoaded has
' already been set by then, so this method does not run again.
L0:  subGlobalErrorHandler(Err, Erl, "AddinModule_OnRibbonBeforeCreate", "")
    End Sub

    ''' <summary>
    ''' Ignored until blnRibbonLoaded is True. CurrentFolder is read late-bound under Resume Next,
    ''' so an explorer without a readable folder leaves oufCurrentSelectFolder as Nothing and
    ''' nothing happens.
    ''' </summary>
    Private Sub adxOutlookEvents_ExplorerFolderSwitch(ByVal sender As System.Object, ByVal explorer As Object) Handles adxOutlookEvents.ExplorerFolderSwitch
10: On Error GoTo L0

20: If blnRibbonLoaded = False Then Exit Sub

30:

40: On Error Resume Next

50: Dim oufCurrentSelectFolder As Outlook.MAPIFolder = explorer.CurrentFolder

60: Err.Clear()
70: On Error GoTo L0

80: If oufCurrentSelectFolder IsNot Nothing Then
90:     Call FolderSwitch(oufCurrentSelectFolder)
110:    oufCurrentSelectFolder = Nothing
120: End If
130: Exit Sub
' The label string passed here names this handler, and FolderSwitch passes the same string in its
' own error path.
L0:  subGlobalErrorHandler(Err, Erl, "Addin.adxOutlookEvents_ExplorerFolderSwitch", "")
    End Sub

    ''' <summary>
    ''' Public entry for other code. It reruns the folder logic for the active explorer and then
    ''' InvalidateRibbon, which also re-evaluates the selection. Every error is suppressed, so a
    ''' missing explorer makes it do nothing.
    ''' </summary>
    Public Sub Reload_Folder_Switch()
10:     On Error Resume Next
20:     FolderSwitch(SharePointPublisherHelperP.mOutlookCode.oua.ActiveExplorer.CurrentFolder)
30:     InvalidateRibbon()
40:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Gets the count of SharePoint lists configured for the folder. Both publish menus are visible
    ''' only when the count is positive and blnEval is True. For example, 2 lists with blnEval True
    ''' shows both menus, and 0 lists hides them whatever blnEval is. Each change is followed by
    ''' Invalidate so Office asks for the state again. Captions are then refreshed and the folder's
    ''' current view name is stored for the Views menu. Nothing is shown or hidden when the folder
    ''' is Nothing.
    ''' </summary>
    Private Sub FolderSwitch(ByVal oufCurrentSelectFolder As Outlook.MAPIFolder)
        ' blnShow stays True in this method, so each "blnShow And blnEval" reduces to blnEval.
        Dim blnShow As Boolean = True
10:     On Error GoTo L0
20:     Dim intTempCounter As Integer = 0
30:     intTempCounter = GetAllConfiguredSharePointListsCountForOutlookFolder(oufCurrentSelectFolder)
40:     If oufCurrentSelectFolder IsNot Nothing Then
50:         If intTempCounter > 0 Then
60:             dnPublishToM.Visible = blnShow And blnEval
70:             dnPublishToFolderM.Visible = blnShow And blnEval
80:         Else
90:             dnPublishToM.Visible = False
100:            dnPublishToFolderM.Visible = False
110:        End If
120:        dnPublishToM.Invalidate()
130:        dnPublishToFolderM.Invalidate()
140:        Call SetExplorerButtonsLicenseVisibility()
            ' Records the folder's current view name. GetSelectedViewImage compares against it, so
            ' the next rebuild of the Views menu puts the check image on this view.
            SelectedViewID = oufCurrentSelectFolder.CurrentView.Name
150:        TPOSExplorerMailGroup.Invalidate()
160:        TPOSExplorerMail.Invalidate()
170:    End If
180:    Exit Sub
' Errors in this method are reported under the ExplorerFolderSwitch name.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.adxOutlookEvents_ExplorerFolderSwitch", "")
    End Sub

    ''' <summary>
    ''' Copies the localized LANG_ phrases into the Explorer and Inspector captions on each folder
    ''' switch, then applies the license branch. Without an enterprise license, blnEval True keeps
    ''' Help and License Information, and blnEval False shows LANG_REGISTER on both. With an
    ''' enterprise license, cmdRegisterM is hidden, and nothing in this method makes it visible
    ''' again.
    ''' </summary>
    Private Sub SetExplorerButtonsLicenseVisibility()
10:     On Error GoTo L0
20:     dnAdminSettingsM.Caption = LANG_PERSONAL_SETTINGS
30:     cmdAdminConfigureListsForFolderM.Caption = LANG_cmdAdminConfigureListsForFolder
40:     cmdAdminConfigureCommonListsM.Caption = LANG_cmdAdminConfigureCommonLists
50:     cmdAdminConfigureSettingsM.Caption = LANG_dnAdvanced
60:     cmdAutomationM.Caption = LANG_cmdAutomation
70:     dnPublishToM.Caption = LANG_PUBLISH_TO
80:     dnPublishToFolderM.Caption = LANG_PUBLISH_FOLDER_TO
90:     dnViewsM.Caption = LANG_CURRENT_VIEW
100:    dnHelpPopupM.Caption = LANG_HELP
110:    cmdHelpTopicsM.Caption = LANG_HELP_TOPICS
120:    cmdRegisterM.Caption = LANG_LICENSE_INFORMATION
140:    cmdProductPageM.Caption = LANG_HOME_PAGE
150:    cmdCheckUpdateM.Caption = LANG_CHECK_UPDATES
160:    cmdAboutM.Caption = LANG_ABOUT
370:    cmdRegisterI.Caption = LANG_REGISTER
1230:   If blnEnterpriseLicense = False Then
1240:       If blnEval Then
1250:           dnHelpPopupM.Caption = LANG_HELP
1260:           cmdRegisterM.Caption = LANG_LICENSE_INFORMATION
1390:       Else
1400:           dnHelpPopupM.Caption = LANG_REGISTER
1410:           cmdRegisterM.Caption = LANG_REGISTER
1540:       End If
1550:   Else
1570:       cmdRegisterM.Visible = False
1700:   End If

1710:    Exit Sub
' A failing caption assignment stops the method here, so the remaining captions keep their old
' text.
L0:     subGlobalErrorHandler(Err, Erl, "Toolbar.Explorer.SetExplorerButtonsLicenseVisibility", "")
    End Sub

    ''' <summary>
    ''' explorer arrives as Object, so CurrentFolder is late-bound. Errors are swallowed so a
    ''' selection change never shows an error dialog.
    ''' </summary>
    Private Sub adxOutlookEvents_ExplorerSelectionChange(ByVal sender As System.Object, ByVal explorer As Object) Handles adxOutlookEvents.ExplorerSelectionChange
        ' Resume Next covers the whole handler, including any failure inside
        ' Explorer_Item_Selection_Change that escapes its own handler.
        On Error Resume Next
        ' Passes the explorer's current folder, which the Show methods need as a non-Nothing
        ' guard.
        Call Explorer_Item_Selection_Change(explorer.CurrentFolder)
        ' Clears any suppressed error so it cannot reach the next handler that checks Err.
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Skips the redraw when the newly selected item has the same non-empty EntryID as the last
    ''' one. For example, "ABC" then "ABC" exits early, but an unsaved item with an empty EntryID is
    ''' always redrawn. Otherwise, Nothing leads to HideAll, an Outlook.Selection with Count above 0
    ''' leads to ShowMultipleItemsMode, an empty Selection changes nothing, and any single item goes
    ''' to ShowFields. No EntryID is read from an Outlook.Selection, so it compares as "".
    ''' </summary>
    Private Sub Explorer_Item_Selection_Change(ByVal oufCurrentSelectFolder As Outlook.MAPIFolder)
10:     On Error GoTo L0

60:     Dim strEntryID As String = ""
70:     Dim strOldEntryID As String = ""

80:     On Error Resume Next
90:     If objSelectedItem IsNot Nothing Then
100:        strOldEntryID = objSelectedItem.EntryID
110:    End If
120:    objSelectedItem = GetCurrentSelectedItemExplorer(True)
130:    If objSelectedItem IsNot Nothing Then
140:        If Not TypeOf objSelectedItem Is Outlook.Selection Then
150:            strEntryID = objSelectedItem.EntryID
160:        End If
170:    End If
180:    If (strOldEntryID = strEntryID And strEntryID <> "") Then Exit Sub
190:    Err.Clear()
200:    On Error Resume Next
210:    If objSelectedItem Is Nothing Then
220:        Call HideAll(oufCurrentSelectFolder)
230:    ElseIf TypeOf objSelectedItem Is Outlook.Selection Then
240:        If objSelectedItem.Count > 0 Then
250:            Call ShowMultipleItemsMode(oufCurrentSelectFolder)
260:        End If
270:    Else
280:        Call ShowFields(objSelectedItem, oufCurrentSelectFolder)
290:    End If
300:    Exit Sub
' Reached only before the first Resume Next takes effect, because from there on errors continue in
' place.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.SelectionChange", "")
    End Sub

    ''' <summary>
    ''' Hides the four per-item Explorer buttons when nothing is selected. The check on the folder
    ''' makes it do nothing while no folder is known.
    ''' </summary>
    Private Sub HideAll(ByVal oufCurrentSelectFolder As Outlook.MAPIFolder)
10:     On Error GoTo L0
20:     If oufCurrentSelectFolder IsNot Nothing Then

30:         cmdUpdateM.Visible = False
40:         cmdUntagM.Visible = False
50:         cmdDeleteM.Visible = False
60:         cmdOpenInSharePointM.Visible = False
70:         TPOSExplorerMailGroup.Invalidate()
80:         TPOSExplorerMail.Invalidate()
90:     End If
100:    Exit Sub
' Errors while hiding are reported here with this method's name.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.HideAll", "")
    End Sub

    ''' <summary>
    ''' Has the same effect as HideAll, so a selection of several items shows none of the per-item
    ''' Update, Untag, Delete or Open buttons.
    ''' </summary>
    Private Sub ShowMultipleItemsMode(ByVal oufCurrentSelectFolder As Outlook.MAPIFolder)
10:     On Error GoTo L0

20:     If oufCurrentSelectFolder IsNot Nothing Then
30:         cmdUpdateM.Visible = False
40:         cmdUntagM.Visible = False
50:         cmdDeleteM.Visible = False
60:         cmdOpenInSharePointM.Visible = False
70:         TPOSExplorerMailGroup.Invalidate()
80:         TPOSExplorerMail.Invalidate()
90:     End If
100:    Exit Sub
' Errors while hiding are reported here with this method's name.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.ShowMultipleItemsMode", "")
    End Sub

    ''' <summary>
    ''' Sets the explorer group for one item. First, all explorer menus and per-item buttons are set
    ''' to blnEval, except Update and Withdraw, which only the settings show. An item counts as published only when its trimmed "SharePointItemID" field is
    ''' not empty. Otherwise the four per-item buttons are hidden. For a published item, captions
    ''' end in " #" plus the id, so an id of "42" gives LANG_UPDATE &amp; " #42". Tooltips replace
    ''' [ID], [X] and [Y] with the id, the list name and the site name. Each visibility is read into
    ''' a local before its caption is set and is then applied again. Nothing changes when the folder
    ''' or objTeamSettings is Nothing.
    ''' </summary>
    Private Sub ShowFields(ByVal ouiItem As Object, ByVal oufCurrentSelectFolder As Outlook.MAPIFolder)
        ' blnShow stays True, so every visibility test below depends only on blnEval and the two
        ' objTeamSettings flags. The Help and Register captions are reset from blnEval alone,
        ' without the enterprise check made in SetExplorerButtonsLicenseVisibility.
        ' strWithdrawText and strWithdrawToolTip stay empty unless
        ' intDeleteSharePointItemWhenOutlookItemIsDeleted is set, and in that case the Delete
        ' button is hidden too. GetTicketURLToEmbedToMail is called with the id, the site and the
        ' list, in that order.
        Dim blnShow As Boolean = True
10:     On Error GoTo L0
20:     If oufCurrentSelectFolder Is Nothing Then Exit Sub
30:     If objTeamSettings Is Nothing Then Exit Sub
40:     Dim strTicketID As String = ""
50:     Dim strTicketListName As String = ""
60:     Dim strTicketListTitleName As String = ""
70:
80:     Dim strUpdateText As String = ""
90:     Dim strWithdrawText As String = ""
100:    Dim strOpenInSharePointText As String = ""
110:    Dim strUpdateToolTip As String = ""
120:    Dim strResetToolTip As String = ""
130:    Dim strWithdrawToolTip As String = ""
140:    Dim strOpenInBrowserToolTip As String = ""
150:    Dim strResetUntagText As String = ""
160:    Dim blnUpdateVisible As Boolean = False
170:    Dim blnUntagVisible As Boolean = False
180:    Dim blnDeleteVisible As Boolean = False
190:    Dim blnOpenInSharePointVisible As Boolean = False
200:

210:    strTicketID = Trim(mRedemption.GetFieldValueFromItem(ouiItem, "SharePointItemID", Microsoft.VisualBasic.VariantType.String, False))
220:    dnAdminSettingsM.Visible = blnEval
230:    sepMail1.Visible = blnEval
240:    cmdUpdateM.Visible = False
250:    cmdDeleteM.Visible = False
260:    cmdUntagM.Visible = blnEval
270:    cmdOpenInSharePointM.Visible = blnEval
280:    dnPublishToM.Visible = blnEval
290:    dnPublishToFolderM.Visible = blnEval
300:    dnViewsM.Visible = blnEval
310:    If blnEval Then
320:        dnHelpPopupM.Caption = LANG_HELP
330:        cmdRegisterM.Caption = LANG_LICENSE_INFORMATION
340:    Else
350:        dnHelpPopupM.Caption = LANG_REGISTER
360:        cmdRegisterM.Caption = LANG_REGISTER
370:    End If
380:    If strTicketID <> "" Then
390:        strTicketListName = Trim(mRedemption.GetFieldValueFromItem(ouiItem, "SharePointList", Microsoft.VisualBasic.VariantType.String, False))
400:        strTicketListTitleName = Trim(mRedemption.GetFieldValueFromItem(ouiItem, "SharePointSite", Microsoft.VisualBasic.VariantType.String, False))
410:        Call GetTicketURLToEmbedToMail(strTicketID, strTicketListTitleName, strTicketListName)
420:        strUpdateText = LANG_UPDATE & " #" & strTicketID
430:        strUpdateToolTip = Replace$(Replace$(Replace$(LANG_UPDATE_ITEM_TOOLTIP, "[ID]", strTicketID), "[X]", strTicketListName), "[Y]", strTicketListTitleName)
440:        If objTeamSettings.intAllowUpdateToExistingSharePointItem Then
450:            cmdUpdateM.Visible = blnShow And blnEval
460:        End If
470:        blnUpdateVisible = cmdUpdateM.Visible
480:        strResetUntagText = LANG_RESET & " #" & strTicketID
490:        strResetToolTip = LANG_RESET_UNTAG_TOOLTIP
500:        cmdUntagM.Visible = blnShow And blnEval
510:        blnUntagVisible = cmdUntagM.Visible
520:        If objTeamSettings.intDeleteSharePointItemWhenOutlookItemIsDeleted Then
530:            strWithdrawText = LANG_WITHDRAW & " #" & strTicketID
540:            strWithdrawToolTip = Replace$(Replace$(Replace$(LANG_WITHDRAW_TOOLTIP, "[ID]", strTicketID), "[X]", strTicketListName), "[Y]", strTicketListTitleName)
550:            cmdDeleteM.Visible = blnShow And blnEval
560:        End If
570:        blnDeleteVisible = cmdDeleteM.Visible
580:        strOpenInSharePointText = LANG_OPEN & " #" & strTicketID
590:        strOpenInBrowserToolTip = Replace$(LANG_OPEN_TOOLTIP, "[ID]", strTicketID)
600:        cmdOpenInSharePointM.Visible = blnShow And blnEval
610:        blnOpenInSharePointVisible = cmdOpenInSharePointM.Visible

620:        cmdUpdateM.Caption = strUpdateText
630:        cmdUpdateM.SuperTip = strUpdateToolTip
640:        cmdUpdateM.Visible = blnUpdateVisible
650:        cmdUntagM.Caption = strResetUntagText
660:        cmdUntagM.SuperTip = strResetToolTip
670:        cmdUntagM.Visible = blnUntagVisible
680:        cmdDeleteM.Caption = strWithdrawText
690:        cmdDeleteM.SuperTip = strWithdrawToolTip
700:        cmdDeleteM.Visible = blnDeleteVisible
710:        cmdOpenInSharePointM.Caption = strOpenInSharePointText
720:        cmdOpenInSharePointM.SuperTip = strOpenInBrowserToolTip
730:        cmdOpenInSharePointM.Visible = blnOpenInSharePointVisible
740:        TPOSExplorerMail.Invalidate()
750:    Else
760:        cmdUpdateM.Visible = blnUpdateVisible
770:        cmdUntagM.Visible = blnUntagVisible
780:        cmdDeleteM.Visible = blnDeleteVisible
790:        cmdOpenInSharePointM.Visible = blnOpenInSharePointVisible
800:        TPOSExplorerMail.Invalidate()
810:    End If
820:    Exit Sub
' Field reads or ribbon updates that fail end here, leaving any buttons not yet updated in their
' previous state.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.ShowFields", "")
    End Sub

    ''' <summary>
    ''' Shows the Inspector tab for every new window, lets ShowFieldsInspector set the buttons for
    ''' the opened item, invalidates the tab and group, and then releases the item through
    ''' ReleaseCOM. MessageClass is read under Resume Next, so an item without it does not reach the
    ''' error handler.
    ''' </summary>
    Private Sub adxOutlookEvents_NewInspector(ByVal sender As System.Object, ByVal inspector As Object, ByVal folderName As String) Handles adxOutlookEvents.NewInspector
10:     On Error GoTo L0

20:
30:

40:     Dim olItem As Object = inspector.CurrentItem

50:     TPOSInspector.Visible = True
60:     If olItem IsNot Nothing Then

70:         Dim strIEntryID As String = olItem.EntryID
80:         On Error Resume Next
90:         Dim strMessageClass As String = UCase(olItem.MessageClass)
100:        Err.Clear()

1030:       Call ShowFieldsInspector(olItem)
1040:   End If

1070:   TPOSInspector.Invalidate()
1080:   TPOSInspectorGroup.Invalidate()

1090:   mRedemption.ReleaseCOM(olItem)
1100:   olItem = Nothing
1110:   Exit Sub
' A failure while reading the item's EntryID lands here, before ShowFieldsInspector runs.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.adxOutlookEvents_NewInspector", "")
    End Sub

    ''' <summary>
    ''' Refreshes the Inspector buttons only when the property being requested has PropertyType 0.
    ''' The item comes from the late-bound Context.currentitem of the window that owns the ribbon.
    ''' </summary>
    Private Sub TPOSInspectorGroup_PropertyChanging(ByVal sender As System.Object, ByVal e As AddinExpress.MSO.ADXRibbonPropertyChangingEventArgs) Handles TPOSInspectorGroup.PropertyChanging
10:     On Error GoTo L0
20:     If e.PropertyType = 0 Then
30:         Call ShowFieldsInspector(e.Context.currentitem)
40:     End If
50:     Exit Sub
' Errors from the late-bound Context access or from ShowFieldsInspector are reported here.
L0:     subGlobalErrorHandler(Err, Erl, "Toolbar.TPOSInspectorGroup_PropertyChanging", "")
    End Sub

    ''' <summary>
    ''' Mirrors ShowFields for the Inspector buttons, with three differences: the Publish To menu
    ''' depends on GetAllConfiguredSharePointListsCountForThisItem (based on the item, not on a
    ''' folder), there is no folder guard, and cmdRegisterI is part of the update. Captions get " #"
    ''' plus the trimmed "SharePointItemID". For example, an id of "7" gives LANG_OPEN &amp; " #7".
    ''' It exits when objTeamSettings or the item is Nothing.
    ''' </summary>
    Private Sub ShowFieldsInspector(ByVal ouiItem As Object)
        ' Stays True, so each visibility expression below equals blnEval or a settings flag
        ' combined with blnEval.
        Dim blnShow As Boolean = True
10:     On Error GoTo L0
20:     If objTeamSettings Is Nothing OrElse ouiItem Is Nothing Then Exit Sub
30:     Dim strTicketID As String = ""
40:     Dim strTicketListName As String = ""
50:     Dim strTicketListTitleName As String = ""
60:
70:     Dim strUpdateText As String = ""
80:     Dim strWithdrawText As String = ""
90:     Dim strOpenInSharePointText As String = ""
100:    Dim strUpdateToolTip As String = ""
110:    Dim strResetToolTip As String = ""
120:    Dim strWithdrawToolTip As String = ""
130:    Dim strOpenInBrowserToolTip As String = ""
140:    Dim strResetUntagText As String = ""
150:    Dim blnUpdateVisible As Boolean = False
160:    Dim blnUntagVisible As Boolean = False
170:    Dim blnDeleteVisible As Boolean = False
180:    Dim blnOpenInSharePointVisible As Boolean = False
190:

210:    Dim intTempCounter As Integer = 0

230:    intTempCounter = GetAllConfiguredSharePointListsCountForThisItem(ouiItem)
240:    If intTempCounter > 0 Then
250:        dnPublishTo.Visible = blnShow And blnEval
270:    Else
280:        dnPublishTo.Visible = False
300:    End If
430:    dnPublishTo.Invalidate()

480:    cmdUpdateI.Visible = False
490:    cmdUntagI.Visible = False
500:    cmdDeleteI.Visible = False
510:    cmdOpenInSharePointI.Visible = False
        ' Register is hidden before the item's fields are read and is decided again after the
        ' branch, so a failure in between leaves it hidden.
        cmdRegisterI.Visible = False
520:    strTicketID = Trim(mRedemption.GetFieldValueFromItem(ouiItem, "SharePointItemID", Microsoft.VisualBasic.VariantType.String, False))
530:    If strTicketID <> "" Then
540:        strTicketListName = Trim(mRedemption.GetFieldValueFromItem(ouiItem, "SharePointList", Microsoft.VisualBasic.VariantType.String, False))
550:        strTicketListTitleName = Trim(mRedemption.GetFieldValueFromItem(ouiItem, "SharePointSite", Microsoft.VisualBasic.VariantType.String, False))
560:        GetTicketURLToEmbedToMail(strTicketID, strTicketListTitleName, strTicketListName)
580:        strUpdateText = LANG_UPDATE & " #" & strTicketID
600:        strUpdateToolTip = Replace$(Replace$(Replace$(LANG_UPDATE_ITEM_TOOLTIP, "[ID]", strTicketID), "[X]", strTicketListName), "[Y]", strTicketListTitleName)
620:        If objTeamSettings.intAllowUpdateToExistingSharePointItem Then
630:            cmdUpdateI.Visible = blnShow And blnEval
640:        End If
650:        blnUpdateVisible = cmdUpdateI.Visible
660:        strResetUntagText = LANG_RESET & " #" & strTicketID
680:        strResetToolTip = LANG_RESET_UNTAG_TOOLTIP
700:        cmdUntagI.Visible = blnShow And blnEval
710:        blnUntagVisible = cmdUntagI.Visible
720:        If objTeamSettings.intDeleteSharePointItemWhenOutlookItemIsDeleted Then
730:            strWithdrawText = LANG_WITHDRAW & " #" & strTicketID
750:            strWithdrawToolTip = Replace$(Replace$(Replace$(LANG_WITHDRAW_TOOLTIP, "[ID]", strTicketID), "[X]", strTicketListName), "[Y]", strTicketListTitleName)
770:            cmdDeleteI.Visible = blnShow And blnEval
780:        End If
790:        blnDeleteVisible = cmdDeleteI.Visible
800:        strOpenInSharePointText = LANG_OPEN & " #" & strTicketID
820:        strOpenInBrowserToolTip = Replace$(LANG_OPEN_TOOLTIP, "[ID]", strTicketID)
840:        cmdOpenInSharePointI.Visible = blnShow And blnEval
850:        blnOpenInSharePointVisible = cmdOpenInSharePointI.Visible

860:        cmdUpdateI.Caption = strUpdateText
870:        cmdUpdateI.SuperTip = strUpdateToolTip
880:        cmdUpdateI.Visible = blnUpdateVisible
890:        cmdUntagI.Caption = strResetUntagText
900:        cmdUntagI.SuperTip = strResetToolTip
910:        cmdUntagI.Visible = blnUntagVisible
920:        cmdDeleteI.Caption = strWithdrawText
930:        cmdDeleteI.SuperTip = strWithdrawToolTip
940:        cmdDeleteI.Visible = blnDeleteVisible
950:        cmdOpenInSharePointI.Caption = strOpenInSharePointText
960:        cmdOpenInSharePointI.SuperTip = strOpenInBrowserToolTip
970:        cmdOpenInSharePointI.Visible = blnOpenInSharePointVisible
980:    End If
        ' "True And Not blnEval" is simply Not blnEval, so with blnEval True, as AddinInitialize
        ' sets it, the Register button stays hidden.
        cmdRegisterI.Visible = True And Not blnEval

990:    TPOSInspectorGroup.Invalidate()
1000:   TPOSInspector.Invalidate()

1010:   Exit Sub
' Errors are reported here and the group is not invalidated, so Office keeps the last state it
' drew.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.ShowFieldsInspector", "")
    End Sub

    ''' <summary>
    ''' Sets objSelectedItem to Nothing so the EntryID comparison in Explorer_Item_Selection_Change
    ''' cannot skip the redraw, reruns that logic for the active explorer's folder, and invalidates
    ''' the Explorer controls and, when present, the Inspector controls. Resume Next covers
    ''' everything, so a missing active explorer only skips the selection step.
    ''' </summary>
    Public Sub InvalidateRibbon()
10:     On Error Resume Next
20:     objSelectedItem = Nothing
30:     Call Explorer_Item_Selection_Change(oua.ActiveExplorer().CurrentFolder)
40:     dnPublishToM.Invalidate()
110:    TPOSExplorerMailGroup.Invalidate()
180:    TPOSExplorerMail.Invalidate()
250:    If TPOSInspectorGroup IsNot Nothing Then
260:        TPOSInspectorGroup.Invalidate()
270:    End If
280:    If TPOSInspector IsNot Nothing Then
290:        TPOSInspector.Invalidate()
300:    End If
330:    Err.Clear()
340:    Exit Sub
350:    subGlobalErrorHandler(Err, Erl, "Addin.InvalidateRibbon", "")
    End Sub

#Region "Show Properties"


    ''' <summary>
    ''' Another route to the same Show methods, given an explorer object. It uses Selection.Item(1),
    ''' the first entry of the 1-based Outlook collection, so a selection of several items is shown
    ''' as its first item. A sender that is not an Explorer fails the DirectCast before Resume Next
    ''' is in force and goes to the handler.
    ''' </summary>
    Private Sub Explorer_Selection_Show(ByVal objExplorerObject As Object)
10:     On Error GoTo L0

20:     Dim objExplorer As Outlook.Explorer = DirectCast(objExplorerObject, Outlook.Explorer)
30:     Dim olItem As Object = Nothing
40:     Dim oufCurrentSelectFolder As Outlook.MAPIFolder = Nothing
50:     On Error Resume Next
60:     If objExplorer IsNot Nothing Then
70:         oufCurrentSelectFolder = objExplorer.CurrentFolder
80:         If objExplorer.Selection.Count > 0 Then
90:             olItem = objExplorer.Selection.Item(1)
100:        End If
110:    End If

120:    If olItem Is Nothing Then
130:        Call HideAll(oufCurrentSelectFolder)
140:    ElseIf TypeOf olItem Is Outlook.Selection Then
150:        If olItem.Count > 0 Then
160:            Call ShowMultipleItemsMode(oufCurrentSelectFolder)
170:        End If
180:    Else
190:        Call ShowFields(olItem, oufCurrentSelectFolder)
200:    End If
210:    objExplorer = Nothing
220:    olItem = Nothing
230:    Err.Clear()

240:    Exit Sub
' Only the DirectCast can reach this label, because Resume Next is active for the rest of the
' method.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.Explorer_Selection_Show", "")
    End Sub

#End Region

#Region "Ribbon menu command for Explorer"

    ''' <summary>
    ''' Fills the Explorer Publish To menu. The strName prefix makes generated Ids such as
    ''' "cmdRibbonButtonSPListTPSEM1", different from those of the Inspector copy.
    ''' </summary>
    Private Sub dnPublishToM_OnCreate(ByVal sender As Object, ByVal e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs) Handles dnPublishToM.OnCreate
        ' blnExplorer True makes the builder take the folder from the active explorer and wire
        ' clicks to ExecuteListsExplorerRibbon.
        Call ListAllSPSitesInDropDownRibbon(e, "cmdRibbonButtonSPListTPSEM", dnPublishToM, True)
    End Sub

    ''' <summary>
    ''' Rebuilds a Publish To menu. It first finds the folder: in an Inspector, a saved item uses
    ''' its parent (or the parent's parent), and an unsaved one uses the default folder for its
    ''' type, for example Drafts for mail and post items. Folder-specific lists then get Ids strName
    ''' &amp; n and a GetKeyNameFolder key in SuperTip. Common lists follow with Id strName &amp; n
    ''' &amp; "Common" and a "*COMMON*" prefix on the key. With two folder lists and one common
    ''' list, the Ids are …1, …2 and …1Common, so none collide.
    ''' </summary>
    Private Sub ListAllSPSitesInDropDownRibbon(ByRef e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs, ByVal strName As String, ByRef dnDropDownMen As AddinExpress.MSO.ADXRibbonMenu, ByVal blnExplorer As Boolean)
10:     On Error GoTo L1
20:     Dim objRibbonButtonSPList As AddinExpress.MSO.ADXRibbonButton = Nothing
30:     Dim objSeparatorConfiguredLists As AddinExpress.MSO.ADXRibbonMenuSeparator = Nothing
40:
50:     Dim objOutlookListURI As SharePointPublisherHelperP.cConfiguredList
60:     Dim objConfiguredLists As SharePointPublisherHelperP.cConfiguredLists
70:     Dim intCounter As Integer = 0
80:     Dim intButtonCounter As Integer = 0
90:     Dim intFolderItemsLimitCount As Integer = 0
100:    Dim strKeyName As String
110:    Dim strSelectedOutlookFolderName As String = ""
120:    Dim oufCurrentSelectFolder As Outlook.MAPIFolder = Nothing
130:    Dim objApp As Object = Nothing
140:    Dim objExp As Object = Nothing
150:    e.Clear()
160:    If blnExplorer = False Then
170:        Dim objInsp As Object = Nothing
180:        On Error Resume Next
190:        objApp = oua.ActiveInspector
200:        objInsp = objApp.CurrentItem

210:        Err.Clear()
220:        If objInsp Is Nothing Then GoTo L0

230:        On Error Resume Next
240:        If objInsp.EntryID <> "" Then
250:            oufCurrentSelectFolder = objInsp.parent
260:            If oufCurrentSelectFolder Is Nothing Then
270:                oufCurrentSelectFolder = objInsp.parent.parent
280:            End If
290:        Else
300:            Dim olFFolder As Outlook.OlDefaultFolders
310:            If TypeOf objInsp Is Outlook.MailItem Or TypeOf objInsp Is Outlook.PostItem Then
320:                olFFolder = Outlook.OlDefaultFolders.olFolderDrafts
330:            ElseIf TypeOf objInsp Is Outlook.AppointmentItem Then
340:                olFFolder = Outlook.OlDefaultFolders.olFolderCalendar
350:            ElseIf TypeOf objInsp Is Outlook.TaskItem Then
360:                olFFolder = Outlook.OlDefaultFolders.olFolderTasks
370:            ElseIf TypeOf objInsp Is Outlook.JournalItem Then
380:                olFFolder = Outlook.OlDefaultFolders.olFolderJournal
390:            ElseIf TypeOf objInsp Is Outlook.ContactItem Then
400:                olFFolder = Outlook.OlDefaultFolders.olFolderContacts
410:            End If
420:            oufCurrentSelectFolder = ounCurrNameSpace.GetDefaultFolder(olFFolder)
430:        End If
440:        objInsp = Nothing
450:    Else
460:        On Error Resume Next
470:        objExp = oua.ActiveExplorer
480:        oufCurrentSelectFolder = objExp.CurrentFolder()
490:        Err.Clear()
500:    End If

510:    On Error GoTo L1
520:    If oufCurrentSelectFolder Is Nothing Then GoTo L0
530:    strSelectedOutlookFolderName = GetDefaultFolderTypeName(oufCurrentSelectFolder)

540:    objConfiguredLists = objTeamSettings.GetConfiguredListsForFolder(oufCurrentSelectFolder)
550:    If objConfiguredLists Is Nothing Then
560:        objConfiguredLists = New SharePointPublisherHelperP.cConfiguredLists
570:    End If
580:    If objConfiguredLists.DicList.Count > 0 Then
590:        For Each objOutlookListURI In objConfiguredLists.DicList.Values
600:            If objOutlookListURI Is Nothing Then Exit For
610:            intButtonCounter += 1
620:            If intButtonCounter = 1 Then
630:                objSeparatorConfiguredLists = New AddinExpress.MSO.ADXRibbonMenuSeparator(components)
640:                objSeparatorConfiguredLists.Id = "sepConfiguredListsFolder1" & strName
650:                objSeparatorConfiguredLists.Caption = LANG_DESTINATION_SHAREPOINT_LISTS_SPECIFIC_FOLDER
660:                e.AddControl(objSeparatorConfiguredLists)
670:            End If
680:            strKeyName = GetKeyNameFolder(objOutlookListURI.EntryID, objOutlookListURI.ListSiteURL, objOutlookListURI.ListName)
690:            objRibbonButtonSPList = New AddinExpress.MSO.ADXRibbonButton(components)

                'Configure the lists and the circumstances it should be chosen.
700:            With objRibbonButtonSPList
710:                .Caption = objOutlookListURI.ListName & " (" & objOutlookListURI.ListSiteURL & ")"
720:                .ImageMso = "AccessListCustom"
730:                .Id = strName & intButtonCounter
740:                .SuperTip = strKeyName
750:                .Description = Replace(Replace$(LANG_PUBLISH_ITEMS_TO_SHAREPOINT_TOOLTIP, "[X]", objOutlookListURI.ListName), "[Y]", objOutlookListURI.ListSiteURL)
760:            End With
                ' Explorer buttons go to ExecuteListsExplorerRibbon and Inspector buttons to
                ' ExecuteListsInspectorRibbon. Both reach ExecuteListsRibbon, which passes this
                ' same Explorer/Inspector flag to PublishItems_Ribbon.
                If blnExplorer Then
770:                AddHandler objRibbonButtonSPList.OnClick, AddressOf ExecuteListsExplorerRibbon
780:            Else
790:                AddHandler objRibbonButtonSPList.OnClick, AddressOf ExecuteListsInspectorRibbon
800:            End If
810:            e.AddControl(objRibbonButtonSPList)
820:        Next
830:    End If
840:    objConfiguredLists = Nothing

850:    On Error Resume Next
860:    Dim objCommonConfiguredLists As SharePointPublisherHelperP.cConfiguredLists = GetCommonConfiguredListsForThisOutlook(oufCurrentSelectFolder)
870:    Err.Clear()
880:    If objCommonConfiguredLists IsNot Nothing Then
890:        On Error GoTo L1
900:        If objCommonConfiguredLists.DicList.Count > 0 Then
910:            For Each objOutlookListURI In objCommonConfiguredLists.DicList.Values
920:                If objOutlookListURI Is Nothing Then Exit For

930:                If intFolderItemsLimitCount = 0 Then
940:                    objSeparatorConfiguredLists = New AddinExpress.MSO.ADXRibbonMenuSeparator(components)
950:                    objSeparatorConfiguredLists.Id = "sepConfiguredListsCommon1" & strName
960:                    objSeparatorConfiguredLists.Caption = Replace$(LANG_DESTINATION_SHAREPOINT_LISTS_FOR_TYPES, "[X]", strSelectedOutlookFolderName)
970:                    e.AddControl(objSeparatorConfiguredLists)
980:                End If

990:                intFolderItemsLimitCount = intFolderItemsLimitCount + 1

1000:               strKeyName = GetKeyName(objOutlookListURI.ListSiteURL, objOutlookListURI.ListName)

1010:               objRibbonButtonSPList = New AddinExpress.MSO.ADXRibbonButton(components)
                    'Configure the lists and the circumstances it should be chosen.
1020:               With objRibbonButtonSPList
1030:                   .Caption = "Common List - " & objOutlookListURI.ListName & " (" & objOutlookListURI.ListSiteURL & ")"
1040:                   .ImageMso = "AccessListCustom"
1050:                   .Id = strName & intFolderItemsLimitCount & "Common"
1060:                   .SuperTip = "*COMMON*" & strKeyName
1070:                   .Description = Replace(Replace$(LANG_PUBLISH_ITEMS_TO_SHAREPOINT_TOOLTIP, "[X]", objOutlookListURI.ListName), "[Y]", objOutlookListURI.ListSiteURL)
1080:               End With
                    ' Common-list buttons use the same two routes. Only their "*COMMON*" SuperTip
                    ' prefix tells them apart from folder-list buttons.
                    If blnExplorer Then
1090:                   AddHandler objRibbonButtonSPList.OnClick, AddressOf ExecuteListsExplorerRibbon
1100:               Else
1110:                   AddHandler objRibbonButtonSPList.OnClick, AddressOf ExecuteListsInspectorRibbon
1120:               End If
1130:               e.AddControl(objRibbonButtonSPList)
1140:           Next
1150:       End If
1160:   End If

1170:   intCounter = intFolderItemsLimitCount + intButtonCounter
1180:   If dnDropDownMen.Controls.Count > 0 Then
1190:       dnDropDownMen.Visible = True
1200:   Else
1210:       dnDropDownMen.Visible = False
1220:   End If
1230:   dnDropDownMen.Invalidate()

1240:   If intCounter > 0 Then
1250:       dnDropDownMen.Visible = True
1260:   Else
1270:       dnDropDownMen.Visible = False
1280:   End If
1290:   dnDropDownMen.Invalidate()
' Cleanup point reached on normal completion and by the early GoTo L0 when there is no Inspector
' item or no folder. The explorer and inspector references are released only when the Outlook
' version is above 14.
L0:

1310:   oufCurrentSelectFolder = Nothing
1320:   If intOutlookVersion > 14 Then Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(objApp)
1330:   objApp = Nothing
1340:   If intOutlookVersion > 14 Then Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(objExp)
1350:   objExp = Nothing
1360:   Exit Sub
' Errors while building the menu leave it with the controls added so far.
L1:     subGlobalErrorHandler(Err, Erl, "Toolbar.Explorer.ListAllSPSitesInDropDownRibbon", "")
    End Sub

    ''' <summary>
    ''' Click route for Explorer-built list buttons. It tells ExecuteListsRibbon the items come from
    ''' the Explorer side.
    ''' </summary>
    Private Sub ExecuteListsExplorerRibbon(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean)
        ' sender is the clicked button, whose SuperTip holds the target key.
        Call ExecuteListsRibbon(True, sender)
    End Sub

    ''' <summary>
    ''' Click route for Inspector-built list buttons. It passes False so publishing works on the
    ''' Inspector side.
    ''' </summary>
    Private Sub ExecuteListsInspectorRibbon(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean)
        ' Passes the sender on unchanged so ExecuteListsRibbon can read its SuperTip.
        Call ExecuteListsRibbon(False, sender)
    End Sub

    ''' <summary>
    ''' SuperTip is the payload, not just a tooltip: it holds the key built by GetKeyName or
    ''' GetKeyNameFolder, possibly with the "*COMMON*" and/or "*FOLDER*" prefixes, and it is passed
    ''' unchanged to PublishItems_Ribbon. Changing the SuperTip text for display would change what
    ''' gets published. An empty SuperTip or a sender that is not a button does nothing, because
    ''' every error is suppressed.
    ''' </summary>
    Private Sub ExecuteListsRibbon(ByVal blnExplorer As Boolean, ByVal sender As Object)
10:     On Error Resume Next
20:     Dim tmpSPListURL As String
30:     Dim objRBtnItem As AddinExpress.MSO.ADXRibbonButton = DirectCast(sender, AddinExpress.MSO.ADXRibbonButton)
40:     tmpSPListURL = objRBtnItem.SuperTip
50:     If tmpSPListURL <> "" Then
60:         Call PublishItems_Ribbon(blnExplorer, tmpSPListURL)
70:     End If
80:     Err.Clear()
90:     Exit Sub
100:    subGlobalErrorHandler(Err, Erl, "Addin.ExecuteListsRibbon", "")
    End Sub

    ''' <summary>
    ''' Opens the list mapping dialog with True, the mode used for the lists of the current folder.
    ''' </summary>
    Private Sub cmdAdminConfigureListsForFolderM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdAdminConfigureListsForFolderM.OnClick
10:     On Error GoTo L0
50:     Call subShowMappingDialog(True)
80:     Exit Sub
' Errors from the mapping dialog are reported here.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.cmdAdminConfigureListsForFolderM_OnClick", "")
    End Sub

    ''' <summary>
    ''' Same dialog with False, the mode behind the "Configure Common SharePoint Lists" button.
    ''' </summary>
    Private Sub cmdAdminConfigureCommonListsM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdAdminConfigureCommonListsM.OnClick
        ' No error handler here, so a failure propagates to the ribbon framework.
        Call subShowMappingDialog(False)
    End Sub

    ''' <summary>
    ''' Opens the advanced settings through showSettings.
    ''' </summary>
    Private Sub cmdAdminConfigureSettingsM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdAdminConfigureSettingsM.OnClick
        Call showSettings()
    End Sub

    ''' <summary>
    ''' Opens the automatic publishing dialog.
    ''' </summary>
    Private Sub cmdAutomationM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdAutomationM.OnClick
        Call subShowAutomationDialog()
    End Sub

    ''' <summary>
    ''' Explorer Update button. It shares UpdatePublishedItemToSharePoint with cmdUpdateI.
    ''' </summary>
    Private Sub cmdUpdateM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdUpdateM.OnClick
        Call UpdatePublishedItemToSharePoint()
    End Sub

    ''' <summary>
    ''' Explorer Delete button. It shares DeleteItems_Ribbon with the Inspector button, and the Show
    ''' methods show it only when intDeleteSharePointItemWhenOutlookItemIsDeleted is set.
    ''' </summary>
    Private Sub cmdDeleteM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdDeleteM.OnClick
        Call DeleteItems_Ribbon()
    End Sub

    ''' <summary>
    ''' Clears the published tags from the selected items, the action behind the Untag (LANG_RESET)
    ''' caption.
    ''' </summary>
    Private Sub cmdUntagM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdUntagM.OnClick
        Call subEmptyPublishedTagsFromOutlookItems()
    End Sub

    ''' <summary>
    ''' The "M" code is appended to the fixed view Ids, giving "cmdDefinedView1M" through
    ''' "cmdDefinedView4M", and ExecuteViewRibbon recognises these by their "cmdDefinedView" part.
    ''' </summary>
    Private Sub dnViewsM_OnCreate(ByVal sender As Object, ByVal e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs) Handles dnViewsM.OnCreate
        ' The strName prefix numbers the folder's own views, for example
        ' "cmdRibbonButtonViewsETPSM1".
        Call ListAllViewsInDropDownRibbon(e, "cmdRibbonButtonViewsETPSM", "M")
    End Sub

    ''' <summary>
    ''' Adds a header and four fixed view buttons whenever a folder is known, then each of the
    ''' folder's own views whose name is not a key in objViewList.dicList, under a second header
    ''' added before the first such view. For example, the third view that is not filtered out gets
    ''' Id strName &amp; 3. GetSelectedViewImage gives the check image to the button whose name
    ''' equals SelectedViewID. The button captions are the view names, which ExecuteViewRibbon reads
    ''' back.
    ''' </summary>
    Private Sub ListAllViewsInDropDownRibbon(ByVal e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs, ByVal strName As String, ByVal strCode As String)
10:     On Error GoTo L0
20:     Dim objView As Outlook.View = Nothing
30:     Dim intCounter As Integer = 0
40:     Dim oufCurrentSelectFolder As Outlook.MAPIFolder
50:     Dim objRibbonButtonView As AddinExpress.MSO.ADXRibbonButton = Nothing
        ' Late-bound handle on the active explorer, released at the end only when the Outlook
        ' version is above 14.
        Dim objApp As Object = Nothing
60:     Dim objRibbonButtonView1 As New AddinExpress.MSO.ADXRibbonButton
70:     Dim objRibbonButtonView2 As New AddinExpress.MSO.ADXRibbonButton
80:     Dim objRibbonButtonView3 As New AddinExpress.MSO.ADXRibbonButton
90:     Dim objRibbonButtonView4 As New AddinExpress.MSO.ADXRibbonButton
100:    Dim objSeparatorPublishFolder As AddinExpress.MSO.ADXRibbonMenuSeparator = Nothing
110:    e.Clear()

120:    On Error Resume Next
        ' Read under Resume Next, so with no active explorer the folder stays Nothing and the menu
        ' is left empty after e.Clear.
        objApp = oua.ActiveExplorer
130:    oufCurrentSelectFolder = objApp.CurrentFolder()
140:    Err.Clear()
150:    On Error GoTo L0

160:    If oufCurrentSelectFolder IsNot Nothing Then
170:        objSeparatorPublishFolder = New AddinExpress.MSO.ADXRibbonMenuSeparator(components)
180:        objSeparatorPublishFolder.Id = "sepViewFolder1" & strName
190:        objSeparatorPublishFolder.Caption = LANG_PUBLISHER_SPECIFIC_OUTLOOK_VIEWS
200:        e.AddControl(objSeparatorPublishFolder)

210:        With objRibbonButtonView1
220:            .Id = "cmdDefinedView1" & strCode
230:            .ImageMso = GetSelectedViewImage("Items with SharePoint ID")
240:            .Caption = "Items with SharePoint ID"
250:            AddHandler objRibbonButtonView1.OnClick, AddressOf ExecuteViewRibbon
260:            e.AddControl(objRibbonButtonView1)
270:        End With

280:        With objRibbonButtonView2
290:            .Id = "cmdDefinedView2" & strCode
300:            .ImageMso = GetSelectedViewImage("Items grouped by SharePoint List")
310:            .Caption = "Items grouped by SharePoint List"
320:            AddHandler objRibbonButtonView2.OnClick, AddressOf ExecuteViewRibbon
330:            e.AddControl(objRibbonButtonView2)
340:        End With

350:        With objRibbonButtonView3
360:            .Id = "cmdDefinedView3" & strCode
370:            .ImageMso = GetSelectedViewImage("Items grouped by SharePoint Site")
380:            .Caption = "Items grouped by SharePoint Site"
390:            AddHandler objRibbonButtonView3.OnClick, AddressOf ExecuteViewRibbon
400:            e.AddControl(objRibbonButtonView3)
410:        End With

420:        With objRibbonButtonView4
430:            .Id = "cmdDefinedView4" & strCode
440:            .ImageMso = GetSelectedViewImage("Items grouped by SharePoint Site and List")
450:            .Caption = "Items grouped by SharePoint Site and List"
460:            AddHandler objRibbonButtonView4.OnClick, AddressOf ExecuteViewRibbon
470:            e.AddControl(objRibbonButtonView4)
480:        End With

490:        For Each objView In oufCurrentSelectFolder.Views
500:            If objViewList.dicList.ContainsKey(objView.Name) = False Then
510:                intCounter = intCounter + 1
520:                If intCounter = 1 Then
530:                    objSeparatorPublishFolder = New AddinExpress.MSO.ADXRibbonMenuSeparator(components)
540:                    objSeparatorPublishFolder.Id = "sepViewFolder2" & strName
550:                    objSeparatorPublishFolder.Caption = LANG_FOLDER_SPECIFIC_OUTLOOK_VIEWS
560:                    e.AddControl(objSeparatorPublishFolder)
570:                End If
580:                objRibbonButtonView = New AddinExpress.MSO.ADXRibbonButton
590:                With objRibbonButtonView
600:                    .Id = strName & intCounter
610:                    .ImageMso = GetSelectedViewImage(objView.Name)
620:                    .Caption = objView.Name
630:                    AddHandler objRibbonButtonView.OnClick, AddressOf ExecuteViewRibbon
640:                    e.AddControl(objRibbonButtonView)
650:                End With
                End If
660:        Next
670:        objView = Nothing
680:    End If

690:    oufCurrentSelectFolder = Nothing
        ' Releases the explorer through ReleaseCOM only when the Outlook version is above 14, the
        ' same rule the other builders use.
        If intOutlookVersion > 14 Then Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(objApp)
        ' Drops the local reference on every path that reaches this point.
        objApp = Nothing

700:    Exit Sub
' Errors while listing views leave the menu with the buttons added so far.
L0:     subGlobalErrorHandler(Err, Erl, "Toolbar.Explorer.ListAllViewsInDropDownRibbon", "")
    End Sub

    ''' <summary>
    ''' The button caption is the view name. Ids containing "cmdDefinedView" go through LoadView,
    ''' while folder views are applied by setting the explorer's CurrentView to the name. Then every
    ''' button in dnViewsM loses its image, the clicked one gets "AcceptTask", and SelectedViewID is
    ''' updated so the next rebuild marks the same view.
    ''' </summary>
    Private Sub ExecuteViewRibbon(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean)
10:     On Error GoTo L0
20:     Dim objRBtnItem As AddinExpress.MSO.ADXRibbonButton = DirectCast(sender, AddinExpress.MSO.ADXRibbonButton)
30:     Dim dnViews As AddinExpress.MSO.ADXRibbonMenu = Nothing
40:     Dim objApp As Object = Nothing
50:     objApp = oua.ActiveExplorer
60:     Dim oufCurrentSelectFolder As Outlook.MAPIFolder = objApp.CurrentFolder()
70:     If oufCurrentSelectFolder IsNot Nothing Then
80:         dnViews = dnViewsM
90:         If dnViews IsNot Nothing Then
100:            If objRBtnItem IsNot Nothing Then
110:                Dim vn As String = objRBtnItem.Caption
120:                If InStr(objRBtnItem.Id, "cmdDefinedView") > 0 Then
130:                    Call LoadView(oufCurrentSelectFolder, vn)
140:                Else
150:                    objApp.CurrentView = vn
160:                End If
170:
180:                If dnViews.Controls.Count > 0 Then
                        ' Declared as Object so ImageMso can be set late-bound after the type
                        ' check.
                        Dim contControl As Object
190:                    For Each contControl In dnViews.Controls
200:                        If TypeOf contControl Is AddinExpress.MSO.ADXRibbonButton Then
210:                            contControl.ImageMso = ""
220:                        End If
230:                    Next
240:                End If
250:                objRBtnItem.ImageMso = "AcceptTask"
                    ' Stored so that GetSelectedViewImage and later rebuilds agree on which view
                    ' is checked.
                    SelectedViewID = vn
260:                dnViews.Invalidate()
270:            End If
280:        End If
        End If
290:    If intOutlookVersion > 14 Then Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(objApp)
300:    objApp = Nothing
310:    Exit Sub
' Errors here, such as no active explorer, skip the image update and the COM release.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.ExecuteViewRibbon", "")
    End Sub

    ''' <summary>
    ''' Returns "AcceptTask" only when ViewName equals a non-empty SelectedViewID, otherwise "". For
    ''' example, with SelectedViewID "Compact", "Compact" gets the check and "Single" does not. If
    ''' the error path runs, the function returns Nothing, the default for String.
    ''' </summary>
    Public Function GetSelectedViewImage(ByVal ViewName As String) As String
10:     On Error GoTo L0
20:     If ViewName = SelectedViewID And SelectedViewID <> "" Then
30:         GetSelectedViewImage = "AcceptTask"
40:     Else
50:         GetSelectedViewImage = ""
60:     End If
70:     Exit Function
' Comparing strings rarely fails, but any error is reported here and the function returns Nothing.
L0:     subGlobalErrorHandler(Err, Erl, "Addin.GetSelectedViewImage", "")
    End Function

    ''' <summary>
    ''' Explorer-only builder for publishing a whole folder. It follows
    ''' ListAllSPSitesInDropDownRibbon but prefixes the keys with "*FOLDER*" for folder lists and
    ''' "*COMMON**FOLDER*" for common lists. For example, key K becomes "*COMMON**FOLDER*K". It uses
    ''' the folder tooltip phrase and sets visibility only from Controls.Count. With no current
    ''' folder it exits before the explorer is released.
    ''' </summary>
    Private Sub ListAllSPSitesInDropDownRibbon_Folder(ByRef e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs, ByVal strName As String, ByRef dnDropDownMen As AddinExpress.MSO.ADXRibbonMenu)
10:     On Error GoTo L0
20:     Dim objRibbonButtonSPList As AddinExpress.MSO.ADXRibbonButton = Nothing
30:     Dim objSeparatorConfiguredLists As AddinExpress.MSO.ADXRibbonMenuSeparator = Nothing
40:
50:     Dim objOutlookListURI As SharePointPublisherHelperP.cConfiguredList
60:     Dim objConfiguredLists As SharePointPublisherHelperP.cConfiguredLists
70:     Dim intCounter As Integer = 0
80:     Dim intButtonCounter As Integer = 0
90:     Dim strKeyName As String
100:    Dim strSelectedOutlookFolderName As String = ""
110:    Dim oufCurrentSelectFolder As Outlook.MAPIFolder = Nothing
120:    Dim objExp As Object = Nothing
130:    e.Clear()
140:    On Error Resume Next
150:    objExp = oua.ActiveExplorer
160:    oufCurrentSelectFolder = objExp.CurrentFolder()
170:    Err.Clear()
180:    If oufCurrentSelectFolder Is Nothing Then Exit Sub
190:    strSelectedOutlookFolderName = GetDefaultFolderTypeName(oufCurrentSelectFolder)


200:    objConfiguredLists = objTeamSettings.GetConfiguredListsForFolder(oufCurrentSelectFolder)
210:    If objConfiguredLists Is Nothing Then
220:        objConfiguredLists = New SharePointPublisherHelperP.cConfiguredLists
230:    End If
240:    If objConfiguredLists.DicList.Count > 0 Then
250:        For Each objOutlookListURI In objConfiguredLists.DicList.Values
260:            If objOutlookListURI Is Nothing Then Exit For
270:            intButtonCounter += 1
280:            If intButtonCounter = 1 Then
290:                objSeparatorConfiguredLists = New AddinExpress.MSO.ADXRibbonMenuSeparator(components)
300:                objSeparatorConfiguredLists.Id = "sepConfiguredListsFolder1" & strName
310:                objSeparatorConfiguredLists.Caption = LANG_DESTINATION_SHAREPOINT_LISTS_SPECIFIC_FOLDER
320:                e.AddControl(objSeparatorConfiguredLists)
330:            End If
340:            strKeyName = GetKeyNameFolder(objOutlookListURI.EntryID, objOutlookListURI.ListSiteURL, objOutlookListURI.ListName)

350:            objRibbonButtonSPList = New AddinExpress.MSO.ADXRibbonButton(components)
                'Configure the lists and the circumstances it should be chosen.
360:            With objRibbonButtonSPList
370:                .Caption = objOutlookListURI.ListName & " (" & objOutlookListURI.ListSiteURL & ")"
380:                .ImageMso = "AccessListCustom"
390:                .Id = strName & intButtonCounter
400:                .SuperTip = "*FOLDER*" & strKeyName
410:                .Description = Replace(Replace$(LANG_PUBLISH_FOLDER_TO_SHAREPOINT_TOOLTIP, "[X]", objOutlookListURI.ListName), "[Y]", objOutlookListURI.ListSiteURL)
420:            End With
                ' Folder-list buttons go to ExecuteListsExplorerRibbon_Folder, and the "*FOLDER*"
                ' prefix in SuperTip carries the difference.
                AddHandler objRibbonButtonSPList.OnClick, AddressOf ExecuteListsExplorerRibbon_Folder
430:            e.AddControl(objRibbonButtonSPList)
440:        Next
450:    End If
460:    objConfiguredLists = Nothing


470:    On Error Resume Next
480:    Dim objCommonConfiguredLists As SharePointPublisherHelperP.cConfiguredLists = GetCommonConfiguredListsForThisOutlook(oufCurrentSelectFolder)
490:    Err.Clear()
500:    If objCommonConfiguredLists IsNot Nothing Then
510:        On Error GoTo L0
520:        If objCommonConfiguredLists.DicList.Count > 0 Then
530:            For Each objOutlookListURI In objCommonConfiguredLists.DicList.Values
540:                If objOutlookListURI Is Nothing Then Exit For

550:                If intCounter = 0 Then
560:                    objSeparatorConfiguredLists = New AddinExpress.MSO.ADXRibbonMenuSeparator(components)
570:                    objSeparatorConfiguredLists.Id = "sepConfiguredListsCommon1" & strName
580:                    objSeparatorConfiguredLists.Caption = Replace$(LANG_DESTINATION_SHAREPOINT_LISTS_FOR_TYPES, "[X]", strSelectedOutlookFolderName)
590:                    e.AddControl(objSeparatorConfiguredLists)
600:                End If

610:                intCounter = intCounter + 1

620:                strKeyName = GetKeyName(objOutlookListURI.ListSiteURL, objOutlookListURI.ListName)

630:                objRibbonButtonSPList = New AddinExpress.MSO.ADXRibbonButton(components)
                    'Configure the lists and the circumstances it should be chosen.
640:                With objRibbonButtonSPList
650:                    .Caption = "Common List - " & objOutlookListURI.ListName & " (" & objOutlookListURI.ListSiteURL & ")"
660:                    .ImageMso = "AccessListCustom"
670:                    .Id = strName & intCounter & "Common"
680:                    .SuperTip = "*COMMON**FOLDER*" & strKeyName
690:                    .Description = Replace(Replace$(LANG_PUBLISH_FOLDER_TO_SHAREPOINT_TOOLTIP, "[X]", objOutlookListURI.ListName), "[Y]", objOutlookListURI.ListSiteURL)
700:                End With
                    ' Common-list buttons use the same handler, and their "*COMMON**FOLDER*"
                    ' prefix marks both traits.
                    AddHandler objRibbonButtonSPList.OnClick, AddressOf ExecuteListsExplorerRibbon_Folder
710:                e.AddControl(objRibbonButtonSPList)
720:            Next
730:        End If
740:    End If
750:    If dnDropDownMen.Controls.Count > 0 Then
760:        dnDropDownMen.Visible = True
770:    Else
780:        dnDropDownMen.Visible = False
790:    End If
800:    dnDropDownMen.Invalidate()

820:    oufCurrentSelectFolder = Nothing
830:    If intOutlookVersion > 14 Then Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(objExp)
840:    objExp = Nothing

850:    Exit Sub
' Reports under the same routine name as ListAllSPSitesInDropDownRibbon, so the log alone does not
' tell which builder failed.
L0:     subGlobalErrorHandler(Err, Erl, "Toolbar.Explorer.ListAllSPSitesInDropDownRibbon", "")
    End Sub

    ''' <summary>
    ''' Behaves like ExecuteListsExplorerRibbon. Publishing the whole folder is told apart only by
    ''' the SuperTip prefix.
    ''' </summary>
    Private Sub ExecuteListsExplorerRibbon_Folder(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean)
        ' The Explorer flag is True because this menu exists only in the Explorer group.
        Call ExecuteListsRibbon(True, sender)
    End Sub

    ''' <summary>
    ''' Rebuilds the folder menu each time Office asks for its contents.
    ''' </summary>
    Private Sub dnPublishToFolderM_OnCreate(ByVal sender As Object, ByVal e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs) Handles dnPublishToFolderM.OnCreate
        ' The strName prefix keeps these Ids apart from the item-level Publish To menu.
        Call ListAllSPSitesInDropDownRibbon_Folder(e, "cmdRibbonButtonSPListTPSEMFolder", dnPublishToFolderM)
    End Sub

#End Region

    ''' <summary>
    ''' The Explorer and Inspector Open buttons share one routine, which works out the item itself.
    ''' </summary>
    Private Sub cmdOpenInSharePointM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdOpenInSharePointM.OnClick
        Call OpenTicketFromSharePointInWebBrowser()
    End Sub

    ''' <summary>
    ''' Inspector copy of Open, with the same action.
    ''' </summary>
    Private Sub cmdOpenInSharePointI_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdOpenInSharePointI.OnClick
        Call OpenTicketFromSharePointInWebBrowser()
    End Sub

    ''' <summary>
    ''' Ends the helper processes with subKillAllTITProcesses when Outlook quits. Every error is
    ''' suppressed so shutdown is not interrupted.
    ''' </summary>
    Private Sub adxOutlookEvents_Quit(ByVal sender As Object, ByVal e As System.EventArgs) Handles adxOutlookEvents.Quit
10:     On Error Resume Next
50:     Call subKillAllTITProcesses()
70:     Err.Clear()
80:     Exit Sub
90:     subGlobalErrorHandler(Err, Erl, "AddinModule.Outlook_Quit", "")
    End Sub

    ''' <summary>
    ''' Opens the help file.
    ''' </summary>
    Private Sub cmdHelpTopicsM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdHelpTopicsM.OnClick
        Call OpenHelpFile()
    End Sub


    ''' <summary>
    ''' One handler serves both the Explorer License Information/Register button and the Inspector
    ''' Register button.
    ''' </summary>
    Private Sub cmdRegisterM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdRegisterM.OnClick, cmdRegisterI.OnClick
        Call subLicenseInformation()
    End Sub

    ''' <summary>
    ''' Opens the product page through subVisitProductPage.
    ''' </summary>
    Private Sub cmdProductPageM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdProductPageM.OnClick
        Call subVisitProductPage()
    End Sub

    ''' <summary>
    ''' Shows the About dialog.
    ''' </summary>
    Private Sub cmdAboutM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdAboutM.OnClick
        Call showAboutDialog()
    End Sub

    ''' <summary>
    ''' Inspector Delete button. It runs the same DeleteItems_Ribbon as the Explorer button.
    ''' </summary>
    Private Sub cmdDeleteI_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdDeleteI.OnClick
        Call DeleteItems_Ribbon()
    End Sub

    ''' <summary>
    ''' Inspector Update button. It runs the same update routine as cmdUpdateM.
    ''' </summary>
    Private Sub cmdUpdateI_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdUpdateI.OnClick
        Call UpdatePublishedItemToSharePoint()
    End Sub

    ''' <summary>
    ''' Inspector Untag button. It runs the same routine as cmdUntagM.
    ''' </summary>
    Private Sub cmdUntagI_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdUntagI.OnClick
        Call subEmptyPublishedTagsFromOutlookItems()
    End Sub

    ''' <summary>
    ''' Builds the Inspector menu with blnExplorer False, so its folder comes from the open item and
    ''' its buttons use the Inspector click route.
    ''' </summary>
    Private Sub dnPublishToI_OnCreate(ByVal sender As Object, ByVal e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs) Handles dnPublishTo.OnCreate
        Call ListAllSPSitesInDropDownRibbon(e, "cmdRibbonButtonSPListI", dnPublishTo, False)
    End Sub

    ''' <summary>
    ''' Runs the upgrade check with the argument False.
    ''' </summary>
    Private Sub cmdCheckUpdateM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdCheckUpdateM.OnClick
        Call mUpgrade.subCheckUpgrade(False)
    End Sub


    ''' <summary>
    ''' For requests with PropertyType 0, reruns FolderSwitch on the active explorer's folder, so
    ''' the publish menus and captions are current when Office draws the tab. The explorer is
    ''' released only when the Outlook version is above 14.
    ''' </summary>
    Private Sub TPOSExplorerMail_PropertyChanging(ByVal sender As System.Object, ByVal e As AddinExpress.MSO.ADXRibbonPropertyChangingEventArgs) Handles TPOSExplorerMail.PropertyChanging
10:     On Error GoTo L0
20:
30:     Dim objApp As Object = Nothing
40:     If e.PropertyType = 0 Then
50:         Dim oufCurrentSelectFolder As Outlook.MAPIFolder
60:         On Error Resume Next
70:         objApp = oua.ActiveExplorer()
80:         oufCurrentSelectFolder = objApp.CurrentFolder
90:         Err.Clear()
100:        On Error GoTo L0
110:        If oufCurrentSelectFolder IsNot Nothing Then
120:            Call FolderSwitch(oufCurrentSelectFolder)
130:        End If

150:        oufCurrentSelectFolder = Nothing
160:        If intOutlookVersion > 14 Then Call SharePointPublisherHelperP.mRedemption.ReleaseCOM(objApp)
170:        objApp = Nothing
180:    End If
190:    Exit Sub
' Errors in FolderSwitch's callers or in the late-bound explorer access are reported here.
L0:     subGlobalErrorHandler(Err, Erl, "Toolbar.TPOSExplorerMail_PropertyChanging", "")
    End Sub

    ''' <summary>
    ''' Runs the support subscription check.
    ''' </summary>
    Private Sub cmdSupportSubscriptionM_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdSupportSubscriptionM.OnClick
        Call subCheckSupportSubscription()
    End Sub

    ''' <summary>
    ''' Clears the cached SharePoint credentials through subClearUserCredentials.
    ''' </summary>
    Private Sub cmdResetPassword_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles cmdResetPassword.OnClick
        Call subClearUserCredentials()
    End Sub

End Class
