' Declares part of a Windows form class whose constructor builds the designer controls and whose
' Dispose frees the component container before the base form, with fields holding SharePoint list,
' mapping and Outlook item state.
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fMappings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block disposes the base form even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim objListFields As cSharePointFields
    Public objMappings As cMappings
    Public ConfigureListSetting As cConfiguredList
    Public tCaseListSiteURL As String
    Public tCaseListName As String
    Public tCaseListGUID As String
    Dim objFolder As Object = Nothing
    Private blnJustLoaded As Boolean = False
    Private objOutlookFields As cOutlookFields
    ''' <summary>
    ''' Uses the Outlook interop item-type enumeration imported above.
    ''' </summary>
    Private OutlookItemType As Outlook.OlItemType
End Class
