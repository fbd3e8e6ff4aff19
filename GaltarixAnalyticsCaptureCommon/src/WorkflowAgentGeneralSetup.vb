' Adds an Analytics menu entry to the admin host and opens the URL configuration dialog when that
' entry is clicked.
Imports Galtarix.Analytics.Capture.Common.CaptureInterface

Public Class WorkflowAgentGeneralSetup

    Public Sub New(adminApp As IAdminApp)
        adminApp.AddMenu("URL", "Configure URL", "MenuBar", "Analytics")
    End Sub

    ''' <summary>
    ''' The dialog opens only for a menu-click event whose argument text is "URL", the event text
    ''' registered in the constructor. Every event returns 0 and cancel is left unchanged.
    ''' </summary>
    Public Function ActionEvent(ByVal actionNumber As Integer, ByRef argument As Object, ByRef cancel As Integer, ByVal owner As IWin32Window) As Integer
        Select Case CType(actionNumber, KfxOcxEvent)

            Case KfxOcxEvent.KfxOcxEventMenuClicked

                If argument.ToString = "URL" Then
                    Using dlg = New ConfigureUrl()
                        dlg.ShowDialog(owner)
                    End Using

                End If

        End Select

        Return 0
    End Function

End Class
