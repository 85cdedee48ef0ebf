Option Explicit On
Option Strict Off

Imports Obtaza.SageLink.ObjectStore

''' <summary>
''' contains generic routines shared by the Stock and Sales Import Process Components
''' </summary>
Public MustInherit Class ServiceManagerBase

    ''' <summary>
    ''' Handlers run synchronously inside the Raise helpers below. Setting Cancel on
    ''' StartProcess, StepStart, ValidatingData, BeforeDataProcessing or DataProcessError makes
    ''' the helper throw OperationCanceledException. The other events cannot stop the run.
    ''' </summary>
    Public Event StartProcess(ByVal sender As Object, ByVal e As StartProcessEventArgs)
    Public Event StepStart(ByVal sender As Object, ByVal e As StepStartEventArgs)
    Public Event ValidatingData(ByVal sender As Object, ByVal e As ValidatingDataEventArgs)
    Public Event DataValidated(ByVal sender As Object, ByVal e As DataValidatedEventArgs)
    Public Event BeforeDataProcessing(ByVal sender As Object, ByVal e As BeforeDataProcessingEventArgs)
    Public Event AfterDataProcessing(ByVal sender As Object, ByVal e As AfterDataProcessingEventArgs)
    Public Event DataProcessError(ByVal sender As Object, ByVal e As DataProcessErrorEventArgs)
    Public Event StepEnd(ByVal sender As Object, ByVal e As StepEndEventArgs)
    Public Event EndProcess(ByVal sender As Object, ByVal e As EndProcessEventArgs)

    Protected _logFile As Obtaza.Diagnostics.XmlLogWriter
    Protected _processAsBatch As Boolean = True
    Protected _enableRaisingEvents As Boolean = True
    Protected _transactionMode As TransactionModeEnum = TransactionModeEnum.RequiresNew
    Private _enableLogging As Boolean

    ''' <summary>
    ''' Set this True only after a writer was passed to the constructor, because WriteLog calls
    ''' _logFile without checking it for Nothing.
    ''' </summary>
    Public Property EnableLogging() As Boolean
        Get
            Return _enableLogging
        End Get
        Set(ByVal value As Boolean)
            _enableLogging = value
        End Set
    End Property

    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Logging starts on only when a writer is supplied; passing Nothing leaves it off.
    ''' </summary>
    Public Sub New(ByVal log As Obtaza.Diagnostics.XmlLogWriter)
        _logFile = log
        _enableLogging = Not (_logFile Is Nothing)
    End Sub

    ''' <summary>
    ''' set to TRUE to process the whole input as a batch. Set to false otherwise
    ''' </summary>
    Public Property ProcessAsBatch() As Boolean
        Get
            Return _processAsBatch
        End Get
        Set(ByVal value As Boolean)
            _processAsBatch = value
        End Set
    End Property

    ''' <summary>
    ''' specifies the behaviour of the transaction scope (ie whether to use transaction or not and in case of transaction, which transaction mode)
    ''' </summary>
    Public Property TransactionMode() As TransactionModeEnum
        Get
            Return _transactionMode
        End Get
        Set(ByVal value As TransactionModeEnum)
            _transactionMode = value
        End Set
    End Property

    Public Property EnableRaisingEvents() As Boolean
        Get
            Return _enableRaisingEvents
        End Get
        Set(ByVal value As Boolean)
            _enableRaisingEvents = value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the record's number, so record 3 with "Bad code" is written as "Record# 3 : Bad
    ''' code". When logging is off the message is dropped silently.
    ''' </summary>
    Protected Sub WriteLog(ByVal datarecord As DataRecord, ByVal msg As String, ByVal type As Global.System.Diagnostics.EventLogEntryType)
        If _enableLogging Then _logFile.WriteEntry(String.Format("Record# {0} : {1}", datarecord.RecordNumber, msg), type)
    End Sub

    Protected Sub WriteLog(ByVal msg As String, ByVal type As Global.System.Diagnostics.EventLogEntryType)
        If _enableLogging Then _logFile.WriteEntry(msg, type)
    End Sub

    Protected Sub RaiseProcessStartEvent(ByVal processName As String, ByVal stepCount As Integer)
        ' With raising disabled no event is raised, so no handler can cancel and the run
        ' cannot be stopped this way.
        If EnableRaisingEvents Then
            Dim args As New StartProcessEventArgs(processName, stepCount)
            RaiseEvent StartProcess(Me, args)
            ' Cancellation surfaces as an exception so it unwinds the caller's processing
            ' loop. Callers catch OperationCanceledException to tell a cancel apart from a
            ' failure.
            If args.Cancel Then Throw New OperationCanceledException
        End If
    End Sub

    Protected Sub RaiseEndProcessEvent()
        If EnableRaisingEvents Then
            RaiseEvent EndProcess(Me, New EndProcessEventArgs)
        End If
    End Sub

    Protected Sub RaiseBeforeDataProcessingEvent(ByVal e As BeforeDataProcessingEventArgs)
        If EnableRaisingEvents Then
            RaiseEvent BeforeDataProcessing(Me, e)
            If e.Cancel Then Throw New OperationCanceledException
        End If
    End Sub

    Protected Sub RaiseAfterDataProcessingEvent(ByVal e As AfterDataProcessingEventArgs)
        If EnableRaisingEvents Then
            RaiseEvent AfterDataProcessing(Me, e)
        End If
    End Sub

    Protected Sub RaiseStepStartEvent(ByVal stepName As String, ByVal stepNo As Integer, ByVal recordCount As Integer)
        If EnableRaisingEvents Then
            Dim args As New StepStartEventArgs(stepName, stepNo, recordCount)
            RaiseEvent StepStart(Me, args)
            If args.Cancel Then Throw New OperationCanceledException
        End If
    End Sub

    ''' <summary>
    ''' StepEndEventArgs inherits Cancel, but it is not read here, so a step end cannot be
    ''' cancelled.
    ''' </summary>
    Protected Sub RaiseStepEndEvent(ByVal stepName As String, ByVal stepNo As Integer, ByVal recordCount As Integer, ByVal success As Boolean)
        If EnableRaisingEvents Then
            RaiseEvent StepEnd(Me, New StepEndEventArgs(stepName, stepNo, recordCount, success))
        End If
    End Sub

    Protected Sub RaiseDataProcessErrorEvent(ByVal sender As Object, ByVal e As DataProcessErrorEventArgs)
        If EnableRaisingEvents Then
            RaiseEvent DataProcessError(Me, e)
            ' A handler that cancels here turns one record's error into the end of the whole
            ' run.
            If e.Cancel Then Throw New OperationCanceledException
        End If
    End Sub

    Protected Sub RaiseValidatingDataEvent(ByVal sender As Object, ByVal e As ValidatingDataEventArgs)
        If EnableRaisingEvents Then
            RaiseEvent ValidatingData(Me, e)
            If e.Cancel Then Throw New OperationCanceledException
        End If
    End Sub

    Protected Sub RaiseDataValidatedEvent(ByVal sender As Object, ByVal e As DataValidatedEventArgs)
        If EnableRaisingEvents Then
            RaiseEvent DataValidated(Me, e)
        End If
    End Sub

End Class
