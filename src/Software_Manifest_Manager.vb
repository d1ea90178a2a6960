Public Module Software_Manifest_Manager
    'The manifests fetched from the distribution server, Nothing until they arrive
    Public Console_Manifest As Manifest
    Public Integration_Manifest As Manifest
    'Where the manifests are fetched from (App.config)
    Public Console_Manifest_Url As String = System.Configuration.ConfigurationManager.AppSettings("Console_Manifest_Url")
    Public Integration_Manifest_Url As String = System.Configuration.ConfigurationManager.AppSettings("Integration_Manifest_Url")
    Public Class Manifest
        Public Property Version As String
        Public Property Package_Url As String
    End Class
End Module
