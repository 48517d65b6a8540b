Namespace Global.AudioResources

    ''' <summary>
    ''' The program's images, e-mail templates and the "tone" sound, from ImageResources.resx. The images
    ''' are blank placeholders (the LEDs plain red, green and amber).
    ''' </summary>
    Friend Module ImageResources

        ''' <summary>
        ''' Created on first use by the ResourceManager property and kept for the life of the
        ''' program.
        ''' </summary>
        Private _resourceManager As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' The base name must match the embedded resources name of ImageResources.resx; because the
        ''' getter builds the manager on demand, the bitmap initializers below can call it in
        ''' whatever order the fields are initialised.
        ''' </summary>
        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("AudioResources.ImageResources", GetType(ImageResources).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        ''' <summary>
        ''' GetObject returns Nothing for a name that is not in the resources, so the property is
        ''' then Nothing; an entry that is not a Bitmap makes CType throw.
        ''' </summary>
        Private Function Picture(name As String) As Bitmap
            Return CType(ResourceManager.GetObject(name), Bitmap)
        End Function

        ''' <summary>
        ''' Each bitmap is loaded once when the module is first used, and the same instance is
        ''' returned every time, so callers share it and must not dispose it.
        ''' </summary>
        Friend ReadOnly Property Settings As Bitmap = Picture("Settings")
        Friend ReadOnly Property Log As Bitmap = Picture("Log")
        Friend ReadOnly Property Add As Bitmap = Picture("Add")
        Friend ReadOnly Property StopButton As Bitmap = Picture("StopButton")
        Friend ReadOnly Property Copy As Bitmap = Picture("Copy")
        Friend ReadOnly Property Play As Bitmap = Picture("Play")
        Friend ReadOnly Property Delete As Bitmap = Picture("Delete")
        Friend ReadOnly Property Edit As Bitmap = Picture("Edit")
        Friend ReadOnly Property RedLED As Bitmap = Picture("RedLED")
        Friend ReadOnly Property GreenLED As Bitmap = Picture("GreenLED")
        Friend ReadOnly Property AmberLED As Bitmap = Picture("AmberLED")
        Friend ReadOnly Property AmberLED_Info As Bitmap = Picture("AmberLED_Info")
        Friend ReadOnly Property GreenLED_Music As Bitmap = Picture("GreenLED_Music")
        Friend ReadOnly Property DataStorage As Bitmap = Picture("DataStorage")
        Friend ReadOnly Property Radio As Bitmap = Picture("Radio")
        Friend ReadOnly Property NetLink As Bitmap = Picture("NetLink")
        Friend ReadOnly Property ic_chart As Bitmap = Picture("ic_chart")
        Friend ReadOnly Property RunCogs As Bitmap = Picture("RunCogs")

        ''' <summary>
        ''' The templates are looked up on every read instead of being cached, using the current UI
        ''' culture; a missing entry gives Nothing.
        ''' </summary>
        Friend ReadOnly Property EmailTemplate_Silence As String
            Get
                Return ResourceManager.GetString("EmailTemplate_Silence")
            End Get
        End Property

        Friend ReadOnly Property EmailTemplate_AudioReturned As String
            Get
                Return ResourceManager.GetString("EmailTemplate_AudioReturned")
            End Get
        End Property

        Friend ReadOnly Property EmailTemplate_Test As String
            Get
                Return ResourceManager.GetString("EmailTemplate_Test")
            End Get
        End Property

    End Module

End Namespace
