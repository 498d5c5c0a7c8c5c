''' <summary>
''' The preview dialog of both reports: they set WebBrowser1.DocumentText to the report's HTML and
''' show it.
''' </summary>
Public Class ShowHTMLRpt
End Class
