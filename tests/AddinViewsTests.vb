Imports System.Net
Imports PeldeNor.SharePointPublisherAddinP
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Automatic publishing, the publisher views and the update check of the add-in.
''' </summary>
Public Class AddinViewsTests

    ''' <summary>
    ''' Help > Check Updates and the silent check at start-up, against a product site on this
    ''' machine that serves VersionInfo.txt (nothing served: the site can't be reached).
    ''' </summary>
    <Theory>
    <InlineData("99.0.0.0", False, "MessageBoxForm: PeldeNor SharePoint Publisher (Personal) Addin: A new version 99.0.0.0 is available")>
    <InlineData("99.0.0.0", True, "MessageBoxForm: PeldeNor SharePoint Publisher (Personal) Addin: A new version 99.0.0.0 is available")>
    <InlineData("0.1", False, "MessageBoxForm: PeldeNor SharePoint Publisher (Personal) Addin: You have the latest version")>
    <InlineData("0.1", True, Nothing)>
    <InlineData(Nothing, False, "MessageBoxForm: PeldeNor SharePoint Publisher (Personal) Addin: Unable to check for updates")>
    <InlineData(Nothing, True, Nothing)>
    Public Sub UpdateCheckOffersANewerVersionOnly(strServed As String, blnSilent As Boolean, strExpected As String)
        TestEnvironment.Reset()
        Dim intPort As Integer = New Random().Next(20000, 40000)
        mCommonCodes.WriteSettingToRegistry("", "ProductSiteURL", "http://localhost:" & intPort & "/")
        Using lsnSite As New HttpListener(), dlgSeen As New Dialogs(Function(frm) DialogResult.No)
            If strServed IsNot Nothing Then
                lsnSite.Prefixes.Add("http://localhost:" & intPort & "/")
                lsnSite.Start()
                lsnSite.BeginGetContext(Sub(ar)
                                            Dim ctx = lsnSite.EndGetContext(ar)
                                            Dim bytBody = Text.Encoding.UTF8.GetBytes(If(ctx.Request.Url.AbsolutePath = "/VersionInfo.txt", strServed & vbCrLf & "http://localhost/setup.msi", ""))
                                            ctx.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
                                            ctx.Response.Close()
                                        End Sub, Nothing)
            End If
            mUpgrade.subCheckUpgrade(blnSilent)
            If strExpected Is Nothing Then
                Assert.Empty(dlgSeen.Seen)
            Else
                Assert.StartsWith(strExpected, Assert.Single(dlgSeen.Seen))
            End If
        End Using
    End Sub

End Class
