''' <summary>
''' Condition of link Tag (Label2 shows "step / next step"). The list's choice goes into Label3. OK
''' sets Form1.Tag to "receptivite" and hides the dialog, which so keeps Tag and Label3 for Form1's
''' next majgraph.
''' </summary>
Public Class Dialog3

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Label3.Text = ListBox1.Text
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Form1.Tag = "receptivite"
        Me.Hide()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Hide()
    End Sub

End Class
