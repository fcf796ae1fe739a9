''' <summary>
''' Handles the form's Load event and NetworkManager1's Load event, both of which currently take no
''' action.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub NetworkManager1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetworkManager1.Load

    End Sub
End Class
