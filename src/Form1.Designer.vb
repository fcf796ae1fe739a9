<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents NetworkManager1 As C4F.VistaP2P.Win.Network.NetworkManager
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NetworkManager1 = New C4F.VistaP2P.Win.Network.NetworkManager
        Me.ChatControl1 = New C4F.VistaP2P.Win.Chat.ChatControl
        Me.SuspendLayout()
        '
        'NetworkManager1
        '
        Me.NetworkManager1.Audio = Nothing
        Me.NetworkManager1.BackColor = System.Drawing.Color.DarkBlue
        Me.NetworkManager1.Chat = Me.ChatControl1
        Me.NetworkManager1.File = Nothing
        Me.NetworkManager1.Location = New System.Drawing.Point(0, -4)
        Me.NetworkManager1.Name = "NetworkManager1"
        Me.NetworkManager1.Padding = New System.Windows.Forms.Padding(5)
        Me.NetworkManager1.Picture = Nothing
        Me.NetworkManager1.ShadowVisible = True
        Me.NetworkManager1.Size = New System.Drawing.Size(381, 300)
        Me.NetworkManager1.TabIndex = 0
        Me.NetworkManager1.Video = Nothing
        '
        'ChatControl1
        '
        Me.ChatControl1.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ChatControl1.Location = New System.Drawing.Point(379, -4)
        Me.ChatControl1.Margin = New System.Windows.Forms.Padding(5)
        Me.ChatControl1.Name = "ChatControl1"
        Me.ChatControl1.Padding = New System.Windows.Forms.Padding(5)
        Me.ChatControl1.Size = New System.Drawing.Size(398, 299)
        Me.ChatControl1.TabIndex = 1
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(776, 297)
        Me.Controls.Add(Me.ChatControl1)
        Me.Controls.Add(Me.NetworkManager1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ChatControl1 As C4F.VistaP2P.Win.Chat.ChatControl

End Class
