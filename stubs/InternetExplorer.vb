' Stand-in for the browser that the company logo opens, compiled into RfTool.exe only off Windows:
' there is no Internet Explorer and no COM here, so CreateObject("InternetExplorer.Application")
' makes this class. Navigate writes the address that it is given to standard output.
<Runtime.InteropServices.ProgId("InternetExplorer.Application")>
Public Class InternetExplorer
    Public MenuBar As Boolean
    Public Visible As Boolean

    Public Sub Navigate(ByVal URL As String)
        Console.WriteLine(URL)
    End Sub
End Class
