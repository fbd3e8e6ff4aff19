' Runs an operation again and again until it succeeds or a failure is judged final, with one
' RetryLogic instance per call holding the attempt count and a stopwatch started at construction.
' The shared Retry overloads create that instance and, on each exception, ask ShouldReThrow, which
' searches the inner-exception chain for one that IsNetworkException treats as transient for the
' chosen CallerType flags. Logger.Log uses the generic overload with FileContention to open its
' log file.
Imports System.IO

Public Class RetryLogic

    ''' <summary>
    ''' Flags, so both values can be combined; IsNetworkException tests each bit separately.
    ''' </summary>
    <Flags()>
    Enum CallerType
        WebService = 1
        FileContention = 2
    End Enum

    Private ReadOnly _callerType As CallerType
    Private ReadOnly _maxRetries As Integer
    Private _retryCount As Integer
    Private _retrySeconds As Long
    Private _operationTimer As New Stopwatch()


    Sub New(ByVal callerType As CallerType, ByVal maxRetries As Integer, ByVal retrySeconds As Long)
        _callerType = callerType
        _maxRetries = maxRetries
        _retrySeconds = retrySeconds
        _operationTimer.Start()
    End Sub

    ''' <summary>
    ''' A transient failure is retried while either budget remains: with maxRetries 3 and
    ''' retrySeconds 0, the fourth failure gives count 4 &gt; 3 and elapsed not below 0, so it
    ''' rethrows; with retrySeconds 60 it keeps going past the count until 60 seconds have passed
    ''' since construction.
    ''' </summary>
    Public Function ShouldReThrow(ByVal ex As Exception) As Boolean
        If IsNetworkException(ex) Then
            _retryCount += 1
            Dim retryInCount As Boolean = _retryCount <= _maxRetries
            Dim retryInTime As Boolean = _operationTimer.Elapsed.TotalSeconds < _retrySeconds
            If retryInCount OrElse retryInTime Then
                Return False
            End If
        ElseIf ex.InnerException IsNot Nothing Then
            Return ShouldReThrow(ex.InnerException)
        End If
        Return True
    End Function

    Private Function IsNetworkException(ByVal ex As Exception) As Boolean
        If (_callerType And CallerType.WebService) = CallerType.WebService AndAlso (TypeOf (ex) Is ServiceModel.EndpointNotFoundException _
            Or TypeOf (ex) Is TimeoutException Or TypeOf (ex) Is ServiceModel.CommunicationException) Then
            Return True
        End If
        ' TypeOf Is matches subclasses, so the exclusions drop missing-path and bad-file errors
        ' and leave other IOException cases, such as sharing violations, retried.
        If (_callerType And CallerType.FileContention) = CallerType.FileContention AndAlso TypeOf (ex) Is IOException _
            AndAlso TypeOf (ex) IsNot DirectoryNotFoundException And TypeOf (ex) IsNot EndOfStreamException And TypeOf (ex) IsNot FileNotFoundException And TypeOf (ex) IsNot FileLoadException And TypeOf (ex) IsNot PathTooLongException Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The seconds budget applies to every caller type. Throw rethrows with the original stack
    ''' trace.
    ''' </summary>
    Public Shared Sub Retry(ByVal op As Action, ByVal callerType As CallerType, ByVal maxRetries As Integer, ByVal retrySeconds As Long)
        Dim retryState As New RetryLogic(callerType, maxRetries, retrySeconds)

        Do
            Try
                op.Invoke()
                Exit Do
            Catch ex As Exception
                If retryState.ShouldReThrow(ex) Then Throw
            End Try
        Loop
    End Sub

    Public Shared Function Retry(Of T)(ByVal op As Func(Of T), ByVal callerType As CallerType, ByVal maxRetries As Integer, ByVal retrySeconds As Long) As T
        Dim result As T
        Dim retryState As New RetryLogic(callerType, maxRetries, retrySeconds)

        ' Attempts follow each other with no pause between them.
        Do
            Try
                result = op.Invoke()
                Exit Do
            Catch ex As Exception
                If retryState.ShouldReThrow(ex) Then Throw
            End Try
        Loop

        Return result
    End Function
End Class
