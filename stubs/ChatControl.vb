' Stand-in for the controls' library's chat panel, which can't be had. It sends through the
' NetworkManager whose Chat it is, and shows what that manager hands it.
Imports C4F.VistaP2P.Win.Network

Namespace C4F.VistaP2P.Win.Chat

    Public Class ChatControl
        Inherits UserControl

        Private ReadOnly historyBox As New TextBox With {.Name = "HistoryBox", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Location = New Point(10, 10), .Size = New Size(375, 240)}
        Private ReadOnly messageBox As New TextBox With {.Name = "MessageBox", .Location = New Point(10, 262), .Width = 290}
        Private WithEvents sendButton As New Button With {.Name = "SendButton", .Text = "Send", .Location = New Point(310, 260), .BackColor = Color.White}

        ''' <summary>The manager that sends for this panel, set by NetworkManager.Chat.</summary>
        Friend Network As NetworkManager

        Public Sub New()
            Controls.AddRange(New Control() {historyBox, messageBox, sendButton})
        End Sub

        Private Sub SendButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles sendButton.Click
            If messageBox.Text = "" Then Return
            If Network Is Nothing OrElse Not Network.Send(messageBox.Text) Then
                historyBox.AppendText("Not connected: join a network first." & Environment.NewLine)
                Return
            End If
            messageBox.Clear()
        End Sub

        Friend Sub Receive(ByVal userName As String, ByVal text As String)
            historyBox.AppendText(userName & ": " & text & Environment.NewLine)
        End Sub
    End Class
End Namespace
