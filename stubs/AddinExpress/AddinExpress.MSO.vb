' Stands in for Add-in Express (AddinExpress.MSO): the add-in module base class, the ribbon controls
' and the Outlook application events that AddinModule uses. Office's part (loading the add-in,
' drawing the ribbon, the user's clicks, Outlook's events) is played by the host program, which
' raises the events through the Raise... members below.
Imports Microsoft.Win32

Public Enum ADXOfficeHostApp
    ohaOutlook
End Enum

Public Enum ADXRibbonXControlSize
    Regular
    Large
End Enum

''' <summary>
''' The Office ribbons a control is shown on, as flags. The designer code sets them from numbers;
''' the bit named here is Outlook's explorer window, the others are its inspector windows.
''' </summary>
<Flags>
Public Enum ADXRibbons As Long
    OutlookExplorer = 16777216L
End Enum

''' <summary>
''' What Office hands to a ribbon callback; here every control is its own IRibbonControl.
''' </summary>
Public Interface IRibbonControl
End Interface

Public Class ADXRibbonPropertyChangingEventArgs
    Inherits EventArgs

    Public Sub New(intPropertyType As Integer, objContext As Object)
        PropertyType = intPropertyType
        Context = objContext
    End Sub

    ''' <summary>
    ''' Which property Office asks for; 0 when it asks again for a control that was invalidated.
    ''' </summary>
    Public ReadOnly Property PropertyType As Integer
    ''' <summary>
    ''' The Outlook window (Explorer or Inspector) whose ribbon is drawn.
    ''' </summary>
    Public ReadOnly Property Context As Object
End Class

''' <summary>
''' Fills a dynamic menu while it opens: Clear and AddControl act on the menu's Controls.
''' </summary>
Public Class ADXRibbonCreateMenuEventArgs
    Inherits EventArgs

    Private ReadOnly objMenu As ADXRibbonMenu

    Public Sub New(objMenu As ADXRibbonMenu)
        Me.objMenu = objMenu
    End Sub

    Public Sub Clear()
        objMenu.Controls.Clear()
    End Sub

    Public Sub AddControl(objControl As ADXRibbonControl)
        objMenu.Controls.Add(objControl)
    End Sub
End Class

''' <summary>
''' A ribbon control. Controls made with a container join it, so the host finds them there.
''' </summary>
Public MustInherit Class ADXRibbonControl
    Inherits Component
    Implements IRibbonControl

    Public Sub New()
    End Sub

    Public Sub New(objContainer As IContainer)
        objContainer.Add(Me)
    End Sub

    Public Property Id As String = ""
    Public Property Caption As String = ""
    Public Property Visible As Boolean = True
    Public Property ImageMso As String = ""
    Public Property ImageTransparentColor As System.Drawing.Color
    Public Property Ribbons As ADXRibbons
    Public Property Size As ADXRibbonXControlSize

    ''' <summary>
    ''' True from Invalidate until Office has drawn the control again.
    ''' </summary>
    Protected blnInvalidated As Boolean

    ''' <summary>
    ''' Tells Office to ask for the control's properties again when it next draws the ribbon.
    ''' </summary>
    Public Sub Invalidate()
        blnInvalidated = True
    End Sub
End Class

''' <summary>
''' A control that holds others: tab, group and menu.
''' </summary>
Public MustInherit Class ADXRibbonContainer
    Inherits ADXRibbonControl

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub

    Public ReadOnly Property Controls As New List(Of ADXRibbonControl)

    Public Event PropertyChanging(sender As Object, e As ADXRibbonPropertyChangingEventArgs)

    ''' <summary>
    ''' Office draws the control again after Invalidate: the add-in is asked for its properties.
    ''' </summary>
    Public Sub RaisePropertyChanging(objContext As Object)
        If Not blnInvalidated Then Exit Sub
        blnInvalidated = False
        RaiseEvent PropertyChanging(Me, New ADXRibbonPropertyChangingEventArgs(0, objContext))
    End Sub
End Class

Public Class ADXRibbonTab
    Inherits ADXRibbonContainer

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub
End Class

Public Class ADXRibbonGroup
    Inherits ADXRibbonContainer

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub
End Class

Public Class ADXRibbonMenu
    Inherits ADXRibbonContainer

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub

    ''' <summary>
    ''' A dynamic menu is filled by its OnCreate handlers each time it opens.
    ''' </summary>
    Public Property Dynamic As Boolean
    Public Property Image As Integer = -1
    Public Property ImageList As System.Windows.Forms.ImageList

    Public Event OnCreate(sender As Object, e As ADXRibbonCreateMenuEventArgs)

    ''' <summary>
    ''' The user opens the menu.
    ''' </summary>
    Public Sub RaiseOnCreate()
        If Dynamic Then RaiseEvent OnCreate(Me, New ADXRibbonCreateMenuEventArgs(Me))
    End Sub
End Class

Public Class ADXRibbonButton
    Inherits ADXRibbonControl

    Public Sub New()
    End Sub

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub

    Public Property SuperTip As String = ""
    Public Property Description As String = ""

    Public Event OnClick(sender As Object, control As IRibbonControl, pressed As Boolean)

    ''' <summary>
    ''' The user clicks the button; the button is both the sender and the control.
    ''' </summary>
    Public Sub RaiseOnClick()
        RaiseEvent OnClick(Me, Me, False)
    End Sub
End Class

Public Class ADXRibbonSeparator
    Inherits ADXRibbonControl

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub
End Class

Public Class ADXRibbonMenuSeparator
    Inherits ADXRibbonControl

    Public Sub New(objContainer As IContainer)
        MyBase.New(objContainer)
    End Sub
End Class

''' <summary>
''' Outlook's application, explorer and inspector events, handed on to the add-in.
''' </summary>
Public Class ADXOutlookAppEvents
    Inherits Component

    Public Sub New(objContainer As IContainer)
        objContainer.Add(Me)
    End Sub

    Public Event ExplorerFolderSwitch(sender As Object, explorer As Object)
    Public Event ExplorerSelectionChange(sender As Object, explorer As Object)
    Public Event NewInspector(sender As Object, inspector As Object, folderName As String)
    Public Event Quit(sender As Object, e As EventArgs)

    Public Sub RaiseExplorerFolderSwitch(objExplorer As Object)
        RaiseEvent ExplorerFolderSwitch(Me, objExplorer)
    End Sub

    Public Sub RaiseExplorerSelectionChange(objExplorer As Object)
        RaiseEvent ExplorerSelectionChange(Me, objExplorer)
    End Sub

    Public Sub RaiseNewInspector(objInspector As Object, strFolderName As String)
        RaiseEvent NewInspector(Me, objInspector, strFolderName)
    End Sub

    Public Sub RaiseQuit()
        RaiseEvent Quit(Me, EventArgs.Empty)
    End Sub
End Class

''' <summary>
''' The add-in module: the class Office creates and connects to its application object.
''' </summary>
Public MustInherit Class ADXAddinModule
    Inherits Component

    Private Const ADDINS_KEY As String = "Software\Microsoft\Office\Outlook\Addins\"

    Public Sub New()
        CurrentInstance = Me
    End Sub

    ''' <summary>
    ''' The module Office created last.
    ''' </summary>
    Public Shared Property CurrentInstance As ADXAddinModule

    ''' <summary>
    ''' Office's application object, given by the host when it connects the add-in.
    ''' </summary>
    Public Property HostApplication As Object
    Public Property AddinName As String = ""
    Public Property Description As String = ""
    Public Property DisplayAlerts As Boolean = True
    Public Property SupportedApps As ADXOfficeHostApp

    Public Event AddinInitialize(sender As Object, e As EventArgs)
    Public Event AddinStartupComplete(sender As Object, e As EventArgs)
    Public Event AddinFinalize(sender As Object, e As EventArgs)
    Public Event OnRibbonBeforeCreate(sender As Object, ribbonId As String)

    ''' <summary>
    ''' The container that holds the module's ribbon controls and event components.
    ''' </summary>
    Public MustOverride Function GetContainer() As IContainer

    ''' <summary>
    ''' The ribbon lives only while Office runs, so nothing is left behind to remove.
    ''' </summary>
    Public Overridable Sub UninstallControls()
    End Sub

    ''' <summary>
    ''' Registers the add-in for Outlook under its ProgId, loaded at start-up.
    ''' </summary>
    Public Shared Sub ADXRegister(t As Type)
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey(ADDINS_KEY & ProgIdOf(t))
            objKey.SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
        End Using
    End Sub

    Public Shared Sub ADXUnregister(t As Type)
        Registry.CurrentUser.DeleteSubKeyTree(ADDINS_KEY & ProgIdOf(t), False)
    End Sub

    Private Shared Function ProgIdOf(t As Type) As String
        Dim objProgId = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
        Return If(objProgId Is Nothing, t.FullName, objProgId.Value)
    End Function

    Public Sub RaiseAddinInitialize()
        RaiseEvent AddinInitialize(Me, EventArgs.Empty)
    End Sub

    Public Sub RaiseOnRibbonBeforeCreate(strRibbonId As String)
        RaiseEvent OnRibbonBeforeCreate(Me, strRibbonId)
    End Sub

    Public Sub RaiseAddinStartupComplete()
        RaiseEvent AddinStartupComplete(Me, EventArgs.Empty)
    End Sub

    Public Sub RaiseAddinFinalize()
        RaiseEvent AddinFinalize(Me, EventArgs.Empty)
    End Sub
End Class
