Imports Obtaza.SageLink
Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore
Imports Obtaza.SageLink.ObjectStore.SalesLedger

Namespace SageLink

    Public Class ServiceManagerBaseTests

        ''' <summary>
        ''' A posting service with no Sage behind it: it checks each record, logs the failures and
        ''' raises the base class's events around each record, as the Sage services do.
        ''' </summary>
        Private Class ZeroAmountService
            Inherits ServiceManagerBase

            Public Sub New(ByVal log As Obtaza.Diagnostics.XmlLogWriter)
                MyBase.New(log)
            End Sub

            Public Function ImportTransactions(ByVal records As DataRecordCollection) As Boolean
                RaiseProcessStartEvent("Import", records.Count)
                For Each record As TransactionRecord In records
                    RaiseValidatingDataEvent(Me, New ValidatingDataEventArgs(record))
                    If record.GoodsValue = 0 Then record.Exceptions.Add(New Exceptions.ZeroValueTransactionException(record.TransactionReference))
                    RaiseDataValidatedEvent(Me, New DataValidatedEventArgs(record))
                    RaiseBeforeDataProcessingEvent(New BeforeDataProcessingEventArgs(record))
                    If record.HasErrors Then WriteLog(record, record.GetExceptions, EventLogEntryType.Error)
                    RaiseAfterDataProcessingEvent(New AfterDataProcessingEventArgs(record))
                Next
                RaiseEndProcessEvent()
                Return Not records.HasErrors
            End Function
        End Class

        Private Function NewBatch() As DataRecordCollection
            Dim batch As New DataRecordCollection
            batch.Add(New TransactionRecord With {.TransactionReference = "INV1", .GoodsValue = 10D, .TransactionType = TransactionTypeEnum.SalesInvoice})
            batch.Add(New TransactionRecord With {.TransactionReference = "INV2", .GoodsValue = 0D, .TransactionType = TransactionTypeEnum.Invoice})
            Return batch
        End Function

        <Fact>
        Public Sub ImportTransactions_RaisesEventsInOrderAndKeepsErrorsOnTheInvalidRecord()
            Dim events As New List(Of String)
            Dim logFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
            Dim service As New ZeroAmountService(New Obtaza.Diagnostics.XmlLogWriter(logFile))
            AddHandler service.StartProcess, Sub(s, e) events.Add("Start")
            AddHandler service.DataValidated, Sub(s, e) events.Add("Validated" & e.DataRecord.RecordNumber & ":" & e.IsValid)
            AddHandler service.BeforeDataProcessing, Sub(s, e) events.Add("Before" & e.DataRecord.RecordNumber)
            AddHandler service.AfterDataProcessing, Sub(s, e) events.Add("After" & e.DataRecord.RecordNumber)
            AddHandler service.EndProcess, Sub(s, e) events.Add("End")
            Dim batch As DataRecordCollection = NewBatch()

            Assert.False(service.ImportTransactions(batch))

            Assert.Equal(New String() {"Start", "Validated1:True", "Before1", "After1", "Validated2:False", "Before2", "After2", "End"}, events)
            Assert.False(batch(0).HasErrors)
            Assert.EndsWith("Reference:INV2" & Environment.NewLine, batch(1).GetExceptions())
            Assert.Equal(1, batch.ErrorCount)
            Dim log As String = File.ReadAllText(logFile)
            File.Delete(logFile)
            Assert.Contains("Record# 2 : Zero value", log)
            Assert.DoesNotContain("Record# 1", log)
        End Sub

        <Fact>
        Public Sub ImportTransactions_CancelInBeforeDataProcessingStopsTheRun()
            Dim processed As New List(Of Integer)
            Dim ended As Boolean = False
            Dim service As New ZeroAmountService(Nothing)
            AddHandler service.BeforeDataProcessing, Sub(s, e) e.Cancel = True
            AddHandler service.AfterDataProcessing, Sub(s, e) processed.Add(e.DataRecord.RecordNumber)
            AddHandler service.EndProcess, Sub(s, e) ended = True

            Assert.Throws(Of OperationCanceledException)(Function() service.ImportTransactions(NewBatch()))

            Assert.Empty(processed)
            Assert.False(ended)
        End Sub

    End Class

End Namespace
