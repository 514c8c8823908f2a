' Stands in for Outlook with Add-in Express as the add-in's host: makes the Outlook stand-in's
' Application, creates AddinModule and raises its start-up events, then runs the Windows Forms
' message loop and does on that thread what a user does in Outlook, one typed command a line
' (README.md lists them). It prints what it did.
Imports System.Threading
Imports AddinExpress.MSO
Imports Microsoft.Office.Interop

Module mHost

    Private ouaHost As Outlook.Application
    Private objAddin As ADXAddinModule
    Private objEvents As ADXOutlookAppEvents
    Private objUIThread As SynchronizationContext
    Private ReadOnly evtIdle As New AutoResetEvent(False)
    Private blnStarted As Boolean
    Private blnRunning As Boolean
    Private intDialogs As Integer
    Private blnQuit As Boolean
    ' The menu that the last "menu" command opened, until a click closes it.
    Private objOpenMenu As ADXRibbonMenu

    Sub Main()
        ouaHost = New Outlook.Application
        objAddin = New PeldeNor.SharePointPublisherAddinP.AddinModule
        objAddin.HostApplication = ouaHost
        objEvents = Components.OfType(Of ADXOutlookAppEvents)().First()
        objAddin.RaiseAddinInitialize()
        objAddin.RaiseOnRibbonBeforeCreate("Microsoft.Outlook.Explorer")
        objAddin.RaiseAddinStartupComplete()
        objUIThread = New WindowsFormsSynchronizationContext
        Console.WriteLine("started")
        AddHandler Application.Idle, Sub() If blnStarted AndAlso If(blnRunning, Dialogs() > 0, Dialogs() <= intDialogs) Then evtIdle.Set()
        Dim thrInput As New Thread(AddressOf ReadCommands) With {.IsBackground = True}
        thrInput.Start()
        Application.Run()
    End Sub

    ''' <summary>
    ''' Reads the commands and hands each to the UI thread, then waits until that thread is idle
    ''' again: the command is done, or it waits in a dialog that the next command can answer.
    ''' "wait" pauses the reading; the end of the input quits.
    ''' </summary>
    Private Sub ReadCommands()
        Dim strLine As String
        Do
            strLine = If(Console.ReadLine(), "quit")
            If Words(strLine).Length = 0 Then Continue Do
            If strLine.StartsWith("wait ") Then
                Thread.Sleep(CInt(Val(strLine.Substring(5)) * 1000))
            Else
                blnStarted = False
                evtIdle.Reset()
                objUIThread.Post(AddressOf Execute, strLine)
                evtIdle.WaitOne()
            End If
        Loop
    End Sub

    Private Sub Execute(objLine As Object)
        Dim strArgs() As String = Words(CStr(objLine))
        ' A command typed while another waits in a dialog runs inside that dialog; the one waiting
        ' goes on running once the dialog closes.
        Dim blnOuter As Boolean = blnRunning
        intDialogs = Dialogs()
        blnRunning = True
        blnStarted = True
        Console.WriteLine("> " & CStr(objLine))
        Try
            If strArgs(0) <> "quit" Then Redraw()
            Select Case strArgs(0)
                Case "folder"
                    ouaHost.ActiveExplorer.CurrentFolder = FindFolder(strArgs(1))
                    objEvents.RaiseExplorerFolderSwitch(ouaHost.ActiveExplorer)
                    Console.WriteLine("folder " & ouaHost.ActiveExplorer.CurrentFolder.FolderPath)
                Case "select"
                    Dim objExplorer As Object = ouaHost.ActiveExplorer
                    objExplorer.ClearSelection()
                    For Each strSubject As String In strArgs.Skip(1)
                        objExplorer.AddToSelection(FindItem(strSubject))
                    Next
                    objEvents.RaiseExplorerSelectionChange(objExplorer)
                    Console.WriteLine("selected " & objExplorer.Selection.Count)
                Case "open"
                    FindItem(strArgs(1)).Display()
                    objEvents.RaiseNewInspector(ouaHost.ActiveInspector, ouaHost.ActiveExplorer.CurrentFolder.Name)
                    Console.WriteLine("opened " & ouaHost.ActiveInspector.CurrentItem.Subject)
                Case "deliver"
                    Dim objFolder As Object = FindFolder(strArgs(1))
                    Dim objItem As Object = objFolder.Items.Add(strArgs(2))
                    objItem.Subject = strArgs(3)
                    For Each strField As String In strArgs.Skip(4)
                        Dim intAt As Integer = strField.IndexOf("="c)
                        If strField.StartsWith("Body=") Then
                            objItem.Body = strField.Substring(intAt + 1)
                        Else
                            objItem.UserProperties.Add(strField.Substring(0, intAt), Outlook.OlUserPropertyType.olText).Value = strField.Substring(intAt + 1)
                        End If
                    Next
                    objItem.Save()
                    Console.WriteLine("delivered " & strArgs(3) & " to " & objFolder.FolderPath)
                Case "menu"
                    objOpenMenu = FindControl(strArgs(1))
                    objOpenMenu.RaiseOnCreate()
                    Show(objOpenMenu.Controls, 1)
                Case "click"
                    Dim objButton As ADXRibbonButton = Nothing
                    If objOpenMenu IsNot Nothing Then objButton = FindControl(strArgs(1), objOpenMenu.Controls)
                    If objButton Is Nothing Then objButton = FindControl(strArgs(1))
                    objOpenMenu = Nothing
                    objButton.RaiseOnClick()
                    Console.WriteLine("clicked " & objButton.Caption)
                Case "ribbon"
                    Show(Tabs(), 0)
                Case "windows"
                    For Each frmOpen As Form In Application.OpenForms
                        If frmOpen.Visible Then Console.WriteLine("window " & frmOpen.GetType().Name & ": " & frmOpen.Text)
                    Next
                Case "answer"
                    Dim frmDialog As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Modal AndAlso f.Visible)
                    intDialogs -= 1
                    Console.WriteLine("answered " & frmDialog.Text & ": " & strArgs(1))
                    AllControls(frmDialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = strArgs(1)).PerformClick()
                Case "quit"
                    ' Ends the message loops, so the add-in's own threads finish before the process
                    ' does. Quitting inside a dialog closes it; the end of the input then ends the rest.
                    If Not blnQuit Then
                        blnQuit = True
                        objEvents.RaiseQuit()
                        objAddin.RaiseAddinFinalize()
                    End If
                    Application.Exit()
                Case Else
                    Console.WriteLine("unknown command")
            End Select
        Catch ex As Exception
            Console.WriteLine("failed: " & ex.Message)
        End Try
        blnRunning = blnOuter
    End Sub

    ''' <summary>
    ''' A line's words; a word with spaces is written in double quotes.
    ''' </summary>
    Private Function Words(strLine As String) As String()
        Using objParser As New FileIO.TextFieldParser(New IO.StringReader(strLine))
            objParser.Delimiters = {" "}
            objParser.HasFieldsEnclosedInQuotes = True
            Return If(objParser.ReadFields(), {}).Where(Function(s) s <> "").ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A folder by its FolderPath ("\\Store\Inbox\Sub") or by its path below the default store.
    ''' </summary>
    Private Function FindFolder(strPath As String) As Object
        Dim objFolder As Object = ouaHost.GetNamespace("MAPI")
        If Not strPath.StartsWith("\\") Then objFolder = objFolder.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Parent
        For Each strName As String In strPath.Split("\"c).Where(Function(s) s <> "")
            objFolder = objFolder.Folders(strName)
        Next
        Return objFolder
    End Function

    ''' <summary>
    ''' An item of the explorer's current folder, by its subject.
    ''' </summary>
    Private Function FindItem(strSubject As String) As Object
        For Each objItem As Object In ouaHost.ActiveExplorer.CurrentFolder.Items
            If objItem.Subject = strSubject Then Return objItem
        Next
        Throw New ArgumentException("no item " & strSubject)
    End Function

    Private Function Components() As IEnumerable
        Return objAddin.GetContainer().Components
    End Function

    Private Function IsExplorerRibbon(objControl As ADXRibbonControl) As Boolean
        Return (objControl.Ribbons And ADXRibbons.OutlookExplorer) <> 0
    End Function

    ''' <summary>
    ''' The tabs of the active window's ribbon.
    ''' </summary>
    Private Function Tabs() As List(Of ADXRibbonControl)
        Dim blnExplorer As Boolean = TypeName(ouaHost.ActiveWindow) <> "Inspector"
        Return Components.OfType(Of ADXRibbonTab)().Where(Function(t) IsExplorerRibbon(t) = blnExplorer).Cast(Of ADXRibbonControl)().ToList()
    End Function

    ''' <summary>
    ''' Office draws the ribbons again: the add-in is asked about each tab and group it invalidated,
    ''' with the window the ribbon belongs to. An inspector ribbon is drawn only while one is open.
    ''' </summary>
    Private Sub Redraw()
        For Each objContainer As ADXRibbonContainer In Components.OfType(Of ADXRibbonContainer)().Where(Function(c) Not TypeOf c Is ADXRibbonMenu).ToList()
            Dim objWindow As Object = If(IsExplorerRibbon(objContainer), CObj(ouaHost.ActiveExplorer), ouaHost.ActiveInspector)
            If objWindow IsNot Nothing Then objContainer.RaisePropertyChanging(objWindow)
        Next
    End Sub

    ''' <summary>
    ''' The visible control of the active window's ribbon with this caption, menus' entries included.
    ''' </summary>
    Private Function FindControl(strCaption As String, Optional colControls As List(Of ADXRibbonControl) = Nothing) As ADXRibbonControl
        For Each objControl As ADXRibbonControl In If(colControls, Tabs())
            If Not objControl.Visible Then Continue For
            If objControl.Caption = strCaption Then Return objControl
            If TypeOf objControl Is ADXRibbonContainer Then
                Dim objFound As ADXRibbonControl = FindControl(strCaption, CType(objControl, ADXRibbonContainer).Controls)
                If objFound IsNot Nothing Then Return objFound
            End If
        Next
        If colControls Is Nothing Then Throw New ArgumentException("no visible control " & strCaption)
        Return Nothing
    End Function

    ''' <summary>
    ''' Prints the visible controls, one a line, indented by depth: kind and caption.
    ''' </summary>
    Private Sub Show(colControls As List(Of ADXRibbonControl), intDepth As Integer)
        For Each objControl As ADXRibbonControl In colControls.Where(Function(c) c.Visible)
            Console.WriteLine(Space(intDepth) & objControl.GetType().Name.Replace("ADXRibbon", "").ToLower() & " " & objControl.Caption)
            If TypeOf objControl Is ADXRibbonContainer Then Show(CType(objControl, ADXRibbonContainer).Controls, intDepth + 1)
        Next
    End Sub

    ''' <summary>
    ''' The modal dialogs open now.
    ''' </summary>
    Private Function Dialogs() As Integer
        Return Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Modal AndAlso f.Visible)
    End Function

    Private Function AllControls(ctlParent As Control) As IEnumerable(Of Control)
        Return ctlParent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

End Module
