Imports System.Threading
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace Framework

    Public Class ProcnasaTablesTests

        <Fact>
        Public Sub StepProgressTable_SelectByStepGivesTypedRows()
            Dim oTable As New StepProgressTableDataTable()
            For i As Integer = 1 To 3
                Dim oRow As StepProgressTableRow = oTable.NewStepProgressTableRow()
                oRow._Step = i
                oRow.StepDescription = "Paso " & i
                oTable.Rows.Add(oRow)
            Next
            Dim rR() As StepProgressTableRow = oTable.Select(String.Format("Step = {0}", 2), String.Empty, DataViewRowState.CurrentRows)
            Assert.Single(rR)
            rR(0).StepMessage = "ok"
            rR(0).StepResult = True
            Assert.Equal("Paso 2", rR(0).StepDescription)
            Assert.True(oTable(1).StepResult)
        End Sub

        <Fact>
        Public Sub BackgroundCallBack_RaisesEventsFromItsThread()
            Dim oCallBack As New CLS_BackgroundCallBack()
            Dim oSteps As New List(Of String)
            Dim oDone As New ManualResetEvent(False)
            AddHandler oCallBack.GralCallBack, Sub(sender, e)
                                                   SyncLock oSteps
                                                       oSteps.Add(e.Response.StepCustom & ":" & e.Response.StrValue)
                                                   End SyncLock
                                                   If e.Response.StepCustom = "PROCESS_END" Then oDone.Set()
                                               End Sub
            oCallBack.RunMethod(New Thread(Sub()
                                               oCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_START"})
                                               oCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_END", .StrValue = "x"})
                                           End Sub))
            Assert.True(oDone.WaitOne(5000))
            Assert.Equal({"PROCESS_START:", "PROCESS_END:x"}, oSteps.ToArray())
        End Sub

        <Fact>
        Public Sub BackgroundCallBack_AbortMarksCancelled()
            Dim oCallBack As New CLS_BackgroundCallBack()
            Dim oStarted As New ManualResetEvent(False)
            Dim oResult As String = Nothing
            Dim oDone As New ManualResetEvent(False)
            AddHandler oCallBack.GralCallBack, Sub(sender, e)
                                                   oResult = e.Response.StepCustom
                                                   oDone.Set()
                                               End Sub
            oCallBack.RunMethod(New Thread(Sub()
                                               Try
                                                   oStarted.Set()
                                                   Thread.Sleep(10000)
                                               Catch ex As Exception
                                                   If oCallBack.CancellationPending Then
                                                       oCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_CANCELED"})
                                                   End If
                                               End Try
                                           End Sub))
            Assert.True(oStarted.WaitOne(5000))
            oCallBack.Abort()
            Assert.True(oDone.WaitOne(5000))
            Assert.Equal("PROCESS_CANCELED", oResult)
        End Sub

    End Class

End Namespace
