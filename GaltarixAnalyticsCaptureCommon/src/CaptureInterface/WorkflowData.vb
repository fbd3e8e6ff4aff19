' Wraps the workflow data object passed in. The constructor finds the batch class named by the
' runtime batch element and builds WorkflowBatchClass and WorkflowBatch from it, so both exist
' before any property is read. The other properties pass through to the wrapped object on each
' read, wrapping sites and modules in CaptureSite and CaptureModule. Two shared helpers read and
' write custom storage strings on setup and document elements for the other classes here.
Imports System.Collections.Generic
Imports System.Linq
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class WorkflowData
    Implements IWorkflowData

    Private ReadOnly _workflowData As IACWorkflowData2
    Private ReadOnly _batchClass As IWorkflowAgentBatchClass
    Private ReadOnly _batch As IBatch

    Public Sub New(ByVal workflowData As IACWorkflowData2)
        _workflowData = workflowData

        ' Only the first runtime and setup data elements, index 0, are used.
        Dim runtimeElement As IACDataElement2 = _workflowData.ExtractRuntimeACDataElement(0)
        Dim selectedBatchElement As IACDataElement2 = runtimeElement.FindChildElementByName(
                "Batch")
        Dim selectedBatchClassName As String = selectedBatchElement.Item("BatchClassName")

        Dim setupElement As IACDataElement2 = _workflowData.ExtractSetupACDataElement(0)
        Dim batchClassCollection As IACDataElementCollection2 = _
            setupElement.FindChildElementByName("BatchClasses").FindChildElementsByName("BatchClass")

        ' Every batch class is compared, so when several share the selected name the last one
        ' wins; when none matches, _batchClass stays Nothing and is passed to WorkflowBatch as
        ' Nothing.
        For i As Integer = 0 To batchClassCollection.Count - 1
            Dim batchClassElement = batchClassCollection.ElementAtOrDefault(i)
            If batchClassElement.Item("Name") = selectedBatchClassName Then
                _batchClass = New WorkflowBatchClass(batchClassElement, setupElement)
            End If
        Next

        ' For safety to avoid premature garbage collection of these setup com objects
        GC.KeepAlive(batchClassCollection)

        ' Built last because it needs the batch class found above.
        _batch = New WorkflowBatch(Me, selectedBatchElement, _batchClass)
    End Sub

    Public Function FeatureSupported(ByVal n As Integer) As Boolean Implements IWorkflowData.FeatureSupported
        ' The call is late-bound, so any failure, including the member being absent on the wrapped
        ' object, is reported as False rather than thrown.
        Try
            Return CBool(CallByName(_workflowData, "FeatureSupported", 
             CallType.Method, New Object() {n}))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Matches the recognition profile by exact, case-sensitive name and returns its OmrOptions
    ''' "Shape" value widened from Int16. A missing profile or missing OmrOptions gives Nothing, and
    ''' text outside the Int16 range throws OverflowException.
    ''' </summary>
    Private Function GetDefaultThreshold(ByVal recognitionProfileName As String, ByVal setupElement As IACDataElement2) As Nullable(Of Integer)
        Dim recognitionProfileCollection As IACDataElementCollection2 = setupElement.FindChildElementByName("RecognitionProfiles").FindChildElementsByName("RecognitionProfile")
        For Each recognitionProfileElement As IACDataElement2 In recognitionProfileCollection
            If recognitionProfileName.Equals(recognitionProfileElement.Item("Name")) Then
                Dim omrOptionsElement As IACDataElement2 = recognitionProfileElement.FindChildElementByName("OmrOptions")
                If omrOptionsElement Is Nothing Then
                    Return Nothing
                End If
                Return CInt(Convert.ToInt16(omrOptionsElement.Item("Shape")))
            End If
        Next
        Return Nothing
    End Function


    Public Property BatchCustomStorageString(ByVal name As String) As String Implements IWorkflowData.BatchCustomStorageString
        Get
            Return _workflowData.Item(name)
        End Get
        Set(ByVal value As String)
            _workflowData.Item(name) = value
        End Set
    End Property

    Public ReadOnly Property NextCaptureSite() As ICaptureSite _
        Implements IWorkflowData.NextCaptureSite
        Get
            ' A new CaptureSite is created on every read, so two reads give different objects.
            Dim site = _workflowData.NextSite
            Return New CaptureSite(site.Name, site.SiteGUID)
        End Get
    End Property

    Public ReadOnly Property NextCaptureModule() As ICaptureModule Implements IWorkflowData.NextCaptureModule
        Get
            Dim nextModule As IModule2 = _workflowData.NextModule
            ' When the next state is named "Error", the result is redirected to "Quality Control"
            ' with ID "qc.exe". For example, next module X in state "Error" gives qc.exe; a next
            ' module that already is qc.exe, or any other state, returns the next module itself.
            If _workflowData.NextState.Name = "Error" AndAlso nextModule.ID <> "qc.exe" Then
                Return New CaptureModule("Quality Control", "qc.exe")
            End If
            Return New CaptureModule(nextModule.Name, nextModule.ID)
        End Get
    End Property

    Public ReadOnly Property CurrentCaptureModule() As ICaptureModule _
        Implements IWorkflowData.CurrentCaptureModule

        Get
            Dim workflowModule = _workflowData.CurrentModule
            Return New CaptureModule(workflowModule.Name, workflowModule.ID)
        End Get
    End Property

    Public ReadOnly Property NextStateName() As String Implements IWorkflowData.NextStateName
        Get
            Return _workflowData.NextState.Name
        End Get
    End Property

    ReadOnly Property ErrorText() As String Implements IWorkflowData.ErrorText
        Get
            Return _workflowData.ErrorText
        End Get
    End Property


    Public ReadOnly Property Batch() As IBatch _
        Implements IWorkflowData.Batch
        Get
            Return _batch
        End Get
    End Property

    Public ReadOnly Property BatchClass() As IWorkflowAgentBatchClass _
        Implements IWorkflowData.BatchClass
        Get
            Return _batchClass
        End Get
    End Property

    Friend Shared Function GetCustomStorageStrings(ByVal parentElement As IACDataElement2, _
                                                   ByVal collectionName As String, ByVal elementName As String) As List(Of ICustomStorageString)
        ' Returns a fresh list on each call; each WorkflowCustomStorageString keeps its element
        ' and reads it live, so later edits to the element show through the list.
        Dim customStorageStringCollection As IACDataElementCollection2 = _
            parentElement.FindChildElementByName(collectionName).FindChildElementsByName(elementName)
        Dim customStorageStrings As New List(Of ICustomStorageString)
        For i As Integer = 0 To customStorageStringCollection.Count - 1
            Dim customStorageStringElement As IACDataElement2 = customStorageStringCollection.ElementAtOrDefault(i)
            customStorageStrings.Add(New WorkflowCustomStorageString(customStorageStringElement))
        Next

        ' For safety to avoid premature garbage collection of these setup com objects
        GC.KeepAlive(customStorageStringCollection)

        Return customStorageStrings
    End Function

    ''' <summary>
    ''' Finds the string by name under DocumentCustomStorageStrings, creating it with that Name when
    ''' absent. A Nothing strValue leaves Value unset, so such a call only ensures the entry exists.
    ''' The found or created element is returned.
    ''' </summary>
    Friend Shared Function SetDocCustomStorageString(ByVal documentElement As IACDataElement2, _
                                              ByVal strName As String, ByVal strValue As String)
        Dim strGrpElement As IACDataElement2
        Dim strElement As IACDataElement2

        strGrpElement = documentElement.FindChildElementByName("DocumentCustomStorageStrings")

        'Find string element with the specific name 
        strElement = strGrpElement.FindChildElementByAttribute("DocumentCustomStorageString", "Name", strName)

        If strElement Is Nothing Then
            'Create new string element 
            strElement = strGrpElement.CreateChildElement("DocumentCustomStorageString")
            strElement("Name") = strName
        End If

        If Not strValue Is Nothing Then
            strElement("Value") = strValue
        End If
        Return strElement
    End Function

End Class
End Namespace
