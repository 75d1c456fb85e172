''' <summary>
''' Simulation panel: the room (ComboBox1), the speed (HScrollBar1) and the chart's inputs that
''' nothing else sets: Marche (Button1, into Form1.Label6) and M1 … M5 (Button2 … Button6, into
''' Form1.Label7). A pressed input is green; visionneuse_FormClosed turns them all back to Gray.
''' </summary>
Public Class Dialog1

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' With no viewer running (Tag is not "visio"), Marche starts a run: Form1.Timer1 evaluates the
    ''' chart and visionneuse.Main loops until the viewer closes. During a run it switches Label6
    ''' between Marche and /Marche.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.Tag = "visio" Then
            If Form1.Label6.Text = "Marche" Then
                Button1.BackColor = Color.Gray
                Form1.Label6.Text = "/Marche"
            Else
                Button1.BackColor = Color.LimeGreen
                Form1.Label6.Text = "Marche"
            End If
        Else
            ComboBox1.Hide()
            Me.ControlBox = False
            Form1.Timer1.Start()
            Button1.BackColor = Color.LimeGreen
            Form1.Label6.Text = "Marche"
            viewerdirect3d.visionneuse.Main()
        End If
    End Sub

    ''' <summary>
    ''' Label7 holds one M input at a time: a press sets it to the button's text, a second press on
    ''' the same button sets it back to "=0".
    ''' </summary>
    Private Sub BoutonsM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click
        Dim bouton As Button = sender
        For Each b As Button In New Button() {Button2, Button3, Button4, Button5, Button6}
            b.BackColor = Color.Gray
        Next
        If Form1.Label7.Text = bouton.Text Then
            Form1.Label7.Text = "=0"
        Else
            bouton.BackColor = Color.LimeGreen
            Form1.Label7.Text = bouton.Text
        End If
    End Sub

End Class
