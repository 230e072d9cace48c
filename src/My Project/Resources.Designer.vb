Namespace My.Resources

    ''' <summary>
    ''' The launcher's images, read from My Project/Resources.resx
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' The resource manager of the launcher's resources
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("StoreLauncher.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The header logo
        ''' </summary>
        Friend ReadOnly Property hdaplogo() As Bitmap
            Get
                Return CType(ResourceManager.GetObject("hdaplogo"), Bitmap)
            End Get
        End Property

        ''' <summary>
        ''' The wait animation shown while logging in
        ''' </summary>
        Friend ReadOnly Property wait_arrows() As Bitmap
            Get
                Return CType(ResourceManager.GetObject("wait_arrows"), Bitmap)
            End Get
        End Property
    End Module
End Namespace
