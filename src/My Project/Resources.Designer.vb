Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to My Project\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LibHisAlone() As String
            Get
                Return ResourceManager.GetString("LibHisAlone")
            End Get
        End Property

        Friend ReadOnly Property LibUserChoiceEv() As String
            Get
                Return ResourceManager.GetString("LibUserChoiceEv")
            End Get
        End Property

        Friend ReadOnly Property LibFileD() As String
            Get
                Return ResourceManager.GetString("LibFileD")
            End Get
        End Property

        Friend ReadOnly Property LibHisItem1() As String
            Get
                Return ResourceManager.GetString("LibHisItem1")
            End Get
        End Property

        Friend ReadOnly Property LibHisItem2() As String
            Get
                Return ResourceManager.GetString("LibHisItem2")
            End Get
        End Property

        Friend ReadOnly Property LibHisItem3() As String
            Get
                Return ResourceManager.GetString("LibHisItem3")
            End Get
        End Property

        Friend ReadOnly Property LibHistorySec() As String
            Get
                Return ResourceManager.GetString("LibHistorySec")
            End Get
        End Property

        Friend ReadOnly Property LibHisKeySetOpViewsCYV() As String
            Get
                Return ResourceManager.GetString("LibHisKeySetOpViewsCYV")
            End Get
        End Property

        Friend ReadOnly Property LibHisKeyAlsoImpGeo() As String
            Get
                Return ResourceManager.GetString("LibHisKeyAlsoImpGeo")
            End Get
        End Property

        Friend ReadOnly Property LibHisKeyDupTool() As String
            Get
                Return ResourceManager.GetString("LibHisKeyDupTool")
            End Get
        End Property

        Friend ReadOnly Property LibHisKeyIpGp() As String
            Get
                Return ResourceManager.GetString("LibHisKeyIpGp")
            End Get
        End Property

        Friend ReadOnly Property LibHisKeyCalSF() As String
            Get
                Return ResourceManager.GetString("LibHisKeyCalSF")
            End Get
        End Property

    End Module

End Namespace
