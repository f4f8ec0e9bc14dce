Namespace My.Resources

    ''' <summary>
    ''' The texts of Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("eaFormsFDConvertor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The warning shown before the main window, in RTF.
        ''' </summary>
        Friend ReadOnly Property Conversion_Warning() As String
            Get
                Return ResourceManager.GetString("Conversion_Warning")
            End Get
        End Property
    End Module
End Namespace
