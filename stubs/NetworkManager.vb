' Stand-in for the controls' library's network panel, which can't be had. Its peer network is
' loopback-only: the peers are instances of the program on this machine, each bound by UDP to one
' port of a small fixed range, and a message goes to every port of that range.
Imports C4F.VistaP2P.Win.Chat

Namespace C4F.VistaP2P.Win.Network

    ''' <summary>
    ''' Joins a named chat network by binding a UDP socket on the loopback address to the first free
    ''' port from 47810 to 47817. It then sends each message to every port of that range, its own
    ''' included, as UTF-8 text made of the network name, user name and message joined by NUL
    ''' characters. A background thread hands datagrams whose network matches to the linked
    ''' ChatControl on the UI thread through BeginInvoke. Clicking Join again, or disposing, closes
    ''' the socket, which ends that thread's loop.
    ''' </summary>
    Public Class NetworkManager
        Inherits UserControl

        Private Const FirstPort As Integer = 47810
        Private Const LastPort As Integer = 47817

        Private ReadOnly userNameBox As New TextBox With {.Name = "UserNameBox", .Location = New Point(100, 15), .Width = 200}
        Private ReadOnly networkNameBox As New TextBox With {.Name = "NetworkNameBox", .Location = New Point(100, 45), .Width = 200}
        Private WithEvents joinButton As New Button With {.Name = "JoinButton", .Text = "Join", .Location = New Point(100, 75), .BackColor = Color.White}
        Private ReadOnly statusLabel As New Label With {.Name = "StatusLabel", .Location = New Point(15, 110), .Size = New Size(350, 60), .ForeColor = Color.White}
        Private client As UdpClient
        Private joinedNetwork, joinedUser As String
        Private chatControl As ChatControl

        Public Sub New()
            Controls.Add(New Label With {.Text = "User name:", .Location = New Point(15, 18), .AutoSize = True, .ForeColor = Color.White})
            Controls.Add(New Label With {.Text = "Network:", .Location = New Point(15, 48), .AutoSize = True, .ForeColor = Color.White})
            Controls.AddRange(New Control() {userNameBox, networkNameBox, joinButton, statusLabel})
        End Sub

        Public Property Chat As ChatControl
            Get
                Return chatControl
            End Get
            Set(ByVal value As ChatControl)
                chatControl = value
                If value IsNot Nothing Then value.Network = Me
            End Set
        End Property

        Public Property Audio As Object
        Public Property File As Object
        Public Property Picture As Object
        Public Property Video As Object
        Public Property ShadowVisible As Boolean

        Private Sub JoinButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles joinButton.Click
            If client IsNot Nothing Then
                LeaveNetwork()
                statusLabel.Text = "Left network """ & joinedNetwork & """."
                Return
            End If
            If userNameBox.Text.Trim() = "" Then
                statusLabel.Text = "Not joined: enter a user name first."
                Return
            End If
            For port As Integer = FirstPort To LastPort
                Try
                    ' Mono would let a second peer bind the same port: ask for the port alone.
                    client = New UdpClient(AddressFamily.InterNetwork)
                    client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, False)
                    client.Client.Bind(New IPEndPoint(IPAddress.Loopback, port))
                    Exit For
                Catch ex As SocketException
                    client.Close()
                    client = Nothing
                End Try
            Next
            If client Is Nothing Then
                statusLabel.Text = "Not joined: no free port from " & FirstPort & " to " & LastPort & "."
                Return
            End If
            joinedNetwork = networkNameBox.Text
            joinedUser = userNameBox.Text.Trim()
            Dim receiver As UdpClient = client, network As String = joinedNetwork
            Dim receiving As New Thread(Sub() ReceiveLoop(receiver, network)) With {.IsBackground = True}
            receiving.Start()
            joinButton.Text = "Leave"
            statusLabel.Text = "Joined network """ & joinedNetwork & """ as " & joinedUser & "."
        End Sub

        Private Sub LeaveNetwork()
            client.Close()
            client = Nothing
            joinButton.Text = "Join"
        End Sub

        ''' <summary>Sends the text to every peer of the joined network, this one included; False when not joined.</summary>
        Friend Function Send(ByVal text As String) As Boolean
            If client Is Nothing Then Return False
            Dim data As Byte() = Encoding.UTF8.GetBytes(joinedNetwork & ChrW(0) & joinedUser & ChrW(0) & text)
            For port As Integer = FirstPort To LastPort
                client.Send(data, data.Length, New IPEndPoint(IPAddress.Loopback, port))
            Next
            Return True
        End Function

        Private Sub ReceiveLoop(ByVal receiver As UdpClient, ByVal network As String)
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Try
                Do
                    Dim parts As String() = Encoding.UTF8.GetString(receiver.Receive(from)).Split(New Char() {ChrW(0)}, 3)
                    If parts.Length = 3 AndAlso parts(0) = network AndAlso chatControl IsNot Nothing Then
                        BeginInvoke(New Action(Of String, String)(AddressOf chatControl.Receive), parts(1), parts(2))
                    End If
                Loop
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            Catch ex As InvalidOperationException
            End Try
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso client IsNot Nothing Then LeaveNetwork()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
