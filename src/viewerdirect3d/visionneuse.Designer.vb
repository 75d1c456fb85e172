Namespace viewerdirect3d
    Partial Class visionneuse
        Inherits System.Windows.Forms.Form

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'visionneuse
            '
            Me.ClientSize = New System.Drawing.Size(364, 276)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            Me.MaximizeBox = False
            Me.Name = "visionneuse"
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
