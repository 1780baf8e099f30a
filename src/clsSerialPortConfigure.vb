''' <summary>
''' Returns the machine's serial port names as an array, empty when there are none, by joining them
''' with commas and then splitting the result again.
''' </summary>
Public Class clsSerialPortConfigure
    Public Shared Function GetSerialPortNames() As String()
        Dim _Result As String = ""
        For Each Ports As String In My.Computer.Ports.SerialPortNames
            If String.IsNullOrEmpty(_Result) Then
                _Result = Ports
            Else
                _Result &= "," & Ports
            End If
        Next
        If String.IsNullOrEmpty(_Result) Then
            Return New String() {}
        End If
        Return Split(_Result, ",")
    End Function
End Class
