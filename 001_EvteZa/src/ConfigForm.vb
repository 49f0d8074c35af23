''' <summary>
''' Settings window of the plug-in. It holds no settings.
''' </summary>
Public Class ConfigForm
End Class
