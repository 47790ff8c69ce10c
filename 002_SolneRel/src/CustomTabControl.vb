''' <summary>
''' The tab control of Form1's pages; it adds nothing to TabControl.
''' </summary>
Public Class CustomTabControl
    Inherits TabControl
End Class
