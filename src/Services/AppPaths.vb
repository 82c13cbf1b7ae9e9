Namespace Services

''' <summary>
''' Centralised application path resolver.
''' </summary>
Friend NotInheritable Class AppPaths
    ''' <summary>The folder where the executable is running (installation dir).</summary>
    Public Shared ReadOnly Property InstallDir As String
        Get
            ' Ends with a directory separator and may not be writable, so user data goes under
            ' WritableDir instead.
            Return AppContext.BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' Writable folder for user data - cache files, overlay, etc.
    ''' </summary>
    Public Shared ReadOnly Property WritableDir As String
        Get
            Dim appData = System.IO.Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                "WotStreamPlus")
            ' This does nothing if the folder already exists, so every read of the property also
            ' makes sure the folder is there.
            System.IO.Directory.CreateDirectory(appData)
            Return appData
        End Get
    End Property
End Class
End Namespace
