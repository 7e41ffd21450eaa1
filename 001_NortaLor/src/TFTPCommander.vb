''' <summary>
''' The type of DialogProgress's tftp field. No member of it is called.
''' </summary>
Public Class TFTPCommander
End Class
