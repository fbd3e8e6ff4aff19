' Reads installation details of the capture and transformation products from the local machine
' registry. The capture values (ServerPath, ExePath, StationID, Thumbprint) come from one fixed
' key and throw ApplicationException when that key is missing. The version helpers instead return
' Nothing for a missing key. KCVersion reports the product version of a DLL found under the
' capture ExePath, while KTMVersion composes its text from a parent transformation key and its 4.0
' subkey. Both version properties turn any exception into its message text.
Imports Microsoft.Win32
Imports System.IO

Public Class AnalyticsEnvironment
    Private Const HklmRegRootAscent As String = "SOFTWARE\Galtarix Image Products\Ascent Capture\3.0"
    Private Const HklmRegRootKTM As String = "SOFTWARE\Galtarix\Transformation"
    ''' <summary>
    ''' CurrentVersion and GaltarixVersion are read from the parent key; VersionUpdate, ServicePack
    ''' and Patch are read from this subkey.
    ''' </summary>
    Private Const HklmRegRootKTM40 As String = "SOFTWARE\Galtarix\Transformation\4.0"

    Public Shared ReadOnly Property ServerPath() As String
        Get
            Return GetCaptureRegistryString("ServerPath")
        End Get
    End Property

    Public Shared ReadOnly Property ExePath() As String
        Get
            Return GetCaptureRegistryString("ExePath")
        End Get
    End Property

    Public Shared ReadOnly Property StationID() As String
        Get
            Return GetCaptureRegistryString("StationID")
        End Get
    End Property

    Public Shared ReadOnly Property Thumbprint() As Byte()
        Get
            Dim data As Object = GetCaptureRegistryValue("Thumbprint")
            ' Binary registry values come back as Byte(); any other type, including the "" default
            ' for a missing value, yields Nothing.
            If TypeOf data Is Byte() Then
                Return DirectCast(data, Byte())
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Shared ReadOnly Property KCVersion() As String
        Get
            Try
                ' ReadRegistryString gives Nothing for a missing key and "" for a missing value,
                ' so IsNullOrEmpty covers both cases.
                Dim ascentExePath = ReadRegistryString(HklmRegRootAscent, "ExePath")
                If String.IsNullOrEmpty(ascentExePath) Then
                    Return String.Empty
                End If

                ' If the DLL is absent, GetVersionInfo throws FileNotFoundException, which the
                ' Catch below turns into message text.
                Dim fvi = FileVersionInfo.GetVersionInfo(Path.Combine(ascentExePath, "Kacui30.dll"))
                Return fvi.ProductVersion
            Catch ex As Exception
                ' Callers can get error text in place of a version, so the result cannot be
                ' assumed to parse as a version.
                Return ex.Message
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tried in this order: GaltarixVersion as it stands, then CurrentVersion plus
    ''' VersionUpdate, then CurrentVersion plus service pack and patch. Errors come back as the
    ''' message text, not as an exception.
    ''' </summary>
    Public Shared ReadOnly Property KTMVersion() As String
        Get
            Try
                Dim customerDistributed = ReadTransformationRegistry("GaltarixVersion")
                If Not String.IsNullOrEmpty(customerDistributed) Then
                    Return customerDistributed
                End If

                Dim currentVersion = ReadTransformationRegistry("CurrentVersion")
                ' With no CurrentVersion, the 4.0 subkey is never read.
                If String.IsNullOrEmpty(currentVersion) Then
                    Return String.Empty
                End If

                Dim versionUpdate = Read40Registry("VersionUpdate")
                If Not String.IsNullOrEmpty(versionUpdate) Then
                    Return String.Format("{0} {1}", currentVersion, versionUpdate)
                End If

                ' If ServicePack is missing or not a DWORD, it becomes 0. For example,
                ' CurrentVersion "4.0", ServicePack 2 and no Patch give "4.0 2 " with a trailing
                ' space, because Nothing formats as empty.
                Dim servicePack As Integer = Read40RegistryInt("ServicePack")
                Dim patch As String = Read40Registry("Patch")
                Return String.Format("{0} {1} {2}", currentVersion, servicePack, patch)
            Catch ex As Exception
                Return ex.Message
            End Try
        End Get
    End Property

    Private Shared Function GetCaptureRegistryString(valueName As String) As String
        ' A missing value becomes "" through the GetValue default, but a binary value would format
        ' as its type name rather than its contents.
        Return GetCaptureRegistryValue(valueName).ToString()
    End Function

    Private Shared Function GetCaptureRegistryValue(valueName As String) As Object
        ' The key is opened read-only, and Using disposes it even when Return or Throw leaves the
        ' block.
        Using rootKey = Registry.LocalMachine.OpenSubKey(HklmRegRootAscent, False)
            If rootKey IsNot Nothing Then
                Return rootKey.GetValue(valueName, "")
            End If
            ' Unlike ReadRegistryObject, a missing capture key is treated as an error rather than
            ' as Nothing.
            Throw New ApplicationException("Galtarix Capture registry location not found")
        End Using
    End Function

    Private Shared Function ReadTransformationRegistry(valueName As String) As String
        Return ReadRegistryString(HklmRegRootKTM, valueName)
    End Function

    Private Shared Function Read40Registry(valueName As String) As String
        Return ReadRegistryString(HklmRegRootKTM40, valueName)
    End Function

    Private Shared Function Read40RegistryInt(valueName As String) As Integer
        Dim result = ReadRegistryObject(HklmRegRootKTM40, valueName)
        ' A DWORD value arrives boxed as Integer; a string value or the "" default fails this test
        ' and yields 0.
        If TypeOf result Is Integer Then
            Return CInt(result)
        End If

        Return 0
    End Function

    Private Shared Function ReadRegistryString(keyName As String, valueName As String) As String
        ' CStr(Nothing) is Nothing, so a missing key stays Nothing rather than becoming an empty
        ' string.
        Return CStr(ReadRegistryObject(keyName, valueName))
    End Function

    Private Shared Function ReadRegistryObject(keyName As String, valueName As String) As Object
        Using rootKey = Registry.LocalMachine.OpenSubKey(keyName, False)
            If rootKey IsNot Nothing Then
                ' The "" default separates a missing value ("") from a missing key (Nothing).
                Return rootKey.GetValue(valueName, "")
            End If

            Return Nothing
        End Using
    End Function
End Class
