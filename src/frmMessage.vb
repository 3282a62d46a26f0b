''' <summary>
''' Window that appears once frmConnect has written the new device settings.
''' </summary>
Public Class frmMessage

End Class
