''' <summary>
''' The one thread, with a single-threaded apartment, on which the tests open every window, as
''' the program opens all of its windows on one thread.
''' </summary>
Friend Module UiThread

    Private ReadOnly m_colWork As New Concurrent.BlockingCollection(Of Action)
    Private m_thrUi As Threading.Thread

    ''' <summary>Starts actWork on the windows' thread; the task ends when actWork has.</summary>
    Friend Function Start(ByVal actWork As Action) As Threading.Tasks.Task
        SyncLock m_colWork
            If m_thrUi Is Nothing Then
                m_thrUi = New Threading.Thread(Sub()
                                                   For Each actNext As Action In m_colWork.GetConsumingEnumerable()
                                                       actNext()
                                                   Next
                                               End Sub)
                m_thrUi.IsBackground = True
                m_thrUi.SetApartmentState(Threading.ApartmentState.STA)
                m_thrUi.Start()
            End If
        End SyncLock
        Dim tcsDone As New Threading.Tasks.TaskCompletionSource(Of Boolean)
        m_colWork.Add(Sub()
                          Try
                              actWork()
                              tcsDone.SetResult(True)
                          Catch ex As Exception
                              tcsDone.SetException(ex)
                          End Try
                      End Sub)
        Return tcsDone.Task
    End Function

    ''' <summary>Runs actTest on the windows' thread and hands any failure back to the test.</summary>
    Friend Sub Run(ByVal actTest As Action)
        Start(actTest).GetAwaiter().GetResult()
    End Sub

End Module
