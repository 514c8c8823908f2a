Namespace My.Resources

    ''' <summary>
    ''' Reads the resources of LANG.resx: TPS is the phrase table that subReadPhrases loads, one
    ''' line per phrase, each the phrase's key and then its text in each language, separated by tabs.
    ''' </summary>
    Friend Module LANG

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PeldeNor.SharePointPublisherHelperP.LANG", GetType(LANG).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property TPS() As String
            Get
                Return ResourceManager.GetString("TPS")
            End Get
        End Property

    End Module

End Namespace
