' Stand-in for the capture host's SDK (site information): reads the site the host's installation
' wrote beside ServerPath in the capture registry key. It is not the host's own library.
Imports Microsoft.Win32

Namespace CaptureInfo

    Public Class CaptureInfo
        Private Const CaptureKey As String = "SOFTWARE\Galtarix Image Products\Ascent Capture\3.0"

        Public ReadOnly Property SiteID As String
            Get
                Return Setting("SiteID")
            End Get
        End Property

        Public ReadOnly Property SiteName As String
            Get
                Return Setting("SiteName")
            End Get
        End Property

        Private Shared Function Setting(name As String) As String
            Using key = Registry.LocalMachine.OpenSubKey(CaptureKey, False)
                Return If(key Is Nothing, "", CStr(key.GetValue(name, "")))
            End Using
        End Function
    End Class

End Namespace
