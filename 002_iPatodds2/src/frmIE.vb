''' <summary>
''' Holds WebBrowser1, whose current page the odds and entries readers parse.
''' </summary>
Public Class frmIE

End Class
