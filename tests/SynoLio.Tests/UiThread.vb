''' <summary>
''' Runs test code on a thread of its own with a single-threaded apartment, as WinForms wants, and
''' hands any failure back to the test.
''' </summary>
Friend Module UiThread

    Friend Sub Run(ByVal actTest As Action)
        Dim exFailure As Exception = Nothing
        Dim thrUi As New Threading.Thread(Sub()
                                               Try
                                                   actTest()
                                               Catch ex As Exception
                                                   exFailure = ex
                                               End Try
                                           End Sub)
        thrUi.SetApartmentState(Threading.ApartmentState.STA)
        thrUi.Start()
        thrUi.Join()
        If exFailure IsNot Nothing Then
            Throw New Exception(exFailure.Message, exFailure)
        End If
    End Sub

End Module
