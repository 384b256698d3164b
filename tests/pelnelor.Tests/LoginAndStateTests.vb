Imports System.Linq
Imports Xunit
Imports pelnelor

Public Class LoginAndStateTests

    ''' <summary>
    ''' The static constructor runs before any test in this class and points MAXEXCHSVR_DATA at
    ''' server-data.txt beside the test assembly, so the server reads the data the expected values
    ''' come from.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("MAXEXCHSVR_DATA",
            IO.Path.Combine(IO.Path.GetDirectoryName(GetType(LoginAndStateTests).Assembly.Location), "server-data.txt"))
    End Sub

    ' The password as frmLogin sends it: through the events component's Encrypt.
    Private Shared Function Encrypted(ByVal sPassword As String) As String
        Dim sOut As String = Nothing
        Dim events As New MaxExchEventsLib.MaxExchEvents
        events.Encrypt(sPassword, sOut)
        Return sOut
    End Function

    <Fact>
    Public Sub LoginWithTheEncryptedPasswordSetsTheLoginId()
        Using main As New frmMain
            ' Zeroing iLoginId first means the NotEqual check below can only pass if this LoginW
            ' call set it, not an earlier test.
            iLoginId = 0
            Assert.Equal(0, LoginW("TESTER", Encrypted("secret")))
            Assert.NotEqual(0, iLoginId)
            ' The server accepts the id in later calls.
            Assert.Equal(0, GetServerTypeW(0))
            ' After a good login, a wrong password gives 1 instead of 0.
            Assert.Equal(1, LoginW("TESTER", Encrypted("wrong")))
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithoutServerReportsNoResponse()
        ' maxE is put back in the Finally block so later tests in the same process still have a
        ' server object.
        Dim saved = maxE
        ' LogException shows a message box: a timer on this thread closes it.
        Dim closer As New Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    ' ToArray copies the list first, because closing a form
                                    ' changes OpenForms while it is being looped over.
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If f.Modal Then f.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            maxE = Nothing
            Assert.Equal(123321, LoginW("TESTER", Encrypted("secret")))
        Finally
            closer.Stop()
            maxE = saved
        End Try
    End Sub

    <Fact>
    Public Sub CurrentStateFromTheServerReachesTheMainWindow()
        Using main As New frmMain
            Assert.Equal(0, LoginW("TESTER", Encrypted("secret")))
            Assert.Equal(0, PauseW())
            ' PauseW has already updated iCurrentState and the window's label by the time it
            ' returns, so no message pumping is needed here.
            Assert.Equal(CURRENTSTATE_PAUSED, iCurrentState)
            Assert.Equal("Paused", main.lblState.Text)
            Assert.Equal(0, ResumeW())
            Assert.Equal(CURRENTSTATE_IDLE, iCurrentState)
            Assert.True(bServerReady)
        End Using
    End Sub
End Class
