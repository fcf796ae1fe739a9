''' <summary>
''' Drives Form1 as the program builds it, shown, through its boxes and buttons: the peers are
''' Form1 windows of this process on the loopback peer network.
''' </summary>
Public Class ChatTests

    ''' <summary>
    ''' Names of Form1's two panels; the control names Find then asks for are those the
    ''' NetworkManager and ChatControl constructors set.
    ''' </summary>
    Private Const Network As String = "NetworkManager1"
    Private Const Chat As String = "ChatControl1"

    Private Shared Function Open() As Form
        Dim form As New ChatRoom.Form1()
        ' The form is shown because Button.PerformClick raises Click only when the button can be
        ' selected, which needs it visible.
        form.Show()
        Return form
    End Function

    Private Shared Function Find(ByVal form As Form, ByVal panel As String, ByVal name As String) As Control
        ' The ControlCollection string indexer gives Nothing for an unknown name, so a wrong panel
        ' name fails here with a NullReferenceException.
        Return form.Controls(panel).Controls(name)
    End Function

    Private Shared Sub Join(ByVal form As Form, ByVal user As String, ByVal networkName As String)
        Find(form, Network, "UserNameBox").Text = user
        Find(form, Network, "NetworkNameBox").Text = networkName
        CType(Find(form, Network, "JoinButton"), Button).PerformClick()
    End Sub

    Private Shared Sub Send(ByVal form As Form, ByVal text As String)
        Find(form, Chat, "MessageBox").Text = text
        CType(Find(form, Chat, "SendButton"), Button).PerformClick()
    End Sub

    Private Shared Function History(ByVal form As Form) As String
        Return Find(form, Chat, "HistoryBox").Text
    End Function

    ''' <summary>Runs the forms' message loop until the text shows in the history, for five seconds at most.</summary>
    Private Shared Function Shows(ByVal form As Form, ByVal text As String) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(5)
        Do Until History(form).Contains(text) OrElse DateTime.Now > deadline
            ' Received messages reach the history only through BeginInvoke calls posted to this
            ' thread, which created the forms, so the loop must pump messages; the sleep keeps it
            ' from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return History(form).Contains(text)
    End Function

    <Fact>
    Public Sub TwoPeersJoinOneNetworkAndChatBothWays()
        ' A fresh network name makes ReceiveLoop drop datagrams from any other peers sharing the
        ' port range.
        Dim networkName As String = Guid.NewGuid().ToString()
        ' Disposing a form disposes its NetworkManager, which closes the socket and frees its port
        ' for the next test.
        Using alice As Form = Open(), bob As Form = Open()
            Join(alice, "alice", networkName)
            Join(bob, "bob", networkName)
            Assert.Equal("Leave", Find(alice, Network, "JoinButton").Text)
            Assert.Contains("as bob", Find(bob, Network, "StatusLabel").Text)

            ' Each peer sends to every port, its own included, so both histories should end up
            ' with both lines.
            Send(alice, "hello bob")
            Send(bob, "hi alice")
            Assert.Equal("", Find(bob, Chat, "MessageBox").Text)
            For Each form As Form In {alice, bob}
                Assert.True(Shows(form, "alice: hello bob") AndAlso Shows(form, "bob: hi alice"), History(form))
            Next

            CType(Find(alice, Network, "JoinButton"), Button).PerformClick()
            Assert.Equal("Join", Find(alice, Network, "JoinButton").Text)
            Send(alice, "after leaving")
            Assert.Contains("Not connected", History(alice))
        End Using
    End Sub

    <Fact>
    Public Sub NoNameNoJoinAndMessagesOutsideTheNetworkReachNobody()
        Dim networkName As String = Guid.NewGuid().ToString()
        Using peer As Form = Open(), stranger As Form = Open()
            Join(peer, "peer", networkName)
            Join(stranger, " ", networkName)
            Assert.Equal("Join", Find(stranger, Network, "JoinButton").Text)
            Assert.Contains("user name", Find(stranger, Network, "StatusLabel").Text)

            Send(stranger, "before joining")
            Assert.Contains("Not connected", History(stranger))

            ' The peer still gets this datagram on its port but drops it, since the network part
            ' differs.
            Join(stranger, "stranger", networkName & "-other")
            Send(stranger, "other network")
            Assert.True(Shows(stranger, "stranger: other network"), History(stranger))
            ' What reached the peer's port before its own later message has been shown by now.
            Send(peer, "last")
            Assert.True(Shows(peer, "peer: last"), History(peer))
            Assert.DoesNotContain("before joining", History(peer))
            Assert.DoesNotContain("other network", History(peer))
        End Using
    End Sub
End Class
