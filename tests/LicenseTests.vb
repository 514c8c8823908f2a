Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherAddinP
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' The add-in's licence: a 30-day trial from the first start, or the licence saved when it was
''' activated, and what the ribbon and the monitoring make of it.
''' </summary>
Public Class LicenseTests

    Public Sub New()
        TestEnvironment.Reset()
        AddinSession.SaveMailList("Reports")
    End Sub

    Private Shared Sub StartTrialDaysAgo(intDays As Integer)
        WriteSettingToRegistry("", "dtTrialStart", Format(Today.AddDays(-intDays), "yyyy-MM-dd"))
    End Sub

    ''' <summary>
    ''' The first start begins the trial; a start date that lies ahead leaves no days.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, 30, True)>
    <InlineData(29, 1, True)>
    <InlineData(30, 0, False)>
    <InlineData(-1, 0, False)>
    Public Sub TrialCountsThirtyDaysFromTheFirstStart(intStartedDaysAgo As Integer?, intDaysLeft As Integer, blnUsable As Boolean)
        If intStartedDaysAgo.HasValue Then StartTrialDaysAgo(intStartedDaysAgo.Value)

        subGetLicense()

        Assert.Equal({intDaysLeft, CInt(blnUsable), CInt(blnUsable)}, {intRemainingdays, CInt(blnEval), CInt(blnValidSession)})
        Assert.False(blnRegistered)
        If Not intStartedDaysAgo.HasValue Then Assert.Equal(Format(Today, "yyyy-MM-dd"), ReadSettingFromRegistry("", "dtTrialStart"))
    End Sub

    <Theory>
    <InlineData(0, True)>
    <InlineData(31, False)>
    Public Sub RibbonOffersTheAddinOnlyWhileItMayBeUsed(intStartedDaysAgo As Integer, blnUsable As Boolean)
        StartTrialDaysAgo(intStartedDaysAgo)
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim lstRibbon As List(Of String) = objSession.Ribbon(objSession.NewMail("Quarterly report"))

            Assert.Equal(blnUsable, lstRibbon.Contains(LANG_PUBLISH_TO))
            Assert.Equal(blnUsable, lstRibbon.Contains(LANG_PERSONAL_SETTINGS))
            Assert.Equal(If(blnUsable, LANG_LICENSE_INFORMATION, LANG_REGISTER), lstRibbon.Last(Function(s) s = LANG_LICENSE_INFORMATION Or s = LANG_REGISTER))
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' The temporary key that fLicense accepts without the server ends in "DX": it registers the
    ''' viewer only, so the ribbon withdraws the add-in and monitoring stops, now and at the next
    ''' start.
    ''' </summary>
    <Fact>
    Public Sub ViewerOnlyKeyActivatedInTheDialogWithdrawsTheAddin()
        Using objSession As New AddinSession, objDialogs As New Dialogs(AddressOf ActivateDemoKey)
            Assert.Contains(LANG_PUBLISH_TO, objSession.Ribbon())

            subLicenseInformation()

            Assert.Equal({"demo@peldenor.com", "DSDH023MBSDX"}, {ReadSettingFromRegistry("", "strRegisteredEmail"), ReadSettingFromRegistry("", "strLicensedKey")})
            Assert.False(blnValidSession)
            Assert.DoesNotContain(LANG_PUBLISH_TO, objSession.Ribbon())
            subGetLicense()
            Assert.False(blnEval)
        End Using
    End Sub

    Private Shared Function ActivateDemoKey(frmDialog As Form) As DialogResult
        frmDialog.Controls.Find("txtRegisteredEmail", True)(0).Text = "demo@peldenor.com"
        frmDialog.Controls.Find("txtCode", True)(0).Text = "DSDH023MBSDX"
        CType(frmDialog.Controls.Find("cmdActivate", True)(0), Button).PerformClick()
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' A licence applied in fLicense ("4") applies the licence state again: inside the trial the
    ''' ribbon offers the add-in and the folders saved for monitoring meanwhile are monitored.
    ''' </summary>
    <Fact>
    Public Sub LicenceAppliedInTheDialogAppliesTheStateAgain()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Assert.Null(colFolderMonitors)
            Dim strInbox As String = objSession.oufInbox.FolderPath
            objTeamSettings.objMonitoredFolderSettingsList.dicList.Add(strInbox, New cMonitoredFolderData With {.Active = 1, .FolderPath = strInbox,
                .SharePointList = CONST_COMMON_LIST & "Reports (" & AddinSession.SITE & ")", .objConfiguredList = objTeamSettings.objConfiguredListsMail.DicList.Values.First()})

            InterProcessMessages(4 & "|")

            Assert.Equal(1, colFolderMonitors.Count)
            Assert.Contains(LANG_PUBLISH_TO, objSession.Ribbon())
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

End Class
