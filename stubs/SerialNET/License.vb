' Stand-in for the SerialNET licence class that SynoLio's main form uses: the form sets a
' LicenseKey before it enables its serial port. This stand-in knows no valid key, so every Port
' refuses to open (Port.Enabled = True throws) until a test in the SynoLio.Tests assembly calls
' License.LiftRefusalForTest. No key, setting, file or environment variable lifts the refusal.

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SynoLio.Tests")>

Namespace SerialNET

    ''' <summary>
    ''' The SerialNET licence. The key is only stored: no key is valid for this stand-in.
    ''' </summary>
    Public Class License

        Private Shared m_blnRefusalLifted As Boolean
        Private m_strLicenseKey As String = ""

        ''' <summary>
        ''' The licence key. Stored only; no key is accepted.
        ''' </summary>
        Public Property LicenseKey As String
            Get
                Return m_strLicenseKey
            End Get
            Set(ByVal value As String)
                m_strLicenseKey = value
            End Set
        End Property

        ''' <summary>
        ''' Lets every Port in this process open from now on. Only the test assembly SynoLio.Tests
        ''' can call it.
        ''' </summary>
        Friend Shared Sub LiftRefusalForTest()
            m_blnRefusalLifted = True
        End Sub

        ''' <summary>
        ''' Throws a LicenseException saying that the SerialNET licence is not valid, unless
        ''' LiftRefusalForTest has been called.
        ''' </summary>
        ''' <param name="objPort">The port that is being enabled.</param>
        Friend Shared Sub CheckLicence(ByVal objPort As Port)
            If Not Volatile.Read(m_blnRefusalLifted) Then
                Throw New System.ComponentModel.LicenseException(GetType(Port), objPort,
                    "The SerialNET licence is not valid: no licence key is accepted, so the serial port was not opened.")
            End If
        End Sub

    End Class

End Namespace
