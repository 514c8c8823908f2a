' Loads and stores window size, window state and column widths for three dialogs through
' ReadSettingFromRegistry and WriteSettingToRegistry, keyed by the sections MappingUI,
' SPListDialogUI and SPSiteDialogUI. A caller runs a Read method, applies and updates the public
' fields, then runs the matching Save method. Every method uses On Error Resume Next, so a failed
' read leaves the field at its previous value and later settings are still processed. Err.Clear
' keeps a stale error from reaching the caller.
Imports System.Windows.Forms
Public Class cUISettings
    Public Sub New()
    End Sub


    ''' <summary>
    ''' One As clause makes all ten names Integer, so each read result is converted on assignment,
    ''' and each field is 0 until read.
    ''' </summary>
    Public SPListDialog_Width, SPListDialog_Height, _
        SPSiteDialog_Width, SPSiteDialog_Height, _
        MappingUI_OutlookFieldWidth, MappingUI_DataTypeWidth, MappingUI_SharePointFieldWidth, _
        MappingUI_WindowState, MappingUI_Width, MappingUI_Height As Integer

    ''' <summary>
    ''' Defaults used when absent are state 0, a size of 780 by 500, and column widths of 200, 120
    ''' and 200.
    ''' </summary>
    Public Sub ReadMappingUIValues()
10:     On Error Resume Next
20:     MappingUI_WindowState = ReadSettingFromRegistry("MappingUI", "WindowState", "0")
30:     MappingUI_Width = ReadSettingFromRegistry("MappingUI", "Width", "780")
40:     MappingUI_Height = ReadSettingFromRegistry("MappingUI", "Height", "500")

50:     MappingUI_OutlookFieldWidth = ReadSettingFromRegistry("MappingUI", "OutlookFieldWidth", "200")
60:     MappingUI_DataTypeWidth = ReadSettingFromRegistry("MappingUI", "DataTypeWidth", "120")
70:     MappingUI_SharePointFieldWidth = ReadSettingFromRegistry("MappingUI", "SharePointFieldWidth", "200")

80:     Err.Clear()
    End Sub

    Public Sub SaveMappingUIValues()
10:     On Error Resume Next
20:     WriteSettingToRegistry("MappingUI", "OutlookFieldWidth", MappingUI_OutlookFieldWidth)
30:     WriteSettingToRegistry("MappingUI", "DataTypeWidth", MappingUI_DataTypeWidth)
40:     WriteSettingToRegistry("MappingUI", "SharePointFieldWidth", MappingUI_SharePointFieldWidth)

50:     WriteSettingToRegistry("MappingUI", "WindowState", MappingUI_WindowState)
60:     WriteSettingToRegistry("MappingUI", "Width", MappingUI_Width)
70:     WriteSettingToRegistry("MappingUI", "Height", MappingUI_Height)

80:     Err.Clear()

90:
    End Sub

    ''' <summary>
    ''' Both dialog Read methods default to 550 by 500.
    ''' </summary>
    Public Sub ReadSPListDialogUIValues()
10:     On Error Resume Next
20:     SPListDialog_Width = ReadSettingFromRegistry("SPListDialogUI", "Width", "550")
30:     SPListDialog_Height = ReadSettingFromRegistry("SPListDialogUI", "Height", "500")

40:     Err.Clear()
    End Sub

    Public Sub SaveSPListDialogUIValues()
10:     On Error Resume Next
20:     WriteSettingToRegistry("SPListDialogUI", "Width", SPListDialog_Width)
30:     WriteSettingToRegistry("SPListDialogUI", "Height", SPListDialog_Height)

40:     Err.Clear()

50:
    End Sub

    Public Sub ReadSPSiteDialogUIValues()
10:     On Error Resume Next
20:     SPSiteDialog_Width = ReadSettingFromRegistry("SPSiteDialogUI", "Width", "550")
30:     SPSiteDialog_Height = ReadSettingFromRegistry("SPSiteDialogUI", "Height", "500")

40:     Err.Clear()
    End Sub

    Public Sub SaveSPSiteDialogUIValues()
10:     On Error Resume Next
20:     WriteSettingToRegistry("SPSiteDialogUI", "Width", SPSiteDialog_Width)
30:     WriteSettingToRegistry("SPSiteDialogUI", "Height", SPSiteDialog_Height)

40:     Err.Clear()

50:
    End Sub

End Class
